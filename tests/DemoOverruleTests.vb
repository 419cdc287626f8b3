''' <summary>
''' The sample overrule commands: doubleLine, lineToCircleOverrule, myLineOverruleOn, DimensionLineOnOff,
''' and the attribute ones KeepStraight, KeepStraightSelective, DontKeepStraight, ActivateOverrule.
''' In a new drawing the first entity drawn gets handle E.
''' </summary>
Public Class DemoOverruleTests

    ''' <summary>
    ''' The first script toggles doubleLine on once, so the 0,0 to 100,0 line is shown as two copies
    ''' 5 above and 5 below, with its length 100 printed to two decimals at the midpoint (50,0). The
    ''' second script calls doubleLine twice, and the line is printed as stored with no overrule
    ''' drawing.
    ''' </summary>
    <Fact>
    Public Sub DoubleLineDrawsTwoParallelLinesAndTheLengthThenTogglesOff()
        Dim once = Session.Script("LINE", "0,0", "100,0", "", "doubleLine")
        Assert.Contains("line (0,5,0) (100,5,0)", once)
        Assert.Contains("line (0,-5,0) (100,-5,0)", once)
        Assert.Contains("text ""100.00"" at (50,0,0)", once)

        Dim twice = Session.Script("LINE", "0,0", "100,0", "", "doubleLine", "doubleLine")
        Assert.Contains("E AcDbLine layer 0 (0,0,0) (100,0,0)", twice)
        Assert.DoesNotContain("drawn by overrule", twice)
    End Sub

    <Fact>
    Public Sub LineToCircleOverruleDrawsTheLineAsACircle()
        ' The circle is centred on the line's midpoint (50,0), and its radius 50 is half the
        ' line's length of 100.
        Dim output = Session.Script("LINE", "0,0", "100,0", "", "lineToCircleOverrule")
        Assert.Contains("circle (50,0,0) r 50", output)
    End Sub

    <Fact>
    Public Sub MyLineOverruleOnTurnsAMovedLineRed()
        ' MOVE picks the line by its handle E and shifts it by 0,10. The stored entity then shows
        ' colour 1 and the moved points, so the overrule changes the line itself and not only how
        ' it is displayed.
        Dim output = Session.Script("LINE", "0,0", "100,0", "", "myLineOverruleOn", "MOVE", "E", "0,0", "0,10")
        Assert.Contains("E AcDbLine layer 0 colour 1 (0,10,0) (100,10,0)", output)
    End Sub

    <Fact>
    Public Sub DimensionLineOnOffLetsPolylinesDrawThemselvesThroughTheOverrule()
        ' The indented polyline under "drawn by overrule:" is the polyline's own geometry, with
        ' all three points, drawn through the overrule.
        Dim output = Session.Script("PLINE", "0,0", "100,0", "100,50", "", "DimensionLineOnOff")
        Assert.Contains("drawn by overrule:" & vbLf & "      polyline (0,0,0) (100,0,0) (100,50,0)", output)

        ' Calling the command a second time switches the overrule off again, so no overrule
        ' drawing appears.
        Dim twice = Session.Script("PLINE", "0,0", "100,0", "", "DimensionLineOnOff", "DimensionLineOnOff")
        Assert.DoesNotContain("drawn by overrule", twice)
    End Sub

    <Fact>
    Public Sub KeepStraightSelectiveKeepsTaggedAttributesHorizontalUntilDontKeepStraight()
        ' INSERT makes the block definition B (line F, attribute definition 10) and its reference 11.
        Dim tagged = {"INSERT", "B", "TAG", "0,0", "KeepStraightSelective", "11", "ROTATE", "11", "0,0", "30"}
        ' The reference is first tagged by its handle 11, then turned 30 degrees about the origin.
        ' The attribute's rotation stays 0, and the attribute carries the
        ' ADSK_ATTRIBUTE_ZERO_OVERRULE xdata.
        Dim kept = Session.Script(tagged)
        Assert.Contains("tag TAG ""TAG"" at (0.5,-0.866025,0) height 0.5 rotation 0" & vbLf &
                        "      xdata ADSK_ATTRIBUTE_ZERO_OVERRULE: Dummy text", kept)

        ' The same script is replayed and then extended, so after DontKeepStraight the second 30
        ' degree turn adds to the first. The block ends at 60, while the attribute ends at 0 + 30
        ' = 30 because the first turn was absorbed while it was kept straight.
        Dim released = Session.Script(tagged.Concat({"DontKeepStraight", "11", "ROTATE", "11", "0,0", "30"}).ToArray())
        Assert.Contains("block B at (0,0,0) rotation 60", released)
        Assert.Contains("tag TAG ""TAG"" at (0.866025,-0.5,0) height 0.5 rotation 30", released)
        Assert.DoesNotContain("xdata ADSK_ATTRIBUTE_ZERO_OVERRULE", released)
    End Sub

    <Fact>
    Public Sub KeepStraightKeepsEveryAttributeHorizontal()
        ' KeepStraight asks for no handle, yet the attribute of reference 11 stays at rotation 0
        ' while its block turns 30.
        Dim output = Session.Script("INSERT", "B", "TAG", "0,0", "KeepStraight", "ROTATE", "11", "0,0", "30")
        Assert.Contains("block B at (0,0,0) rotation 30", output)
        Assert.Contains("tag TAG ""TAG"" at (0.5,-0.866025,0) height 0.5 rotation 0", output)
    End Sub
End Class
