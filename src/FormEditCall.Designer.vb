<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormEditCall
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormEditCall))
        Me.CheckBoxDisplayNotesForCalls = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayDforCalls = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayEforCalls = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayNforCalls = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayLforCalls = New System.Windows.Forms.CheckBox()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.TextBoxScale = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CheckBoxDisplayNotesForCalls
        '
        Me.CheckBoxDisplayNotesForCalls.AutoSize = True
        Me.CheckBoxDisplayNotesForCalls.Location = New System.Drawing.Point(6, 125)
        Me.CheckBoxDisplayNotesForCalls.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayNotesForCalls.Name = "CheckBoxDisplayNotesForCalls"
        Me.CheckBoxDisplayNotesForCalls.Size = New System.Drawing.Size(89, 17)
        Me.CheckBoxDisplayNotesForCalls.TabIndex = 21
        Me.CheckBoxDisplayNotesForCalls.Text = "Display notes"
        Me.CheckBoxDisplayNotesForCalls.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayDforCalls
        '
        Me.CheckBoxDisplayDforCalls.AutoSize = True
        Me.CheckBoxDisplayDforCalls.Location = New System.Drawing.Point(6, 13)
        Me.CheckBoxDisplayDforCalls.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayDforCalls.Name = "CheckBoxDisplayDforCalls"
        Me.CheckBoxDisplayDforCalls.Size = New System.Drawing.Size(146, 17)
        Me.CheckBoxDisplayDforCalls.TabIndex = 20
        Me.CheckBoxDisplayDforCalls.Text = "Display n x (a+b) Φ D / S"
        Me.CheckBoxDisplayDforCalls.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayEforCalls
        '
        Me.CheckBoxDisplayEforCalls.AutoSize = True
        Me.CheckBoxDisplayEforCalls.Location = New System.Drawing.Point(6, 97)
        Me.CheckBoxDisplayEforCalls.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayEforCalls.Name = "CheckBoxDisplayEforCalls"
        Me.CheckBoxDisplayEforCalls.Size = New System.Drawing.Size(109, 17)
        Me.CheckBoxDisplayEforCalls.TabIndex = 19
        Me.CheckBoxDisplayEforCalls.Text = "Display E = range"
        Me.CheckBoxDisplayEforCalls.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayNforCalls
        '
        Me.CheckBoxDisplayNforCalls.AutoSize = True
        Me.CheckBoxDisplayNforCalls.Location = New System.Drawing.Point(6, 40)
        Me.CheckBoxDisplayNforCalls.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayNforCalls.Name = "CheckBoxDisplayNforCalls"
        Me.CheckBoxDisplayNforCalls.Size = New System.Drawing.Size(162, 17)
        Me.CheckBoxDisplayNforCalls.TabIndex = 17
        Me.CheckBoxDisplayNforCalls.Text = "Display N = number of rebars"
        Me.CheckBoxDisplayNforCalls.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayLforCalls
        '
        Me.CheckBoxDisplayLforCalls.AutoSize = True
        Me.CheckBoxDisplayLforCalls.Location = New System.Drawing.Point(6, 68)
        Me.CheckBoxDisplayLforCalls.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayLforCalls.Name = "CheckBoxDisplayLforCalls"
        Me.CheckBoxDisplayLforCalls.Size = New System.Drawing.Size(149, 17)
        Me.CheckBoxDisplayLforCalls.TabIndex = 18
        Me.CheckBoxDisplayLforCalls.Text = "Display L = length of rebar"
        Me.CheckBoxDisplayLforCalls.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonOk.Location = New System.Drawing.Point(0, 183)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(2)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(207, 23)
        Me.ButtonOk.TabIndex = 22
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'TextBoxScale
        '
        Me.TextBoxScale.Location = New System.Drawing.Point(53, 152)
        Me.TextBoxScale.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxScale.Name = "TextBoxScale"
        Me.TextBoxScale.Size = New System.Drawing.Size(34, 20)
        Me.TextBoxScale.TabIndex = 26
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(3, 155)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 13)
        Me.Label8.TabIndex = 27
        Me.Label8.Text = "Scale 1:"
        '
        'FormEditCall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(207, 206)
        Me.Controls.Add(Me.TextBoxScale)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.CheckBoxDisplayNotesForCalls)
        Me.Controls.Add(Me.CheckBoxDisplayDforCalls)
        Me.Controls.Add(Me.CheckBoxDisplayEforCalls)
        Me.Controls.Add(Me.CheckBoxDisplayNforCalls)
        Me.Controls.Add(Me.CheckBoxDisplayLforCalls)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormEditCall"
        Me.Text = "Edit Call"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxDisplayNotesForCalls As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDisplayDforCalls As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDisplayEforCalls As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDisplayNforCalls As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDisplayLforCalls As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents TextBoxScale As TextBox
    Friend WithEvents Label8 As Label
End Class
