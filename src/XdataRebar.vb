Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Rebar xdata layout: index 0 is the app name, 1 to 16 are the fixed fields, and each linked
''' entity's handle follows from index 17.
''' </summary>
Public Class XdataRebar
    Inherits XdataAutoRebar

    ''' <summary>
    ''' Counts the fields after the app name, so the first linked handle sits at index
    ''' numOfFixedFields + 1.
    ''' </summary>
    Private Const numOfFixedFields As Integer = 16

    Property Diameter_ud As Double
    Property Modality As Rebar.Modality
    Property IncludeLocalDimensions As Boolean
    Property Scale As Double
    Property Direction As Vector3d
    Property Hide45 As Boolean
    Property Hide90 As Boolean
    Property Hide135 As Boolean
    Property SpecialEnd1Type As SpecialEnd.SpecialEndType
    Property SpecialEnd2Type As SpecialEnd.SpecialEndType
    ''' <summary>
    ''' A new bar takes the type of steel the settings give new bars.
    ''' </summary>
    Property TypeOfSteel As String = CStr(zalranex.AutoRebarX.Store.Get(zalranex.AutoRebarX.Store.Item.DefaultSteelType))
    Property Offset_ud As Double
    Property DrawConcreteEdge As Boolean
    Property TrimEnd1 As Boolean
    Property TrimEnd2 As Boolean
    Property Hide180 As Boolean
    Property LinkedHandles As New List(Of Handle)

    Friend Sub New()

    End Sub


    Public Shared Function ContainsRebarXData(polyline As Polyline) As Boolean
        If polyline.GetXDataForApplication(XdataAppNameRebar) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    ''' <summary>
    ''' Reads an object the caller has opened, as Read(Polyline) does.
    ''' </summary>
    Public Function Read(dbObject As DBObject) As Boolean
        Return Read(CType(dbObject, Polyline))
    End Function


    ''' <summary>
    ''' Returns False and leaves every property unchanged when the polyline has no rebar xdata.
    ''' </summary>
    Public Function Read(polyline As Polyline) As Boolean
        Dim resultBuffer = polyline.GetXDataForApplication(XdataAppNameRebar)


        If resultBuffer Is Nothing Then
            Return False
        End If

        Dim resultArray = resultBuffer.AsArray()
        Me.Diameter_ud = resultArray(1).Value
        Me.Modality = resultArray(2).Value
        Me.IncludeLocalDimensions = resultArray(3).Value
        Me.Scale = resultArray(4).Value
        ' The direction vector is stored as a 3D point, so it is rebuilt from the point's
        ' coordinates.
        Dim pt3d = CType(resultArray(5).Value, Point3d)
        Me.Direction = New Vector3d(pt3d.ToArray())
        Me.Hide45 = resultArray(6).Value
        Me.Hide90 = resultArray(7).Value
        Me.Hide135 = resultArray(8).Value
        Me.SpecialEnd1Type = resultArray(9).Value
        Me.SpecialEnd2Type = resultArray(10).Value
        ' The older layout (what Upgrade converts) has its linked handles, or nothing, at index 11:
        ' the six fields after SpecialEnd2Type are read only when the bar holds them.
        Dim fixedFields As Integer = 10
        If resultArray.Count > 11 AndAlso resultArray(11).TypeCode <> DxfCode.ExtendedDataHandle Then
            Me.TypeOfSteel = resultArray(11).Value
            Me.Offset_ud = resultArray(12).Value
            Me.DrawConcreteEdge = resultArray(13).Value
            Me.TrimEnd1 = resultArray(14).Value
            Me.TrimEnd2 = resultArray(15).Value
            Me.Hide180 = resultArray(16).Value
            fixedFields = numOfFixedFields
        End If

        ' Entries past the fixed fields are handles. For example, 19 entries give 19 - 16 - 1 = 2
        ' linked handles, at indices 17 and 18.
        Dim numLinkedHandles As Integer = resultArray.Count - fixedFields - 1
        ' Emptied first so that reading twice does not pile up handles.
        Me.LinkedHandles.Clear()
        For index As Integer = 1 To numLinkedHandles
            Me.LinkedHandles.Add(GetHandle(resultArray(fixedFields + index).Value.ToString))
        Next

        Return True
    End Function


    ''' <summary>
    ''' Writes to the object's own database, as Write(Database, ObjectId) does.
    ''' </summary>
    Public Sub Write(id As ObjectId)
        Write(id.Database, id)
    End Sub


    Public Sub Write(database As Database, ByRef polylineaId As ObjectId)

        Using t = database.TransactionManager.StartTransaction
            Dim numLinkedHandles As Integer = Me.LinkedHandles.Count
            ' VB declares the upper bound, so there are 17 + count entries. With 2 handles that is
            ' indices 0 to 18.
            Dim values(numOfFixedFields + numLinkedHandles) As TypedValue
            values(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAppNameRebar)
            values(1) = New TypedValue(DxfCode.ExtendedDataReal, Me.Diameter_ud)
            values(2) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.Modality)
            ' Booleans and enums are stored as Int32. Read turns them back by implicit conversion.
            values(3) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.IncludeLocalDimensions)
            values(4) = New TypedValue(DxfCode.ExtendedDataReal, Me.Scale)
            values(5) = New TypedValue(DxfCode.ExtendedDataXCoordinate, New Point3d(Me.Direction.ToArray()))
            values(6) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.Hide45)
            values(7) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.Hide90)
            values(8) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.Hide135)
            values(9) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.SpecialEnd1Type)
            values(10) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.SpecialEnd2Type)
            values(11) = New TypedValue(DxfCode.ExtendedDataAsciiString, Me.TypeOfSteel)
            values(12) = New TypedValue(DxfCode.ExtendedDataReal, Me.Offset_ud)
            values(13) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.DrawConcreteEdge)
            values(14) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.TrimEnd1)
            values(15) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.TrimEnd2)
            values(numOfFixedFields) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.Hide180)

            For index As Integer = 1 To numLinkedHandles
                values(numOfFixedFields + index) = New TypedValue(DxfCode.ExtendedDataHandle, Me.LinkedHandles.Item(index - 1).ToString)
            Next

            Dim rb As New ResultBuffer(values)

            CType(t.GetObject(polylineaId, OpenMode.ForWrite), Polyline).XData = rb
            t.Commit()
        End Using
    End Sub


    Public Sub Clear(db As Database, polylineId As ObjectId)
        Dim tvs(0) As TypedValue
        tvs(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAppNameRebar)
        Dim rb As New ResultBuffer(tvs)
        Using t = db.TransactionManager.StartTransaction
            ' A buffer holding only the app name removes this app's xdata and keeps other apps'
            ' xdata.
            CType(polylineId.GetObject(OpenMode.ForWrite), Polyline).XData = rb
            t.Commit()
        End Using
    End Sub


End Class
