Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' Loop: a circular stirrup. Asks for the diameter, the centre and the radius of the bar's
    ''' axis; the bar runs once round the circle and on by the lap length (LapLength diameters),
    ''' and each end is bent into the circle by the termination of the settings' "Circular
    ''' stirrups" group, followed by the hook's straight length.
    ''' </summary>
    Public Class CommandX_Loop
        Inherits CommandX

        ''' <summary>
        ''' The bend of each termination (the index of the Termination combo): none, 45° and 90°
        ''' bends, 120°, 135° and 150° hooks.
        ''' </summary>
        Private Shared ReadOnly TerminationAngles_deg As Double() = {0, 45, 90, 120, 135, 150}

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "Loop"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim diameter_ud As Double
            If Not TryGetDiameter_ud(diameter_ud) Then Return

            Dim resCenter As PromptPointResult = doc.Editor.GetPoint(New PromptPointOptions(vbLf & "Specify center"))
            If resCenter.Status <> PromptStatus.OK Then Return
            Dim resRadius As PromptDoubleResult = GetLength_ud("Specify radius")
            If resRadius.Status <> PromptStatus.OK Then Return

            Dim lap_ud As Double = CDbl(Store.Get(Store.Item.LapLength)) * diameter_ud
            Dim termination_rad As Double = TerminationAngles_deg(CInt(Store.Get(Store.Item.Termination))) * Math.PI / 180
            Using bar As Rebar = GetLoop(doc.Database, diameter_ud, resCenter.Value.ToGlobal(doc), resRadius.Value, lap_ud, termination_rad)
                bar.DrawMe()
                If bar.IsOverruling Then
                    Dim xdata As New Xdata.XdataLoopX
                    ReadBar(xdata, bar.PolylineObjectId)
                    xdata.Write(bar.PolylineObjectId)
                End If
            End Using
        End Sub

        ''' <summary>
        ''' The loop's bar in the XY plane through center: it starts at angle 0 (on the X axis),
        ''' runs counterclockwise round the circle and on by lap_ud, and each end turns inwards by
        ''' termination_rad at the bending radius and goes on straight for the hook's net length
        ''' (no bend and no straight part when termination_rad is 0).
        ''' </summary>
        Friend Shared Function GetLoop(db As Database, diameter_ud As Double, center As Point3d, radius_ud As Double, lap_ud As Double, termination_rad As Double) As Rebar
            Dim bendingRadius_ud As Double = Options.Current.Rebar.BendingRadius_ud(diameter_ud)
            Dim straight_ud As Double = Options.Current.Rebar.HookLength_ud(diameter_ud) - bendingRadius_ud
            Dim start As Point3d = center + radius_ud * Vector3d.XAxis
            Dim total_rad As Double = 2 * Math.PI + lap_ud / radius_ud
            ' Arcs of at most a quarter turn, so that each one is a plain polyline bulge.
            Dim count As Integer = CInt(Math.Ceiling(total_rad / (Math.PI / 2)))
            Dim bar As Rebar
            Dim first As Integer = 1
            If termination_rad > 0 Then
                ' The start's termination, reached backwards from the circle: the bend's centre
                ' lies inwards of the start, the straight part before the bend.
                Dim bendCenter As Point3d = start - bendingRadius_ud * Vector3d.XAxis
                Dim bendStart As Point3d = bendCenter + bendingRadius_ud * Vector3d.XAxis.RotateBy(-termination_rad, Vector3d.ZAxis)
                Dim direction As Vector3d = Vector3d.YAxis.RotateBy(-termination_rad, Vector3d.ZAxis)
                bar = NewBar(db, New StraightSection(bendStart - straight_ud * direction, bendStart), diameter_ud)
                bar.BuildMe(New AngleRadiusCurvedSectionInput(termination_rad, bendingRadius_ud))
            Else
                bar = NewBar(db, New CurvedSection(start, Vector3d.YAxis, radius_ud, total_rad / count), diameter_ud)
                first = 2
            End If
            For index As Integer = first To count
                bar.BuildMe(New SingleNodeCurvedSectionInput(center + radius_ud * Vector3d.XAxis.RotateBy(index * total_rad / count, Vector3d.ZAxis)))
            Next
            If termination_rad > 0 Then
                bar.BuildMe(New AngleRadiusCurvedSectionInput(termination_rad, bendingRadius_ud))
                Dim direction As Vector3d = Vector3d.YAxis.RotateBy(total_rad + termination_rad, Vector3d.ZAxis)
                bar.BuildMe(New NodeInput(bar.CenterLine.VerticeFinal + straight_ud * direction))
            End If
            Return bar
        End Function

        ''' <summary>
        ''' A bar with the settings of new bars (modality, overruling, scale, hidden dimensions),
        ''' along the UCS X axis, starting with firstSection.
        ''' </summary>
        Friend Shared Function NewBar(db As Database, firstSection As Section, diameter_ud As Double) As Rebar
            Dim hideData As New HideData(Options.Current.LocalDimension.Hide45, Options.Current.LocalDimension.Hide90, Options.Current.LocalDimension.Hide135)
            Return New Rebar(db, firstSection, db.Ucsxdir, diameter_ud, Options.Current.Rebar.IsOverruling, Options.Current.Rebar.Modality, Options.Current.Scale, hideData) With {
                .IncludeLocalDimensions = Options.Current.Rebar.IncludeLocalDimensions}
        End Function

        ''' <summary>
        ''' The diameter of a stirrup, asked as Chair asks its own, in model units. False on Esc or
        ''' Enter.
        ''' </summary>
        Friend Shared Function TryGetDiameter_ud(ByRef diameter_ud As Double) As Boolean
            Dim res As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Stirrup)
            If res.Status <> PromptStatus.OK Then Return False
            diameter_ud = DiameterToModelUnits(res.Value)
            Return True
        End Function

        ''' <summary>
        ''' A positive length in model units: "message (unit)".
        ''' </summary>
        Friend Shared Function GetLength_ud(message As String) As PromptDoubleResult
            Dim opts As New PromptDoubleOptions(vbLf & message & " (" & Options.Current.Units.ModelUnit.ToString & ")") With {
                .AllowZero = False, .AllowNegative = False}
            Return Application.DocumentManager.MdiActiveDocument.Editor.GetDouble(opts)
        End Function

        ''' <summary>
        ''' Reads into xdata the bar's xdata of the polyline DrawMe made.
        ''' </summary>
        Friend Shared Sub ReadBar(xdata As XdataRebar, id As ObjectId)
            Using tr As Transaction = id.Database.TransactionManager.StartTransaction()
                xdata.Read(tr.GetObject(id, OpenMode.ForRead))
                tr.Commit()
            End Using
        End Sub

    End Class

End Namespace
