' Shortens a picked rebar polyline by removing the end vertex nearer to the pick point, measured
' along the curve, or erases the polyline outright when it has only two vertices.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebarX.Commands

Public Class CommandRemove
    Inherits CommandX
    Protected Overrides ReadOnly Property CommandName As String
        Get
            Return "Remove"
        End Get
    End Property
    Protected Overrides Sub Implementation()

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim res As PromptEntityResult = EditorAutoRebar.GetRebar()

        Select Case res.Status
            ' Error and Cancel end the command; any other status except OK also falls through
            ' without changes.
            Case PromptStatus.Error, PromptStatus.Cancel
                Exit Sub
            Case PromptStatus.OK

                Using trans As Transaction = Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction

                    Dim pl As Polyline = res.ObjectId.GetObject(OpenMode.ForWrite)
                    ' Removing a vertex would leave a single point, so the whole polyline is
                    ' erased and committed instead.
                    If pl.NumberOfVertices = 2 Then
                        pl.Erase()
                        trans.Commit()
                        Exit Sub
                    End If

                    ' Trova distanze dall'linizio e fine

                    Dim pointLocal As Point3d = res.PickedPoint
                    Dim pointGlobal As Point3d = pl.GetClosestPointTo(Utility.ToGlobal(pointLocal, doc), False)
                    Dim distanceFromStart As Double = pl.GetDistAtPoint(pointGlobal)
                    Dim length As Double = pl.Length
                    Dim index As Integer
                    ' The pick is projected onto the polyline and measured along it. On a polyline
                    ' of length 10, a pick at 3 removes vertex 0 and a pick at 7 removes the last
                    ' vertex; exactly at 5 removes the start.
                    If distanceFromStart <= length / 2 Then index = 0 Else index = pl.NumberOfVertices - 1

                    pl.RemoveVertexAt(index)
                    trans.Commit()

                End Using


        End Select

    End Sub

End Class
