' Lets the user edit a callout's display flags and scale. PresetMe copies an XdataCall into the
' check boxes and scale box, the user edits them, and Write copies the values back. The OK button
' stays disabled while the scale text is not a positive number. The key handler rejects keystrokes
' that are not numeric entry.
Imports System.Windows.Forms
Public Class FormEditCall
    Public Sub PresetMe(xdc As XdataCall)
        CheckBoxDisplayDforCalls.Checked = xdc.DisplayD
        CheckBoxDisplayNforCalls.Checked = xdc.DisplayN
        CheckBoxDisplayLforCalls.Checked = xdc.DisplayL
        CheckBoxDisplayEforCalls.Checked = xdc.DisplayE
        CheckBoxDisplayNotesForCalls.Checked = xdc.DisplayNotes
        ' Setting Text raises TextChanged, so the OK button's enabled state is refreshed from the
        ' preset scale right away.
        TextBoxScale.Text = xdc.Scale.ToString
    End Sub

    ''' <summary>
    ''' Writes the controls back to the callout, the inverse of PresetMe. The mark handle stays.
    ''' </summary>
    Friend Sub Write(xdc As XdataCall)
        xdc.DisplayD = CheckBoxDisplayDforCalls.Checked
        xdc.DisplayN = CheckBoxDisplayNforCalls.Checked
        xdc.DisplayL = CheckBoxDisplayLforCalls.Checked
        xdc.DisplayE = CheckBoxDisplayEforCalls.Checked
        xdc.DisplayNotes = CheckBoxDisplayNotesForCalls.Checked
        ' CDbl relies on the text being a positive number, which AllDataAreValid checks before OK
        ' is enabled.
        xdc.Scale = CDbl(TextBoxScale.Text)
    End Sub

    Private Sub TextBoxScale_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxScale.KeyPress
        ' Keys that are not numeric are passed to PerformEnterOKEscapeCancel and then marked as
        ' handled, so they never reach the text.
        If Not Utility.IsNumericEntryKeyChar(e.KeyChar) Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxScale_TextChanged(sender As Object, e As EventArgs) Handles TextBoxScale.TextChanged
        Utility.RedIfNotNumericPositive(TextBoxScale)
        CheckButtonOk()
    End Sub

    Private Sub CheckButtonOk()
        If AllDataAreValid() Then
            ButtonOk.Enabled = True
        Else
            ButtonOk.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This is the only validation point for OK, so any new field check belongs here.
    ''' </summary>
    Private Function AllDataAreValid() As Boolean
        If Not Utility.IsNumericPositive(TextBoxScale.Text) Then Return False
        Return True
    End Function
End Class
