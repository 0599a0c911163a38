Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Public WithEvents ScrollTimer_GraphCursorDrag As System.Windows.Forms.Timer
    Public WithEvents ScrollTimer_MapCursorDrag As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LocateOnDiskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents EventContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddEvent_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents LTSContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LTS_CM_AssociateWithTrace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LTS_CM_Cancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tab_Control As System.Windows.Forms.TabControl
    Friend WithEvents OTDR_Tab_Page As System.Windows.Forms.TabPage
    Friend WithEvents OSA_Tab_Page As System.Windows.Forms.TabPage
    Friend WithEvents StatsExpandButton As System.Windows.Forms.PictureBox
    Friend WithEvents StatsExpanded As System.Windows.Forms.DataGridView
    Friend WithEvents TLS_Tab_Page As System.Windows.Forms.TabPage
    Friend WithEvents TLS_AddToSub3_Button As System.Windows.Forms.Button
    Friend WithEvents TLS_AddToSub2_Button As System.Windows.Forms.Button
    Friend WithEvents TLS_AddToSub1_Button As System.Windows.Forms.Button
    Friend WithEvents TLS_Sub3_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Sub2_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Sub1_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Script_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter4_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter3_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter2_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter1_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_CommandHistory_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents TLS_RunScript_Button As System.Windows.Forms.Button
End Class
