' Links a mark line to a dimension by writing a reference to each into the other's XData, then
' reports the dimension's measurement in the active length unit. Run calls CommandX.Start and only
' goes on to LinkMarkToDimension when Version.IsOk passes for the Rebar type. The mark is taken
' from a preselection of exactly one Line carrying mark XData, or else prompted for, while the
' dimension is always prompted for. Both XData records are changed inside one transaction. The
' palette handler does none of this directly: it queues the LinkDimension command on the active
' document.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Public Class CommandLink
    Sub New()

    End Sub
    Sub Run()

        zalranex.AutoRebarX.Commands.CommandX.Start()
        If Version.IsOk(False, Utility.TypeOfAutoRebarObject.Rebar) Then
            LinkMarkToDimension()
        End If
    End Sub

    ''' <summary>
    ''' The command after the licence check: asks for the mark and the dimension, links them and
    ''' reports the range.
    ''' </summary>
    Public Sub LinkMarkToDimension()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument


        Dim resultSelection As PromptSelectionResult
        resultSelection = doc.Editor.SelectImplied
        Dim markIsSelected As Boolean = False
        Dim idMark As ObjectId = Nothing
        Dim dimensionId As ObjectId
        ' Preselection is used only when it holds exactly one object; with zero, several or a
        ' non-mark object, markIsSelected stays False and the user is prompted for the mark.
        If resultSelection.Status = PromptStatus.OK Then
            Dim MySelectionSet As SelectionSet = resultSelection.Value
            If MySelectionSet.Count = 1 Then
                Using doc.TransactionManager.StartTransaction()
                    Dim Entity As Entity = doc.TransactionManager.GetObject(resultSelection.Value(0).ObjectId, OpenMode.ForRead)

                    If TypeOf Entity Is Line Then
                        Dim lin As Line = DirectCast(Entity, Line)
                        If XdataMark.ContainsMarkXData(lin) Then
                            markIsSelected = True
                            idMark = lin.Id
                        End If
                    End If
                    doc.TransactionManager.GetObject(resultSelection.Value(0).ObjectId, OpenMode.ForRead)
                End Using
            End If
        End If

        Dim promptEntityResultMark As PromptEntityResult
        If markIsSelected = False Then
            promptEntityResultMark = EditorAutoRebar.GetMark()
            ' Cancelling either prompt ends the command before any XData is written.
            If promptEntityResultMark.Status <> PromptStatus.OK Then Exit Sub
            idMark = promptEntityResultMark.ObjectId
        End If

        Dim promptEntityResultDimension As PromptEntityResult

        promptEntityResultDimension = EditorAutoRebar.GetDimension()
        If promptEntityResultDimension.Status <> PromptStatus.OK Then Exit Sub
        dimensionId = promptEntityResultDimension.ObjectId

        Dim dim1 As Double
        Using tr As Transaction = doc.TransactionManager.StartTransaction
            Dim lin As Line = DirectCast(tr.GetObject(idMark, OpenMode.ForRead), Line)
            Dim dimen As Dimension = DirectCast(tr.GetObject(dimensionId, OpenMode.ForRead), Dimension)
            dim1 = dimen.Measurement
            Dim xmark As New XdataMark
            xmark.Read(lin)
            ' The mark stores the dimension's handle and a connected flag, and Write saves them
            ' back onto the line in the database.
            xmark.DimensionHandle = dimen.Handle
            xmark.IsconnectedToDimension = True
            xmark.Write(doc.Database, lin.Id)
            Dim xdimension As New XdataDimension

            xdimension.Read(dimen)
            ' This check keeps the dimension's LinkedHandles free of duplicates; when the mark is
            ' already listed, the dimension's XData is not rewritten, so linking the same pair
            ' again is harmless.
            If xdimension.LinkedHandles.Contains(lin.Handle) = False Then
                xdimension.LinkedHandles.Add(lin.Handle)
                xdimension.Write(doc.Database, dimen.Id)
            End If

            ' Without Commit, disposing the transaction would abort it and discard both XData
            ' writes.
            tr.Commit()
        End Using
        ' The measurement is in Unit_Length, is converted to ActiveUnitLength and is rounded to
        ' NumberDecimalMark digits; Math.Round rounds halves to even, so 0.125 with 2 digits gives
        ' 0.12.
        Dim modelUnit As AutoRebarX.UnitsX.Length = AutoRebarX.Store.Get(AutoRebarX.Store.Item.Unit_Length)
        Dim activUnit As AutoRebarX.UnitsX.Length = AutoRebarX.Store.Get(AutoRebarX.Store.Item.ActiveUnitLength)
        Dim convert As Double = AutoRebarX.UnitsX.Convert(dim1, modelUnit, activUnit)
        Dim rangeDigits As Integer = AutoRebarX.Store.Get(AutoRebarX.Store.Item.NumberDecimalMark)
        Dim lg As Double = Math.Round(convert, rangeDigits)
        Dim abbreviation As String = AutoRebarX.UnitsX.GetShortName(activUnit)

        ' The leading vbCr returns to the start of the command line before the message.
        doc.Editor.WriteMessage(vbCr & String.Format(" Mark successfully linked to dimension. Range = {0} {1}", lg, abbreviation))

    End Sub

    Friend Shared Sub Palette_Button_LinkDimension_Click(sender As Object, e As EventArgs)
        Dim doc As Document = DocumentManager.MdiActiveDocument
        ' The document is locked while the command string is queued; the trailing space submits
        ' LinkDimension as if Enter were pressed, and the final True echoes it on the command
        ' line.
        Using lockme As DocumentLock = doc.LockDocument
            doc.SendStringToExecute("LinkDimension ", True, False, True)
        End Using
    End Sub

End Class
