Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' The commands whose class is in src, run by their Commands.vb names, and the rules they rest on.
''' In a new drawing the bar drawn first gets handle 18, the next object 19 or, after a mark on
''' the first bar, 1A.
''' </summary>
Public Class CommandsInSrcTests
    Inherits SettingsRestored

    Private Shared ReadOnly Bar As String() = {"Rebar", "16", "0,0", "1000,0", "1000,500", ""}
    Private Shared ReadOnly MarkedBar As String() = Bar.Concat({"Mark", "18 500,0", "500,100", "900,100"}).ToArray()

    <Fact>
    Public Sub RebarUndoInStaticModeTakesBackTheLastVertexAndItsBend()
        Dim output = Session.Script({"arSettings", "CheckBoxIsOverruling=False", "ButtonOk"}.Concat(Bar.Take(5)).Concat({"Undo", ""}).ToArray())
        Assert.DoesNotContain("*Error*", output)
        Assert.Contains("AcDbPolyline layer AutoRebar - exploded Rebars (0,0,0) (1000,0,0)" & vbLf, output)
        Assert.Contains("AcDbText layer 0 ""1000""", output)
        Assert.DoesNotContain("""508""", output)
    End Sub

    ''' <summary>
    ''' A node in line with the last straight, or too near for the bend (radius 40 for 16 mm), adds
    ''' nothing; Undo then takes back the node before it, in both modes.
    ''' </summary>
    <Theory>
    <InlineData("1000,800", "True")>
    <InlineData("1030,500", "True")>
    <InlineData("1030,500", "False")>
    Public Sub RebarRefusesANodeItCannotBendTo(node As String, overruling As String)
        Dim output = Session.Script({"arSettings", "CheckBoxIsOverruling=" & overruling, "ButtonOk"}.Concat(Bar.Take(5)).Concat({node, "Undo", ""}).ToArray())
        Assert.Matches("AcDbPolyline layer AutoRebar - (exploded )?Rebars \(0,0,0\) \(1000,0,0\)" & vbLf, output)
    End Sub

    <Fact>
    Public Sub PolRebarMakesAPolylineABarOnceOnly()
        Dim output = Session.Script("PLINE", "0,0", "1000,0", "", "polRebar", "12", "E", "polRebar", "12", "E", "*Cancel*")
        Assert.Contains("E AcDbPolyline layer AutoRebar - Rebars (0,0,0) (1000,0,0)" & vbLf & "    xdata AReb.Rebar: 12 ", output)
        ' The second time the bar is refused and the prompt repeats until Esc.
        Assert.Single(Regex.Matches(output, "Select polyline: E" & vbLf & "Select polyline: \*Cancel\*"))
    End Sub

    <Fact>
    Public Sub ChairIsOneBarOfFeetLegsAndTop()
        Dim output = Session.Script("Chair", "12", "400", "1000", "500", "0,0")
        Assert.Contains("Specify body width (Millimeters) <500.0000>: 500", output)
        Assert.Contains("AcDbPolyline layer AutoRebar - Rebars (0,0,0) (257.387,-257.387,0) bulge 0.668179 (308.6,-236.174,0) " &
                        "(308.6,721.826,0) (796.6,721.826,0) (796.6,-257.262,0) bulge 0.198912 (805.387,-278.475,0) (1077.69,-550.774,0)" & vbLf &
                        "    xdata AReb.Rebar: 12 ", output)
    End Sub

    <Fact>
    Public Sub AVariableMarkTakesTheNextNumberAndBothLengths()
        Dim output = Session.Script(MarkedBar.Concat({"Rebar", "12", "0,1000", "2000,1000", "",
                                                      "Mark", "1B", "Variable", "18", "0,1200", "500,1200"}).ToArray())
        Assert.Contains("Specify insertion point or [Variable]: Variable" & vbLf & "Select second Rebar for variable Mark: 18" & vbLf &
                        "Specify insertion point: 0,1200", output)
        Assert.Contains("1C AcDbLine layer AutoRebar - Marks (0,1200,0) (500,1200,0)" & vbLf & "    xdata AReb.Mark: 2 1B 1 18 ", output)
        Assert.Contains("text ""L=2000~1483""", output)
    End Sub

    <Fact>
    Public Sub ALinkedMarkCountsItsBarsAlongTheDimension()
        Dim output = Session.Script(MarkedBar.Concat({"Edit", "1A", "TextBoxSpacing_cu=200", "ButtonOk", "DIMLINEAR", "0,0", "1000,0", "500,-300",
                                                      "LinkMarkToDimension", "1A", "1B"}).ToArray())
        Assert.Contains("Range = 1000 mm", output)
        Assert.Contains("text ""N=6""", output)
    End Sub

    <Fact>
    Public Sub ACalloutShowsTheMarksLabelAlongItsRotation()
        Dim output = Session.Script(MarkedBar.Concat({"PlaceCallout", "1A", "2000,0", "2000,500"}).ToArray())
        Assert.Contains("1C AcDbLine layer AutoRebar - Calls (2000,0,0) (2000,500,0)" & vbLf & "    xdata AReb.Call: 1 0 0 0 0 1A 50" & vbLf &
                        "    drawn by overrule:" & vbLf & "      text ""1"" at (1975,50,0)", output)
        Assert.Contains("text ""∅16"" at (1975,225,0)", output)
    End Sub

    <Fact>
    Public Sub BBSAsksItsPlaceOnceAndIsRebuiltOnEachRun()
        Dim output = Session.Script(Bar.Concat({"Rebar", "12", "0,1000", "2000,1000", "", "Mark", "18 500,0", "500,100", "900,100",
                                                "BBS", "5000,0", "Mark", "19 500,1000", "500,1100", "900,1100", "BBS"}).ToArray())
        Assert.Single(Regex.Matches(output, "Specify insertion point:"))
        Assert.Single(Regex.Matches(output, "AcDbBlockReference layer AutoRebar - BBS block AutoRebar_BBS at \(5000,0,0\)"))
        Dim table = output.Substring(output.IndexOf("Block AutoRebar_BBS:"))
        For Each cell In {"Mark", "∅", "Shape", "Length", "QTY", "Mass", "% of", "Notes", "∅16", "1483", "2.34", "∅12", "2000", "1.78", "43.1%", "Total mass = 4 kg"}
            Assert.Contains("""" & cell & """", table)
        Next
        Assert.Single(Regex.Matches(table, """∅16"""))
    End Sub

    ''' <summary>
    ''' Two marks with one number on one bar are one row with both counts; a third on another bar
    ''' is a conflict: a warning, and the row keeps the mark met first.
    ''' </summary>
    <Fact>
    Public Sub BBSSumsMarksOfOneBarAndWarnsOfANumberOnTwoBars()
        Dim output = Session.Script(MarkedBar.Concat({"COPY", "1A", "0,0", "0,300", "Rebar", "12", "0,1000", "2000,1000", "",
                                                      "Mark", "1C 500,1000", "500,1100", "900,1100", "Edit", "1D", "TextBoxMarkNumber=1", "ButtonOk",
                                                      "BBS", "5000,0"}).ToArray())
        Assert.Contains("WARNING: a conflit of Mark numbers has been detected. Two Marks share the same position n. 1", output)
        Dim table = output.Substring(output.IndexOf("Block AutoRebar_BBS:"))
        Assert.Contains("""4.68""", table)
        Assert.DoesNotContain("∅12", table)
    End Sub

    <Fact>
    Public Sub SelBBSTabulatesOnlyTheSelectedMarks()
        Dim output = Session.Script(MarkedBar.Concat({"Rebar", "12", "0,1000", "2000,1000", "",
                                                      "Mark", "1B 500,1000", "500,1100", "900,1100", "selBBS", "5000,0", "1C",
                                                      "selBBS", "*Cancel*"}).ToArray())
        Assert.Contains("Select marks: 1C", output)
        ' The cancelled selection leaves the table as it was.
        Dim table = output.Substring(output.IndexOf("Block AutoRebar_BBS:"))
        Assert.Contains("""∅12""", table)
        Assert.DoesNotContain("∅16", table)
    End Sub

    ''' <summary>
    ''' The fields are parted by the culture's list separator; with ";" the decimal mark becomes a
    ''' comma, and with a separator other than "," or ";" the number fields stay empty.
    ''' </summary>
    <Theory>
    <InlineData("en-US", "", "Mark,Diameter [mm],Length [mm],QTY,Mass [kg],%Mass/TOT,Notes|1,16,1483,2,4.68,100%,|")>
    <InlineData("de-DE", "", "Mark;Diameter [mm];Length [mm];QTY;Mass [kg];%Mass/TOT;Notes|1;16;1483;2;4,68;100%;|")>
    <InlineData("en-US", "|", "Mark|Diameter [mm]|Length [mm]|QTY|Mass [kg]|%Mass/TOT|Notes|1|||2||||")>
    Public Sub BarListWritesOneRowPerMark(culture As String, separator As String, csv As String)
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "barlist-" & Guid.NewGuid().ToString("N") & ".csv")
        Try
            Dim output = Session.Script(MarkedBar.Concat({"COPY", "1A", "0,0", "0,300", "Culture", culture, separator, "BarList", file}).ToArray())
            Assert.Contains("Export Bar List", output)
            Assert.Equal(csv, IO.File.ReadAllText(file).Replace(vbCrLf, "|"))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    ''' <summary>
    ''' Two copies of a mark with their own notes make one row, the notes joined with "; ": where
    ''' ";" parts the fields, they are quoted to stay one.
    ''' </summary>
    <Fact>
    Public Sub BarListQuotesMergedNotesThatHoldTheSeparator()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "barlist-" & Guid.NewGuid().ToString("N") & ".csv")
        Try
            Session.Script(MarkedBar.Concat({"Edit", "1A", "TextBoxDescription=top", "ButtonOk", "COPY", "1A", "0,0", "0,300",
                                             "Edit", "1B", "TextBoxDescription=bottom", "ButtonOk", "Culture", "de-DE", "", "BarList", file}).ToArray())
            Assert.EndsWith("1;16;1483;2;4,68;100%;""top; bottom""" & vbCrLf, IO.File.ReadAllText(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub EditScaleRedrawsTheObjectsAtTheNewScale()
        Dim output = Session.Script(MarkedBar.Concat({"EditScale", "18 1A", "100"}).ToArray())
        Assert.Contains("xdata AReb.Rebar: 16 2 1 100 ", output)
        Assert.Contains("xdata AReb.Mark: 1 18 0 0  100 ", output)
        Assert.Contains("arc (675,283,0) r 175", output)
    End Sub

    <Fact>
    Public Sub ExplodeSelLeavesPlainEntities()
        Dim output = Session.Script(MarkedBar.Concat({"PlaceCallout", "1A", "2000,0", "2500,0", "ExplodeSel", "18 1A 1C"}).ToArray())
        Dim drawing = output.Substring(output.IndexOf("Block *Model_Space:"))
        Assert.DoesNotContain("xdata", drawing)
        Assert.Contains("AcDbPolyline layer AutoRebar - exploded Rebars (0,0,0) (960,0,0) bulge 0.414214 (1000,40,0) (1000,500,0)", drawing)
        Assert.Contains("AcDbText layer AutoRebar - exploded Marks ""L=1483""", drawing)
        Assert.Contains("AcDbText layer AutoRebar - exploded Calls ""∅16""", drawing)
    End Sub

    <Fact>
    Public Sub ExplodeAllAsksThenLeavesOnlyPlainEntities()
        Dim output = Session.Script(MarkedBar.Concat({"PlaceCallout", "1A", "2000,0", "2500,0", "BBS", "5000,0", "ExplodeAllObjects", "No"}).ToArray())
        Assert.Contains("Dialog ""AReb.AutoRebar"":", output)
        Dim drawing = output.Substring(output.IndexOf("Block *Model_Space:"))
        Assert.DoesNotContain("xdata", drawing)
        Assert.DoesNotContain("AcDbBlockReference", drawing)
        For Each layer In {"Rebars", "Marks", "Calls", "BBS"}
            Assert.Contains("layer AutoRebar - exploded " & layer & " ", drawing)
        Next
    End Sub

    ''' <summary>
    ''' The end nearer the pick, measured along the bar, gets the new vertex or loses its own.
    ''' </summary>
    <Theory>
    <InlineData("Append", "18 100,0", "-500,0", "(-500,0,0) (0,0,0) (1000,0,0) (1000,500,0)")>
    <InlineData("Remove", "18 100,0", "", "(1000,0,0) (1000,500,0)")>
    <InlineData("Remove", "18 1000,100", "", "(0,0,0) (1000,0,0)")>
    Public Sub AppendAndRemoveWorkAtTheNearerEnd(command As String, pick As String, node As String, vertices As String)
        Dim output = Session.Script(Bar.Concat({command, pick, node}).ToArray())
        Assert.Contains("18 AcDbPolyline layer AutoRebar - Rebars " & vertices & vbLf, output)
    End Sub

    <Fact>
    Public Sub RemoveErasesATwoVertexBar()
        Dim output = Session.Script("Rebar", "16", "0,0", "1000,0", "", "Remove", "17")
        Assert.DoesNotContain("AcDbPolyline", output)
    End Sub

    ''' <summary>
    ''' In the default (overruled) mode too, a node is refused when its bend would use up the
    ''' straight before it: 500,0 to 500,70 keeps 30 after the first bend, the second needs 40.
    ''' </summary>
    <Fact>
    Public Sub RebarRefusesANodeWhoseBendUsesUpTheStraightBefore()
        Dim output = Session.Script("Rebar", "16", "0,0", "500,0", "500,70", "0,70", "")
        Assert.Contains("AcDbPolyline layer AutoRebar - Rebars (0,0,0) (500,0,0) (500,70,0)" & vbLf, output)
    End Sub

    ''' <summary>
    ''' After Remove took the hook off, the vertex Append adds at that end is reached by a straight.
    ''' </summary>
    <Fact>
    Public Sub AppendAfterARemovedHookAddsAStraight()
        Dim output = Session.Script("Rebar", "12", "0,0", "1000,0", "Bending", "90", "1030,500", "Hook", "Right", "",
                                    "Remove", "1A 1090,500", "Append", "1A 1030,500", "1030,800")
        Assert.Contains("(1030,30,0) (1030,500,0) (1030,800,0)" & vbLf, output)
    End Sub

    ''' <summary>
    ''' Equal bars have equal shapes in the schedule, wherever they lie in the drawing.
    ''' </summary>
    <Fact>
    Public Sub BBSDrawsEqualBarsWithEqualShapesAwayFromTheOrigin()
        Dim output = Session.Script("Rebar", "16", "0,0", "2000,0", "", "Rebar", "16", "20000,20000", "22000,20000", "",
                                    "Mark", "17 1000,0", "1000,200", "1500,200", "Mark", "18 21000,20000", "21000,20200", "21500,20200",
                                    "BBS", "3000,-5000")
        Dim table = output.Substring(output.IndexOf("Block AutoRebar_BBS:"))
        Assert.Equal(2, Regex.Matches(table, "AcDbPolyline layer AutoRebar - BBS \(1016.67,(-[\d.]+),0\) \(3100,\1,0\)" & vbLf).Count)
    End Sub

    ''' <summary>
    ''' Enter at selBBS's "Select marks" leaves the table as it was; a cancel at selBarList's ends
    ''' it before the file is asked for.
    ''' </summary>
    <Fact>
    Public Sub SelBBSAndSelBarListEndOnAnEmptyOrCancelledSelection()
        Dim output = Session.Script(MarkedBar.Concat({"BBS", "5000,0", "selBBS", "", "selBarList", "*Cancel*"}).ToArray())
        Assert.Contains("""∅16""", output.Substring(output.IndexOf("Block AutoRebar_BBS:")))
        Assert.DoesNotContain("Export Bar List", output)
    End Sub

End Class

''' <summary>
''' Test commands for the host: ExplodeAllObjects runs ExplodeAll behind its licence check; Culture sets
''' the culture, and optionally its list separator, that the commands run in afterwards.
''' </summary>
Public Class CommandsInSrcCommands

    ''' <summary>The code of ExplodeAll that runs after its licence check.</summary>
    <CommandMethod("ExplodeAllObjects")>
    Public Sub ExplodeAllObjects()
        Call New zalranex.AutoRebar.CommandExplodeAll().ExplodeAllObjects()
    End Sub

    <CommandMethod("Culture")>
    Public Sub Culture()
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        Dim culture = CType(CultureInfo.GetCultureInfo(ed.GetString(New PromptStringOptions("Culture")).StringResult).Clone(), CultureInfo)
        Dim separator = ed.GetString(New PromptStringOptions("List separator")).StringResult
        If separator <> "" Then culture.TextInfo.ListSeparator = separator
        Threading.Thread.CurrentThread.CurrentCulture = culture
    End Sub

End Class
