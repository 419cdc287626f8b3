Imports System.Xml.Serialization
Imports zalranex.AutoRebarX
Imports Autodesk.AutoCAD.DatabaseServices

Imports UM = zalranex.AutoRebar.Units

''' <summary>
''' Options keeps two parallel trees of nested classes. Current reads and writes live values through
''' Store, one item per property. Defaults exposes Store's default for the same items, some of them
''' per culture. Most class names appear in both trees (Units, Digits, Font, Rebar, LocalDimension,
''' Mark, MarkCall, SecBars, Performance), but BendingSchedule exists only under Current. A new
''' setting therefore needs its Store item, its Current property and usually its Defaults property,
''' all naming the same item.
''' </summary>
Public Class Options
#Region "general"
    ''' <summary>
    ''' Selects which set of culture-dependent defaults Defaults returns. Imperial takes 1 by
    ''' following Metric.
    ''' </summary>
    Public Enum UnitsCulture
        ''' <summary>
        ''' Being zero, Metric is the value an unassigned UnitsCulture field or variable holds.
        ''' Defaults.DefaultType is also fixed to this member.
        ''' </summary>
        Metric = 0
        Imperial
    End Enum

    ''' <summary>
    ''' The values are set explicitly. Current.SecBars.CrossHairs and its default both use this
    ''' type.
    ''' </summary>
    Public Enum CrossHairsModality
        ''' <summary>
        ''' Zero means no crosshair symbol, and it is also what an unassigned CrossHairsModality
        ''' holds. The four non-zero members pair internal or external with a Cross or a Plus form.
        ''' </summary>
        none = 0
        internalCross = 1
        externalCross = 2
        internalPlus = 3
        externalPlus = 4
    End Enum

    ''' <summary>
    ''' Current.Mark.RebarLengthModality and its default in Defaults.Mark choose between these two
    ''' modes. ActualLength is zero, so an unassigned field holds it.
    ''' </summary>
    Public Enum RebarLengthCalculationMode
        ActualLength = 0
        SumOfDimensions = 1
    End Enum
#End Region

#Region "current and default options"
    ''' <summary>
    ''' Live settings. Every getter goes back to Store and nothing is cached here, so a value
    ''' written through a setter is what the next read returns.
    ''' </summary>
    Public Class Current
        ''' <summary>
        ''' The parameterless culture-dependent properties in Defaults follow this value.
        ''' </summary>
        Public Shared Property ActiveCulture As UnitsCulture
            Get
                ' The culture is read again on every call. Switching it therefore changes the next
                ' result of every parameterless culture-dependent default. The cached Defaults
                ' fields are read without a culture, so a switch does not affect them.
                Return Store.Get(Store.Item.UnitsCulture)
            End Get
            Set(value As UnitsCulture)
                ' This setter writes only the UnitsCulture item. Nothing here copies the new
                ' culture's defaults into the live unit, digit or symbol settings, which keep
                ' their own stored values.
                Store.[Set](Store.Item.UnitsCulture, value)
            End Set
        End Property
        ''' <summary>
        ''' The parameterless TextHeight_ud of LocalDimension and Mark multiplies by this scale.
        ''' </summary>
        Public Shared Property Scale As Double
            Get
                ' Every parameterless TextHeight_ud call reads Scale again, so a new value affects
                ' the next computed height. Nothing in this class recomputes heights that callers
                ' obtained earlier.
                Return Store.Get(Store.Item.Scale)
            End Get
            Set(value As Double)
                Store.[Set](Store.Item.Scale, value)
            End Set
        End Property
        ''' <summary>
        ''' ScaleForBendingSchedule is kept under its own item, independent of Scale, so setting one
        ''' leaves the other unchanged. The BendingSchedule conversions below read neither scale
        ''' themselves; they take the scale as an argument.
        ''' </summary>
        Public Shared Property ScaleForBendingSchedule As Double
            Get
                Return Store.Get(Store.Item.ScaleForBendingSchedule)
            End Get
            Set(value As Double)
                Store.[Set](Store.Item.ScaleForBendingSchedule, value)
            End Set
        End Property

        ''' <summary>
        ''' This nested class is named Units, so inside Options an unqualified Units resolves here.
        ''' Unit conversion is therefore reached through the UM alias.
        ''' </summary>
        Public Class Units
            ''' <summary>
            ''' LayoutUnit is the source unit of every text and schedule height conversion. Paper
            ''' height times scale is treated as a length in this unit and then converted to
            ''' ModelUnit.
            ''' </summary>
            Public Shared Property LayoutUnit As UnitsValue
                Get
                    Return Store.Get(Store.Item.LayoutUnit)
                End Get
                Set(value As UnitsValue)
                    Store.Set(Store.Item.LayoutUnit, value)
                End Set
            End Property
            ''' <summary>
            ''' ModelUnit is the target unit of the height conversions, and the millimetre limits in
            ''' Current.Rebar are converted into it. Changing it therefore changes the unit in which
            ''' BendingRadius_ud and HookLength_ud expect diameter_ud and return their result.
            ''' </summary>
            Public Shared Property ModelUnit As UnitsValue
                Get
                    Return Store.Get(Store.Item.ModelUnit)
                End Get
                Set(value As UnitsValue)
                    Store.Set(Store.Item.ModelUnit, value)
                End Set
            End Property
            ''' <summary>
            ''' LocalDimensionUnit is the target unit of LocalDimension.Factor, whose source unit is
            ''' ModelUnit.
            ''' </summary>
            Public Shared Property LocalDimensionUnit As UnitsValue
                Get
                    Return Store.Get(Store.Item.LocalDimensionUnit)
                End Get
                Set(value As UnitsValue)
                    Store.Set(Store.Item.LocalDimensionUnit, value)
                End Set
            End Property
            ''' <summary>
            ''' The diameter unit is kept apart from ModelUnit. The Rebar functions in this class do
            ''' not read it; they take diameters already in model units.
            ''' </summary>
            Public Shared Property RebarDiameterUnit As UnitsValue
                Get
                    Return Store.Get(Store.Item.RebarDiameterUnit)
                End Get
                Set(value As UnitsValue)
                    Store.Set(Store.Item.RebarDiameterUnit, value)
                End Set
            End Property
            ''' <summary>
            ''' Diameter, total length and spacing each have their own unit item, so they can differ
            ''' from one another. Defaults.Units gives each of them a default per culture.
            ''' </summary>
            Public Shared Property RebarTotalLengthUnit As UnitsValue
                Get
                    Return Store.Get(Store.Item.RebarTotalLengthUnit)
                End Get
                Set(value As UnitsValue)
                    Store.Set(Store.Item.RebarTotalLengthUnit, value)
                End Set
            End Property
            Public Shared Property SpacingUnit As UnitsValue
                Get
                    Return Store.Get(Store.Item.SpacingUnit)
                End Get
                Set(value As UnitsValue)
                    Store.Set(Store.Item.SpacingUnit, value)
                End Set
            End Property
            ''' <summary>
            ''' Defaults.Units exposes the default for this same item under the name RangeUnit.
            ''' </summary>
            Public Shared Property ExtensionUnit As UnitsValue
                Get
                    Return Store.Get(Store.Item.ExtensionUnit)
                End Get
                Set(value As UnitsValue)
                    Store.Set(Store.Item.ExtensionUnit, value)
                End Set
            End Property
            ''' <summary>
            ''' This property is typed UnitsOfMass rather than UnitsValue, so it holds a mass unit
            ''' and not a length unit.
            ''' </summary>
            Public Shared Property UnitOfMass As UnitsOfMass
                Get
                    Return Store.Get(Store.Item.UnitOfMass)
                End Get
                Set(value As UnitsOfMass)
                    Store.Set(Store.Item.UnitOfMass, value)
                End Set
            End Property
            ''' <summary>
            ''' This flag is its own item. Writing ModelUnit or the other units through this class
            ''' does not change it, and writing it does not change them.
            ''' </summary>
            Public Shared Property UseImperialBarSizes As Boolean
                Get
                    Return Store.Get(Store.Item.UseImperialBarSizes)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.UseImperialBarSizes, value)
                End Set
            End Property

            ''' <summary>
            ''' There is one Boolean per displayed quantity: local dimensions, total length, spacing
            ''' and range. Each is a separate Store item with a per-culture default in
            ''' Defaults.Units, so they switch independently.
            ''' </summary>
            Public Shared Property DisplayImperialLocalDimensions As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayImperialLocalDimensions)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayImperialLocalDimensions, value)
                End Set
            End Property

            Public Shared Property DisplayImperialTotalLength As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayImperialTotalLength)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayImperialTotalLength, value)
                End Set
            End Property

            Public Shared Property DisplayImperialSpacing As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayImperialSpacing)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayImperialSpacing, value)
                End Set
            End Property

            Public Shared Property DisplayImperialRange As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayImperialRange)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayImperialRange, value)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Integer digit counts for decimal display sit beside ImperialDimension.PrecisionEnum
        ''' settings for imperial display. Defaults.Digits provides defaults only for the integer
        ''' counts.
        ''' </summary>
        Public Class Digits
            Public Shared Property LocalDimensionDigits As Integer
                Get
                    Return Store.Get(Store.Item.LocalDimensionDigits)
                End Get
                Set(value As Integer)
                    Store.Set(Store.Item.LocalDimensionDigits, value)
                End Set
            End Property
            Public Shared Property RebarDiameterDigits As Integer
                Get
                    Return Store.Get(Store.Item.RebarDiameterDigits)
                End Get
                Set(value As Integer)
                    Store.Set(Store.Item.RebarDiameterDigits, value)
                End Set
            End Property
            Public Shared Property RebarTotalLengthDigits As Integer
                Get
                    Return Store.Get(Store.Item.RebarTotalLengthDigits)
                End Get
                Set(value As Integer)
                    Store.Set(Store.Item.RebarTotalLengthDigits, value)
                End Set
            End Property
            Public Shared Property SpacingDigits As Integer
                Get
                    Return Store.Get(Store.Item.SpacingDigits)
                End Get
                Set(value As Integer)
                    Store.Set(Store.Item.SpacingDigits, value)
                End Set
            End Property
            Public Shared Property RangeDigits As Integer
                Get
                    Return Store.Get(Store.Item.RangeDigits)
                End Get
                Set(value As Integer)
                    Store.Set(Store.Item.RangeDigits, value)
                End Set
            End Property
            ''' <summary>
            ''' This is the only digit count in the class that applies to a mass rather than a
            ''' length.
            ''' </summary>
            Public Shared Property SingleRebarMassDigits As Integer
                Get
                    Return Store.Get(Store.Item.SingleRebarMassDigits)
                End Get
                Set(value As Integer)
                    Store.Set(Store.Item.SingleRebarMassDigits, value)
                End Set
            End Property


            ''' <summary>
            ''' The four imperial precision settings have no counterpart in Defaults.Digits, so
            ''' Defaults offers no value to reset them from.
            ''' </summary>
            Public Shared Property ImperialLocalDimensionPrecision As ImperialDimension.PrecisionEnum
                Get
                    Return Store.Get(Store.Item.ImperialLocalDimensionPrecision)
                End Get
                Set(value As ImperialDimension.PrecisionEnum)
                    Store.Set(Store.Item.ImperialLocalDimensionPrecision, value)
                End Set
            End Property

            Public Shared Property ImperialTotalLengthPrecision As ImperialDimension.PrecisionEnum
                Get
                    Return Store.Get(Store.Item.ImperialTotalLengthPrecision)
                End Get
                Set(value As ImperialDimension.PrecisionEnum)
                    Store.Set(Store.Item.ImperialTotalLengthPrecision, value)
                End Set
            End Property

            Public Shared Property ImperialSpacingPrecision As ImperialDimension.PrecisionEnum
                Get
                    Return Store.Get(Store.Item.ImperialSpacingPrecision)
                End Get
                Set(value As ImperialDimension.PrecisionEnum)
                    Store.Set(Store.Item.ImperialSpacingPrecision, value)
                End Set
            End Property

            Public Shared Property ImperialExtensionPrecision As ImperialDimension.PrecisionEnum
                Get
                    Return Store.Get(Store.Item.ImperialExtensionPrecision)
                End Get
                Set(value As ImperialDimension.PrecisionEnum)
                    Store.Set(Store.Item.ImperialExtensionPrecision, value)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' The typeface name and the two style flags are separate items, so each can be changed
        ''' alone. Defaults.Font caches their defaults the first time it is used.
        ''' </summary>
        Public Class Font
            Public Shared Property TypeFace As String
                Get
                    Return Store.Get(Store.Item.TypeFace)
                End Get
                Set(value As String)
                    Store.Set(Store.Item.TypeFace, value)
                End Set
            End Property
            Public Shared Property Bold As Boolean
                Get
                    Return Store.Get(Store.Item.Bold)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.Bold, value)
                End Set
            End Property
            Public Shared Property Italic As Boolean
                Get
                    Return Store.Get(Store.Item.Italic)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.Italic, value)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Bar settings, plus two functions that turn the bend and hook parameters into model-unit
        ''' lengths. Every parameter is re-read from Store on each call, so a new multiplier, limit
        ''' or minimum takes effect on the very next BendingRadius_ud or HookLength_ud.
        ''' </summary>
        Public Class Rebar
            Public Shared Property IncludeLocalDimensions As Boolean
                Get
                    Return Store.Get(Store.Item.IncludeLocalDimensions)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.IncludeLocalDimensions, value)
                End Set
            End Property

            Public Shared Property IsOverruling As Boolean
                Get
                    Return Store.Get(Store.Item.IsOverruling)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.IsOverruling, value)
                End Set
            End Property

            ''' <summary>
            ''' Global is needed here. Inside this nested class the name Rebar resolves to
            ''' Options.Current.Rebar, not to the outer zalranex.AutoRebar.Rebar type that declares
            ''' Modality.
            ''' </summary>
            Public Shared Property Modality As Global.zalranex.AutoRebar.Rebar.Modality
                Get
                    Return Store.Get(Store.Item.Modality)
                End Get
                Set(value As Global.zalranex.AutoRebar.Rebar.Modality)
                    Store.Set(Store.Item.Modality, value)
                End Set
            End Property


            ''' <summary>
            ''' The two crosstie ends have separate items, so each end can take a different
            ''' HookAngle. Each end has its own cached default in Defaults.Rebar.
            ''' </summary>
            Public Shared Property CrosstieHookAngle1 As Crosstie.HookAngle
                Get
                    Return Store.Get(Store.Item.CrosstieHookAngle1)
                End Get
                Set(value As Crosstie.HookAngle)
                    Store.Set(Store.Item.CrosstieHookAngle1, value)
                End Set
            End Property

            Public Shared Property CrosstieHookAngle2 As Crosstie.HookAngle
                Get
                    Return Store.Get(Store.Item.CrosstieHookAngle2)
                End Get
                Set(value As Crosstie.HookAngle)
                    Store.Set(Store.Item.CrosstieHookAngle2, value)
                End Set
            End Property

            ''' <summary>
            ''' BendingRadius_ud applies this multiplier to bars whose diameter is at or below
            ''' DiameterLimit_mm, once that limit has been converted to model units.
            ''' </summary>
            Public Shared Property BendingDiameterMultiplier1 As Double
                Get
                    Return Store.Get(Store.Item.BendingDiameterMultiplier1)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.BendingDiameterMultiplier1, value)
                End Set
            End Property

            ''' <summary>
            ''' BendingRadius_ud applies this multiplier only to bars strictly thicker than the
            ''' converted diameter limit.
            ''' </summary>
            Public Shared Property BendingDiameterMultiplier2 As Double
                Get
                    Return Store.Get(Store.Item.BendingDiameterMultiplier2)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.BendingDiameterMultiplier2, value)
                End Set
            End Property

            ''' <summary>
            ''' Kept in millimetres whatever the culture or model unit. BendingRadius_ud converts it
            ''' before comparing.
            ''' </summary>
            Public Shared Property DiameterLimit_mm As Double
                Get
                    Return Store.Get(Store.Item.DiameterLimit_mm)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.DiameterLimit_mm, value)
                End Set
            End Property

            ''' <summary>
            ''' Millimetres. HookLength_ud converts it to model units.
            ''' </summary>
            Public Shared Property HookMinimumNetLength_mm As Double
                Get
                    Return Store.Get(Store.Item.HookMinimumNetLength_mm)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.HookMinimumNetLength_mm, value)
                End Set
            End Property

            ''' <summary>
            ''' The Store item is spelled HookMininumNetLengthDiameterMultiplier. Defaults.Rebar
            ''' reads the same spelling, and the two must keep naming the same item.
            ''' </summary>
            Public Shared Property HookMinimumNetLengthDiameterMultiplier As Double
                Get
                    Return Store.Get(Store.Item.HookMininumNetLengthDiameterMultiplier)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.HookMininumNetLengthDiameterMultiplier, value)
                End Set
            End Property

            ''' <summary>
            ''' Millimetres. This is the floor for the whole hook, radius included.
            ''' </summary>
            Public Shared Property HookMinimumTotalLength_mm As Double
                Get
                    Return Store.Get(Store.Item.HookMinimumTotalLength_mm)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.HookMinimumTotalLength_mm, value)
                End Set
            End Property

            ''' <summary>
            ''' Bend radius for a bar of the given diameter, in model units. The diameter limit is
            ''' stored in millimetres and converted to the current ModelUnit on every call, so
            ''' diameter_ud must already be in model units. Bars up to and including the limit use
            ''' BendingDiameterMultiplier1, thicker bars use BendingDiameterMultiplier2.
            ''' </summary>
            Public Shared Function BendingRadius_ud(ByVal diameter_ud As Double) As Double
                ' The limit is converted on each call, so the comparison below is made in model
                ' units. Example: with ModelUnit in centimetres, a 16 mm limit becomes 1.6. A
                ' diameter_ud of 1.6 then takes the first multiplier and 2.0 takes the second.
                Dim diameterLimit As Double = UM.Convert(DiameterLimit_mm, UnitsValue.Millimeters, Options.Current.Units.ModelUnit)
                Dim bendingDiameter As Double
                ' The test is inclusive, so a bar exactly at the limit uses
                ' BendingDiameterMultiplier1. A diameter of zero gives a bend diameter, and a
                ' radius, of zero.
                If diameter_ud <= diameterLimit Then
                    bendingDiameter = BendingDiameterMultiplier1 * diameter_ud
                Else
                    bendingDiameter = BendingDiameterMultiplier2 * diameter_ud
                End If
                ' Half the bend diameter plus half the bar diameter. Example with multiplier 4 and
                ' a 16 bar: bend diameter 64, result (64 + 16) / 2 = 40.
                Return (bendingDiameter + diameter_ud) / 2
            End Function

            ''' <summary>
            ''' Hook length in model units: radius plus net straight length, but never less than the
            ''' converted total minimum. Both millimetre minimums are converted on each call, so
            ''' diameter_ud must be in model units, as in BendingRadius_ud.
            ''' </summary>
            Public Shared Function HookLength_ud(diameter_ud As Double) As Double
                ' The net minimum is converted from millimetres into the current model unit on
                ' this call. It therefore follows a ModelUnit change made between calls.
                Dim minimumLength As Double = UM.Convert(HookMinimumNetLength_mm, UnitsValue.Millimeters, Options.Current.Units.ModelUnit)
                ' The radius comes from BendingRadius_ud, so the hook inherits the same inclusive
                ' switch between the two bending multipliers.
                Dim radius As Double = BendingRadius_ud(diameter_ud)
                ' The net part is the larger of a fixed millimetre floor and a multiple of the
                ' diameter. Thin bars get the fixed floor and thick bars get the proportional one.
                Dim netLength As Double = Math.Max(
                    minimumLength,
                    HookMinimumNetLengthDiameterMultiplier * diameter_ud)

                ' This floor is compared with radius plus net length, so for thin bars it can
                ' outweigh both parts. Example, in millimetres with an 8 bar, multiplier 4, net
                ' minimum 50, net multiplier 5 and total minimum 100: radius (32 + 8) / 2 = 20,
                ' net = max(50, 40) = 50, result = max(70, 100) = 100.
                Dim minimumTotLength As Double = UM.Convert(HookMinimumTotalLength_mm, UnitsValue.Millimeters, Options.Current.Units.ModelUnit)

                ' Example, model unit millimetres, 16 bar, radius 40, net minimum 50, net
                ' multiplier 5, total minimum 100: net = max(50, 80) = 80, result = max(40 + 80,
                ' 100) = 120.
                Return Math.Max(radius + netLength, minimumTotLength)

            End Function

        End Class

        ''' <summary>
        ''' Settings for dimension text placed along bars. The text height is stored on paper and
        ''' turned into model units by TextHeight_ud. Factor gives the ratio from model units to the
        ''' local dimension unit.
        ''' </summary>
        Public Class LocalDimension
            ''' <summary>
            ''' Height on paper in layout units. Model-space height is this times the scale.
            ''' </summary>
            Public Shared Property TextHeight_pa As Double
                Get
                    Return Store.Get(Store.Item.TextHeight_pa)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.TextHeight_pa, value)
                End Set
            End Property


            ''' <summary>
            ''' UnitarOffset is a stored Double with a cached default in Defaults.LocalDimension.
            ''' Nothing in this class scales it by text height or converts its unit.
            ''' </summary>
            Public Shared Property UnitarOffset As Double
                Get
                    Return Store.Get(Store.Item.UnitarOffset)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.UnitarOffset, value)
                End Set
            End Property

            ''' <summary>
            ''' There are three independent flags, one per angle, each with its own item and its own
            ''' cached default.
            ''' </summary>
            Public Shared Property Hide45 As Boolean
                Get
                    Return Store.Get(Store.Item.Hide45)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.Hide45, value)
                End Set
            End Property

            Public Shared Property Hide90 As Boolean
                Get
                    Return Store.Get(Store.Item.Hide90)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.Hide90, value)
                End Set
            End Property

            Public Shared Property Hide135 As Boolean
                Get
                    Return Store.Get(Store.Item.Hide135)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.Hide135, value)
                End Set
            End Property

            ''' <summary>
            ''' IncludeThickness is a stored flag; Defaults.LocalDimension caches its default at
            ''' first use.
            ''' </summary>
            Public Shared Property IncludeThickness As Boolean
                Get
                    Return Store.Get(Store.Item.IncludeThickness)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.IncludeThickness, value)
                End Set
            End Property

            ''' <summary>
            ''' Multiplier from model unit to local dimension unit, found by converting one unit.
            ''' Example: with the model in millimetres and local dimensions in centimetres it is
            ''' 0.1. Both units are read on each call, so the factor follows unit changes at once.
            ''' </summary>
            Public Shared Function Factor() As Double
                ' Both units are passed in a fixed order, model unit first. Swapping them would
                ' give the reciprocal ratio, for example 10 instead of 0.1.
                Return UM.Convert(1, Current.Units.ModelUnit, Current.Units.LocalDimensionUnit)
            End Function

            ''' <summary>
            ''' Model-space text height: paper height times Current.Scale, converted from layout
            ''' unit to model unit. Example: 2.5 at scale 50 gives 125 layout units, which is 125
            ''' model units when both units are millimetres.
            ''' </summary>
            Public Shared Function TextHeight_ud() As Double
                ' Current.Scale, both units and TextHeight_pa are all read on this call, so a
                ' change to any of them shows up in the next result.
                Return UM.Convert(Options.Current.Scale * TextHeight_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

            ''' <summary>
            ''' Same calculation with a scale supplied by the caller instead of Current.Scale.
            ''' </summary>
            Public Shared Function TextHeight_ud(scale As Double) As Double
                ' The caller's scale replaces Current.Scale, while TextHeight_pa and both units
                ' are still the live ones. Example: 2.5 at scale 100, with millimetres throughout,
                ' gives 250.
                Return UM.Convert(scale * TextHeight_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

        End Class

        ''' <summary>
        ''' Mark text height is kept under the DimensionalStyleMaskTextHeigth_pa item. The bending
        ''' schedule sizes are all derived from it.
        ''' </summary>
        Public Class Mark
            Public Shared Property TextHeight_pa As Double
                Get
                    Return Store.Get(Store.Item.DimensionalStyleMaskTextHeigth_pa)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.DimensionalStyleMaskTextHeigth_pa, value)
                End Set
            End Property

            ''' <summary>
            ''' The starting mark is an integer kept on its own item; Defaults.Mark caches its
            ''' default.
            ''' </summary>
            Public Shared Property StartingMark As Integer
                Get
                    Return Store.Get(Store.Item.StartingMark)
                End Get
                Set(value As Integer)
                    Store.Set(Store.Item.StartingMark, value)
                End Set
            End Property

            ''' <summary>
            ''' Same rule as LocalDimension.TextHeight_ud, applied to the mark text height.
            ''' </summary>
            Public Shared Function TextHeight_ud() As Double
                ' Example: a mark height of 3.5 at Current.Scale 20, with layout and model both in
                ' millimetres, gives 70.
                Return UM.Convert(Current.Scale * TextHeight_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

            ''' <summary>
            ''' This overload takes the scale from the caller. The mark height and both units are
            ''' still read live, as in the parameterless form.
            ''' </summary>
            Public Shared Function TextHeight_ud(scale As Double) As Double
                Return UM.Convert(scale * TextHeight_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

            ''' <summary>
            ''' DisplayN, DisplayL and DisplayE here belong to the mark. MarkCall reads its own N, L
            ''' and E items, so switching one of these leaves the mark call unchanged.
            ''' </summary>
            Public Shared Property DisplayN As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayN)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayN, value)
                End Set
            End Property

            Public Shared Property DisplayL As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayL)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayL, value)
                End Set
            End Property

            Public Shared Property DisplayE As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayE)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayE, value)
                End Set
            End Property

            ''' <summary>
            ''' The diameter and spacing symbols are strings with per-culture defaults in
            ''' Defaults.Mark. This class stores them as given, with no check on length or content.
            ''' </summary>
            Public Shared Property DiameterSymbol As String
                Get
                    Return Store.Get(Store.Item.DiameterSymbol)
                End Get
                Set(value As String)
                    Store.Set(Store.Item.DiameterSymbol, value)
                End Set
            End Property

            Public Shared Property SpacingSymbol As String
                Get
                    Return Store.Get(Store.Item.SpacingSymbol)
                End Get
                Set(value As String)
                    Store.Set(Store.Item.SpacingSymbol, value)
                End Set
            End Property

            ''' <summary>
            ''' Selects one of the two RebarLengthCalculationMode values. Its default in
            ''' Defaults.Mark has no culture form.
            ''' </summary>
            Public Shared Property RebarLengthModality As RebarLengthCalculationMode
                Get
                    Return Store.Get(Store.Item.RebarLengthModality)
                End Get
                Set(value As RebarLengthCalculationMode)
                    Store.Set(Store.Item.RebarLengthModality, value)
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Nothing here is stored. Every size is a fixed ratio of Mark.TextHeight_pa, so changing
        ''' the mark text height resizes the whole schedule. With a mark height of 2.5: table text
        ''' 2.5, local dimension text 1.25, gap about 1.667, cell about 20.833 high by 41.667 wide.
        ''' </summary>
        Public Class BendingSchedule
            ''' <summary>
            ''' Table text is the mark height itself, with no factor, so it equals
            ''' Mark.TextHeight_pa exactly.
            ''' </summary>
            Public Shared ReadOnly Property TableTextHeigh_pa As Double
                Get
                    Return Mark.TextHeight_pa
                End Get
            End Property

            Public Shared ReadOnly Property LocalDimensionTextHeigh_pa As Double
                Get
                    Return 0.5 * Mark.TextHeight_pa ' Local dimension text is half of table text
                End Get
            End Property

            Public Shared ReadOnly Property Gap_pa As Double
                Get
                    Return (1 / 1.5) * Mark.TextHeight_pa ' Gap is about a line and half lower than tableTextStyle
                End Get
            End Property

            Public Shared ReadOnly Property MiniatureCellHeigth_pa As Double
                Get
                    ' The width factor below is exactly twice this one, so miniature cells stay
                    ' twice as wide as they are high at any text height.
                    Return 8.333333333333334 * Mark.TextHeight_pa
                End Get
            End Property

            Public Shared ReadOnly Property MiniatureCellWidth_pa As Double
                Get
                    Return 16.666666666666668 * Mark.TextHeight_pa
                End Get
            End Property

            ''' <summary>
            ''' Unlike LocalDimension and Mark, these conversions have no overload that uses
            ''' Current.Scale. The caller must always pass the scale.
            ''' </summary>
            Public Shared Function TableTextHeigh_ud(scale As Double) As Double
                ' Example: mark height 2.5 at scale 50, with layout and model in millimetres,
                ' gives 2.5 × 50 = 125.
                Return UM.Convert(scale * TableTextHeigh_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

            Public Shared Function LocalDimensionTextHeight_ud(scale As Double) As Double
                ' In the same example this gives 1.25 × 50 = 62.5, which is half the table text
                ' height.
                Return UM.Convert(scale * LocalDimensionTextHeigh_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

            Public Shared Function Gap_ud(scale As Double) As Double
                ' In the same example this gives about 1.667 × 50, roughly 83.33.
                Return UM.Convert(scale * Gap_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

            Public Shared Function MiniatureCellHeigth_ud(scale As Double) As Double
                ' In the same example this gives about 20.833 × 50, roughly 1041.67.
                Return UM.Convert(scale * MiniatureCellHeigth_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function
            Public Shared Function MiniatureCellWidth_ud(scale As Double) As Double
                ' For the same scale and units the result is twice MiniatureCellHeigth_ud, about
                ' 2083.33 in the example.
                Return UM.Convert(scale * MiniatureCellWidth_pa, Options.Current.Units.LayoutUnit, Options.Current.Units.ModelUnit)
            End Function

        End Class

        ''' <summary>
        ''' Flags for the mark call, each on its own item. N, L and E have twins in Mark that are
        ''' stored apart.
        ''' </summary>
        Public Class MarkCall

            ''' <summary>
            ''' DisplayD and DisplayNotes have no counterpart in Mark; only the mark call reads
            ''' their items.
            ''' </summary>
            Public Shared Property DisplayD As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayD)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayD, value)
                End Set
            End Property
            ''' <summary>
            ''' Reads MarkCallDisplayN, not DisplayN, so the mark call and the mark switch N
            ''' independently. The same holds for L and E.
            ''' </summary>
            Public Shared Property DisplayN As Boolean
                Get
                    Return Store.Get(Store.Item.MarkCallDisplayN)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.MarkCallDisplayN, value)
                End Set
            End Property
            Public Shared Property DisplayL As Boolean
                Get
                    Return Store.Get(Store.Item.MarkCallDisplayL)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.MarkCallDisplayL, value)
                End Set
            End Property
            Public Shared Property DisplayE As Boolean
                Get
                    Return Store.Get(Store.Item.MarkCallDisplayE)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.MarkCallDisplayE, value)
                End Set
            End Property
            Public Shared Property DisplayNotes As Boolean
                Get
                    Return Store.Get(Store.Item.DisplayNotes)
                End Get
                Set(value As Boolean)
                    Store.Set(Store.Item.DisplayNotes, value)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Section bar symbol settings: which crosshair form to draw, plus width, height and cross
        ''' factors stored as plain Doubles.
        ''' </summary>
        Public Class SecBars
            ''' <summary>
            ''' The value is stored under the CrossHairsSymbol item, a name different from the
            ''' property's. Defaults.SecBars reads the same item.
            ''' </summary>
            Public Shared Property CrossHairs As CrossHairsModality
                Get
                    Return Store.Get(Store.Item.CrossHairsSymbol)
                End Get
                Set(value As CrossHairsModality)
                    Store.Set(Store.Item.CrossHairsSymbol, value)
                End Set
            End Property
            ''' <summary>
            ''' No range check is made here, so any Double, zero or negative included, is stored as
            ''' given. The defaults are cached in Defaults.SecBars.
            ''' </summary>
            Public Shared Property WidthFactor As Double
                Get
                    Return Store.Get(Store.Item.WidthFactor)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.WidthFactor, value)
                End Set
            End Property
            ''' <summary>
            ''' Spelled HeigthFactor here but reads the HeightFactor item. Defaults exposes the same
            ''' value as HeightFactor.
            ''' </summary>
            Public Shared Property HeigthFactor As Double
                Get
                    Return Store.Get(Store.Item.HeightFactor)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.HeightFactor, value)
                End Set
            End Property
            Public Shared Property CrossFactor As Double
                Get
                    Return Store.Get(Store.Item.CrossFactor)
                End Get
                Set(value As Double)
                    Store.Set(Store.Item.CrossFactor, value)
                End Set
            End Property
        End Class

        ''' <summary>
        ''' RealTimeUpdates always reads True, and assigning it has no effect.
        ''' </summary>
        Public Class Performance
            Public Shared Property RealTimeUpdates As Boolean
                Get
                    Return True
                End Get
                Set(value As Boolean)
                End Set
            End Property
        End Class

    End Class


    ''' <summary>
    ''' Two kinds of defaults. Culture-independent values are read from Store once, when their
    ''' nested class is first used, and are kept in private shared fields. Culture-dependent values
    ''' have an overload taking a UnitsCulture, plus a parameterless form that follows
    ''' Current.ActiveCulture and is read on every call.
    ''' </summary>
    Public Class Defaults
        ''' <summary>
        ''' A fixed constant. It is not read from Store and does not follow ActiveCulture.
        ''' </summary>
        Public Const DefaultType As UnitsCulture = UnitsCulture.Metric
        ''' <summary>
        ''' Read once at type initialisation. Later changes to Store defaults are not seen through
        ''' Defaults.Scale.
        ''' </summary>
        Private Shared m_Scale As Double = Store.GetDefault(Store.Item.Scale)
        ''' <summary>
        ''' This field is cached the same way as m_Scale: read through Store.GetDefault without a
        ''' culture, once, at type initialisation.
        ''' </summary>
        Private Shared m_ScaleForBendingSchedule As Double = Store.GetDefault(Store.Item.ScaleForBendingSchedule)
        ''' <summary>
        ''' Returns the cached default, not Current.Scale. It does not follow ActiveCulture.
        ''' </summary>
        Public Shared ReadOnly Property Scale As Double
            Get
                Return m_Scale
            End Get
        End Property
        Public Shared ReadOnly Property ScaleForBendingSchedule As Double
            Get
                Return m_ScaleForBendingSchedule
            End Get
        End Property
        ''' <summary>
        ''' Each unit default has two forms. The indexed property asks Store for the given culture's
        ''' default. The parameterless one passes Current.ActiveCulture. Neither form is cached, so
        ''' every read reaches Store.
        ''' </summary>
        Public Class Units
            Public Shared ReadOnly Property LayoutUnit As UnitsValue
                Get
                    ' The argument selects the indexed overload below. Current.ActiveCulture is
                    ' read on this call, so a culture switch changes the next result.
                    Return LayoutUnit(Current.ActiveCulture)
                End Get
            End Property
            ''' <summary>
            ''' Returns the default for any culture, not only the active one.
            ''' </summary>
            Public Shared ReadOnly Property LayoutUnit(dt As UnitsCulture) As UnitsValue
                Get
                    ' Example: LayoutUnit(UnitsCulture.Imperial) returns the imperial default even
                    ' while ActiveCulture is Metric.
                    Return Store.GetDefault(Store.Item.LayoutUnit, dt)
                End Get
            End Property
            Public Shared ReadOnly Property ModelUnit As UnitsValue
                Get
                    Return ModelUnit(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property ModelUnit(dt As UnitsCulture) As UnitsValue
                Get
                    Return Store.GetDefault(Store.Item.ModelUnit, dt)
                End Get
            End Property
            Public Shared ReadOnly Property LocalDimensionUnit As UnitsValue
                Get
                    Return LocalDimensionUnit(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property LocalDimensionUnit(dt As UnitsCulture) As UnitsValue
                Get
                    Return Store.GetDefault(Store.Item.LocalDimensionUnit, dt)
                End Get
            End Property
            Public Shared ReadOnly Property RebarDiameterUnit As UnitsValue
                Get
                    Return RebarDiameterUnit(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property RebarDiameterUnit(dt As UnitsCulture) As UnitsValue
                Get
                    Return Store.GetDefault(Store.Item.RebarDiameterUnit, dt)
                End Get
            End Property
            Public Shared ReadOnly Property RebarTotalLengthUnit As UnitsValue
                Get
                    Return RebarTotalLengthUnit(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property RebarTotalLengthUnit(dt As UnitsCulture) As UnitsValue
                Get
                    Return Store.GetDefault(Store.Item.RebarTotalLengthUnit, dt)
                End Get
            End Property
            Public Shared ReadOnly Property SpacingUnit As UnitsValue
                Get
                    Return SpacingUnit(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property SpacingUnit(dt As UnitsCulture) As UnitsValue
                Get
                    Return Store.GetDefault(Store.Item.SpacingUnit, dt)
                End Get
            End Property

            ''' <summary>
            ''' The range default comes from the ExtensionUnit item. Current.Units has no RangeUnit
            ''' and exposes this value as ExtensionUnit.
            ''' </summary>
            Public Shared ReadOnly Property RangeUnit As UnitsValue
                Get
                    Return RangeUnit(Current.ActiveCulture)
                End Get
            End Property

            Public Shared ReadOnly Property RangeUnit(dt As UnitsCulture) As UnitsValue
                Get
                    Return Store.GetDefault(Store.Item.ExtensionUnit, dt)
                End Get
            End Property

            Public Shared ReadOnly Property UnitOfMass As UnitsOfMass
                Get
                    Return UnitOfMass(Current.ActiveCulture)
                End Get
            End Property
            ''' <summary>
            ''' The mass unit default depends on culture, as the length units do.
            ''' </summary>
            Public Shared ReadOnly Property UnitOfMass(dt As UnitsCulture) As UnitsOfMass
                Get
                    Return Store.GetDefault(Store.Item.UnitOfMass, dt)
                End Get
            End Property
            Public Shared ReadOnly Property UseImperialBarSizes As Boolean
                Get
                    Return UseImperialBarSizes(Current.ActiveCulture)
                End Get
            End Property
            ''' <summary>
            ''' Each culture has its own default choice of bar size system.
            ''' </summary>
            Public Shared ReadOnly Property UseImperialBarSizes(dt As UnitsCulture) As Boolean
                Get
                    Return Store.GetDefault(Store.Item.UseImperialBarSizes, dt)
                End Get
            End Property


            Public Shared ReadOnly Property DisplayImperialLocalDimensions As Boolean
                Get
                    Return DisplayImperialLocalDimensions(Current.ActiveCulture)
                End Get
            End Property
            ''' <summary>
            ''' Each of the four DisplayImperial flags has a per-culture default here. Current.Units
            ''' stores a single value for each flag.
            ''' </summary>
            Public Shared ReadOnly Property DisplayImperialLocalDimensions(dt As UnitsCulture) As Boolean
                Get
                    Return Store.GetDefault(Store.Item.DisplayImperialLocalDimensions, dt)
                End Get
            End Property

            Public Shared ReadOnly Property DisplayImperialTotalLength As Boolean
                Get
                    Return DisplayImperialTotalLength(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property DisplayImperialTotalLength(dt As UnitsCulture) As Boolean
                Get
                    Return Store.GetDefault(Store.Item.DisplayImperialTotalLength, dt)
                End Get
            End Property

            Public Shared ReadOnly Property DisplayImperialSpacing As Boolean
                Get
                    Return DisplayImperialSpacing(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property DisplayImperialSpacing(dt As UnitsCulture) As Boolean
                Get
                    Return Store.GetDefault(Store.Item.DisplayImperialSpacing, dt)
                End Get
            End Property

            Public Shared ReadOnly Property DisplayImperialRange As Boolean
                Get
                    Return DisplayImperialRange(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property DisplayImperialRange(dt As UnitsCulture) As Boolean
                Get
                    Return Store.GetDefault(Store.Item.DisplayImperialRange, dt)
                End Get
            End Property


        End Class

        ''' <summary>
        ''' Only the six integer digit counts have defaults here. Each uses the same two forms as
        ''' Defaults.Units and is read from Store on every access.
        ''' </summary>
        Public Class Digits
            Public Shared ReadOnly Property LocalDimensionDigits As Integer
                Get
                    Return LocalDimensionDigits(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property LocalDimensionDigits(dt As UnitsCulture) As Integer
                Get
                    Return Store.GetDefault(Store.Item.LocalDimensionDigits, dt)
                End Get
            End Property
            Public Shared ReadOnly Property RebarDiameterDigits As Integer
                Get
                    Return RebarDiameterDigits(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property RebarDiameterDigits(dt As UnitsCulture) As Integer
                Get
                    Return Store.GetDefault(Store.Item.RebarDiameterDigits, dt)
                End Get
            End Property
            Public Shared ReadOnly Property RebarTotalLengthDigits As Integer
                Get
                    Return RebarTotalLengthDigits(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property RebarTotalLengthDigits(dt As UnitsCulture) As Integer
                Get
                    Return Store.GetDefault(Store.Item.RebarTotalLengthDigits, dt)
                End Get
            End Property
            Public Shared ReadOnly Property SpacingDigits As Integer
                Get
                    Return SpacingDigits(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property SpacingDigits(dt As UnitsCulture) As Integer
                Get
                    Return Store.GetDefault(Store.Item.SpacingDigits, dt)
                End Get
            End Property
            Public Shared ReadOnly Property RangeDigits As Integer
                Get
                    Return RangeDigits(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property RangeDigits(dt As UnitsCulture) As Integer
                Get
                    Return Store.GetDefault(Store.Item.RangeDigits, dt)
                End Get
            End Property
            Public Shared ReadOnly Property SingleRebarMassDigits As Integer
                Get
                    Return SingleRebarMassDigits(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property SingleRebarMassDigits(dt As UnitsCulture) As Integer
                Get
                    Return Store.GetDefault(Store.Item.SingleRebarMassDigits, dt)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Font defaults are culture-independent and cached on first use.
        ''' </summary>
        Public Class Font
            ''' <summary>
            ''' These three fields are read through Store.GetDefault without a culture, once, at
            ''' type initialisation.
            ''' </summary>
            Private Shared m_TypeFace As String = Store.GetDefault(Store.Item.TypeFace)
            Private Shared m_Bold As Boolean = Store.GetDefault(Store.Item.Bold)
            Private Shared m_Italic As Boolean = Store.GetDefault(Store.Item.Italic)
            Public Shared ReadOnly Property TypeFace As String
                Get
                    Return m_TypeFace
                End Get
            End Property
            Public Shared ReadOnly Property Bold As Boolean
                Get
                    Return m_Bold
                End Get
            End Property
            Public Shared ReadOnly Property Italic As Boolean
                Get
                    Return m_Italic
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Bending and hook defaults are cached on first use. The _mm values stay in millimetres
        ''' here; only the Current.Rebar methods convert them.
        ''' </summary>
        Public Class Rebar
            ''' <summary>
            ''' All eleven bar default fields are shared initialisers, so they are read together at
            ''' type initialisation and none follows later changes in Store. The values stay in
            ''' Store's own units.
            ''' </summary>
            Private Shared m_IncludeLocalDimensions As Boolean = Store.GetDefault(Store.Item.IncludeLocalDimensions)
            Private Shared m_IsOverruling As Boolean = Store.GetDefault(Store.Item.IsOverruling)

            ''' <summary>
            ''' Global is needed for the same reason as in Current.Rebar: inside this class, Rebar
            ''' names Defaults.Rebar.
            ''' </summary>
            Private Shared m_Modality As Global.zalranex.AutoRebar.Rebar.Modality = Store.GetDefault(Store.Item.Modality)

            Private Shared m_CrosstieHookAngle1 As Crosstie.HookAngle = Store.GetDefault(Store.Item.CrosstieHookAngle1)
            Private Shared m_CrosstieHookAngle2 As Crosstie.HookAngle = Store.GetDefault(Store.Item.CrosstieHookAngle2)

            Private Shared m_BendingDiameterMultiplier1 As Double = Store.GetDefault(Store.Item.BendingDiameterMultiplier1)
            Private Shared m_BendingDiameterMultiplier2 As Double = Store.GetDefault(Store.Item.BendingDiameterMultiplier2)
            ''' <summary>
            ''' This is a raw millimetre value. To compare it with a model-unit diameter it must go
            ''' through UM.Convert, as Current.Rebar.BendingRadius_ud does with the live limit.
            ''' </summary>
            Private Shared m_DiameterLimit_mm As Double = Store.GetDefault(Store.Item.DiameterLimit_mm)
            Private Shared m_HookMinimumNetLength_mm As Double = Store.GetDefault(Store.Item.HookMinimumNetLength_mm)
            ''' <summary>
            ''' Reads the HookMininum spelling, the same item that Current.Rebar's
            ''' HookMinimumNetLengthDiameterMultiplier uses.
            ''' </summary>
            Private Shared m_HookMinimumNetLengthDiameterMultiplier As Double = Store.GetDefault(Store.Item.HookMininumNetLengthDiameterMultiplier)
            Private Shared m_HookMinimumTotalLength_mm As Double = Store.GetDefault(Store.Item.HookMinimumTotalLength_mm)


            Public Shared ReadOnly Property IncludeLocalDimensions As Boolean
                Get
                    Return m_IncludeLocalDimensions
                End Get
            End Property
            Public Shared ReadOnly Property IsOverruling As Boolean
                Get
                    Return m_IsOverruling
                End Get
            End Property
            Public Shared ReadOnly Property Modality As Global.zalranex.AutoRebar.Rebar.Modality
                Get
                    Return m_Modality
                End Get
            End Property


            Public Shared ReadOnly Property CrosstieHookAngle1 As Crosstie.HookAngle
                Get
                    Return m_CrosstieHookAngle1
                End Get
            End Property
            Public Shared ReadOnly Property CrosstieHookAngle2 As Crosstie.HookAngle
                Get
                    Return m_CrosstieHookAngle2
                End Get
            End Property

            Public Shared ReadOnly Property BendingDiameterMultiplier1 As Double
                Get
                    Return m_BendingDiameterMultiplier1
                End Get
            End Property
            Public Shared ReadOnly Property BendingDiameterMultiplier2 As Double
                Get
                    Return m_BendingDiameterMultiplier2
                End Get
            End Property
            Public Shared ReadOnly Property DiameterLimit_mm As Double
                Get
                    Return m_DiameterLimit_mm
                End Get
            End Property
            Public Shared ReadOnly Property HookMinimumNetLength_mm As Double
                Get
                    Return m_HookMinimumNetLength_mm
                End Get
            End Property
            Public Shared ReadOnly Property HookMinimumNetLengthDiameterMultiplier As Double
                Get
                    Return m_HookMinimumNetLengthDiameterMultiplier
                End Get
            End Property
            Public Shared ReadOnly Property HookMinimumTotalLength_mm As Double
                Get
                    Return m_HookMinimumTotalLength_mm
                End Get
            End Property
        End Class

        ''' <summary>
        ''' The offset and four flags are cached at type initialisation. Only the text height is
        ''' read per culture on each access.
        ''' </summary>
        Public Class LocalDimension
            Private Shared m_UnitarOffset As Double = Store.GetDefault(Store.Item.UnitarOffset)
            Private Shared m_Hide45 As Boolean = Store.GetDefault(Store.Item.Hide45)
            Private Shared m_Hide90 As Boolean = Store.GetDefault(Store.Item.Hide90)
            Private Shared m_Hide135 As Boolean = Store.GetDefault(Store.Item.Hide135)
            Private Shared m_IncludeThickness As Boolean = Store.GetDefault(Store.Item.IncludeThickness)
            ''' <summary>
            ''' Culture-dependent, unlike the other local dimension defaults below, which are
            ''' cached.
            ''' </summary>
            Public Shared ReadOnly Property TextHeight_pa As Double
                Get
                    Return TextHeight_pa(Current.ActiveCulture)
                End Get
            End Property
            ''' <summary>
            ''' Example: TextHeight_pa(UnitsCulture.Metric) gives the metric default even while
            ''' ActiveCulture is Imperial.
            ''' </summary>
            Public Shared ReadOnly Property TextHeight_pa(dt As UnitsCulture) As Double
                Get
                    Return Store.GetDefault(Store.Item.TextHeight_pa, dt)
                End Get
            End Property

            Public Shared ReadOnly Property UnitarOffset As Double
                Get
                    Return m_UnitarOffset
                End Get
            End Property
            Public Shared ReadOnly Property Hide45 As Boolean
                Get
                    Return m_Hide45
                End Get
            End Property
            Public Shared ReadOnly Property Hide90 As Boolean
                Get
                    Return m_Hide90
                End Get
            End Property
            Public Shared ReadOnly Property Hide135 As Boolean
                Get
                    Return m_Hide135
                End Get
            End Property
            Public Shared ReadOnly Property IncludeThickness As Boolean
                Get
                    Return m_IncludeThickness
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Mark defaults mix three kinds of value. The starting mark and the N, L and E flags are
        ''' cached. The text height and both symbols are read per culture. RebarLengthModality is
        ''' read on each access without a culture.
        ''' </summary>
        Public Class Mark
            Private Shared m_StartingMark As Integer = Store.GetDefault(Store.Item.StartingMark)
            ''' <summary>
            ''' These cached fields read the mark's own DisplayL, DisplayN and DisplayE items, not
            ''' the MarkCall ones.
            ''' </summary>
            Private Shared m_DisplayL As Boolean = Store.GetDefault(Store.Item.DisplayL)
            Private Shared m_DisplayN As Boolean = Store.GetDefault(Store.Item.DisplayN)
            Private Shared m_DisplayE As Boolean = Store.GetDefault(Store.Item.DisplayE)
            ''' <summary>
            ''' Reads the same item as Current.Mark.TextHeight_pa and depends on culture.
            ''' </summary>
            Public Shared ReadOnly Property TextHeight_pa As Double
                Get
                    Return TextHeight_pa(Current.ActiveCulture)
                End Get
            End Property
            ''' <summary>
            ''' Since Current.BendingSchedule derives every schedule size from the live mark height,
            ''' writing this default into Current.Mark.TextHeight_pa also sets all schedule sizes.
            ''' </summary>
            Public Shared ReadOnly Property TextHeight_pa(dt As UnitsCulture) As Double
                Get
                    Return Store.GetDefault(Store.Item.DimensionalStyleMaskTextHeigth_pa, dt)
                End Get
            End Property
            Public Shared ReadOnly Property StartingMark As Integer
                Get
                    Return m_StartingMark
                End Get
            End Property
            Public Shared ReadOnly Property DisplayL As Boolean
                Get
                    Return m_DisplayL
                End Get
            End Property
            Public Shared ReadOnly Property DisplayN As Boolean
                Get
                    Return m_DisplayN
                End Get
            End Property
            Public Shared ReadOnly Property DisplayE As Boolean
                Get
                    Return m_DisplayE
                End Get
            End Property
            Public Shared ReadOnly Property DiameterSymbol As String
                Get
                    Return DiameterSymbol(Current.ActiveCulture)
                End Get
            End Property
            ''' <summary>
            ''' The symbol strings are chosen per culture.
            ''' </summary>
            Public Shared ReadOnly Property DiameterSymbol(dt As UnitsCulture) As String
                Get
                    Return Store.GetDefault(Store.Item.DiameterSymbol, dt)
                End Get
            End Property
            Public Shared ReadOnly Property SpacingSymbol As String
                Get
                    Return SpacingSymbol(Current.ActiveCulture)
                End Get
            End Property
            Public Shared ReadOnly Property SpacingSymbol(dt As UnitsCulture) As String
                Get
                    Return Store.GetDefault(Store.Item.SpacingSymbol, dt)
                End Get
            End Property

            ''' <summary>
            ''' Has no culture overload. Store.GetDefault is called without a culture, but unlike
            ''' the cached values it is re-read on every access.
            ''' </summary>
            Public Shared ReadOnly Property RebarLengthModality As RebarLengthCalculationMode
                Get
                    Return Store.GetDefault(Store.Item.RebarLengthModality)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Mark call flags read their own items, separate from those of Mark. DisplayD and
        ''' DisplayNotes exist only here.
        ''' </summary>
        Public Class MarkCall
            ''' <summary>
            ''' These five flags are cached at type initialisation from the mark call items.
            ''' </summary>
            Private Shared m_DisplayD As Boolean = Store.GetDefault(Store.Item.DisplayD)
            Private Shared m_DisplayL As Boolean = Store.GetDefault(Store.Item.MarkCallDisplayL)
            Private Shared m_DisplayN As Boolean = Store.GetDefault(Store.Item.MarkCallDisplayN)
            Private Shared m_DisplayE As Boolean = Store.GetDefault(Store.Item.MarkCallDisplayE)
            Private Shared m_DisplayNotes As Boolean = Store.GetDefault(Store.Item.DisplayNotes)

            Public Shared ReadOnly Property DisplayD As Boolean
                Get
                    Return m_DisplayD
                End Get
            End Property
            Public Shared ReadOnly Property DisplayL As Boolean
                Get
                    Return m_DisplayL
                End Get
            End Property
            Public Shared ReadOnly Property DisplayN As Boolean
                Get
                    Return m_DisplayN
                End Get
            End Property
            Public Shared ReadOnly Property DisplayE As Boolean
                Get
                    Return m_DisplayE
                End Get
            End Property
            Public Shared ReadOnly Property DisplayNotes As Boolean
                Get
                    Return m_DisplayNotes
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Section bar symbol defaults are culture-independent and cached on first use.
        ''' </summary>
        Public Class SecBars
            ''' <summary>
            ''' Reads CrossHairsSymbol, the same item as Current.SecBars.CrossHairs. The value is
            ''' cached once, like the three factors below.
            ''' </summary>
            Private Shared m_CrossHairs As CrossHairsModality = Store.GetDefault(Store.Item.CrossHairsSymbol)
            Private Shared m_WidthFactor As Double = Store.GetDefault(Store.Item.WidthFactor)
            Private Shared m_HeightFactor As Double = Store.GetDefault(Store.Item.HeightFactor)
            Private Shared m_CrossFactor As Double = Store.GetDefault(Store.Item.CrossFactor)
            Public Shared ReadOnly Property CrossHairs As CrossHairsModality
                Get
                    Return m_CrossHairs
                End Get
            End Property
            Public Shared ReadOnly Property WidthFactor As Double
                Get
                    Return m_WidthFactor
                End Get
            End Property
            Public Shared ReadOnly Property HeightFactor As Double
                Get
                    Return m_HeightFactor
                End Get
            End Property
            Public Shared ReadOnly Property CrossFactor As Double
                Get
                    Return m_CrossFactor
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Has no Store item. Current and Defaults both report True for RealTimeUpdates.
        ''' </summary>
        Public Class Performance
            ''' <summary>
            ''' Fixed True and never read from Store.
            ''' </summary>
            Private Shared _RealTimeUpdates As Boolean = True
            ''' <summary>
            ''' Returns the private field, which nothing in this class writes after its initialiser.
            ''' </summary>
            Public Shared ReadOnly Property RealTimeUpdates As Boolean
                Get
                    Return _RealTimeUpdates
                End Get
            End Property
        End Class
    End Class

#End Region

End Class
