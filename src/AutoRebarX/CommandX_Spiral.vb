Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' SpiReb: a spiral drawn as its 2D side view. Asks for the diameter, the start and end points
    ''' of the spiral's axis, its radius and its pitch; the settings' "Spirals" group gives the
    ''' segmentation (pieces per half turn: 1 draws a Z-shaped spiral), the extra turns at each
    ''' end (closed turns, one bar diameter apart) and whether the top view loop is drawn.
    ''' </summary>
    Public Class CommandX_Spiral
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "SpiReb"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim diameter_ud As Double
            If Not CommandX_Loop.TryGetDiameter_ud(diameter_ud) Then Return

            Dim resStart As PromptPointResult = EditorAutoRebar.GetVertice1()
            If resStart.Status <> PromptStatus.OK Then Return
            Dim resEnd As PromptPointResult = EditorAutoRebar.GetEndPoint(EditorAutoRebar.GetMyPromptPointOptions(resStart.Value))
            If resEnd.Status <> PromptStatus.OK Then Return
            If resEnd.Value.IsEqualTo(resStart.Value) Then Return
            Dim resRadius As PromptDoubleResult = CommandX_Loop.GetLength_ud("Specify radius")
            If resRadius.Status <> PromptStatus.OK Then Return
            Dim resPitch As PromptDoubleResult = CommandX_Loop.GetLength_ud("Specify pitch")
            If resPitch.Status <> PromptStatus.OK Then Return

            Dim start As Point3d = resStart.Value.ToGlobal(doc)
            Dim [end] As Point3d = resEnd.Value.ToGlobal(doc)
            ' Segmentation 1 joins the points with straight lines (the Z), whose bends leave no
            ' room for close turns: its extra turns advance by the pitch, and no half turn is
            ' closer than the bends at both ends of its leg fit in. A leg crossing width_ud and
            ' advancing h loses bendingRadius_ud * width_ud / h to each bend: they fit once
            ' h^4 + width_ud^2 h^2 > 4 (bendingRadius_ud width_ud)^2. A finer segmentation
            ' joins them with arcs, each one leaving the last along its end: the spiral starts at a
            ' crest, along the axis, and each two arcs reach the next point along the projection.
            Dim isZ As Boolean = CInt(Store.Get(Store.Item.Segmentation)) <= 1
            Dim width_ud As Double = 2 * resRadius.Value
            Dim bendingRadius_ud As Double = Options.Current.Rebar.BendingRadius_ud(diameter_ud)
            Dim closestPitch_ud As Double = If(isZ, 2 * Math.Sqrt((Math.Sqrt(width_ud ^ 4 + 16 * (bendingRadius_ud * width_ud) ^ 2) - width_ud ^ 2) / 2) + 0.000001, 0)
            Dim points As List(Of Point3d) = GetSideView(start, [end], resRadius.Value, resPitch.Value, If(isZ, resPitch.Value, diameter_ud), closestPitch_ud,
                CInt(Store.Get(Store.Item.Segmentation)), CDbl(Store.Get(Store.Item.ExtraTurns1)), CDbl(Store.Get(Store.Item.ExtraTurns2)))
            Dim axis As Vector3d = start.GetVectorTo([end]).GetNormal()
            Dim first As Section
            If isZ Then
                first = New StraightSection(points(0), points(1))
            Else
                first = New CurvedSection(points(0), axis, points(1))
            End If
            Using bar As Rebar = CommandX_Loop.NewBar(doc.Database, first, diameter_ud)
                For index As Integer = 2 To points.Count - 1
                    If TypeOf first Is StraightSection Then
                        bar.BuildMe(New NodeInput(points(index)))
                    Else
                        bar.BuildMe(New SingleNodeCurvedSectionInput(points(index)))
                    End If
                Next
                bar.DrawMe()
                If bar.IsOverruling Then
                    Dim xdata As New Xdata.XdataSpiralX
                    CommandX_Loop.ReadBar(xdata, bar.PolylineObjectId)
                    xdata.Write(bar.PolylineObjectId)
                End If
                If CBool(Store.Get(Store.Item.DrawLoop)) Then
                    ' The top view: the circle of the spiral's axis, one radius past the end.
                    Dim topView As New Circle([end] + 2 * resRadius.Value * axis, Vector3d.ZAxis, resRadius.Value)
                    Using tr As Transaction = doc.Database.TransactionManager.StartTransaction()
                        topView.LayerId = CType(tr.GetObject(bar.PolylineObjectId, OpenMode.ForRead), Entity).LayerId
                        Dim space = CType(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        space.AppendEntity(topView)
                        tr.AddNewlyCreatedDBObject(topView, True)
                        tr.Commit()
                    End Using
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The side view's vertices from start to end: the spiral's axis runs along the line, the
        ''' turns swing radius_ud either side of it. The first extraTurns1 and the last extraTurns2
        ''' turns advance extraPitch_ud each, the turns between fill the rest of the length in whole
        ''' half turns, the fewest whose refitted pitch is not over pitch_ud; a spiral shorter than
        ''' its extra turns closes them up to its length. No half turn advances less than half of
        ''' closestPitch_ud (the Z's, 0 for arcs): where the extra turns or the rest would, the
        ''' turns between fill the whole length, at least one half turn. Each half turn is
        ''' segmentation pieces, whose ends lie on the projection of the 3D spiral; above
        ''' segmentation 1, each piece is two arcs that meet at the point GetJunction puts between
        ''' its ends.
        ''' </summary>
        Friend Shared Function GetSideView(start As Point3d, [end] As Point3d, radius_ud As Double, pitch_ud As Double, extraPitch_ud As Double,
                                           closestPitch_ud As Double, segmentation As Integer, extraTurns1 As Double, extraTurns2 As Double) As List(Of Point3d)
            Dim length_ud As Double = start.DistanceTo([end])
            Dim axis As Vector3d = start.GetVectorTo([end]).GetNormal()
            Dim side As Vector3d = axis.GetPerpendicularVector()
            extraPitch_ud = Math.Min(extraPitch_ud, length_ud / (extraTurns1 + extraTurns2))
            Dim rest_ud As Double = Math.Max(0, length_ud - (extraTurns1 + extraTurns2) * extraPitch_ud)
            If extraPitch_ud < closestPitch_ud OrElse rest_ud > 0 AndAlso 2 * rest_ud < closestPitch_ud Then
                extraTurns1 = 0
                extraTurns2 = 0
                rest_ud = length_ud
            End If
            Dim turns As Double = Math.Ceiling(2 * rest_ud / pitch_ud - 0.000001) / 2
            If closestPitch_ud > 0 Then turns = Math.Min(turns, Math.Max(0.5, Math.Floor(2 * rest_ud / closestPitch_ud) / 2))
            If turns > 0 Then pitch_ud = rest_ud / turns
            Dim total_rad As Double = 2 * Math.PI * (extraTurns1 + turns + extraTurns2)
            Dim count As Integer = CInt(Math.Ceiling(total_rad / (Math.PI / Math.Max(1, segmentation)) - 0.000001))
            Dim points As New List(Of Point3d)
            Dim tangent As Vector3d
            For index As Integer = 0 To count
                Dim angle_rad As Double = Math.Min(total_rad, index * Math.PI / Math.Max(1, segmentation))
                Dim turn As Double = angle_rad / (2 * Math.PI)
                ' Along the axis: extraPitch_ud per extra turn, the pitch per turn between them.
                Dim along_ud As Double = Math.Min(turn, extraTurns1) * extraPitch_ud +
                    Math.Min(Math.Max(turn - extraTurns1, 0), turns) * pitch_ud +
                    Math.Max(turn - extraTurns1 - turns, 0) * extraPitch_ud
                Dim point As Point3d = start + along_ud * axis + radius_ud * Math.Cos(angle_rad) * side
                ' The projection's direction there: along the axis at a crest, across it between.
                Dim rate_ud As Double = If(turn < extraTurns1 OrElse turn > extraTurns1 + turns, extraPitch_ud, pitch_ud) / (2 * Math.PI)
                Dim nextTangent As Vector3d = (rate_ud * axis - radius_ud * Math.Sin(angle_rad) * side).GetNormal()
                If index > 0 AndAlso segmentation > 1 Then points.Add(GetJunction(points.Last(), tangent, point, nextTangent))
                points.Add(point)
                tangent = nextTangent
            Next
            Return points
        End Function

        ''' <summary>
        ''' Where the two tangent arcs from start, leaving along startTangent, to end, reaching it
        ''' along endTangent, meet. When the tangents lie either side of the chord the arcs bend
        ''' the same way and meet running along the chord; else (an S) they meet on the chord's
        ''' perpendicular bisector. Either way no arc runs further off the chord than the farther
        ''' tangent, so the bar goes on along the axis as the projection does.
        ''' </summary>
        Private Shared Function GetJunction(start As Point3d, startTangent As Vector3d, [end] As Point3d, endTangent As Vector3d) As Point3d
            Dim chord As Vector3d = start.GetVectorTo([end])
            Dim alpha_rad As Double = Utility.SignedAngleFromVaToVb(chord, startTangent)
            Dim beta_rad As Double = Utility.SignedAngleFromVaToVb(chord, endTangent)
            If alpha_rad * beta_rad < 0 Then
                Return start + chord.Length * Math.Sin(Math.Abs(beta_rad) / 2) / Math.Sin((Math.Abs(alpha_rad) + Math.Abs(beta_rad)) / 2) *
                    chord.GetNormal().RotateBy(alpha_rad / 2, Vector3d.ZAxis)
            End If
            Return start + chord.Length / (2 * Math.Cos((alpha_rad - beta_rad) / 4)) * chord.GetNormal().RotateBy((alpha_rad - beta_rad) / 4, Vector3d.ZAxis)
        End Function

    End Class

End Namespace
