Imports Autodesk.AutoCAD.DatabaseServices
Imports System.Windows.Forms
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Forms

    ''' <summary>
    ''' Keeps a dialog's OK button shut while one of its number boxes holds a wrong value. The form
    ''' registers its boxes by the kind of number they take, and the OK button; from RegisterEvents
    ''' on every change is checked, a wrong box is drawn in red and OK stays disabled until all are
    ''' right again.
    ''' </summary>
    Public Class DoorKeeper

        Public ReadOnly Property PositiveReal_Boxes As New List(Of TextBox)
        Public ReadOnly Property PositiveOrZeroReal_Boxes As New List(Of TextBox)
        Public ReadOnly Property PositiveInteger_Boxes As New List(Of TextBox)
        Public ReadOnly Property PositiveOrZeroInteger_Boxes As New List(Of TextBox)
        Public ReadOnly Property Real_Boxes As New List(Of TextBox)
        ''' <summary>
        ''' Boxes that take a bar diameter, or an imperial bar size number when the settings use
        ''' bar sizes.
        ''' </summary>
        Public ReadOnly Property BarDiameterOrSize_Boxes As New List(Of TextBox)

        Public Property ButtonOk As Button

        ''' <summary>
        ''' Starts checking: the boxes as they are now, then every change.
        ''' </summary>
        Public Sub RegisterEvents()
            For Each box In AllBoxes()
                AddHandler box.TextChanged, AddressOf Box_TextChanged
            Next
            CheckAll()
        End Sub

        Public Sub UnregisterEvents()
            For Each box In AllBoxes()
                RemoveHandler box.TextChanged, AddressOf Box_TextChanged
            Next
        End Sub

        Private Function AllBoxes() As IEnumerable(Of TextBox)
            Return PositiveReal_Boxes.Concat(PositiveOrZeroReal_Boxes).Concat(PositiveInteger_Boxes).
                Concat(PositiveOrZeroInteger_Boxes).Concat(Real_Boxes).Concat(BarDiameterOrSize_Boxes)
        End Function

        Private Sub Box_TextChanged(sender As Object, e As EventArgs)
            CheckAll()
        End Sub

        ''' <summary>
        ''' Colours every box by its check and enables OK only when all are right.
        ''' </summary>
        Private Sub CheckAll()
            Dim allRight As Boolean = True
            For Each box In AllBoxes()
                Dim right As Boolean = IsRight(box)
                box.ForeColor = If(right, System.Drawing.Color.Black, System.Drawing.Color.Red)
                allRight = allRight And right
            Next
            If ButtonOk IsNot Nothing Then ButtonOk.Enabled = allRight
        End Sub

        Private Function IsRight(box As TextBox) As Boolean
            Dim text As String = box.Text.Trim()
            If PositiveReal_Boxes.Contains(box) AndAlso Not Utility.IsNumericPositive(text) Then Return False
            If PositiveOrZeroReal_Boxes.Contains(box) AndAlso Not Utility.IsNumericPositiveOrZero(text) Then Return False
            If PositiveInteger_Boxes.Contains(box) AndAlso Not (text <> "" AndAlso Utility.IsOnlyDigits(text) AndAlso Utility.IsNumericPositive(text)) Then Return False
            If PositiveOrZeroInteger_Boxes.Contains(box) AndAlso Not (text <> "" AndAlso Utility.IsOnlyDigits(text)) Then Return False
            If Real_Boxes.Contains(box) AndAlso Not IsNumeric(text) Then Return False
            If BarDiameterOrSize_Boxes.Contains(box) Then
                If Options.Current.Units.UseImperialBarSizes Then
                    ' A size number of the list: #2 to #11, #14, #18.
                    Return text <> "" AndAlso Utility.IsOnlyDigits(text) AndAlso [Enum].IsDefined(GetType(BarSize), CInt(text))
                End If
                Return Utility.IsNumericPositive(text)
            End If
            Return True
        End Function

        ''' <summary>
        ''' Shows a diameter given in the model unit as the settings show diameters: as an imperial
        ''' bar size number, or as a value in the rebar diameter unit, with the label and unit that
        ''' go with it.
        ''' </summary>
        Public Shared Sub Set_Diameter_Controls(diameterLabel As Label, diameter_ud As Double, diameterBox As TextBox, unitLabel As Label)
            Dim diameter_mm As Double = Units.Convert(diameter_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)
            If Options.Current.Units.UseImperialBarSizes Then
                diameterLabel.Text = "Bar size:"
                diameterBox.Text = CStr(Units.ConvertToImperialBarSize_imp(diameter_mm))
                unitLabel.Text = "#"
            Else
                diameterLabel.Text = "Diameter:"
                diameterBox.Text = CStr(Units.Convert(diameter_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit))
                unitLabel.Text = UnitsX.GetShortName(CType(Options.Current.Units.RebarDiameterUnit, UnitsX.Length))
            End If
        End Sub

    End Class

End Namespace
