' Edits the stored data of one rebar mark in a dialog. PresetMe copies an XdataMark into the
' controls, converting stored model-unit lengths to the configured display units, and looks up any
' linked dimension. Every text change, radio toggle or dimension pick re-runs validation, and
' validation enables or disables OK. Write copies the controls back, converting to model units.
' PresetMe, ButtonDimension_Click, SetLabelDimension, AllDataAreValid and Write all share
' DimensionHandle, DimensionMeasurement_ud and DimensionStatus, so PresetMe must run before the
' form is shown and Write after OK.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class FormEditMark
    ''' <summary>
    ''' The handle of the dimension the mark is linked to, either read from the mark in PresetMe or
    ''' picked in the drawing; Write stores it only in dimension mode.
    ''' </summary>
    Public Property DimensionHandle As Handle
    ''' <summary>
    ''' The linked dimension's measurement in model units, shown as the extension E in the link
    ''' label.
    ''' </summary>
    Public Property DimensionMeasurement_ud As Double
    ''' <summary>
    ''' Whether the dimension link is absent, resolved in the working database, or unresolvable;
    ''' validation blocks OK in dimension mode unless this is found.
    ''' </summary>
    Public Property DimensionStatus As Status
    Public Enum Status
        notconnected
        found
        lost
    End Enum

End Class

