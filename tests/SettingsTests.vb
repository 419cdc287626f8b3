Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebarX

Namespace Global.zalranex.AutoRebar.Tests

    ''' <summary>
    ''' The settings core: one value per setting under all its names, defaults per culture, units,
    ''' bar sizes, and the options file. Every test puts the settings back as it found them.
    ''' </summary>
    Public Class SettingsTests
        Implements IDisposable

        Private ReadOnly _saved As New Dictionary(Of Store.Item, Object)

        Public Sub New()
            For Each key As Store.Item In [Enum].GetValues(GetType(Store.Item))
                _saved(key) = Store.Get(key)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each pair In _saved
                Store.Set(pair.Key, pair.Value)
            Next
        End Sub

        ''' <summary>
        ''' A value as text, numbers and enums by their number, so an enum written under one type
        ''' compares equal when read back under another.
        ''' </summary>
        Private Shared Function AsText(value As Object) As String
            If TypeOf value Is String OrElse TypeOf value Is Boolean Then Return value.ToString()
            Return CDbl(value).ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Items(names As String) As Store.Item()
            Return names.Split(","c).Select(Function(n) CType([Enum].Parse(GetType(Store.Item), n.Trim()), Store.Item)).ToArray()
        End Function

        <Theory>
        <InlineData("ModelUnits, ModelUnit, UnitRebar, rebarModelUnit_L, Unit_Length", UnitsX.Length.Meters, UnitsX.Length.Feet)>
        <InlineData("MarkDisplayN, DisplayTotalNumber, Display_ShowN, DisplayN", False, True)>
        <InlineData("BbsScale, ScaleForBendingSchedule", 20.0, 75.0)>
        <InlineData("MarkPaperTextHeight, Marks_TextHeight_pa, DimensionalStyleMaskTextHeigth_pa", 3.5, 1.8)>
        <InlineData("LengthCalculationMode, RebarLengthCalculationMode, Marks_LengthCalculationMode, RebarLengthModality", RebarX.LengthCalculationMode.Projected, RebarX.LengthCalculationMode.Actual)>
        Public Sub AWriteUnderOneNameIsReadUnderEveryOther(names As String, value As Object, other As Object)
            Dim group = Items(names)
            For Each writer In group
                For Each v In {value, other}
                    Store.Set(writer, v)
                    For Each reader In group
                        Assert.Equal(AsText(v), AsText(Store.Get(reader)))
                    Next
                Next
            Next
        End Sub

        <Fact>
        Public Sub WhatTheDialogWritesIsWhatTheDrawingCodeReads()
            Store.Set(Store.Item.ModelUnits, UnitsX.Parse("Meters"))
            Assert.Equal(UnitsValue.Meters, Options.Current.Units.ModelUnit)
            Store.Set(Store.Item.UnitMass, 1)
            Assert.Equal(UnitsOfMass.Pounds, Options.Current.Units.UnitOfMass)
            Store.Set(Store.Item.RebarModality, 3)
            Assert.Equal(Rebar.Modality.DoubleLine, Options.Current.Rebar.Modality)
            Store.Set(Store.Item.LengthCalculationMode, RebarX.LengthCalculationMode.Projected)
            Assert.Equal(Options.RebarLengthCalculationMode.SumOfDimensions, Options.Current.Mark.RebarLengthModality)
            Store.Set(Store.Item.PrecisionLocalDimension, ImperialFormat.GetPrecision(3))
            Assert.Equal(ImperialDimension.PrecisionEnum.eighth, Options.Current.Digits.ImperialLocalDimensionPrecision)

            ' The other way: Options writes AutoCAD types, and the dialog's DirectCast readers
            ' still find the exact types they cast to.
            Options.Current.Units.LayoutUnit = UnitsValue.Inches
            Assert.Equal(UnitsX.Length.Inches, DirectCast(Store.Get(Store.Item.LayoutUnits), UnitsX.Length))
            Options.Current.Digits.ImperialTotalLengthPrecision = ImperialDimension.PrecisionEnum.fourth
            Assert.Equal(ImperialFormat.Precision.fourth, DirectCast(Store.Get(Store.Item.BarLengthFraction), ImperialFormat.Precision))
        End Sub

        <Fact>
        Public Sub DefaultsArePerCultureAndTheParameterlessOneFollowsTheCultureInUse()
            For Each key In {Store.Item.ModelUnit, Store.Item.LayoutUnit, Store.Item.MarkPaperTextHeight, Store.Item.DiameterSymbol, Store.Item.UseImperialBarSizes}
                Assert.NotEqual(Store.GetDefault(key, UnitsX.Culture.Metric), Store.GetDefault(key, UnitsX.Culture.Imperial))
                For Each culture In {Options.UnitsCulture.Metric, Options.UnitsCulture.Imperial}
                    Options.Current.ActiveCulture = culture
                    Assert.Equal(Store.GetDefault(key, culture), Store.GetDefault(key))
                    Assert.Equal(Store.GetDefault(key, culture), Store.GetDefault(key, CType(culture, UnitsX.Culture)))
                Next
            Next
            Assert.Equal(UnitsValue.Inches, Options.Defaults.Units.LayoutUnit)

            ' FormOptions.4 takes a millimetre layout for Metric and anything else for Imperial.
            Assert.Equal(UnitsX.Length.Millimiters, DirectCast(Store.GetDefault(Store.Item.LayoutUnit, UnitsX.Culture.Metric), UnitsX.Length))
            Assert.NotEqual(UnitsX.Length.Millimiters, DirectCast(Store.GetDefault(Store.Item.LayoutUnit, UnitsX.Culture.Imperial), UnitsX.Length))

            ' The dialog DirectCasts these defaults, which throws unless the boxed type is exact.
            For Each culture In {UnitsX.Culture.Metric, UnitsX.Culture.Imperial}
                Assert.IsType(Of Double)(Store.GetDefault(Store.Item.UnitTextHeight, culture))
                Assert.IsType(Of Double)(Store.GetDefault(Store.Item.MarkPaperTextHeight, culture))
                Assert.IsType(Of Integer)(Store.GetDefault(Store.Item.Marks_BubbleStyle, culture))
                Assert.IsType(Of Integer)(Store.GetDefault(Store.Item.BarBendingSchedule_ImperialDimensionsDenominathor, culture))
                Assert.IsType(Of ImperialFormat.Precision)(Store.GetDefault(Store.Item.BarBendingSchedule_ImperialRangePrecision, culture))
                Assert.IsType(Of UnitsX.Length)(Store.GetDefault(Store.Item.LayoutUnit, culture))
            Next
            For Each key As Store.Item In [Enum].GetValues(GetType(Store.Item))
                Assert.NotNull(Store.Get(key))
                Assert.NotNull(Store.GetDefault(key, UnitsX.Culture.Imperial))
            Next
        End Sub

        <Fact>
        Public Sub RestoringTheUnitsDependentItemsFitsThePaletteToTheSavedUnits()
            Store.Set(Store.Item.MarkPaperTextHeight, 3.5)
            Store.Set(Store.Item.rebarDiaSize_d, 99.0)

            Options.Current.Units.UseImperialBarSizes = True
            Options.Current.Units.RebarDiameterUnit = UnitsValue.Inches
            Store.Restore_Default_UnitsDependentItems()
            Assert.True(CBool(Store.Get(Store.Item.BarSizeOrDiameter)))
            Assert.Equal(UnitsX.Length.Inches, CType(Store.Get(Store.Item.rebarDiaUnit_L), UnitsX.Length))
            Assert.Equal(Last.RebarDiameter_mm / 25.4, CDbl(Store.Get(Store.Item.Section)), 9)
            Dim size = CType(CInt(Store.Get(Store.Item.rebarID_BS)), BarSize)
            Assert.InRange(New BarDiameter(size).GetDiameter(UnitsX.Length.Millimeters), Last.RebarDiameter_mm - 3.2, Last.RebarDiameter_mm + 3.2)

            Options.Current.Units.UseImperialBarSizes = False
            Options.Current.Units.RebarDiameterUnit = UnitsValue.Millimeters
            Store.Restore_Default_UnitsDependentItems()
            Assert.False(CBool(Store.Get(Store.Item.rebarDiaByName_B)))
            Assert.Equal(UnitsX.Length.Millimeters, CType(Store.Get(Store.Item.UnitSection), UnitsX.Length))
            Assert.Equal(Last.RebarDiameter_mm, CDbl(Store.Get(Store.Item.rebarDiaSize_d)), 9)

            ' What the dialog saved is left alone.
            Assert.Equal(3.5, Options.Current.Mark.TextHeight_pa)
        End Sub

        <Fact>
        Public Sub UnitsParseTheComboTextsAndConvert()
            For Each unitText In {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"}
                Dim unit = UnitsX.Parse(unitText)
                Assert.Equal(unitText, unit.ToString())
                Assert.Equal(unitText, CType(CInt(unit), UnitsValue).ToString())
            Next
            Assert.Equal(UnitsX.Length.Millimiters, UnitsX.Parse("Millimeters"))
            Assert.Throws(Of ArgumentException)(Sub() UnitsX.Parse("Inches, Feet"))

            Assert.Equal(2500.0, UnitsX.Convert(2.5, UnitsX.Length.Meters, UnitsX.Length.Millimeters), 9)
            Assert.Equal(12.0, UnitsX.Convert(1, UnitsX.Length.Feet, UnitsX.Length.Inches), 9)
            Assert.Equal(2.54, UnitsX.Convert(1, UnitsX.Length.Inches, UnitsX.Length.Centimeters), 9)
            Assert.Equal("cm", UnitsX.GetShortName(UnitsX.Parse("Centimeters")))
            Assert.Equal("in", UnitsX.GetShortName(UnitsX.Length.Inches))
        End Sub

        <Fact>
        Public Sub BarSizesGiveTheirDiameterInAnyUnit()
            ' Up to #8 a size is its diameter in eighths of an inch.
            For n = 2 To 8
                Assert.Equal(n / 8, New BarDiameter(CType(n, BarSize)).GetDiameter(UnitsX.Length.Inches), 9)
            Next
            Assert.Equal(15.875, New BarDiameter(BarSize.No5).GetDiameter(UnitsX.Length.Millimeters), 9)
            Assert.Equal(43.0, New BarDiameter(BarSize.No14).GetDiameter(UnitsX.Length.Millimeters), 9)
            Assert.Equal(15.875, New BarDiameter(0.625, UnitsX.Length.Inches).GetDiameter(UnitsX.Length.Millimeters), 9)
            Assert.Equal(1.6, New BarDiameter(16, UnitsX.Length.Millimeters).GetDiameter(UnitsX.Length.Centimeters), 9)
        End Sub

        <Fact>
        Public Sub SettingsWrittenToTheOptionsFileAreReadBack()
            Dim folder = IO.Path.Combine(Files.MyDocuments, "AutoRebar")
            Dim folderExisted = IO.Directory.Exists(folder)
            Dim path = Files.OptionsFullPathFileName()
            Dim before As Byte() = If(IO.File.Exists(path), IO.File.ReadAllBytes(path), Nothing)
            Try
                ' No file: the defaults are read.
                If before IsNot Nothing Then IO.File.Delete(path)
                Options.Current.ActiveCulture = Options.UnitsCulture.Metric
                Options.Current.Units.ModelUnit = UnitsValue.Meters
                Files.ReadOptionsFromFile()
                Assert.Equal(Options.Defaults.Units.ModelUnit(Options.UnitsCulture.Metric), Options.Current.Units.ModelUnit)

                Options.Current.ActiveCulture = Options.UnitsCulture.Imperial
                Options.Current.Units.ModelUnit = UnitsValue.Centimeters
                Options.Current.Units.UnitOfMass = UnitsOfMass.Pounds
                Options.Current.Digits.SpacingDigits = 3
                Options.Current.Font.TypeFace = "Courier New"
                Options.Current.Rebar.Modality = Rebar.Modality.DoubleLine
                Options.Current.Rebar.CrosstieHookAngle2 = Crosstie.HookAngle.deg180
                Options.Current.Rebar.DiameterLimit_mm = 20.5
                Options.Current.LocalDimension.Hide90 = True
                Options.Current.Mark.TextHeight_pa = 3.75
                Options.Current.Mark.DiameterSymbol = "D"
                Options.Current.Mark.RebarLengthModality = Options.RebarLengthCalculationMode.SumOfDimensions
                Options.Current.MarkCall.DisplayNotes = True
                Files.WriteOptionsToFile()

                For Each key As Store.Item In [Enum].GetValues(GetType(Store.Item))
                    Store.Set(key, Store.GetDefault(key, UnitsX.Culture.Metric))
                Next
                Files.ReadOptionsFromFile()

                Assert.Equal(UnitsValue.Centimeters, Options.Current.Units.ModelUnit)
                Assert.Equal(UnitsOfMass.Pounds, Options.Current.Units.UnitOfMass)
                Assert.Equal(3, Options.Current.Digits.SpacingDigits)
                Assert.Equal("Courier New", Options.Current.Font.TypeFace)
                Assert.Equal(Rebar.Modality.DoubleLine, Options.Current.Rebar.Modality)
                Assert.Equal(Crosstie.HookAngle.deg180, Options.Current.Rebar.CrosstieHookAngle2)
                Assert.Equal(20.5, Options.Current.Rebar.DiameterLimit_mm)
                Assert.True(Options.Current.LocalDimension.Hide90)
                Assert.Equal(3.75, CDbl(Store.Get(Store.Item.MarkPaperTextHeight)))
                Assert.Equal("D", Store.Get(Store.Item.SymbolDiameter))
                Assert.Equal(Options.RebarLengthCalculationMode.SumOfDimensions, Options.Current.Mark.RebarLengthModality)
                Assert.True(Options.Current.MarkCall.DisplayNotes)
            Finally
                If before Is Nothing Then
                    IO.File.Delete(path)
                    If Not folderExisted Then IO.Directory.Delete(folder)
                Else
                    IO.File.WriteAllBytes(path, before)
                End If
            End Try
        End Sub

    End Class

End Namespace
