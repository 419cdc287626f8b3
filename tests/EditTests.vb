''' <summary>
''' Edit: each AutoRebar object opens its editor, OK writes the edited values to it and it is
''' redrawn with them; anything else goes to AutoCAD's own commands.
''' </summary>
Public Class EditTests

    ''' <summary>
    ''' The bar drawn first gets handle 18; the empty answer ends the point prompt.
    ''' </summary>
    Private Shared ReadOnly Bar As String() = {"Rebar", "16", "0,0", "1000,0", "1000,500", ""}
    ''' <summary>
    ''' The mark picks bar 18 at 500,0 and gets handle 1A.
    ''' </summary>
    Private Shared ReadOnly MarkedBar As String() = Bar.Concat({"Mark", "18 500,0", "500,100", "900,100"}).ToArray()
    ''' <summary>
    ''' This is the xdata of an unedited bar with no mark, used to prove that nothing was written.
    ''' </summary>
    Private Const BarXdata As String = "xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C 0 0 0 0 0"
    ''' <summary>A section bar of 16 at 0,0 (F) and a row of them by 200 from 0,100 to 1000,100 (17).</summary>
    Private Shared ReadOnly SectionBars As String() = {"Crosshair", "16", "0,0", "linCrosshairs", "16", "0,100", "1000,100", "200"}

    ''' <summary>
    ''' The helper appends further answers to a prepared script such as MarkedBar, and each call
    ''' runs as one script.
    ''' </summary>
    Private Shared Function Script(first As String(), ParamArray more As String()) As String
        Return Session.Script(first.Concat(more).ToArray())
    End Function

    <Fact>
    Public Sub ABarIsEditedInFormEditRebarAndItsMarkFollows()
        ' Watch makes every redraw show up as a "Redrawn <handle>" line.
        Dim output = Script(MarkedBar, "Watch", "Edit", "18", "TextBoxDiameter=20", "TextBoxTypeOfSteel=B500B",
                            "CheckBox_Cover=True", "TextBox_Cover=30", "CheckBoxTrimEnd1=True", "CheckBoxHide180=True",
                            "ComboBoxModality=Thin", "ComboBoxSpecialEnd2=Coupler", "TextBoxScale=20", "ButtonOk")
        Assert.Contains("Dialog ""Edit Rebar"":", output)
        ' The dialog dump shows 16 and B450C, the bar's values before the typed answers, so the
        ' form is filled from the bar.
        Assert.Contains("  TextBoxDiameter = 16" & vbLf, output)
        Assert.Contains("  TextBoxTypeOfSteel = B450C" & vbLf, output)
        ' The offset is the cover plus half the diameter.
        Assert.Contains("xdata AReb.Rebar: 20 1 1 20 (1,0,0) 0 0 0 0 3 B500B 40 0 1 0 1 1A", output)
        ' The mark's label follows the new diameter 20 after the bar is redrawn.
        Assert.Contains("Redrawn 18", output)
        Assert.Contains("text ""∅20""", output)
    End Sub

    ''' <summary>
    ''' A diameter of 0 and a scale of 2.5 are rejected, so the final ButtonOk does nothing;
    ''' ButtonCancel closes without writing.
    ''' </summary>
    <Theory>
    <InlineData("TextBoxDiameter=0")>
    <InlineData("TextBoxScale=2.5")>
    <InlineData("ButtonCancel")>
    Public Sub APreselectedBarOpensItsFormWhereAWrongNumberKeepsOkDisabledAndCancelChangesNothing(answer As String)
        ' SELECT 18 followed by an empty answer leaves a preselection, so Edit does not prompt for
        ' an entity.
        Dim output = Script(Bar, "Watch", "SELECT", "18", "", "Edit", answer, "ButtonOk")
        Assert.DoesNotContain("Select AutoRebar entity", output)
        If answer <> "ButtonCancel" Then Assert.Contains("Button ButtonOk is disabled", output)
        ' The newline right after the xdata shows that the bar still lists no mark handle.
        Assert.Contains(BarXdata & vbLf, output)
        Assert.DoesNotContain("Redrawn", output)
    End Sub

    <Fact>
    Public Sub AStirrupHasTheFormTitledEditStirrupWithItsEndsNeverTrimmed()
        ' The stirrup gets handle 17, and the cover "x" is not a number, so OK stays disabled.
        Dim output = Session.Script("Stirrup", "10", "0,500", "300,0", "Edit", "17", "CheckBox_Cover=True", "TextBox_Cover=x", "ButtonOk")
        Assert.Contains("Dialog ""Edit Stirrup"":", output)
        Assert.Contains("Button ButtonOk is disabled", output)
        Assert.Contains("  CheckBoxDrawConcreteEdge = False" & vbLf, output)
        Assert.Contains("  CheckBoxTrimEnd1 = False disabled" & vbLf & "  ComboBoxModality = Thick" & vbLf & "  TextBox_Cover = x" & vbLf, output)
    End Sub

    <Theory>
    <InlineData("AReb.Loop", "Loop", "10", "0,0", "200")>
    Public Sub LoopsAndSpiralsAreEditedAsBars(appName As String, ParamArray drawing As String())
        ' The drawing script arrives through the ParamArray. The Rebar xdata takes the new
        ' diameter 12, while the loop's own xdata under appName remains.
        Dim output = Script(drawing, "Edit", "17", "TextBoxDiameter=12", "ButtonOk")
        Assert.Contains("Dialog ""Edit Rebar"":", output)
        Assert.Contains("xdata AReb.Rebar: 12 2 1 50", output)
        Assert.Contains("xdata " & appName & ": 2.1", output)
    End Sub

    <Fact>
    Public Sub AMarkIsEditedInFormEditMarkAndItsLabelAndQuantityFollow()
        ' The label reads 2∅16/200, and N=12 comes from 1000 / 200 = 5 spaces, which gives 6 bars,
        ' times n = 2.
        Dim output = Script(MarkedBar, "Watch", "Edit", "1A", "TextBoxn=2", "TextBoxSpacing_cu=200", "TextBoxExtension_cu=1000",
                            "TextBoxDescription=top", "ButtonOk")
        Assert.Contains("Dialog ""Mark 1"":", output)
        ' The dump shows n = 1, the mark's value before the edit.
        Assert.Contains("  TextBoxn = 1" & vbLf, output)
        Assert.Contains("xdata AReb.Mark: 1 18 0 0 top 50 2 1 0 200 0 1000 0", output)
        Assert.Contains("Redrawn 1A", output)
        Assert.Contains("text ""2∅16/200""", output)
        Assert.Contains("text ""N=12""", output)
        Assert.Contains("text ""E=1000mm""", output)
        Assert.Contains("text ""top""", output)
    End Sub

    <Fact>
    Public Sub AMarkLinkedToAPickedDimensionTakesItsRangeAndFollowsIt()
        ' The dimension drawn after the mark gets handle 1B; ButtonDimension, followed by picking
        ' 1B, links it.
        Dim output = Script(MarkedBar, "DIMLINEAR", "0,-200", "2000,-200", "0,-300",
                            "Edit", "1A", "TextBoxSpacing_cu=500", "ButtonDimension", "1B", "ButtonOk")
        Assert.Contains("Select dimension: 1B", output)
        ' The link is written both ways: the mark's xdata ends with 1B, and the dimension names
        ' 1A. N=5 comes from the range 2000 / 500 = 4 spaces, which gives 5 bars.
        Assert.Contains("xdata AReb.Mark: 1 18 0 0  50 1 1 0 500 1 0 1B", output)
        Assert.Contains("xdata AReb.Dimension: 1A", output)
        Assert.Contains("text ""N=5""", output)
        Assert.Contains("text ""E=2000mm""", output)
    End Sub

    <Theory>
    <InlineData("TextBoxMarkNumber=x")>
    <InlineData("TextBoxSpacing_cu=-1")>
    Public Sub AWrongMarkValueKeepsOkDisabled(answer As String)
        ' A non-numeric mark number and a negative spacing both keep the mark's xdata unchanged.
        Dim output = Script(MarkedBar, "Edit", "1A", answer, "ButtonOk")
        Assert.Contains("Button ButtonOk is disabled", output)
        Assert.Contains("xdata AReb.Mark: 1 18 0 0  50 1 1 0 0 0 0 0", output)
    End Sub

    <Fact>
    Public Sub ACalloutIsEditedInFormEditCall()
        ' The callout gets handle 1C. Its first OK, with scale 0, is disabled; the second, with
        ' scale 100, is accepted.
        Dim output = Script(MarkedBar, "PlaceCallout", "1A", "2000,0", "2500,0",
                            "Edit", "1C", "CheckBoxDisplayLforCalls=True", "TextBoxScale=0", "ButtonOk", "TextBoxScale=100", "ButtonOk")
        Assert.Contains("Dialog ""Edit Call"":", output)
        Assert.Contains("Button ButtonOk is disabled", output)
        Assert.Contains("xdata AReb.Call: 1 0 1 0 0 1A 100", output)
        Assert.Contains("text ""L=1483"" at (2450,-300,0)", output)
    End Sub

    <Fact>
    Public Sub ASectionBarGetsTheDiameterTyped()
        ' The single section bar is F; its prompt offers 16 as the default, and 20 is typed.
        Dim output = Script(SectionBars, "Edit", "F", "20")
        Assert.Contains("Specify diameter (Millimeters) <16.0000>: 20", output)
        Assert.Contains("xdata AReb.SecBar: (1,0,0) 20", output)
    End Sub

    <Fact>
    Public Sub ARowOfSectionBarsKeptBySpacingCanBeKeptByNumber()
        ' The row's prompt switches to a number of bars, and 7 becomes the last value in its
        ' xdata.
        Dim output = Script(SectionBars, "Edit", "17", "", "Number of bars", "7")
        Assert.Contains("xdata AReb.SecBars: 16 1 200 7", output)
    End Sub

    <Theory>
    <InlineData("PLINE", "_.pedit")>
    <InlineData("LINE", "_.quickproperties")>
    Public Sub APreselectionThatIsNoAutoRebarObjectGoesToAutoCAD(drawing As String, command As String)
        ' A plain polyline goes to _.pedit and a plain line to _.quickproperties.
        Dim output = Session.Script(drawing, "0,0", "100,0", "", "SELECT", "E", "", "Edit")
        Assert.Contains("Command: " & command, output)
    End Sub

    <Fact>
    Public Sub APickThatIsNoAutoRebarObjectIsAskedAgain()
        ' Picking the plain line E gives the message and asks again until *Cancel*, and no AutoCAD
        ' command is launched.
        Dim output = Session.Script("LINE", "0,0", "100,0", "", "Edit", "E", "*Cancel*")
        Assert.Contains("The selected object is not an AutoRebar entity.", output)
        Assert.DoesNotContain("Command: _.", output)
    End Sub

End Class