Partial Public Class FormEditMark
    Private Sub FormEditMark_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Selecting the whole count means the first keystroke replaces it rather than appending.
        TextBoxn.SelectAll()
    End Sub

    Public Sub PresetMe(ByVal xdata As XdataMark)
        Me.Text = "Mark " & xdata.MarkNumber.ToString
        TextBoxMarkNumber.Text = xdata.MarkNumber.ToString

        TextBoxn.Text = xdata.n.ToString
        TextBoxa.Text = xdata.a.ToString
        TextBoxb.Text = xdata.b.ToString
        ' Spacing is held in model units and shown in the spacing unit, rounded to the configured
        ' digits; for example, with 2 digits a converted 12.3456 displays as 12.35.
        TextBoxSpacing_cu.Text = Math.Round(Units.Convert(xdata.Spacing_ud, Options.Current.Units.ModelUnit, Options.Current.Units.SpacingUnit), Options.Current.Digits.SpacingDigits).ToString
        LabelSpacingUnits.Text = Units.ShortName(Options.Current.Units.SpacingUnit)

        If xdata.IsconnectedToDimension = True Then
            ' Rebuilds the handle by parsing the stored handle's text as a hexadecimal number.
            DimensionHandle = New Handle(Long.Parse(xdata.DimensionHandle.ToString, System.Globalization.NumberStyles.HexNumber))
            RadioButtonDimension.Checked = True
            ' In dimension mode the extension comes from the dimension, so the manual box is
            ' disabled and shows 0.
            TextBoxExtension_cu.Enabled = False
            TextBoxExtension_cu.Text = "0"
            ' A handle whose dimension cannot be found yields Nothing and marks the link as lost,
            ' which keeps OK disabled until a new dimension is picked or manual mode is chosen.
            Using dim1 As Dimension = Utility.TryGetDimension(HostApplicationServices.WorkingDatabase, DimensionHandle)
                If dim1 IsNot Nothing Then
                    DimensionMeasurement_ud = dim1.Measurement
                    DimensionStatus = Status.found
                Else
                    DimensionStatus = Status.lost
                End If
            End Using
            LabelExtensionUnits.Text += Units.ShortName(Options.Current.Units.ExtensionUnit)
        Else
            RadioButtonManual.Checked = True
            TextBoxExtension_cu.Text = Math.Round(Units.Convert(xdata.Extension_ud, Options.Current.Units.ModelUnit, Options.Current.Units.ExtensionUnit), Options.Current.Digits.RangeDigits).ToString
            DimensionStatus = Status.notconnected
        End If
        ' Runs after both branches so the link label always matches the status just set.
        SetLabelDimension(DimensionStatus)
        LabelExtensionUnits.Text = Units.ShortName(Options.Current.Units.ExtensionUnit)

        TextBoxDescription.Text = xdata.Description
        TextBoxScale.Text = xdata.Scale.ToString
        ' Built last, from the mark's rebar handles rather than from the edited controls, so it
        ' reflects the rebars as they are in the drawing.
        LabelExample.Text = GetExampleLabel(xdata)
    End Sub

    ''' <summary>
    ''' Writes the controls back to the mark, the inverse of PresetMe. In dimension mode the mark
    ''' keeps the picked dimension's handle and its typed range stays as it was; the rebar handles
    ''' and the variable flag are not on the form and stay too.
    ''' </summary>
    Friend Sub Write(ByVal xdata As XdataMark)
        xdata.MarkNumber = CInt(TextBoxMarkNumber.Text)
        xdata.n = CInt(TextBoxn.Text)
        xdata.a = CInt(TextBoxa.Text)
        xdata.b = CInt(TextBoxb.Text)
        ' Reverses the display conversion of PresetMe; CDbl relies on validation having left a
        ' numeric string here.
        xdata.Spacing_ud = Units.Convert(CDbl(TextBoxSpacing_cu.Text), Options.Current.Units.SpacingUnit, Options.Current.Units.ModelUnit)
        xdata.IsconnectedToDimension = RadioButtonDimension.Checked
        If RadioButtonDimension.Checked Then
            ' The typed extension is not read in this mode, so the disabled box's 0 is never
            ' saved.
            xdata.DimensionHandle = DimensionHandle
        Else
            xdata.Extension_ud = Units.Convert(CDbl(TextBoxExtension_cu.Text), Options.Current.Units.ExtensionUnit, Options.Current.Units.ModelUnit)
        End If
        xdata.Description = TextBoxDescription.Text
        xdata.Scale = CDbl(TextBoxScale.Text)
    End Sub

    Private Function GetExampleLabel(ByVal xdata As XdataMark) As String
        Dim exampleLabel As String = ""
        ' The label always begins with this fixed pattern, then appends diameter and length read
        ' from a temporary mark.
        exampleLabel += "n x (a + b) Φ "
        Dim grouping As New GroupingData
        ' A variable mark spans two rebars and shows a length range; otherwise one rebar gives a
        ' single length, e.g. "n x (a + b) Φ 12 / S  L = 3.45".
        If xdata.IsVariable Then
            ' The temporary mark exists only to read diameter and lengths in millimetres, which
            ' are converted to the configured rebar units; Using disposes it before returning.
            Using tempMark As New Mark(HostApplicationServices.WorkingDatabase, xdata.MarkNumber, grouping, xdata.RebarHandle1, xdata.RebarHandle2, xdata.Description, Point3d.Origin, New Point3d(1, 0, 0), 1, False)
                exampleLabel += Math.Round(Units.Convert(tempMark.Diameter_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit), Options.Current.Digits.RebarDiameterDigits).ToString
                exampleLabel += " / S"
                exampleLabel += "  L = "
                Dim startLength As String = Math.Round(Units.Convert(tempMark.StartLength_mm, UnitsValue.Millimeters, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString
                Dim endLength As String = Math.Round(Units.Convert(tempMark.EndLength_mm, UnitsValue.Millimeters, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString
                ' Start and end lengths are joined with a tilde to show the range of the variable
                ' bar.
                exampleLabel += startLength & "~" & endLength
            End Using
        Else
            Using tempMark As New Mark(HostApplicationServices.WorkingDatabase, xdata.MarkNumber, grouping, xdata.RebarHandle1, xdata.Description, Point3d.Origin, New Point3d(1, 0, 0), 1, False)
                exampleLabel += Math.Round(Units.Convert(tempMark.Diameter_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit), Options.Current.Digits.RebarDiameterDigits).ToString
                exampleLabel += " / S"
                exampleLabel += "  L = "
                exampleLabel += Math.Round(Units.Convert(tempMark.StartLength_mm, UnitsValue.Millimeters, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString
            End Using
        End If
        Return exampleLabel
    End Function

    Private Sub ButtonDimension_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDimension.Click
        ' Switching to dimension mode first means a cancelled pick still leaves the form in
        ' dimension mode, where OK stays disabled unless an earlier link was found.
        RadioButtonDimension.Checked = True
        If TryGetDimension() = True Then
            DimensionStatus = Status.found
            SetLabelDimension(DimensionStatus)
        End If
        ' Re-checked whether or not the pick succeeded, since the radio change alone can alter
        ' validity.
        CheckButtonOk()
    End Sub

    Private Function TryGetDimension() As Boolean
        ' Prompts the user to select a dimension; any status other than OK, such as a cancel,
        ' returns False and leaves the handle, measurement and status unchanged.
        Dim dimensionResult As PromptEntityResult = EditorAutoRebar.GetDimension()
        If dimensionResult.Status = PromptStatus.OK Then
            ' GetObject needs an open transaction on the active document; the handle and
            ' measurement are copied out so nothing depends on the object after commit.
            Using tr1 As Transaction = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction()
                Dim dim1 As Dimension = DirectCast(dimensionResult.ObjectId.GetObject(OpenMode.ForRead), Dimension)
                DimensionHandle = dim1.Handle
                DimensionMeasurement_ud = dim1.Measurement
                tr1.Commit()
            End Using
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub SetLabelDimension(ByVal linkStatus As Status)
        Select Case linkStatus
            Case Status.found
                Dim labelText As String = "linked"
                labelText += vbCrLf & "E = "
                ' The measurement is converted from model units to the extension unit and rounded
                ' with the range digits, the same as a manual extension.
                labelText += Math.Round(Units.Convert(DimensionMeasurement_ud, Options.Current.Units.ModelUnit, Options.Current.Units.ExtensionUnit), Options.Current.Digits.RangeDigits).ToString
                labelText += " " & Units.ShortName(Options.Current.Units.ExtensionUnit)
                LabelDimension.Text = labelText
            Case Status.lost
                ' The extension is unknown because the linked dimension could not be read.
                LabelDimension.Text = "connection lost" & vbCrLf & "E = ...?"
            Case Status.notconnected
                LabelDimension.Text = "not linked"
        End Select
    End Sub

    Private Sub CheckButtonOk()
        If AllDataAreValid() = True Then
            ButtonOk.Enabled = True
        Else
            ButtonOk.Enabled = False
        End If
    End Sub

    Private Function AllDataAreValid() As Boolean
        ' Mark number and scale must be positive, while spacing and a manual extension may be
        ' zero. The count, a and b are only checked for being non-empty, relying on their key
        ' filters to keep out other characters.
        If Utility.IsNumericPositive(TextBoxMarkNumber.Text) = False Then Return False
        If TextBoxn.Text = "" Then Return False
        If TextBoxa.Text = "" Then Return False
        If TextBoxb.Text = "" Then Return False
        ' Or and And evaluate both sides in VB, so each helper is called even when the text is
        ' empty.
        If Utility.IsNumericPositiveOrZero(TextBoxSpacing_cu.Text) = False Or TextBoxSpacing_cu.Text = "" Then Return False
        ' The extension box is only validated in manual mode, because dimension mode takes E from
        ' the dimension.
        If RadioButtonManual.Checked = True And (Utility.IsNumericPositiveOrZero(TextBoxExtension_cu.Text) = False Or TextBoxExtension_cu.Text = "") Then Return False
        If Utility.IsNumericPositive(TextBoxScale.Text) = False Then Return False
        ' Dimension mode is valid only with a resolved link, so a lost or never-picked dimension
        ' blocks OK.
        If RadioButtonDimension.Checked = True And DimensionStatus <> Status.found Then Return False
        Return True
    End Function

    Private Sub RadioButtonManual_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RadioButtonManual.KeyPress
        ' Radio buttons accept no typed characters; every key is marked handled after Enter or
        ' Escape has been given the chance to trigger OK or cancel.
        Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
        e.Handled = True
    End Sub

    Private Sub TextBoxMarkNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxMarkNumber.KeyPress
        ' Characters allowed for number entry pass through to the box; any other key is offered to
        ' the Enter/Escape helper and then suppressed.
        If Utility.IsNumberEntryKeyChar(e.KeyChar) = False Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxn_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxn.KeyPress
        If Utility.IsNumberEntryKeyChar(e.KeyChar) = False Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxa.KeyPress
        If Utility.IsNumberEntryKeyChar(e.KeyChar) = False Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxb_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxb.KeyPress
        If Utility.IsNumberEntryKeyChar(e.KeyChar) = False Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxSpacing_cu_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxSpacing_cu.KeyPress
        ' The spacing, extension and scale boxes use the broader numeric-entry filter, while the
        ' mark number, count, a and b use the number-entry one.
        If Utility.IsNumericEntryKeyChar(e.KeyChar) = False Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxExtension_cu_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxExtension_cu.KeyPress
        If Utility.IsNumericEntryKeyChar(e.KeyChar) = False Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub RadioButtonDimension_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RadioButtonDimension.KeyPress
        Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
        e.Handled = True
    End Sub

    Private Sub ButtonDimension_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ButtonDimension.KeyPress
        Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
        e.Handled = True
    End Sub

    Private Sub TextBoxDescription_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxDescription.KeyPress
        ' Handled is not set, so the description accepts any character as well as Enter and
        ' Escape.
        Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
    End Sub
    Private Sub TextBoxScale_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxScale.KeyPress
        If Utility.IsNumericEntryKeyChar(e.KeyChar) = False Then
            Utility.PerformEnterOKEscapeCancel(Me, ButtonOk, e)
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxMarkNumber_TextChanged(sender As Object, e As EventArgs) Handles TextBoxMarkNumber.TextChanged
        ' Colours the box as a cue, while CheckButtonOk separately decides whether OK is usable.
        Utility.RedIfNotNumericPositive(TextBoxMarkNumber)
        CheckButtonOk()
    End Sub

    Private Sub TextBoxn_TextChanged(sender As Object, e As EventArgs) Handles TextBoxn.TextChanged
        CheckButtonOk()
    End Sub

    Private Sub TextBoxa_TextChanged(sender As Object, e As EventArgs) Handles TextBoxa.TextChanged
        CheckButtonOk()
    End Sub

    Private Sub TextBoxb_TextChanged(sender As Object, e As EventArgs) Handles TextBoxb.TextChanged
        CheckButtonOk()
    End Sub

    Private Sub TextBoxSpacing_cu_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSpacing_cu.TextChanged
        Utility.RedIfNotNumericPositiveOrZero(TextBoxSpacing_cu)
        CheckButtonOk()
    End Sub

    Private Sub TextBoxExtension_cu_TextChanged(sender As Object, e As EventArgs) Handles TextBoxExtension_cu.TextChanged
        Utility.RedIfNotNumericPositiveOrZero(TextBoxExtension_cu)
        CheckButtonOk()
    End Sub

    Private Sub TextBoxScale_TextChanged(sender As Object, e As EventArgs) Handles TextBoxScale.TextChanged
        Utility.RedIfNotNumericPositive(TextBoxScale)
        CheckButtonOk()
    End Sub

    Private Sub RadioButtonManual_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonManual.CheckedChanged
        ' Fires on both checking and unchecking, so the extension box is enabled and focused only
        ' in manual mode and disabled otherwise.
        If RadioButtonManual.Checked = True Then
            TextBoxExtension_cu.Enabled = True
            TextBoxExtension_cu.Focus()
            TextBoxExtension_cu.SelectAll()
        Else
            TextBoxExtension_cu.Enabled = False
        End If
        CheckButtonOk()
    End Sub


    Private Sub FormEditMark_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
    End Sub
End Class
