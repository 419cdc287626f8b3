Imports Autodesk.AutoCAD.Windows
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.PaletteX

    ''' <summary>
    ''' Owns the AutoRebar palette: the window that holds the diameter or bar size and the special
    ''' ends new bars take while it is shown.
    ''' </summary>
    Public Class PaletteStarter

        Private Shared mStarter As PaletteStarter

        ''' <summary>
        ''' The palette of the session: Nothing until the palette has been made.
        ''' </summary>
        Public Shared ReadOnly Property Starter As PaletteStarter
            Get
                Return mStarter
            End Get
        End Property

        Private ReadOnly mPaletteSet As PaletteSet

        ''' <summary>
        ''' The palette's window. The bar commands take the diameter from the palette while it is
        ''' visible, and ask for it otherwise.
        ''' </summary>
        Public ReadOnly Property PaletteSet As PaletteSet
            Get
                Return mPaletteSet
            End Get
        End Property

        ''' <summary>
        ''' The units the diameter can be given in, as the settings dialog names them.
        ''' </summary>
        Private Shared ReadOnly UnitNames As String() = {"Millimeters", "Centimeters", "Meters", "Inches", "Feet"}

        ' Each control is named after the Store item it writes.
        Private ReadOnly mBarSizeOrDiameter As New CheckBox With {.Name = "BarSizeOrDiameter", .Text = "Bar size", .AutoSize = True}
        Private ReadOnly mBarSize As New ComboBox With {.Name = "BarSize", .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly mSection As New TextBox With {.Name = "Section"}
        Private ReadOnly mUnitSection As New ComboBox With {.Name = "UnitSection", .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly mSpecialEndStart As New ComboBox With {.Name = "RebarSpecialEndStart", .DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly mSpecialEndEnd As New ComboBox With {.Name = "RebarSpecialEndEnd", .DropDownStyle = ComboBoxStyle.DropDownList}

        ''' <summary>
        ''' Builds the palette: the diameter (a bar size, or a section in its unit), the special
        ''' ends, and the buttons that start the commands through the handlers written for them.
        ''' </summary>
        Private Sub New()
            mPaletteSet = New PaletteSet("AutoRebar")
            Dim panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .FlowDirection = FlowDirection.TopDown, .WrapContents = False}
            mBarSize.Items.AddRange([Enum].GetValues(GetType(BarSize)).Cast(Of Object)().ToArray())
            mUnitSection.Items.AddRange(UnitNames)
            For Each combo In {mSpecialEndStart, mSpecialEndEnd}
                combo.Items.AddRange([Enum].GetNames(GetType(SpecialEnd.SpecialEndType)))
            Next
            panel.Controls.AddRange({mBarSizeOrDiameter, mBarSize, mSection, mUnitSection, mSpecialEndStart, mSpecialEndEnd})
            AddButton(panel, "ButtonRebar", "Rebar", AddressOf CommandRebar.Palette_Button_Rebar_Click)
            AddButton(panel, "ButtonPolRebar", "polRebar", AddressOf CommandPRebar.Palette_Button_PRebar_Click)
            AddButton(panel, "ButtonMark", "Mark", AddressOf CommandMark.Palette_Button_Mark_click)
            AddButton(panel, "ButtonCallout", "Callout", AddressOf CommandCall.Palette_ButtonCall_Click)
            AddButton(panel, "ButtonLinkDimension", "LinkDimension", AddressOf CommandLink.Palette_Button_LinkDimension_Click)
            mPaletteSet.Controls.Add(panel)
            ReadStore()

            AddHandler mBarSizeOrDiameter.CheckedChanged, Sub() WriteStore(Store.Item.BarSizeOrDiameter, mBarSizeOrDiameter.Checked)
            AddHandler mBarSize.SelectedIndexChanged, Sub() WriteStore(Store.Item.BarSize, mBarSize.SelectedItem)
            AddHandler mUnitSection.SelectedIndexChanged, Sub() WriteStore(Store.Item.UnitSection, UnitsX.Parse(mUnitSection.Text))
            AddHandler mSpecialEndStart.SelectedIndexChanged, Sub() WriteStore(Store.Item.RebarSpecialEndStart, mSpecialEndStart.SelectedIndex)
            AddHandler mSpecialEndEnd.SelectedIndexChanged, Sub() WriteStore(Store.Item.RebarSpecialEndEnd, mSpecialEndEnd.SelectedIndex)
            AddHandler mSection.TextChanged,
                Sub()
                    Dim section As Double
                    If Double.TryParse(mSection.Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, section) AndAlso section > 0 Then
                        WriteStore(Store.Item.Section, section)
                    End If
                End Sub
        End Sub

        ''' <summary>
        ''' Makes the palette the first time and shows it.
        ''' </summary>
        Public Shared Sub Show()
            If mStarter Is Nothing Then mStarter = New PaletteStarter()
            mStarter.ReadStore()
            mStarter.PaletteSet.Visible = True
        End Sub

        ''' <summary>
        ''' Redraws the palette, so that it shows the settings as they are now (after the settings
        ''' dialog changed them).
        ''' </summary>
        Public Sub Refresh()
            ReadStore()
            mPaletteSet.Refresh()
        End Sub

        Private Sub AddButton(panel As FlowLayoutPanel, name As String, text As String, handler As EventHandler)
            Dim button As New Button With {.Name = name, .Text = text}
            AddHandler button.Click, handler
            panel.Controls.Add(button)
        End Sub

        ''' <summary>
        ''' Shows the Store's values. While it runs the controls' events write nothing back.
        ''' </summary>
        Private Sub ReadStore()
            mReading = True
            mBarSizeOrDiameter.Checked = CBool(Store.Get(Store.Item.BarSizeOrDiameter))
            mBarSize.SelectedItem = CType(CInt(Store.Get(Store.Item.BarSize)), BarSize)
            mSection.Text = CDbl(Store.Get(Store.Item.Section)).ToString(Globalization.CultureInfo.InvariantCulture)
            mUnitSection.SelectedIndex = Array.FindIndex(UnitNames, Function(n) UnitsX.Parse(n) = CType(Store.Get(Store.Item.UnitSection), UnitsX.Length))
            mSpecialEndStart.SelectedIndex = CInt(Store.Get(Store.Item.RebarSpecialEndStart))
            mSpecialEndEnd.SelectedIndex = CInt(Store.Get(Store.Item.RebarSpecialEndEnd))
            EnableDiameter()
            mReading = False
        End Sub

        Private mReading As Boolean

        Private Sub WriteStore(key As Store.Item, value As Object)
            If mReading Then Return
            Store.Set(key, value)
            EnableDiameter()
        End Sub

        ''' <summary>
        ''' A bar size, or a section in its unit: only the one in use can be changed.
        ''' </summary>
        Private Sub EnableDiameter()
            mBarSize.Enabled = mBarSizeOrDiameter.Checked
            mSection.Enabled = Not mBarSizeOrDiameter.Checked
            mUnitSection.Enabled = Not mBarSizeOrDiameter.Checked
        End Sub

    End Class

End Namespace
