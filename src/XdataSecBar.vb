' Stores a cross-section bar's direction and diameter as xdata on a point entity and reads them
' back. The entries sit at the positions IndiceXdataSecBar gives: the app name, then the
' direction, then the diameter. Write replaces the point's xdata for this app in its own
' transaction. Read fills the properties from a point the caller has opened. Clear leaves only the
' app-name entry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class XdataSecBar
    Inherits XdataAutoRebar

    Private Const numOfFixedFields As Integer = 2

    Property Direction() As Vector3d
    Property Diameter_ud As Double

    Enum IndiceXdataSecBar
        AppName
        Direction
        Diameter
    End Enum


    Public Shared Function ContainsSecBarXData(point As DBPoint) As Boolean
        If point.GetXDataForApplication(XdataAppNameSecBar) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Function Read(point As DBPoint) As Boolean
        Dim resultBuffer = point.GetXDataForApplication(XdataAppNameSecBar)
        If resultBuffer Is Nothing Then
            Return False
        End If

        Dim resultArray = resultBuffer.AsArray
        ' The direction is written as a point with the XCoordinate code, so it comes back as a
        ' Point3d and is rebuilt as a Vector3d from its three components.
        Dim pt3d = CType(resultArray(IndiceXdataSecBar.Direction).Value, Point3d)
        Me.Direction = New Vector3d(pt3d.ToArray())
        Me.Diameter_ud = resultArray(IndiceXdataSecBar.Diameter).Value
        Return True
    End Function


    Public Sub Write(db As Database, ByRef DBPointId As ObjectId)
        Using t = db.TransactionManager.StartTransaction
            ' The enum's last member sets the upper bound, so the array holds three entries,
            ' indices 0 to 2.
            Dim tvs(IndiceXdataSecBar.Diameter) As TypedValue
            tvs(IndiceXdataSecBar.AppName) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAppNameSecBar)
            tvs(IndiceXdataSecBar.Direction) = New TypedValue(DxfCode.ExtendedDataXCoordinate, New Point3d(Me.Direction.ToArray))
            tvs(IndiceXdataSecBar.Diameter) = New TypedValue(DxfCode.ExtendedDataReal, Me.Diameter_ud)
            Dim rb As New ResultBuffer(tvs)
            CType(t.GetObject(DBPointId, OpenMode.ForWrite), DBPoint).XData = rb
            t.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' With only index 0 written, the direction and diameter are dropped from the point's xdata for
    ''' this app.
    ''' </summary>
    Public Sub Clear(db As Database, pointId As ObjectId)
        Dim tvs(0) As TypedValue
        tvs(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAppNameSecBar)
        Dim rb As New ResultBuffer(tvs)
        Using t = db.TransactionManager.StartTransaction
            CType(pointId.GetObject(OpenMode.ForWrite), DBPoint).XData = rb
            t.Commit()
        End Using
    End Sub

End Class
