Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' What the scripts of AutoRebarXCommandsTests need that no command of the plug-in does: a bar as the
''' first release wrote it (its xdata without the last six fields, as a drawing saved then holds it).
''' </summary>
Public Class AutoRebarXCommandsFixtures

    <CommandMethod("OldLayout")>
    Public Sub OldLayout()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim bar = doc.Editor.GetEntity(New PromptEntityOptions("Select bar"))
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim values = tr.GetObject(bar.ObjectId, OpenMode.ForWrite).GetXDataForApplication("AReb.Rebar").AsArray().ToList()
            values.RemoveRange(11, 6)
            tr.GetObject(bar.ObjectId, OpenMode.ForWrite).XData = New ResultBuffer(values.ToArray())
            tr.Commit()
        End Using
    End Sub

End Class

''' <summary>
''' The commands of zalranex.AutoRebarX.Commands through the host, by their Commands.vb names. In
''' a new drawing the first object drawn gets handle 17. Settings are changed in arSettings, marks'
''' numbers in Edit.
''' </summary>
Public Class AutoRebarXCommandsTests
    Inherits SettingsRestored

    Private Shared ReadOnly TwoMarkedBars As String() = {"Rebar", "16", "0,0", "1000,0", "", "Rebar", "16", "0,500", "1000,500", "",
        "Mark", "17", "500,0", "500,300", "Mark", "18", "600,500", "600,800"}

    <Fact>
    Public Sub AutoRebarPrintsTheLabel()
        Dim output = Session.Script("AutoRebar")
        Assert.Contains("Command: AutoRebar" & vbLf & vbLf & "AutoRebar " & zalranex.AutoRebar.Version.CurrentRelease & " (Full)" & vbLf, output)
    End Sub

    <Fact>
    Public Sub WhileThePaletteIsShownRebarAndPolRebarTakeItsDiameterAndItsButtonsStartThem()
        Dim output = Session.Script("PLINE", "0,500", "500,500", "", "Palette", "BarSizeOrDiameter=True", "BarSize=No5", "RebarSpecialEndEnd=Coupler",
                                    "ButtonRebar", "0,0", "1000,0", "", "ButtonPolRebar", "E")
        Assert.Contains("  BarSize = No6 disabled", output)
        Assert.Contains("  Section = 20 disabled", output)
        Assert.DoesNotContain("Specify diameter", output)
        Assert.Contains("AcDbPolyline layer AutoRebar - Rebars (0,0,0) (1000,0,0)" & vbLf & "    xdata AReb.Rebar: 15.875 2 1 50 (1,0,0) 0 0 0 0 3 ", output)
        Assert.Contains("E AcDbPolyline layer AutoRebar - Rebars (0,500,0) (500,500,0)" & vbLf & "    xdata AReb.Rebar: 15.875 ", output)
    End Sub

    <Fact>
    Public Sub ArSettingsRefreshesThePalette()
        ' A change of units puts the units' defaults back, and the palette shows them.
        Dim output = Session.Script("Palette", "Section=12", "UnitSection=Centimeters", "Rebar", "0,0", "1000,0", "",
                                    "arSettings", "ComboBoxModelUnits=Meters", "ButtonOk")
        Dim palette = output.Substring(output.LastIndexOf("Dialog ""AutoRebar"":"))
        Assert.Contains("  Section = 12" & vbLf & "  UnitSection = Centimeters", output)
        Assert.Contains("  Section = 20" & vbLf & "  UnitSection = Millimeters", palette)
        Assert.True(output.IndexOf("Command: arSettings") < output.LastIndexOf("Dialog ""AutoRebar"":"))
    End Sub

    <Theory>
    <InlineData("none", "(200,0,0) bulge 0.359522 (37.8239,196.391,0)")>
    <InlineData("135° hook", "(104.289,35.3553,0) (157.322,-17.6777,0) bulge 0.668179 (200,0,0) bulge 0.359522")>
    Public Sub ALoopRunsRoundWithTheLapAndEndsInTheTermination(termination As String, start As String)
        ' Lap 40 x 10 = 400 (2 rad at radius 200): 8.28 rad in six arcs; a 135° hook is a bend of
        ' radius 25 and a straight of 75.
        Dim output = Session.Script("arSettings", "comboBoxTermination=" & termination, "ButtonOk", "Loop", "10", "0,0", "200")
        Assert.Contains("AcDbPolyline layer AutoRebar - Rebars " & start, output)
        Assert.Matches("\(-83.2294,181.859,0\)" & If(termination = "none", vbLf, " bulge 0.668179 \(-81.5434,135.696,0\) \(-11.2512,109.543,0\)" & vbLf) &
                       "    xdata AReb.Rebar: 10 2 1 50 \(1,0,0\) 0 0 0 0 0 B450C 0 0 0 0 0" & vbLf & "    xdata AReb.Loop: ", output)
    End Sub

    <Fact>
    Public Sub ASpiralIsItsSideViewInArcsThatNeverTurnBackNorPassItsEndsWithTheTopViewLoop()
        Dim output = Session.Script("SpiReb", "10", "0,0", "0,0", "SpiReb", "10", "0,0", "1000,0", "150", "100", "SpiReb", "10", "2000,0", "2015,0", "100", "200")
        ' An end point at the start ends the command there.
        Assert.Contains("Specify end point: 0,0" & vbLf & "Command: SpiReb", output)
        ' The close extra turns, the turns between and a spiral shorter than its extra turns: walked
        ' along its arcs, each bar runs on along the axis and stays between its picked ends.
        Dim bars = Regex.Matches(output, "AcDbPolyline layer AutoRebar - Rebars (\(0,150,0\) .*\(1000,150,0\)|\(2000,100,0\) .*\(2015,100,0\))" & vbLf)
        Assert.Equal(2, bars.Count)
        For Each bar As Match In bars
            Dim xs = WalkX(bar.Groups(1).Value)
            Assert.InRange(xs.Min(), xs(0) - 1, xs(0))
            Assert.InRange(xs.Max(), xs.Last(), xs.Last() + 1)
            Assert.All(Enumerable.Range(1, xs.Count - 1), Sub(i) Assert.True(xs(i) > xs.Take(i).Max() - 1, "turns back at " & xs(i)))
        Next
        Assert.Contains("(1000,150,0)" & vbLf & "    xdata AReb.Rebar: 10 ", output)
        Assert.Contains("xdata AReb.Spiral: ", output)
        Assert.Contains("AcDbCircle layer AutoRebar - Rebars center (1300,0,0) radius 150", output)
    End Sub

    ''' <summary>
    ''' The x of points along a printed polyline, each segment walked in twenty steps along its arc.
    ''' </summary>
    Private Shared Function WalkX(vertices As String) As List(Of Double)
        Dim matches = Regex.Matches(vertices, "\(([-\d.E]+),([-\d.E]+),0\)(?: bulge ([-\d.E]+))?")
        Dim xs As New List(Of Double) From {Val(matches(0).Groups(1).Value)}
        For i = 1 To matches.Count - 1
            Dim x = Val(matches(i - 1).Groups(1).Value), y = Val(matches(i - 1).Groups(2).Value)
            Dim dx = Val(matches(i).Groups(1).Value) - x, dy = Val(matches(i).Groups(2).Value) - y
            Dim sweep = 4 * Math.Atan(If(matches(i - 1).Groups(3).Success, Val(matches(i - 1).Groups(3).Value), 0))
            For f = 0.05 To 1.001 Step 0.05
                Dim chord = If(sweep = 0, f, Math.Sin(f * sweep / 2) / Math.Sin(sweep / 2)) * Math.Sqrt(dx * dx + dy * dy)
                xs.Add(x + chord * Math.Cos(Math.Atan2(dy, dx) + (f - 1) * sweep / 2))
            Next
        Next
        Return xs
    End Function

    <Fact>
    Public Sub ASpiralOfSegmentationOneIsAZWhoseExtraTurnsKeepThePitchAndWhoseLegsAllCrossTheAxis()
        Dim output = Session.Script("arSettings", "textBoxSegmentation=1", "checkBoxDrawLoop=False", "ButtonOk", "SpiReb", "10", "0,0", "200,0", "150", "100",
                                    "SpiReb", "8", "0,1000", "1000,1000", "150", "75")
        Assert.Contains("AcDbPolyline layer AutoRebar - Rebars (0,150,0) (50,-150,0) (100,150,0) (150,-150,0) (200,150,0)" & vbLf, output)
        Assert.DoesNotContain("AcDbCircle", output)
        ' A pitch closer than the bends fit in: no node is skipped, each leg crosses the axis up to the end point.
        Dim vertices = Regex.Matches(Regex.Match(output, "Rebars \(0,1150,0\) .*").Value, "\(([-\d.]+),([-\d.]+),0\)")
        Assert.All(Enumerable.Range(1, vertices.Count - 1), Sub(i) Assert.Equal(2000, Val(vertices(i).Groups(2).Value) + Val(vertices(i - 1).Groups(2).Value), 3))
        Assert.Equal(1000, Val(vertices(vertices.Count - 1).Groups(1).Value), 0)
    End Sub

    <Fact>
    Public Sub AMarkOnALoopGivesTheLoopsLength()
        Dim output = Session.Script("arSettings", "comboBoxTermination=none", "ButtonOk", "Loop", "10", "0,0", "200", "Mark", "17", "200,0", "400,0")
        ' 2 pi 200 + 400 = 1657.
        Assert.Contains("text ""L=1657""", output)
    End Sub

    <Fact>
    Public Sub TraceLinksDrawsEachLinkOnceAndHideLinksRemovesThem()
        Dim output = Session.Script(TwoMarkedBars.Concat({"TraceLinks", "HideLinks"}).ToArray())
        Assert.Contains("2 links traced.", output)
        Assert.Contains("2 links hidden.", output)
        Dim traced = Session.Script(TwoMarkedBars.Concat({"TraceLinks"}).ToArray())
        Assert.Contains("AcDbLine layer AutoRebar - Links (500,0,0) (500,150,0)", traced)
        Assert.Contains("AcDbLine layer AutoRebar - Links (500,500,0) (600,650,0)", traced)
    End Sub

    <Theory>
    <InlineData("1C", "No conflicts of mark numbers.")>
    <InlineData("1B", "Mark 1 is used for different bars: 1A (bar 17), 1B (bar 18)")>
    Public Sub TraceConflictsListsAndCirclesMarksWhoseNumberHasDifferentBars(mark As String, message As String)
        ' Mark 1 is on the first bar: number 1 given to the third mark (1C), on the first bar too, is
        ' no conflict; given to the mark of the second bar (1B) it is.
        Dim output = Session.Script(TwoMarkedBars.Concat({"Mark", "17", "700,0", "700,300", "Edit", mark, "TextBoxMarkNumber=1", "ButtonOk",
                                                          "TraceConflicts", "HideConflicts"}).ToArray())
        Assert.Contains(message, output)
        Assert.Contains(If(mark = "1C", "0", "2") & " conflicts hidden.", output)
        If mark = "1B" Then
            Dim traced = Session.Script(TwoMarkedBars.Concat({"Edit", "1B", "TextBoxMarkNumber=1", "ButtonOk", "TraceConflicts"}).ToArray())
            Assert.Contains("AcDbCircle layer AutoRebar - Conflicts center (600,650,0) radius 150", traced)
        End If
    End Sub

    <Fact>
    Public Sub RemoveGapsRenumbersInOrderKeepingSharedNumbers()
        ' Numbers 1, 2, 3 become 7, 2, 7: in order 2, 7, 7 -> 1, 2, 2.
        Dim output = Session.Script(TwoMarkedBars.Concat({"Mark", "17", "700,0", "700,300", "Edit", "1A", "TextBoxMarkNumber=7", "ButtonOk",
                                                          "Edit", "1C", "TextBoxMarkNumber=7", "ButtonOk",
                                                          "RemoveGaps"}).ToArray())
        Assert.Contains("3 marks renumbered.", output)
        Assert.Contains("xdata AReb.Mark: 2 17 ", output)
        Assert.Contains("xdata AReb.Mark: 1 18 ", output)
        Assert.Equal(2, Regex.Matches(output, "xdata AReb.Mark: 2 ").Count)
    End Sub

    <Fact>
    Public Sub UpgradeGivesABarOfTheOlderLayoutTheNewFieldsAndCountsEveryObject()
        ' The line after the marks is not AutoRebar's.
        Dim output = Session.Script(TwoMarkedBars.Concat({"LINE", "0,-500", "1000,-500", "", "OldLayout", "17", "Upgrade"}).ToArray())
        Assert.Contains("4 AutoRebar objects upgraded, 1 of them from an older layout.", output)
        Assert.Contains("xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C 0 0 0 0 0 1A" & vbLf, output)
        Assert.Contains("xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C 0 0 0 0 0 1B" & vbLf, output)
    End Sub

    ''' <summary>
    ''' A bar of the older layout reads as the first release wrote it: a new mark on it is linked
    ''' after the mark it already had, and nothing fails on the way.
    ''' </summary>
    <Fact>
    Public Sub ABarOfTheOlderLayoutIsMarkedKeepingItsLinkedMark()
        Dim output = Session.Script(TwoMarkedBars.Concat({"OldLayout", "17", "Mark", "17", "700,0", "700,-300"}).ToArray())
        Assert.Contains("xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C 0 0 0 0 0 1A 1C" & vbLf, output)
        Assert.DoesNotContain("*Error*", output)
    End Sub

End Class
