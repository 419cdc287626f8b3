Imports System.Globalization
Imports zalranex.AutoRebar
Imports zalranex.AutoRebarX.Forms

Namespace Global.zalranex.AutoRebarX.Controls

    ''' <summary>
    ''' The Scale tab of the settings dialog: the annotation scales ("1:50"), and the buttons that
    ''' add a scale, delete the selected one and make the selected one current. The current scale
    ''' (Options.Current.Scale) is the one new bars and marks are drawn at; the list marks it.
    ''' Nothing is saved before WriteOptions.
    ''' </summary>
    Public Class ScaleListControls

        Private Const CurrentTag As String = " (current)"

        Private ReadOnly mList As ListBox
        Private mScales As List(Of Double)
        Private mCurrent As Double

        Public Sub New(list As ListBox, add As Button, delete As Button, setCurrent As Button)
            mList = list
            AddHandler add.Click, AddressOf Add_Click
            AddHandler delete.Click, AddressOf Delete_Click
            AddHandler setCurrent.Click, AddressOf SetCurrent_Click
        End Sub

        Public Sub ReadOptionsX()
            Fill(Store.Get(Store.Item.ScaleList), Options.Current.Scale)
        End Sub

        Public Sub RestoreDefaults()
            Fill(Store.GetDefault(Store.Item.ScaleList), Options.Defaults.Scale)
        End Sub

        Public Sub WriteOptions()
            Options.Current.Scale = mCurrent
            Store.Set(Store.Item.ScaleList, String.Join(";", mScales.Select(Function(s) s.ToString(CultureInfo.InvariantCulture))))
        End Sub

        ''' <summary>
        ''' Lists the scales of a setting text ("20;50;100") and the current scale, which is listed
        ''' even when the text lacks it, and selects the current one.
        ''' </summary>
        Private Sub Fill(scales As String, current As Double)
            mScales = scales.Split(";"c).Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)).ToList()
            mCurrent = current
            ShowScales(current)
        End Sub

        ''' <summary>
        ''' Shows the scales in ascending order and selects the one given.
        ''' </summary>
        Private Sub ShowScales(selected As Double)
            If Not mScales.Contains(mCurrent) Then mScales.Add(mCurrent)
            mScales.Sort()
            mList.Items.Clear()
            For Each scale In mScales
                mList.Items.Add("1:" & scale.ToString() & If(scale = mCurrent, CurrentTag, ""))
            Next
            mList.SelectedIndex = mScales.IndexOf(selected)
        End Sub

        ''' <summary>
        ''' Asks for the scale to add in a small dialog, which starts at the current scale; OK
        ''' stays disabled while the text is not a positive number. The added scale is selected.
        ''' </summary>
        Private Sub Add_Click(sender As Object, e As EventArgs)
            Using form As New Form With {.Text = "Add scale", .FormBorderStyle = FormBorderStyle.FixedDialog,
                                         .ClientSize = New Drawing.Size(220, 70), .StartPosition = FormStartPosition.CenterParent}
                Dim box As New TextBox With {.Name = "TextBoxScale", .Text = mCurrent.ToString(), .Location = New Drawing.Point(40, 10)}
                Dim ok As New Button With {.Name = "ButtonOk", .Text = "Ok", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(40, 40)}
                Dim cancel As New Button With {.Name = "ButtonCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(125, 40)}
                form.Controls.AddRange({New Label With {.Text = "1:", .Location = New Drawing.Point(10, 13), .AutoSize = True}, box, ok, cancel})
                form.AcceptButton = ok
                form.CancelButton = cancel
                Dim keeper As New DoorKeeper With {.ButtonOk = ok}
                keeper.PositiveReal_Boxes.Add(box)
                keeper.RegisterEvents()
                If form.ShowDialog() = DialogResult.OK Then
                    Dim scale = CDbl(box.Text)
                    If Not mScales.Contains(scale) Then mScales.Add(scale)
                    ShowScales(scale)
                End If
                keeper.UnregisterEvents()
            End Using
        End Sub

        ''' <summary>
        ''' Deletes the selected scale, unless it is the current one.
        ''' </summary>
        Private Sub Delete_Click(sender As Object, e As EventArgs)
            Dim index = mList.SelectedIndex
            If index < 0 OrElse mScales(index) = mCurrent Then Return
            mScales.RemoveAt(index)
            ShowScales(mScales(Math.Min(index, mScales.Count - 1)))
        End Sub

        Private Sub SetCurrent_Click(sender As Object, e As EventArgs)
            If mList.SelectedIndex < 0 Then Return
            mCurrent = mScales(mList.SelectedIndex)
            ShowScales(mCurrent)
        End Sub

    End Class

End Namespace
