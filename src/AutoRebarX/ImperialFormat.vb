Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' How imperial lengths are written: inch fractions or decimals, and the finest fraction.
    ''' </summary>
    Public NotInheritable Class ImperialFormat

        ''' <summary>
        ''' The finest inch fraction, as its denominator: the values of
        ''' ImperialDimension.PrecisionEnum, which the drawing code formats with.
        ''' </summary>
        Public Enum Precision As Byte
            first = Global.zalranex.AutoRebar.ImperialDimension.PrecisionEnum.first
            second = Global.zalranex.AutoRebar.ImperialDimension.PrecisionEnum.second
            fourth = Global.zalranex.AutoRebar.ImperialDimension.PrecisionEnum.fourth
            eighth = Global.zalranex.AutoRebar.ImperialDimension.PrecisionEnum.eighth
        End Enum

        ''' <summary>
        ''' The index of the inch format combo: "Fractions", "Decimals".
        ''' </summary>
        Public Enum InchFormat
            Fractions = 0
            Decimals = 1
        End Enum

        ''' <summary>
        ''' The precision at an index of the fraction combos, which list 0'-0", ½", ¼" and ⅛":
        ''' 0 gives first (whole inches), 3 gives eighth. Any other index throws.
        ''' </summary>
        Public Shared Function GetPrecision(index As Integer) As Precision
            Select Case index
                Case 0
                    Return Precision.first
                Case 1
                    Return Precision.second
                Case 2
                    Return Precision.fourth
                Case 3
                    Return Precision.eighth
                Case Else
                    Throw New ArgumentOutOfRangeException(NameOf(index), index, "The fraction combos have 4 items.")
            End Select
        End Function

    End Class

End Namespace
