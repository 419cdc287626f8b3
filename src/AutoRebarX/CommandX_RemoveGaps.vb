Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' RemoveGaps: renumbers the marks so that their numbers run from the starting mark with no
    ''' gaps. The order of the numbers stays, and marks that shared a number share the new one:
    ''' with starting mark 1, the numbers 2, 5, 5, 9 become 1, 2, 2, 3.
    ''' </summary>
    Public Class CommandX_RemoveGaps
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "RemoveGaps"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim numbers As List(Of Integer) = Mark.GetListOfMarkNumbers(doc).Distinct().ToList()
            Dim count As Integer
            Dim res = EditorAutoRebar.SelectAllMarks(doc)
            If res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                For Each id As ObjectId In res.Value.GetObjectIds()
                    Dim xdata As New XdataMark
                    Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                        xdata.Read(CType(tr.GetObject(id, OpenMode.ForRead), Line))
                        tr.Commit()
                    End Using
                    Dim number As Integer = Options.Current.Mark.StartingMark + numbers.IndexOf(xdata.MarkNumber)
                    If number = xdata.MarkNumber Then Continue For
                    xdata.MarkNumber = number
                    xdata.Write(doc.Database, id)
                    count += 1
                Next
            End If
            doc.Editor.WriteMessage(vbLf & count & " marks renumbered." & vbLf)
        End Sub

    End Class

End Namespace
