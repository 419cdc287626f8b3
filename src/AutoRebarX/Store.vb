Imports System.Globalization
Imports SrcOptions = zalranex.AutoRebar.Options

Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' The settings of the running program: one value per setting, in memory, and a default per
    ''' setting (one for Metric and one for Imperial). Options.Current is a typed face over Get and
    ''' Set, Options.Defaults over GetDefault, and the settings dialog reads and writes the same
    ''' values under the names of its own tabs. Files.vb saves and loads what Options.Current
    ''' exposes; Save and Load keep every setting, and AutoRebarLayers' names and colours, in a
    ''' file beside it.
    ''' </summary>
    Public NotInheritable Class Store

        ''' <summary>
        ''' Every name the program uses for a setting. The files use up to four names for one
        ''' setting (the drawing code, the dialog's read, its defaults and its write), so those
        ''' names are members with the same value: a write under one of them is read under every
        ''' other. The first name of each group is the one the drawing code reads through Options.
        ''' </summary>
        Public Enum Item
            ' General
            UnitsCulture = 1
            Scale = 2
            ScaleForBendingSchedule = 3
            BbsScale = ScaleForBendingSchedule
            ''' <summary>The annotation scales the Scale tab lists, as "20;50;100".</summary>
            ScaleList = 4

            ' Units. ModelUnit is also the unit the palette's diameter is given in and the
            ' document unit of the link command.
            ModelUnit = 10
            ModelUnits = ModelUnit
            UnitRebar = ModelUnit
            rebarModelUnit_L = ModelUnit
            Unit_Length = ModelUnit
            ''' <summary>The paper unit: the dialog labels every paper size with it.</summary>
            LayoutUnit = 11
            LayoutUnits = LayoutUnit
            FileUnits = LayoutUnit
            LocalDimensionUnit = 12
            UnitLocalDimension = LocalDimensionUnit
            RebarDiameterUnit = 13
            UnitDiameter = RebarDiameterUnit
            Units_Length_RebarDiameter = RebarDiameterUnit
            RebarTotalLengthUnit = 14
            UnitTotalLength = RebarTotalLengthUnit
            SpacingUnit = 15
            UnitSpacing = SpacingUnit
            ''' <summary>The range unit: marks print "E=" in it and the link command "Range =".</summary>
            ExtensionUnit = 16
            UnitRange = ExtensionUnit
            ActiveUnitLength = ExtensionUnit
            ''' <summary>The unit the rebar editor shows the concrete cover in.</summary>
            ConcreteCoverUnits = 17
            ConcreteCover_Units = ConcreteCoverUnits
            UnitConcreteCover = ConcreteCoverUnits
            Units_Length_Dimensions = ConcreteCoverUnits
            UnitOfMass = 18
            UnitMass = UnitOfMass
            UseImperialBarSizes = 19
            DisplayImperialLocalDimensions = 20
            DisplayImperialTotalLength = 21
            DisplayImperialSpacing = 22
            DisplayImperialRange = 23

            ' Digits and inch fractions
            LocalDimensionDigits = 30
            RebarDiameterDigits = 31
            RebarTotalLengthDigits = 32
            SpacingDigits = 33
            ''' <summary>The link command rounds the range it prints to these digits.</summary>
            RangeDigits = 34
            NumberDecimalMark = RangeDigits
            SingleRebarMassDigits = 40
            ''' <summary>Index of the inch format: 0 fractions, 1 decimals.</summary>
            InchFractions = 35
            BarBendingSchedule_ImperialDimensionsDenominathor = InchFractions
            InchFormat = InchFractions
            ImperialLocalDimensionPrecision = 36
            BarDimensionFraction = ImperialLocalDimensionPrecision
            BarBendingSchedule_ImperialDimensionsPrecision = ImperialLocalDimensionPrecision
            PrecisionLocalDimension = ImperialLocalDimensionPrecision
            ImperialTotalLengthPrecision = 37
            BarLengthFraction = ImperialTotalLengthPrecision
            BarBendingSchedule_ImperialLengthPrecision = ImperialTotalLengthPrecision
            PrecisionTotalLength = ImperialTotalLengthPrecision
            ImperialSpacingPrecision = 38
            SpacingFraction = ImperialSpacingPrecision
            BarBendingSchedule_ImperialSpacingPrecision = ImperialSpacingPrecision
            PrecisionSpacing = ImperialSpacingPrecision
            ImperialExtensionPrecision = 39
            RangeFraction = ImperialExtensionPrecision
            BarBendingSchedule_ImperialRangePrecision = ImperialExtensionPrecision
            PrecisionRange = ImperialExtensionPrecision

            ' Font and layers
            TypeFace = 50
            FontTypeFace = TypeFace
            Font_Name = TypeFace
            Bold = 51
            FontBold = Bold
            Font_Bold = Bold
            Italic = 52
            FontItalic = Italic
            Font_Italic = Italic
            ''' <summary>
            ''' True: entities take their layer's colour. The dialog shows the opposite as
            ''' "differentiate colours".
            ''' </summary>
            LayerSameColor = 53
            ContainerTrueColor = LayerSameColor

            ' Rebars
            IncludeLocalDimensions = 60
            IsOverruling = 61
            Modality = 62
            RebarModality = Modality
            Marks_ModalitxDownward = Modality
            CrosstieHookAngle1 = 63
            CrosstieHookAngle2 = 64
            BendingDiameterMultiplier1 = 65
            BendingDiameterMultiplier2 = 66
            DiameterLimit_mm = 67
            HookMinimumNetLength_mm = 68
            HookMininumNetLengthDiameterMultiplier = 69
            HookMinimumTotalLength_mm = 70
            TypeOfSteel = 71
            DefaultSteelType = TypeOfSteel
            AreinforcedSteelType = TypeOfSteel
            SnapMode = 72
            SnapModeAtStartup = SnapMode
            SwitchSnapMode = 73
            SwitchSnapModeAtExit = SwitchSnapMode
            DrawConcreteEdge = 74
            TrimEnd1 = 75
            TrimEnd2 = 76

            ' Section bars (crosshairs)
            CrossHairsSymbol = 80
            WidthFactor = 81
            HeightFactor = 82
            CrossFactor = 83
            CrosshairsFill = 84
            FillCrossHairs = CrosshairsFill
            SpacingPattern = 85
            SpacingPatternListIndex = SpacingPattern

            ' Local dimensions
            TextHeight_pa = 90
            UnitTextHeight = TextHeight_pa
            UnitarOffset = 91
            Hide45 = 92
            Hide90 = 93
            Hide135 = 94
            Hide180 = 95
            HideDimension_180 = Hide180
            LocalDimensions_Hide180 = Hide180
            IncludeThickness = 96
            AddProjectedLength = 97
            DimensionProjected = AddProjectedLength
            LocalDimensions_IncludeProjectedLength = AddProjectedLength

            ' Circular stirrups and spirals
            LapLength = 100
            ExtensionLength = LapLength
            Termination = 101
            ExtensionBarEnd = Termination
            Segmentation = 102
            ExtensionSegmentation = Segmentation
            Helicoid_Segmentation = Segmentation
            ExtraTurns1 = 103
            ExtensionExtraTurns1 = ExtraTurns1
            ExtraTurns2 = 104
            ExtensionExtraTurns2 = ExtraTurns2
            DrawLoop = 105
            ExtensionDrawLoops = DrawLoop

            ' Marks
            ''' <summary>Mark text height on paper; every bending schedule size follows it.</summary>
            DimensionalStyleMaskTextHeigth_pa = 110
            MarkPaperTextHeight = DimensionalStyleMaskTextHeigth_pa
            Marks_TextHeight_pa = DimensionalStyleMaskTextHeigth_pa
            BubbleStyle = 111
            Marks_BubbleStyle = BubbleStyle
            MarkBubbleStyle = BubbleStyle
            SymbolMark = 112
            Marks_MarkNumberSymbol = SymbolMark
            MarkNumberSymbol = SymbolMark
            DiameterSymbol = 113
            SymbolDiameter = DiameterSymbol
            Marks_DiameterSymbol = DiameterSymbol
            MarkDiameterSymbol = DiameterSymbol
            SpacingSymbol = 114
            SymbolSpacing = SpacingSymbol
            Marks_SpacingSymbol = SpacingSymbol
            MarkSpacingSymbol = SpacingSymbol
            SymbolTotalNumber = 115
            Marks_TotalNumberSymbol = SymbolTotalNumber
            MarkTotalNumberSymbol = SymbolTotalNumber
            SymbolLength = 116
            Marks_RebarLengthSymbol = SymbolLength
            MarkRebarLengthSymbol = SymbolLength
            SymbolVariable = 117
            Marks_VariableSymbol = SymbolVariable
            MarkVariableSymbol = SymbolVariable
            SymbolRange = 118
            Marks_RangeSymbol = SymbolRange
            MarkRangeSymbol = SymbolRange
            Separator = 119
            Marks_Separator = Separator
            MarkSeparatorSymbol = Separator
            RebarLengthModality = 120
            RebarLengthCalculationMode = RebarLengthModality
            Marks_LengthCalculationMode = RebarLengthModality
            LengthCalculationMode = RebarLengthModality
            MarkTag = 121
            Marks_Tag = MarkTag
            StartingMark = 122
            MarkStartingNumber = StartingMark
            Marks_StartMark = StartingMark
            DisplayStructuralMark = 123
            Display_ShowBD = DisplayStructuralMark
            MarkDisplayGD = DisplayStructuralMark
            DisplayDiameter = 124
            Display_ShowDia = DisplayDiameter
            MarkDisplayDia = DisplayDiameter
            DisplaySpacing = 125
            Display_ShowS = DisplaySpacing
            MarkDisplayS = DisplaySpacing
            DisplaySteelType = 126
            Display_ShowTypeOfSteel = DisplaySteelType
            MarkDisplayTypeOfSteel = DisplaySteelType
            DisplayN = 127
            DisplayTotalNumber = DisplayN
            Display_ShowN = DisplayN
            MarkDisplayN = DisplayN
            DisplayL = 128
            DisplayBarLength = DisplayL
            Display_ShowL = DisplayL
            MarkDisplayL = DisplayL
            DisplayE = 129
            DisplayRangeExtension = DisplayE
            Display_ShowE = DisplayE
            MarkDisplayE = DisplayE
            DisplayNote = 130
            Display_ShowNote = DisplayNote
            MarkDisplayNote = DisplayNote
            RenumberMarks = 131
            RenumberMark = RenumberMarks

            ' Callouts
            CallStructuralMark = 140
            CallBD = CallStructuralMark
            MarkCallBD = CallStructuralMark
            DisplayD = 141
            CallDiameter = DisplayD
            CallDia = DisplayD
            MarkCallDia = DisplayD
            CallSpacing = 142
            MarkCallS = CallSpacing
            CallType = 143
            CallTypeOfSteel = CallType
            MarkCallTypeOfSteel = CallType
            MarkCallDisplayN = 144
            CallTotalNumber = MarkCallDisplayN
            CallN = MarkCallDisplayN
            MarkCallN = MarkCallDisplayN
            MarkCallDisplayL = 145
            CallLength = MarkCallDisplayL
            CallL = MarkCallDisplayL
            MarkCallL = MarkCallDisplayL
            MarkCallDisplayE = 146
            CallRange = MarkCallDisplayE
            MarkCallR = MarkCallDisplayE
            DisplayNotes = 147
            CallNote = DisplayNotes
            MarkCallNote = DisplayNotes

            ' Bending schedule (paper sizes in layout units)
            BarShapeMaxWidth_pa = 150
            ShapeRequested_MaxWidth_pa = BarShapeMaxWidth_pa
            BarShapeMaxHeight_pa = 151
            ShapeRequested_MaxHeight_pa = BarShapeMaxHeight_pa
            BarShapeDimensionsTextHeight_pa = 152
            ShapeRequested_TextHeight_pa = BarShapeDimensionsTextHeight_pa
            BbsGap = 153
            BbsCellGap_pa = BbsGap
            CellGap_pa = BbsGap

            ' Palette: the diameter new bars take while the palette is shown.
            ''' <summary>True: the diameter is the imperial bar size BarSize.</summary>
            BarSizeOrDiameter = 160
            rebarDiaByName_B = BarSizeOrDiameter
            BarSize = 161
            rebarID_BS = BarSize
            ''' <summary>The unit Section is typed in.</summary>
            UnitSection = 162
            rebarDiaUnit_L = UnitSection
            Section = 163
            rebarDiaSize_d = Section
            RebarSpecialEndStart = 164
            RebarSpecialEndEnd = 165

            ' Licence
            ''' <summary>The address of the licence server that LicenseOfficer asks.</summary>
            LicenseServer = 170
        End Enum

        ''' <summary>
        ''' Default per setting: index 0 Metric, index 1 Imperial (the values of UnitsX.Culture).
        ''' </summary>
        Private Shared ReadOnly _defaults As New Dictionary(Of Item, Object())
        ''' <summary>
        ''' The type each setting is kept in: the type its readers convert to. Set converts into
        ''' it, so a reader that uses DirectCast finds the exact type whatever the writer passed.
        ''' </summary>
        Private Shared ReadOnly _types As New Dictionary(Of Item, Type)
        Private Shared ReadOnly _values As New Dictionary(Of Item, Object)

        ''' <summary>
        ''' The settings the dialog does not write whose default follows the unit settings: the
        ''' palette's diameter. Restore_Default_UnitsDependentItems sets them back after the units
        ''' change.
        ''' </summary>
        Private Shared ReadOnly _unitsDependentItems As Item() = {Item.BarSizeOrDiameter, Item.BarSize, Item.UnitSection, Item.Section}

        ''' <summary>
        ''' Fills the defaults and starts every setting at its Metric default, so Store can be read
        ''' from the field initialisers of Options.Defaults.
        ''' </summary>
        Shared Sub New()
            Dim mm = UnitsX.Length.Millimeters
            Dim inch = UnitsX.Length.Inches
            Dim ft = UnitsX.Length.Feet

            ' General
            Define(Item.UnitsCulture, SrcOptions.UnitsCulture.Metric)
            Define(Item.Scale, 50.0)
            Define(Item.ScaleForBendingSchedule, 50.0)
            Define(Item.ScaleList, "1;2;5;10;20;25;50;100;200;500")

            ' Units
            Define(Item.ModelUnit, mm, inch)
            Define(Item.LayoutUnit, mm, inch)
            Define(Item.LocalDimensionUnit, mm, inch)
            Define(Item.RebarDiameterUnit, mm, inch)
            Define(Item.RebarTotalLengthUnit, mm, ft)
            Define(Item.SpacingUnit, mm, inch)
            Define(Item.ExtensionUnit, mm, ft)
            Define(Item.ConcreteCoverUnits, mm, inch)
            Define(Item.UnitOfMass, Global.zalranex.AutoRebar.UnitsOfMass.Kilograms, Global.zalranex.AutoRebar.UnitsOfMass.Pounds)
            Define(Item.UseImperialBarSizes, False, True)
            Define(Item.DisplayImperialLocalDimensions, False, True)
            Define(Item.DisplayImperialTotalLength, False, True)
            Define(Item.DisplayImperialSpacing, False, True)
            Define(Item.DisplayImperialRange, False, True)

            ' Digits: a count of decimals, which is also the index in the digit combos (0 to 4).
            Define(Item.LocalDimensionDigits, 0, 2)
            Define(Item.RebarDiameterDigits, 0, 3)
            Define(Item.RebarTotalLengthDigits, 0, 2)
            Define(Item.SpacingDigits, 0, 2)
            Define(Item.RangeDigits, 0, 2)
            Define(Item.SingleRebarMassDigits, 2, 2)
            Define(Item.InchFractions, CInt(ImperialFormat.InchFormat.Fractions))
            Define(Item.ImperialLocalDimensionPrecision, ImperialFormat.Precision.second)
            Define(Item.ImperialTotalLengthPrecision, ImperialFormat.Precision.second)
            Define(Item.ImperialSpacingPrecision, ImperialFormat.Precision.second)
            Define(Item.ImperialExtensionPrecision, ImperialFormat.Precision.second)

            ' Font and layers
            Define(Item.TypeFace, "Arial")
            Define(Item.Bold, False)
            Define(Item.Italic, False)
            Define(Item.LayerSameColor, True)

            ' Rebars. Mandrel 4 diameters up to a 16 mm bar and 7 above it; hooks at least 50 mm or
            ' 5 diameters straight and 100 mm in all.
            Define(Item.IncludeLocalDimensions, True)
            Define(Item.IsOverruling, True)
            Define(Item.Modality, Global.zalranex.AutoRebar.Rebar.Modality.Thick)
            Define(Item.CrosstieHookAngle1, Global.zalranex.AutoRebar.Crosstie.HookAngle.deg135)
            Define(Item.CrosstieHookAngle2, Global.zalranex.AutoRebar.Crosstie.HookAngle.deg90)
            Define(Item.BendingDiameterMultiplier1, 4.0)
            Define(Item.BendingDiameterMultiplier2, 7.0)
            Define(Item.DiameterLimit_mm, 16.0)
            Define(Item.HookMinimumNetLength_mm, 50.0)
            Define(Item.HookMininumNetLengthDiameterMultiplier, 5.0)
            Define(Item.HookMinimumTotalLength_mm, 100.0)
            Define(Item.TypeOfSteel, "B450C", "Grade 60")
            Define(Item.SnapMode, 0)
            Define(Item.SwitchSnapMode, True)
            Define(Item.DrawConcreteEdge, False)
            Define(Item.TrimEnd1, False)
            Define(Item.TrimEnd2, False)

            ' Section bars
            Define(Item.CrossHairsSymbol, SrcOptions.CrossHairsModality.internalCross)
            Define(Item.WidthFactor, 1.5)
            Define(Item.HeightFactor, 1.5)
            Define(Item.CrossFactor, 1.5)
            Define(Item.CrosshairsFill, False)
            Define(Item.SpacingPattern, 0)

            ' Local dimensions: 2.5 mm or 0.1 in on paper, text offset 0.2 text heights.
            Define(Item.TextHeight_pa, 2.5, 0.1)
            Define(Item.UnitarOffset, 0.2)
            Define(Item.Hide45, False)
            Define(Item.Hide90, False)
            Define(Item.Hide135, False)
            Define(Item.Hide180, False)
            Define(Item.IncludeThickness, True)
            Define(Item.AddProjectedLength, True)

            ' Circular stirrups (lap in diameters, termination index 4 = 135° hook) and spirals
            Define(Item.LapLength, 40)
            Define(Item.Termination, 4)
            Define(Item.Segmentation, 4)
            Define(Item.ExtraTurns1, 1)
            Define(Item.ExtraTurns2, 1)
            Define(Item.DrawLoop, True)

            ' Marks. The texts MarkStrings writes ("N=", "L=", "E=", "~" between variable
            ' lengths) are the symbols; an imperial diameter is a bar size "#".
            Define(Item.DimensionalStyleMaskTextHeigth_pa, 2.5, 0.1)
            Define(Item.BubbleStyle, 4)
            Define(Item.SymbolMark, "")
            Define(Item.DiameterSymbol, "∅", "#")
            Define(Item.SpacingSymbol, "/", "@")
            Define(Item.SymbolTotalNumber, "N=")
            Define(Item.SymbolLength, "L=")
            Define(Item.SymbolVariable, "~")
            Define(Item.SymbolRange, "E=")
            Define(Item.Separator, " ")
            Define(Item.RebarLengthModality, SrcOptions.RebarLengthCalculationMode.ActualLength)
            Define(Item.MarkTag, "")
            Define(Item.StartingMark, 1)
            Define(Item.DisplayStructuralMark, False)
            Define(Item.DisplayDiameter, True)
            Define(Item.DisplaySpacing, True)
            Define(Item.DisplaySteelType, False)
            Define(Item.DisplayN, True)
            Define(Item.DisplayL, True)
            Define(Item.DisplayE, True)
            Define(Item.DisplayNote, True)
            Define(Item.RenumberMarks, True)

            ' Callouts
            Define(Item.CallStructuralMark, False)
            Define(Item.DisplayD, True)
            Define(Item.CallSpacing, True)
            Define(Item.CallType, False)
            Define(Item.MarkCallDisplayN, False)
            Define(Item.MarkCallDisplayL, False)
            Define(Item.MarkCallDisplayE, False)
            Define(Item.DisplayNotes, False)

            ' Bending schedule, in layout units (millimetres or inches)
            Define(Item.BarShapeMaxWidth_pa, 40.0, 1.6)
            Define(Item.BarShapeMaxHeight_pa, 20.0, 0.8)
            Define(Item.BarShapeDimensionsTextHeight_pa, 1.25, 0.05)
            Define(Item.BbsGap, 1.5, 0.06)

            ' Palette
            DefineUnitsDependent(Item.BarSizeOrDiameter, GetType(Boolean))
            DefineUnitsDependent(Item.BarSize, GetType(Integer))
            DefineUnitsDependent(Item.UnitSection, GetType(UnitsX.Length))
            DefineUnitsDependent(Item.Section, GetType(Double))
            Define(Item.RebarSpecialEndStart, CInt(Global.zalranex.AutoRebar.SpecialEnd.SpecialEndType.None))
            Define(Item.RebarSpecialEndEnd, CInt(Global.zalranex.AutoRebar.SpecialEnd.SpecialEndType.None))

            ' Licence: a server on this machine.
            Define(Item.LicenseServer, "http://127.0.0.1:47100/license/")

            For Each key In _types.Keys
                _values(key) = GetDefault(key, UnitsX.Culture.Metric)
            Next
        End Sub

        Private Shared Sub Define(key As Item, value As Object)
            Define(key, value, value)
        End Sub

        Private Shared Sub Define(key As Item, metric As Object, imperial As Object)
            _types.Add(key, metric.GetType())
            _defaults.Add(key, {metric, imperial})
        End Sub

        Private Shared Sub DefineUnitsDependent(key As Item, type As Type)
            _types.Add(key, type)
        End Sub

        ''' <summary>
        ''' The current value of a setting, boxed in the type its readers convert to.
        ''' </summary>
        Public Shared Function [Get](key As Item) As Object
            Return _values(key)
        End Function

        ''' <summary>
        ''' Replaces the value of a setting. The value is converted to the setting's type, so an
        ''' AutoCAD UnitsValue and a UnitsX.Length, or an Integer index and an enum, hold the same
        ''' setting.
        ''' </summary>
        Public Shared Sub [Set](key As Item, value As Object)
            _values(key) = ToItemType(value, _types(key))
        End Sub

        ''' <summary>
        ''' The default of the culture in use (Item.UnitsCulture).
        ''' </summary>
        Public Shared Function GetDefault(key As Item) As Object
            Return GetDefault(key, CType(CInt(_values(Item.UnitsCulture)), UnitsX.Culture))
        End Function

        ''' <summary>
        ''' The default for a culture. Settings that do not depend on the culture give the same
        ''' value for both.
        ''' </summary>
        Public Shared Function GetDefault(key As Item, culture As UnitsX.Culture) As Object
            If Array.IndexOf(_unitsDependentItems, key) >= 0 Then
                Return UnitsDependentValue(key, Function(other) GetDefault(other, culture))
            End If
            Return _defaults(key)(CInt(culture))
        End Function

        Public Shared Function GetDefault(key As Item, culture As SrcOptions.UnitsCulture) As Object
            Return GetDefault(key, CType(CInt(culture), UnitsX.Culture))
        End Function

        ''' <summary>
        ''' Sets the palette's diameter back to a default that fits the units now saved: a bar
        ''' size when imperial bar sizes are used, otherwise the last diameter (Last.RebarDiameter_mm)
        ''' in the rebar diameter unit. Run after the settings dialog changed the units.
        ''' </summary>
        Public Shared Sub Restore_Default_UnitsDependentItems()
            For Each key In _unitsDependentItems
                _values(key) = UnitsDependentValue(key, AddressOf [Get])
            Next
        End Sub

        ''' <summary>
        ''' The default of a units-dependent setting, computed from the unit settings that source
        ''' gives (the current values, or the defaults of a culture).
        ''' </summary>
        Private Shared Function UnitsDependentValue(key As Item, source As Func(Of Item, Object)) As Object
            Dim diameter_mm As Double = Global.zalranex.AutoRebar.Last.RebarDiameter_mm
            Dim diameterUnit = CType(CInt(source(Item.RebarDiameterUnit)), UnitsX.Length)
            Select Case key
                Case Item.BarSizeOrDiameter
                    Return CBool(source(Item.UseImperialBarSizes))
                Case Item.BarSize
                    Return Global.zalranex.AutoRebar.Units.ConvertToImperialBarSize_imp(diameter_mm)
                Case Item.UnitSection
                    Return diameterUnit
                Case Else
                    Return UnitsX.Convert(diameter_mm, UnitsX.Length.Millimeters, diameterUnit)
            End Select
        End Function

        ''' <summary>
        ''' The file of Save and Load: Settings, in the AutoRebar folder of the options file.
        ''' </summary>
        Public Shared Function FullPathFileName() As String
            Return IO.Path.Combine(IO.Path.GetDirectoryName(Global.zalranex.AutoRebar.Files.OptionsFullPathFileName()), "Settings")
        End Function

        ''' <summary>
        ''' Writes every setting, then every AutoRebarLayers field ("BarreDinamiche.Name"), one
        ''' "name=value" a line, culture-invariant. Run when the settings dialog's OK saves the
        ''' options file.
        ''' </summary>
        Public Shared Sub Save()
            Dim lines = _values.Select(Function(v) v.Key.ToString() & "=" & System.Convert.ToString(v.Value, CultureInfo.InvariantCulture)).ToList()
            For Each layer In GetType(Global.zalranex.AutoRebar.AutoRebarLayers).GetNestedTypes()
                For Each field In layer.GetFields()
                    lines.Add(layer.Name & "." & field.Name & "=" & System.Convert.ToString(field.GetValue(Nothing), CultureInfo.InvariantCulture))
                Next
            Next
            IO.File.WriteAllLines(FullPathFileName(), lines)
        End Sub

        ''' <summary>
        ''' Reads back what Save wrote, at the start after Files.ReadOptionsFromFile. Every line is
        ''' converted before any is set, so a missing or unreadable file leaves the settings as
        ''' they are.
        ''' </summary>
        Public Shared Sub Load()
            Dim assignments As New List(Of Action)
            Try
                For Each line In IO.File.ReadAllLines(FullPathFileName())
                    Dim pair = line.Split({"="c}, 2)
                    Dim names = pair(0).Split("."c)
                    If names.Length = 1 Then
                        Dim key = CType([Enum].Parse(GetType(Item), names(0)), Item)
                        Dim value = ToItemType(pair(1), _types(key))
                        assignments.Add(Sub() _values(key) = value)
                    Else
                        Dim field = GetType(Global.zalranex.AutoRebar.AutoRebarLayers).GetNestedType(names(0)).GetField(names(1))
                        Dim value = ToItemType(pair(1), field.FieldType)
                        assignments.Add(Sub() field.SetValue(Nothing, value))
                    End If
                Next
            Catch ex As Exception
                Return
            End Try
            assignments.ForEach(Sub(assign) assign())
        End Sub

        Private Shared Function ToItemType(value As Object, type As Type) As Object
            If value Is Nothing OrElse type.IsInstanceOfType(value) Then
                Return value
            End If
            If type.IsEnum Then
                If TypeOf value Is String Then
                    Return [Enum].Parse(type, CStr(value), True)
                End If
                Return [Enum].ToObject(type, System.Convert.ToInt64(value, CultureInfo.InvariantCulture))
            End If
            Return System.Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
