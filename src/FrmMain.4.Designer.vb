Partial Class FrmMain
    Inherits System.Windows.Forms.Form


    Public WithEvents ToolStripButtonRotateCCW15 As ToolStripButton
End Class
