Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PanelProperties = New System.Windows.Forms.Panel()
        Me.PanelProperties8 = New System.Windows.Forms.Panel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LabelEditingResolution = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanelProperties7 = New System.Windows.Forms.Panel()
        Me.TextEditScaleRatioRight = New DevExpress.XtraEditors.TextEdit()
        Me.ComboBoxScaleRatio = New System.Windows.Forms.ComboBox()
        Me.LabelScaleRatioLeft = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TxtPageName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonVerticalMarginClear = New System.Windows.Forms.Button()
        Me.ButtonHorizontalMarginClear = New System.Windows.Forms.Button()
        Me.txtMarginVertical = New System.Windows.Forms.TextBox()
        Me.txtMarginHorizontal = New System.Windows.Forms.TextBox()
        Me.lblMarginVertical = New System.Windows.Forms.Label()
        Me.lblMarginHorizontal = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelProperties5 = New System.Windows.Forms.Panel()
        Me.ComboBoxExportDPI = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PanelProperties3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ToolStripPositionSize = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSizeIncrease = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSizeDecrease = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSizeToWidth = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSizeToHeight = New System.Windows.Forms.ToolStripButton()
        Me.LabelSizeHeight = New System.Windows.Forms.Label()
        Me.LabelSizeHeightLabel = New System.Windows.Forms.Label()
        Me.LabelSizeWidth = New System.Windows.Forms.Label()
        Me.LabelSizeWidthLabel = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PanelProperties6 = New System.Windows.Forms.Panel()
        Me.CheckBoxAreaStructured = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAreaPower = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAreaPlumbing = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAreaAppliances = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAreaWalls = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAreaDrawing = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PanelProperties4 = New System.Windows.Forms.Panel()
        Me.NumericUpDownRotation = New System.Windows.Forms.NumericUpDown()
        Me.ButtonAngleReSet = New System.Windows.Forms.Button()
        Me.LabelAngle = New System.Windows.Forms.Label()
        Me.ButtonAngleSetDegrees = New System.Windows.Forms.Button()
        Me.Panelangle = New System.Windows.Forms.Panel()
        Me.ToolStripAngle = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonRotateCW1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRotateCCW1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRotateCW15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRotateCCW15 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRotateCW45 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRotateCCW45 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRotateCW90 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRotateCCW90 = New System.Windows.Forms.ToolStripButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PanelProperties2 = New System.Windows.Forms.Panel()
        Me.PanelPositionToolbars = New System.Windows.Forms.Panel()
        Me.ToolStripPositionMove = New System.Windows.Forms.ToolStrip()
        Me.ToolStripPositionMoveLeft = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionMoveRight = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionMoveUp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionMoveDown = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionAlignLowerLeft = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionAlignUpperLeft = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionAlignUpperRight = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionAlignLowerRight = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionAlignCenter = New System.Windows.Forms.ToolStripButton()
        Me.LabelPositionTop = New System.Windows.Forms.Label()
        Me.LabelPositionTopLabel = New System.Windows.Forms.Label()
        Me.LabelPositionLeft = New System.Windows.Forms.Label()
        Me.LabelPositionLeftLabel = New System.Windows.Forms.Label()
        Me.LabelPosition = New System.Windows.Forms.Label()
        Me.PanelProperties1 = New System.Windows.Forms.Panel()
        Me.LabelImagePaper = New System.Windows.Forms.Label()
        Me.LabelImageFileName = New System.Windows.Forms.Label()
        Me.ButtonImageRemove = New System.Windows.Forms.Button()
        Me.ButtonImageBrowse = New System.Windows.Forms.Button()
        Me.LabelImage = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button3a = New System.Windows.Forms.Button()
        Me.ButtonSizeCustomeWidth = New System.Windows.Forms.Button()
        Me.ImageListAngle = New System.Windows.Forms.ImageList(Me.components)
        Me.VectorDrawBaseControl1 = New VectorDraw.Professional.Control.VectorDrawBaseControl()
        Me.PanelZoomBar = New System.Windows.Forms.Panel()
        Me.PanelZoomContainer = New System.Windows.Forms.Panel()
        Me.ToolStripZoom = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonZoomIn = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomOut = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomFit = New System.Windows.Forms.ToolStripButton()
        Me.PanelBottomBar = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PanelStatus = New System.Windows.Forms.Panel()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.PanelProgress = New System.Windows.Forms.Panel()
        Me.ProgressBarProgress = New DevExpress.XtraEditors.ProgressBarControl()
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TimerStartUp = New System.Windows.Forms.Timer(Me.components)
        Me.TimerAutoShutDown = New System.Windows.Forms.Timer(Me.components)
        Me.VDMain = New vdScrollableControl.vdScrollableControl()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.PanelMainCover = New System.Windows.Forms.Panel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage()
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage()
        Me.PanelProperties.SuspendLayout()
        Me.PanelProperties8.SuspendLayout()
        Me.PanelProperties7.SuspendLayout()
        CType(Me.TextEditScaleRatioRight.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelProperties5.SuspendLayout()
        Me.PanelProperties3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStripPositionSize.SuspendLayout()
        Me.PanelProperties6.SuspendLayout()
        Me.PanelProperties4.SuspendLayout()
        CType(Me.NumericUpDownRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panelangle.SuspendLayout()
        Me.ToolStripAngle.SuspendLayout()
        Me.PanelProperties2.SuspendLayout()
        Me.PanelPositionToolbars.SuspendLayout()
        Me.ToolStripPositionMove.SuspendLayout()
        Me.PanelProperties1.SuspendLayout()
        Me.PanelZoomBar.SuspendLayout()
        Me.PanelZoomContainer.SuspendLayout()
        Me.ToolStripZoom.SuspendLayout()
        Me.PanelBottomBar.SuspendLayout()
        Me.PanelStatus.SuspendLayout()
        Me.PanelProgress.SuspendLayout()
        CType(Me.ProgressBarProgress.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.XtraTabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(120, 65)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'PanelProperties
        '
        Me.PanelProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties.AutoScroll = True
        Me.PanelProperties.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProperties.Controls.Add(Me.PanelProperties8)
        Me.PanelProperties.Controls.Add(Me.PanelProperties7)
        Me.PanelProperties.Controls.Add(Me.PanelProperties5)
        Me.PanelProperties.Controls.Add(Me.PanelProperties3)
        Me.PanelProperties.Controls.Add(Me.PanelProperties6)
        Me.PanelProperties.Controls.Add(Me.PanelProperties4)
        Me.PanelProperties.Controls.Add(Me.PanelProperties2)
        Me.PanelProperties.Controls.Add(Me.PanelProperties1)
        Me.PanelProperties.Location = New System.Drawing.Point(739, 0)
        Me.PanelProperties.Name = "PanelProperties"
        Me.PanelProperties.Size = New System.Drawing.Size(353, 1014)
        Me.PanelProperties.TabIndex = 0
        '
        'PanelProperties8
        '
        Me.PanelProperties8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProperties8.Controls.Add(Me.Label10)
        Me.PanelProperties8.Controls.Add(Me.LabelEditingResolution)
        Me.PanelProperties8.Controls.Add(Me.Label8)
        Me.PanelProperties8.Location = New System.Drawing.Point(-1, 123)
        Me.PanelProperties8.Name = "PanelProperties8"
        Me.PanelProperties8.Size = New System.Drawing.Size(353, 77)
        Me.PanelProperties8.TabIndex = 7
        '
        'Label10
        '
        Me.Label10.AutoEllipsis = True
        Me.Label10.Location = New System.Drawing.Point(119, 41)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(216, 18)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "(Set During PDF Page Selection)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelEditingResolution
        '
        Me.LabelEditingResolution.AutoEllipsis = True
        Me.LabelEditingResolution.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelEditingResolution.Location = New System.Drawing.Point(21, 38)
        Me.LabelEditingResolution.Name = "LabelEditingResolution"
        Me.LabelEditingResolution.Size = New System.Drawing.Size(94, 24)
        Me.LabelEditingResolution.TabIndex = 6
        Me.LabelEditingResolution.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(351, 25)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Editing Resolution"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelProperties7
        '
        Me.PanelProperties7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties7.Controls.Add(Me.TextEditScaleRatioRight)
        Me.PanelProperties7.Controls.Add(Me.ComboBoxScaleRatio)
        Me.PanelProperties7.Controls.Add(Me.LabelScaleRatioLeft)
        Me.PanelProperties7.Controls.Add(Me.Label7)
        Me.PanelProperties7.Controls.Add(Me.TxtPageName)
        Me.PanelProperties7.Controls.Add(Me.Label2)
        Me.PanelProperties7.Controls.Add(Me.ButtonVerticalMarginClear)
        Me.PanelProperties7.Controls.Add(Me.ButtonHorizontalMarginClear)
        Me.PanelProperties7.Controls.Add(Me.txtMarginVertical)
        Me.PanelProperties7.Controls.Add(Me.txtMarginHorizontal)
        Me.PanelProperties7.Controls.Add(Me.lblMarginVertical)
        Me.PanelProperties7.Controls.Add(Me.lblMarginHorizontal)
        Me.PanelProperties7.Controls.Add(Me.Label1)
        Me.PanelProperties7.Location = New System.Drawing.Point(-1, 778)
        Me.PanelProperties7.Name = "PanelProperties7"
        Me.PanelProperties7.Size = New System.Drawing.Size(353, 233)
        Me.PanelProperties7.TabIndex = 6
        '
        'TextEditScaleRatioRight
        '
        Me.TextEditScaleRatioRight.EditValue = ""
        Me.TextEditScaleRatioRight.Location = New System.Drawing.Point(200, 105)
        Me.TextEditScaleRatioRight.Name = "TextEditScaleRatioRight"
        Me.TextEditScaleRatioRight.Properties.Appearance.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextEditScaleRatioRight.Properties.Appearance.Options.UseFont = True
        Me.TextEditScaleRatioRight.Properties.Mask.AutoComplete = DevExpress.XtraEditors.Mask.AutoCompleteType.None
        Me.TextEditScaleRatioRight.Properties.Mask.EditMask = "####"
        Me.TextEditScaleRatioRight.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.Numeric
        Me.TextEditScaleRatioRight.Properties.Mask.UseMaskAsDisplayFormat = True
        Me.TextEditScaleRatioRight.Properties.MaxLength = 4
        Me.TextEditScaleRatioRight.Size = New System.Drawing.Size(42, 22)
        Me.TextEditScaleRatioRight.TabIndex = 14
        Me.TextEditScaleRatioRight.Tag = "0"
        '
        'ComboBoxScaleRatio
        '
        Me.ComboBoxScaleRatio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxScaleRatio.FormattingEnabled = True
        Me.ComboBoxScaleRatio.Items.AddRange(New Object() {"1:1 (12"" = 1')", "1:2 (6"" = 1')", "1:12 (1"" = 1')", "1:24 (1/2"" = 1')", "1:48 (1/4"" = 1')", "1:64 (3/16"" = 1')", "1:96 (1/8"" = 1')", "1:128 (3/32"" = 1')", "1:192 (1/16"" = 1')", "1:256 (3/64"" = 1')", "1:384 (1/32"" = 1')", "1:768 (1/64"" = 1')", "Custom Scale Ratio"})
        Me.ComboBoxScaleRatio.Location = New System.Drawing.Point(22, 104)
        Me.ComboBoxScaleRatio.Name = "ComboBoxScaleRatio"
        Me.ComboBoxScaleRatio.Size = New System.Drawing.Size(147, 24)
        Me.ComboBoxScaleRatio.TabIndex = 13
        Me.ComboBoxScaleRatio.Tag = "0"
        '
        'LabelScaleRatioLeft
        '
        Me.LabelScaleRatioLeft.AutoSize = True
        Me.LabelScaleRatioLeft.Location = New System.Drawing.Point(179, 108)
        Me.LabelScaleRatioLeft.Name = "LabelScaleRatioLeft"
        Me.LabelScaleRatioLeft.Size = New System.Drawing.Size(21, 16)
        Me.LabelScaleRatioLeft.TabIndex = 12
        Me.LabelScaleRatioLeft.Text = "1 :"
        Me.LabelScaleRatioLeft.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(0, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(336, 25)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Floor Plan Scale Ratio"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TxtPageName
        '
        Me.TxtPageName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPageName.Location = New System.Drawing.Point(18, 37)
        Me.TxtPageName.MaxLength = 50
        Me.TxtPageName.Name = "TxtPageName"
        Me.TxtPageName.Size = New System.Drawing.Size(298, 22)
        Me.TxtPageName.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(0, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(353, 25)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Page Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonVerticalMarginClear
        '
        Me.ButtonVerticalMarginClear.Location = New System.Drawing.Point(224, 199)
        Me.ButtonVerticalMarginClear.Name = "ButtonVerticalMarginClear"
        Me.ButtonVerticalMarginClear.Size = New System.Drawing.Size(58, 24)
        Me.ButtonVerticalMarginClear.TabIndex = 3
        Me.ButtonVerticalMarginClear.Text = "Clear"
        Me.ButtonVerticalMarginClear.UseVisualStyleBackColor = True
        '
        'ButtonHorizontalMarginClear
        '
        Me.ButtonHorizontalMarginClear.Location = New System.Drawing.Point(224, 173)
        Me.ButtonHorizontalMarginClear.Name = "ButtonHorizontalMarginClear"
        Me.ButtonHorizontalMarginClear.Size = New System.Drawing.Size(58, 24)
        Me.ButtonHorizontalMarginClear.TabIndex = 1
        Me.ButtonHorizontalMarginClear.Text = "Clear"
        Me.ButtonHorizontalMarginClear.UseVisualStyleBackColor = True
        '
        'txtMarginVertical
        '
        Me.txtMarginVertical.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMarginVertical.Location = New System.Drawing.Point(87, 201)
        Me.txtMarginVertical.Name = "txtMarginVertical"
        Me.txtMarginVertical.Size = New System.Drawing.Size(131, 22)
        Me.txtMarginVertical.TabIndex = 2
        '
        'txtMarginHorizontal
        '
        Me.txtMarginHorizontal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMarginHorizontal.Location = New System.Drawing.Point(87, 175)
        Me.txtMarginHorizontal.Name = "txtMarginHorizontal"
        Me.txtMarginHorizontal.Size = New System.Drawing.Size(131, 22)
        Me.txtMarginHorizontal.TabIndex = 0
        '
        'lblMarginVertical
        '
        Me.lblMarginVertical.Location = New System.Drawing.Point(15, 203)
        Me.lblMarginVertical.Name = "lblMarginVertical"
        Me.lblMarginVertical.Size = New System.Drawing.Size(72, 16)
        Me.lblMarginVertical.TabIndex = 5
        Me.lblMarginVertical.Text = "Vertical"
        Me.lblMarginVertical.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMarginHorizontal
        '
        Me.lblMarginHorizontal.Location = New System.Drawing.Point(15, 177)
        Me.lblMarginHorizontal.Name = "lblMarginHorizontal"
        Me.lblMarginHorizontal.Size = New System.Drawing.Size(72, 16)
        Me.lblMarginHorizontal.TabIndex = 4
        Me.lblMarginHorizontal.Text = "Horizontal"
        Me.lblMarginHorizontal.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 138)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Paper Margins"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelProperties5
        '
        Me.PanelProperties5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProperties5.Controls.Add(Me.ComboBoxExportDPI)
        Me.PanelProperties5.Controls.Add(Me.Label5)
        Me.PanelProperties5.Location = New System.Drawing.Point(-1, 199)
        Me.PanelProperties5.Name = "PanelProperties5"
        Me.PanelProperties5.Size = New System.Drawing.Size(353, 77)
        Me.PanelProperties5.TabIndex = 1
        '
        'ComboBoxExportDPI
        '
        Me.ComboBoxExportDPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExportDPI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBoxExportDPI.FormattingEnabled = True
        Me.ComboBoxExportDPI.Location = New System.Drawing.Point(21, 38)
        Me.ComboBoxExportDPI.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxExportDPI.Name = "ComboBoxExportDPI"
        Me.ComboBoxExportDPI.Size = New System.Drawing.Size(94, 24)
        Me.ComboBoxExportDPI.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(351, 25)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Exporting / Printing Resolution"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelProperties3
        '
        Me.PanelProperties3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProperties3.Controls.Add(Me.Panel2)
        Me.PanelProperties3.Controls.Add(Me.LabelSizeHeight)
        Me.PanelProperties3.Controls.Add(Me.LabelSizeHeightLabel)
        Me.PanelProperties3.Controls.Add(Me.LabelSizeWidth)
        Me.PanelProperties3.Controls.Add(Me.LabelSizeWidthLabel)
        Me.PanelProperties3.Controls.Add(Me.Label3)
        Me.PanelProperties3.Location = New System.Drawing.Point(-1, 417)
        Me.PanelProperties3.Name = "PanelProperties3"
        Me.PanelProperties3.Size = New System.Drawing.Size(353, 135)
        Me.PanelProperties3.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ToolStripPositionSize)
        Me.Panel2.Location = New System.Drawing.Point(14, 92)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(314, 40)
        Me.Panel2.TabIndex = 13
        '
        'ToolStripPositionSize
        '
        Me.ToolStripPositionSize.AutoSize = False
        Me.ToolStripPositionSize.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripPositionSize.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripPositionSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripPositionSize.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPositionSize.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPositionSize.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSizeIncrease, Me.ToolStripSizeDecrease, Me.ToolStripSizeToWidth, Me.ToolStripSizeToHeight})
        Me.ToolStripPositionSize.Location = New System.Drawing.Point(0, -4)
        Me.ToolStripPositionSize.Name = "ToolStripPositionSize"
        Me.ToolStripPositionSize.Size = New System.Drawing.Size(314, 40)
        Me.ToolStripPositionSize.TabIndex = 0
        Me.ToolStripPositionSize.Text = "ToolStrip1"
        '
        'ToolStripSizeIncrease
        '
        Me.ToolStripSizeIncrease.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSizeIncrease.Image = CType(resources.GetObject("ToolStripSizeIncrease.Image"), System.Drawing.Image)
        Me.ToolStripSizeIncrease.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripSizeIncrease.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSizeIncrease.Name = "ToolStripSizeIncrease"
        Me.ToolStripSizeIncrease.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripSizeIncrease.Text = "Increase Image Size Proportionally"
        '
        'ToolStripSizeDecrease
        '
        Me.ToolStripSizeDecrease.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSizeDecrease.Image = CType(resources.GetObject("ToolStripSizeDecrease.Image"), System.Drawing.Image)
        Me.ToolStripSizeDecrease.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripSizeDecrease.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSizeDecrease.Name = "ToolStripSizeDecrease"
        Me.ToolStripSizeDecrease.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripSizeDecrease.Text = "Decrease Image Size Proportionally"
        '
        'ToolStripSizeToWidth
        '
        Me.ToolStripSizeToWidth.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSizeToWidth.Image = CType(resources.GetObject("ToolStripSizeToWidth.Image"), System.Drawing.Image)
        Me.ToolStripSizeToWidth.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripSizeToWidth.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSizeToWidth.Name = "ToolStripSizeToWidth"
        Me.ToolStripSizeToWidth.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripSizeToWidth.Tag = ""
        Me.ToolStripSizeToWidth.Text = "Set Image Width To Page Width"
        '
        'ToolStripSizeToHeight
        '
        Me.ToolStripSizeToHeight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSizeToHeight.Image = CType(resources.GetObject("ToolStripSizeToHeight.Image"), System.Drawing.Image)
        Me.ToolStripSizeToHeight.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripSizeToHeight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSizeToHeight.Name = "ToolStripSizeToHeight"
        Me.ToolStripSizeToHeight.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripSizeToHeight.Text = "Set Image Height To Page Height"
        '
        'LabelSizeHeight
        '
        Me.LabelSizeHeight.AutoEllipsis = True
        Me.LabelSizeHeight.Location = New System.Drawing.Point(64, 61)
        Me.LabelSizeHeight.Name = "LabelSizeHeight"
        Me.LabelSizeHeight.Size = New System.Drawing.Size(177, 16)
        Me.LabelSizeHeight.TabIndex = 12
        Me.LabelSizeHeight.Text = "align"
        '
        'LabelSizeHeightLabel
        '
        Me.LabelSizeHeightLabel.AutoSize = True
        Me.LabelSizeHeightLabel.Location = New System.Drawing.Point(13, 61)
        Me.LabelSizeHeightLabel.Name = "LabelSizeHeightLabel"
        Me.LabelSizeHeightLabel.Size = New System.Drawing.Size(50, 16)
        Me.LabelSizeHeightLabel.TabIndex = 11
        Me.LabelSizeHeightLabel.Text = "Height:"
        '
        'LabelSizeWidth
        '
        Me.LabelSizeWidth.AutoEllipsis = True
        Me.LabelSizeWidth.Location = New System.Drawing.Point(64, 37)
        Me.LabelSizeWidth.Name = "LabelSizeWidth"
        Me.LabelSizeWidth.Size = New System.Drawing.Size(177, 16)
        Me.LabelSizeWidth.TabIndex = 10
        '
        'LabelSizeWidthLabel
        '
        Me.LabelSizeWidthLabel.AutoSize = True
        Me.LabelSizeWidthLabel.Location = New System.Drawing.Point(13, 37)
        Me.LabelSizeWidthLabel.Name = "LabelSizeWidthLabel"
        Me.LabelSizeWidthLabel.Size = New System.Drawing.Size(45, 16)
        Me.LabelSizeWidthLabel.TabIndex = 9
        Me.LabelSizeWidthLabel.Text = "Width:"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(351, 25)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Size"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelProperties6
        '
        Me.PanelProperties6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties6.Controls.Add(Me.CheckBoxAreaStructured)
        Me.PanelProperties6.Controls.Add(Me.CheckBoxAreaPower)
        Me.PanelProperties6.Controls.Add(Me.CheckBoxAreaPlumbing)
        Me.PanelProperties6.Controls.Add(Me.CheckBoxAreaAppliances)
        Me.PanelProperties6.Controls.Add(Me.CheckBoxAreaWalls)
        Me.PanelProperties6.Controls.Add(Me.CheckBoxAreaDrawing)
        Me.PanelProperties6.Controls.Add(Me.Label6)
        Me.PanelProperties6.Location = New System.Drawing.Point(-1, 692)
        Me.PanelProperties6.Name = "PanelProperties6"
        Me.PanelProperties6.Size = New System.Drawing.Size(353, 182)
        Me.PanelProperties6.TabIndex = 5
        '
        'CheckBoxAreaStructured
        '
        Me.CheckBoxAreaStructured.AutoSize = True
        Me.CheckBoxAreaStructured.Location = New System.Drawing.Point(15, 154)
        Me.CheckBoxAreaStructured.Name = "CheckBoxAreaStructured"
        Me.CheckBoxAreaStructured.Size = New System.Drawing.Size(87, 20)
        Me.CheckBoxAreaStructured.TabIndex = 5
        Me.CheckBoxAreaStructured.Tag = "5"
        Me.CheckBoxAreaStructured.Text = "Structured"
        Me.CheckBoxAreaStructured.UseVisualStyleBackColor = True
        '
        'CheckBoxAreaPower
        '
        Me.CheckBoxAreaPower.AutoSize = True
        Me.CheckBoxAreaPower.Location = New System.Drawing.Point(15, 131)
        Me.CheckBoxAreaPower.Name = "CheckBoxAreaPower"
        Me.CheckBoxAreaPower.Size = New System.Drawing.Size(65, 20)
        Me.CheckBoxAreaPower.TabIndex = 4
        Me.CheckBoxAreaPower.Tag = "4"
        Me.CheckBoxAreaPower.Text = "Power"
        Me.CheckBoxAreaPower.UseVisualStyleBackColor = True
        '
        'CheckBoxAreaPlumbing
        '
        Me.CheckBoxAreaPlumbing.AutoSize = True
        Me.CheckBoxAreaPlumbing.Location = New System.Drawing.Point(15, 108)
        Me.CheckBoxAreaPlumbing.Name = "CheckBoxAreaPlumbing"
        Me.CheckBoxAreaPlumbing.Size = New System.Drawing.Size(132, 20)
        Me.CheckBoxAreaPlumbing.TabIndex = 3
        Me.CheckBoxAreaPlumbing.Tag = "3"
        Me.CheckBoxAreaPlumbing.Text = "Plumbing Fixtures"
        Me.CheckBoxAreaPlumbing.UseVisualStyleBackColor = True
        '
        'CheckBoxAreaAppliances
        '
        Me.CheckBoxAreaAppliances.AutoSize = True
        Me.CheckBoxAreaAppliances.Location = New System.Drawing.Point(15, 85)
        Me.CheckBoxAreaAppliances.Name = "CheckBoxAreaAppliances"
        Me.CheckBoxAreaAppliances.Size = New System.Drawing.Size(153, 20)
        Me.CheckBoxAreaAppliances.TabIndex = 2
        Me.CheckBoxAreaAppliances.Tag = "2"
        Me.CheckBoxAreaAppliances.Text = "Electrical Appliances"
        Me.CheckBoxAreaAppliances.UseVisualStyleBackColor = True
        '
        'CheckBoxAreaWalls
        '
        Me.CheckBoxAreaWalls.AutoSize = True
        Me.CheckBoxAreaWalls.Location = New System.Drawing.Point(15, 62)
        Me.CheckBoxAreaWalls.Name = "CheckBoxAreaWalls"
        Me.CheckBoxAreaWalls.Size = New System.Drawing.Size(161, 20)
        Me.CheckBoxAreaWalls.TabIndex = 1
        Me.CheckBoxAreaWalls.Tag = "1"
        Me.CheckBoxAreaWalls.Text = "Walls/Windows/Doors"
        Me.CheckBoxAreaWalls.UseVisualStyleBackColor = True
        '
        'CheckBoxAreaDrawing
        '
        Me.CheckBoxAreaDrawing.AutoSize = True
        Me.CheckBoxAreaDrawing.Location = New System.Drawing.Point(15, 39)
        Me.CheckBoxAreaDrawing.Name = "CheckBoxAreaDrawing"
        Me.CheckBoxAreaDrawing.Size = New System.Drawing.Size(108, 20)
        Me.CheckBoxAreaDrawing.TabIndex = 0
        Me.CheckBoxAreaDrawing.Tag = "0"
        Me.CheckBoxAreaDrawing.Text = "Drawing Area"
        Me.CheckBoxAreaDrawing.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(353, 25)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Display Areas"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelProperties4
        '
        Me.PanelProperties4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProperties4.Controls.Add(Me.NumericUpDownRotation)
        Me.PanelProperties4.Controls.Add(Me.ButtonAngleReSet)
        Me.PanelProperties4.Controls.Add(Me.LabelAngle)
        Me.PanelProperties4.Controls.Add(Me.ButtonAngleSetDegrees)
        Me.PanelProperties4.Controls.Add(Me.Panelangle)
        Me.PanelProperties4.Controls.Add(Me.Label4)
        Me.PanelProperties4.Location = New System.Drawing.Point(-1, 551)
        Me.PanelProperties4.Name = "PanelProperties4"
        Me.PanelProperties4.Size = New System.Drawing.Size(353, 140)
        Me.PanelProperties4.TabIndex = 4
        '
        'NumericUpDownRotation
        '
        Me.NumericUpDownRotation.Location = New System.Drawing.Point(153, 102)
        Me.NumericUpDownRotation.Maximum = New Decimal(New Integer() {359, 0, 0, 0})
        Me.NumericUpDownRotation.Name = "NumericUpDownRotation"
        Me.NumericUpDownRotation.Size = New System.Drawing.Size(48, 22)
        Me.NumericUpDownRotation.TabIndex = 2
        '
        'ButtonAngleReSet
        '
        Me.ButtonAngleReSet.Location = New System.Drawing.Point(16, 100)
        Me.ButtonAngleReSet.Name = "ButtonAngleReSet"
        Me.ButtonAngleReSet.Size = New System.Drawing.Size(64, 24)
        Me.ButtonAngleReSet.TabIndex = 0
        Me.ButtonAngleReSet.Text = "Reset"
        Me.ButtonAngleReSet.UseVisualStyleBackColor = True
        '
        'LabelAngle
        '
        Me.LabelAngle.AutoEllipsis = True
        Me.LabelAngle.Location = New System.Drawing.Point(24, 37)
        Me.LabelAngle.Name = "LabelAngle"
        Me.LabelAngle.Size = New System.Drawing.Size(177, 16)
        Me.LabelAngle.TabIndex = 16
        '
        'ButtonAngleSetDegrees
        '
        Me.ButtonAngleSetDegrees.Location = New System.Drawing.Point(86, 100)
        Me.ButtonAngleSetDegrees.Name = "ButtonAngleSetDegrees"
        Me.ButtonAngleSetDegrees.Size = New System.Drawing.Size(64, 24)
        Me.ButtonAngleSetDegrees.TabIndex = 1
        Me.ButtonAngleSetDegrees.Text = "Set"
        Me.ButtonAngleSetDegrees.UseVisualStyleBackColor = True
        '
        'Panelangle
        '
        Me.Panelangle.Controls.Add(Me.ToolStripAngle)
        Me.Panelangle.Location = New System.Drawing.Point(14, 62)
        Me.Panelangle.Name = "Panelangle"
        Me.Panelangle.Size = New System.Drawing.Size(314, 40)
        Me.Panelangle.TabIndex = 10
        '
        'ToolStripAngle
        '
        Me.ToolStripAngle.AllowMerge = False
        Me.ToolStripAngle.AutoSize = False
        Me.ToolStripAngle.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripAngle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripAngle.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripAngle.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripAngle.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStripAngle.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonRotateCW1, Me.ToolStripButtonRotateCCW1, Me.ToolStripButtonRotateCW15, Me.ToolStripButtonRotateCCW15, Me.ToolStripButtonRotateCW45, Me.ToolStripButtonRotateCCW45, Me.ToolStripButtonRotateCW90, Me.ToolStripButtonRotateCCW90})
        Me.ToolStripAngle.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripAngle.Name = "ToolStripAngle"
        Me.ToolStripAngle.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripAngle.Size = New System.Drawing.Size(314, 40)
        Me.ToolStripAngle.TabIndex = 0
        '
        'ToolStripButtonRotateCW1
        '
        Me.ToolStripButtonRotateCW1.AutoSize = False
        Me.ToolStripButtonRotateCW1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCW1.Image = CType(resources.GetObject("ToolStripButtonRotateCW1.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCW1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCW1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCW1.Margin = New System.Windows.Forms.Padding(0, 1, -2, 2)
        Me.ToolStripButtonRotateCW1.Name = "ToolStripButtonRotateCW1"
        Me.ToolStripButtonRotateCW1.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCW1.Tag = "-1"
        Me.ToolStripButtonRotateCW1.ToolTipText = "Rotate Image 1 Degree Clockwise"
        '
        'ToolStripButtonRotateCCW1
        '
        Me.ToolStripButtonRotateCCW1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCCW1.Image = CType(resources.GetObject("ToolStripButtonRotateCCW1.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCCW1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCCW1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCCW1.Margin = New System.Windows.Forms.Padding(-2, 1, -1, 2)
        Me.ToolStripButtonRotateCCW1.Name = "ToolStripButtonRotateCCW1"
        Me.ToolStripButtonRotateCCW1.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCCW1.Tag = "1"
        Me.ToolStripButtonRotateCCW1.ToolTipText = "Rotate Image 1 Degree Counter Clockwise"
        '
        'ToolStripButtonRotateCW15
        '
        Me.ToolStripButtonRotateCW15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCW15.Image = CType(resources.GetObject("ToolStripButtonRotateCW15.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCW15.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCW15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCW15.Margin = New System.Windows.Forms.Padding(0, 1, -1, 2)
        Me.ToolStripButtonRotateCW15.Name = "ToolStripButtonRotateCW15"
        Me.ToolStripButtonRotateCW15.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCW15.Tag = "-15"
        Me.ToolStripButtonRotateCW15.ToolTipText = "Rotate Image 15 Degrees Clockwise"
        '
        'ToolStripButtonRotateCCW15
        '
        Me.ToolStripButtonRotateCCW15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCCW15.Image = CType(resources.GetObject("ToolStripButtonRotateCCW15.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCCW15.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCCW15.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCCW15.Margin = New System.Windows.Forms.Padding(-1, 1, 3, 2)
        Me.ToolStripButtonRotateCCW15.Name = "ToolStripButtonRotateCCW15"
        Me.ToolStripButtonRotateCCW15.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCCW15.Tag = "15"
        Me.ToolStripButtonRotateCCW15.ToolTipText = "Rotate Image 15 Degrees Counter Clockwise"
        '
        'ToolStripButtonRotateCW45
        '
        Me.ToolStripButtonRotateCW45.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCW45.Image = CType(resources.GetObject("ToolStripButtonRotateCW45.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCW45.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCW45.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCW45.Margin = New System.Windows.Forms.Padding(0, 1, -1, 2)
        Me.ToolStripButtonRotateCW45.Name = "ToolStripButtonRotateCW45"
        Me.ToolStripButtonRotateCW45.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCW45.Tag = "-45"
        Me.ToolStripButtonRotateCW45.ToolTipText = "Rotate Image 45 Degrees Clockwise"
        '
        'ToolStripButtonRotateCCW45
        '
        Me.ToolStripButtonRotateCCW45.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCCW45.Image = CType(resources.GetObject("ToolStripButtonRotateCCW45.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCCW45.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCCW45.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCCW45.Margin = New System.Windows.Forms.Padding(-1, 1, 3, 2)
        Me.ToolStripButtonRotateCCW45.Name = "ToolStripButtonRotateCCW45"
        Me.ToolStripButtonRotateCCW45.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCCW45.Tag = "45"
        Me.ToolStripButtonRotateCCW45.ToolTipText = "Rotate Image 45 Degrees Counter Clockwise"
        '
        'ToolStripButtonRotateCW90
        '
        Me.ToolStripButtonRotateCW90.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCW90.Image = CType(resources.GetObject("ToolStripButtonRotateCW90.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCW90.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCW90.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCW90.Name = "ToolStripButtonRotateCW90"
        Me.ToolStripButtonRotateCW90.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCW90.Tag = "-90"
        Me.ToolStripButtonRotateCW90.ToolTipText = "Rotate Image 90 Degrees Clockwise"
        '
        'ToolStripButtonRotateCCW90
        '
        Me.ToolStripButtonRotateCCW90.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRotateCCW90.Image = CType(resources.GetObject("ToolStripButtonRotateCCW90.Image"), System.Drawing.Image)
        Me.ToolStripButtonRotateCCW90.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRotateCCW90.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRotateCCW90.Name = "ToolStripButtonRotateCCW90"
        Me.ToolStripButtonRotateCCW90.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonRotateCCW90.Tag = "90"
        Me.ToolStripButtonRotateCCW90.ToolTipText = "Rotate Image 90 Degrees Counter Clockwise"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(351, 25)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Angle"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelProperties2
        '
        Me.PanelProperties2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProperties2.Controls.Add(Me.PanelPositionToolbars)
        Me.PanelProperties2.Controls.Add(Me.LabelPositionTop)
        Me.PanelProperties2.Controls.Add(Me.LabelPositionTopLabel)
        Me.PanelProperties2.Controls.Add(Me.LabelPositionLeft)
        Me.PanelProperties2.Controls.Add(Me.LabelPositionLeftLabel)
        Me.PanelProperties2.Controls.Add(Me.LabelPosition)
        Me.PanelProperties2.Location = New System.Drawing.Point(-1, 275)
        Me.PanelProperties2.Name = "PanelProperties2"
        Me.PanelProperties2.Size = New System.Drawing.Size(353, 143)
        Me.PanelProperties2.TabIndex = 2
        '
        'PanelPositionToolbars
        '
        Me.PanelPositionToolbars.Controls.Add(Me.ToolStripPositionMove)
        Me.PanelPositionToolbars.Location = New System.Drawing.Point(14, 94)
        Me.PanelPositionToolbars.Name = "PanelPositionToolbars"
        Me.PanelPositionToolbars.Size = New System.Drawing.Size(331, 40)
        Me.PanelPositionToolbars.TabIndex = 9
        '
        'ToolStripPositionMove
        '
        Me.ToolStripPositionMove.AllowMerge = False
        Me.ToolStripPositionMove.AutoSize = False
        Me.ToolStripPositionMove.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripPositionMove.CanOverflow = False
        Me.ToolStripPositionMove.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripPositionMove.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPositionMove.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPositionMove.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripPositionMoveLeft, Me.ToolStripPositionMoveRight, Me.ToolStripPositionMoveUp, Me.ToolStripPositionMoveDown, Me.ToolStripPositionAlignLowerLeft, Me.ToolStripPositionAlignUpperLeft, Me.ToolStripPositionAlignUpperRight, Me.ToolStripPositionAlignLowerRight, Me.ToolStripPositionAlignCenter})
        Me.ToolStripPositionMove.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripPositionMove.Name = "ToolStripPositionMove"
        Me.ToolStripPositionMove.Size = New System.Drawing.Size(331, 40)
        Me.ToolStripPositionMove.TabIndex = 0
        '
        'ToolStripPositionMoveLeft
        '
        Me.ToolStripPositionMoveLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionMoveLeft.Image = CType(resources.GetObject("ToolStripPositionMoveLeft.Image"), System.Drawing.Image)
        Me.ToolStripPositionMoveLeft.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionMoveLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionMoveLeft.Name = "ToolStripPositionMoveLeft"
        Me.ToolStripPositionMoveLeft.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionMoveLeft.Tag = "1"
        Me.ToolStripPositionMoveLeft.Text = "Move Image Left"
        '
        'ToolStripPositionMoveRight
        '
        Me.ToolStripPositionMoveRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionMoveRight.Image = CType(resources.GetObject("ToolStripPositionMoveRight.Image"), System.Drawing.Image)
        Me.ToolStripPositionMoveRight.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionMoveRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionMoveRight.Name = "ToolStripPositionMoveRight"
        Me.ToolStripPositionMoveRight.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionMoveRight.Tag = "2"
        Me.ToolStripPositionMoveRight.Text = "Move Image Right"
        '
        'ToolStripPositionMoveUp
        '
        Me.ToolStripPositionMoveUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionMoveUp.Image = CType(resources.GetObject("ToolStripPositionMoveUp.Image"), System.Drawing.Image)
        Me.ToolStripPositionMoveUp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionMoveUp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionMoveUp.Name = "ToolStripPositionMoveUp"
        Me.ToolStripPositionMoveUp.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionMoveUp.Tag = "3"
        Me.ToolStripPositionMoveUp.Text = "Move Image Up"
        '
        'ToolStripPositionMoveDown
        '
        Me.ToolStripPositionMoveDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionMoveDown.Image = CType(resources.GetObject("ToolStripPositionMoveDown.Image"), System.Drawing.Image)
        Me.ToolStripPositionMoveDown.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionMoveDown.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionMoveDown.Name = "ToolStripPositionMoveDown"
        Me.ToolStripPositionMoveDown.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionMoveDown.Tag = "4"
        Me.ToolStripPositionMoveDown.Text = "Move Image Down"
        '
        'ToolStripPositionAlignLowerLeft
        '
        Me.ToolStripPositionAlignLowerLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionAlignLowerLeft.Image = CType(resources.GetObject("ToolStripPositionAlignLowerLeft.Image"), System.Drawing.Image)
        Me.ToolStripPositionAlignLowerLeft.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionAlignLowerLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionAlignLowerLeft.Name = "ToolStripPositionAlignLowerLeft"
        Me.ToolStripPositionAlignLowerLeft.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionAlignLowerLeft.Tag = "1"
        Me.ToolStripPositionAlignLowerLeft.Text = "Align Image To Lower Left"
        '
        'ToolStripPositionAlignUpperLeft
        '
        Me.ToolStripPositionAlignUpperLeft.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionAlignUpperLeft.Image = CType(resources.GetObject("ToolStripPositionAlignUpperLeft.Image"), System.Drawing.Image)
        Me.ToolStripPositionAlignUpperLeft.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionAlignUpperLeft.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionAlignUpperLeft.Name = "ToolStripPositionAlignUpperLeft"
        Me.ToolStripPositionAlignUpperLeft.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionAlignUpperLeft.Tag = "2"
        Me.ToolStripPositionAlignUpperLeft.Text = "Align Image To Upper Left"
        '
        'ToolStripPositionAlignUpperRight
        '
        Me.ToolStripPositionAlignUpperRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionAlignUpperRight.Image = CType(resources.GetObject("ToolStripPositionAlignUpperRight.Image"), System.Drawing.Image)
        Me.ToolStripPositionAlignUpperRight.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionAlignUpperRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionAlignUpperRight.Name = "ToolStripPositionAlignUpperRight"
        Me.ToolStripPositionAlignUpperRight.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionAlignUpperRight.Tag = "3"
        Me.ToolStripPositionAlignUpperRight.Text = "Align Image To Upper Right"
        '
        'ToolStripPositionAlignLowerRight
        '
        Me.ToolStripPositionAlignLowerRight.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionAlignLowerRight.Image = CType(resources.GetObject("ToolStripPositionAlignLowerRight.Image"), System.Drawing.Image)
        Me.ToolStripPositionAlignLowerRight.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionAlignLowerRight.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionAlignLowerRight.Name = "ToolStripPositionAlignLowerRight"
        Me.ToolStripPositionAlignLowerRight.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripPositionAlignLowerRight.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionAlignLowerRight.Tag = "4"
        Me.ToolStripPositionAlignLowerRight.Text = "Align Image To Lower Right"
        '
        'ToolStripPositionAlignCenter
        '
        Me.ToolStripPositionAlignCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionAlignCenter.Image = CType(resources.GetObject("ToolStripPositionAlignCenter.Image"), System.Drawing.Image)
        Me.ToolStripPositionAlignCenter.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionAlignCenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionAlignCenter.Name = "ToolStripPositionAlignCenter"
        Me.ToolStripPositionAlignCenter.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.ToolStripPositionAlignCenter.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionAlignCenter.Tag = "5"
        Me.ToolStripPositionAlignCenter.Text = "Align Image To Center"
        '
        'LabelPositionTop
        '
        Me.LabelPositionTop.AutoEllipsis = True
        Me.LabelPositionTop.Location = New System.Drawing.Point(52, 65)
        Me.LabelPositionTop.Name = "LabelPositionTop"
        Me.LabelPositionTop.Size = New System.Drawing.Size(189, 16)
        Me.LabelPositionTop.TabIndex = 8
        '
        'LabelPositionTopLabel
        '
        Me.LabelPositionTopLabel.AutoSize = True
        Me.LabelPositionTopLabel.Location = New System.Drawing.Point(13, 65)
        Me.LabelPositionTopLabel.Name = "LabelPositionTopLabel"
        Me.LabelPositionTopLabel.Size = New System.Drawing.Size(36, 16)
        Me.LabelPositionTopLabel.TabIndex = 7
        Me.LabelPositionTopLabel.Text = "Top:"
        '
        'LabelPositionLeft
        '
        Me.LabelPositionLeft.AutoEllipsis = True
        Me.LabelPositionLeft.Location = New System.Drawing.Point(52, 41)
        Me.LabelPositionLeft.Name = "LabelPositionLeft"
        Me.LabelPositionLeft.Size = New System.Drawing.Size(189, 16)
        Me.LabelPositionLeft.TabIndex = 6
        '
        'LabelPositionLeftLabel
        '
        Me.LabelPositionLeftLabel.AutoSize = True
        Me.LabelPositionLeftLabel.Location = New System.Drawing.Point(13, 41)
        Me.LabelPositionLeftLabel.Name = "LabelPositionLeftLabel"
        Me.LabelPositionLeftLabel.Size = New System.Drawing.Size(32, 16)
        Me.LabelPositionLeftLabel.TabIndex = 5
        Me.LabelPositionLeftLabel.Text = "Left:"
        '
        'LabelPosition
        '
        Me.LabelPosition.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelPosition.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPosition.Location = New System.Drawing.Point(0, 0)
        Me.LabelPosition.Name = "LabelPosition"
        Me.LabelPosition.Size = New System.Drawing.Size(351, 25)
        Me.LabelPosition.TabIndex = 0
        Me.LabelPosition.Text = "Position"
        Me.LabelPosition.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PanelProperties1
        '
        Me.PanelProperties1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelProperties1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProperties1.Controls.Add(Me.LabelImagePaper)
        Me.PanelProperties1.Controls.Add(Me.LabelImageFileName)
        Me.PanelProperties1.Controls.Add(Me.ButtonImageRemove)
        Me.PanelProperties1.Controls.Add(Me.ButtonImageBrowse)
        Me.PanelProperties1.Controls.Add(Me.LabelImage)
        Me.PanelProperties1.Location = New System.Drawing.Point(-1, -2)
        Me.PanelProperties1.Name = "PanelProperties1"
        Me.PanelProperties1.Size = New System.Drawing.Size(353, 126)
        Me.PanelProperties1.TabIndex = 0
        '
        'LabelImagePaper
        '
        Me.LabelImagePaper.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelImagePaper.AutoEllipsis = True
        Me.LabelImagePaper.Location = New System.Drawing.Point(13, 61)
        Me.LabelImagePaper.Name = "LabelImagePaper"
        Me.LabelImagePaper.Size = New System.Drawing.Size(327, 18)
        Me.LabelImagePaper.TabIndex = 5
        Me.LabelImagePaper.Text = "Document Size:"
        '
        'LabelImageFileName
        '
        Me.LabelImageFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelImageFileName.AutoEllipsis = True
        Me.LabelImageFileName.Location = New System.Drawing.Point(13, 37)
        Me.LabelImageFileName.Name = "LabelImageFileName"
        Me.LabelImageFileName.Size = New System.Drawing.Size(332, 18)
        Me.LabelImageFileName.TabIndex = 4
        Me.LabelImageFileName.Text = "File:"
        '
        'ButtonImageRemove
        '
        Me.ButtonImageRemove.Location = New System.Drawing.Point(111, 88)
        Me.ButtonImageRemove.Name = "ButtonImageRemove"
        Me.ButtonImageRemove.Size = New System.Drawing.Size(90, 24)
        Me.ButtonImageRemove.TabIndex = 1
        Me.ButtonImageRemove.Text = "Remove"
        Me.ButtonImageRemove.UseVisualStyleBackColor = True
        '
        'ButtonImageBrowse
        '
        Me.ButtonImageBrowse.Location = New System.Drawing.Point(15, 88)
        Me.ButtonImageBrowse.Name = "ButtonImageBrowse"
        Me.ButtonImageBrowse.Size = New System.Drawing.Size(90, 24)
        Me.ButtonImageBrowse.TabIndex = 0
        Me.ButtonImageBrowse.Text = "Browse..."
        Me.ButtonImageBrowse.UseVisualStyleBackColor = True
        '
        'LabelImage
        '
        Me.LabelImage.BackColor = System.Drawing.SystemColors.ControlLight
        Me.LabelImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelImage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelImage.Location = New System.Drawing.Point(0, 0)
        Me.LabelImage.Name = "LabelImage"
        Me.LabelImage.Size = New System.Drawing.Size(351, 25)
        Me.LabelImage.TabIndex = 1
        Me.LabelImage.Text = "PDF Document"
        Me.LabelImage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Location = New System.Drawing.Point(824, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(254, 667)
        Me.Panel1.TabIndex = 2
        '
        'Button3a
        '
        Me.Button3a.Location = New System.Drawing.Point(15, 151)
        Me.Button3a.Name = "Button3a"
        Me.Button3a.Size = New System.Drawing.Size(117, 24)
        Me.Button3a.TabIndex = 14
        Me.Button3a.Text = "Custom Width..."
        Me.Button3a.UseVisualStyleBackColor = True
        '
        'ButtonSizeCustomeWidth
        '
        Me.ButtonSizeCustomeWidth.Location = New System.Drawing.Point(15, 151)
        Me.ButtonSizeCustomeWidth.Name = "ButtonSizeCustomeWidth"
        Me.ButtonSizeCustomeWidth.Size = New System.Drawing.Size(117, 24)
        Me.ButtonSizeCustomeWidth.TabIndex = 14
        Me.ButtonSizeCustomeWidth.Text = "Custom Width..."
        Me.ButtonSizeCustomeWidth.UseVisualStyleBackColor = True
        '
        'ImageListAngle
        '
        Me.ImageListAngle.ImageStream = CType(resources.GetObject("ImageListAngle.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListAngle.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListAngle.Images.SetKeyName(0, "rotate_1.ico")
        Me.ImageListAngle.Images.SetKeyName(1, "rotate_15.ico")
        Me.ImageListAngle.Images.SetKeyName(2, "rotate_22 and half.ico")
        Me.ImageListAngle.Images.SetKeyName(3, "rotate_45.ico")
        Me.ImageListAngle.Images.SetKeyName(4, "rotate_90.ico")
        Me.ImageListAngle.Images.SetKeyName(5, "rotate_180.ico")
        Me.ImageListAngle.Images.SetKeyName(6, "rotate_1_CW.ico")
        Me.ImageListAngle.Images.SetKeyName(7, "rotate_15_CW.ico")
        Me.ImageListAngle.Images.SetKeyName(8, "rotate_22 and half_CW.ico")
        Me.ImageListAngle.Images.SetKeyName(9, "rotate_45_CW.ico")
        Me.ImageListAngle.Images.SetKeyName(10, "rotate_90_CW.ico")
        Me.ImageListAngle.Images.SetKeyName(11, "rotate_180_CW.ico")
        '
        'VectorDrawBaseControl1
        '
        Me.VectorDrawBaseControl1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.VectorDrawBaseControl1.AllowDrop = True
        Me.VectorDrawBaseControl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.VectorDrawBaseControl1.Location = New System.Drawing.Point(3, -15)
        Me.VectorDrawBaseControl1.Name = "VectorDrawBaseControl1"
        Me.VectorDrawBaseControl1.Size = New System.Drawing.Size(65, 94)
        Me.VectorDrawBaseControl1.TabIndex = 3
        Me.VectorDrawBaseControl1.Visible = False
        '
        'PanelZoomBar
        '
        Me.PanelZoomBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelZoomBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelZoomBar.Controls.Add(Me.PanelZoomContainer)
        Me.PanelZoomBar.Location = New System.Drawing.Point(0, 0)
        Me.PanelZoomBar.Name = "PanelZoomBar"
        Me.PanelZoomBar.Size = New System.Drawing.Size(740, 40)
        Me.PanelZoomBar.TabIndex = 5
        '
        'PanelZoomContainer
        '
        Me.PanelZoomContainer.Controls.Add(Me.ToolStripZoom)
        Me.PanelZoomContainer.Location = New System.Drawing.Point(307, 0)
        Me.PanelZoomContainer.Name = "PanelZoomContainer"
        Me.PanelZoomContainer.Size = New System.Drawing.Size(144, 40)
        Me.PanelZoomContainer.TabIndex = 2
        '
        'ToolStripZoom
        '
        Me.ToolStripZoom.AutoSize = False
        Me.ToolStripZoom.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripZoom.CanOverflow = False
        Me.ToolStripZoom.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripZoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripZoom.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripZoom.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripZoom.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripZoom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonZoomIn, Me.ToolStripButtonZoomOut, Me.ToolStripButtonZoomFit})
        Me.ToolStripZoom.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripZoom.Name = "ToolStripZoom"
        Me.ToolStripZoom.Size = New System.Drawing.Size(150, 40)
        Me.ToolStripZoom.TabIndex = 2
        '
        'ToolStripButtonZoomIn
        '
        Me.ToolStripButtonZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomIn.Image = CType(resources.GetObject("ToolStripButtonZoomIn.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomIn.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomIn.Name = "ToolStripButtonZoomIn"
        Me.ToolStripButtonZoomIn.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonZoomIn.Tag = "1"
        Me.ToolStripButtonZoomIn.ToolTipText = "Zoom In"
        '
        'ToolStripButtonZoomOut
        '
        Me.ToolStripButtonZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomOut.Image = CType(resources.GetObject("ToolStripButtonZoomOut.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomOut.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomOut.Name = "ToolStripButtonZoomOut"
        Me.ToolStripButtonZoomOut.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonZoomOut.Tag = "2"
        Me.ToolStripButtonZoomOut.ToolTipText = "Zoom Out"
        '
        'ToolStripButtonZoomFit
        '
        Me.ToolStripButtonZoomFit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomFit.Image = CType(resources.GetObject("ToolStripButtonZoomFit.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomFit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonZoomFit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomFit.Name = "ToolStripButtonZoomFit"
        Me.ToolStripButtonZoomFit.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripButtonZoomFit.Tag = "3"
        Me.ToolStripButtonZoomFit.ToolTipText = "Fit To Screen"
        '
        'PanelBottomBar
        '
        Me.PanelBottomBar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelBottomBar.Controls.Add(Me.XtraTabControl1)
        Me.PanelBottomBar.Controls.Add(Me.ButtonCancel)
        Me.PanelBottomBar.Controls.Add(Me.ButtonOk)
        Me.PanelBottomBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottomBar.Location = New System.Drawing.Point(0, 1013)
        Me.PanelBottomBar.Name = "PanelBottomBar"
        Me.PanelBottomBar.Size = New System.Drawing.Size(1092, 49)
        Me.PanelBottomBar.TabIndex = 0
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(164, 10)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 26)
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(83, 10)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 26)
        Me.ButtonOk.TabIndex = 0
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'PanelStatus
        '
        Me.PanelStatus.BackColor = System.Drawing.SystemColors.Control
        Me.PanelStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelStatus.Controls.Add(Me.LabelStatus)
        Me.PanelStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelStatus.Location = New System.Drawing.Point(12, 181)
        Me.PanelStatus.Name = "PanelStatus"
        Me.PanelStatus.Size = New System.Drawing.Size(273, 70)
        Me.PanelStatus.TabIndex = 7
        Me.PanelStatus.Visible = False
        '
        'LabelStatus
        '
        Me.LabelStatus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelStatus.Location = New System.Drawing.Point(8, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(261, 68)
        Me.LabelStatus.TabIndex = 0
        Me.LabelStatus.Text = "Loading Image ..."
        Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelProgress
        '
        Me.PanelProgress.BackColor = System.Drawing.SystemColors.Control
        Me.PanelProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelProgress.Controls.Add(Me.ProgressBarProgress)
        Me.PanelProgress.Controls.Add(Me.LabelProgress)
        Me.PanelProgress.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelProgress.Location = New System.Drawing.Point(12, 277)
        Me.PanelProgress.Name = "PanelProgress"
        Me.PanelProgress.Size = New System.Drawing.Size(273, 69)
        Me.PanelProgress.TabIndex = 8
        Me.PanelProgress.Visible = False
        '
        'ProgressBarProgress
        '
        Me.ProgressBarProgress.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBarProgress.Location = New System.Drawing.Point(-1, 35)
        Me.ProgressBarProgress.Name = "ProgressBarProgress"
        Me.ProgressBarProgress.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ProgressBarProgress.Properties.Step = 5
        Me.ProgressBarProgress.Size = New System.Drawing.Size(273, 33)
        Me.ProgressBarProgress.TabIndex = 2
        '
        'LabelProgress
        '
        Me.LabelProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelProgress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelProgress.Location = New System.Drawing.Point(14, 6)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(246, 23)
        Me.LabelProgress.TabIndex = 0
        Me.LabelProgress.Text = "Loading Image ..."
        Me.LabelProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(201, 65)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 9
        Me.Button2.Text = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'TimerStartUp
        '
        Me.TimerStartUp.Interval = 500
        '
        'TimerAutoShutDown
        '
        Me.TimerAutoShutDown.Interval = 3000
        '
        'VDMain
        '
        Me.VDMain.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.VDMain.Location = New System.Drawing.Point(84, 98)
        Me.VDMain.Margin = New System.Windows.Forms.Padding(9, 7, 9, 7)
        Me.VDMain.Name = "VDMain"
        Me.VDMain.ShowLayoutPopupMenu = False
        Me.VDMain.Size = New System.Drawing.Size(443, 390)
        Me.VDMain.TabIndex = 10
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(282, 65)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(363, 65)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 12
        Me.Button4.Text = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(444, 65)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 13
        Me.Button5.Text = "Button5"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'PanelMainCover
        '
        Me.PanelMainCover.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.PanelMainCover.Location = New System.Drawing.Point(145, 107)
        Me.PanelMainCover.Name = "PanelMainCover"
        Me.PanelMainCover.Size = New System.Drawing.Size(535, 364)
        Me.PanelMainCover.TabIndex = 14
        Me.PanelMainCover.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 371)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(158, 190)
        Me.TextBox1.TabIndex = 88
        Me.TextBox1.Visible = False
        '
        'XtraTabControl1
        '
        Me.XtraTabControl1.Location = New System.Drawing.Point(113, 28)
        Me.XtraTabControl1.Name = "XtraTabControl1"
        Me.XtraTabControl1.SelectedTabPage = Me.XtraTabPage1
        Me.XtraTabControl1.Size = New System.Drawing.Size(300, 300)
        Me.XtraTabControl1.TabIndex = 2
        Me.XtraTabControl1.TabPages.AddRange(New DevExpress.XtraTab.XtraTabPage() {Me.XtraTabPage1, Me.XtraTabPage2})
        '
        'XtraTabPage1
        '
        Me.XtraTabPage1.Name = "XtraTabPage1"
        Me.XtraTabPage1.Size = New System.Drawing.Size(298, 275)
        Me.XtraTabPage1.Text = "XtraTabPage1"
        '
        'XtraTabPage2
        '
        Me.XtraTabPage2.Name = "XtraTabPage2"
        Me.XtraTabPage2.Size = New System.Drawing.Size(298, 275)
        Me.XtraTabPage2.Text = "XtraTabPage2"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1092, 1062)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.PanelStatus)
        Me.Controls.Add(Me.PanelProgress)
        Me.Controls.Add(Me.PanelMainCover)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.VDMain)
        Me.Controls.Add(Me.PanelBottomBar)
        Me.Controls.Add(Me.PanelProperties)
        Me.Controls.Add(Me.PanelZoomBar)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(600, 400)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Background Image Editor"
        Me.PanelProperties.ResumeLayout(False)
        Me.PanelProperties8.ResumeLayout(False)
        Me.PanelProperties7.ResumeLayout(False)
        Me.PanelProperties7.PerformLayout()
        CType(Me.TextEditScaleRatioRight.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelProperties5.ResumeLayout(False)
        Me.PanelProperties3.ResumeLayout(False)
        Me.PanelProperties3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.ToolStripPositionSize.ResumeLayout(False)
        Me.ToolStripPositionSize.PerformLayout()
        Me.PanelProperties6.ResumeLayout(False)
        Me.PanelProperties6.PerformLayout()
        Me.PanelProperties4.ResumeLayout(False)
        CType(Me.NumericUpDownRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panelangle.ResumeLayout(False)
        Me.ToolStripAngle.ResumeLayout(False)
        Me.ToolStripAngle.PerformLayout()
        Me.PanelProperties2.ResumeLayout(False)
        Me.PanelProperties2.PerformLayout()
        Me.PanelPositionToolbars.ResumeLayout(False)
        Me.ToolStripPositionMove.ResumeLayout(False)
        Me.ToolStripPositionMove.PerformLayout()
        Me.PanelProperties1.ResumeLayout(False)
        Me.PanelZoomBar.ResumeLayout(False)
        Me.PanelZoomContainer.ResumeLayout(False)
        Me.ToolStripZoom.ResumeLayout(False)
        Me.ToolStripZoom.PerformLayout()
        Me.PanelBottomBar.ResumeLayout(False)
        Me.PanelStatus.ResumeLayout(False)
        Me.PanelProgress.ResumeLayout(False)
        CType(Me.ProgressBarProgress.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XtraTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.XtraTabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
