' Converts lengths and masses between units, maps bar diameters in millimetres to imperial bar
' sizes and back, and gives short and long labels for units. Every member is shared and keeps no
' state.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Friend Class Units
    Public Const ShortNameImperialFormat As String = "ft'-in⅛"""
    Public Shared Function Convert(value As Double, fromUnit As UnitsValue, toUnit As UnitsValue) As Double
        ' The factor comes from AutoCAD's UnitsConverter; for example, 2 with Meters to
        ' Millimeters gives 2000.
        Return value * UnitsConverter.GetConversionFactor(fromUnit, toUnit)
    End Function
    Public Shared Function Convert(value As Double, fromUnit As UnitsOfMass, toUnit As UnitsOfMass) As Double
        ' The value passes through kilograms: fromM turns it into kilograms and toM turns
        ' kilograms into the target unit.
        Dim fromM As Double, toM As Double
        Select Case fromUnit
            Case UnitsOfMass.Kilograms
                fromM = 1
            ' Any unit other than kilograms is read as pounds.
            Case Else
                fromM = 0.4535923684463655
        End Select

        Select Case toUnit
            Case UnitsOfMass.Kilograms
                toM = 1
            Case UnitsOfMass.Pounds
                toM = 2.2046226294
        End Select
        ' For example, 10 lb to kilograms gives 10 × 0.45359… × 1 ≈ 4.536, and 10 kg to pounds
        ' gives 10 × 1 × 2.2046… ≈ 22.05.
        Return (value * fromM) * toM
    End Function
    Public Shared Function ConvertToImperialBarSize_imp(fromValue_mm As Double) As Integer
        ' Each branch tests an upper bound with a strict less-than, so a diameter equal to a bound
        ' goes to the next size: 12 mm gives 4, 11.1125 mm also gives 4, and anything from 50.15
        ' mm up gives 18. Sizes 12 and 13 never come out.
        If (fromValue_mm < 7.9375) Then
            Return 2
        ElseIf (fromValue_mm < 11.1125) Then
            Return 3
        ElseIf (fromValue_mm < 14.2875) Then
            Return 4
        ElseIf (fromValue_mm < 17.4625) Then
            Return 5
        ElseIf (fromValue_mm < 20.637500000000003) Then
            Return 6
        ElseIf (fromValue_mm < 23.8125) Then
            Return 7
        ElseIf (fromValue_mm < 27.025) Then
            Return 8
        ElseIf (fromValue_mm < 30.455) Then
            Return 9
        ElseIf (fromValue_mm < 34.035) Then
            Return 10
        ElseIf (fromValue_mm < 39.405) Then
            Return 11
        ElseIf (fromValue_mm < 50.15) Then
            Return 14
        Else
            Return 18
        End If
    End Function
    Public Shared Function ConvertFromImperialBarSize_mm(fromValue_imp As Double) As Double
        ' Bounds are inclusive, so a value between two sizes rounds up: 3.5 gives 12.7 mm, and
        ' anything above 14 gives 57.3 mm.
        If (fromValue_imp <= 2.0) Then
            Return 6.35
        ElseIf (fromValue_imp <= 3.0) Then
            Return 9.525
        ElseIf (fromValue_imp <= 4.0) Then
            Return 12.7
        ElseIf (fromValue_imp <= 5.0) Then
            Return 15.875
        ElseIf (fromValue_imp <= 6.0) Then
            Return 19.05
        ElseIf (fromValue_imp <= 7.0) Then
            Return 22.225
        ElseIf (fromValue_imp <= 8.0) Then
            Return 25.4
        ElseIf (fromValue_imp <= 9.0) Then
            Return 28.65
        ElseIf (fromValue_imp <= 10.0) Then
            Return 32.26
        ElseIf (fromValue_imp <= 11.0) Then
            Return 35.81
        ElseIf (fromValue_imp <= 14.0) Then
            Return 43.0
        Else
            Return 57.3
        End If
    End Function

    Public Shared Function ShortName(unit As UnitsValue) As String
        Select Case unit
            Case UnitsValue.Meters
                Return "m"
            Case UnitsValue.Millimeters
                Return "mm"
            Case UnitsValue.Centimeters
                Return "cm"
            Case UnitsValue.Inches
                Return "in"
            ' Any unit other than the four listed is labelled as feet.
            Case Else
                Return "ft"
        End Select
    End Function
    Public Shared Function ShortName(unit As UnitsOfMass) As String
        Select Case unit
            Case UnitsOfMass.Kilograms
                Return "kg"
            ' Any mass unit other than kilograms is labelled as pounds.
            Case Else
                Return "lb"
        End Select
    End Function
    Public Shared Function LongName(unit As UnitsValue) As String
        Select Case unit
            Case UnitsValue.Meters
                Return "Meters"
            Case UnitsValue.Millimeters
                Return "Millimeters"
            Case UnitsValue.Centimeters
                Return "Centimeters"
            Case UnitsValue.Inches
                Return "Inches"
            ' As in ShortName, unlisted units fall to feet.
            Case Else
                Return "Feet"
        End Select
    End Function

    Public Shared Function LongName(unit As UnitsOfMass) As String
        Select Case unit
            Case UnitsOfMass.Kilograms
                Return "Kilograms"
            Case Else
                Return "Pounds"
        End Select
    End Function


End Class
