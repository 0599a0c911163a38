Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents TSB_Print As System.Windows.Forms.ToolStripButton
    Public WithEvents TSB_PrintPreview As System.Windows.Forms.ToolStripButton
    Public WithEvents TSB_IOR As System.Windows.Forms.ToolStripDropDownButton
    Public WithEvents TSB_IOR_Box As System.Windows.Forms.ToolStripTextBox
    Public WithEvents TSB_DBOffset As System.Windows.Forms.ToolStripDropDownButton
    Public WithEvents TSB_DBOffset_Box As System.Windows.Forms.ToolStripTextBox
    Public WithEvents TSB_Unit_Km As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSB_Unit_Kf As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSB_Unit_Mi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSB_Zoom_1x As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSB_Zoom_2x As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents TSB_Zoom_4x As System.Windows.Forms.ToolStripMenuItem
End Class
