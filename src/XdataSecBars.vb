' Stores a row of section bars' diameter, spacing mode, spacing and bar count as xdata on a line,
' and reads them back. IndiceXdataSecBars fixes each field's position, with the app name first.
' Read and Write index by the same members, so the layout stays in step between them. Write
' replaces the line's xdata for this app in its own transaction, and Clear writes back only the
' app-name entry.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class XdataSecBars
    Inherits XdataAutoRebar

    Private Const numOfFixedFields As Integer = 4

    Property Diameter_ud As Double
    Property Mode As SecBars.SpacingMode
    Property Spacing_ud As Double
    Property NumOfBars As Integer

    Enum IndiceXdataSecBars
        AppName
        Diameter
        Mode
        Spacing
        NumOfBars
    End Enum


    Public Shared Function ContainsSecBarsXData(line As Line) As Boolean
        If line.GetXDataForApplication(XdataAppNameSecBars) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Function Read(line As Line) As Boolean
        Dim resultBuffer = line.GetXDataForApplication(XdataAppNameSecBars)
        If resultBuffer Is Nothing Then
            Return False
        End If

        Dim resultArray = resultBuffer.AsArray
        Me.Diameter_ud = resultArray(IndiceXdataSecBars.Diameter).Value
        ' Mode is saved as a 32-bit integer and converted back to the SpacingMode enum on
        ' assignment.
        Me.Mode = resultArray(IndiceXdataSecBars.Mode).Value
        Me.Spacing_ud = resultArray(IndiceXdataSecBars.Spacing).Value
        Me.NumOfBars = resultArray(IndiceXdataSecBars.NumOfBars).Value
        Return True
    End Function


    Public Sub Write(db As Database, ByRef lineId As ObjectId)
        Using t = db.TransactionManager.StartTransaction
            ' NumOfBars is the last index, 4, so the array holds five entries.
            Dim tvs(IndiceXdataSecBars.NumOfBars) As TypedValue
            tvs(IndiceXdataSecBars.AppName) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAppNameSecBars)
            tvs(IndiceXdataSecBars.Diameter) = New TypedValue(DxfCode.ExtendedDataReal, Me.Diameter_ud)
            tvs(IndiceXdataSecBars.Mode) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.Mode)
            tvs(IndiceXdataSecBars.Spacing) = New TypedValue(DxfCode.ExtendedDataReal, Me.Spacing_ud)
            tvs(IndiceXdataSecBars.NumOfBars) = New TypedValue(DxfCode.ExtendedDataInteger32, Me.NumOfBars)
            Dim rb As New ResultBuffer(tvs)
            CType(t.GetObject(lineId, OpenMode.ForWrite), Line).XData = rb
            t.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' With only index 0 written, the diameter, mode, spacing and bar count are dropped from the
    ''' line's xdata for this app.
    ''' </summary>
    Public Sub Clear(db As Database, LineId As ObjectId)
        Dim tvs(0) As TypedValue
        tvs(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAppNameSecBars)
        Dim rb As New ResultBuffer(tvs)
        Using t = db.TransactionManager.StartTransaction
            CType(LineId.GetObject(OpenMode.ForWrite), Line).XData = rb
            t.Commit()
        End Using
    End Sub

End Class
