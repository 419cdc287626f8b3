' Copies the options dialog's controls into the shared settings and keeps the dialog's controls
' consistent while the user edits them. WriteStore pushes every value either into Options.Current
' properties or into Store.Set under a Store.Item key. Register_Events and Unregister_Events
' attach and detach the change handlers, with two flags so each group is attached at most once.
' The font button records a chosen face and style and sets _updateFont, which WriteStore checks
' before it touches the text style. The unit handlers only raise UnitsChanged for other code to
' read. The layout-unit handlers reset the paper-size text boxes to the defaults of the matching
' unit culture.
Option Strict On

Imports System.Drawing.Text

Imports zalranex.AutoRebarX

Partial Public Class FormOptions
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reads every control with no validation pass, so a text box holding non-numeric text makes a
	''' CDbl or Parse call throw partway through. Any values written before that call stay written
	''' and the later ones are skipped. Some settings go to Options.Current and others to Store, and
	''' each one must keep going to the same place the dialog loads it from.
	''' </summary>
	Friend Sub WriteStore()
		' The combo's item positions are cast straight to the enum, so the list order must match
		' the enum's order. An empty selection (-1) is cast as well.
		Options.Current.ActiveCulture = CType(ComboBoxDefaultType.SelectedIndex, Options.UnitsCulture)

		' Each unit combo's selected item text is parsed back into a unit value by UnitsX.Parse
		' rather than taken by index.
		Store.Set(Store.Item.ModelUnits, AutoRebarX.UnitsX.Parse(CStr(ComboBoxModelUnits.SelectedItem)))
		Store.Set(Store.Item.LayoutUnits, UnitsX.Parse(CStr(ComboBoxlayoutUnits.SelectedItem)))
		Store.Set(Store.Item.UnitLocalDimension, UnitsX.Parse(CStr(ComboBoxLocalDimensionUnits.SelectedItem)))
		Store.Set(Store.Item.UnitDiameter, AutoRebarX.UnitsX.Parse(CStr(ComboBoxRebarDiameterUnits.SelectedItem)))
		Store.Set(Store.Item.UnitTotalLength, AutoRebarX.UnitsX.Parse(CStr(ComboBoxRebarTotalLengthUnit.SelectedItem)))
		Store.Set(Store.Item.UnitSpacing, AutoRebarX.UnitsX.Parse(CStr(ComboBoxSpacingUnits.SelectedItem)))
		Store.Set(Store.Item.UnitRange, AutoRebarX.UnitsX.Parse(CStr(ComboBoxRangeUnits.SelectedItem)))
		Store.Set(Store.Item.UnitConcreteCover, AutoRebarX.UnitsX.Parse(CStr(ComboBox_ConcreteCover_units.SelectedItem)))
		' Mass is the one unit stored as the raw selected index instead of a parsed unit.
		Store.Set(Store.Item.UnitMass, ComboBoxUnitsOfMass.SelectedIndex)

		Options.Current.Units.UseImperialBarSizes = CheckBoxUseImperialBarSizes.Checked
		Options.Current.Units.DisplayImperialLocalDimensions = CheckBoxDisplayImperialLocalDimensions.Checked
		Options.Current.Units.DisplayImperialTotalLength = CheckBoxDisplayImperialTotalLength.Checked
		Options.Current.Units.DisplayImperialSpacing = CheckBoxDisplayImperialSpacing.Checked
		Options.Current.Units.DisplayImperialRange = CheckBoxDisplayImperialRange.Checked

		' Digit settings store the selected index directly, with no lookup of the item text.
		Options.Current.Digits.LocalDimensionDigits = ComboBoxRebarDimensionDigits.SelectedIndex
		Options.Current.Digits.RebarDiameterDigits = ComboBoxRebarDiameterDigits.SelectedIndex
		Options.Current.Digits.RebarTotalLengthDigits = ComboBoxRebarTotalLengthDigits.SelectedIndex
		Options.Current.Digits.SpacingDigits = ComboBoxSpacingDigits.SelectedIndex
		Options.Current.Digits.RangeDigits = ComboBoxRangeDigits.SelectedIndex
		Options.Current.Digits.SingleRebarMassDigits = ComboBoxSingleRebarMassDigits.SelectedIndex

		' The inch format is stored as the index cast to ImperialFormat.InchFormat. The four
		' fraction combos below are converted by GetPrecision from their list index into the
		' precision that is stored.
		Store.Set(Store.Item.InchFormat, CType(ComboBoxInchFractions.SelectedIndex, ImperialFormat.InchFormat))
		Store.Set(Store.Item.PrecisionLocalDimension, ImperialFormat.GetPrecision(ComboBoxRebarDimensionFraction.SelectedIndex))
		Store.Set(Store.Item.PrecisionTotalLength, ImperialFormat.GetPrecision(ComboBoxRebarLengthFraction.SelectedIndex))
		Store.Set(Store.Item.PrecisionSpacing, ImperialFormat.GetPrecision(ComboBoxSpacingFraction.SelectedIndex))
		Store.Set(Store.Item.PrecisionRange, ImperialFormat.GetPrecision(ComboBoxRangeFraction.SelectedIndex))

		'Scale Lists
		ScaleListControl.WriteOptions()

		'Layers
		LayersControl.WriteOptions()

		' The stored flag is the inverse of the checkbox, so a checked "differentiate colors" box
		' writes False for LayerSameColor.
		Store.Set(Store.Item.LayerSameColor, Not CheckBoxDifferentiateColors.Checked)

		' _updateFont is set only after the font dialog returns OK, so an unchanged font leaves
		' Options.Current.Font and the text style untouched.
		If _updateFont Then
			Options.Current.Font.TypeFace = FontTypeFace
			Options.Current.Font.Bold = FontBold
			Options.Current.Font.Italic = FontItalic

			' Runs after all three font properties are assigned, so the style is rebuilt from the
			' complete new font.
			Styles.TextStyle.Update()
		End If

		Store.Set(Store.Item.TypeOfSteel, TextBoxTypeOfSteel.Text)
		' Stored one higher than the index, so the first list entry is saved as 1, not 0.
		Store.Set(Store.Item.RebarModality, ComboBoxModality.SelectedIndex + 1)
		Options.Current.Rebar.IsOverruling = CheckBoxIsOverruling.Checked
		Store.Set(Store.Item.SnapMode, ComboBoxSnapMode.SelectedIndex)
		Store.Set(Store.Item.SwitchSnapMode, CheckBoxSwitchSnapMode.Checked)
		Store.Set(Store.Item.DrawConcreteEdge, CheckBoxDrawConcreteEdge.Checked)
		Store.Set(Store.Item.TrimEnd1, CheckBoxTrimEnd1.Checked)
		Store.Set(Store.Item.TrimEnd2, CheckBoxTrimEnd2.Checked)

		Options.Current.SecBars.CrossHairs = CType(ComboBoxCrossHairs.SelectedIndex, Options.CrossHairsModality)
		Store.Set(Store.Item.FillCrossHairs, CheckBox_FillCrosshairs.Checked)
		Store.Set(Store.Item.SpacingPatternListIndex, ComboBox_SpacingPattern.SelectedIndex)

		' CDbl converts using the current culture, and text that does not parse as a number throws
		' InvalidCastException.
		Options.Current.Rebar.BendingDiameterMultiplier1 = CDbl(TextBoxDiameterMultiplier1.Text)
		Options.Current.Rebar.BendingDiameterMultiplier2 = CDbl(TextBoxDiameterMultiplier2.Text)
		Options.Current.Rebar.DiameterLimit_mm = CDbl(TextBoxDiameterLimit_mm.Text)

		Options.Current.Rebar.IncludeLocalDimensions = CheckBoxLocalDimension.Checked

		Options.Current.LocalDimension.TextHeight_pa = CDbl(TextBoxDimensionsPaperTextHeight.Text)
		Options.Current.LocalDimension.UnitarOffset = CDbl(TextBoxUnitarOffset.Text)

		Options.Current.LocalDimension.Hide45 = CheckBoxHide45.Checked
		Options.Current.LocalDimension.Hide90 = CheckBoxHide90.Checked
		Options.Current.LocalDimension.Hide135 = CheckBoxHide135.Checked
		' Hide180 is kept in Store, while the 45, 90 and 135 flags above go to
		' Options.Current.LocalDimension.
		Store.Set(Store.Item.Hide180, CheckBoxHide180.Checked)

		Options.Current.LocalDimension.IncludeThickness = CheckBoxIncludeThickness.Checked

		Store.Set(Store.Item.AddProjectedLength, RadioButtonAddProjectedLength.Checked)

		Options.Current.Rebar.CrosstieHookAngle1 = CType(ComboBoxCrosstieHookAngle1.SelectedIndex, Crosstie.HookAngle)
		Options.Current.Rebar.CrosstieHookAngle2 = CType(ComboBoxCrosstieHookAngle2.SelectedIndex, Crosstie.HookAngle)

		Options.Current.Rebar.HookMinimumNetLength_mm = CDbl(TextBoxHookMinimumNetLength_mm.Text)
		Options.Current.Rebar.HookMinimumNetLengthDiameterMultiplier = CDbl(TextBoxHookMinimumNetLengthDiameterMultiplier.Text)
		Options.Current.Rebar.HookMinimumTotalLength_mm = CDbl(TextBoxHookMinimumTotalLength_mm.Text)

		' Integer.Parse accepts only whole numbers, so text such as "12.5" throws FormatException
		' here.
		Store.Set(Store.Item.LapLength, Integer.Parse(textBoxLapLength.Text))
		Store.Set(Store.Item.Termination, comboBoxTermination.SelectedIndex)
		Store.Set(Store.Item.Segmentation, Integer.Parse(textBoxSegmentation.Text))
		Store.Set(Store.Item.ExtraTurns1, Integer.Parse(textBoxExtraTurns1.Text))
		Store.Set(Store.Item.ExtraTurns2, Integer.Parse(textBoxExtraTurns2.Text))
		Store.Set(Store.Item.DrawLoop, checkBoxDrawLoop.Checked)

		'Marks
		Store.Set(Store.Item.MarkPaperTextHeight, Double.Parse(TextBoxMarkPaperTextHeight.Text))
		Store.Set(Store.Item.MarkBubbleStyle, ComboBoxBubbleStyle.SelectedIndex)
		Store.Set(Store.Item.MarkNumberSymbol, TextBoxMarkNumberSymbol.Text)
		Store.Set(Store.Item.MarkDiameterSymbol, TextBoxDiameterSymbol.Text)
		Store.Set(Store.Item.MarkSpacingSymbol, TextBoxSpacingSymbol.Text)
		Store.Set(Store.Item.MarkTotalNumberSymbol, TextBoxTotalNumberSymbol.Text)
		Store.Set(Store.Item.MarkRebarLengthSymbol, TextBoxRebarLengthSymbol.Text)
		Store.Set(Store.Item.MarkVariableSymbol, TextBoxVariableSymbol.Text)
		Store.Set(Store.Item.MarkRangeSymbol, TextBoxRangeSymbol.Text)
		Store.Set(Store.Item.MarkSeparatorSymbol, TextBoxSeparator.Text)
		' Only the actual-length radio is tested, so any other state of this group saves
		' SumOfDimensions.
		If RadioButtonActualRebarLength.Checked Then
			Store.Set(Store.Item.LengthCalculationMode, Options.RebarLengthCalculationMode.ActualLength)
		Else
			Store.Set(Store.Item.LengthCalculationMode, Options.RebarLengthCalculationMode.SumOfDimensions)
		End If

		Store.Set(Store.Item.MarkTag, TextBoxMarkTag.Text)
		Store.Set(Store.Item.MarkStartingNumber, Integer.Parse(TextBoxStartingMark.Text))
		Store.Set(Store.Item.MarkDisplayGD, CheckBoxDisplayGD.Checked)
		Store.Set(Store.Item.MarkDisplayDia, CheckBoxDisplayDia.Checked)
		Store.Set(Store.Item.MarkDisplayS, CheckBoxDisplayS.Checked)
		Store.Set(Store.Item.MarkDisplayTypeOfSteel, CheckBoxDisplayTypeOfSteel.Checked)
		Store.Set(Store.Item.MarkDisplayN, CheckBoxDisplayN.Checked)
		Store.Set(Store.Item.MarkDisplayL, CheckBoxDisplayL.Checked)
		Store.Set(Store.Item.MarkDisplayE, CheckBoxDisplayE.Checked)
		Store.Set(Store.Item.MarkDisplayNote, CheckBoxDisplayNote.Checked)

		' The formatter writes its own settings after the individual mark fields above have been
		' stored.
		MarkFormatter1.WriteToStore()

		Store.Set(Store.Item.RenumberMarks, CheckBoxRenumberMarks.Checked)

		Store.Set(Store.Item.MarkCallBD, CheckBoxCallBD.Checked)
		Store.Set(Store.Item.MarkCallDia, CheckBoxCallDia.Checked)
		Store.Set(Store.Item.MarkCallS, CheckBoxCallSpacing.Checked)
		Store.Set(Store.Item.MarkCallTypeOfSteel, CheckBoxCallTypeOfSteel.Checked)
		Store.Set(Store.Item.MarkCallN, CheckBoxCallN.Checked)
		Store.Set(Store.Item.MarkCallL, CheckBoxCallLength.Checked)
		Store.Set(Store.Item.MarkCallR, CheckBoxCallRange.Checked)
		Store.Set(Store.Item.MarkCallNote, CheckBoxCallNote.Checked)

		' Double.Parse reads these paper sizes using the current culture's decimal separator.
		Store.Set(Store.Item.BarShapeMaxWidth_pa, Double.Parse(TextBoxBarShapeMaxWidth_pa.Text))
		Store.Set(Store.Item.BarShapeMaxHeight_pa, Double.Parse(TextBoxBarShapeMaxHeight_pa.Text))
		Store.Set(Store.Item.BarShapeDimensionsTextHeight_pa, Double.Parse(TextBoxBarShapeDimensionsTextHeight_pa.Text))

		'BBS
		Store.Set(Store.Item.BbsScale, Double.Parse(TextBoxBbsScale.Text))
		Store.Set(Store.Item.BbsGap, Double.Parse(TextBoxCellGap_pa.Text))
		' The BBS formatter and the dictionary control each store their own settings, after the
		' BBS scale and gap.
		BbsFormatter1.WriteStore()

		'Dictionary
		DictionaryControl1.WriteStore()

	End Sub

	''' <summary>
	''' The two groups are independent, so a caller can attach the main handlers and the unit
	''' handlers at different times. Each flag makes a repeated call for an already attached group
	''' do nothing, which keeps a handler from being added twice and firing twice.
	''' </summary>
	Public Sub Register_Events(registerMainEvents As Boolean, registerUnitEvents As Boolean)
		If registerMainEvents And Not _mainEventsAreregistered Then
			' _keeper attaches its own handlers before the two radio-button consistency handlers
			' are added.
			_keeper.RegisterEvents()

			AddHandler RadioButtonAddProjectedLength.CheckedChanged, AddressOf RadioButtonAddProjectedLength_CheckChanged
			AddHandler RadioButtonActualRebarLength.CheckedChanged, AddressOf RadioButtonActualRebarLength_CheckChanged

			_mainEventsAreregistered = True
		End If

		If registerUnitEvents And Not _unitEventsAreRegistered Then
			AddHandler ComboBoxModelUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxModelUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxlayoutUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxLocalDimensionUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxRebarDiameterUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler CheckBoxUseImperialBarSizes.CheckedChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxRebarTotalLengthUnit.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxSpacingUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxRangeUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBox_ConcreteCover_units.SelectedIndexChanged, AddressOf Units_SelectionChanged
			AddHandler ComboBoxUnitsOfMass.SelectedIndexChanged, AddressOf Units_SelectionChanged

			' Changing the default unit culture also counts as a unit change.
			AddHandler ComboBoxDefaultType.SelectedIndexChanged, AddressOf Units_SelectionChanged

			' The layout-units combo gets a second handler, so it both raises UnitsChanged and
			' reloads the paper-size defaults.
			AddHandler ComboBoxlayoutUnits.SelectedIndexChanged, AddressOf LayoutUnits_Changed

			_unitEventsAreRegistered = True
		End If
	End Sub

	''' <summary>
	''' Mirrors Register_Events. RemoveHandler with AddressOf the same method matches the delegate
	''' that was added, and clearing the flag allows a later Register_Events to attach the group
	''' again.
	''' </summary>
	Public Sub Unregister_Events(unregisterMainEvents As Boolean, unregisterUnitEvents As Boolean)
		If unregisterMainEvents And _mainEventsAreregistered Then
			_keeper.UnregisterEvents()

			RemoveHandler RadioButtonAddProjectedLength.CheckedChanged, AddressOf RadioButtonAddProjectedLength_CheckChanged
			RemoveHandler RadioButtonActualRebarLength.CheckedChanged, AddressOf RadioButtonActualRebarLength_CheckChanged

			_mainEventsAreregistered = False
		End If

		If unregisterUnitEvents And _unitEventsAreRegistered Then
			RemoveHandler ComboBoxModelUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxModelUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxlayoutUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxLocalDimensionUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxRebarDiameterUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler CheckBoxUseImperialBarSizes.CheckedChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxRebarTotalLengthUnit.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxSpacingUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxRangeUnits.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBox_ConcreteCover_units.SelectedIndexChanged, AddressOf Units_SelectionChanged
			RemoveHandler ComboBoxUnitsOfMass.SelectedIndexChanged, AddressOf Units_SelectionChanged

			RemoveHandler ComboBoxDefaultType.SelectedIndexChanged, AddressOf Units_SelectionChanged

			RemoveHandler ComboBoxlayoutUnits.SelectedIndexChanged, AddressOf LayoutUnits_Changed

			_unitEventsAreRegistered = False
		End If
	End Sub

	''' <summary>
	''' Only raises the flag. Nothing here resets it, so after any unit control changes it stays
	''' True for the rest of this form's use.
	''' </summary>
	Sub Units_SelectionChanged(sender As Object, e As EventArgs)
		UnitsChanged = True
	End Sub

	''' <summary>
	''' This handler, like the three below it, also listens to ComboBoxInchFractions, so changing
	''' the inch format re-evaluates every imperial group. A fraction combo is usable only when
	''' imperial display is on and the inch format is Fractions. Its digits combo is always in the
	''' opposite state, so exactly one of the two is enabled.
	''' </summary>
	Private Sub ImperialLocalDimensions_Changed(sender As Object, e As EventArgs) Handles ComboBoxInchFractions.SelectedIndexChanged, CheckBoxDisplayImperialLocalDimensions.CheckedChanged
		ComboBoxLocalDimensionUnits.Enabled = Not CheckBoxDisplayImperialLocalDimensions.Checked
		' Example: imperial display on and inch format Fractions gives an enabled fraction combo
		' and a disabled digits combo. Switching the inch format to any other value flips both.
		ComboBoxRebarDimensionFraction.Enabled = CheckBoxDisplayImperialLocalDimensions.Checked And ComboBoxInchFractions.SelectedIndex = ImperialFormat.InchFormat.Fractions
		ComboBoxRebarDimensionDigits.Enabled = Not ComboBoxRebarDimensionFraction.Enabled
	End Sub

	''' <summary>
	''' Unlike the other three imperial handlers, this one leaves the enabled state of the
	''' total-length units combo unchanged.
	''' </summary>
	Private Sub ImperialTotalLength_Changed(sender As Object, e As EventArgs) Handles ComboBoxInchFractions.SelectedIndexChanged, CheckBoxDisplayImperialTotalLength.CheckedChanged
		ComboBoxRebarLengthFraction.Enabled = CheckBoxDisplayImperialTotalLength.Checked And ComboBoxInchFractions.SelectedIndex = ImperialFormat.InchFormat.Fractions
		ComboBoxRebarTotalLengthDigits.Enabled = Not ComboBoxRebarLengthFraction.Enabled
	End Sub

	Private Sub ImperialSpacing_Changed(sender As Object, e As EventArgs) Handles ComboBoxInchFractions.SelectedIndexChanged, CheckBoxDisplayImperialSpacing.CheckedChanged
		ComboBoxSpacingUnits.Enabled = Not CheckBoxDisplayImperialSpacing.Checked
		ComboBoxSpacingFraction.Enabled = CheckBoxDisplayImperialSpacing.Checked And ComboBoxInchFractions.SelectedIndex = ImperialFormat.InchFormat.Fractions
		ComboBoxSpacingDigits.Enabled = Not ComboBoxSpacingFraction.Enabled
	End Sub

	Private Sub ImperialRange_Changed(sender As Object, e As EventArgs) Handles ComboBoxInchFractions.SelectedIndexChanged, CheckBoxDisplayImperialRange.CheckedChanged
		ComboBoxRangeUnits.Enabled = Not CheckBoxDisplayImperialRange.Checked
		ComboBoxRangeFraction.Enabled = CheckBoxDisplayImperialRange.Checked And ComboBoxInchFractions.SelectedIndex = ImperialFormat.InchFormat.Fractions
		ComboBoxRangeDigits.Enabled = Not ComboBoxRangeFraction.Enabled
	End Sub

	''' <summary>
	''' Puts the short name of the chosen layout unit on the six unit labels. It then overwrites the
	''' six paper-size text boxes with defaults for that unit's culture, which discards values the
	''' user typed.
	''' </summary>
	Sub LayoutUnits_Changed(sender As Object, e As EventArgs)
		' If no item is selected, SelectedItem is Nothing and the ToString call throws.
		Dim layoutUnit As UnitsX.Length = UnitsX.Parse(ComboBoxlayoutUnits.SelectedItem.ToString)
		Dim unitName As String = Tools.GetShortName(layoutUnit)

		Dim labels As New List(Of Label) From {
			LabelDimensionsPaterTextHeightUnits, LabelMarksPaperTextHeightUnits, LabelCellGapUnits,
			LabelBarShapeMaxWidthUnits,
			LabelBarShapeMaxHeightUnits,
			LabelBarShapeDimensionsTextHeightUnits
		}

		For Each l As Label In labels
			l.Text = unitName
		Next

		Dim unitCulture As UnitsX.Culture
		' Only millimetres maps to the Metric culture. Every other layout unit, for example
		' inches, loads the Imperial defaults.
		If layoutUnit = UnitsX.Length.Millimeters Then
			unitCulture = UnitsX.Culture.Metric
		Else
			unitCulture = UnitsX.Culture.Imperial
		End If

		TextBoxDimensionsPaperTextHeight.Text = Store.GetDefault(Store.Item.UnitTextHeight, unitCulture).ToString
		TextBoxMarkPaperTextHeight.Text = Store.GetDefault(Store.Item.MarkPaperTextHeight, unitCulture).ToString
		TextBoxCellGap_pa.Text = Store.GetDefault(Store.Item.BbsGap, unitCulture).ToString
		TextBoxBarShapeMaxWidth_pa.Text = Store.GetDefault(Store.Item.BarShapeMaxWidth_pa, unitCulture).ToString
		TextBoxBarShapeMaxHeight_pa.Text = Store.GetDefault(Store.Item.BarShapeMaxHeight_pa, unitCulture).ToString
		TextBoxBarShapeDimensionsTextHeight_pa.Text = Store.GetDefault(Store.Item.BarShapeDimensionsTextHeight_pa, unitCulture).ToString

	End Sub

	''' <summary>
	''' Opens a font dialog seeded with the current face and style and, on OK, records the chosen
	''' face, bold and italic for WriteStore.
	''' </summary>
	Private Sub ButtonFont_Click(sender As Object, e As EventArgs) Handles ButtonFont.Click
		Dim dialog As New FontDialog() With {
			.FontMustExist = True,
			.ShowEffects = False,
			.AllowVectorFonts = False,
			.AllowVerticalFonts = False
		}

		' Setting the minimum and maximum to the same value pins the dialog to size 20, so only
		' face and style are really chosen.
		Dim fontSize As Byte = 20
		dialog.MinSize = fontSize
		dialog.MaxSize = fontSize

		' Italic or regular is picked first, and bold is then ORed in, so bold italic yields
		' Italic Or Bold.
		Dim fontSyle As FontStyle
		If mfontItalic Then
			fontSyle = FontStyle.Italic
		Else
			fontSyle = FontStyle.Regular
		End If
		If mFontBold Then fontSyle = fontSyle Or FontStyle.Bold

		Dim dialogFont As New Drawing.Font(mFontTypeFace, fontSize, fontSyle)
		dialog.Font = dialogFont


		' On Cancel the fields and _updateFont stay as they were.
		If dialog.ShowDialog() = DialogResult.OK Then
			_updateFont = True

			mFontTypeFace = dialog.Font.Name
			mFontBold = dialog.Font.Bold
			mfontItalic = dialog.Font.Italic

		End If
		' The preview font and the dialog are both disposed on the OK and the Cancel paths.
		dialogFont.Dispose()
		dialog.Dispose()
	End Sub

	''' <summary>
	''' Skips the reset until mPresetEnded is True, so filling the combo during setup does not
	''' overwrite loaded values with defaults.
	''' </summary>
	Private Sub ComboBoxlayoutUnits_SelectedIndexChanged(sender As Object, e As EventArgs)
		If mPresetEnded Then
			UpdatePaperTextHeight()
		End If

	End Sub

	''' <summary>
	''' Does the same culture choice and label update as LayoutUnits_Changed. It also resets the BBS
	''' scale, whose default is fetched without a culture argument.
	''' </summary>
	Private Sub UpdatePaperTextHeight()
		Dim layoutUnit As UnitsX.Length = UnitsX.Parse(CStr(ComboBoxlayoutUnits.SelectedItem))

		Dim unitCulture As UnitsX.Culture

		If layoutUnit = UnitsX.Length.Millimeters Then
			unitCulture = UnitsX.Culture.Metric
		Else
			unitCulture = UnitsX.Culture.Imperial
		End If

		Dim unitName As String = UnitsX.GetShortName(layoutUnit)

		' DirectCast succeeds only if the stored default is a boxed Double, and any other type
		' throws InvalidCastException.
		TextBoxDimensionsPaperTextHeight.Text = CStr(DirectCast(Store.GetDefault(Store.Item.UnitTextHeight, unitCulture), Double))
		LabelDimensionsPaterTextHeightUnits.Text = unitName

		TextBoxMarkPaperTextHeight.Text = CStr(DirectCast(Store.GetDefault(Store.Item.MarkPaperTextHeight, unitCulture), Double))
		LabelMarksPaperTextHeightUnits.Text = unitName

		TextBoxBarShapeMaxWidth_pa.Text = CStr(Store.GetDefault(Store.Item.BarShapeMaxWidth_pa, unitCulture))
		LabelBarShapeMaxWidthUnits.Text = unitName

		TextBoxBarShapeMaxHeight_pa.Text = CStr(Store.GetDefault(Store.Item.BarShapeMaxHeight_pa, unitCulture))
		LabelBarShapeMaxHeightUnits.Text = unitName

		TextBoxBarShapeDimensionsTextHeight_pa.Text = CStr(Store.GetDefault(Store.Item.BarShapeDimensionsTextHeight_pa, unitCulture))
		LabelBarShapeDimensionsTextHeightUnits.Text = unitName

		TextBoxBbsScale.Text = CStr(Store.GetDefault(Store.Item.BbsScale))
		TextBoxCellGap_pa.Text = CStr(Store.GetDefault(Store.Item.BbsGap, unitCulture))
		LabelCellGapUnits.Text = unitName


	End Sub

	''' <summary>
	''' Records the open tab in _lastTab. The OK button itself does not call WriteStore.
	''' </summary>
	Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
		_lastTab = TabControl1.SelectedIndex
	End Sub


	''' <summary>
	''' Adding the projected length does not go with summing rebar dimensions. If this radio becomes
	''' checked while the sum-of-dimensions radio is checked, the actual-length radio is checked and
	''' the user is told.
	''' </summary>
	Private Sub RadioButtonAddProjectedLength_CheckChanged(sender As Object, e As EventArgs)
		If RadioButtonAddProjectedLength.Checked And RadioButtonSumOfRebarDimensions.Checked Then
			RadioButtonActualRebarLength.Checked = True
			MessageBox.Show("The following option has also been set for consistency:" & vbNewLine & vbNewLine &
							"Marks > Rebar Length > Calculate the Rebar Length as: the actual Rebar Length")
		End If

	End Sub

	''' <summary>
	''' CheckedChanged fires on both checking and unchecking, so this also runs when the user leaves
	''' actual length for sum of dimensions. If projected length is then on, the arc option is moved
	''' to straight part only. Both handlers are attached only through Register_Events.
	''' </summary>
	Private Sub RadioButtonActualRebarLength_CheckChanged(sender As Object, e As EventArgs)
		If RadioButtonAddProjectedLength.Checked And RadioButtonSumOfRebarDimensions.Checked Then
			RadioButtonStraightPartOnly.Checked = True
			MessageBox.Show("The following option has also been set for consistency:" & vbNewLine & vbNewLine &
							"Dimensions > Arc dimensions > Dimensions 'a' and 'b' shall display: the length of the straight part only")
		End If

	End Sub

	''' <summary>
	''' Shows a fixed note about the default # symbol and changes no setting.
	''' </summary>
	Private Sub InfoIcon_Click(sender As Object, e As EventArgs) Handles InfoIcon1.Click
		MessageBox.Show("Note: the # symbol is used by default if the Imperial-bar-sizes option is selected in the Units tab.")
	End Sub
	Private Sub InfoIcon2_Click(sender As Object, e As EventArgs) Handles InfoIcon2.Click
		MessageBox.Show("The length of the Rebar centerline is the actual rebar length and takes into account the bends.")
	End Sub

	''' <summary>
	''' Collects references to the form's mark-related controls into one InputControls object for
	''' the mark formatter. The controls themselves are handed over, not snapshots of their values.
	''' </summary>
	Private Sub LinkFormatter()

		Dim input As New AutoRebarX.Controls.MarkFormatter.InputControls With {
				.Culture = ComboBoxDefaultType,
				.BubbleStyle = ComboBoxBubbleStyle,
				.MarkNumberSymbol = TextBoxMarkNumberSymbol,
				.DiameterSymbol = TextBoxDiameterSymbol,
				.SpacingSymbol = TextBoxSpacingSymbol,
				.TotalNumberSymbol = TextBoxTotalNumberSymbol,
				.RebarLengthSymbol = TextBoxRebarLengthSymbol,
				.RangeSymbol = TextBoxRangeSymbol,
				.SeparatorSymbol = TextBoxSeparator,
				.Tag = TextBoxMarkTag,
				.Num = TextBoxStartingMark,
				.TypeOfSteel = TextBoxTypeOfSteel,
				.DiameterUnits = ComboBoxRebarDiameterUnits,
				.ImperialBarSizes = CheckBoxUseImperialBarSizes,
				.TotalLengthUnits = ComboBoxRebarTotalLengthUnit,
				.ImperialTotalLength = CheckBoxDisplayImperialTotalLength,
				.RebarSpacingUnits = ComboBoxSpacingUnits,
				.ImperialSpacing = CheckBoxDisplayImperialSpacing,
				.RangeUnits = ComboBoxRangeUnits,
				.ImperialRange = CheckBoxDisplayImperialRange,
				.DiameterDigits = ComboBoxRebarDiameterDigits,
				.TotalLengthDigits = ComboBoxRebarTotalLengthDigits,
				.SpacingDigits = ComboBoxSpacingDigits,
				.RangeDigits = ComboBoxRangeDigits,
				.DisplayGD = CheckBoxDisplayGD,
				.DisplayDia = CheckBoxDisplayDia,
				.DisplayS = CheckBoxDisplayS,
				.DisplayTypeOfSteel = CheckBoxDisplayTypeOfSteel,
				.DisplayN = CheckBoxDisplayN,
				.DisplayL = CheckBoxDisplayL,
				.DisplayE = CheckBoxDisplayE,
				.DisplayNote = CheckBoxDisplayNote
			}

		' The same MarkFormatter1 instance later writes its own settings in WriteStore.
		MarkFormatter1.LinkPreview(input)

	End Sub


End Class
