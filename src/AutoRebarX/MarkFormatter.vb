Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Controls

    ''' <summary>
    ''' The preview on the Marks tab: the label of a sample mark (number Num, ten bars of 16 mm at
    ''' 200 mm, 6 m long, over a range of 2 m) written with the symbols, units, digits and display
    ''' flags the dialog's controls show now, parts joined by the separator. LinkPreview hands it
    ''' those controls, and the preview follows every change made to them. The formatter keeps no
    ''' setting of its own: the dialog saves what the preview is made from.
    ''' </summary>
    Public Class MarkFormatter
        Inherits UserControl

        ''' <summary>
        ''' The dialog's controls the preview is made from.
        ''' </summary>
        Public Class InputControls
            Public Property Culture As ComboBox
            Public Property BubbleStyle As ComboBox
            Public Property DiameterUnits As ComboBox
            Public Property TotalLengthUnits As ComboBox
            Public Property RebarSpacingUnits As ComboBox
            Public Property RangeUnits As ComboBox
            Public Property DiameterDigits As ComboBox
            Public Property TotalLengthDigits As ComboBox
            Public Property SpacingDigits As ComboBox
            Public Property RangeDigits As ComboBox
            Public Property MarkNumberSymbol As TextBox
            Public Property DiameterSymbol As TextBox
            Public Property SpacingSymbol As TextBox
            Public Property TotalNumberSymbol As TextBox
            Public Property RebarLengthSymbol As TextBox
            Public Property RangeSymbol As TextBox
            Public Property SeparatorSymbol As TextBox
            Public Property Tag As TextBox
            Public Property Num As TextBox
            Public Property TypeOfSteel As TextBox
            Public Property ImperialBarSizes As CheckBox
            Public Property ImperialTotalLength As CheckBox
            Public Property ImperialSpacing As CheckBox
            Public Property ImperialRange As CheckBox
            Public Property DisplayGD As CheckBox
            Public Property DisplayDia As CheckBox
            Public Property DisplayS As CheckBox
            Public Property DisplayTypeOfSteel As CheckBox
            Public Property DisplayN As CheckBox
            Public Property DisplayL As CheckBox
            Public Property DisplayE As CheckBox
            Public Property DisplayNote As CheckBox
        End Class

        Private ReadOnly mPreview As New Label With {.Name = "MarkPreview", .Dock = DockStyle.Fill}
        Private mInput As InputControls

        Public Sub New()
            Controls.Add(mPreview)
        End Sub

        ''' <summary>
        ''' Makes the preview from input's controls, now and at each change of them.
        ''' </summary>
        Public Sub LinkPreview(input As InputControls)
            mInput = input
            For Each control In GetType(InputControls).GetProperties().Select(Function(p) p.GetValue(input))
                If TypeOf control Is CheckBox Then
                    AddHandler CType(control, CheckBox).CheckedChanged, AddressOf Input_Changed
                ElseIf TypeOf control Is ComboBox Then
                    AddHandler CType(control, ComboBox).SelectedIndexChanged, AddressOf Input_Changed
                Else
                    AddHandler CType(control, TextBox).TextChanged, AddressOf Input_Changed
                End If
            Next
            UpdatePreview()
        End Sub

        Public Sub ReadStore()
            UpdatePreview()
        End Sub

        Public Sub ReadDefaults(culture As UnitsX.Culture)
            UpdatePreview()
        End Sub

        ''' <summary>
        ''' Nothing to save: the preview is made from the dialog's controls, which the dialog saves.
        ''' </summary>
        Public Sub WriteToStore()
        End Sub

        Private Sub Input_Changed(sender As Object, e As EventArgs)
            UpdatePreview()
        End Sub

        ''' <summary>
        ''' Writes the sample mark's label, in the order a mark shows its parts (MarkStrings):
        ''' number, diameter followed by spacing, type of steel, N, L, E, note.
        ''' </summary>
        Private Sub UpdatePreview()
            If mInput Is Nothing Then Return
            With mInput
                Dim parts As New List(Of String) From {.Tag.Text & .MarkNumberSymbol.Text & .Num.Text}
                Dim diameter = If(.DisplayGD.Checked, "2x", "")
                If .ImperialBarSizes.Checked Then
                    diameter &= "#" & Units.ConvertToImperialBarSize_imp(16)
                Else
                    diameter &= .DiameterSymbol.Text & Length(16, .DiameterUnits, .DiameterDigits, Nothing, Nothing)
                End If
                Dim spacing = .SpacingSymbol.Text & Length(200, .RebarSpacingUnits, .SpacingDigits, .ImperialSpacing, Options.Current.Digits.ImperialSpacingPrecision)
                Dim bar = If(.DisplayDia.Checked, diameter, "") & If(.DisplayS.Checked, spacing, "")
                If bar <> "" Then parts.Add(bar)
                If .DisplayTypeOfSteel.Checked Then parts.Add(.TypeOfSteel.Text)
                If .DisplayN.Checked Then parts.Add(.TotalNumberSymbol.Text & "10")
                If .DisplayL.Checked Then parts.Add(.RebarLengthSymbol.Text & Length(6000, .TotalLengthUnits, .TotalLengthDigits, .ImperialTotalLength, Options.Current.Digits.ImperialTotalLengthPrecision))
                If .DisplayE.Checked Then
                    parts.Add(.RangeSymbol.Text & Length(2000, .RangeUnits, .RangeDigits, .ImperialRange, Options.Current.Digits.ImperialExtensionPrecision) &
                              If(.ImperialRange.Checked, "", UnitsX.GetShortName(UnitsX.Parse(CStr(.RangeUnits.SelectedItem)))))
                End If
                If .DisplayNote.Checked Then parts.Add("Note")
                mPreview.Text = String.Join(.SeparatorSymbol.Text, parts)
            End With
        End Sub

        ''' <summary>
        ''' A length given in millimetres, in feet and inches to the saved precision when imperial
        ''' is checked, else in the unit and to the digits the combos show.
        ''' </summary>
        Private Shared Function Length(value_mm As Double, unit As ComboBox, digits As ComboBox, imperial As CheckBox, precision As ImperialDimension.PrecisionEnum) As String
            If imperial IsNot Nothing AndAlso imperial.Checked Then
                Return New ImperialDimension(value_mm, UnitsValue.Millimeters, precision).Text
            End If
            Dim toUnit = CType(UnitsX.Parse(CStr(unit.SelectedItem)), UnitsValue)
            Return Math.Round(Units.Convert(value_mm, UnitsValue.Millimeters, toUnit), Math.Max(digits.SelectedIndex, 0)).ToString()
        End Function

    End Class

End Namespace
