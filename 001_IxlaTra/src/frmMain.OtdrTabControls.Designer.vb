Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ColumnNumber As ColumnHeader
    Friend WithEvents ColumnPF As ColumnHeader
    Friend WithEvents ColumnDistance As ColumnHeader
    Friend WithEvents ColumnSplice As ColumnHeader
    Friend WithEvents Column2pt As ColumnHeader
    Friend WithEvents ColumnDBperKM As ColumnHeader
    Friend WithEvents ColumnType As ColumnHeader
    Private WithEvents OTDR_Map As ZedGraph.ZedGraphControl
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents VScrollBar1 As VScrollBar
    Private WithEvents OTDR_Graph As ZedGraph.ZedGraphControl
    Friend WithEvents HScrollBar1 As HScrollBar
    Friend WithEvents TabControl2 As TabControl
    Friend WithEvents Tab_Identification As TabPage
    Friend WithEvents Tab_Summary As TabPage
    Friend WithEvents Tab_Thresholds As TabPage
    Friend WithEvents Tab_EventTable As TabPage
    Friend WithEvents Tab_Schematic As TabPage
    Friend WithEvents PictureBox_Schematic As PictureBox
    Friend WithEvents Panel_OTDRGraph As Panel
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents Event_ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ThisEvent_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ModifyEvent_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RemoveEvent_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetEndEvent_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RecalculateEventLoss_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ThisSpan_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetLaunch_ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTip_MouseWheelMode As ToolTip
    Private WithEvents OTDR_Preview As ZedGraph.ZedGraphControl
    Friend WithEvents Tab_Measurements As TabPage
    Friend WithEvents FileListColumn_Pass As ColumnHeader
    Friend WithEvents Column_ProjectName As ColumnHeader
    Friend WithEvents Column_NumFiles As ColumnHeader
    Friend WithEvents Column_Date As ColumnHeader
    Friend WithEvents Panel_ProjectProperties As Panel
    Friend WithEvents Label_ProjectName As Label
    Friend WithEvents Label_ProjectWavelengthStatic As Label
    Friend WithEvents Label_ProjectRangeStatic As Label
    Friend WithEvents Label_ProjectPulsewidthStatic As Label
End Class
