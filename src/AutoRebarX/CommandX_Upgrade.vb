Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' Upgrade: rewrites the xdata of every AutoRebar object of the drawing (bars, marks,
    ''' callouts, linked dimensions, section bars) in the layout this release writes, and reports
    ''' how many. A bar written before the bar's xdata had its last six fields (type of steel,
    ''' offset, concrete edge, trimmed ends, hidden 180° dimensions) gets them with their defaults.
    ''' </summary>
    Public Class CommandX_Upgrade
        Inherits CommandX

        ''' <summary>
        ''' The fixed fields of the bar's xdata before the six new ones: its linked handles
        ''' followed at index 11.
        ''' </summary>
        Private Const OldRebarFields As Integer = 10

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "Upgrade"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ids As New List(Of ObjectId)
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each btrId As ObjectId In CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                    ids.AddRange(CType(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord).Cast(Of ObjectId)())
                Next
                tr.Commit()
            End Using
            Dim count, older As Integer
            For Each id In ids
                Dim upgraded As Boolean = False
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim obj As DBObject = tr.GetObject(id, OpenMode.ForRead)
                    If TypeOf obj Is Polyline AndAlso XdataRebar.ContainsRebarXData(CType(obj, Polyline)) Then
                        If AddNewRebarFields(CType(obj, Polyline)) Then older += 1
                        Dim xdata As New XdataRebar
                        xdata.Read(CType(obj, Polyline))
                        xdata.Write(db, id)
                        upgraded = True
                    ElseIf TypeOf obj Is Line AndAlso XdataMark.ContainsMarkXData(CType(obj, Line)) Then
                        Dim xdata As New XdataMark
                        xdata.Read(CType(obj, Line))
                        xdata.Write(db, id)
                        upgraded = True
                    ElseIf TypeOf obj Is Line AndAlso XdataCall.ContainsCalloutData(CType(obj, Line)) Then
                        Dim xdata As New XdataCall
                        xdata.Read(CType(obj, Line))
                        xdata.Write(db, id)
                        upgraded = True
                    ElseIf TypeOf obj Is Line AndAlso XdataSecBars.ContainsSecBarsXData(CType(obj, Line)) Then
                        Dim xdata As New XdataSecBars
                        xdata.Read(CType(obj, Line))
                        xdata.Write(db, id)
                        upgraded = True
                    ElseIf TypeOf obj Is Dimension AndAlso XdataDimension.ContainsDimensionXData(CType(obj, Dimension)) Then
                        Dim xdata As New XdataDimension
                        xdata.Read(CType(obj, Dimension))
                        xdata.Write(db, id)
                        upgraded = True
                    ElseIf TypeOf obj Is DBPoint AndAlso XdataSecBar.ContainsSecBarXData(CType(obj, DBPoint)) Then
                        Dim xdata As New XdataSecBar
                        xdata.Read(CType(obj, DBPoint))
                        xdata.Write(db, id)
                        upgraded = True
                    End If
                    tr.Commit()
                End Using
                If upgraded Then count += 1
            Next
            doc.Editor.WriteMessage(vbLf & count & " AutoRebar objects upgraded, " & older & " of them from an older layout." & vbLf)
        End Sub

        ''' <summary>
        ''' When the bar's xdata has the older layout (its linked handles, or nothing, at index
        ''' 11), puts the six new fields after the old ones: the default type of steel, no offset,
        ''' and the defaults of the concrete edge, the trimmed ends and the hidden 180° dimensions.
        ''' </summary>
        Private Shared Function AddNewRebarFields(polyline As Polyline) As Boolean
            Dim values As TypedValue() = polyline.GetXDataForApplication(XdataAutoRebar.XdataAppNameRebar).AsArray()
            If values.Length > OldRebarFields + 1 AndAlso values(OldRebarFields + 1).TypeCode <> DxfCode.ExtendedDataHandle Then Return False
            Dim fields As New List(Of TypedValue)(values.Take(OldRebarFields + 1))
            fields.Add(New TypedValue(DxfCode.ExtendedDataAsciiString, CStr(Store.GetDefault(Store.Item.TypeOfSteel))))
            fields.Add(New TypedValue(DxfCode.ExtendedDataReal, 0.0))
            fields.Add(New TypedValue(DxfCode.ExtendedDataInteger32, CBool(Store.GetDefault(Store.Item.DrawConcreteEdge))))
            fields.Add(New TypedValue(DxfCode.ExtendedDataInteger32, CBool(Store.GetDefault(Store.Item.TrimEnd1))))
            fields.Add(New TypedValue(DxfCode.ExtendedDataInteger32, CBool(Store.GetDefault(Store.Item.TrimEnd2))))
            fields.Add(New TypedValue(DxfCode.ExtendedDataInteger32, CBool(Store.GetDefault(Store.Item.Hide180))))
            fields.AddRange(values.Skip(OldRebarFields + 1))
            polyline.UpgradeOpen()
            polyline.XData = New ResultBuffer(fields.ToArray())
            Return True
        End Function

    End Class

End Namespace
