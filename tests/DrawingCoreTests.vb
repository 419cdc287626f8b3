Imports System.Text.RegularExpressions

''' <summary>
''' The drawing core: a bar drawn by Rebar in both modes, a mark on it, and what the overrules and
''' the events do to them. In a new drawing the bar drawn first gets handle 18 and the mark on it 1A.
''' </summary>
Public Class DrawingCoreTests
    Inherits SettingsRestored

    Private Shared ReadOnly Bar As String() = {"Rebar", "16", "0,0", "1000,0", "1000,500", ""}
    Private Shared ReadOnly MarkedBar As String() = Bar.Concat({"Mark", "18 500,0", "500,100", "900,100"}).ToArray()
    Private Const BarXdata As String = "    xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C 0 0 0 0 0"

    <Fact>
    Public Sub InOverruleModeABarIsOnePolylineWithBarXdata()
        Dim output = Session.Script(Bar)
        Assert.Contains("18 AcDbPolyline layer AutoRebar - Rebars (0,0,0) (1000,0,0) (1000,500,0)" & vbLf & BarXdata & vbLf, output)
        Assert.DoesNotContain("AcDbText", output)
    End Sub

    <Fact>
    Public Sub InStaticModeABarIsItsOutlineDimensionTextsAndEndDetails()
        ' Ends from the palette: a cross section at the start, a coupler at the end; while it is shown
        ' the bar takes the palette's diameter, so Rebar does not ask for it.
        Dim output = Session.Script("arSettings", "CheckBoxIsOverruling=False", "ButtonOk", "Palette", "Section=16",
                                     "RebarSpecialEndStart=Section", "RebarSpecialEndEnd=Coupler", "Rebar", "0,0", "1000,0", "1000,500", "")
        ' One outline: the one drawn for the first section was erased when the second was added.
        Assert.Single(Regex.Matches(output, "AcDbPolyline layer AutoRebar - exploded Rebars"))
        Assert.Contains("AcDbPolyline layer AutoRebar - exploded Rebars (0,0,0) (960,0,0) bulge 0.414214 (1000,40,0) (1000,500,0)", output)
        Assert.Contains("AcDbText layer 0 ""1008""", output)
        Assert.Contains("AcDbText layer 0 ""508""", output)
        Assert.Contains("AcDbCircle layer AutoRebar - hiddenBars center (0,0,0) radius 8", output)
        Assert.Contains("AcDbPolyline layer AutoRebar - hiddenBars (1016,468,0) (1016,532,0) (984,532,0) (984,468,0) closed", output)
        Assert.DoesNotContain("AReb.Rebar", output)
    End Sub

    <Fact>
    Public Sub AMarkOnABarDrawsItsBubbleAndLabelWithTheBarsLength()
        Dim output = Session.Script(MarkedBar)
        Assert.Contains(BarXdata & " 1A" & vbLf, output)
        Assert.Contains("1A AcDbLine layer AutoRebar - Marks (500,100,0) (900,100,0)" & vbLf &
                        "    xdata AReb.Mark: 1 18 0 0  50 1 1 0 0 0 0 0" & vbLf &
                        "    drawn by overrule:" & vbLf &
                        "      text ""1"" at (550,133,0)", output)
        Assert.Contains("arc (587.5,195.5,0) r 87.5", output)
        Assert.Contains("text ""∅16""", output)
        Assert.Contains("text ""L=1483""", output)
        Assert.DoesNotContain("NOT FOUND", output)
    End Sub

    <Fact>
    Public Sub CopyingAMarkWithItsBarLinksTheCopiedMarkToTheBar()
        Dim output = Session.Script(MarkedBar.Concat({"COPY", "18 1A", "0,0", "0,2000"}).ToArray())
        Assert.Contains("1C AcDbLine layer AutoRebar - Marks (500,2100,0) (900,2100,0)", output)
        Assert.Contains("18 AcDbPolyline layer AutoRebar - Rebars (0,0,0) (1000,0,0) (1000,500,0)" & vbLf & BarXdata & " 1A 1C" & vbLf, output)
    End Sub

    ''' <summary>
    ''' Once: the events are attached by the start, which runs with the first AutoRebar command only.
    ''' </summary>
    <Fact>
    Public Sub AfterACommandChangesABarItsMarksAreRefreshedOnce()
        Dim output = Session.Script(MarkedBar.Concat({"Watch", "Append", "18 1000,400", "1500,500"}).ToArray())
        Assert.Single(Regex.Matches(output, "Redrawn 1A"))
        Assert.Contains("text ""L=1966""", output)
    End Sub

End Class
