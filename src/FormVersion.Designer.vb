<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVersion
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormVersion))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelWarning = New System.Windows.Forms.Label()
        Me.LinkLabelUpgrade = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"),System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 60)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = false
        '
        'LabelWarning
        '
        Me.LabelWarning.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.LabelWarning.Location = New System.Drawing.Point(12, 9)
        Me.LabelWarning.Name = "LabelWarning"
        Me.LabelWarning.Size = New System.Drawing.Size(506, 48)
        Me.LabelWarning.TabIndex = 1
        Me.LabelWarning.Text = "This Trial has no time limit but allows for a limited number of Rebars to be draw"& _ 
    "n in the same document. Once you reach that limit, you can delete them to continu"& _ 
    "e to use the trial."
        '
        'LinkLabelUpgrade
        '
        Me.LinkLabelUpgrade.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
        Me.LinkLabelUpgrade.AutoSize = true
        Me.LinkLabelUpgrade.LinkArea = New System.Windows.Forms.LinkArea(0, 69)
        Me.LinkLabelUpgrade.Location = New System.Drawing.Point(68, 93)
        Me.LinkLabelUpgrade.Name = "LinkLabelUpgrade"
        Me.LinkLabelUpgrade.Size = New System.Drawing.Size(345, 13)
        Me.LinkLabelUpgrade.TabIndex = 2
        Me.LinkLabelUpgrade.TabStop = true
        Me.LinkLabelUpgrade.Text = "Purchase Autorebar from the  Autodesk® App Store for unlimited usage."
        '
        'FormVersion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.CausesValidation = false
        Me.ClientSize = New System.Drawing.Size(529, 122)
        Me.Controls.Add(Me.LinkLabelUpgrade)
        Me.Controls.Add(Me.LabelWarning)
        Me.Controls.Add(Me.PictureBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FormVersion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = " AutoRebar Trial"
        Me.TopMost = true
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelWarning As System.Windows.Forms.Label
    Friend WithEvents LinkLabelUpgrade As System.Windows.Forms.LinkLabel
End Class
