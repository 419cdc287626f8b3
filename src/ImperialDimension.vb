Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
''' Converts a length in any drawing unit into whole feet, whole inches and a numerator over the
''' chosen precision, and keeps a display string beside those parts. Each writable property and the
''' constructor end by calling SetMe, so FeetPart, InchPart, FractionalPart and Text are rebuilt
''' from the current value, units and precision.
''' </summary>
Public Class ImperialDimension
    Private mDecimalValue As Double
    Private mDecimalUnits As UnitsValue
    Private mPrecision As PrecisionEnum
    Private mFeetPart As Integer
    Private mInchPart As Integer
    Private mFractionalPart As Byte
    Private mText As String
    Public Property DecimalValue() As Double
        Get
            Return mDecimalValue
        End Get
        Set(ByVal value As Double)
            ' A negative value leaves the stored value and all derived parts as they were.
            If value < 0.0 Then Exit Property
            mDecimalValue = value
            SetMe(mDecimalValue, mDecimalUnits, mPrecision)
        End Set
    End Property
    Public Property DecimalUnits() As UnitsValue
        Get
            Return mDecimalUnits
        End Get
        Set(ByVal value As UnitsValue)
            mDecimalUnits = value
            SetMe(mDecimalValue, mDecimalUnits, mPrecision)
        End Set
    End Property
    Public Property Precision() As PrecisionEnum
        Get
            Return mPrecision
        End Get
        Set(ByVal value As PrecisionEnum)
            mPrecision = value
            SetMe(mDecimalValue, mDecimalUnits, mPrecision)
        End Set
    End Property
    Public ReadOnly Property FeetPart() As Integer
        Get
            Return mFeetPart
        End Get
    End Property
    Public ReadOnly Property InchPart() As Integer
        Get
            Return mInchPart
        End Get
    End Property
    Public ReadOnly Property FractionalPart() As Byte
        Get
            Return mFractionalPart
        End Get
    End Property
    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

    Public Sub New(ByVal decimalValue As Double, ByVal decimalUnits As UnitsValue, ByVal precision As PrecisionEnum)
        mDecimalValue = decimalValue
        mDecimalUnits = decimalUnits
        mPrecision = precision
        SetMe(mDecimalValue, mDecimalUnits, mPrecision)
    End Sub

    ''' <summary>
    ''' Splits the length step by step. For example, 5.28125 in feet at eighth precision gives 5
    ''' whole feet. The 0.28125 ft left over is 3.375 in, so 3 whole inches remain with 0.375 in
    ''' over. That is 8 × 0.375 = 3 eighths, and the text becomes 5'-3⅜".
    ''' </summary>
    Private Sub SetMe(ByVal decimalValue As Double, ByVal decimalUnits As UnitsValue, ByVal precision As PrecisionEnum)
        Dim decimalAsFeet As Double, intFeet As Integer, remainderDecimalInches As Double
        Dim intInch As Integer, remainderDecimalInchesUnits As Double, intFractionNumerator As Byte

        'feet
        decimalAsFeet = Units.Convert(decimalValue, decimalUnits, UnitsValue.Feet)
        'feet integer part
        intFeet = Convert.ToInt32(Math.Truncate(decimalAsFeet))
        'feet decimal remainder as inches
        remainderDecimalInches = Units.Convert(decimalAsFeet - intFeet, UnitsValue.Feet, UnitsValue.Inches)
        'inches integer part
        intInch = Convert.ToInt32(Math.Truncate(remainderDecimalInches))
        remainderDecimalInchesUnits = remainderDecimalInches - intInch
        'fractions integer part (0 to 1/precision)
        intFractionNumerator = CByte(Math.Round(CByte(precision) * remainderDecimalInchesUnits, 0, MidpointRounding.AwayFromZero))
        ' Rounding can fill a whole inch, for example 11.95 in at eighths gives 7.6, which rounds
        ' to 8 of 8. That is carried as one more inch with no fraction.
        If intFractionNumerator = CType(precision, Byte) Then
            intInch += 1
            intFractionNumerator = 0
        End If
        ' A carried inch can reach 12, so it rolls over into feet. This keeps InchPart between 0
        ' and 11 for non-negative input.
        If intInch = 12 Then
            intFeet += 1
            intInch = 0
        End If
        Dim Text As String = getText(intFeet, intInch, intFractionNumerator, precision)
        mFeetPart = intFeet
        mInchPart = intInch
        mFractionalPart = intFractionNumerator
        mText = Text
    End Sub


    ''' <summary>
    ''' Leaves out any part that is zero, so an all-zero length yields an empty string. The inch
    ''' mark is written once: after the whole inches when there is no fraction, otherwise after the
    ''' fraction. A hyphen joins feet and inches only when both are present, so 0 ft 0 in 4/8 gives
    ''' ½".
    ''' </summary>
    Private Function getText(ByVal intFeet As Integer, ByVal intInch As Integer, ByVal frac As Byte, ByVal precision As PrecisionEnum) As String
        Dim strFeet As String = "", strInch As String = "", strMinus As String = ""
        If intFeet > 0 Then strFeet = strFeet & intFeet.ToString & "'"
        If intInch > 0 Then
            strInch &= intInch.ToString

            If frac = 0 Then strInch &= Chr(34)
        End If
        If frac > 0 Then strInch &= GetFraction(frac, CByte(precision)) & Chr(34)
        If strFeet <> "" And strInch <> "" Then strMinus &= "-"
        Return strFeet & strMinus & strInch
    End Function
    ''' <summary>
    ''' Reduces num/den by their common power of two and maps the result to a single fraction
    ''' character. Any reduced pair other than the halves, quarters and eighths listed returns an
    ''' empty string. For example, 6/8 has one factor of two in the numerator and three in the
    ''' denominator, so both are divided by 2, giving 3/4 and the character ¾.
    ''' </summary>
    Private Function GetFraction(ByVal num As Integer, ByVal den As Integer) As String
        Dim fraction As String
        Dim numPowersOfTwo As Integer
        Dim denPowersOfTwo As Integer
        Dim nDivisorRequired As Integer

        fraction = ""

        ' number of times num and den both could be divided by 2

        numPowersOfTwo = nDivisorTimes(num, 2)
        denPowersOfTwo = nDivisorTimes(den, 2)

        ' Every denominator comes from PrecisionEnum and is a power of two, so this divisor is the
        ' greatest common divisor of the pair.
        nDivisorRequired = CInt(2 ^ Math.Min(numPowersOfTwo, denPowersOfTwo))

        ' This reduce the numerator and denomonator 
        num = Convert.ToInt32(num / nDivisorRequired)
        den = Convert.ToInt32(den / nDivisorRequired)


        Select Case den
            Case 2
                fraction = "½"
            Case 4
                Select Case num
                    Case 1
                        fraction = "¼"
                    Case 3
                        fraction = "¾"
                End Select
            Case 8
                Select Case num
                    Case 1
                        fraction = "⅛"
                    Case 3
                        fraction = "⅜"
                    Case 5
                        fraction = "⅝"
                    Case 7
                        fraction = "⅞"
                End Select
        End Select

        Return fraction

    End Function

    ''' <summary>
    ''' Each value is the denominator itself and is cast straight to Byte as the steps per inch. The
    ''' value first = 1 therefore rounds to whole inches with no fraction.
    ''' </summary>
    Enum PrecisionEnum As Byte
        first = 1
        second = 2
        fourth = 4
        eighth = 8
    End Enum

    ''' <summary>
    ''' Counts how many times dividend divides by divisor exactly. It divides in Double until a
    ''' quotient has a fractional part. For example, 8 and 2 give 4, 2, 1 and then 0.5, so the
    ''' result is 3. A zero dividend or divisor returns 0 at once.
    ''' </summary>
    Private Function nDivisorTimes(ByVal dividend As Integer,
                                   ByVal divisor As Integer) As Integer
        Dim todivide As Double
        Dim quot As Double
        Dim flot As Double
        Dim cnt As Integer

        cnt = 0
        If divisor = 0 Or dividend = 0 Then
            Return 0
        End If
        todivide = dividend
        Do
            todivide = todivide / divisor
            quot = Math.Truncate(todivide)
            flot = todivide - quot
            If flot = 0 Then
                cnt = cnt + 1
            End If
        Loop Until flot <> 0

        Return cnt
    End Function
End Class
