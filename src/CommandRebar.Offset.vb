Imports zalranex.AutoRebarX
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' offRebar, the offset half of the Rebar command.
''' </summary>
Partial Public Class CommandRebar

    ''' <summary>
    ''' offRebar: after the diameter, the concrete cover; then the corners of the concrete edge,
    ''' start point, next points, Undo. The bar runs on the left of the edge as it is drawn, its axis
    ''' at the offset cover + diameter / 2 from every side; its ends lie square to the edge's ends,
    ''' or, with the settings' "Trim rebar end 1/2", one cover further in. It is redrawn at every
    ''' corner; a corner that gives no bar is refused. At the end the bar's xdata keeps the offset
    ''' and the settings, and with "Draw concrete edge" the edge is drawn as a polyline.
    ''' </summary>
    Private Sub RunOffset(doc As Document, diam As Double, overruling As Boolean, mod_ As Rebar.Modality, includeLocalDimensions As Boolean,
                          hiddata As HideData, startEndType As SpecialEnd.SpecialEndType, endEndType As SpecialEnd.SpecialEndType)

        Dim resCover As PromptDoubleResult = EditorAutoRebar.GetConcreteCover_rebarUnits()
        If resCover.Status <> PromptStatus.OK Then Exit Sub
        Dim cover As Double = Units.Convert(resCover.Value, Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
        Dim offset As Double = Tools.GetOffset_u(cover, diam)
        Dim drawConcreteEdge As Boolean = CBool(Store.Get(Store.Item.DrawConcreteEdge))
        Dim trimEnd1 As Boolean = CBool(Store.Get(Store.Item.TrimEnd1))
        Dim trimEnd2 As Boolean = CBool(Store.Get(Store.Item.TrimEnd2))

        Dim resStart As PromptPointResult = EditorAutoRebar.GetVertice1()
        If resStart.Status <> PromptStatus.OK Then Exit Sub

        Dim edge As New List(Of Point3d) From {Utility.ToGlobal(resStart.Value, doc)}
        Dim r As Rebar = Nothing
        Do
            Dim lastPoint As Point3d = Utility.ToLocal(edge(edge.Count - 1), doc)
            Dim res As PromptPointResult
            If edge.Count = 1 Then
                res = EditorAutoRebar.GetVertice2(lastPoint)
            Else
                res = EditorAutoRebar.GetVerticeSuccessivo(lastPoint)
            End If

            If res.Status = PromptStatus.OK Then
                edge.Add(Utility.ToGlobal(res.Value, doc))
            ElseIf res.Status = PromptStatus.Keyword Then
                If res.StringResult <> "Undo" Then
                    doc.Editor.WriteMessage(vbLf & "The concrete edge is made of straight sides.")
                    Continue Do
                End If
                If edge.Count = 1 Then Continue Do
                edge.RemoveAt(edge.Count - 1)
            Else
                Exit Do
            End If

            If r IsNot Nothing Then
                r.EraseMe()
                r.Dispose()
                r = Nothing
            End If
            If edge.Count < 2 Then Continue Do

            r = GetOffsetRebar(doc.Database, edge, offset, If(trimEnd1, cover, 0), If(trimEnd2, cover, 0), diam, overruling, mod_, hiddata)
            If r Is Nothing Then
                ' The corner gives no bar: it is dropped, and the bar before it drawn again.
                edge.RemoveAt(edge.Count - 1)
                If edge.Count >= 2 Then r = GetOffsetRebar(doc.Database, edge, offset, If(trimEnd1, cover, 0), If(trimEnd2, cover, 0), diam, overruling, mod_, hiddata)
                If r Is Nothing Then Continue Do
            End If
            r.IncludeLocalDimensions = includeLocalDimensions
            r.SpecialEnd1Type = startEndType
            r.SpecialEnd2Type = endEndType
            r.DrawMe()
        Loop

        If r Is Nothing Then Exit Sub

        If overruling Then
            Dim xd As New XdataRebar
            Using t As Transaction = doc.Database.TransactionManager.StartTransaction()
                xd.Read(t.GetObject(r.PolylineObjectId, OpenMode.ForRead))
                t.Commit()
            End Using
            xd.Offset_ud = offset
            xd.DrawConcreteEdge = drawConcreteEdge
            xd.TrimEnd1 = trimEnd1
            xd.TrimEnd2 = trimEnd2
            xd.Write(r.PolylineObjectId)
        End If

        If drawConcreteEdge Then
            Dim edgePolyline As New Polyline()
            For index As Integer = 0 To edge.Count - 1
                edgePolyline.AddVertexAt(index, Utility.To2d(edge(index)), 0, 0, 0)
            Next
            Utility.AddToBTR(doc.Database, edgePolyline, Utility.CurrentSpaceName(doc.Database))
        End If
        r.Dispose()
    End Sub

    ''' <summary>
    ''' The bar at offset from the edge, on its left: each node where the sides' offset lines meet,
    ''' each end square to the edge's end and trim1 / trim2 further in. Nothing when two sides fold
    ''' back on each other or the bar refuses a node (in line, or too close for the bend).
    ''' </summary>
    Friend Shared Function GetOffsetRebar(db As Database, edge As List(Of Point3d), offset As Double, trim1 As Double, trim2 As Double,
                                          diam As Double, overruling As Boolean, mod_ As Rebar.Modality, hiddata As HideData) As Rebar
        Dim last As Integer = edge.Count - 1
        Dim directions As New List(Of Vector3d)
        Dim lefts As New List(Of Vector3d)
        For index As Integer = 0 To last - 1
            Dim direction As Vector3d = edge(index).GetVectorTo(edge(index + 1))
            If direction.IsZeroLength() Then Return Nothing
            directions.Add(direction.GetNormal())
            lefts.Add(Vector3d.ZAxis.CrossProduct(direction).GetNormal())
        Next

        Dim nodes As New List(Of Point3d)
        nodes.Add(edge(0) + offset * lefts(0) + trim1 * directions(0))
        For index As Integer = 1 To last - 1
            ' The point at offset from both sides: with a and b their left unit normals it lies
            ' offset * (a + b) / (1 + a.b) from the corner, e.g. offset * (1, 1) at a square corner.
            Dim cosine As Double = lefts(index - 1).DotProduct(lefts(index))
            If cosine <= -0.999999 Then Return Nothing
            nodes.Add(edge(index) + offset / (1 + cosine) * (lefts(index - 1) + lefts(index)))
        Next
        nodes.Add(edge(last) + offset * lefts(last - 1) - trim2 * directions(last - 1))

        ' A trimmed end must not pass the other end of its side.
        If nodes(0).GetVectorTo(nodes(1)).DotProduct(directions(0)) <= 0 Then Return Nothing
        If nodes(last - 1).GetVectorTo(nodes(last)).DotProduct(directions(last - 1)) <= 0 Then Return Nothing
        Dim r As New Rebar(db, New NodeInput(nodes(0)), New NodeInput(nodes(1)), Rebar.DefaultDirection, diam, overruling, mod_, Options.Current.Scale, hiddata)
        For index As Integer = 2 To nodes.Count - 1
            If Not r.BuildMe(New NodeInput(nodes(index))) Then Return Nothing
        Next
        Return r
    End Function

End Class
