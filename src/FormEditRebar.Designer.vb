<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEditRebar
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEditRebar))
        Me.LabelDiameter = New System.Windows.Forms.Label()
        Me.TextBoxDiameter = New System.Windows.Forms.TextBox()
        Me.LabelDiameterUnit = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBoxDisplayDimensions = New System.Windows.Forms.CheckBox()
        Me.ComboBoxModality = New System.Windows.Forms.ComboBox()
        Me.CheckBoxHide135 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHide090 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHide045 = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxSpecialEnd1 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSpecialEnd2 = New System.Windows.Forms.ComboBox()
        Me.CheckBox_Cover = New System.Windows.Forms.CheckBox()
        Me.TextBox_Cover = New System.Windows.Forms.TextBox()
        Me.Label_CoverUnits = New System.Windows.Forms.Label()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.CheckBoxHide180 = New System.Windows.Forms.CheckBox()
        Me.TextBoxScale = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBoxTrimEnd2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTrimEnd1 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxDrawConcreteEdge = New System.Windows.Forms.CheckBox()
        Me.TextBoxTypeOfSteel = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelDiameter
        '
        Me.LabelDiameter.AutoSize = True
        Me.LabelDiameter.Location = New System.Drawing.Point(13, 52)
        Me.LabelDiameter.Name = "LabelDiameter"
        Me.LabelDiameter.Size = New System.Drawing.Size(52, 13)
        Me.LabelDiameter.TabIndex = 0
        Me.LabelDiameter.Text = "Diameter:"
        '
        'TextBoxDiameter
        '
        Me.TextBoxDiameter.Location = New System.Drawing.Point(71, 49)
        Me.TextBoxDiameter.Name = "TextBoxDiameter"
        Me.TextBoxDiameter.Size = New System.Drawing.Size(44, 20)
        Me.TextBoxDiameter.TabIndex = 0
        Me.TextBoxDiameter.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelDiameterUnit
        '
        Me.LabelDiameterUnit.AutoSize = True
        Me.LabelDiameterUnit.Location = New System.Drawing.Point(121, 52)
        Me.LabelDiameterUnit.Name = "LabelDiameterUnit"
        Me.LabelDiameterUnit.Size = New System.Drawing.Size(31, 13)
        Me.LabelDiameterUnit.TabIndex = 0
        Me.LabelDiameterUnit.Text = "Units"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Modality:"
        '
        'CheckBoxDisplayDimensions
        '
        Me.CheckBoxDisplayDimensions.AutoSize = True
        Me.CheckBoxDisplayDimensions.Location = New System.Drawing.Point(17, 29)
        Me.CheckBoxDisplayDimensions.Name = "CheckBoxDisplayDimensions"
        Me.CheckBoxDisplayDimensions.Size = New System.Drawing.Size(115, 17)
        Me.CheckBoxDisplayDimensions.TabIndex = 5
        Me.CheckBoxDisplayDimensions.Text = "Display dimensions"
        Me.CheckBoxDisplayDimensions.UseVisualStyleBackColor = True
        '
        'ComboBoxModality
        '
        Me.ComboBoxModality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxModality.FormattingEnabled = True
        Me.ComboBoxModality.Items.AddRange(New Object() {"Thin", "Thick", "Double line"})
        Me.ComboBoxModality.Location = New System.Drawing.Point(71, 78)
        Me.ComboBoxModality.Margin = New System.Windows.Forms.Padding(1)
        Me.ComboBoxModality.Name = "ComboBoxModality"
        Me.ComboBoxModality.Size = New System.Drawing.Size(99, 21)
        Me.ComboBoxModality.TabIndex = 2
        '
        'CheckBoxHide135
        '
        Me.CheckBoxHide135.AutoSize = True
        Me.CheckBoxHide135.Location = New System.Drawing.Point(32, 101)
        Me.CheckBoxHide135.Name = "CheckBoxHide135"
        Me.CheckBoxHide135.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxHide135.TabIndex = 8
        Me.CheckBoxHide135.Text = "Hide 135°"
        Me.CheckBoxHide135.UseVisualStyleBackColor = True
        '
        'CheckBoxHide090
        '
        Me.CheckBoxHide090.AutoSize = True
        Me.CheckBoxHide090.Location = New System.Drawing.Point(32, 78)
        Me.CheckBoxHide090.Name = "CheckBoxHide090"
        Me.CheckBoxHide090.Size = New System.Drawing.Size(67, 17)
        Me.CheckBoxHide090.TabIndex = 7
        Me.CheckBoxHide090.Text = "Hide 90°"
        Me.CheckBoxHide090.UseVisualStyleBackColor = True
        '
        'CheckBoxHide045
        '
        Me.CheckBoxHide045.AutoSize = True
        Me.CheckBoxHide045.Location = New System.Drawing.Point(32, 55)
        Me.CheckBoxHide045.Name = "CheckBoxHide045"
        Me.CheckBoxHide045.Size = New System.Drawing.Size(67, 17)
        Me.CheckBoxHide045.TabIndex = 6
        Me.CheckBoxHide045.Text = "Hide 45°"
        Me.CheckBoxHide045.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(23, 198)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Special end 1:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(23, 225)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Special end 2:"
        '
        'ComboBoxSpecialEnd1
        '
        Me.ComboBoxSpecialEnd1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSpecialEnd1.FormattingEnabled = True
        Me.ComboBoxSpecialEnd1.Items.AddRange(New Object() {"None", "Section", "Thread", "Coupler"})
        Me.ComboBoxSpecialEnd1.Location = New System.Drawing.Point(102, 194)
        Me.ComboBoxSpecialEnd1.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSpecialEnd1.Name = "ComboBoxSpecialEnd1"
        Me.ComboBoxSpecialEnd1.Size = New System.Drawing.Size(62, 21)
        Me.ComboBoxSpecialEnd1.TabIndex = 10
        '
        'ComboBoxSpecialEnd2
        '
        Me.ComboBoxSpecialEnd2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSpecialEnd2.FormattingEnabled = True
        Me.ComboBoxSpecialEnd2.Items.AddRange(New Object() {"None", "Section", "Thread", "Coupler"})
        Me.ComboBoxSpecialEnd2.Location = New System.Drawing.Point(102, 221)
        Me.ComboBoxSpecialEnd2.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSpecialEnd2.Name = "ComboBoxSpecialEnd2"
        Me.ComboBoxSpecialEnd2.Size = New System.Drawing.Size(62, 21)
        Me.ComboBoxSpecialEnd2.TabIndex = 11
        '
        'CheckBox_Cover
        '
        Me.CheckBox_Cover.AutoSize = True
        Me.CheckBox_Cover.Location = New System.Drawing.Point(15, 114)
        Me.CheckBox_Cover.Name = "CheckBox_Cover"
        Me.CheckBox_Cover.Size = New System.Drawing.Size(100, 17)
        Me.CheckBox_Cover.TabIndex = 3
        Me.CheckBox_Cover.Text = "Offset to Cover:"
        Me.CheckBox_Cover.UseVisualStyleBackColor = True
        '
        'TextBox_Cover
        '
        Me.TextBox_Cover.Location = New System.Drawing.Point(117, 112)
        Me.TextBox_Cover.Name = "TextBox_Cover"
        Me.TextBox_Cover.Size = New System.Drawing.Size(49, 20)
        Me.TextBox_Cover.TabIndex = 4
        Me.TextBox_Cover.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label_CoverUnits
        '
        Me.Label_CoverUnits.AutoSize = True
        Me.Label_CoverUnits.Location = New System.Drawing.Point(172, 116)
        Me.Label_CoverUnits.Name = "Label_CoverUnits"
        Me.Label_CoverUnits.Size = New System.Drawing.Size(31, 13)
        Me.Label_CoverUnits.TabIndex = 0
        Me.Label_CoverUnits.Text = "Units"
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(343, 246)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 12
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(261, 246)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 13
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'CheckBoxHide180
        '
        Me.CheckBoxHide180.AutoSize = True
        Me.CheckBoxHide180.Location = New System.Drawing.Point(32, 124)
        Me.CheckBoxHide180.Name = "CheckBoxHide180"
        Me.CheckBoxHide180.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxHide180.TabIndex = 14
        Me.CheckBoxHide180.Text = "Hide 180°"
        Me.CheckBoxHide180.UseVisualStyleBackColor = True
        '
        'TextBoxScale
        '
        Me.TextBoxScale.Location = New System.Drawing.Point(65, 157)
        Me.TextBoxScale.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxScale.Name = "TextBoxScale"
        Me.TextBoxScale.Size = New System.Drawing.Size(34, 20)
        Me.TextBoxScale.TabIndex = 18
        Me.TextBoxScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(14, 161)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Scale 1 :"
        '
        'CheckBoxTrimEnd2
        '
        Me.CheckBoxTrimEnd2.AutoSize = True
        Me.CheckBoxTrimEnd2.Location = New System.Drawing.Point(157, 162)
        Me.CheckBoxTrimEnd2.Name = "CheckBoxTrimEnd2"
        Me.CheckBoxTrimEnd2.Size = New System.Drawing.Size(54, 17)
        Me.CheckBoxTrimEnd2.TabIndex = 24
        Me.CheckBoxTrimEnd2.Text = "End 2"
        Me.CheckBoxTrimEnd2.UseVisualStyleBackColor = True
        '
        'CheckBoxTrimEnd1
        '
        Me.CheckBoxTrimEnd1.AutoSize = True
        Me.CheckBoxTrimEnd1.Location = New System.Drawing.Point(100, 162)
        Me.CheckBoxTrimEnd1.Name = "CheckBoxTrimEnd1"
        Me.CheckBoxTrimEnd1.Size = New System.Drawing.Size(54, 17)
        Me.CheckBoxTrimEnd1.TabIndex = 23
        Me.CheckBoxTrimEnd1.Text = "End 1"
        Me.CheckBoxTrimEnd1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 162)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "Trim to cover:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxScale)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.CheckBoxDisplayDimensions)
        Me.GroupBox1.Controls.Add(Me.CheckBoxHide045)
        Me.GroupBox1.Controls.Add(Me.CheckBoxHide180)
        Me.GroupBox1.Controls.Add(Me.CheckBoxHide090)
        Me.GroupBox1.Controls.Add(Me.CheckBoxHide135)
        Me.GroupBox1.Location = New System.Drawing.Point(250, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(158, 191)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dimensions"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxDrawConcreteEdge)
        Me.GroupBox2.Controls.Add(Me.TextBoxTypeOfSteel)
        Me.GroupBox2.Controls.Add(Me.Label69)
        Me.GroupBox2.Controls.Add(Me.LabelDiameter)
        Me.GroupBox2.Controls.Add(Me.TextBoxDiameter)
        Me.GroupBox2.Controls.Add(Me.CheckBoxTrimEnd2)
        Me.GroupBox2.Controls.Add(Me.LabelDiameterUnit)
        Me.GroupBox2.Controls.Add(Me.CheckBoxTrimEnd1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ComboBoxModality)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label_CoverUnits)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.TextBox_Cover)
        Me.GroupBox2.Controls.Add(Me.ComboBoxSpecialEnd1)
        Me.GroupBox2.Controls.Add(Me.CheckBox_Cover)
        Me.GroupBox2.Controls.Add(Me.ComboBoxSpecialEnd2)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(222, 257)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Rebar"
        '
        'CheckBoxDrawConcreteEdge
        '
        Me.CheckBoxDrawConcreteEdge.AutoSize = True
        Me.CheckBoxDrawConcreteEdge.Location = New System.Drawing.Point(29, 138)
        Me.CheckBoxDrawConcreteEdge.Name = "CheckBoxDrawConcreteEdge"
        Me.CheckBoxDrawConcreteEdge.Size = New System.Drawing.Size(123, 17)
        Me.CheckBoxDrawConcreteEdge.TabIndex = 27
        Me.CheckBoxDrawConcreteEdge.Text = "Draw concrete edge"
        Me.CheckBoxDrawConcreteEdge.UseVisualStyleBackColor = True
        '
        'TextBoxTypeOfSteel
        '
        Me.TextBoxTypeOfSteel.Location = New System.Drawing.Point(87, 21)
        Me.TextBoxTypeOfSteel.Name = "TextBoxTypeOfSteel"
        Me.TextBoxTypeOfSteel.Size = New System.Drawing.Size(75, 20)
        Me.TextBoxTypeOfSteel.TabIndex = 26
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(13, 24)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(73, 13)
        Me.Label69.TabIndex = 25
        Me.Label69.Text = "Type of Steel:"
        '
        'FormEditRebar
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(430, 281)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(436, 320)
        Me.Name = "FormEditRebar"
        Me.ShowInTaskbar = False
        Me.Text = "Edit Rebar"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelDiameter As System.Windows.Forms.Label
    Friend WithEvents TextBoxDiameter As System.Windows.Forms.TextBox
    Friend WithEvents LabelDiameterUnit As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxDisplayDimensions As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxModality As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxHide135 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHide090 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHide045 As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSpecialEnd1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSpecialEnd2 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox_Cover As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox_Cover As System.Windows.Forms.TextBox
    Friend WithEvents Label_CoverUnits As System.Windows.Forms.Label
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckBoxHide180 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxScale As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTrimEnd2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxTrimEnd1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxDrawConcreteEdge As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxTypeOfSteel As TextBox
    Friend WithEvents Label69 As Label
End Class
