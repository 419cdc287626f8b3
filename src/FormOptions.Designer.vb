Partial Class FormOptions
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormOptions))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ButtonDefault = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ComboBoxDefaultType = New System.Windows.Forms.ComboBox()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.TabPageBBS = New System.Windows.Forms.TabPage()
        Me.DictionaryControl1 = New zalranex.AutoRebarX.Controls.DictionaryControl()
        Me.BbsFormatter1 = New zalranex.AutoRebarX.Controls.BBSFormatter()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.LabelCellGapUnits = New System.Windows.Forms.Label()
        Me.TextBoxCellGap_pa = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.TextBoxBbsScale = New System.Windows.Forms.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.LabelBarShapeDimensionsTextHeightUnits = New System.Windows.Forms.Label()
        Me.TextBoxBarShapeDimensionsTextHeight_pa = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.LabelBarShapeMaxHeightUnits = New System.Windows.Forms.Label()
        Me.TextBoxBarShapeMaxHeight_pa = New System.Windows.Forms.TextBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.LabelBarShapeMaxWidthUnits = New System.Windows.Forms.Label()
        Me.TextBoxBarShapeMaxWidth_pa = New System.Windows.Forms.TextBox()
        Me.LabelMiniature_MaxWidth = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.ButtonFont = New System.Windows.Forms.Button()
        Me.TabPageCalls = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxCallNote = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCallTypeOfSteel = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCallSpacing = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCallBD = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCallDia = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCallRange = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCallN = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCallLength = New System.Windows.Forms.CheckBox()
        Me.TabPageMarks = New System.Windows.Forms.TabPage()
        Me.CheckBoxRenumberMarks = New System.Windows.Forms.CheckBox()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.InfoIcon2 = New System.Windows.Forms.PictureBox()
        Me.RadioButtonSumOfRebarDimensions = New System.Windows.Forms.RadioButton()
        Me.RadioButtonActualRebarLength = New System.Windows.Forms.RadioButton()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.TextBoxVariableSymbol = New System.Windows.Forms.TextBox()
        Me.TextBoxRangeSymbol = New System.Windows.Forms.TextBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.InfoIcon1 = New System.Windows.Forms.PictureBox()
        Me.TextBoxSeparator = New System.Windows.Forms.TextBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.TextBoxRebarLengthSymbol = New System.Windows.Forms.TextBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.TextBoxTotalNumberSymbol = New System.Windows.Forms.TextBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.TextBoxMarkNumberSymbol = New System.Windows.Forms.TextBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.ComboBoxBubbleStyle = New System.Windows.Forms.ComboBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.TextBoxSpacingSymbol = New System.Windows.Forms.TextBox()
        Me.TextBoxDiameterSymbol = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.LabelMarksPaperTextHeightUnits = New System.Windows.Forms.Label()
        Me.TextBoxMarkPaperTextHeight = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxDisplayNote = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayTypeOfSteel = New System.Windows.Forms.CheckBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TextBoxMarkTag = New System.Windows.Forms.TextBox()
        Me.CheckBoxDisplayS = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayGD = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayDia = New System.Windows.Forms.CheckBox()
        Me.TextBoxStartingMark = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.CheckBoxDisplayE = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayN = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayL = New System.Windows.Forms.CheckBox()
        Me.MarkFormatter1 = New zalranex.AutoRebarX.Controls.MarkFormatter()
        Me.TabPageSpiral = New System.Windows.Forms.TabPage()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.checkBoxDrawLoop = New System.Windows.Forms.CheckBox()
        Me.textBoxExtraTurns2 = New System.Windows.Forms.TextBox()
        Me.textBoxExtraTurns1 = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.textBoxSegmentation = New System.Windows.Forms.TextBox()
        Me.labelSegmentation = New System.Windows.Forms.Label()
        Me.TabPageStirrups = New System.Windows.Forms.TabPage()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.comboBoxTermination = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.textBoxLapLength = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxCrosstieHookAngle2 = New System.Windows.Forms.ComboBox()
        Me.ComboBoxCrosstieHookAngle1 = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.TextBoxHookMinimumTotalLength_mm = New System.Windows.Forms.TextBox()
        Me.TextBoxHookMinimumNetLengthDiameterMultiplier = New System.Windows.Forms.TextBox()
        Me.TextBoxHookMinimumNetLength_mm = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.TabPageDimensions = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonStraightPartOnly = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAddProjectedLength = New System.Windows.Forms.RadioButton()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.CheckBoxHide180 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLocalDimension = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHide135 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LabelDimensionsPaterTextHeightUnits = New System.Windows.Forms.Label()
        Me.TextBoxUnitarOffset = New System.Windows.Forms.TextBox()
        Me.CheckBoxHide90 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxHide45 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxDimensionsPaperTextHeight = New System.Windows.Forms.TextBox()
        Me.CheckBoxIncludeThickness = New System.Windows.Forms.CheckBox()
        Me.TabPageRebars = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TextBoxDiameterLimit_mm = New System.Windows.Forms.TextBox()
        Me.TextBoxDiameterMultiplier2 = New System.Windows.Forms.TextBox()
        Me.TextBoxDiameterMultiplier1 = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.ComboBox_SpacingPattern = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.CheckBox_FillCrosshairs = New System.Windows.Forms.CheckBox()
        Me.ComboBoxCrossHairs = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.CheckBoxDrawConcreteEdge = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSwitchSnapMode = New System.Windows.Forms.CheckBox()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.TextBoxTypeOfSteel = New System.Windows.Forms.TextBox()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.CheckBoxTrimEnd2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxTrimEnd1 = New System.Windows.Forms.CheckBox()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.ComboBoxSnapMode = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBoxModality = New System.Windows.Forms.ComboBox()
        Me.CheckBoxIsOverruling = New System.Windows.Forms.CheckBox()
        Me.TabPageLayers = New System.Windows.Forms.TabPage()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.CheckBoxDifferentiateColors = New System.Windows.Forms.CheckBox()
        Me.DataGridViewLayers = New System.Windows.Forms.DataGridView()
        Me.TabPageScaleList = New System.Windows.Forms.TabPage()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.ButtonScaleSetCurrent = New System.Windows.Forms.Button()
        Me.ButtonScaleDelete = New System.Windows.Forms.Button()
        Me.ButtonScaleAdd = New System.Windows.Forms.Button()
        Me.ListBoxScaleList = New System.Windows.Forms.ListBox()
        Me.TabPageDigits = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxInchFractions = New System.Windows.Forms.ComboBox()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.ComboBoxRangeFraction = New System.Windows.Forms.ComboBox()
        Me.ComboBoxRebarDimensionFraction = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSpacingFraction = New System.Windows.Forms.ComboBox()
        Me.ComboBoxRebarLengthFraction = New System.Windows.Forms.ComboBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxRangeDigits = New System.Windows.Forms.ComboBox()
        Me.ComboBoxRebarDimensionDigits = New System.Windows.Forms.ComboBox()
        Me.ComboBoxSpacingDigits = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ComboBoxRebarTotalLengthDigits = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ComboBoxSingleRebarMassDigits = New System.Windows.Forms.ComboBox()
        Me.ComboBoxRebarDiameterDigits = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabPageUnits = New System.Windows.Forms.TabPage()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.ComboBox_ConcreteCover_units = New System.Windows.Forms.ComboBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.CheckBoxDisplayImperialRange = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayImperialSpacing = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayImperialTotalLength = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDisplayImperialLocalDimensions = New System.Windows.Forms.CheckBox()
        Me.CheckBoxUseImperialBarSizes = New System.Windows.Forms.CheckBox()
        Me.ComboBoxRangeUnits = New System.Windows.Forms.ComboBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ComboBoxSpacingUnits = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ComboBoxUnitsOfMass = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ComboBoxRebarTotalLengthUnit = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ComboBoxRebarDiameterUnits = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBoxLocalDimensionUnits = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComboBoxlayoutUnits = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboBoxModelUnits = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageBBS.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        Me.TabPageCalls.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.TabPageMarks.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        CType(Me.InfoIcon2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        CType(Me.InfoIcon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TabPageSpiral.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.TabPageStirrups.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageDimensions.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageRebars.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPageLayers.SuspendLayout()
        CType(Me.DataGridViewLayers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageScaleList.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.TabPageDigits.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPageUnits.SuspendLayout()
        Me.GroupBox18.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonDefault
        '
        Me.ButtonDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonDefault.Location = New System.Drawing.Point(10, 500)
        Me.ButtonDefault.Margin = New System.Windows.Forms.Padding(1)
        Me.ButtonDefault.Name = "ButtonDefault"
        Me.ButtonDefault.Size = New System.Drawing.Size(100, 23)
        Me.ButtonDefault.TabIndex = 6
        Me.ButtonDefault.Text = "Restore Defaults"
        Me.ButtonDefault.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(441, 500)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 1
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(521, 500)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ComboBoxDefaultType
        '
        Me.ComboBoxDefaultType.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxDefaultType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDefaultType.FormattingEnabled = True
        Me.ComboBoxDefaultType.Items.AddRange(New Object() {"Metric", "Imperial"})
        Me.ComboBoxDefaultType.Location = New System.Drawing.Point(114, 500)
        Me.ComboBoxDefaultType.Name = "ComboBoxDefaultType"
        Me.ComboBoxDefaultType.Size = New System.Drawing.Size(114, 21)
        Me.ComboBoxDefaultType.TabIndex = 7
        '
        'LabelVersion
        '
        Me.LabelVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(267, 497)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(120, 26)
        Me.LabelVersion.TabIndex = 8
        Me.LabelVersion.Text = "AutoRebar 20XX (0.0.0)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "© Jane Doe 20XX"
        '
        'TabPageBBS
        '
        Me.TabPageBBS.Controls.Add(Me.DictionaryControl1)
        Me.TabPageBBS.Controls.Add(Me.BbsFormatter1)
        Me.TabPageBBS.Controls.Add(Me.GroupBox17)
        Me.TabPageBBS.Controls.Add(Me.GroupBox16)
        Me.TabPageBBS.Controls.Add(Me.Label56)
        Me.TabPageBBS.Controls.Add(Me.ButtonFont)
        Me.TabPageBBS.Location = New System.Drawing.Point(4, 22)
        Me.TabPageBBS.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageBBS.Name = "TabPageBBS"
        Me.TabPageBBS.Size = New System.Drawing.Size(588, 461)
        Me.TabPageBBS.TabIndex = 9
        Me.TabPageBBS.Text = "BBS"
        Me.TabPageBBS.UseVisualStyleBackColor = True
        '
        'DictionaryControl1
        '
        Me.DictionaryControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DictionaryControl1.Location = New System.Drawing.Point(310, 191)
        Me.DictionaryControl1.Name = "DictionaryControl1"
        Me.DictionaryControl1.Size = New System.Drawing.Size(262, 250)
        Me.DictionaryControl1.TabIndex = 9
        '
        'BbsFormatter1
        '
        Me.BbsFormatter1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BbsFormatter1.Location = New System.Drawing.Point(14, 191)
        Me.BbsFormatter1.Name = "BbsFormatter1"
        Me.BbsFormatter1.Size = New System.Drawing.Size(278, 250)
        Me.BbsFormatter1.TabIndex = 8
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.LabelCellGapUnits)
        Me.GroupBox17.Controls.Add(Me.TextBoxCellGap_pa)
        Me.GroupBox17.Controls.Add(Me.Label61)
        Me.GroupBox17.Controls.Add(Me.Label59)
        Me.GroupBox17.Controls.Add(Me.TextBoxBbsScale)
        Me.GroupBox17.Controls.Add(Me.Label57)
        Me.GroupBox17.Location = New System.Drawing.Point(14, 56)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(278, 120)
        Me.GroupBox17.TabIndex = 7
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Bar Bending Schedule (BBS)"
        '
        'LabelCellGapUnits
        '
        Me.LabelCellGapUnits.AutoSize = True
        Me.LabelCellGapUnits.Location = New System.Drawing.Point(235, 80)
        Me.LabelCellGapUnits.Name = "LabelCellGapUnits"
        Me.LabelCellGapUnits.Size = New System.Drawing.Size(19, 13)
        Me.LabelCellGapUnits.TabIndex = 5
        Me.LabelCellGapUnits.Text = "pa"
        '
        'TextBoxCellGap_pa
        '
        Me.TextBoxCellGap_pa.Location = New System.Drawing.Point(189, 77)
        Me.TextBoxCellGap_pa.Name = "TextBoxCellGap_pa"
        Me.TextBoxCellGap_pa.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxCellGap_pa.TabIndex = 4
        Me.TextBoxCellGap_pa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label61
        '
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(10, 80)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(171, 13)
        Me.Label61.TabIndex = 3
        Me.Label61.Text = "Cell content-to-frame minimum gap:"
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(129, 33)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(138, 26)
        Me.Label59.TabIndex = 2
        Me.Label59.Text = "Determines the size of" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the BBS in the model space"
        '
        'TextBoxBbsScale
        '
        Me.TextBoxBbsScale.Location = New System.Drawing.Point(82, 37)
        Me.TextBoxBbsScale.Name = "TextBoxBbsScale"
        Me.TextBoxBbsScale.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxBbsScale.TabIndex = 1
        Me.TextBoxBbsScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(10, 40)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(68, 13)
        Me.Label57.TabIndex = 0
        Me.Label57.Text = "BBS scale 1:"
        '
        'GroupBox16
        '
        Me.GroupBox16.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox16.Controls.Add(Me.LabelBarShapeDimensionsTextHeightUnits)
        Me.GroupBox16.Controls.Add(Me.TextBoxBarShapeDimensionsTextHeight_pa)
        Me.GroupBox16.Controls.Add(Me.Label60)
        Me.GroupBox16.Controls.Add(Me.LabelBarShapeMaxHeightUnits)
        Me.GroupBox16.Controls.Add(Me.TextBoxBarShapeMaxHeight_pa)
        Me.GroupBox16.Controls.Add(Me.Label58)
        Me.GroupBox16.Controls.Add(Me.LabelBarShapeMaxWidthUnits)
        Me.GroupBox16.Controls.Add(Me.TextBoxBarShapeMaxWidth_pa)
        Me.GroupBox16.Controls.Add(Me.LabelMiniature_MaxWidth)
        Me.GroupBox16.Location = New System.Drawing.Point(310, 56)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(262, 120)
        Me.GroupBox16.TabIndex = 6
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Bar shapes (Layout units)"
        '
        'LabelBarShapeDimensionsTextHeightUnits
        '
        Me.LabelBarShapeDimensionsTextHeightUnits.AutoSize = True
        Me.LabelBarShapeDimensionsTextHeightUnits.Location = New System.Drawing.Point(226, 88)
        Me.LabelBarShapeDimensionsTextHeightUnits.Name = "LabelBarShapeDimensionsTextHeightUnits"
        Me.LabelBarShapeDimensionsTextHeightUnits.Size = New System.Drawing.Size(19, 13)
        Me.LabelBarShapeDimensionsTextHeightUnits.TabIndex = 8
        Me.LabelBarShapeDimensionsTextHeightUnits.Text = "pa"
        '
        'TextBoxBarShapeDimensionsTextHeight_pa
        '
        Me.TextBoxBarShapeDimensionsTextHeight_pa.Location = New System.Drawing.Point(180, 85)
        Me.TextBoxBarShapeDimensionsTextHeight_pa.Name = "TextBoxBarShapeDimensionsTextHeight_pa"
        Me.TextBoxBarShapeDimensionsTextHeight_pa.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxBarShapeDimensionsTextHeight_pa.TabIndex = 7
        Me.TextBoxBarShapeDimensionsTextHeight_pa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(13, 88)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(160, 13)
        Me.Label60.TabIndex = 6
        Me.Label60.Text = "Bar shape dimension text height:"
        '
        'LabelBarShapeMaxHeightUnits
        '
        Me.LabelBarShapeMaxHeightUnits.AutoSize = True
        Me.LabelBarShapeMaxHeightUnits.Location = New System.Drawing.Point(173, 58)
        Me.LabelBarShapeMaxHeightUnits.Name = "LabelBarShapeMaxHeightUnits"
        Me.LabelBarShapeMaxHeightUnits.Size = New System.Drawing.Size(19, 13)
        Me.LabelBarShapeMaxHeightUnits.TabIndex = 5
        Me.LabelBarShapeMaxHeightUnits.Text = "pa"
        '
        'TextBoxBarShapeMaxHeight_pa
        '
        Me.TextBoxBarShapeMaxHeight_pa.Location = New System.Drawing.Point(127, 55)
        Me.TextBoxBarShapeMaxHeight_pa.Name = "TextBoxBarShapeMaxHeight_pa"
        Me.TextBoxBarShapeMaxHeight_pa.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxBarShapeMaxHeight_pa.TabIndex = 4
        Me.TextBoxBarShapeMaxHeight_pa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(13, 58)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(112, 13)
        Me.Label58.TabIndex = 3
        Me.Label58.Text = "Bar shape max height:"
        '
        'LabelBarShapeMaxWidthUnits
        '
        Me.LabelBarShapeMaxWidthUnits.AutoSize = True
        Me.LabelBarShapeMaxWidthUnits.Location = New System.Drawing.Point(173, 28)
        Me.LabelBarShapeMaxWidthUnits.Name = "LabelBarShapeMaxWidthUnits"
        Me.LabelBarShapeMaxWidthUnits.Size = New System.Drawing.Size(19, 13)
        Me.LabelBarShapeMaxWidthUnits.TabIndex = 2
        Me.LabelBarShapeMaxWidthUnits.Text = "pa"
        '
        'TextBoxBarShapeMaxWidth_pa
        '
        Me.TextBoxBarShapeMaxWidth_pa.Location = New System.Drawing.Point(127, 25)
        Me.TextBoxBarShapeMaxWidth_pa.Name = "TextBoxBarShapeMaxWidth_pa"
        Me.TextBoxBarShapeMaxWidth_pa.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxBarShapeMaxWidth_pa.TabIndex = 1
        Me.TextBoxBarShapeMaxWidth_pa.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'LabelMiniature_MaxWidth
        '
        Me.LabelMiniature_MaxWidth.AutoSize = True
        Me.LabelMiniature_MaxWidth.Location = New System.Drawing.Point(13, 28)
        Me.LabelMiniature_MaxWidth.Name = "LabelMiniature_MaxWidth"
        Me.LabelMiniature_MaxWidth.Size = New System.Drawing.Size(108, 13)
        Me.LabelMiniature_MaxWidth.TabIndex = 0
        Me.LabelMiniature_MaxWidth.Text = "Bar shape max width:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label56
        '
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(93, 22)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(370, 13)
        Me.Label56.TabIndex = 5
        Me.Label56.Text = "Set the standard text style for AutoRebar objects and Bar Bending Schedules"
        '
        'ButtonFont
        '
        Me.ButtonFont.Location = New System.Drawing.Point(14, 17)
        Me.ButtonFont.Margin = New System.Windows.Forms.Padding(1)
        Me.ButtonFont.Name = "ButtonFont"
        Me.ButtonFont.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFont.TabIndex = 4
        Me.ButtonFont.Text = "Font"
        Me.ButtonFont.UseVisualStyleBackColor = True
        '
        'TabPageCalls
        '
        Me.TabPageCalls.Controls.Add(Me.GroupBox6)
        Me.TabPageCalls.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCalls.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageCalls.Name = "TabPageCalls"
        Me.TabPageCalls.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageCalls.Size = New System.Drawing.Size(588, 461)
        Me.TabPageCalls.TabIndex = 8
        Me.TabPageCalls.Text = "Callouts"
        Me.TabPageCalls.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallNote)
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallTypeOfSteel)
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallSpacing)
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallBD)
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallDia)
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallRange)
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallN)
        Me.GroupBox6.Controls.Add(Me.CheckBoxCallLength)
        Me.GroupBox6.Location = New System.Drawing.Point(22, 19)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox6.Size = New System.Drawing.Size(284, 130)
        Me.GroupBox6.TabIndex = 16
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Display options for newly created Callouts"
        '
        'CheckBoxCallNote
        '
        Me.CheckBoxCallNote.AutoSize = True
        Me.CheckBoxCallNote.Location = New System.Drawing.Point(144, 94)
        Me.CheckBoxCallNote.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallNote.Name = "CheckBoxCallNote"
        Me.CheckBoxCallNote.Size = New System.Drawing.Size(86, 17)
        Me.CheckBoxCallNote.TabIndex = 45
        Me.CheckBoxCallNote.Text = "Display Note"
        Me.CheckBoxCallNote.UseVisualStyleBackColor = True
        '
        'CheckBoxCallTypeOfSteel
        '
        Me.CheckBoxCallTypeOfSteel.AutoSize = True
        Me.CheckBoxCallTypeOfSteel.Location = New System.Drawing.Point(13, 94)
        Me.CheckBoxCallTypeOfSteel.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallTypeOfSteel.Name = "CheckBoxCallTypeOfSteel"
        Me.CheckBoxCallTypeOfSteel.Size = New System.Drawing.Size(120, 17)
        Me.CheckBoxCallTypeOfSteel.TabIndex = 44
        Me.CheckBoxCallTypeOfSteel.Text = "Display type of steel"
        Me.CheckBoxCallTypeOfSteel.UseVisualStyleBackColor = True
        '
        'CheckBoxCallSpacing
        '
        Me.CheckBoxCallSpacing.AutoSize = True
        Me.CheckBoxCallSpacing.Location = New System.Drawing.Point(13, 73)
        Me.CheckBoxCallSpacing.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallSpacing.Name = "CheckBoxCallSpacing"
        Me.CheckBoxCallSpacing.Size = New System.Drawing.Size(102, 17)
        Me.CheckBoxCallSpacing.TabIndex = 43
        Me.CheckBoxCallSpacing.Text = "Display Spacing"
        Me.CheckBoxCallSpacing.UseVisualStyleBackColor = True
        '
        'CheckBoxCallBD
        '
        Me.CheckBoxCallBD.AutoSize = True
        Me.CheckBoxCallBD.Location = New System.Drawing.Point(13, 31)
        Me.CheckBoxCallBD.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallBD.Name = "CheckBoxCallBD"
        Me.CheckBoxCallBD.Size = New System.Drawing.Size(122, 17)
        Me.CheckBoxCallBD.TabIndex = 41
        Me.CheckBoxCallBD.Text = "Display Bundle Data"
        Me.CheckBoxCallBD.UseVisualStyleBackColor = True
        '
        'CheckBoxCallDia
        '
        Me.CheckBoxCallDia.AutoSize = True
        Me.CheckBoxCallDia.Location = New System.Drawing.Point(13, 52)
        Me.CheckBoxCallDia.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallDia.Name = "CheckBoxCallDia"
        Me.CheckBoxCallDia.Size = New System.Drawing.Size(105, 17)
        Me.CheckBoxCallDia.TabIndex = 42
        Me.CheckBoxCallDia.Text = "Display Diameter"
        Me.CheckBoxCallDia.UseVisualStyleBackColor = True
        '
        'CheckBoxCallRange
        '
        Me.CheckBoxCallRange.AutoSize = True
        Me.CheckBoxCallRange.Location = New System.Drawing.Point(144, 73)
        Me.CheckBoxCallRange.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallRange.Name = "CheckBoxCallRange"
        Me.CheckBoxCallRange.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxCallRange.TabIndex = 40
        Me.CheckBoxCallRange.Text = "Display Range"
        Me.CheckBoxCallRange.UseVisualStyleBackColor = True
        '
        'CheckBoxCallN
        '
        Me.CheckBoxCallN.AutoSize = True
        Me.CheckBoxCallN.Location = New System.Drawing.Point(144, 31)
        Me.CheckBoxCallN.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallN.Name = "CheckBoxCallN"
        Me.CheckBoxCallN.Size = New System.Drawing.Size(127, 17)
        Me.CheckBoxCallN.TabIndex = 38
        Me.CheckBoxCallN.Text = "Display Total Number"
        Me.CheckBoxCallN.UseVisualStyleBackColor = True
        '
        'CheckBoxCallLength
        '
        Me.CheckBoxCallLength.AutoSize = True
        Me.CheckBoxCallLength.Location = New System.Drawing.Point(144, 52)
        Me.CheckBoxCallLength.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxCallLength.Name = "CheckBoxCallLength"
        Me.CheckBoxCallLength.Size = New System.Drawing.Size(123, 17)
        Me.CheckBoxCallLength.TabIndex = 39
        Me.CheckBoxCallLength.Text = "Display Total Length"
        Me.CheckBoxCallLength.UseVisualStyleBackColor = True
        '
        'TabPageMarks
        '
        Me.TabPageMarks.Controls.Add(Me.CheckBoxRenumberMarks)
        Me.TabPageMarks.Controls.Add(Me.GroupBox12)
        Me.TabPageMarks.Controls.Add(Me.GroupBox10)
        Me.TabPageMarks.Controls.Add(Me.GroupBox2)
        Me.TabPageMarks.Controls.Add(Me.MarkFormatter1)
        Me.TabPageMarks.Location = New System.Drawing.Point(4, 22)
        Me.TabPageMarks.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageMarks.Name = "TabPageMarks"
        Me.TabPageMarks.Size = New System.Drawing.Size(588, 461)
        Me.TabPageMarks.TabIndex = 6
        Me.TabPageMarks.Text = "Marks"
        Me.TabPageMarks.UseVisualStyleBackColor = True
        '
        'CheckBoxRenumberMarks
        '
        Me.CheckBoxRenumberMarks.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxRenumberMarks.AutoSize = True
        Me.CheckBoxRenumberMarks.Location = New System.Drawing.Point(8, 431)
        Me.CheckBoxRenumberMarks.Name = "CheckBoxRenumberMarks"
        Me.CheckBoxRenumberMarks.Size = New System.Drawing.Size(543, 17)
        Me.CheckBoxRenumberMarks.TabIndex = 73
        Me.CheckBoxRenumberMarks.Text = "Automatically reassign mark numbers when Marks and linked Rebars are copied withi" & _
    "n the same selection set."
        Me.CheckBoxRenumberMarks.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox12.Controls.Add(Me.InfoIcon2)
        Me.GroupBox12.Controls.Add(Me.RadioButtonSumOfRebarDimensions)
        Me.GroupBox12.Controls.Add(Me.RadioButtonActualRebarLength)
        Me.GroupBox12.Controls.Add(Me.Label42)
        Me.GroupBox12.Location = New System.Drawing.Point(8, 327)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(248, 89)
        Me.GroupBox12.TabIndex = 71
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Rebar length (document wide)"
        '
        'InfoIcon2
        '
        Me.InfoIcon2.ErrorImage = Nothing
        Me.InfoIcon2.Image = CType(resources.GetObject("InfoIcon2.Image"), System.Drawing.Image)
        Me.InfoIcon2.Location = New System.Drawing.Point(211, 14)
        Me.InfoIcon2.Name = "InfoIcon2"
        Me.InfoIcon2.Size = New System.Drawing.Size(20, 20)
        Me.InfoIcon2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.InfoIcon2.TabIndex = 82
        Me.InfoIcon2.TabStop = False
        '
        'RadioButtonSumOfRebarDimensions
        '
        Me.RadioButtonSumOfRebarDimensions.AutoSize = True
        Me.RadioButtonSumOfRebarDimensions.Location = New System.Drawing.Point(20, 67)
        Me.RadioButtonSumOfRebarDimensions.Name = "RadioButtonSumOfRebarDimensions"
        Me.RadioButtonSumOfRebarDimensions.Size = New System.Drawing.Size(179, 17)
        Me.RadioButtonSumOfRebarDimensions.TabIndex = 2
        Me.RadioButtonSumOfRebarDimensions.TabStop = True
        Me.RadioButtonSumOfRebarDimensions.Text = "the sum of the Rebar dimensions"
        Me.RadioButtonSumOfRebarDimensions.UseVisualStyleBackColor = True
        '
        'RadioButtonActualRebarLength
        '
        Me.RadioButtonActualRebarLength.AutoSize = True
        Me.RadioButtonActualRebarLength.Location = New System.Drawing.Point(20, 44)
        Me.RadioButtonActualRebarLength.Name = "RadioButtonActualRebarLength"
        Me.RadioButtonActualRebarLength.Size = New System.Drawing.Size(217, 17)
        Me.RadioButtonActualRebarLength.TabIndex = 1
        Me.RadioButtonActualRebarLength.TabStop = True
        Me.RadioButtonActualRebarLength.Text = "the actual Rebar length (Recommended)"
        Me.RadioButtonActualRebarLength.UseVisualStyleBackColor = True
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(6, 26)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(150, 13)
        Me.Label42.TabIndex = 0
        Me.Label42.Text = "Calculate the Rebar length as:"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label71)
        Me.GroupBox10.Controls.Add(Me.TextBoxVariableSymbol)
        Me.GroupBox10.Controls.Add(Me.TextBoxRangeSymbol)
        Me.GroupBox10.Controls.Add(Me.Label68)
        Me.GroupBox10.Controls.Add(Me.InfoIcon1)
        Me.GroupBox10.Controls.Add(Me.TextBoxSeparator)
        Me.GroupBox10.Controls.Add(Me.Label66)
        Me.GroupBox10.Controls.Add(Me.TextBoxRebarLengthSymbol)
        Me.GroupBox10.Controls.Add(Me.Label65)
        Me.GroupBox10.Controls.Add(Me.TextBoxTotalNumberSymbol)
        Me.GroupBox10.Controls.Add(Me.Label64)
        Me.GroupBox10.Controls.Add(Me.TextBoxMarkNumberSymbol)
        Me.GroupBox10.Controls.Add(Me.Label63)
        Me.GroupBox10.Controls.Add(Me.ComboBoxBubbleStyle)
        Me.GroupBox10.Controls.Add(Me.Label62)
        Me.GroupBox10.Controls.Add(Me.TextBoxSpacingSymbol)
        Me.GroupBox10.Controls.Add(Me.TextBoxDiameterSymbol)
        Me.GroupBox10.Controls.Add(Me.Label33)
        Me.GroupBox10.Controls.Add(Me.Label32)
        Me.GroupBox10.Controls.Add(Me.LabelMarksPaperTextHeightUnits)
        Me.GroupBox10.Controls.Add(Me.TextBoxMarkPaperTextHeight)
        Me.GroupBox10.Controls.Add(Me.Label19)
        Me.GroupBox10.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(248, 300)
        Me.GroupBox10.TabIndex = 70
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "All Marks (document wide)"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(187, 193)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(50, 13)
        Me.Label71.TabIndex = 86
        Me.Label71.Text = "(variable)"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBoxVariableSymbol
        '
        Me.TextBoxVariableSymbol.Location = New System.Drawing.Point(191, 209)
        Me.TextBoxVariableSymbol.Name = "TextBoxVariableSymbol"
        Me.TextBoxVariableSymbol.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxVariableSymbol.TabIndex = 85
        Me.TextBoxVariableSymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxRangeSymbol
        '
        Me.TextBoxRangeSymbol.Location = New System.Drawing.Point(143, 240)
        Me.TextBoxRangeSymbol.Name = "TextBoxRangeSymbol"
        Me.TextBoxRangeSymbol.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxRangeSymbol.TabIndex = 83
        Me.TextBoxRangeSymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(10, 243)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(94, 13)
        Me.Label68.TabIndex = 82
        Me.Label68.Text = "Symbol for Range:"
        '
        'InfoIcon1
        '
        Me.InfoIcon1.ErrorImage = Nothing
        Me.InfoIcon1.Image = CType(resources.GetObject("InfoIcon1.Image"), System.Drawing.Image)
        Me.InfoIcon1.Location = New System.Drawing.Point(175, 118)
        Me.InfoIcon1.Name = "InfoIcon1"
        Me.InfoIcon1.Size = New System.Drawing.Size(20, 20)
        Me.InfoIcon1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.InfoIcon1.TabIndex = 81
        Me.InfoIcon1.TabStop = False
        '
        'TextBoxSeparator
        '
        Me.TextBoxSeparator.Location = New System.Drawing.Point(74, 268)
        Me.TextBoxSeparator.Name = "TextBoxSeparator"
        Me.TextBoxSeparator.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxSeparator.TabIndex = 80
        Me.TextBoxSeparator.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(10, 271)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(56, 13)
        Me.Label66.TabIndex = 79
        Me.Label66.Text = "Separator:"
        '
        'TextBoxRebarLengthSymbol
        '
        Me.TextBoxRebarLengthSymbol.Location = New System.Drawing.Point(143, 209)
        Me.TextBoxRebarLengthSymbol.Name = "TextBoxRebarLengthSymbol"
        Me.TextBoxRebarLengthSymbol.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxRebarLengthSymbol.TabIndex = 78
        Me.TextBoxRebarLengthSymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(10, 212)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(127, 13)
        Me.Label65.TabIndex = 77
        Me.Label65.Text = "Symbol for Rebar Length:"
        '
        'TextBoxTotalNumberSymbol
        '
        Me.TextBoxTotalNumberSymbol.Location = New System.Drawing.Point(143, 180)
        Me.TextBoxTotalNumberSymbol.Name = "TextBoxTotalNumberSymbol"
        Me.TextBoxTotalNumberSymbol.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxTotalNumberSymbol.TabIndex = 76
        Me.TextBoxTotalNumberSymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(10, 183)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(126, 13)
        Me.Label64.TabIndex = 75
        Me.Label64.Text = "Symbol for Total Number:"
        '
        'TextBoxMarkNumberSymbol
        '
        Me.TextBoxMarkNumberSymbol.Location = New System.Drawing.Point(145, 84)
        Me.TextBoxMarkNumberSymbol.Name = "TextBoxMarkNumberSymbol"
        Me.TextBoxMarkNumberSymbol.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxMarkNumberSymbol.TabIndex = 74
        Me.TextBoxMarkNumberSymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(10, 87)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(126, 13)
        Me.Label63.TabIndex = 73
        Me.Label63.Text = "Symbol for Mark Number:"
        '
        'ComboBoxBubbleStyle
        '
        Me.ComboBoxBubbleStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBubbleStyle.FormattingEnabled = True
        Me.ComboBoxBubbleStyle.Items.AddRange(New Object() {"None", "Squared", "Hexagonal", "Octagonal", "Rounded"})
        Me.ComboBoxBubbleStyle.Location = New System.Drawing.Point(84, 54)
        Me.ComboBoxBubbleStyle.Name = "ComboBoxBubbleStyle"
        Me.ComboBoxBubbleStyle.Size = New System.Drawing.Size(121, 21)
        Me.ComboBoxBubbleStyle.TabIndex = 72
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(10, 57)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(67, 13)
        Me.Label62.TabIndex = 71
        Me.Label62.Text = "Bubble style:"
        '
        'TextBoxSpacingSymbol
        '
        Me.TextBoxSpacingSymbol.Location = New System.Drawing.Point(123, 149)
        Me.TextBoxSpacingSymbol.Name = "TextBoxSpacingSymbol"
        Me.TextBoxSpacingSymbol.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxSpacingSymbol.TabIndex = 70
        Me.TextBoxSpacingSymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxDiameterSymbol
        '
        Me.TextBoxDiameterSymbol.Location = New System.Drawing.Point(123, 118)
        Me.TextBoxDiameterSymbol.Name = "TextBoxDiameterSymbol"
        Me.TextBoxDiameterSymbol.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxDiameterSymbol.TabIndex = 69
        Me.TextBoxDiameterSymbol.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(10, 152)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(101, 13)
        Me.Label33.TabIndex = 68
        Me.Label33.Text = "Symbol for Spacing:"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(10, 121)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(104, 13)
        Me.Label32.TabIndex = 67
        Me.Label32.Text = "Symbol for Diameter:"
        '
        'LabelMarksPaperTextHeightUnits
        '
        Me.LabelMarksPaperTextHeightUnits.AutoSize = True
        Me.LabelMarksPaperTextHeightUnits.Location = New System.Drawing.Point(209, 28)
        Me.LabelMarksPaperTextHeightUnits.Name = "LabelMarksPaperTextHeightUnits"
        Me.LabelMarksPaperTextHeightUnits.Size = New System.Drawing.Size(24, 13)
        Me.LabelMarksPaperTextHeightUnits.TabIndex = 66
        Me.LabelMarksPaperTextHeightUnits.Text = "unit"
        '
        'TextBoxMarkPaperTextHeight
        '
        Me.TextBoxMarkPaperTextHeight.Location = New System.Drawing.Point(165, 25)
        Me.TextBoxMarkPaperTextHeight.Margin = New System.Windows.Forms.Padding(1)
        Me.TextBoxMarkPaperTextHeight.Name = "TextBoxMarkPaperTextHeight"
        Me.TextBoxMarkPaperTextHeight.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxMarkPaperTextHeight.TabIndex = 65
        Me.TextBoxMarkPaperTextHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(10, 28)
        Me.Label19.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(153, 13)
        Me.Label19.TabIndex = 64
        Me.Label19.Text = "Marks text height (layout units):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayNote)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayTypeOfSteel)
        Me.GroupBox2.Controls.Add(Me.Label67)
        Me.GroupBox2.Controls.Add(Me.Label34)
        Me.GroupBox2.Controls.Add(Me.TextBoxMarkTag)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayS)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayGD)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayDia)
        Me.GroupBox2.Controls.Add(Me.TextBoxStartingMark)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayE)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayN)
        Me.GroupBox2.Controls.Add(Me.CheckBoxDisplayL)
        Me.GroupBox2.Location = New System.Drawing.Point(270, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(296, 145)
        Me.GroupBox2.TabIndex = 69
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "New Marks (editable per Mark)"
        '
        'CheckBoxDisplayNote
        '
        Me.CheckBoxDisplayNote.AutoSize = True
        Me.CheckBoxDisplayNote.Location = New System.Drawing.Point(153, 116)
        Me.CheckBoxDisplayNote.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayNote.Name = "CheckBoxDisplayNote"
        Me.CheckBoxDisplayNote.Size = New System.Drawing.Size(86, 17)
        Me.CheckBoxDisplayNote.TabIndex = 37
        Me.CheckBoxDisplayNote.Text = "Display Note"
        Me.CheckBoxDisplayNote.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayTypeOfSteel
        '
        Me.CheckBoxDisplayTypeOfSteel.AutoSize = True
        Me.CheckBoxDisplayTypeOfSteel.Location = New System.Drawing.Point(22, 116)
        Me.CheckBoxDisplayTypeOfSteel.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayTypeOfSteel.Name = "CheckBoxDisplayTypeOfSteel"
        Me.CheckBoxDisplayTypeOfSteel.Size = New System.Drawing.Size(120, 17)
        Me.CheckBoxDisplayTypeOfSteel.TabIndex = 36
        Me.CheckBoxDisplayTypeOfSteel.Text = "Display type of steel"
        Me.CheckBoxDisplayTypeOfSteel.UseVisualStyleBackColor = True
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(220, 10)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(29, 13)
        Me.Label67.TabIndex = 35
        Me.Label67.Text = "Num"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(166, 10)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(26, 13)
        Me.Label34.TabIndex = 34
        Me.Label34.Text = "Tag"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBoxMarkTag
        '
        Me.TextBoxMarkTag.Location = New System.Drawing.Point(153, 25)
        Me.TextBoxMarkTag.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxMarkTag.Name = "TextBoxMarkTag"
        Me.TextBoxMarkTag.Size = New System.Drawing.Size(55, 20)
        Me.TextBoxMarkTag.TabIndex = 33
        Me.TextBoxMarkTag.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBoxDisplayS
        '
        Me.CheckBoxDisplayS.AutoSize = True
        Me.CheckBoxDisplayS.Location = New System.Drawing.Point(22, 95)
        Me.CheckBoxDisplayS.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayS.Name = "CheckBoxDisplayS"
        Me.CheckBoxDisplayS.Size = New System.Drawing.Size(102, 17)
        Me.CheckBoxDisplayS.TabIndex = 32
        Me.CheckBoxDisplayS.Text = "Display Spacing"
        Me.CheckBoxDisplayS.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayGD
        '
        Me.CheckBoxDisplayGD.AutoSize = True
        Me.CheckBoxDisplayGD.Location = New System.Drawing.Point(22, 53)
        Me.CheckBoxDisplayGD.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayGD.Name = "CheckBoxDisplayGD"
        Me.CheckBoxDisplayGD.Size = New System.Drawing.Size(122, 17)
        Me.CheckBoxDisplayGD.TabIndex = 30
        Me.CheckBoxDisplayGD.Text = "Display Bundle Data"
        Me.CheckBoxDisplayGD.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayDia
        '
        Me.CheckBoxDisplayDia.AutoSize = True
        Me.CheckBoxDisplayDia.Location = New System.Drawing.Point(22, 74)
        Me.CheckBoxDisplayDia.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayDia.Name = "CheckBoxDisplayDia"
        Me.CheckBoxDisplayDia.Size = New System.Drawing.Size(105, 17)
        Me.CheckBoxDisplayDia.TabIndex = 31
        Me.CheckBoxDisplayDia.Text = "Display Diameter"
        Me.CheckBoxDisplayDia.UseVisualStyleBackColor = True
        '
        'TextBoxStartingMark
        '
        Me.TextBoxStartingMark.Location = New System.Drawing.Point(212, 25)
        Me.TextBoxStartingMark.Margin = New System.Windows.Forms.Padding(2)
        Me.TextBoxStartingMark.Name = "TextBoxStartingMark"
        Me.TextBoxStartingMark.Size = New System.Drawing.Size(44, 20)
        Me.TextBoxStartingMark.TabIndex = 29
        Me.TextBoxStartingMark.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(19, 28)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(129, 13)
        Me.Label20.TabIndex = 28
        Me.Label20.Text = "New Bar Marks start from:"
        '
        'CheckBoxDisplayE
        '
        Me.CheckBoxDisplayE.AutoSize = True
        Me.CheckBoxDisplayE.Location = New System.Drawing.Point(153, 95)
        Me.CheckBoxDisplayE.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayE.Name = "CheckBoxDisplayE"
        Me.CheckBoxDisplayE.Size = New System.Drawing.Size(95, 17)
        Me.CheckBoxDisplayE.TabIndex = 27
        Me.CheckBoxDisplayE.Text = "Display Range"
        Me.CheckBoxDisplayE.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayN
        '
        Me.CheckBoxDisplayN.AutoSize = True
        Me.CheckBoxDisplayN.Location = New System.Drawing.Point(153, 53)
        Me.CheckBoxDisplayN.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayN.Name = "CheckBoxDisplayN"
        Me.CheckBoxDisplayN.Size = New System.Drawing.Size(127, 17)
        Me.CheckBoxDisplayN.TabIndex = 25
        Me.CheckBoxDisplayN.Text = "Display Total Number"
        Me.CheckBoxDisplayN.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayL
        '
        Me.CheckBoxDisplayL.AutoSize = True
        Me.CheckBoxDisplayL.Location = New System.Drawing.Point(153, 74)
        Me.CheckBoxDisplayL.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxDisplayL.Name = "CheckBoxDisplayL"
        Me.CheckBoxDisplayL.Size = New System.Drawing.Size(123, 17)
        Me.CheckBoxDisplayL.TabIndex = 26
        Me.CheckBoxDisplayL.Text = "Display Total Length"
        Me.CheckBoxDisplayL.UseVisualStyleBackColor = True
        '
        'MarkFormatter1
        '
        Me.MarkFormatter1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MarkFormatter1.Location = New System.Drawing.Point(270, 164)
        Me.MarkFormatter1.MinimumSize = New System.Drawing.Size(296, 255)
        Me.MarkFormatter1.Name = "MarkFormatter1"
        Me.MarkFormatter1.Size = New System.Drawing.Size(296, 255)
        Me.MarkFormatter1.TabIndex = 72
        '
        'TabPageSpiral
        '
        Me.TabPageSpiral.Controls.Add(Me.GroupBox15)
        Me.TabPageSpiral.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSpiral.Name = "TabPageSpiral"
        Me.TabPageSpiral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageSpiral.Size = New System.Drawing.Size(588, 461)
        Me.TabPageSpiral.TabIndex = 13
        Me.TabPageSpiral.Text = "Spirals"
        Me.TabPageSpiral.UseVisualStyleBackColor = True
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label52)
        Me.GroupBox15.Controls.Add(Me.checkBoxDrawLoop)
        Me.GroupBox15.Controls.Add(Me.textBoxExtraTurns2)
        Me.GroupBox15.Controls.Add(Me.textBoxExtraTurns1)
        Me.GroupBox15.Controls.Add(Me.Label50)
        Me.GroupBox15.Controls.Add(Me.Label51)
        Me.GroupBox15.Controls.Add(Me.textBoxSegmentation)
        Me.GroupBox15.Controls.Add(Me.labelSegmentation)
        Me.GroupBox15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox15.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(582, 455)
        Me.GroupBox15.TabIndex = 0
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Default Spiral Input"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(18, 155)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(410, 26)
        Me.Label52.TabIndex = 68
        Me.Label52.Text = "Note: Segmentation = 1 produces a simple Z-shaped spiral." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "          Larger values pro" & _
    "duce better approximations of the 2D projection of a 3D spiral."
        '
        'checkBoxDrawLoop
        '
        Me.checkBoxDrawLoop.AutoSize = True
        Me.checkBoxDrawLoop.Location = New System.Drawing.Point(21, 123)
        Me.checkBoxDrawLoop.Name = "checkBoxDrawLoop"
        Me.checkBoxDrawLoop.Size = New System.Drawing.Size(117, 17)
        Me.checkBoxDrawLoop.TabIndex = 67
        Me.checkBoxDrawLoop.Text = "Draw top view loop"
        Me.checkBoxDrawLoop.UseVisualStyleBackColor = True
        '
        'textBoxExtraTurns2
        '
        Me.textBoxExtraTurns2.Location = New System.Drawing.Point(112, 86)
        Me.textBoxExtraTurns2.Name = "textBoxExtraTurns2"
        Me.textBoxExtraTurns2.Size = New System.Drawing.Size(50, 20)
        Me.textBoxExtraTurns2.TabIndex = 66
        Me.textBoxExtraTurns2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'textBoxExtraTurns1
        '
        Me.textBoxExtraTurns1.Location = New System.Drawing.Point(112, 60)
        Me.textBoxExtraTurns1.Name = "textBoxExtraTurns1"
        Me.textBoxExtraTurns1.Size = New System.Drawing.Size(50, 20)
        Me.textBoxExtraTurns1.TabIndex = 65
        Me.textBoxExtraTurns1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(18, 88)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(90, 13)
        Me.Label50.TabIndex = 64
        Me.Label50.Text = "Extra turns end 2:"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(18, 63)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(90, 13)
        Me.Label51.TabIndex = 63
        Me.Label51.Text = "Extra turns end 1:"
        '
        'textBoxSegmentation
        '
        Me.textBoxSegmentation.Location = New System.Drawing.Point(113, 30)
        Me.textBoxSegmentation.Name = "textBoxSegmentation"
        Me.textBoxSegmentation.Size = New System.Drawing.Size(50, 20)
        Me.textBoxSegmentation.TabIndex = 62
        Me.textBoxSegmentation.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'labelSegmentation
        '
        Me.labelSegmentation.AutoSize = True
        Me.labelSegmentation.Location = New System.Drawing.Point(19, 33)
        Me.labelSegmentation.Name = "labelSegmentation"
        Me.labelSegmentation.Size = New System.Drawing.Size(75, 13)
        Me.labelSegmentation.TabIndex = 61
        Me.labelSegmentation.Text = "Segmentation:"
        '
        'TabPageStirrups
        '
        Me.TabPageStirrups.Controls.Add(Me.GroupBox14)
        Me.TabPageStirrups.Controls.Add(Me.GroupBox7)
        Me.TabPageStirrups.Controls.Add(Me.GroupBox11)
        Me.TabPageStirrups.Location = New System.Drawing.Point(4, 22)
        Me.TabPageStirrups.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageStirrups.Name = "TabPageStirrups"
        Me.TabPageStirrups.Size = New System.Drawing.Size(588, 461)
        Me.TabPageStirrups.TabIndex = 5
        Me.TabPageStirrups.Text = "Stirrups"
        Me.TabPageStirrups.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.PictureBox2)
        Me.GroupBox14.Controls.Add(Me.comboBoxTermination)
        Me.GroupBox14.Controls.Add(Me.Label25)
        Me.GroupBox14.Controls.Add(Me.textBoxLapLength)
        Me.GroupBox14.Controls.Add(Me.Label47)
        Me.GroupBox14.Controls.Add(Me.Label48)
        Me.GroupBox14.Location = New System.Drawing.Point(311, 12)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(260, 253)
        Me.GroupBox14.TabIndex = 9
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Circular Stirrups"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(18, 102)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(227, 131)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 10
        Me.PictureBox2.TabStop = False
        '
        'comboBoxTermination
        '
        Me.comboBoxTermination.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxTermination.FormattingEnabled = True
        Me.comboBoxTermination.Items.AddRange(New Object() {"none", "45° bend", "90° bend", "120° hook", "135° hook", "150° hook"})
        Me.comboBoxTermination.Location = New System.Drawing.Point(84, 60)
        Me.comboBoxTermination.Name = "comboBoxTermination"
        Me.comboBoxTermination.Size = New System.Drawing.Size(98, 21)
        Me.comboBoxTermination.TabIndex = 43
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(121, 32)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(61, 13)
        Me.Label25.TabIndex = 41
        Me.Label25.Text = "× diameters"
        '
        'textBoxLapLength
        '
        Me.textBoxLapLength.Location = New System.Drawing.Point(74, 29)
        Me.textBoxLapLength.Name = "textBoxLapLength"
        Me.textBoxLapLength.Size = New System.Drawing.Size(44, 20)
        Me.textBoxLapLength.TabIndex = 42
        Me.textBoxLapLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(13, 64)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(65, 13)
        Me.Label47.TabIndex = 40
        Me.Label47.Text = "Termination:"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(13, 32)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(60, 13)
        Me.Label48.TabIndex = 39
        Me.Label48.Text = "Lap length:"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.ComboBoxCrosstieHookAngle2)
        Me.GroupBox7.Controls.Add(Me.ComboBoxCrosstieHookAngle1)
        Me.GroupBox7.Controls.Add(Me.Label16)
        Me.GroupBox7.Controls.Add(Me.Label15)
        Me.GroupBox7.Location = New System.Drawing.Point(311, 271)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(260, 72)
        Me.GroupBox7.TabIndex = 8
        Me.GroupBox7.TabStop = False
        '
        'ComboBoxCrosstieHookAngle2
        '
        Me.ComboBoxCrosstieHookAngle2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCrosstieHookAngle2.FormattingEnabled = True
        Me.ComboBoxCrosstieHookAngle2.Items.AddRange(New Object() {"90°", "120°", "135°", "180°"})
        Me.ComboBoxCrosstieHookAngle2.Location = New System.Drawing.Point(127, 41)
        Me.ComboBoxCrosstieHookAngle2.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxCrosstieHookAngle2.Name = "ComboBoxCrosstieHookAngle2"
        Me.ComboBoxCrosstieHookAngle2.Size = New System.Drawing.Size(118, 21)
        Me.ComboBoxCrosstieHookAngle2.TabIndex = 9
        '
        'ComboBoxCrosstieHookAngle1
        '
        Me.ComboBoxCrosstieHookAngle1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCrosstieHookAngle1.FormattingEnabled = True
        Me.ComboBoxCrosstieHookAngle1.Items.AddRange(New Object() {"90°", "120°", "135°", "180°"})
        Me.ComboBoxCrosstieHookAngle1.Location = New System.Drawing.Point(127, 15)
        Me.ComboBoxCrosstieHookAngle1.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxCrosstieHookAngle1.Name = "ComboBoxCrosstieHookAngle1"
        Me.ComboBoxCrosstieHookAngle1.Size = New System.Drawing.Size(118, 21)
        Me.ComboBoxCrosstieHookAngle1.TabIndex = 8
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(13, 43)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(109, 13)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Crosstie hook angle 2"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(13, 16)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(109, 13)
        Me.Label15.TabIndex = 6
        Me.Label15.Text = "Crosstie hook angle 1"
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.Label14)
        Me.GroupBox11.Controls.Add(Me.Label41)
        Me.GroupBox11.Controls.Add(Me.PictureBox1)
        Me.GroupBox11.Controls.Add(Me.Label39)
        Me.GroupBox11.Controls.Add(Me.Label40)
        Me.GroupBox11.Controls.Add(Me.Label38)
        Me.GroupBox11.Controls.Add(Me.TextBoxHookMinimumTotalLength_mm)
        Me.GroupBox11.Controls.Add(Me.TextBoxHookMinimumNetLengthDiameterMultiplier)
        Me.GroupBox11.Controls.Add(Me.TextBoxHookMinimumNetLength_mm)
        Me.GroupBox11.Controls.Add(Me.Label37)
        Me.GroupBox11.Controls.Add(Me.Label36)
        Me.GroupBox11.Controls.Add(Me.Label35)
        Me.GroupBox11.Location = New System.Drawing.Point(14, 12)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(291, 331)
        Me.GroupBox11.TabIndex = 6
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Automatic dimensioning criteria for Hooks"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(139, 115)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(142, 39)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "∅: rebar diameter" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "R: axial radius of " & _
    "the bend" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "L: adopted hook length" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & ""
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(97, 58)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(47, 13)
        Me.Label41.TabIndex = 11
        Me.Label41.Text = "multiplier"
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.ErrorImage = Nothing
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = Nothing
        Me.PictureBox1.Location = New System.Drawing.Point(44, 166)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(189, 149)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(26, 122)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(100, 26)
        Me.Label39.TabIndex = 9
        Me.Label39.Text = "B = max(Bmin, n·∅)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "L = max(Lmin, B+R)"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(97, 84)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(161, 13)
        Me.Label40.TabIndex = 8
        Me.Label40.Text = "mm (minimum length of the hook)"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(97, 32)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(114, 13)
        Me.Label38.TabIndex = 6
        Me.Label38.Text = "mm (minimum B length)"
        '
        'TextBoxHookMinimumTotalLength_mm
        '
        Me.TextBoxHookMinimumTotalLength_mm.Location = New System.Drawing.Point(51, 81)
        Me.TextBoxHookMinimumTotalLength_mm.Name = "TextBoxHookMinimumTotalLength_mm"
        Me.TextBoxHookMinimumTotalLength_mm.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxHookMinimumTotalLength_mm.TabIndex = 5
        Me.TextBoxHookMinimumTotalLength_mm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxHookMinimumNetLengthDiameterMultiplier
        '
        Me.TextBoxHookMinimumNetLengthDiameterMultiplier.Location = New System.Drawing.Point(51, 55)
        Me.TextBoxHookMinimumNetLengthDiameterMultiplier.Name = "TextBoxHookMinimumNetLengthDiameterMultiplier"
        Me.TextBoxHookMinimumNetLengthDiameterMultiplier.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxHookMinimumNetLengthDiameterMultiplier.TabIndex = 4
        Me.TextBoxHookMinimumNetLengthDiameterMultiplier.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxHookMinimumNetLength_mm
        '
        Me.TextBoxHookMinimumNetLength_mm.Location = New System.Drawing.Point(51, 29)
        Me.TextBoxHookMinimumNetLength_mm.Name = "TextBoxHookMinimumNetLength_mm"
        Me.TextBoxHookMinimumNetLength_mm.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxHookMinimumNetLength_mm.TabIndex = 3
        Me.TextBoxHookMinimumNetLength_mm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(7, 84)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(38, 13)
        Me.Label37.TabIndex = 2
        Me.Label37.Text = "Lmin ="
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(24, 58)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(25, 13)
        Me.Label36.TabIndex = 1
        Me.Label36.Text = "n = "
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(6, 32)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(39, 13)
        Me.Label35.TabIndex = 0
        Me.Label35.Text = "Bmin ="
        '
        'TabPageDimensions
        '
        Me.TabPageDimensions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.TabPageDimensions.Controls.Add(Me.GroupBox5)
        Me.TabPageDimensions.Controls.Add(Me.GroupBox4)
        Me.TabPageDimensions.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDimensions.Margin = New System.Windows.Forms.Padding(2)
        Me.TabPageDimensions.Name = "TabPageDimensions"
        Me.TabPageDimensions.Padding = New System.Windows.Forms.Padding(2)
        Me.TabPageDimensions.Size = New System.Drawing.Size(588, 461)
        Me.TabPageDimensions.TabIndex = 7
        Me.TabPageDimensions.Text = "Dimensions"
        Me.TabPageDimensions.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.RadioButtonStraightPartOnly)
        Me.GroupBox5.Controls.Add(Me.RadioButtonAddProjectedLength)
        Me.GroupBox5.Controls.Add(Me.Label53)
        Me.GroupBox5.Controls.Add(Me.PictureBox3)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Location = New System.Drawing.Point(2, 174)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(584, 186)
        Me.GroupBox5.TabIndex = 31
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Arc dimensions"
        '
        'RadioButtonStraightPartOnly
        '
        Me.RadioButtonStraightPartOnly.AutoSize = True
        Me.RadioButtonStraightPartOnly.Location = New System.Drawing.Point(26, 104)
        Me.RadioButtonStraightPartOnly.Name = "RadioButtonStraightPartOnly"
        Me.RadioButtonStraightPartOnly.Size = New System.Drawing.Size(182, 17)
        Me.RadioButtonStraightPartOnly.TabIndex = 32
        Me.RadioButtonStraightPartOnly.TabStop = True
        Me.RadioButtonStraightPartOnly.Text = "the length of the straight part only"
        Me.RadioButtonStraightPartOnly.UseVisualStyleBackColor = True
        '
        'RadioButtonAddProjectedLength
        '
        Me.RadioButtonAddProjectedLength.AutoSize = True
        Me.RadioButtonAddProjectedLength.Location = New System.Drawing.Point(26, 81)
        Me.RadioButtonAddProjectedLength.Name = "RadioButtonAddProjectedLength"
        Me.RadioButtonAddProjectedLength.Size = New System.Drawing.Size(218, 17)
        Me.RadioButtonAddProjectedLength.TabIndex = 31
        Me.RadioButtonAddProjectedLength.TabStop = True
        Me.RadioButtonAddProjectedLength.Text = "the standard projected length (see figure)"
        Me.RadioButtonAddProjectedLength.UseVisualStyleBackColor = True
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(6, 37)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(290, 26)
        Me.Label53.TabIndex = 30
        Me.Label53.Text = "Where bend diameters are larger than the standard mandrel," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "di" & _
    "mensions 'a' and 'b' shall display:"
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox3.Image = My.Resources.Resources.Bending_dimensions_2_radius
        Me.PictureBox3.Location = New System.Drawing.Point(327, 19)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(252, 160)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 29
        Me.PictureBox3.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.PictureBox4)
        Me.GroupBox4.Controls.Add(Me.CheckBoxHide180)
        Me.GroupBox4.Controls.Add(Me.CheckBoxLocalDimension)
        Me.GroupBox4.Controls.Add(Me.CheckBoxHide135)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.LabelDimensionsPaterTextHeightUnits)
        Me.GroupBox4.Controls.Add(Me.TextBoxUnitarOffset)
        Me.GroupBox4.Controls.Add(Me.CheckBoxHide90)
        Me.GroupBox4.Controls.Add(Me.CheckBoxHide45)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.TextBoxDimensionsPaperTextHeight)
        Me.GroupBox4.Controls.Add(Me.CheckBoxIncludeThickness)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(584, 172)
        Me.GroupBox4.TabIndex = 30
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Rebar dimensions"
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox4.Image = My.Resources.Resources.Bending_dimensions_1
        Me.PictureBox4.Location = New System.Drawing.Point(327, 13)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(252, 150)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 30
        Me.PictureBox4.TabStop = False
        '
        'CheckBoxHide180
        '
        Me.CheckBoxHide180.AutoSize = True
        Me.CheckBoxHide180.Location = New System.Drawing.Point(247, 46)
        Me.CheckBoxHide180.Name = "CheckBoxHide180"
        Me.CheckBoxHide180.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxHide180.TabIndex = 31
        Me.CheckBoxHide180.Text = "Hide 180°"
        Me.CheckBoxHide180.UseVisualStyleBackColor = True
        '
        'CheckBoxLocalDimension
        '
        Me.CheckBoxLocalDimension.AutoSize = True
        Me.CheckBoxLocalDimension.Location = New System.Drawing.Point(9, 23)
        Me.CheckBoxLocalDimension.Margin = New System.Windows.Forms.Padding(1)
        Me.CheckBoxLocalDimension.Name = "CheckBoxLocalDimension"
        Me.CheckBoxLocalDimension.Size = New System.Drawing.Size(115, 17)
        Me.CheckBoxLocalDimension.TabIndex = 18
        Me.CheckBoxLocalDimension.Text = "Display dimensions"
        Me.CheckBoxLocalDimension.UseVisualStyleBackColor = True
        '
        'CheckBoxHide135
        '
        Me.CheckBoxHide135.AutoSize = True
        Me.CheckBoxHide135.Location = New System.Drawing.Point(170, 46)
        Me.CheckBoxHide135.Name = "CheckBoxHide135"
        Me.CheckBoxHide135.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxHide135.TabIndex = 21
        Me.CheckBoxHide135.Text = "Hide 135°"
        Me.CheckBoxHide135.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(25, 132)
        Me.Label8.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(117, 13)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Unitar offset from rebar:"
        '
        'LabelDimensionsPaterTextHeightUnits
        '
        Me.LabelDimensionsPaterTextHeightUnits.AutoSize = True
        Me.LabelDimensionsPaterTextHeightUnits.Location = New System.Drawing.Point(254, 104)
        Me.LabelDimensionsPaterTextHeightUnits.Name = "LabelDimensionsPaterTextHeightUnits"
        Me.LabelDimensionsPaterTextHeightUnits.Size = New System.Drawing.Size(24, 13)
        Me.LabelDimensionsPaterTextHeightUnits.TabIndex = 27
        Me.LabelDimensionsPaterTextHeightUnits.Text = "unit"
        '
        'TextBoxUnitarOffset
        '
        Me.TextBoxUnitarOffset.Location = New System.Drawing.Point(149, 129)
        Me.TextBoxUnitarOffset.Margin = New System.Windows.Forms.Padding(1)
        Me.TextBoxUnitarOffset.Name = "TextBoxUnitarOffset"
        Me.TextBoxUnitarOffset.Size = New System.Drawing.Size(30, 20)
        Me.TextBoxUnitarOffset.TabIndex = 24
        Me.TextBoxUnitarOffset.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBoxHide90
        '
        Me.CheckBoxHide90.AutoSize = True
        Me.CheckBoxHide90.Location = New System.Drawing.Point(100, 46)
        Me.CheckBoxHide90.Name = "CheckBoxHide90"
        Me.CheckBoxHide90.Size = New System.Drawing.Size(67, 17)
        Me.CheckBoxHide90.TabIndex = 20
        Me.CheckBoxHide90.Text = "Hide 90°"
        Me.CheckBoxHide90.UseVisualStyleBackColor = True
        '
        'CheckBoxHide45
        '
        Me.CheckBoxHide45.AutoSize = True
        Me.CheckBoxHide45.Location = New System.Drawing.Point(33, 46)
        Me.CheckBoxHide45.Name = "CheckBoxHide45"
        Me.CheckBoxHide45.Size = New System.Drawing.Size(67, 17)
        Me.CheckBoxHide45.TabIndex = 19
        Me.CheckBoxHide45.Text = "Hide 45°"
        Me.CheckBoxHide45.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(25, 104)
        Me.Label6.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(178, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Dimensions text height (layout units):"
        '
        'TextBoxDimensionsPaperTextHeight
        '
        Me.TextBoxDimensionsPaperTextHeight.Location = New System.Drawing.Point(210, 101)
        Me.TextBoxDimensionsPaperTextHeight.Margin = New System.Windows.Forms.Padding(1)
        Me.TextBoxDimensionsPaperTextHeight.Name = "TextBoxDimensionsPaperTextHeight"
        Me.TextBoxDimensionsPaperTextHeight.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxDimensionsPaperTextHeight.TabIndex = 23
        Me.TextBoxDimensionsPaperTextHeight.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CheckBoxIncludeThickness
        '
        Me.CheckBoxIncludeThickness.AutoSize = True
        Me.CheckBoxIncludeThickness.Location = New System.Drawing.Point(9, 72)
        Me.CheckBoxIncludeThickness.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoxIncludeThickness.Name = "CheckBoxIncludeThickness"
        Me.CheckBoxIncludeThickness.Size = New System.Drawing.Size(282, 17)
        Me.CheckBoxIncludeThickness.TabIndex = 26
        Me.CheckBoxIncludeThickness.Text = "Measure outside dimensions (includes rebar thickness)"
        Me.CheckBoxIncludeThickness.UseVisualStyleBackColor = True
        '
        'TabPageRebars
        '
        Me.TabPageRebars.Controls.Add(Me.GroupBox9)
        Me.TabPageRebars.Controls.Add(Me.GroupBox8)
        Me.TabPageRebars.Controls.Add(Me.GroupBox3)
        Me.TabPageRebars.Location = New System.Drawing.Point(4, 22)
        Me.TabPageRebars.Name = "TabPageRebars"
        Me.TabPageRebars.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRebars.Size = New System.Drawing.Size(588, 461)
        Me.TabPageRebars.TabIndex = 2
        Me.TabPageRebars.Text = "Rebars"
        Me.TabPageRebars.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label31)
        Me.GroupBox9.Controls.Add(Me.TextBoxDiameterLimit_mm)
        Me.GroupBox9.Controls.Add(Me.TextBoxDiameterMultiplier2)
        Me.GroupBox9.Controls.Add(Me.TextBoxDiameterMultiplier1)
        Me.GroupBox9.Controls.Add(Me.Label30)
        Me.GroupBox9.Controls.Add(Me.Label29)
        Me.GroupBox9.Controls.Add(Me.Label28)
        Me.GroupBox9.Controls.Add(Me.Label27)
        Me.GroupBox9.Controls.Add(Me.Label26)
        Me.GroupBox9.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox9.Location = New System.Drawing.Point(3, 295)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(582, 127)
        Me.GroupBox9.TabIndex = 12
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Mandrel diameter"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(90, 91)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(23, 13)
        Me.Label31.TabIndex = 8
        Me.Label31.Text = "mm"
        '
        'TextBoxDiameterLimit_mm
        '
        Me.TextBoxDiameterLimit_mm.Location = New System.Drawing.Point(44, 88)
        Me.TextBoxDiameterLimit_mm.Name = "TextBoxDiameterLimit_mm"
        Me.TextBoxDiameterLimit_mm.Size = New System.Drawing.Size(39, 20)
        Me.TextBoxDiameterLimit_mm.TabIndex = 7
        Me.TextBoxDiameterLimit_mm.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxDiameterMultiplier2
        '
        Me.TextBoxDiameterMultiplier2.Location = New System.Drawing.Point(44, 57)
        Me.TextBoxDiameterMultiplier2.Name = "TextBoxDiameterMultiplier2"
        Me.TextBoxDiameterMultiplier2.Size = New System.Drawing.Size(39, 20)
        Me.TextBoxDiameterMultiplier2.TabIndex = 6
        Me.TextBoxDiameterMultiplier2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBoxDiameterMultiplier1
        '
        Me.TextBoxDiameterMultiplier1.Location = New System.Drawing.Point(44, 31)
        Me.TextBoxDiameterMultiplier1.Name = "TextBoxDiameterMultiplier1"
        Me.TextBoxDiameterMultiplier1.Size = New System.Drawing.Size(39, 20)
        Me.TextBoxDiameterMultiplier1.TabIndex = 5
        Me.TextBoxDiameterMultiplier1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(10, 91)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(33, 13)
        Me.Label30.TabIndex = 4
        Me.Label30.Text = "∅1 ="
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(10, 60)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(28, 13)
        Me.Label29.TabIndex = 3
        Me.Label29.Text = "n2 ="
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(10, 34)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(28, 13)
        Me.Label28.TabIndex = 2
        Me.Label28.Text = "n1 ="
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.Label27.Location = New System.Drawing.Point(132, 24)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(295, 90)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "D = mandrel diameter (internal diameter of the bend)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "∅ = bar diameter" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Crit" & _
    "eria:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    D = (n1 × ∅) if (∅ ≤ ∅1)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    D = (n2 × ∅) if (∅ > ∅1)"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(42, 60)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(0, 13)
        Me.Label26.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Label49)
        Me.GroupBox8.Controls.Add(Me.ComboBox_SpacingPattern)
        Me.GroupBox8.Controls.Add(Me.Label24)
        Me.GroupBox8.Controls.Add(Me.CheckBox_FillCrosshairs)
        Me.GroupBox8.Controls.Add(Me.ComboBoxCrossHairs)
        Me.GroupBox8.Controls.Add(Me.Label23)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox8.Location = New System.Drawing.Point(3, 179)
        Me.GroupBox8.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox8.Size = New System.Drawing.Size(582, 116)
        Me.GroupBox8.TabIndex = 11
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Crosshairs"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(290, 28)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(121, 13)
        Me.Label49.TabIndex = 5
        Me.Label49.Text = "(applies to all crosshairs)"
        '
        'ComboBox_SpacingPattern
        '
        Me.ComboBox_SpacingPattern.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_SpacingPattern.FormattingEnabled = True
        Me.ComboBox_SpacingPattern.Items.AddRange(New Object() {"Exact, truncate", "Exact, fit last", "Exact, round up", "Approximate, best fit"})
        Me.ComboBox_SpacingPattern.Location = New System.Drawing.Point(100, 78)
        Me.ComboBox_SpacingPattern.Name = "ComboBox_SpacingPattern"
        Me.ComboBox_SpacingPattern.Size = New System.Drawing.Size(208, 21)
        Me.ComboBox_SpacingPattern.TabIndex = 4
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(10, 81)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(85, 13)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "Spacing pattern:"
        '
        'CheckBox_FillCrosshairs
        '
        Me.CheckBox_FillCrosshairs.AutoSize = True
        Me.CheckBox_FillCrosshairs.Location = New System.Drawing.Point(100, 54)
        Me.CheckBox_FillCrosshairs.Name = "CheckBox_FillCrosshairs"
        Me.CheckBox_FillCrosshairs.Size = New System.Drawing.Size(189, 17)
        Me.CheckBox_FillCrosshairs.TabIndex = 2
        Me.CheckBox_FillCrosshairs.Text = "Fill all Crosshairs with solid hatches"
        Me.CheckBox_FillCrosshairs.UseVisualStyleBackColor = True
        '
        'ComboBoxCrossHairs
        '
        Me.ComboBoxCrossHairs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxCrossHairs.FormattingEnabled = True
        Me.ComboBoxCrossHairs.Items.AddRange(New Object() {"none", "internal x", "external x", "internal +", "external +"})
        Me.ComboBoxCrossHairs.Location = New System.Drawing.Point(100, 25)
        Me.ComboBoxCrossHairs.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxCrossHairs.Name = "ComboBoxCrossHairs"
        Me.ComboBoxCrossHairs.Size = New System.Drawing.Size(176, 21)
        Me.ComboBoxCrossHairs.TabIndex = 1
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(10, 26)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(84, 13)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Cross hairs type:"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label55)
        Me.GroupBox3.Controls.Add(Me.CheckBoxDrawConcreteEdge)
        Me.GroupBox3.Controls.Add(Me.CheckBoxSwitchSnapMode)
        Me.GroupBox3.Controls.Add(Me.Label70)
        Me.GroupBox3.Controls.Add(Me.TextBoxTypeOfSteel)
        Me.GroupBox3.Controls.Add(Me.Label69)
        Me.GroupBox3.Controls.Add(Me.CheckBoxTrimEnd2)
        Me.GroupBox3.Controls.Add(Me.CheckBoxTrimEnd1)
        Me.GroupBox3.Controls.Add(Me.Label54)
        Me.GroupBox3.Controls.Add(Me.ComboBoxSnapMode)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.ComboBoxModality)
        Me.GroupBox3.Controls.Add(Me.CheckBoxIsOverruling)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox3.Size = New System.Drawing.Size(582, 176)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Rebars"
        '
        'Label55
        '
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(13, 143)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(117, 13)
        Me.Label55.TabIndex = 16
        Me.Label55.Text = "Offset-to-cover Rebars:"
        '
        'CheckBoxDrawConcreteEdge
        '
        Me.CheckBoxDrawConcreteEdge.AutoSize = True
        Me.CheckBoxDrawConcreteEdge.Location = New System.Drawing.Point(136, 143)
        Me.CheckBoxDrawConcreteEdge.Name = "CheckBoxDrawConcreteEdge"
        Me.CheckBoxDrawConcreteEdge.Size = New System.Drawing.Size(126, 17)
        Me.CheckBoxDrawConcreteEdge.TabIndex = 15
        Me.CheckBoxDrawConcreteEdge.Text = "Draw concrete edge."
        Me.CheckBoxDrawConcreteEdge.UseVisualStyleBackColor = True
        '
        'CheckBoxSwitchSnapMode
        '
        Me.CheckBoxSwitchSnapMode.AutoSize = True
        Me.CheckBoxSwitchSnapMode.Location = New System.Drawing.Point(13, 113)
        Me.CheckBoxSwitchSnapMode.Name = "CheckBoxSwitchSnapMode"
        Me.CheckBoxSwitchSnapMode.Size = New System.Drawing.Size(435, 17)
        Me.CheckBoxSwitchSnapMode.TabIndex = 14
        Me.CheckBoxSwitchSnapMode.Text = "Momentarily switch Object snap to 'Centerline-only' while the Mark command is ru" & _
    "nning."
        Me.CheckBoxSwitchSnapMode.UseVisualStyleBackColor = True
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(208, 27)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(118, 13)
        Me.Label70.TabIndex = 13
        Me.Label70.Text = "(applies to new Rebars)"
        '
        'TextBoxTypeOfSteel
        '
        Me.TextBoxTypeOfSteel.Location = New System.Drawing.Point(102, 24)
        Me.TextBoxTypeOfSteel.Name = "TextBoxTypeOfSteel"
        Me.TextBoxTypeOfSteel.Size = New System.Drawing.Size(100, 20)
        Me.TextBoxTypeOfSteel.TabIndex = 12
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(10, 27)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(73, 13)
        Me.Label69.TabIndex = 11
        Me.Label69.Text = "Type of Steel:"
        '
        'CheckBoxTrimEnd2
        '
        Me.CheckBoxTrimEnd2.AutoSize = True
        Me.CheckBoxTrimEnd2.Location = New System.Drawing.Point(385, 143)
        Me.CheckBoxTrimEnd2.Name = "CheckBoxTrimEnd2"
        Me.CheckBoxTrimEnd2.Size = New System.Drawing.Size(111, 17)
        Me.CheckBoxTrimEnd2.TabIndex = 10
        Me.CheckBoxTrimEnd2.Text = "Trim Rebar end 2."
        Me.CheckBoxTrimEnd2.UseVisualStyleBackColor = True
        '
        'CheckBoxTrimEnd1
        '
        Me.CheckBoxTrimEnd1.AutoSize = True
        Me.CheckBoxTrimEnd1.Location = New System.Drawing.Point(270, 143)
        Me.CheckBoxTrimEnd1.Name = "CheckBoxTrimEnd1"
        Me.CheckBoxTrimEnd1.Size = New System.Drawing.Size(111, 17)
        Me.CheckBoxTrimEnd1.TabIndex = 9
        Me.CheckBoxTrimEnd1.Text = "Trim Rebar end 1."
        Me.CheckBoxTrimEnd1.UseVisualStyleBackColor = True
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(10, 86)
        Me.Label54.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(67, 13)
        Me.Label54.TabIndex = 7
        Me.Label54.Text = "Object snap:"
        '
        'ComboBoxSnapMode
        '
        Me.ComboBoxSnapMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSnapMode.FormattingEnabled = True
        Me.ComboBoxSnapMode.Items.AddRange(New Object() {"Centerline only", "Thickness only", "Centerline and thickness"})
        Me.ComboBoxSnapMode.Location = New System.Drawing.Point(102, 84)
        Me.ComboBoxSnapMode.Margin = New System.Windows.Forms.Padding(1)
        Me.ComboBoxSnapMode.Name = "ComboBoxSnapMode"
        Me.ComboBoxSnapMode.Size = New System.Drawing.Size(176, 21)
        Me.ComboBoxSnapMode.TabIndex = 6
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 55)
        Me.Label4.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Rebar modality:"
        '
        'ComboBoxModality
        '
        Me.ComboBoxModality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxModality.FormattingEnabled = True
        Me.ComboBoxModality.Items.AddRange(New Object() {"Thin", "Thick", "Double line"})
        Me.ComboBoxModality.Location = New System.Drawing.Point(102, 53)
        Me.ComboBoxModality.Margin = New System.Windows.Forms.Padding(1)
        Me.ComboBoxModality.Name = "ComboBoxModality"
        Me.ComboBoxModality.Size = New System.Drawing.Size(176, 21)
        Me.ComboBoxModality.TabIndex = 4
        '
        'CheckBoxIsOverruling
        '
        Me.CheckBoxIsOverruling.AutoSize = True
        Me.CheckBoxIsOverruling.Location = New System.Drawing.Point(290, 55)
        Me.CheckBoxIsOverruling.Name = "CheckBoxIsOverruling"
        Me.CheckBoxIsOverruling.Size = New System.Drawing.Size(270, 17)
        Me.CheckBoxIsOverruling.TabIndex = 14
        Me.CheckBoxIsOverruling.Text = "Editable Rebars (unchecked: plain outlines and texts)"
        Me.CheckBoxIsOverruling.UseVisualStyleBackColor = True
        '
        'TabPageLayers
        '
        Me.TabPageLayers.Controls.Add(Me.Label46)
        Me.TabPageLayers.Controls.Add(Me.CheckBoxDifferentiateColors)
        Me.TabPageLayers.Controls.Add(Me.DataGridViewLayers)
        Me.TabPageLayers.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLayers.Name = "TabPageLayers"
        Me.TabPageLayers.Size = New System.Drawing.Size(588, 461)
        Me.TabPageLayers.TabIndex = 12
        Me.TabPageLayers.Text = "Layers"
        Me.TabPageLayers.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(8, -3508)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(502, 39)
        Me.Label46.TabIndex = 2
        Me.Label46.Text = resources.GetString("Label46.Text")
        '
        'CheckBoxDifferentiateColors
        '
        Me.CheckBoxDifferentiateColors.AutoSize = True
        Me.CheckBoxDifferentiateColors.Location = New System.Drawing.Point(11, 14)
        Me.CheckBoxDifferentiateColors.Name = "CheckBoxDifferentiateColors"
        Me.CheckBoxDifferentiateColors.Size = New System.Drawing.Size(354, 30)
        Me.CheckBoxDifferentiateColors.TabIndex = 1
        Me.CheckBoxDifferentiateColors.Text = "Override colours from the Autocad Layer Table." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Display AutoRebar entiti" & _
    "es and subentities with colours from this table."
        Me.CheckBoxDifferentiateColors.UseVisualStyleBackColor = True
        '
        'DataGridViewLayers
        '
        Me.DataGridViewLayers.AllowUserToAddRows = False
        Me.DataGridViewLayers.AllowUserToDeleteRows = False
        Me.DataGridViewLayers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewLayers.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewLayers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLayers.Location = New System.Drawing.Point(0, 50)
        Me.DataGridViewLayers.MultiSelect = False
        Me.DataGridViewLayers.Name = "DataGridViewLayers"
        Me.DataGridViewLayers.Size = New System.Drawing.Size(588, 381)
        Me.DataGridViewLayers.TabIndex = 0
        '
        'TabPageScaleList
        '
        Me.TabPageScaleList.Controls.Add(Me.GroupBox19)
        Me.TabPageScaleList.Location = New System.Drawing.Point(4, 22)
        Me.TabPageScaleList.Name = "TabPageScaleList"
        Me.TabPageScaleList.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageScaleList.Size = New System.Drawing.Size(588, 461)
        Me.TabPageScaleList.TabIndex = 11
        Me.TabPageScaleList.Text = "Scale"
        Me.TabPageScaleList.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Label43)
        Me.GroupBox19.Controls.Add(Me.ButtonScaleSetCurrent)
        Me.GroupBox19.Controls.Add(Me.ButtonScaleDelete)
        Me.GroupBox19.Controls.Add(Me.ButtonScaleAdd)
        Me.GroupBox19.Controls.Add(Me.ListBoxScaleList)
        Me.GroupBox19.Location = New System.Drawing.Point(22, 19)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(465, 347)
        Me.GroupBox19.TabIndex = 9
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Annotation scales"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(9, 31)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(139, 13)
        Me.Label43.TabIndex = 13
        Me.Label43.Text = "Available annotation scales:"
        '
        'ButtonScaleSetCurrent
        '
        Me.ButtonScaleSetCurrent.Location = New System.Drawing.Point(281, 89)
        Me.ButtonScaleSetCurrent.Name = "ButtonScaleSetCurrent"
        Me.ButtonScaleSetCurrent.Size = New System.Drawing.Size(75, 23)
        Me.ButtonScaleSetCurrent.TabIndex = 12
        Me.ButtonScaleSetCurrent.Text = "Set Current"
        Me.ButtonScaleSetCurrent.UseVisualStyleBackColor = True
        '
        'ButtonScaleDelete
        '
        Me.ButtonScaleDelete.Location = New System.Drawing.Point(281, 60)
        Me.ButtonScaleDelete.Name = "ButtonScaleDelete"
        Me.ButtonScaleDelete.Size = New System.Drawing.Size(75, 23)
        Me.ButtonScaleDelete.TabIndex = 11
        Me.ButtonScaleDelete.Text = "Delete"
        Me.ButtonScaleDelete.UseVisualStyleBackColor = True
        '
        'ButtonScaleAdd
        '
        Me.ButtonScaleAdd.Location = New System.Drawing.Point(281, 31)
        Me.ButtonScaleAdd.Name = "ButtonScaleAdd"
        Me.ButtonScaleAdd.Size = New System.Drawing.Size(75, 23)
        Me.ButtonScaleAdd.TabIndex = 10
        Me.ButtonScaleAdd.Text = "Add"
        Me.ButtonScaleAdd.UseVisualStyleBackColor = True
        '
        'ListBoxScaleList
        '
        Me.ListBoxScaleList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxScaleList.FormattingEnabled = True
        Me.ListBoxScaleList.ItemHeight = 15
        Me.ListBoxScaleList.Items.AddRange(New Object() {"1:X", "1:Y", "1:Z"})
        Me.ListBoxScaleList.Location = New System.Drawing.Point(154, 31)
        Me.ListBoxScaleList.Name = "ListBoxScaleList"
        Me.ListBoxScaleList.Size = New System.Drawing.Size(121, 274)
        Me.ListBoxScaleList.TabIndex = 9
        '
        'TabPageDigits
        '
        Me.TabPageDigits.Controls.Add(Me.GroupBox1)
        Me.TabPageDigits.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDigits.Name = "TabPageDigits"
        Me.TabPageDigits.Size = New System.Drawing.Size(588, 461)
        Me.TabPageDigits.TabIndex = 4
        Me.TabPageDigits.Text = "Digits"
        Me.TabPageDigits.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ComboBoxInchFractions)
        Me.GroupBox1.Controls.Add(Me.Label72)
        Me.GroupBox1.Controls.Add(Me.Label74)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRangeFraction)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRebarDimensionFraction)
        Me.GroupBox1.Controls.Add(Me.ComboBoxSpacingFraction)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRebarLengthFraction)
        Me.GroupBox1.Controls.Add(Me.Label73)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRangeDigits)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRebarDimensionDigits)
        Me.GroupBox1.Controls.Add(Me.ComboBoxSpacingDigits)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRebarTotalLengthDigits)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.ComboBoxSingleRebarMassDigits)
        Me.GroupBox1.Controls.Add(Me.ComboBoxRebarDiameterDigits)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 19)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(428, 274)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display digits"
        '
        'ComboBoxInchFractions
        '
        Me.ComboBoxInchFractions.FormattingEnabled = True
        Me.ComboBoxInchFractions.Items.AddRange(New Object() {"Fractions", "Decimals"})
        Me.ComboBoxInchFractions.Location = New System.Drawing.Point(281, 30)
        Me.ComboBoxInchFractions.Name = "ComboBoxInchFractions"
        Me.ComboBoxInchFractions.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxInchFractions.TabIndex = 23
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(20, 33)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(232, 13)
        Me.Label72.TabIndex = 22
        Me.Label72.Text = "Imperial format to display fractions of an inch as:"
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(296, 70)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(66, 13)
        Me.Label74.TabIndex = 21
        Me.Label74.Text = "Inch fraction"
        '
        'ComboBoxRangeFraction
        '
        Me.ComboBoxRangeFraction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRangeFraction.FormattingEnabled = True
        Me.ComboBoxRangeFraction.Items.AddRange(New Object() {" 0'-0""", " 0'-0½""", " 0'-0¼""", " 0'-0⅛"""})
        Me.ComboBoxRangeFraction.Location = New System.Drawing.Point(281, 204)
        Me.ComboBoxRangeFraction.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxRangeFraction.Name = "ComboBoxRangeFraction"
        Me.ComboBoxRangeFraction.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRangeFraction.TabIndex = 20
        '
        'ComboBoxRebarDimensionFraction
        '
        Me.ComboBoxRebarDimensionFraction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRebarDimensionFraction.FormattingEnabled = True
        Me.ComboBoxRebarDimensionFraction.Items.AddRange(New Object() {" 0'-0""", " 0'-0½""", " 0'-0¼""", " 0'-0⅛"""})
        Me.ComboBoxRebarDimensionFraction.Location = New System.Drawing.Point(281, 91)
        Me.ComboBoxRebarDimensionFraction.Margin = New System.Windows.Forms.Padding(1)
        Me.ComboBoxRebarDimensionFraction.Name = "ComboBoxRebarDimensionFraction"
        Me.ComboBoxRebarDimensionFraction.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRebarDimensionFraction.TabIndex = 15
        '
        'ComboBoxSpacingFraction
        '
        Me.ComboBoxSpacingFraction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSpacingFraction.FormattingEnabled = True
        Me.ComboBoxSpacingFraction.Items.AddRange(New Object() {" 0'-0""", " 0'-0½""", " 0'-0¼""", " 0'-0⅛"""})
        Me.ComboBoxSpacingFraction.Location = New System.Drawing.Point(281, 177)
        Me.ComboBoxSpacingFraction.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSpacingFraction.Name = "ComboBoxSpacingFraction"
        Me.ComboBoxSpacingFraction.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxSpacingFraction.TabIndex = 19
        '
        'ComboBoxRebarLengthFraction
        '
        Me.ComboBoxRebarLengthFraction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRebarLengthFraction.FormattingEnabled = True
        Me.ComboBoxRebarLengthFraction.Items.AddRange(New Object() {" 0'-0""", " 0'-0½""", " 0'-0¼""", " 0'-0⅛"""})
        Me.ComboBoxRebarLengthFraction.Location = New System.Drawing.Point(281, 147)
        Me.ComboBoxRebarLengthFraction.Name = "ComboBoxRebarLengthFraction"
        Me.ComboBoxRebarLengthFraction.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRebarLengthFraction.TabIndex = 16
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(158, 68)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(72, 13)
        Me.Label73.TabIndex = 14
        Me.Label73.Text = "Decimal digits"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 91)
        Me.Label5.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(89, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Rebar dimension:"
        '
        'ComboBoxRangeDigits
        '
        Me.ComboBoxRangeDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRangeDigits.FormattingEnabled = True
        Me.ComboBoxRangeDigits.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000"})
        Me.ComboBoxRangeDigits.Location = New System.Drawing.Point(146, 202)
        Me.ComboBoxRangeDigits.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxRangeDigits.Name = "ComboBoxRangeDigits"
        Me.ComboBoxRangeDigits.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRangeDigits.TabIndex = 13
        '
        'ComboBoxRebarDimensionDigits
        '
        Me.ComboBoxRebarDimensionDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRebarDimensionDigits.FormattingEnabled = True
        Me.ComboBoxRebarDimensionDigits.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000"})
        Me.ComboBoxRebarDimensionDigits.Location = New System.Drawing.Point(146, 89)
        Me.ComboBoxRebarDimensionDigits.Margin = New System.Windows.Forms.Padding(1)
        Me.ComboBoxRebarDimensionDigits.Name = "ComboBoxRebarDimensionDigits"
        Me.ComboBoxRebarDimensionDigits.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRebarDimensionDigits.TabIndex = 2
        '
        'ComboBoxSpacingDigits
        '
        Me.ComboBoxSpacingDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSpacingDigits.FormattingEnabled = True
        Me.ComboBoxSpacingDigits.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000"})
        Me.ComboBoxSpacingDigits.Location = New System.Drawing.Point(146, 175)
        Me.ComboBoxSpacingDigits.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSpacingDigits.Name = "ComboBoxSpacingDigits"
        Me.ComboBoxSpacingDigits.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxSpacingDigits.TabIndex = 12
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 147)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(94, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Rebar total length:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(20, 205)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(42, 13)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Range:"
        '
        'ComboBoxRebarTotalLengthDigits
        '
        Me.ComboBoxRebarTotalLengthDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRebarTotalLengthDigits.FormattingEnabled = True
        Me.ComboBoxRebarTotalLengthDigits.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000"})
        Me.ComboBoxRebarTotalLengthDigits.Location = New System.Drawing.Point(146, 145)
        Me.ComboBoxRebarTotalLengthDigits.Name = "ComboBoxRebarTotalLengthDigits"
        Me.ComboBoxRebarTotalLengthDigits.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRebarTotalLengthDigits.TabIndex = 5
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(20, 177)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(79, 13)
        Me.Label21.TabIndex = 10
        Me.Label21.Text = "Rebar spacing:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(20, 118)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 13)
        Me.Label11.TabIndex = 6
        Me.Label11.Text = "Rebar diameter:"
        '
        'ComboBoxSingleRebarMassDigits
        '
        Me.ComboBoxSingleRebarMassDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSingleRebarMassDigits.FormattingEnabled = True
        Me.ComboBoxSingleRebarMassDigits.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000"})
        Me.ComboBoxSingleRebarMassDigits.Location = New System.Drawing.Point(146, 231)
        Me.ComboBoxSingleRebarMassDigits.Name = "ComboBoxSingleRebarMassDigits"
        Me.ComboBoxSingleRebarMassDigits.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxSingleRebarMassDigits.TabIndex = 9
        '
        'ComboBoxRebarDiameterDigits
        '
        Me.ComboBoxRebarDiameterDigits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRebarDiameterDigits.FormattingEnabled = True
        Me.ComboBoxRebarDiameterDigits.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000"})
        Me.ComboBoxRebarDiameterDigits.Location = New System.Drawing.Point(146, 116)
        Me.ComboBoxRebarDiameterDigits.Name = "ComboBoxRebarDiameterDigits"
        Me.ComboBoxRebarDiameterDigits.Size = New System.Drawing.Size(102, 21)
        Me.ComboBoxRebarDiameterDigits.TabIndex = 7
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(20, 232)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(93, 13)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "Single rebar mass:"
        '
        'TabPageUnits
        '
        Me.TabPageUnits.Controls.Add(Me.GroupBox18)
        Me.TabPageUnits.Location = New System.Drawing.Point(4, 22)
        Me.TabPageUnits.Name = "TabPageUnits"
        Me.TabPageUnits.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageUnits.Size = New System.Drawing.Size(588, 461)
        Me.TabPageUnits.TabIndex = 0
        Me.TabPageUnits.Text = "Units"
        Me.TabPageUnits.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.ComboBox_ConcreteCover_units)
        Me.GroupBox18.Controls.Add(Me.Label44)
        Me.GroupBox18.Controls.Add(Me.CheckBoxDisplayImperialRange)
        Me.GroupBox18.Controls.Add(Me.CheckBoxDisplayImperialSpacing)
        Me.GroupBox18.Controls.Add(Me.CheckBoxDisplayImperialTotalLength)
        Me.GroupBox18.Controls.Add(Me.CheckBoxDisplayImperialLocalDimensions)
        Me.GroupBox18.Controls.Add(Me.CheckBoxUseImperialBarSizes)
        Me.GroupBox18.Controls.Add(Me.ComboBoxRangeUnits)
        Me.GroupBox18.Controls.Add(Me.Label18)
        Me.GroupBox18.Controls.Add(Me.ComboBoxSpacingUnits)
        Me.GroupBox18.Controls.Add(Me.Label17)
        Me.GroupBox18.Controls.Add(Me.ComboBoxUnitsOfMass)
        Me.GroupBox18.Controls.Add(Me.Label12)
        Me.GroupBox18.Controls.Add(Me.ComboBoxRebarTotalLengthUnit)
        Me.GroupBox18.Controls.Add(Me.Label9)
        Me.GroupBox18.Controls.Add(Me.ComboBoxRebarDiameterUnits)
        Me.GroupBox18.Controls.Add(Me.Label7)
        Me.GroupBox18.Controls.Add(Me.ComboBoxLocalDimensionUnits)
        Me.GroupBox18.Controls.Add(Me.Label3)
        Me.GroupBox18.Controls.Add(Me.ComboBoxlayoutUnits)
        Me.GroupBox18.Controls.Add(Me.Label2)
        Me.GroupBox18.Controls.Add(Me.ComboBoxModelUnits)
        Me.GroupBox18.Controls.Add(Me.Label1)
        Me.GroupBox18.Location = New System.Drawing.Point(22, 19)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(522, 327)
        Me.GroupBox18.TabIndex = 23
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Units"
        '
        'ComboBox_ConcreteCover_units
        '
        Me.ComboBox_ConcreteCover_units.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox_ConcreteCover_units.FormattingEnabled = True
        Me.ComboBox_ConcreteCover_units.Items.AddRange(New Object() {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"})
        Me.ComboBox_ConcreteCover_units.Location = New System.Drawing.Point(130, 246)
        Me.ComboBox_ConcreteCover_units.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBox_ConcreteCover_units.Name = "ComboBox_ConcreteCover_units"
        Me.ComboBox_ConcreteCover_units.Size = New System.Drawing.Size(122, 21)
        Me.ComboBox_ConcreteCover_units.TabIndex = 45
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(20, 249)
        Me.Label44.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(108, 13)
        Me.Label44.TabIndex = 44
        Me.Label44.Text = "Concrete cover units:"
        '
        'CheckBoxDisplayImperialRange
        '
        Me.CheckBoxDisplayImperialRange.AutoSize = True
        Me.CheckBoxDisplayImperialRange.Location = New System.Drawing.Point(263, 217)
        Me.CheckBoxDisplayImperialRange.Name = "CheckBoxDisplayImperialRange"
        Me.CheckBoxDisplayImperialRange.Size = New System.Drawing.Size(163, 17)
        Me.CheckBoxDisplayImperialRange.TabIndex = 43
        Me.CheckBoxDisplayImperialRange.Text = "Display imperial format 0'-0⅛"""
        Me.CheckBoxDisplayImperialRange.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayImperialSpacing
        '
        Me.CheckBoxDisplayImperialSpacing.AutoSize = True
        Me.CheckBoxDisplayImperialSpacing.Location = New System.Drawing.Point(263, 185)
        Me.CheckBoxDisplayImperialSpacing.Name = "CheckBoxDisplayImperialSpacing"
        Me.CheckBoxDisplayImperialSpacing.Size = New System.Drawing.Size(163, 17)
        Me.CheckBoxDisplayImperialSpacing.TabIndex = 42
        Me.CheckBoxDisplayImperialSpacing.Text = "Display imperial format 0'-0⅛"""
        Me.CheckBoxDisplayImperialSpacing.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayImperialTotalLength
        '
        Me.CheckBoxDisplayImperialTotalLength.AutoSize = True
        Me.CheckBoxDisplayImperialTotalLength.Location = New System.Drawing.Point(263, 154)
        Me.CheckBoxDisplayImperialTotalLength.Name = "CheckBoxDisplayImperialTotalLength"
        Me.CheckBoxDisplayImperialTotalLength.Size = New System.Drawing.Size(163, 17)
        Me.CheckBoxDisplayImperialTotalLength.TabIndex = 41
        Me.CheckBoxDisplayImperialTotalLength.Text = "Display imperial format 0'-0⅛"""
        Me.CheckBoxDisplayImperialTotalLength.UseVisualStyleBackColor = True
        '
        'CheckBoxDisplayImperialLocalDimensions
        '
        Me.CheckBoxDisplayImperialLocalDimensions.AutoSize = True
        Me.CheckBoxDisplayImperialLocalDimensions.Location = New System.Drawing.Point(263, 92)
        Me.CheckBoxDisplayImperialLocalDimensions.Name = "CheckBoxDisplayImperialLocalDimensions"
        Me.CheckBoxDisplayImperialLocalDimensions.Size = New System.Drawing.Size(163, 17)
        Me.CheckBoxDisplayImperialLocalDimensions.TabIndex = 40
        Me.CheckBoxDisplayImperialLocalDimensions.Text = "Display imperial format 0'-0⅛"""
        Me.CheckBoxDisplayImperialLocalDimensions.UseVisualStyleBackColor = True
        '
        'CheckBoxUseImperialBarSizes
        '
        Me.CheckBoxUseImperialBarSizes.AutoSize = True
        Me.CheckBoxUseImperialBarSizes.Location = New System.Drawing.Point(263, 122)
        Me.CheckBoxUseImperialBarSizes.Name = "CheckBoxUseImperialBarSizes"
        Me.CheckBoxUseImperialBarSizes.Size = New System.Drawing.Size(240, 17)
        Me.CheckBoxUseImperialBarSizes.TabIndex = 39
        Me.CheckBoxUseImperialBarSizes.Text = "Use imperial bar sizes #2, #3...#11, #14, #18"
        Me.CheckBoxUseImperialBarSizes.UseVisualStyleBackColor = True
        '
        'ComboBoxRangeUnits
        '
        Me.ComboBoxRangeUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRangeUnits.FormattingEnabled = True
        Me.ComboBoxRangeUnits.Items.AddRange(New Object() {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"})
        Me.ComboBoxRangeUnits.Location = New System.Drawing.Point(109, 215)
        Me.ComboBoxRangeUnits.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxRangeUnits.Name = "ComboBoxRangeUnits"
        Me.ComboBoxRangeUnits.Size = New System.Drawing.Size(142, 21)
        Me.ComboBoxRangeUnits.TabIndex = 38
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(19, 218)
        Me.Label18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(67, 13)
        Me.Label18.TabIndex = 37
        Me.Label18.Text = "Range units:"
        '
        'ComboBoxSpacingUnits
        '
        Me.ComboBoxSpacingUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSpacingUnits.FormattingEnabled = True
        Me.ComboBoxSpacingUnits.Items.AddRange(New Object() {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"})
        Me.ComboBoxSpacingUnits.Location = New System.Drawing.Point(130, 183)
        Me.ComboBoxSpacingUnits.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboBoxSpacingUnits.Name = "ComboBoxSpacingUnits"
        Me.ComboBoxSpacingUnits.Size = New System.Drawing.Size(120, 21)
        Me.ComboBoxSpacingUnits.TabIndex = 36
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(19, 185)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(104, 13)
        Me.Label17.TabIndex = 35
        Me.Label17.Text = "Rebar spacing units:"
        '
        'ComboBoxUnitsOfMass
        '
        Me.ComboBoxUnitsOfMass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxUnitsOfMass.FormattingEnabled = True
        Me.ComboBoxUnitsOfMass.Items.AddRange(New Object() {"Kilograms", "Pounds"})
        Me.ComboBoxUnitsOfMass.Location = New System.Drawing.Point(110, 278)
        Me.ComboBoxUnitsOfMass.Name = "ComboBoxUnitsOfMass"
        Me.ComboBoxUnitsOfMass.Size = New System.Drawing.Size(141, 21)
        Me.ComboBoxUnitsOfMass.TabIndex = 34
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(20, 281)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(73, 13)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Units of mass:"
        '
        'ComboBoxRebarTotalLengthUnit
        '
        Me.ComboBoxRebarTotalLengthUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRebarTotalLengthUnit.FormattingEnabled = True
        Me.ComboBoxRebarTotalLengthUnit.Items.AddRange(New Object() {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"})
        Me.ComboBoxRebarTotalLengthUnit.Location = New System.Drawing.Point(142, 152)
        Me.ComboBoxRebarTotalLengthUnit.Name = "ComboBoxRebarTotalLengthUnit"
        Me.ComboBoxRebarTotalLengthUnit.Size = New System.Drawing.Size(108, 21)
        Me.ComboBoxRebarTotalLengthUnit.TabIndex = 32
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(19, 155)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(119, 13)
        Me.Label9.TabIndex = 31
        Me.Label9.Text = "Rebar total length units:"
        '
        'ComboBoxRebarDiameterUnits
        '
        Me.ComboBoxRebarDiameterUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRebarDiameterUnits.FormattingEnabled = True
        Me.ComboBoxRebarDiameterUnits.Items.AddRange(New Object() {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"})
        Me.ComboBoxRebarDiameterUnits.Location = New System.Drawing.Point(130, 120)
        Me.ComboBoxRebarDiameterUnits.Name = "ComboBoxRebarDiameterUnits"
        Me.ComboBoxRebarDiameterUnits.Size = New System.Drawing.Size(120, 21)
        Me.ComboBoxRebarDiameterUnits.TabIndex = 30
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 123)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Rebar diameter units:"
        '
        'ComboBoxLocalDimensionUnits
        '
        Me.ComboBoxLocalDimensionUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLocalDimensionUnits.FormattingEnabled = True
        Me.ComboBoxLocalDimensionUnits.Items.AddRange(New Object() {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"})
        Me.ComboBoxLocalDimensionUnits.Location = New System.Drawing.Point(144, 90)
        Me.ComboBoxLocalDimensionUnits.Name = "ComboBoxLocalDimensionUnits"
        Me.ComboBoxLocalDimensionUnits.Size = New System.Drawing.Size(106, 21)
        Me.ComboBoxLocalDimensionUnits.TabIndex = 28
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(19, 93)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(119, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "Rebar dimensions units:"
        '
        'ComboBoxlayoutUnits
        '
        Me.ComboBoxlayoutUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxlayoutUnits.FormattingEnabled = True
        Me.ComboBoxlayoutUnits.Items.AddRange(New Object() {"Millimeters", "Inches"})
        Me.ComboBoxlayoutUnits.Location = New System.Drawing.Point(139, 58)
        Me.ComboBoxlayoutUnits.Name = "ComboBoxlayoutUnits"
        Me.ComboBoxlayoutUnits.Size = New System.Drawing.Size(111, 21)
        Me.ComboBoxlayoutUnits.TabIndex = 26
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Layout units represent:"
        '
        'ComboBoxModelUnits
        '
        Me.ComboBoxModelUnits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxModelUnits.FormattingEnabled = True
        Me.ComboBoxModelUnits.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ComboBoxModelUnits.Items.AddRange(New Object() {"Meters", "Millimeters", "Centimeters", "Inches", "Feet"})
        Me.ComboBoxModelUnits.Location = New System.Drawing.Point(137, 28)
        Me.ComboBoxModelUnits.Name = "ComboBoxModelUnits"
        Me.ComboBoxModelUnits.Size = New System.Drawing.Size(113, 21)
        Me.ComboBoxModelUnits.TabIndex = 24
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Model units represent:"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageUnits)
        Me.TabControl1.Controls.Add(Me.TabPageDigits)
        Me.TabControl1.Controls.Add(Me.TabPageScaleList)
        Me.TabControl1.Controls.Add(Me.TabPageLayers)
        Me.TabControl1.Controls.Add(Me.TabPageRebars)
        Me.TabControl1.Controls.Add(Me.TabPageDimensions)
        Me.TabControl1.Controls.Add(Me.TabPageStirrups)
        Me.TabControl1.Controls.Add(Me.TabPageSpiral)
        Me.TabControl1.Controls.Add(Me.TabPageMarks)
        Me.TabControl1.Controls.Add(Me.TabPageCalls)
        Me.TabControl1.Controls.Add(Me.TabPageBBS)
        Me.TabControl1.Location = New System.Drawing.Point(0, 7)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(596, 487)
        Me.TabControl1.TabIndex = 0
        '
        'FormOptions
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(604, 531)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.ComboBoxDefaultType)
        Me.Controls.Add(Me.ButtonDefault)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(620, 570)
        Me.Name = "FormOptions"
        Me.Text = "AutoRebar Options"
        Me.TabPageBBS.ResumeLayout(False)
        Me.TabPageBBS.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.TabPageCalls.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.TabPageMarks.ResumeLayout(False)
        Me.TabPageMarks.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        CType(Me.InfoIcon2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        CType(Me.InfoIcon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPageSpiral.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.TabPageStirrups.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageDimensions.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageRebars.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPageLayers.ResumeLayout(False)
        Me.TabPageLayers.PerformLayout()
        CType(Me.DataGridViewLayers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageScaleList.ResumeLayout(False)
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.TabPageDigits.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPageUnits.ResumeLayout(False)
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
