Imports VectorDraw.Professional.Control
Imports VectorDraw.Professional.PlotStyles
Imports vdScrollableControl
Imports DevExpress.XtraEditors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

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

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents PanelProperties As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelProperties3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PanelProperties6 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PanelProperties4 As System.Windows.Forms.Panel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PanelProperties1 As System.Windows.Forms.Panel
    Friend WithEvents LabelImage As System.Windows.Forms.Label
    Friend WithEvents ButtonImageRemove As System.Windows.Forms.Button
    Friend WithEvents ButtonImageBrowse As System.Windows.Forms.Button
    Friend WithEvents LabelImageFileName As System.Windows.Forms.Label
    Friend WithEvents LabelSizeHeight As System.Windows.Forms.Label
    Friend WithEvents LabelSizeHeightLabel As System.Windows.Forms.Label
    Friend WithEvents LabelSizeWidth As System.Windows.Forms.Label
    Friend WithEvents LabelSizeWidthLabel As System.Windows.Forms.Label
    Friend WithEvents PanelProperties2 As System.Windows.Forms.Panel
    Friend WithEvents PanelPositionToolbars As System.Windows.Forms.Panel
    Friend WithEvents ToolStripPositionMove As System.Windows.Forms.ToolStrip
    Friend WithEvents LabelPositionTop As System.Windows.Forms.Label
    Friend WithEvents LabelPositionTopLabel As System.Windows.Forms.Label
    Friend WithEvents LabelPositionLeft As System.Windows.Forms.Label
    Friend WithEvents LabelPositionLeftLabel As System.Windows.Forms.Label
    Friend WithEvents LabelPosition As System.Windows.Forms.Label
    Friend WithEvents ToolStripPositionMoveLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPositionMoveRight As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPositionMoveUp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPositionMoveDown As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPositionAlignLowerLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPositionAlignUpperLeft As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPositionAlignUpperRight As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ToolStripPositionSize As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSizeIncrease As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSizeDecrease As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSizeToWidth As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSizeToHeight As System.Windows.Forms.ToolStripButton
    Friend WithEvents ButtonAngleSetDegrees As System.Windows.Forms.Button
    Friend WithEvents Panelangle As System.Windows.Forms.Panel
    Friend WithEvents ToolStripAngle As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonRotateCW1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRotateCW15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRotateCW45 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRotateCW90 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button3a As System.Windows.Forms.Button
    Friend WithEvents ButtonSizeCustomeWidth As System.Windows.Forms.Button
    Friend WithEvents ImageListAngle As System.Windows.Forms.ImageList
    Friend WithEvents CheckBoxAreaStructured As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAreaPower As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAreaPlumbing As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAreaAppliances As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAreaWalls As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAreaDrawing As System.Windows.Forms.CheckBox
    Friend WithEvents VectorDrawBaseControl1 As VectorDrawBaseControl
    Friend WithEvents PanelZoomBar As System.Windows.Forms.Panel
    Friend WithEvents PanelZoomContainer As System.Windows.Forms.Panel
    Friend WithEvents ToolStripZoom As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonZoomIn As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomFit As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelBottomBar As System.Windows.Forms.Panel
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PanelStatus As System.Windows.Forms.Panel
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents ToolStripPositionAlignLowerRight As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripPositionAlignCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents LabelAngle As System.Windows.Forms.Label
    Friend WithEvents ToolStripButtonRotateCCW1 As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolStripButtonRotateCCW15 As ToolStripButton
    Friend WithEvents ToolStripButtonRotateCCW45 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRotateCCW90 As System.Windows.Forms.ToolStripButton
    Friend WithEvents NumericUpDownRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonAngleReSet As System.Windows.Forms.Button
    Friend WithEvents PanelProgress As System.Windows.Forms.Panel
    Friend WithEvents LabelProgress As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ProgressBarProgress As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents TimerStartUp As System.Windows.Forms.Timer
    Friend WithEvents PanelProperties5 As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxExportDPI As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents PanelProperties7 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMarginVertical As System.Windows.Forms.TextBox
    Friend WithEvents txtMarginHorizontal As System.Windows.Forms.TextBox
    Friend WithEvents lblMarginVertical As System.Windows.Forms.Label
    Friend WithEvents lblMarginHorizontal As System.Windows.Forms.Label
    Friend WithEvents ButtonVerticalMarginClear As System.Windows.Forms.Button
    Friend WithEvents ButtonHorizontalMarginClear As System.Windows.Forms.Button
    Friend WithEvents ComboBoxScaleRatio As System.Windows.Forms.ComboBox
    Friend WithEvents LabelScaleRatioLeft As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxtPageName As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextEditScaleRatioRight As TextEdit
    Friend WithEvents LabelImagePaper As Label
    Friend WithEvents TimerAutoShutDown As Timer
    Friend WithEvents VDMain As vdScrollableControl.vdScrollableControl
    Friend WithEvents PanelProperties8 As Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents LabelEditingResolution As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents PanelMainCover As Panel
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents XtraTabControl1 As DevExpress.XtraTab.XtraTabControl
    Friend WithEvents XtraTabPage1 As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents XtraTabPage2 As DevExpress.XtraTab.XtraTabPage
End Class
