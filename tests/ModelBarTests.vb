''' <summary>
''' The bars built on the model classes, run through the host by their Commands.vb names:
''' offRebar, Stirrup, offStirrup, Crosstie, Crosshair, the Crosshairs rows and LinkCrosshairs;
''' then the rules they rest on. Marks are made by "Mark" (Select rebar, insertion point, end
''' point), schedules by "BBS"; settings are changed in arSettings.
''' </summary>
Public Class ModelBarTests
    Inherits SettingsRestored

    Private Shared Function Lines(text As String) As String()
        Return If(text = "", {}, text.Split("|"c))
    End Function

    <Fact>
    Public Sub OffRebarDrawsTheBarAtTheCoverFromTheEdgeAndAMarkMeasuresIt()
        Dim output = Session.Script("offRebar", "16", "30", "0,0", "1000,0", "1000,500", "", "Mark", "18 500,38", "500,100", "900,100")
        ' The axis 30 + 16 / 2 = 38 from both sides; the offset is kept in the bar's xdata.
        Assert.Contains("18 AcDbPolyline layer AutoRebar - Rebars (0,38,0) (962,38,0) (962,500,0)" & vbLf &
                        "    xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C 38 0 0 0 0 ", output)
        Assert.Contains("text ""L=1407""", output)
    End Sub

    <Theory>
    <InlineData("arSettings|CheckBoxTrimEnd2=True|CheckBoxDrawConcreteEdge=True|ButtonOk", "0,0|1000,0", "(0,38,0) (970,38,0)", "38 1 0 1 0")>
    Public Sub AnOffsetBarLiesLeftOfTheEdgeAsDrawnAndATrimmedEndOneCoverIn(settings As String, edge As String, nodes As String, xdata As String)
        Dim output = Session.Script(Lines(settings).Concat({"offRebar", "16", "30"}).Concat(Lines(edge)).Concat({""}).ToArray())
        Assert.Contains("AcDbPolyline layer AutoRebar - Rebars " & nodes & vbLf & "    xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C " & xdata & vbLf, output)
        Assert.Equal(settings.Contains("DrawConcreteEdge"), output.Contains("AcDbPolyline layer 0 (0,0,0) (1000,0,0)"))
    End Sub

    <Fact>
    Public Sub StirrupIsAClosedBarHookedAtTheFirstCornerAndTheScheduleCountsIt()
        Dim output = Session.Script("Stirrup", "10", "0,500", "300,0", "Mark", "17 295,200", "400,200", "600,200", "BBS", "1000,0")
        ' The corners are the stirrup's outer faces: its axis 5 inside them, both hooks at the top left.
        Assert.Contains("17 AcDbPolyline layer AutoRebar - Rebars (65.3553,399.289,0) (-30.3553,495,0) (295,495,0) (295,5,0) (5,5,0) (5,530.355,0) (100.711,434.645,0)" & vbLf &
                        "    xdata AReb.Rebar: 10 2 1 50 (1,0,0) 0 0 0 0 0 B450C 0 0 0 0 0 ", output)
        Assert.Contains("    xdata AReb.Stirrup: ", output)
        Assert.Contains("AcDbText layer AutoRebar - BBS ""300"" ", output)
        Assert.Contains("AcDbText layer AutoRebar - BBS ""500"" ", output)
        Assert.Contains("AcDbText layer AutoRebar - BBS ""1746"" ", output)
        Assert.Contains("AcDbText layer AutoRebar - BBS ""1"" at (3958.33,-1166.67,0)", output)
    End Sub

    <Fact>
    Public Sub OffStirrupLiesAtTheCoverInsideTheConcreteAndKeepsItsOffset()
        Dim output = Session.Script("offStirrup", "10", "30", "0,500", "300,0", "Mark", "17 265,200", "400,200", "600,200")
        Assert.Contains("17 AcDbPolyline layer AutoRebar - Rebars (95.3553,369.289,0) (-0.355339,465,0) (265,465,0) (265,35,0) (35,35,0) (35,500.355,0) (130.711,404.645,0)" & vbLf &
                        "    xdata AReb.Rebar: 10 2 1 50 (1,0,0) 0 0 0 0 0 B450C 35 0 0 0 0 ", output)
        Assert.Contains("text ""L=1506""", output)
    End Sub

    ''' <summary>
    ''' With a 10 bar the bend radius is 25: a side of the axis must be longer than two radii.
    ''' </summary>
    <Theory>
    <InlineData("Stirrup|10|0,0|60,60", False)>
    Public Sub AStirrupTooSmallForItsBendsIsRefused(script As String, drawn As Boolean)
        Dim output = Session.Script(Lines(script))
        Assert.Equal(drawn, output.Contains("AcDbPolyline"))
        Assert.Equal(Not drawn, output.Contains("The stirrup is too small for its bends: nothing drawn."))
    End Sub

    <Fact>
    Public Sub CrosstieHooksAroundTwoBarsAndAMarkMeasuresIt()
        Dim output = Session.Script("Crosstie", "10", "20", "20", "0,0", "300,0", "Mark", "17 100,25", "100,100", "400,100")
        ' A 135 degree hook around bar 1 and a 90 degree hook at bar 2, the settings' angles.
        Assert.Contains("17 AcDbPolyline layer AutoRebar - Rebars (45.3553,-70.7107,0) (-50.3553,25,0) (315,25,0) (315,-75,0)" & vbLf &
                        "    xdata AReb.Rebar: 10 2 1 50 (1,0,0) 0 0 0 0 0 B450C 0 0 0 0 0 ", output)
        Assert.Contains("text ""L=528""", output)
    End Sub

    <Fact>
    Public Sub TheCrosstieHookAnglesComeFromTheSettings()
        Dim output = Session.Script("arSettings", "ComboBoxCrosstieHookAngle1=180°", "ComboBoxCrosstieHookAngle2=90°", "ButtonOk",
                                    "Crosstie", "10", "20", "20", "0,0", "300,0")
        ' A half turn around bar 1, a right angle at bar 2.
        Assert.Contains("AcDbPolyline layer AutoRebar - Rebars (85,-25,0) (10,-25,0) bulge -1 (10,25,0) (315,25,0) (315,-75,0)", output)
    End Sub

    <Fact>
    Public Sub CrosshairIsOneSectionBarWithTheCrosshairTheSettingsChoose()
        Dim output = Session.Script("Crosshair", "16", "100,100", "arSettings", "CheckBoxIsOverruling=False", "ComboBoxCrossHairs=internal +", "ButtonOk",
                                    "Crosshair", "16", "0,1000")
        Assert.Contains("AcDbPoint layer AutoRebar - SecBars (100,100,0)" & vbLf & "    xdata AReb.SecBar: (1,0,0) 16", output)
        ' Static, an internal plus: the circle and two lines across it.
        Assert.Contains("AcDbCircle layer AutoRebar - invisible center (0,1000,0) radius 8", output)
        Assert.Contains("(-8,1000,0) (8,1000,0)", output)
        Assert.Contains("(0,992,0) (0,1008,0)", output)
    End Sub

    <Fact>
    Public Sub ARowAtTheCoverFromTheEdgeIsOneLine()
        Dim output = Session.Script("offLinCrosshairs", "16", "30", "0,-500", "1000,-500", "Number of bars", "5")
        Assert.Contains("F AcDbLine layer AutoRebar - SecBars (0,-462,0) (1000,-462,0)" & vbLf & "    xdata AReb.SecBars: 16 1 0 5", output)
    End Sub

    <Fact>
    Public Sub LinkCrosshairsGivesTheMarkTheBarsOfRowsAndSingleSectionBarsAndTheScheduleCountsThem()
        Dim output = Session.Script("Rebar", "16", "0,0", "1000,0", "", "linCrosshairs", "16", "0,-500", "1000,-500", "200",
                                    "Crosshair", "16", "0,-1000", "Crosshair", "16", "200,-1000",
                                    "Mark", "17 500,0", "500,100", "900,100", "LinkCrosshairs", "1D", "19 1A 1B", "BBS", "0,-3000")
        Assert.Contains("Number of bars = 8", output)
        Assert.Contains("AcDbText layer AutoRebar - BBS ""8"" at (3958.33,-1166.67,0)", output)
    End Sub

    <Theory>
    <InlineData("150", "(0,0,0)|(150,0,0)|(300,0,0)|(450,0,0)|(600,0,0)|(750,0,0)|(900,0,0)")>
    <InlineData("Number of bars|5", "(0,0,0)|(250,0,0)|(500,0,0)|(750,0,0)|(1000,0,0)")>
    Public Sub ARowTakesASpacingOrANumberOfBars(answers As String, centers As String)
        Dim output = Session.Script({"arSettings", "CheckBoxIsOverruling=False", "ButtonOk", "linCrosshairs", "16", "0,0", "1000,0"}.Concat(Lines(answers)).ToArray())
        Dim drawn = Text.RegularExpressions.Regex.Matches(output, "AcDbCircle layer AutoRebar - invisible center (\S+) radius 8").
            Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value)
        Assert.Equal(Lines(centers), drawn)
    End Sub

    ''' <summary>
    ''' A half circle of radius 1000: by number the end bars sit on its ends, by spacing none passes
    ''' its end (3142 / 1200 gives 2 spacings); around the circle
    ''' the bars share it evenly, by number or by spacing (6283 / 1571 rounds to 4); the off variant
    ''' moves them one offset (30 + 8) inside.
    ''' </summary>
    <Theory>
    <InlineData("arcCrosshairs|16", "Number of bars|5", "(1000,0,0)|(707.107,707.107,0)|(0,1000,0)|(-707.107,707.107,0)|(-1000,0,0)")>
    <InlineData("arcCrosshairs|16", "1200", "(1000,0,0)|(362.358,932.039,0)|(-737.394,675.463,0)")>
    <InlineData("cirCrosshairs|16", "1571", "(1000,0,0)|(0,1000,0)|(-1000,0,0)|(0,-1000,0)")>
    <InlineData("offCirCrosshairs|16|30", "Number of bars|4", "(962,0,0)|(0,962,0)|(-962,0,0)|(0,-962,0)")>
    Public Sub BarsGoAlongAnArcOrAroundACircle(command As String, answers As String, points As String)
        Dim output = Session.Script(Lines(command).Concat({"1000,0", "0,1000", "-1000,0"}).Concat(Lines(answers)).ToArray())
        Dim drawn = Text.RegularExpressions.Regex.Matches(output, "AcDbPoint layer AutoRebar - SecBars (\S+)").
            Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value)
        Assert.Equal(Lines(points), drawn)
    End Sub

End Class
