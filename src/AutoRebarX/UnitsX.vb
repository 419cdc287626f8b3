Imports Autodesk.AutoCAD.DatabaseServices
Imports SrcOptions = zalranex.AutoRebar.Options
Imports SrcUnits = zalranex.AutoRebar.Units

Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' Length units under the names the settings dialog lists, with AutoCAD's numbers, so a unit
    ''' saved as a UnitsX.Length is read back as the same UnitsValue and the other way round. The
    ''' arithmetic is the one of Units.vb.
    ''' </summary>
    Public NotInheritable Class UnitsX

        ''' <summary>
        ''' The values are UnitsValue's. ToString gives the combo text ("Millimeters"...), and
        ''' Parse takes it back.
        ''' </summary>
        Public Enum Length
            Inches = UnitsValue.Inches
            Feet = UnitsValue.Feet
            Millimeters = UnitsValue.Millimeters
            Centimeters = UnitsValue.Centimeters
            Meters = UnitsValue.Meters
        End Enum

        ''' <summary>
        ''' The same values as Options.UnitsCulture; the index of the culture combo.
        ''' </summary>
        Public Enum Culture
            Metric = SrcOptions.UnitsCulture.Metric
            Imperial = SrcOptions.UnitsCulture.Imperial
        End Enum

        ''' <summary>
        ''' The unit a combo text names ("Meters", "Millimeters", "Centimeters", "Inches", "Feet"),
        ''' ignoring case and surrounding blanks. Any other text throws ArgumentException.
        ''' </summary>
        Public Shared Function Parse(text As String) As Length
            If text Is Nothing Then Throw New ArgumentNullException(NameOf(text))
            For Each name In [Enum].GetNames(GetType(Length))
                If String.Equals(name, text.Trim(), StringComparison.OrdinalIgnoreCase) Then
                    Return CType([Enum].Parse(GetType(Length), name), Length)
                End If
            Next
            Throw New ArgumentException("Not a length unit: """ & text & """", NameOf(text))
        End Function

        ''' <summary>
        ''' Converts a length between two units. 2.5 Meters gives 2500 Millimeters.
        ''' </summary>
        Public Shared Function Convert(value As Double, fromUnit As Length, toUnit As Length) As Double
            Return SrcUnits.Convert(value, CType(fromUnit, UnitsValue), CType(toUnit, UnitsValue))
        End Function

        ''' <summary>
        ''' The abbreviation shown beside a value: "m", "mm", "cm", "in" or "ft".
        ''' </summary>
        Public Shared Function GetShortName(unit As Length) As String
            Return SrcUnits.ShortName(CType(unit, UnitsValue))
        End Function

    End Class

End Namespace
