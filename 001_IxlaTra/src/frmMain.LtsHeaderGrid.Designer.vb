Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Button_RemoveEvent As System.Windows.Forms.Button
    Friend WithEvents Button_AddEvent As System.Windows.Forms.Button
    Friend WithEvents Button_SetEventAsEOF As System.Windows.Forms.Button
    Friend WithEvents PictureBox_Scope2 As PictureBox
    Friend WithEvents Label_ScopeImage2Filename As Label
End Class
