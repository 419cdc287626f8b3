' Stand-in host for AutoCAD: the user at a dialog. A dialog that shows is printed (title, named controls and their
' values, buttons); the script's next lines set its controls or click its buttons, as a user would.
Imports System.Reflection
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.EditorInput

Public Module Dialogs
    ReadOnly Printed As New HashSet(Of Form)
    ReadOnly Answering As New HashSet(Of Form)
    ReadOnly LastShown As New Dictionary(Of Form, String)
    WithEvents Ticker As New Timer With {.Interval = 10}

    ''' <summary>From now on every modal dialog (a form or a message box) is answered from the script while it shows.</summary>
    Sub Start()
        Ticker.Start()
    End Sub

    ''' <summary>
    ''' Ticks only while a dialog's message loop runs: the topmost modal dialog takes the next script line. The line is
    ''' answered after the tick, so a dialog that the answer opens (a message box, a sub-dialog) ticks too.
    ''' </summary>
    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        Dim form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If form Is Nothing OrElse Answering.Contains(form) Then Return
        Answering.Add(form)
        If Printed.Add(form) Then Print(form)
        Dim line = Editor.ReadAnswer()
        form.BeginInvoke(New Action(
            Sub()
                Try
                    If line Is Nothing Then
                        form.DialogResult = DialogResult.Cancel
                    Else
                        Answer(form, line.Trim())
                    End If
                Finally
                    Answering.Remove(form)
                End Try
            End Sub))
    End Sub

    ''' <summary>After a command: prints each shown modeless window (the palette) when it shows, and again when what it shows has changed since.</summary>
    Sub PrintNewModeless()
        Printed.RemoveWhere(Function(f) Not f.Visible)
        For Each form In LastShown.Keys.Where(Function(f) Not f.Visible).ToList()
            LastShown.Remove(form)
        Next
        For Each form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not f.Modal AndAlso f.Visible).ToList()
            Dim text = Shown(form)
            Dim last As String = Nothing
            If Not LastShown.TryGetValue(form, last) OrElse last <> text Then Host.Say(text)
            LastShown(form) = text
        Next
    End Sub

    ''' <summary>True when the line went to a shown modeless window: it sets one of its controls or names one of its buttons.</summary>
    Function AnswerModeless(line As String) As Boolean
        For Each form In Application.OpenForms.Cast(Of Form)().Where(Function(f) Not f.Modal AndAlso f.Visible).Reverse()
            Dim name = line.Split("="c, "["c)(0).Trim()
            If Find(form, name) IsNot Nothing OrElse FindButton(form, line) IsNot Nothing Then
                Answer(form, line)
                Return True
            End If
        Next
        Return False
    End Function

    Sub Print(form As Form)
        Host.Say(Shown(form))
    End Sub

    ''' <summary>What a dialog shows: its title, then a line per named control with its value and a line per button.</summary>
    Function Shown(form As Form) As String
        Dim lines As New List(Of String) From {"Dialog """ & form.Text & """:"}
        Dim message = form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        If message IsNot Nothing Then lines.Add("  " & CStr(message.GetValue(form)).Replace(vbCrLf, " ").Replace(vbLf, " "))
        AddControls(form, lines)
        Return String.Join(vbLf, lines)
    End Function

    Sub AddControls(parent As Control, lines As List(Of String))
        For Each c As Control In parent.Controls
            Dim text = Describe(c)
            If text IsNot Nothing Then lines.Add("  " & text & If(c.Enabled, "", " disabled"))
            If Not TypeOf c Is DataGridView Then AddControls(c, lines)
        Next
    End Sub

    Function Describe(c As Control) As String
        If TypeOf c Is Button Then Return (c.Name & " """ & c.Text.Replace("&", "") & """").Trim()
        If c.Name = "" Then Return Nothing
        Select Case True
            Case TypeOf c Is CheckBox
                Return c.Name & " = " & CType(c, CheckBox).Checked
            Case TypeOf c Is RadioButton
                Return c.Name & " = " & CType(c, RadioButton).Checked
            Case TypeOf c Is TabControl
                Return c.Name & " = " & CType(c, TabControl).SelectedTab?.Name
            Case TypeOf c Is NumericUpDown
                Return c.Name & " = " & CType(c, NumericUpDown).Value
            Case TypeOf c Is ListBox
                Dim list = CType(c, ListBox)
                Return c.Name & " = " & String.Join(" | ", list.Items.Cast(Of Object)().Select(AddressOf list.GetItemText)) &
                    If(list.SelectedItem Is Nothing, "", " (selected " & list.GetItemText(list.SelectedItem) & ")")
            Case TypeOf c Is DataGridView
                Dim grid = CType(c, DataGridView)
                Return String.Join(vbLf & "  ", grid.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(
                    Function(r) c.Name & "[" & r.Index & "] = " & String.Join(" | ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(x) Convert.ToString(x.Value)))))
            Case TypeOf c Is TextBoxBase, TypeOf c Is ComboBox
                Return c.Name & " = " & c.Text.Replace(vbCrLf, " ").Replace(vbLf, " ")
            Case TypeOf c Is Label AndAlso Not c.Name.StartsWith("Label", StringComparison.OrdinalIgnoreCase)
                Return c.Name & " = " & c.Text
        End Select
        Return Nothing
    End Function

    Function Find(parent As Control, name As String) As Control
        For Each c As Control In parent.Controls
            If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return c
            Dim inner = Find(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Function FindButton(parent As Control, nameOrText As String) As Button
        For Each c As Control In parent.Controls
            If TypeOf c Is Button AndAlso (String.Equals(c.Name, nameOrText, StringComparison.OrdinalIgnoreCase) OrElse
                    String.Equals(c.Text.Replace("&", ""), nameOrText, StringComparison.OrdinalIgnoreCase)) Then Return CType(c, Button)
            Dim inner = FindButton(c, nameOrText)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    ''' <summary>One script line at a dialog: Name=value, Grid[row,col]=value, a button's name or text, Enter (the accept button) or *Cancel*.</summary>
    Sub Answer(form As Form, line As String)
        If line = "*Cancel*" Then
            If form.Modal Then form.DialogResult = DialogResult.Cancel Else form.Hide()
            Return
        End If
        Dim button = If(line = "", TryCast(form.AcceptButton, Button), FindButton(form, line))
        If line = "" AndAlso button Is Nothing Then Return
        If button IsNot Nothing Then
            If Not button.Enabled Then
                Host.Say("Button " & If(button.Name <> "", button.Name, button.Text) & " is disabled")
            Else
                ' Raising OnClick directly fires the Click event even for a button that is hidden
                ' or on an unselected tab page, which a user could not click.
                GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, {EventArgs.Empty})
            End If
            If form.Visible AndAlso Not (form.Modal AndAlso form.DialogResult <> DialogResult.None) Then Print(form)
            Return
        End If
        Dim equals = line.IndexOf("="c)
        Dim name = If(equals < 0, line, line.Substring(0, equals)).Trim()
        Dim value = If(equals < 0, "", line.Substring(equals + 1).Trim())
        Dim cell As String() = Nothing
        If name.EndsWith("]") AndAlso name.Contains("[") Then
            cell = name.Substring(name.IndexOf("["c) + 1).TrimEnd("]"c).Split(","c)
            name = name.Substring(0, name.IndexOf("["c))
        End If
        Dim c = If(equals < 0, Nothing, Find(form, name))
        If c Is Nothing Then
            Host.Say("No control """ & name & """ in dialog """ & form.Text & """")
            Return
        End If
        Select Case True
            Case cell IsNot Nothing AndAlso TypeOf c Is DataGridView
                ' Setting the cell directly raises no CellValidating event, which a user's edit
                ' would raise on leaving the cell.
                CType(c, DataGridView).Rows(CInt(cell(0))).Cells(CInt(cell(1))).Value = value
            Case TypeOf c Is CheckBox
                CType(c, CheckBox).Checked = Boolean.Parse(value)
            Case TypeOf c Is RadioButton
                CType(c, RadioButton).Checked = Boolean.Parse(value)
            Case TypeOf c Is TabControl
                Dim tabs = CType(c, TabControl)
                tabs.SelectedTab = tabs.TabPages.Cast(Of TabPage)().First(Function(p) String.Equals(p.Name, value, StringComparison.OrdinalIgnoreCase) OrElse
                                                                                 String.Equals(p.Text, value, StringComparison.OrdinalIgnoreCase))
            Case TypeOf c Is NumericUpDown
                ' Setting Value throws when the number lies outside Minimum to Maximum, while a
                ' number a user types there is clamped into that range.
                CType(c, NumericUpDown).Value = Decimal.Parse(value, Globalization.CultureInfo.InvariantCulture)
            Case TypeOf c Is ListControl
                Dim list = CType(c, ListControl)
                Dim items As IList = If(TypeOf c Is ComboBox, CType(CType(c, ComboBox).Items, IList), CType(c, ListBox).Items)
                Dim index = items.Cast(Of Object)().ToList().FindIndex(Function(i) String.Equals(list.GetItemText(i), value, StringComparison.OrdinalIgnoreCase))
                If index >= 0 Then
                    list.SelectedIndex = index
                ElseIf TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList Then
                    c.Text = value
                Else
                    Host.Say("No item """ & value & """ in " & c.Name)
                End If
            Case Else
                c.Text = value
        End Select
    End Sub
End Module
