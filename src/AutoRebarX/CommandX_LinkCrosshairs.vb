Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' The LinkCrosshairs command, on the pattern of LinkDimension: a mark (the one selected
    ''' before the command, or asked for), then the section bars that show its bars cut in
    ''' section: rows drawn by the Crosshairs commands and single section bars. The mark then counts
    ''' as many bars as they hold, times its n: its a becomes that number, with no b, spacing or
    ''' dimension.
    ''' </summary>
    Public Class CommandX_LinkCrosshairs
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "LinkCrosshairs"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            ' A single mark selected before the command is taken without asking.
            Dim idMark As ObjectId = ObjectId.Null
            Dim resImplied As PromptSelectionResult = doc.Editor.SelectImplied
            If resImplied.Status = PromptStatus.OK AndAlso resImplied.Value.Count = 1 Then
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim lin = TryCast(tr.GetObject(resImplied.Value(0).ObjectId, OpenMode.ForRead), Line)
                    If lin IsNot Nothing AndAlso XdataMark.ContainsMarkXData(lin) Then idMark = lin.Id
                End Using
            End If
            If idMark.IsNull Then
                Dim resMark As PromptEntityResult = EditorAutoRebar.GetMark()
                If resMark.Status <> PromptStatus.OK Then Return
                idMark = resMark.ObjectId
            End If

            Dim resBars As PromptSelectionResult = doc.Editor.GetSelection(New PromptSelectionOptions With {.MessageForAdding = "Select crosshairs"}, CrosshairsFilter())
            If resBars.Status <> PromptStatus.OK Then Return

            Dim numberOfBars As Integer = 0
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each id As ObjectId In resBars.Value.GetObjectIds()
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForRead)
                    If TypeOf ent Is Line Then
                        ' A row's number of bars, as its section bars are laid out.
                        Using row As SecBars = SecBars.GetSecBars(db, DirectCast(ent, Line))
                            If row IsNot Nothing Then numberOfBars += row.NumOfBars
                        End Using
                    Else
                        numberOfBars += 1
                    End If
                Next

                Dim xmark As New XdataMark
                xmark.Read(DirectCast(tr.GetObject(idMark, OpenMode.ForRead), Line))
                xmark.a = numberOfBars
                xmark.b = 0
                xmark.Spacing_ud = 0
                xmark.Extension_ud = 0
                xmark.IsconnectedToDimension = False
                xmark.Write(db, idMark)
                tr.Commit()
            End Using

            doc.Editor.WriteMessage(vbCr & String.Format(" Mark successfully linked to crosshairs. Number of bars = {0}", numberOfBars))
        End Sub

        ''' <summary>
        ''' Section bars: points carrying "AReb.SecBar" and rows, lines carrying "AReb.SecBars".
        ''' </summary>
        Private Shared Function CrosshairsFilter() As SelectionFilter
            Dim s(9) As TypedValue
            s(0) = New TypedValue(DxfCode.Operator, "<OR")
            s(1) = New TypedValue(DxfCode.Operator, "<AND")
            s(2) = New TypedValue(DxfCode.Start, "POINT")
            s(3) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAutoRebar.XdataAppNameSecBar)
            s(4) = New TypedValue(DxfCode.Operator, "AND>")
            s(5) = New TypedValue(DxfCode.Operator, "<AND")
            s(6) = New TypedValue(DxfCode.Start, "LINE")
            s(7) = New TypedValue(DxfCode.ExtendedDataRegAppName, XdataAutoRebar.XdataAppNameSecBars)
            s(8) = New TypedValue(DxfCode.Operator, "AND>")
            s(9) = New TypedValue(DxfCode.Operator, "OR>")
            Return New SelectionFilter(s)
        End Function

    End Class

End Namespace
