' Loads saved settings into the options dialog and sets up checks on its numeric inputs. On Load
' the form picks a tab, then ReadStore fills each tab's controls from Options.Current and from
' Store. LoadKeeper then hands the numeric text boxes to a DoorKeeper, sorted by the kind of
' number each must hold, and after that events are registered and LinkFormatter runs. ReadStore
' ends by restoring the last selected tab and raising mPresetEnded. The Default button reloads
' values through ReadDefaults with handlers unregistered, then registers them again and enables
' OK.
Imports zalranex.AutoRebarX.Forms
Imports zalranex.AutoRebarX

Partial Public Class FormOptions
    Inherits Form

    ''' <summary>
    ''' Friend limits creation of the dialog to this assembly, and every control used below exists
    ''' only after InitializeComponent has run.
    ''' </summary>
    Friend Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Hands each numeric text box to the keeper in one of four lists: positive real,
    ''' positive-or-zero real, positive integer or positive-or-zero integer. The list decides which
    ''' values a box accepts; the keeper also gets the OK button.
    ''' </summary>
    Public Sub LoadKeeper()

        ' An existing keeper is reused, and a new DoorKeeper is made only when the field is still
        ' Nothing.
        _keeper = If(_keeper, New DoorKeeper)
        _keeper.ButtonOk = ButtonOk

        ' Bending and dimension boxes from the Dimensions tab; the unitar offset may be zero,
        ' while the other boxes here must be above zero.
        _keeper.PositiveReal_Boxes.Add(TextBoxDiameterMultiplier1)
        _keeper.PositiveReal_Boxes.Add(TextBoxDiameterMultiplier2)
        _keeper.PositiveReal_Boxes.Add(TextBoxDiameterLimit_mm)
        _keeper.PositiveReal_Boxes.Add(TextBoxDimensionsPaperTextHeight)
        _keeper.PositiveOrZeroReal_Boxes.Add(TextBoxUnitarOffset)

        ' Hook lengths are reals, while lap length and segmentation must be whole numbers above
        ' zero; extra turns may also be zero.
        _keeper.PositiveReal_Boxes.Add(TextBoxHookMinimumNetLength_mm)
        _keeper.PositiveReal_Boxes.Add(TextBoxHookMinimumNetLengthDiameterMultiplier)
        _keeper.PositiveReal_Boxes.Add(TextBoxHookMinimumTotalLength_mm)
        _keeper.PositiveInteger_Boxes.Add(TextBoxLapLength)
        _keeper.PositiveInteger_Boxes.Add(TextBoxSegmentation)
        _keeper.PositiveOrZeroInteger_Boxes.Add(textBoxExtraTurns1)
        _keeper.PositiveOrZeroInteger_Boxes.Add(textBoxExtraTurns2)

        ' Mark text height must be above zero, but the starting mark number may be zero.
        _keeper.PositiveReal_Boxes.Add(TextBoxMarkPaperTextHeight)
        _keeper.PositiveOrZeroInteger_Boxes.Add(TextBoxStartingMark)

        ' Bar shape sizes and the schedule scale and cell gap are all positive reals.
        _keeper.PositiveReal_Boxes.Add(TextBoxBarShapeMaxWidth_pa)
        _keeper.PositiveReal_Boxes.Add(TextBoxBarShapeMaxHeight_pa)
        _keeper.PositiveReal_Boxes.Add(TextBoxBarShapeDimensionsTextHeight_pa)

        _keeper.PositiveReal_Boxes.Add(TextBoxBbsScale)
        _keeper.PositiveReal_Boxes.Add(TextBoxCellGap_pa)

    End Sub

    ''' <summary>
    ''' The order matters: the controls are filled first, then the validation lists are built, and
    ''' events come last. ButtonDefault_Click follows the same pattern when it unregisters before
    ''' reloading values and registers again afterwards.
    ''' </summary>
    Private Sub FormOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' ReadStore then selects the tab the command asked for (Last.FormOptionsSelectedTabIndex).
        TabControl1.SelectedIndex = _lastTab
        ReadStore()
        LoadKeeper()
        Register_Events(True, True)
        LinkFormatter()
    End Sub

    ''' <summary>
    ''' Returns the font face that ReadStore copied from Store; before ReadStore runs it holds the
    ''' field's initial value.
    ''' </summary>
    Public ReadOnly Property FontTypeFace As String
        Get
            Return mFontTypeFace
        End Get
    End Property
    Public ReadOnly Property FontBold As Boolean
        Get
            Return mFontBold
        End Get
    End Property
    Public ReadOnly Property FontItalic As Boolean
        Get
            Return mfontItalic
        End Get
    End Property

    ''' <summary>
    ''' Copies every stored option into its control, tab by tab, reading some values from
    ''' Options.Current and others straight from Store.
    ''' </summary>
    Private Sub ReadStore()
        LabelVersion.Text = Versioning.VersionX.AutoRebar.Label
        ' Tab1: Units
        mOldLayoutUnit = Options.Current.Units.LayoutUnit
        ' The culture enum's number is used as the list position, so the item order must match the
        ' enum values.
        ComboBoxDefaultType.SelectedIndex = CInt(Options.Current.ActiveCulture)
        ' Unit combos are matched by text, so their items must be the enum member names as
        ' ToString returns them.
        ComboBoxModelUnits.SelectedItem = Options.Current.Units.ModelUnit.ToString
        ComboBoxlayoutUnits.SelectedItem = Options.Current.Units.LayoutUnit.ToString
        ComboBoxLocalDimensionUnits.SelectedItem = Options.Current.Units.LocalDimensionUnit.ToString
        ComboBoxRebarDiameterUnits.SelectedItem = Options.Current.Units.RebarDiameterUnit.ToString
        ComboBoxRebarTotalLengthUnit.SelectedItem = Options.Current.Units.RebarTotalLengthUnit.ToString
        ComboBoxSpacingUnits.SelectedItem = Options.Current.Units.SpacingUnit.ToString
        ComboBoxRangeUnits.SelectedItem = Options.Current.Units.ExtensionUnit.ToString
        ComboBoxUnitsOfMass.SelectedItem = Options.Current.Units.UnitOfMass.ToString

        ' The stored value is turned into an Integer, cast to UnitsX.Length and then matched by
        ' name, e.g. the stored number of a length member selects that member's name.
        ComboBox_ConcreteCover_units.SelectedItem = CType(CInt(Store.Get(Store.Item.ConcreteCoverUnits)), UnitsX.Length).ToString

        CheckBoxUseImperialBarSizes.Checked = Options.Current.Units.UseImperialBarSizes
        CheckBoxDisplayImperialLocalDimensions.Checked = Options.Current.Units.DisplayImperialLocalDimensions
        CheckBoxDisplayImperialTotalLength.Checked = Options.Current.Units.DisplayImperialTotalLength
        CheckBoxDisplayImperialSpacing.Checked = Options.Current.Units.DisplayImperialSpacing
        CheckBoxDisplayImperialRange.Checked = Options.Current.Units.DisplayImperialRange

        ' A digit count is used directly as the index: 2 digits selects the third item. A count
        ' past the last item makes SelectedIndex throw ArgumentOutOfRangeException.
        ComboBoxRebarDimensionDigits.SelectedIndex = Options.Current.Digits.LocalDimensionDigits
        ComboBoxRebarDiameterDigits.SelectedIndex = Options.Current.Digits.RebarDiameterDigits
        ComboBoxRebarTotalLengthDigits.SelectedIndex = Options.Current.Digits.RebarTotalLengthDigits
        ComboBoxSpacingDigits.SelectedIndex = Options.Current.Digits.SpacingDigits
        ComboBoxRangeDigits.SelectedIndex = Options.Current.Digits.RangeDigits
        ComboBoxSingleRebarMassDigits.SelectedIndex = Options.Current.Digits.SingleRebarMassDigits

        ComboBoxInchFractions.SelectedIndex = CInt(Store.Get(Store.Item.InchFractions))
        ' Precision values go through Tools.GetIndex to get a list position, while InchFractions
        ' above is used directly as the index.
        ComboBoxRebarDimensionFraction.SelectedIndex = Tools.GetIndex(CType(Store.Get(Store.Item.BarDimensionFraction), ImperialFormat.Precision))
        ComboBoxRebarLengthFraction.SelectedIndex = Tools.GetIndex(CType(Store.Get(Store.Item.BarLengthFraction), ImperialFormat.Precision))
        ComboBoxSpacingFraction.SelectedIndex = Tools.GetIndex(CType(Store.Get(Store.Item.SpacingFraction), ImperialFormat.Precision))
        ComboBoxRangeFraction.SelectedIndex = Tools.GetIndex(CType(Store.Get(Store.Item.RangeFraction), ImperialFormat.Precision))
        ' Tab1: Units

        ' Tab2: Scales
        ScaleListControl = New Controls.ScaleListControls(ListBoxScaleList _
                                                      , ButtonScaleAdd _
                                                      , ButtonScaleDelete _
                                                      , ButtonScaleSetCurrent)
        ' The scale list, its three buttons and the list content are managed by the
        ' ScaleListControls object built just above.
        ScaleListControl.ReadOptionsX()
        ' Tab2: Scales

        ' Tab3: Layers
        mFontTypeFace = Store.Get(Store.Item.FontTypeFace).ToString
        ' These font values are kept in fields for the read-only properties and are not shown in
        ' any control read here.
        mFontBold = Convert.ToBoolean(Store.Get(Store.Item.FontBold))
        mfontItalic = Convert.ToBoolean(Store.Get(Store.Item.FontItalic))
        LayersControl = New Controls.LayersDataGridControl(DataGridViewLayers)
        LayersControl.ReadOptions()
        ' Inverted: the box is checked when ContainerTrueColor is False.
        CheckBoxDifferentiateColors.Checked = Not Convert.ToBoolean(Store.Get(Store.Item.ContainerTrueColor))
        TextBoxTypeOfSteel.Text = Store.Get(Store.Item.DefaultSteelType).ToString
        ' Modality numbering starts one higher than the list index, so a value of 1 selects the
        ' first item.
        ComboBoxModality.SelectedIndex = CInt(Options.Current.Rebar.Modality) - 1
        CheckBoxIsOverruling.Checked = Options.Current.Rebar.IsOverruling
        ComboBoxSnapMode.SelectedIndex = CInt(Store.Get(Store.Item.SnapMode))
        CheckBoxSwitchSnapMode.Checked = Convert.ToBoolean(Store.Get(Store.Item.SwitchSnapMode))
        CheckBoxDrawConcreteEdge.Checked = Convert.ToBoolean(Store.Get(Store.Item.DrawConcreteEdge))
        CheckBoxTrimEnd1.Checked = Convert.ToBoolean(Store.Get(Store.Item.TrimEnd1))
        CheckBoxTrimEnd2.Checked = Convert.ToBoolean(Store.Get(Store.Item.TrimEnd2))
        ComboBoxCrossHairs.SelectedIndex = CInt(Options.Current.SecBars.CrossHairs)
        CheckBox_FillCrosshairs.Checked = CBool(Store.Get(Store.Item.CrosshairsFill))
        ComboBox_SpacingPattern.SelectedIndex = CInt(Store.Get(Store.Item.SpacingPattern))
        ' Tab3: Layers

        ' Tab4: Dimensions
        TextBoxDiameterMultiplier1.Text = Options.Current.Rebar.BendingDiameterMultiplier1.ToString
        ' The second multiplier and the diameter limit sit next to the first multiplier; all three
        ' are positive reals checked by LoadKeeper.
        TextBoxDiameterMultiplier2.Text = Options.Current.Rebar.BendingDiameterMultiplier2.ToString
        TextBoxDiameterLimit_mm.Text = Options.Current.Rebar.DiameterLimit_mm.ToString

        CheckBoxLocalDimension.Checked = Options.Current.Rebar.IncludeLocalDimensions

        TextBoxDimensionsPaperTextHeight.Text = Options.Current.LocalDimension.TextHeight_pa.ToString
        ' The short name of the file units is computed once here and reused for the bar shape and
        ' cell gap labels on the BBS tab.
        Dim unitsShortName = UnitsX.GetShortName(CType(Store.Get(Store.Item.FileUnits), UnitsX.Length))
        LabelDimensionsPaterTextHeightUnits.Text = unitsShortName
        TextBoxUnitarOffset.Text = Options.Current.LocalDimension.UnitarOffset.ToString

        CheckBoxHide45.Checked = Options.Current.LocalDimension.Hide45
        CheckBoxHide90.Checked = Options.Current.LocalDimension.Hide90
        CheckBoxHide135.Checked = Options.Current.LocalDimension.Hide135
        CheckBoxHide180.Checked = Convert.ToBoolean(Store.Get(Store.Item.HideDimension_180))

        CheckBoxIncludeThickness.Checked = Options.Current.LocalDimension.IncludeThickness
        RadioButtonAddProjectedLength.Checked = Convert.ToBoolean(Store.Get(Store.Item.DimensionProjected))
        ' The partner radio is set explicitly as the negation, so the pair stays consistent
        ' whatever the stored flag is.
        RadioButtonStraightPartOnly.Checked = Not (RadioButtonAddProjectedLength.Checked)

        ComboBoxCrosstieHookAngle1.SelectedIndex = CInt(Options.Current.Rebar.CrosstieHookAngle1)
        ComboBoxCrosstieHookAngle2.SelectedIndex = CInt(Options.Current.Rebar.CrosstieHookAngle2)

        TextBoxHookMinimumNetLength_mm.Text = Options.Current.Rebar.HookMinimumNetLength_mm.ToString
        TextBoxHookMinimumNetLengthDiameterMultiplier.Text = Options.Current.Rebar.HookMinimumNetLengthDiameterMultiplier.ToString
        TextBoxHookMinimumTotalLength_mm.Text = Options.Current.Rebar.HookMinimumTotalLength_mm.ToString

        TextBoxLapLength.Text = Store.Get(Store.Item.ExtensionLength).ToString
        ComboBoxTermination.SelectedIndex = CInt(Store.Get(Store.Item.ExtensionBarEnd))

        TextBoxSegmentation.Text = Store.Get(Store.Item.ExtensionSegmentation).ToString
        textBoxExtraTurns1.Text = Store.Get(Store.Item.ExtensionExtraTurns1).ToString
        textBoxExtraTurns2.Text = Store.Get(Store.Item.ExtensionExtraTurns2).ToString
        CheckBoxDrawLoop.Checked = Convert.ToBoolean(Store.Get(Store.Item.ExtensionDrawLoops))
        ' Tab4: Dimensions

        ' Tab5: Marks
        TextBoxMarkPaperTextHeight.Text = Store.Get(Store.Item.MarkPaperTextHeight).ToString
        LabelMarksPaperTextHeightUnits.Text = UnitsX.GetShortName(CType(Store.Get(Store.Item.FileUnits), UnitsX.Length))
        ComboBoxBubbleStyle.SelectedIndex = CInt(Store.Get(Store.Item.BubbleStyle))
        TextBoxMarkNumberSymbol.Text = Store.Get(Store.Item.SymbolMark).ToString
        TextBoxDiameterSymbol.Text = Store.Get(Store.Item.SymbolDiameter).ToString
        TextBoxSpacingSymbol.Text = Store.Get(Store.Item.SymbolSpacing).ToString
        TextBoxTotalNumberSymbol.Text = Store.Get(Store.Item.SymbolTotalNumber).ToString
        TextBoxRebarLengthSymbol.Text = Store.Get(Store.Item.SymbolLength).ToString
        TextBoxVariableSymbol.Text = Store.Get(Store.Item.SymbolVariable).ToString
        TextBoxRangeSymbol.Text = Store.Get(Store.Item.SymbolRange).ToString
        TextBoxSeparator.Text = Store.Get(Store.Item.Separator).ToString

        ' Both radios are first set from the stored calculation mode; if that mode matches neither
        ' member, both are left unchecked at this point.
        Dim tempLengthCalculationMode = CType(Store.Get(Store.Item.RebarLengthCalculationMode), Options.RebarLengthCalculationMode)
        RadioButtonActualRebarLength.Checked = tempLengthCalculationMode = Options.RebarLengthCalculationMode.ActualLength
        RadioButtonSumOfRebarDimensions.Checked = tempLengthCalculationMode = Options.RebarLengthCalculationMode.SumOfDimensions

        ' This then overrides the Store value: the final choice always follows
        ' Options.Current.Mark.RebarLengthModality, and exactly one of the two radios ends up
        ' checked.
        If Options.Current.Mark.RebarLengthModality = Options.RebarLengthCalculationMode.ActualLength Then
            RadioButtonActualRebarLength.Checked = True
        Else
            RadioButtonSumOfRebarDimensions.Checked = True
        End If

        TextBoxMarkTag.Text = Store.Get(Store.Item.MarkTag).ToString
        TextBoxStartingMark.Text = Store.Get(Store.Item.MarkStartingNumber).ToString
        CheckBoxDisplayGD.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplayStructuralMark))
        CheckBoxDisplayDia.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplayDiameter))
        CheckBoxDisplayS.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplaySpacing))
        CheckBoxDisplayTypeOfSteel.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplaySteelType))
        CheckBoxDisplayN.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplayTotalNumber))
        CheckBoxDisplayL.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplayBarLength))
        CheckBoxDisplayE.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplayRangeExtension))
        CheckBoxDisplayNote.Checked = Convert.ToBoolean(Store.Get(Store.Item.DisplayNote))

        ' The mark formatter control loads its own stored settings.
        MarkFormatter1.ReadStore()
        ' Tab5: Marks

        ' Tab6: Bar bending schedule (BBS)
        CheckBoxRenumberMarks.Checked = Convert.ToBoolean(Store.Get(Store.Item.RenumberMark))
        CheckBoxCallBD.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallStructuralMark))
        CheckBoxCallDia.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallDiameter))
        CheckBoxCallSpacing.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallSpacing))
        CheckBoxCallTypeOfSteel.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallType))
        CheckBoxCallN.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallTotalNumber))
        CheckBoxCallLength.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallLength))
        CheckBoxCallRange.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallRange))
        CheckBoxCallNote.Checked = Convert.ToBoolean(Store.Get(Store.Item.CallNote))

        ' CStr gives the same text as ToString for these stored numbers, which LoadKeeper later
        ' checks as positive reals.
        TextBoxBarShapeMaxWidth_pa.Text = CStr(Store.Get(Store.Item.BarShapeMaxWidth_pa))
        LabelBarShapeMaxWidthUnits.Text = unitsShortName
        TextBoxBarShapeMaxHeight_pa.Text = CStr(Store.Get(Store.Item.BarShapeMaxHeight_pa))
        LabelBarShapeMaxHeightUnits.Text = unitsShortName
        TextBoxBarShapeDimensionsTextHeight_pa.Text = CStr(Store.Get(Store.Item.BarShapeDimensionsTextHeight_pa))
        LabelBarShapeDimensionsTextHeightUnits.Text = unitsShortName

        TextBoxBbsScale.Text = CStr(Store.Get(Store.Item.BbsScale))
        TextBoxCellGap_pa.Text = CStr(Store.Get(Store.Item.BbsCellGap_pa))
        LabelCellGapUnits.Text = unitsShortName
        ' Tab6: Bar bending schedule (BBS)

        BbsFormatter1.ReadStore()
        ' The schedule formatter and the dictionary control also load their own stored settings,
        ' after every tab's fields have been set.
        DictionaryControl1.ReadStore()

        ' This replaces the _lastTab choice made in FormOptions_Load with the tab remembered in
        ' Last.
        TabControl1.SelectedIndex = Last.FormOptionsSelectedTabIndex

        ' Set only after every control holds its value, so anything that checks the flag sees
        ' False while ReadStore is still filling the form.
        mPresetEnded = True
    End Sub

    ''' <summary>
    ''' Restores default values without closing the dialog; event handlers are unregistered while
    ''' the values change and registered again afterwards with the same flags.
    ''' </summary>
    Private Sub ButtonDefault_Click(sender As Object, e As System.EventArgs) _
        Handles ButtonDefault.Click

        Unregister_Events(True, False)
        ReadDefaults()
        ' OK is enabled explicitly, because the defaults were loaded while the handlers were
        ' unregistered.
        ButtonOk.Enabled = True

        Register_Events(True, False)

    End Sub

End Class
