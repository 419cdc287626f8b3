Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' The six Crosshairs commands: a row of bars cut in section, by spacing or by number of bars,
    ''' along a line (linCrosshairs), an arc (arcCrosshairs) or a whole circle (cirCrosshairs). The
    ''' line is given by its two ends, the arc by three points, the circle by three points on it,
    ''' the first bar at the first point. With IsOffset (offLin/offArc/offCirCrosshairs) the points
    ''' are on the concrete edge and the row lies at the cover from it: on the left of a line as
    ''' drawn, inside an arc or a circle.
    ''' </summary>
    Public Class CommandX_Crosshairs
        Inherits CommandX

        Public Property FlagPath As Crosshairs.Path
        Public Property IsOffset As Boolean

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Dim name As String
                Select Case FlagPath
                    Case Crosshairs.Path.Ark
                        name = "arcCrosshairs"
                    Case Crosshairs.Path.Circular
                        name = "cirCrosshairs"
                    Case Else
                        name = "linCrosshairs"
                End Select
                If IsOffset Then name = "off" & Char.ToUpper(name(0)) & name.Substring(1)
                Return name
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database

            Dim resDiameter As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Rebar)
            If resDiameter.Status <> PromptStatus.OK Then Return
            Dim diameter_ud As Double = DiameterToModelUnits(resDiameter.Value)

            ' The offset of the bars' centres from the concrete edge.
            Dim offset_ud As Double = 0
            If IsOffset Then
                Dim resCover As PromptDoubleResult = EditorAutoRebar.GetConcreteCover_rebarUnits()
                If resCover.Status <> PromptStatus.OK Then Return
                Dim cover_ud As Double = Units.Convert(resCover.Value, Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
                offset_ud = Tools.GetOffset_u(cover_ud, diameter_ud)
            End If

            Dim resStart As PromptPointResult = EditorAutoRebar.GetVertice1()
            If resStart.Status <> PromptStatus.OK Then Return
            Dim startPoint As Point3d = resStart.Value.ToGlobal(doc)
            Dim secondPoint As Point3d = Nothing
            Dim endPoint As Point3d
            If FlagPath = Crosshairs.Path.Linear Then
                Dim resEnd As PromptPointResult = EditorAutoRebar.GetEndPoint(EditorAutoRebar.GetMyPromptPointOptions(resStart.Value))
                If resEnd.Status <> PromptStatus.OK Then Return
                endPoint = resEnd.Value.ToGlobal(doc)
                If startPoint.IsEqualTo(endPoint) Then Return
            Else
                Dim resSecond As PromptPointResult = EditorAutoRebar.GetCalandratura2di3(resStart.Value)
                If resSecond.Status <> PromptStatus.OK Then Return
                Dim resEnd As PromptPointResult = EditorAutoRebar.GetCalandratura3di3(resSecond.Value)
                If resEnd.Status <> PromptStatus.OK Then Return
                secondPoint = resSecond.Value.ToGlobal(doc)
                endPoint = resEnd.Value.ToGlobal(doc)
                If Utility.Sono3PuntiAllineati(startPoint, secondPoint, endPoint) Then
                    doc.Editor.WriteMessage(vbLf & "The three points are in line: no arc passes through them.")
                    Return
                End If
            End If

            ' Spacing, or its keyword for the number of bars, and back.
            Dim mode As SecBars.SpacingMode = SecBars.SpacingMode.FixedSpacing
            Dim spacing_ud As Double
            Dim numberOfBars As Integer
            Do
                If mode = SecBars.SpacingMode.FixedSpacing Then
                    Dim resSpacing As PromptDoubleResult = EditorAutoRebar.GetSpacing_mm(doc)
                    If resSpacing.Status = PromptStatus.Keyword Then
                        mode = SecBars.SpacingMode.FixedNumber
                    ElseIf resSpacing.Status = PromptStatus.OK Then
                        spacing_ud = Units.Convert(resSpacing.Value, Options.Current.Units.SpacingUnit, Options.Current.Units.ModelUnit)
                        Exit Do
                    Else
                        Return
                    End If
                Else
                    Dim resNumber As PromptIntegerResult = EditorAutoRebar.GetNumberOfBars(doc)
                    If resNumber.Status = PromptStatus.Keyword Then
                        mode = SecBars.SpacingMode.FixedSpacing
                    ElseIf resNumber.Status = PromptStatus.OK Then
                        numberOfBars = resNumber.Value
                        Exit Do
                    Else
                        Return
                    End If
                End If
            Loop

            Dim isOverruling As Boolean = Options.Current.Rebar.IsOverruling
            If FlagPath = Crosshairs.Path.Linear Then
                ' The row moves to the left of the edge, square to it.
                Dim shift As Vector3d = offset_ud * Vector3d.ZAxis.CrossProduct(startPoint.GetVectorTo(endPoint)).GetNormal()
                Dim row As SecBars
                If mode = SecBars.SpacingMode.FixedSpacing Then
                    row = New SecBars(db, startPoint + shift, endPoint + shift, diameter_ud, spacing_ud, isOverruling)
                Else
                    row = New SecBars(db, startPoint + shift, endPoint + shift, diameter_ud, isOverruling, numberOfBars)
                End If
                row.DrawMe()
            Else
                Dim arc As New CircularArc3d(startPoint, secondPoint, endPoint)
                Dim positions As List(Of Point3d) = GetPositionsOnArc(arc, offset_ud, FlagPath = Crosshairs.Path.Circular, mode, spacing_ud, numberOfBars)
                If positions Is Nothing Then
                    doc.Editor.WriteMessage(vbLf & "The cover leaves no room inside the arc.")
                    Return
                End If
                ' Each bar is a section bar of its own, its crosshair turned to the centre.
                For Each position In positions
                    Dim bar As New SecBar(db, position, arc.Center.GetVectorTo(position), diameter_ud, isOverruling)
                    bar.DrawMe()
                Next
            End If
        End Sub

        ''' <summary>
        ''' The bars' centres on the arc, or around the whole circle when isCircle, at offset_ud
        ''' inside it, from its start point on. By spacing, the bars keep the spacing along the arc,
        ''' as SecBars does on a line: floor(length / spacing) + 1 bars; around a circle round(length
        ''' / spacing) bars share it evenly, since the last would meet the first. By number, the
        ''' first and last bars sit on the arc's ends, or the bars share the circle evenly. Nothing
        ''' when the offset reaches the centre.
        ''' </summary>
        Friend Shared Function GetPositionsOnArc(arc As CircularArc3d, offset_ud As Double, isCircle As Boolean,
                                                 mode As SecBars.SpacingMode, spacing_ud As Double, numberOfBars As Integer) As List(Of Point3d)
            Dim radius As Double = arc.Radius - offset_ud
            If radius <= 0 Then Return Nothing

            Dim sweep As Double = If(isCircle, 2 * Math.PI, arc.EndAngle - arc.StartAngle)
            Dim length As Double = radius * sweep
            Dim stepAngle As Double
            If mode = SecBars.SpacingMode.FixedSpacing Then
                If isCircle Then
                    numberOfBars = Math.Max(1, Convert.ToInt32(length / spacing_ud))
                    stepAngle = sweep / numberOfBars
                Else
                    numberOfBars = SecBars.NumberOfBarsBySpacing(length, spacing_ud)
                    stepAngle = spacing_ud / radius
                End If
            Else
                If isCircle Then
                    stepAngle = sweep / numberOfBars
                ElseIf numberOfBars > 1 Then
                    stepAngle = sweep / (numberOfBars - 1)
                End If
            End If

            Dim toStart As Vector3d = arc.Center.GetVectorTo(arc.StartPoint).GetNormal() * radius
            Dim positions As New List(Of Point3d)
            For index As Integer = 0 To numberOfBars - 1
                positions.Add(arc.Center + toStart.RotateBy(index * stepAngle, arc.Normal))
            Next
            Return positions
        End Function

    End Class

End Namespace
