' Resets every control on the options form to its default value, using the unit system chosen in
' ComboBoxDefaultType to pick which set of defaults most lookups return. Values come from two
' places: typed properties under Options.Defaults, and keyed lookups through Store.GetDefault,
' some of which take the unit system and some of which do not. Each value is converted to what its
' control expects: enum names for SelectedItem, list positions for SelectedIndex, booleans for
' check boxes and text for text boxes. Font defaults are written to form fields rather than
' controls. The scale list, layers, mark formatter, BBS formatter and dictionary controls reset
' themselves through their own ReadDefaults or RestoreDefaults calls, and the two formatters
' receive the same unit system.
Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.Controls

Partial Public Class FormOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComboBoxDefaultType is read first and its index is cast straight to Options.UnitsCulture
    ''' without a range check, so the order of its items must match the enum's values; every later
    ''' lookup that takes _unitsSystem depends on this one value.
    ''' </summary>
    Public Sub ReadDefaults()
            ' Units and digits (table)
            Dim _unitsSystem = CType(ComboBoxDefaultType.SelectedIndex, Options.UnitsCulture)

            ' These combos are matched by SelectedItem against the enum member's name produced by
            ' ToString, so their item lists must hold exactly those names.
            ComboBoxModelUnits.SelectedItem = Options.Defaults.Units.ModelUnit(_unitsSystem).ToString()
            ComboBoxlayoutUnits.SelectedItem = Options.Defaults.Units.LayoutUnit(_unitsSystem).ToString()
            ComboBoxLocalDimensionUnits.SelectedItem = Options.Defaults.Units.LocalDimensionUnit(_unitsSystem).ToString()
            ComboBoxRebarDiameterUnits.SelectedItem = Options.Defaults.Units.RebarDiameterUnit(_unitsSystem).ToString()
            ComboBoxRebarTotalLengthUnit.SelectedItem = Options.Defaults.Units.RebarTotalLengthUnit(_unitsSystem).ToString()
            ComboBoxSpacingUnits.SelectedItem = Options.Defaults.Units.SpacingUnit(_unitsSystem).ToString()
            ComboBoxRangeUnits.SelectedItem = Options.Defaults.Units.RangeUnit(_unitsSystem).ToString()
            ComboBoxUnitsOfMass.SelectedItem = Options.Defaults.Units.UnitOfMass(_unitsSystem).ToString()

            ' The concrete cover unit comes from Store rather than Options.Defaults.Units. The cast to
            ' UnitsX.Length makes ToString give the enum name the combo lists, instead of a
            ' number.
            ComboBox_ConcreteCover_units.SelectedItem = CType(Store.GetDefault(Store.Item.ConcreteCover_Units, _unitsSystem), UnitsX.Length).ToString()

            ' Imperial bar sizes and the four display-imperial flags below are booleans chosen per
            ' unit system.
            CheckBoxUseImperialBarSizes.Checked = Options.Defaults.Units.UseImperialBarSizes(_unitsSystem)

            ' Each display-imperial flag covers one kind of quantity: local dimensions, total
            ' length, spacing and range.
            CheckBoxDisplayImperialLocalDimensions.Checked = Options.Defaults.Units.DisplayImperialLocalDimensions(_unitsSystem)
            CheckBoxDisplayImperialTotalLength.Checked = Options.Defaults.Units.DisplayImperialTotalLength(_unitsSystem)
            CheckBoxDisplayImperialSpacing.Checked = Options.Defaults.Units.DisplayImperialSpacing(_unitsSystem)
            CheckBoxDisplayImperialRange.Checked = Options.Defaults.Units.DisplayImperialRange(_unitsSystem)

            ' Each digit default is used directly as a list position, so the combo items must be
            ' ordered to match the value; a value below -1 or at or past the item count makes the
            ' SelectedIndex setter throw ArgumentOutOfRangeException.
            ComboBoxRebarDimensionDigits.SelectedIndex = Options.Defaults.Digits.LocalDimensionDigits(_unitsSystem)
            ComboBoxRebarDiameterDigits.SelectedIndex = Options.Defaults.Digits.RebarDiameterDigits(_unitsSystem)
            ComboBoxRebarTotalLengthDigits.SelectedIndex = Options.Defaults.Digits.RebarTotalLengthDigits(_unitsSystem)
            ComboBoxSpacingDigits.SelectedIndex = Options.Defaults.Digits.SpacingDigits(_unitsSystem)
            ComboBoxRangeDigits.SelectedIndex = Options.Defaults.Digits.RangeDigits(_unitsSystem)
            ComboBoxSingleRebarMassDigits.SelectedIndex = Options.Defaults.Digits.SingleRebarMassDigits(_unitsSystem)

            ' DirectCast unboxes only an exact Integer, so this default must be stored as Integer;
            ' a boxed Long or Short would throw InvalidCastException here.
            ComboBoxInchFractions.SelectedIndex = DirectCast(Store.GetDefault(Store.Item.BarBendingSchedule_ImperialDimensionsDenominathor, _unitsSystem), Integer)
            ' The precision defaults are ImperialFormat.Precision values, and Tools.GetIndex turns
            ' each into a list position instead of the enum value being used as the index.
            ComboBoxRebarDimensionFraction.SelectedIndex = Tools.GetIndex(DirectCast(Store.GetDefault(Store.Item.BarBendingSchedule_ImperialDimensionsPrecision, _unitsSystem), ImperialFormat.Precision))
            ComboBoxRebarLengthFraction.SelectedIndex = Tools.GetIndex(DirectCast(Store.GetDefault(Store.Item.BarBendingSchedule_ImperialLengthPrecision, _unitsSystem), ImperialFormat.Precision))
            ComboBoxSpacingFraction.SelectedIndex = Tools.GetIndex(DirectCast(Store.GetDefault(Store.Item.BarBendingSchedule_ImperialSpacingPrecision, _unitsSystem), ImperialFormat.Precision))
            ComboBoxRangeFraction.SelectedIndex = Tools.GetIndex(DirectCast(Store.GetDefault(Store.Item.BarBendingSchedule_ImperialRangePrecision, _unitsSystem), ImperialFormat.Precision))

            ' Fonts
            mFontTypeFace = Store.GetDefault(Store.Item.Font_Name).ToString()
            ' The font defaults are read without _unitsSystem, so they are the same for every unit
            ' system; _updateFont is set only after all three font fields have been written.
            mFontBold = Convert.ToBoolean(Store.GetDefault(Store.Item.Font_Bold))
            mfontItalic = Convert.ToBoolean(Store.GetDefault(Store.Item.Font_Italic))
            _updateFont = True

            ' Layers
            ScaleListControl.RestoreDefaults()

            ' The layer defaults are restored after the scale list, each by its own control.
            LayersControl.RestoreDefaults()

            ' Type of steel
            TextBoxTypeOfSteel.Text = Store.GetDefault(Store.Item.AreinforcedSteelType, _unitsSystem)

            ' Modality (letters/numbers/ambidirectional)
            ComboBoxModality.SelectedIndex = Convert.ToInt32(Store.GetDefault(Store.Item.Marks_ModalitxDownward)) - 1
            ' The overruling flag has no unit-system variant.
            CheckBoxIsOverruling.Checked = Options.Defaults.Rebar.IsOverruling
            ' Snap modality at startup
            ComboBoxSnapMode.SelectedIndex = Convert.ToInt32(Store.GetDefault(Store.Item.SnapModeAtStartup))
            ' The snap and drawing flags on these lines are read without _unitsSystem, so they do
            ' not change when the unit system changes.
            CheckBoxSwitchSnapMode.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.SwitchSnapModeAtExit))
            CheckBoxDrawConcreteEdge.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.DrawConcreteEdge))
            CheckBoxTrimEnd1.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.TrimEnd1))
            CheckBoxTrimEnd2.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.TrimEnd2))
            ' Crosshairs, bend lines, bend angles, half bend angles, perpendicular bend lines
            ComboBoxCrossHairs.SelectedIndex = Options.Defaults.SecBars.CrossHairs
            ' Crosshair fill and spacing pattern, unlike the crosshair style above, are looked up
            ' per unit system.
            CheckBox_FillCrosshairs.Checked = CBool(Store.GetDefault(Store.Item.CrosshairsFill, _unitsSystem))
            ComboBox_SpacingPattern.SelectedIndex = CInt(Store.GetDefault(Store.Item.SpacingPattern, _unitsSystem))
            ' Multipliers 1 and 2 and limit in millimeters from which to add a factor of increase of the design bends
            TextBoxDiameterMultiplier1.Text = Options.Defaults.Rebar.BendingDiameterMultiplier1.ToString()
            ' ToString with no arguments formats with the current culture, so the text follows the
            ' user's regional settings.
            TextBoxDiameterMultiplier2.Text = Options.Defaults.Rebar.BendingDiameterMultiplier2.ToString()
            TextBoxDiameterLimit_mm.Text = Options.Defaults.Rebar.DiameterLimit_mm.ToString()
            ' Local dimensions
            CheckBoxLocalDimension.Checked = Options.Defaults.Rebar.IncludeLocalDimensions
            ' Only the paper text height varies by unit system; the offset and the hide flags that
            ' follow do not.
            TextBoxDimensionsPaperTextHeight.Text = Options.Defaults.LocalDimension.TextHeight_pa(_unitsSystem).ToString()
            TextBoxUnitarOffset.Text = Options.Defaults.LocalDimension.UnitarOffset.ToString()
            CheckBoxHide45.Checked = Options.Defaults.LocalDimension.Hide45
            CheckBoxHide90.Checked = Options.Defaults.LocalDimension.Hide90
            CheckBoxHide135.Checked = Options.Defaults.LocalDimension.Hide135
            ' Hide180 is read from Store, while the other hide flags come from Options.Defaults.LocalDimension.
            CheckBoxHide180.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.LocalDimensions_Hide180))
            CheckBoxIncludeThickness.Checked = Options.Defaults.LocalDimension.IncludeThickness
            ' Length calculation: include projected length
            RadioButtonAddProjectedLength.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.LocalDimensions_IncludeProjectedLength))
            ' The second radio button is set to the negation of the first, so exactly one of them
            ' ends up checked whether or not they share a container.
            RadioButtonStraightPartOnly.Checked = Not RadioButtonAddProjectedLength.Checked
            ' Crosstie hook type
            ComboBoxCrosstieHookAngle1.SelectedIndex = Options.Defaults.Rebar.CrosstieHookAngle1
            ' Both crosstie hook angles are list positions in their combos, one for each end.
            ComboBoxCrosstieHookAngle2.SelectedIndex = Options.Defaults.Rebar.CrosstieHookAngle2
            ' Hook minimum net length in millimeters
            TextBoxHookMinimumNetLength_mm.Text = Options.Defaults.Rebar.HookMinimumNetLength_mm.ToString()
            ' Hook minimum net length diameter multiplier
            TextBoxHookMinimumNetLengthDiameterMultiplier.Text = Options.Defaults.Rebar.HookMinimumNetLengthDiameterMultiplier.ToString()
            ' Hook minimum total length in millimeters
            TextBoxHookMinimumTotalLength_mm.Text = Options.Defaults.Rebar.HookMinimumTotalLength_mm.ToString()
            ' Stirrups: lap length and termination
            TextBoxLapLength.Text = Store.GetDefault(Store.Item.ExtensionLength, _unitsSystem).ToString()
            ' The termination default is converted with CInt and used as a list position, so it
            ' must lie within the combo's item range.
            ComboBoxTermination.SelectedIndex = CInt(Store.GetDefault(Store.Item.ExtensionBarEnd, _unitsSystem))
            ' Helicoid
            textBoxSegmentation.Text = Store.GetDefault(Store.Item.Helicoid_Segmentation, _unitsSystem).ToString()
            ' The extra-turn counts for the two ends are shown as text and are not validated here.
            textBoxExtraTurns1.Text = Store.GetDefault(Store.Item.ExtraTurns1, _unitsSystem).ToString()
            textBoxExtraTurns2.Text = Store.GetDefault(Store.Item.ExtraTurns2, _unitsSystem).ToString()
            ' Drawing the loop is a per-unit-system boolean.
            checkBoxDrawLoop.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.DrawLoop, _unitsSystem))
            ' Marks
            TextBoxMarkPaperTextHeight.Text = Store.GetDefault(Store.Item.Marks_TextHeight_pa, _unitsSystem).ToString()
            ' The label shows the short name of the default layout unit, which is the unit that
            ' the mark paper text height above is expressed in.
            LabelMarksPaperTextHeightUnits.Text = UnitsX.GetShortName(DirectCast(Store.GetDefault(Store.Item.LayoutUnit, _unitsSystem), UnitsX.Length))
            ' Like the inch denominator, the bubble style must be stored as an exact Integer for
            ' DirectCast to succeed.
            ComboBoxBubbleStyle.SelectedIndex = DirectCast(Store.GetDefault(Store.Item.Marks_BubbleStyle, _unitsSystem), Integer)
            ' Each mark symbol default is copied as text, and an empty default leaves its box
            ' blank.
            TextBoxMarkNumberSymbol.Text = Store.GetDefault(Store.Item.Marks_MarkNumberSymbol, _unitsSystem).ToString()
            TextBoxDiameterSymbol.Text = Store.GetDefault(Store.Item.Marks_DiameterSymbol, _unitsSystem).ToString()
            TextBoxSpacingSymbol.Text = Store.GetDefault(Store.Item.Marks_SpacingSymbol, _unitsSystem).ToString()
            TextBoxTotalNumberSymbol.Text = Store.GetDefault(Store.Item.Marks_TotalNumberSymbol, _unitsSystem).ToString()
            TextBoxRebarLengthSymbol.Text = Store.GetDefault(Store.Item.Marks_RebarLengthSymbol, _unitsSystem).ToString()
            TextBoxVariableSymbol.Text = Store.GetDefault(Store.Item.Marks_VariableSymbol, _unitsSystem).ToString()
            TextBoxRangeSymbol.Text = Store.GetDefault(Store.Item.Marks_RangeSymbol, _unitsSystem).ToString()
            TextBoxSeparator.Text = Store.GetDefault(Store.Item.Marks_Separator, _unitsSystem).ToString()
            ' The stored mode is compared with two members; if it equals neither, both radio
            ' buttons are left unchecked.
            Dim _lengthCalculationMode = CType(Store.GetDefault(Store.Item.Marks_LengthCalculationMode, _unitsSystem), Options.RebarLengthCalculationMode)
            RadioButtonActualRebarLength.Checked = (_lengthCalculationMode = Options.RebarLengthCalculationMode.ActualLength)
            RadioButtonSumOfRebarDimensions.Checked = (_lengthCalculationMode = Options.RebarLengthCalculationMode.SumOfDimensions)

            ' The mark tag and the starting mark are written as text.
            TextBoxMarkTag.Text = Store.GetDefault(Store.Item.Marks_Tag, _unitsSystem).ToString()
            TextBoxStartingMark.Text = Store.GetDefault(Store.Item.Marks_StartMark, _unitsSystem).ToString()
            ' These display flags are per unit system, except the type-of-steel flag, which is
            ' read without _unitsSystem.
            CheckBoxDisplayGD.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowBD, _unitsSystem))
            CheckBoxDisplayDia.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowDia, _unitsSystem))
            CheckBoxDisplayS.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowS, _unitsSystem))
            CheckBoxDisplayTypeOfSteel.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowTypeOfSteel))
            CheckBoxDisplayN.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowN, _unitsSystem))
            CheckBoxDisplayL.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowL, _unitsSystem))
            CheckBoxDisplayE.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowE, _unitsSystem))
            CheckBoxDisplayNote.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.Display_ShowNote, _unitsSystem))

            ' Marks formatter
            MarkFormatter1.ReadDefaults(_unitsSystem)
            ' Renumbering and all the call flags are read without _unitsSystem, so they are shared
            ' by every unit system.
            CheckBoxRenumberMarks.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.RenumberMarks))
            CheckBoxCallBD.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallBD))
            CheckBoxCallDia.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallDia))
            CheckBoxCallSpacing.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallSpacing))
            CheckBoxCallTypeOfSteel.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallTypeOfSteel))
            CheckBoxCallN.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallN))
            CheckBoxCallLength.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallL))
            CheckBoxCallRange.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallRange))
            CheckBoxCallNote.Checked = Convert.ToBoolean(Store.GetDefault(Store.Item.CallNote))

            ' Requested dimensions
            TextBoxBarShapeMaxWidth_pa.Text = Store.GetDefault(Store.Item.ShapeRequested_MaxWidth_pa, _unitsSystem)
            ' The requested shape sizes and text height are paper values chosen per unit system.
            TextBoxBarShapeMaxHeight_pa.Text = Store.GetDefault(Store.Item.ShapeRequested_MaxHeight_pa, _unitsSystem)
            TextBoxBarShapeDimensionsTextHeight_pa.Text = Store.GetDefault(Store.Item.ShapeRequested_TextHeight_pa, _unitsSystem)
            ' The BBS scale default does not depend on the unit system.
            TextBoxBbsScale.Text = Store.GetDefault(Store.Item.BBSScale)
            ' Available dimensions
            TextBoxCellGap_pa.Text = Store.GetDefault(Store.Item.CellGap_pa, _unitsSystem)

            ' BBS formatter tab
            BbsFormatter1.ReadDefaults(_unitsSystem)

            ' Dictionary
            DictionaryControl1.ReadDefaults()


    End Sub
End Class
