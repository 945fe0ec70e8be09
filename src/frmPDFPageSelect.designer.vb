<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPDFPageSelect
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPDFPageSelect))
        Me.PicPDF = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.PanelStatus = New System.Windows.Forms.Panel()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.PanelExportResolution = New System.Windows.Forms.Panel()
        Me.ComboBoxEditingDPI = New System.Windows.Forms.ComboBox()
        Me.LabelExportResolution = New System.Windows.Forms.Label()
        Me.TimerResizeForm = New System.Windows.Forms.Timer(Me.components)
        Me.PanelPageNumbersOuterContainer = New System.Windows.Forms.Panel()
        Me.PanelPageNumbersInnerContainer = New System.Windows.Forms.Panel()
        Me.PanelEditingResolutionContainer = New System.Windows.Forms.Panel()
        Me.ToolStripPageNumbers = New System.Windows.Forms.ToolStrip()
        Me.ToolStripPositionMoveFirst = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionMoveLeft = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabelPageNumbers = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripPositionMoveRight = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripPositionMoveLast = New System.Windows.Forms.ToolStripButton()
        CType(Me.PicPDF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelStatus.SuspendLayout()
        Me.PanelExportResolution.SuspendLayout()
        Me.PanelPageNumbersOuterContainer.SuspendLayout()
        Me.PanelEditingResolutionContainer.SuspendLayout()
        Me.ToolStripPageNumbers.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicPDF
        '
        Me.PicPDF.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PicPDF.BackColor = System.Drawing.Color.White
        Me.PicPDF.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicPDF.Location = New System.Drawing.Point(0, 0)
        Me.PicPDF.Margin = New System.Windows.Forms.Padding(4)
        Me.PicPDF.Name = "PicPDF"
        Me.PicPDF.Size = New System.Drawing.Size(1071, 468)
        Me.PicPDF.TabIndex = 0
        Me.PicPDF.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(32, 22)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(168, 47)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'PanelStatus
        '
        Me.PanelStatus.BackColor = System.Drawing.Color.White
        Me.PanelStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelStatus.Controls.Add(Me.LabelStatus)
        Me.PanelStatus.Location = New System.Drawing.Point(43, 257)
        Me.PanelStatus.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelStatus.Name = "PanelStatus"
        Me.PanelStatus.Size = New System.Drawing.Size(313, 50)
        Me.PanelStatus.TabIndex = 7
        Me.PanelStatus.Visible = False
        '
        'LabelStatus
        '
        Me.LabelStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStatus.Location = New System.Drawing.Point(0, 0)
        Me.LabelStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(311, 48)
        Me.LabelStatus.TabIndex = 0
        Me.LabelStatus.Text = "Updating Page ..."
        Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(535, 554)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(100, 32)
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(427, 554)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(100, 32)
        Me.ButtonOk.TabIndex = 3
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'PanelExportResolution
        '
        Me.PanelExportResolution.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelExportResolution.Controls.Add(Me.ComboBoxEditingDPI)
        Me.PanelExportResolution.Location = New System.Drawing.Point(148, 0)
        Me.PanelExportResolution.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelExportResolution.Name = "PanelExportResolution"
        Me.PanelExportResolution.Size = New System.Drawing.Size(106, 25)
        Me.PanelExportResolution.TabIndex = 12
        '
        'ComboBoxEditingDPI
        '
        Me.ComboBoxEditingDPI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxEditingDPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxEditingDPI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBoxEditingDPI.FormattingEnabled = True
        Me.ComboBoxEditingDPI.Location = New System.Drawing.Point(0, 0)
        Me.ComboBoxEditingDPI.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxEditingDPI.Name = "ComboBoxEditingDPI"
        Me.ComboBoxEditingDPI.Size = New System.Drawing.Size(104, 24)
        Me.ComboBoxEditingDPI.TabIndex = 2
        '
        'LabelExportResolution
        '
        Me.LabelExportResolution.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelExportResolution.Location = New System.Drawing.Point(4, -2)
        Me.LabelExportResolution.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelExportResolution.Name = "LabelExportResolution"
        Me.LabelExportResolution.Size = New System.Drawing.Size(144, 28)
        Me.LabelExportResolution.TabIndex = 14
        Me.LabelExportResolution.Text = "Editing Resolution:"
        Me.LabelExportResolution.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimerResizeForm
        '
        Me.TimerResizeForm.Interval = 10
        '
        'PanelPageNumbersOuterContainer
        '
        Me.PanelPageNumbersOuterContainer.AutoScroll = True
        Me.PanelPageNumbersOuterContainer.Controls.Add(Me.PanelPageNumbersInnerContainer)
        Me.PanelPageNumbersOuterContainer.Location = New System.Drawing.Point(412, 499)
        Me.PanelPageNumbersOuterContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelPageNumbersOuterContainer.Name = "PanelPageNumbersOuterContainer"
        Me.PanelPageNumbersOuterContainer.Size = New System.Drawing.Size(223, 50)
        Me.PanelPageNumbersOuterContainer.TabIndex = 15
        '
        'PanelPageNumbersInnerContainer
        '
        Me.PanelPageNumbersInnerContainer.Location = New System.Drawing.Point(0, 0)
        Me.PanelPageNumbersInnerContainer.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelPageNumbersInnerContainer.Name = "PanelPageNumbersInnerContainer"
        Me.PanelPageNumbersInnerContainer.Size = New System.Drawing.Size(181, 32)
        Me.PanelPageNumbersInnerContainer.TabIndex = 16
        '
        'PanelEditingResolutionContainer
        '
        Me.PanelEditingResolutionContainer.Controls.Add(Me.LabelExportResolution)
        Me.PanelEditingResolutionContainer.Controls.Add(Me.PanelExportResolution)
        Me.PanelEditingResolutionContainer.Location = New System.Drawing.Point(722, 485)
        Me.PanelEditingResolutionContainer.Name = "PanelEditingResolutionContainer"
        Me.PanelEditingResolutionContainer.Size = New System.Drawing.Size(254, 33)
        Me.PanelEditingResolutionContainer.TabIndex = 16
        '
        'ToolStripPageNumbers
        '
        Me.ToolStripPageNumbers.AllowMerge = False
        Me.ToolStripPageNumbers.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripPageNumbers.CanOverflow = False
        Me.ToolStripPageNumbers.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripPageNumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripPageNumbers.GripMargin = New System.Windows.Forms.Padding(0)
        Me.ToolStripPageNumbers.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPageNumbers.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPageNumbers.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripPositionMoveFirst, Me.ToolStripPositionMoveLeft, Me.ToolStripLabelPageNumbers, Me.ToolStripPositionMoveRight, Me.ToolStripPositionMoveLast})
        Me.ToolStripPageNumbers.Location = New System.Drawing.Point(326, 479)
        Me.ToolStripPageNumbers.Name = "ToolStripPageNumbers"
        Me.ToolStripPageNumbers.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripPageNumbers.Size = New System.Drawing.Size(386, 40)
        Me.ToolStripPageNumbers.TabIndex = 1
        '
        'ToolStripPositionMoveFirst
        '
        Me.ToolStripPositionMoveFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionMoveFirst.Image = CType(resources.GetObject("ToolStripPositionMoveFirst.Image"), System.Drawing.Image)
        Me.ToolStripPositionMoveFirst.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionMoveFirst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionMoveFirst.Name = "ToolStripPositionMoveFirst"
        Me.ToolStripPositionMoveFirst.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionMoveFirst.Tag = "0"
        Me.ToolStripPositionMoveFirst.Text = "ToolStripButton1"
        Me.ToolStripPositionMoveFirst.ToolTipText = "Display First Page"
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
        Me.ToolStripPositionMoveLeft.Text = "ToolStripButton1"
        Me.ToolStripPositionMoveLeft.ToolTipText = "Display Previous Page"
        '
        'ToolStripLabelPageNumbers
        '
        Me.ToolStripLabelPageNumbers.AutoSize = False
        Me.ToolStripLabelPageNumbers.Enabled = False
        Me.ToolStripLabelPageNumbers.Name = "ToolStripLabelPageNumbers"
        Me.ToolStripLabelPageNumbers.Size = New System.Drawing.Size(240, 37)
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
        Me.ToolStripPositionMoveRight.Text = "ToolStripButton2"
        Me.ToolStripPositionMoveRight.ToolTipText = "Display Next Page"
        '
        'ToolStripPositionMoveLast
        '
        Me.ToolStripPositionMoveLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripPositionMoveLast.Image = CType(resources.GetObject("ToolStripPositionMoveLast.Image"), System.Drawing.Image)
        Me.ToolStripPositionMoveLast.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripPositionMoveLast.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripPositionMoveLast.Name = "ToolStripPositionMoveLast"
        Me.ToolStripPositionMoveLast.Size = New System.Drawing.Size(36, 37)
        Me.ToolStripPositionMoveLast.Tag = "3"
        Me.ToolStripPositionMoveLast.Text = "ToolStripButton2"
        Me.ToolStripPositionMoveLast.ToolTipText = "Display Last Page"
        '
        'FrmPDFPageSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1072, 592)
        Me.Controls.Add(Me.PanelEditingResolutionContainer)
        Me.Controls.Add(Me.PanelPageNumbersOuterContainer)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.PanelStatus)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.PicPDF)
        Me.Controls.Add(Me.ToolStripPageNumbers)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(825, 546)
        Me.Name = "FrmPDFPageSelect"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PDF Page Selection"
        CType(Me.PicPDF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelStatus.ResumeLayout(False)
        Me.PanelExportResolution.ResumeLayout(False)
        Me.PanelPageNumbersOuterContainer.ResumeLayout(False)
        Me.PanelEditingResolutionContainer.ResumeLayout(False)
        Me.ToolStripPageNumbers.ResumeLayout(False)
        Me.ToolStripPageNumbers.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicPDF As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents PanelStatus As Panel
    Friend WithEvents LabelStatus As Label
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOk As Button
    Friend WithEvents PanelExportResolution As Panel
    Friend WithEvents LabelExportResolution As Label
    Friend WithEvents TimerResizeForm As Timer
    Friend WithEvents PanelPageNumbersOuterContainer As Panel
    Friend WithEvents PanelPageNumbersInnerContainer As Panel
    Friend WithEvents PanelEditingResolutionContainer As Panel
    Friend WithEvents ToolStripPageNumbers As ToolStrip
    Friend WithEvents ToolStripPositionMoveFirst As ToolStripButton
    Friend WithEvents ToolStripPositionMoveLeft As ToolStripButton
    Friend WithEvents ToolStripLabelPageNumbers As ToolStripLabel
    Friend WithEvents ToolStripPositionMoveRight As ToolStripButton
    Friend WithEvents ToolStripPositionMoveLast As ToolStripButton
    Friend WithEvents ComboBoxEditingDPI As ComboBox
End Class
