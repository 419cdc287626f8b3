Imports SrcUnits = zalranex.AutoRebar.Units

Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' The imperial bar sizes (#2 to #11, #14, #18). The value is the size number, which is how
    ''' the palette keeps it.
    ''' </summary>
    Public Enum BarSize
        No2 = 2
        No3 = 3
        No4 = 4
        No5 = 5
        No6 = 6
        No7 = 7
        No8 = 8
        No9 = 9
        No10 = 10
        No11 = 11
        No14 = 14
        No18 = 18
    End Enum

    ''' <summary>
    ''' A bar diameter given either as an imperial bar size or as a length in a unit, read back in
    ''' any unit.
    ''' </summary>
    Public Class BarDiameter
        Private ReadOnly _diameter_mm As Double

        ''' <summary>
        ''' The nominal diameter of an imperial size: #5 is 15.875 mm.
        ''' </summary>
        Public Sub New(size As BarSize)
            _diameter_mm = SrcUnits.ConvertFromImperialBarSize_mm(CInt(size))
        End Sub

        ''' <summary>
        ''' A diameter typed in a unit: 0.625 Inches is 15.875 mm.
        ''' </summary>
        Public Sub New(section As Double, unit As UnitsX.Length)
            _diameter_mm = UnitsX.Convert(section, unit, UnitsX.Length.Millimeters)
        End Sub

        Public Function GetDiameter(unit As UnitsX.Length) As Double
            Return UnitsX.Convert(_diameter_mm, UnitsX.Length.Millimeters, unit)
        End Function
    End Class

End Namespace
