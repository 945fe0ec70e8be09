<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormImageViewer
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
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.PictureBoxImage = New System.Windows.Forms.PictureBox()
        Me.TimerResizeForm = New System.Windows.Forms.Timer(Me.components)
        Me.PanelResolutionContainer = New System.Windows.Forms.Panel()
        Me.LabelResolution = New System.Windows.Forms.Label()
        Me.PanelResolution = New System.Windows.Forms.Panel()
        Me.ComboBoxDPI = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBoxImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelResolutionContainer.SuspendLayout()
        Me.PanelResolution.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(483, 498)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(5)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(100, 32)
        Me.ButtonCancel.TabIndex = 19
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.Location = New System.Drawing.Point(373, 498)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(5)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(100, 32)
        Me.ButtonOk.TabIndex = 18
        Me.ButtonOk.Text = "Ok"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'PictureBoxImage
        '
        Me.PictureBoxImage.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBoxImage.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBoxImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBoxImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxImage.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxImage.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBoxImage.Name = "PictureBoxImage"
        Me.PictureBoxImage.Size = New System.Drawing.Size(739, 433)
        Me.PictureBoxImage.TabIndex = 20
        Me.PictureBoxImage.TabStop = False
        '
        'TimerResizeForm
        '
        Me.TimerResizeForm.Interval = 10
        '
        'PanelResolutionContainer
        '
        Me.PanelResolutionContainer.Controls.Add(Me.LabelResolution)
        Me.PanelResolutionContainer.Controls.Add(Me.PanelResolution)
        Me.PanelResolutionContainer.Location = New System.Drawing.Point(245, 440)
        Me.PanelResolutionContainer.Name = "PanelResolutionContainer"
        Me.PanelResolutionContainer.Size = New System.Drawing.Size(228, 25)
        Me.PanelResolutionContainer.TabIndex = 22
        '
        'LabelResolution
        '
        Me.LabelResolution.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResolution.Location = New System.Drawing.Point(0, -2)
        Me.LabelResolution.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelResolution.Name = "LabelResolution"
        Me.LabelResolution.Size = New System.Drawing.Size(119, 28)
        Me.LabelResolution.TabIndex = 14
        Me.LabelResolution.Text = "Editing Resolution:"
        Me.LabelResolution.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelResolution
        '
        Me.PanelResolution.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelResolution.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelResolution.Controls.Add(Me.ComboBoxDPI)
        Me.PanelResolution.Location = New System.Drawing.Point(120, 0)
        Me.PanelResolution.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelResolution.Name = "PanelResolution"
        Me.PanelResolution.Size = New System.Drawing.Size(106, 25)
        Me.PanelResolution.TabIndex = 12
        '
        'ComboBoxDPI
        '
        Me.ComboBoxDPI.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxDPI.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxDPI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ComboBoxDPI.FormattingEnabled = True
        Me.ComboBoxDPI.Items.AddRange(New Object() {"72 DPI", "96 DPI", "150 DPI", "300 DPI", "450 DPI", "600 DPI", "900 DPI"})
        Me.ComboBoxDPI.Location = New System.Drawing.Point(0, 0)
        Me.ComboBoxDPI.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBoxDPI.Name = "ComboBoxDPI"
        Me.ComboBoxDPI.Size = New System.Drawing.Size(104, 24)
        Me.ComboBoxDPI.TabIndex = 3
        '
        'FormImageViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(739, 554)
        Me.Controls.Add(Me.PanelResolutionContainer)
        Me.Controls.Add(Me.PictureBoxImage)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(661, 484)
        Me.Name = "FormImageViewer"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Image Selector"
        CType(Me.PictureBoxImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelResolutionContainer.ResumeLayout(False)
        Me.PanelResolution.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOk As Button
    Friend WithEvents PictureBoxImage As PictureBox
    Friend WithEvents TimerResizeForm As Timer
    Friend WithEvents PanelResolutionContainer As Panel
    Friend WithEvents LabelResolution As Label
    Friend WithEvents PanelResolution As Panel
    Friend WithEvents ComboBoxDPI As ComboBox
End Class
