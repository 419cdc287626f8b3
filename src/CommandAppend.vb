' Extends a rebar polyline by one vertex at whichever end lies nearer the user's pick. A first,
' read-only transaction finds that end and its vertex index. The user is then prompted for the new
' point from that end, and a second transaction reopens the same polyline for write to insert it.
' Cancelling either prompt changes nothing.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class CommandAppend
    Inherits AutoRebarX.Commands.CommandX
    Protected Overrides ReadOnly Property CommandName As String
        Get
            Return "Append"
        End Get
    End Property
    Protected Overrides Sub Implementation()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim preselezioneDaRebar As PromptEntityResult = EditorAutoRebar.GetRebar()
        If preselezioneDaRebar.Status = PromptStatus.OK Then
            Dim estremoPiuVicinoAlClick As Point3d
            Dim indiceDaForzare As Integer
            Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                Dim puntoClick As Point3d = preselezioneDaRebar.PickedPoint
                Dim pline As Polyline = CType(preselezioneDaRebar.ObjectId.GetObject(OpenMode.ForRead), Polyline)
                Dim estremoPiuVicinoAlClickGlobal As Point3d = pline.GetClosestPointTo(Utility.ToGlobal(puntoClick, doc), False)
                Dim distanzaDiEstremoDaStart As Double = pline.GetDistAtPoint(estremoPiuVicinoAlClickGlobal)
                Dim lunghezzaTotale As Double = pline.Length
                ' The split uses distance along the path: for a length of 10, a pick at 3 gives 3
                ' <= 5, so the start is extended, and exactly 5 also picks the start.
                If distanzaDiEstremoDaStart <= lunghezzaTotale / 2 Then

                    estremoPiuVicinoAlClick = pline.StartPoint
                    indiceDaForzare = 0
                Else
                    estremoPiuVicinoAlClick = pline.EndPoint
                    ' Index 0 inserts before the first vertex, while the vertex count appends
                    ' after the last.
                    indiceDaForzare = pline.NumberOfVertices
                End If
                trans.Commit()
            End Using
            ' The chosen end is converted with Utility.ToLocal to serve as the prompt's base
            ' point.
            Dim verticeAggiunto = EditorAutoRebar.GetVerticeAggiunto(Utility.ToLocal(estremoPiuVicinoAlClick, doc))
            If verticeAggiunto.Status = PromptStatus.OK Then
                Dim puntoAggiunto As Point3d = verticeAggiunto.Value

                Using trans As Transaction = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction
                    Dim pline As Polyline = CType(preselezioneDaRebar.ObjectId.GetObject(OpenMode.ForWrite), Polyline)
                    ' Zero bulge and zero widths make the new segment straight.
                    pline.AddVertexAt(indiceDaForzare, Utility.To2d(Utility.ToGlobal(puntoAggiunto, doc)), 0, 0, 0)
                    ' At the end the new segment takes the old last vertex's bulge, so that is set to 0 too.
                    If indiceDaForzare > 0 Then pline.SetBulgeAt(indiceDaForzare - 1, 0)
                    trans.Commit()
                End Using
            End If
        End If
    End Sub
End Class
