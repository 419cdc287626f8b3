' Turns raw bar data into the text lines of a bar mark. The constructor formats counts, diameter,
' spacing, lengths and extension using the unit, digit and symbol settings in Options.Current.
' GetStrings then picks which lines to show and in what order. Each getter replaces a null backing
' value with an empty string, so a default instance reads as all blanks and the constructor can
' append with += from the start.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Public Structure MarkStrings
   Private Property mDiameter As String
   Private Property mN As String
   Private Property mL As String
   Private Property mEstension As String
   Private Property mNotes As String
   Private Property mErrorMessage As String


   Public Property Diameter As String
      Get
         If mDiameter = Nothing Then mDiameter = ""
         Return mDiameter
      End Get
      Set(value As String)
         mDiameter = value
      End Set
   End Property

   Public Property N As String
      Get
         If mN Is Nothing Then mN = ""
         Return mN
      End Get
      Set(value As String)
         mN = value
      End Set
   End Property

   Public Property L As String
      Get
         If mL Is Nothing Then mL = ""
         Return mL
      End Get
      Set(value As String)
         mL = value
      End Set
   End Property

   Public Property E As String
      Get
         If mEstension Is Nothing Then mEstension = ""
         Return mEstension
      End Get
      Set(value As String)
         mEstension = value
      End Set
   End Property

   Public Property Notes As String
      Get
         If mNotes Is Nothing Then mNotes = ""
         Return mNotes
      End Get
      Set(value As String)
         mNotes = value
      End Set
   End Property

   Public Property ErrorMessage As String
      Get
         If mErrorMessage Is Nothing Then mErrorMessage = ""
         Return mErrorMessage
      End Get
      Set(value As String)
         mErrorMessage = value
      End Set
   End Property

   ''' <summary>
   ''' Diameter ends up holding the count prefix, the bar size and the optional spacing. The prefix
   ''' comes from n and the addends a and b. If n is 0 or a+b is 0, it is "0". If n is 1 and a+b is
   ''' 1, it is empty. Otherwise n = 1 gives the non-zero addend, or "(a+b)" when both are set, e.g.
   ''' a = 2, b = 3 gives "(2+3)". For larger n, a+b = 1 gives just "n", and anything else gives "n"
   ''' then "x" and the addend part, e.g. n = 4, a = 2, b = 0 gives "4x2".
   ''' </summary>
   Friend Sub New(ByVal n As Integer, ByVal a As Integer, ByVal b As Integer,
                  ByVal diameter_mm As Double, ByVal spacing_ud As Double, ByVal isVariable As Boolean, ByVal startLength_mm As Double, ByVal endLength_mm As Double,
                  ByVal numbOfBars As Integer,
                  ByVal extension_ud As Double,
                  ByVal notes As String,
                  ByVal errorMessage As String)
      'diamentro
      If n = 0 Or a + b = 0 Then
         Me.Diameter += "0"
      Else
         If n = 1 Then
            If a + b = 1 Then
            Else
               If a = 0 Then Me.Diameter += b.ToString
               If b = 0 Then Me.Diameter += a.ToString
               If Not a = 0 And Not b = 0 Then Me.Diameter += "(" & a.ToString & "+" & b.ToString & ")"
            End If
         Else
            If a + b = 1 Then
               Me.Diameter += n.ToString
            Else
               If a = 0 Then Me.Diameter += n.ToString & "x" & b.ToString
               If b = 0 Then Me.Diameter += n.ToString & "x" & a.ToString
               If Not a = 0 And Not b = 0 Then Me.Diameter += n.ToString & "x" & "(" & a.ToString & "+" & b.ToString & ")"
            End If
         End If
      End If
      'aggiungo il diametro
      If Options.Current.Units.UseImperialBarSizes = False Then
         Me.Diameter += Options.Current.Mark.DiameterSymbol
         ' Metric sizes are the diameter symbol followed by the diameter converted from
         ' millimetres and rounded to the configured digits.
         Me.Diameter += Math.Round(Units.Convert(diameter_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit), Options.Current.Digits.RebarDiameterDigits).ToString
      Else
         'uso la misura in pollici....
         If Not Me.Diameter = "" Then Me.Diameter += " "
         Me.Diameter += "#"
         Me.Diameter += Units.ConvertToImperialBarSize_imp(diameter_mm).ToString
      End If
      'spacing=========================================================================================================
      If Not spacing_ud = 0 Then
         Me.Diameter += Options.Current.Mark.SpacingSymbol
         If Options.Current.Units.DisplayImperialSpacing Then
            'imperial
            Dim imp As New ImperialDimension(spacing_ud, Options.Current.Units.ModelUnit, Options.Current.Digits.ImperialSpacingPrecision)
            Me.Diameter += imp.Text
         Else
            Me.Diameter += Math.Round(Units.Convert(spacing_ud, Options.Current.Units.ModelUnit, Options.Current.Units.SpacingUnit), Options.Current.Digits.SpacingDigits).ToString
         End If
      End If
      'Lunghezza ======================================================================================================
      Me.L = ""
      Me.L += "L="
      ' L always holds "L=" and the start length. A variable bar adds "~" and the end length in
      ' the same format.
      If Options.Current.Units.DisplayImperialTotalLength Then
         Dim imp As New ImperialDimension(startLength_mm, UnitsValue.Millimeters, Options.Current.Digits.ImperialTotalLengthPrecision)
         Me.L += imp.Text
      Else
         Me.L += Math.Round(Units.Convert(startLength_mm, UnitsValue.Millimeters, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString
      End If
      If isVariable Then
         Me.L += "~"
         If Options.Current.Units.DisplayImperialTotalLength Then
            Dim imp As New ImperialDimension(endLength_mm, UnitsValue.Millimeters, Options.Current.Digits.ImperialTotalLengthPrecision)
            Me.L += imp.Text
         Else
            Me.L += Math.Round(Units.Convert(endLength_mm, UnitsValue.Millimeters, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString
         End If
      End If
      Me.N = "N=" & numbOfBars.ToString
      '------------------------------------------------ estensione
      Me.E = ""
      ' E stays empty for a zero extension, and GetStrings uses that to leave the line out. Only
      ' the metric form appends the unit short name.
      If Not extension_ud = 0 Then
         Me.E += "E="
         If Options.Current.Units.DisplayImperialRange Then
            'imperial
            Dim imp As New ImperialDimension(extension_ud, Options.Current.Units.ModelUnit, Options.Current.Digits.ImperialExtensionPrecision)
            Me.E += imp.Text
         Else
            Me.E += Math.Round(Units.Convert(extension_ud, Options.Current.Units.ModelUnit, Options.Current.Units.ExtensionUnit), Options.Current.Digits.RangeDigits).ToString
            Me.E += Units.ShortName(Options.Current.Units.ExtensionUnit)
         End If
      End If

      'aggiungo le notes
      Me.Notes = notes
      'aggiungo error message
      Me.ErrorMessage = errorMessage

   End Sub

   ''' <summary>
   ''' Lines come in a fixed order: diameter, N, L, E, notes, error. Diameter, N and L are added
   ''' whenever enabled, even if empty. E and notes are added only when enabled and non-empty. A
   ''' non-empty error message is always added, whatever the options.
   ''' </summary>
   Public Function GetStrings(ByVal displayOptions As MarkDisplayOptions) As List(Of String)
      Dim markStringList As New List(Of String)
      If displayOptions.DisplayDiameter = True Then
         markStringList.Add(Me.Diameter)
      End If
      If displayOptions.DisplayN Then markStringList.Add(Me.N)
      If displayOptions.DisplayL Then markStringList.Add(Me.L)
      If displayOptions.DisplayE And Not Me.E = "" Then markStringList.Add(Me.E)
      If displayOptions.DisplayNotes And Not Me.Notes = "" Then markStringList.Add(Me.Notes)
      If Not Me.ErrorMessage = "" Then
         markStringList.Add(Me.ErrorMessage)
      End If
      Return markStringList
   End Function

End Structure
