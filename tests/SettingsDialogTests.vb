''' <summary>
''' The settings dialog, arSettings and addScale, answered through the host as a user would: what
''' it shows, and what its buttons do to the settings the drawing code reads. Each test puts the
''' options file back as it found it, since OK writes it and every later session reads it.
''' </summary>
Public Class SettingsDialogTests
    Inherits SettingsRestored

    Private Shared ReadOnly Bar As String() = {"Rebar", "16", "0,0", "1000,0", "1000,500", ""}

    ''' <summary>What the host printed for the dialog the last time it showed.</summary>
    Private Shared Function LastDialog(output As String) As String
        Return output.Substring(output.LastIndexOf("Dialog ""AutoRebar Options"":"))
    End Function

    <Fact>
    Public Sub ArSettingsOpensOnItsTabsFilledFromTheCurrentSettings()
        Dim output = Session.Script("arSettings", "*Cancel*")
        For Each line In {"TabControl1 = TabPageUnits", "ComboBoxRebarDiameterUnits = Millimeters", "TextBoxBbsScale = 50",
                          "ListBoxScaleList = 1:1 | 1:2 | 1:5 | 1:10 | 1:20 | 1:25 | 1:50 (current) | 1:100 | 1:200 | 1:500 (selected 1:50 (current))",
                          "DataGridViewLayers[0] = Rebars | AutoRebar - Rebars | 4", "DataGridViewLayers[2] = Marks | AutoRebar - Marks | 1",
                          "CheckBoxIsOverruling = True", "MarkPreview = 1 ∅16/200 N=10 L=6000 E=2000mm Note"}
            Assert.Contains("  " & line & vbLf, output)
        Next
    End Sub

    <Theory>
    <InlineData("CheckBoxDisplayN=False", "text ""L=1483""", "text ""N=")>
    Public Sub OkSavesEachControlToTheSettingTheDrawingCodeReads(answer As String, expected As String, unexpected As String)
        Dim output = Session.Script({"arSettings", answer, "ButtonOk"}.Concat(Bar).Concat({"Mark", "18 500,0", "500,100", "900,100"}).ToArray())
        Assert.Contains(expected, output)
        Assert.DoesNotContain(unexpected, output)
    End Sub

    <Fact>
    Public Sub OkWritesTheOptionsFileReadBackAtTheNextStart()
        Session.Script("arSettings", "ComboBoxRebarDiameterUnits=Centimeters", "TextBoxDiameterSymbol=D", "ButtonOk")
        Dim output = Session.Script("arSettings", "*Cancel*", "Rebar", "*Cancel*")
        Assert.Contains("  ComboBoxRebarDiameterUnits = Centimeters" & vbLf, output)
        Assert.Contains("  TextBoxDiameterSymbol = D" & vbLf, output)
        Assert.Contains("Specify diameter (Centimeters)", output)
    End Sub

    <Fact>
    Public Sub CancelChangesNothing()
        Dim output = Session.Script("arSettings", "ComboBoxRebarDiameterUnits=Centimeters", "ButtonCancel", "Rebar", "*Cancel*")
        Assert.Contains("Specify diameter (Millimeters)", output)
    End Sub

    ''' <summary>
    ''' The other culture's defaults are restored first, so each case sees the controls change.
    ''' </summary>
    <Theory>
    <InlineData("Imperial", "Metric", "ComboBoxModelUnits = Inches", "TextBoxDiameterSymbol = #", "MarkPreview = 1 #5@8"" N=10 L=19'-8"" E=6'-6½"" Note")>
    Public Sub RestoreDefaultsFillsTheControlsWithTheDefaultsOfTheCulture(culture As String, other As String, ParamArray lines As String())
        Dim output = Session.Script("arSettings", "TextBoxBbsScale=20", "ListBoxScaleList=1:20", "ButtonScaleSetCurrent", "DataGridViewLayers[0,1]=Bars",
                                    "ComboBoxDefaultType=" & other, "Restore Defaults", "ComboBoxDefaultType=" & culture, "Restore Defaults", "*Cancel*")
        For Each line In lines.Concat({"TextBoxBbsScale = 50", "DataGridViewLayers[0] = Rebars | AutoRebar - Rebars | 4", "ButtonOk ""Ok""",
                                       "ListBoxScaleList = 1:1 | 1:2 | 1:5 | 1:10 | 1:20 | 1:25 | 1:50 (current) | 1:100 | 1:200 | 1:500 (selected 1:50 (current))"})
            Assert.Contains("  " & line & vbLf, LastDialog(output))
        Next
    End Sub

    ''' <summary>
    ''' The font dialog opens on the saved font, bold too, so OK there with no change keeps it.
    ''' </summary>
    <Fact>
    Public Sub TheFontDialogKeepsABoldFont()
        Dim settings = zalranex.AutoRebarX.Store.FullPathFileName()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(settings))
        IO.File.WriteAllText(settings, "Font_Bold=True")
        Session.Script("arSettings", "ButtonFont", "OK", "ButtonOk")
        Assert.Contains("Font_Bold=True", IO.File.ReadAllText(settings))
    End Sub

    <Fact>
    Public Sub ALetterInANumericBoxKeepsOkDisabled()
        Dim output = Session.Script("arSettings", "TextBoxBbsScale=5O", "ButtonOk", "*Cancel*")
        Assert.Contains("Button ButtonOk is disabled", output)
        Assert.Contains("  ButtonOk ""Ok"" disabled" & vbLf, LastDialog(output))
    End Sub

    <Fact>
    Public Sub AddScaleOpensOnTheScaleTabAndTheScaleSetCurrentThereIsTheScaleOfTheNextBar()
        Dim output = Session.Script({"addScale", "ButtonScaleAdd", "TextBoxScale=75", "ButtonOk", "ButtonScaleSetCurrent", "ButtonOk"}.Concat(Bar).ToArray())
        Assert.Contains("  TabControl1 = TabPageScaleList" & vbLf, output)
        Assert.Contains("1:50 | 1:75 (current) | 1:100", output)
        Assert.Contains("xdata AReb.Rebar: 16 2 1 75 ", output)
    End Sub

    ''' <summary>
    ''' The current scale stays listed; another one goes, and the one after it is selected.
    ''' </summary>
    <Fact>
    Public Sub DeleteRemovesTheSelectedScaleButNotTheCurrentOne()
        Dim output = Session.Script("addScale", "ButtonScaleDelete", "ListBoxScaleList=1:20", "ButtonScaleDelete", "*Cancel*")
        Assert.Contains("1:10 | 1:25 | 1:50 (current) | 1:100 | 1:200 | 1:500 (selected 1:25)", LastDialog(output))
    End Sub

    <Fact>
    Public Sub ALayerRenamedAndRecolouredInTheGridIsTheLayerOfTheNextBar()
        Dim output = Session.Script({"arSettings", "DataGridViewLayers[0,1]=Bars", "DataGridViewLayers[0,2]=6", "ButtonOk"}.Concat(Bar).ToArray())
        Assert.Contains("  Bars colour 6" & vbLf, output)
        Assert.Contains("18 AcDbPolyline layer Bars (0,0,0)", output)
    End Sub

    ''' <summary>
    ''' Settings the options file does not hold: the Store's own file brings them back.
    ''' </summary>
    <Fact>
    Public Sub OkSavesTheSettingsAndLayersTheOptionsFileLacksForTheNextStart()
        Session.Script("arSettings", "TextBoxTypeOfSteel=B500B", "TextBoxBbsScale=20", "DataGridViewLayers[0,1]=Bars", "ButtonOk")
        Dim output = Session.Script({"arSettings", "*Cancel*"}.Concat(Bar).ToArray())
        Assert.Contains("  TextBoxBbsScale = 20" & vbLf, output)
        Assert.Contains("18 AcDbPolyline layer Bars (0,0,0)", output)
        Assert.Contains(" B500B ", output)
    End Sub

    <Fact>
    Public Sub ALapLengthWithDecimalsKeepsOkDisabled()
        Dim output = Session.Script("arSettings", "textBoxLapLength=40.5", "ButtonOk", "*Cancel*")
        Assert.Contains("Button ButtonOk is disabled", output)
        Assert.DoesNotContain("*Error*", output)
    End Sub

    ''' <summary>
    ''' The bar editor shows and saves the cover in its own unit (mm) whatever the diameter unit:
    ''' 30 for a 3 cm cover, and a cover of 25 is an offset of 25 + 16 / 2.
    ''' </summary>
    <Fact>
    Public Sub TheBarEditorsCoverDoesNotFollowTheDiameterUnit()
        Dim output = Session.Script("arSettings", "ComboBoxRebarDiameterUnits=Centimeters", "ButtonOk", "offRebar", "1.6", "3", "0,0", "1000,0", "1000,500", "",
                                    "Edit", "18", "TextBox_Cover=25", "ButtonOk")
        Assert.Contains("  TextBox_Cover = 30" & vbLf, output)
        Assert.Contains("xdata AReb.Rebar: 16 2 1 50 (1,0,0) 0 0 0 0 0 B450C 33 ", output)
    End Sub

End Class
