Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label_ProjectAveragesStatic As Label
    Friend WithEvents TableLayoutPanel_ProjectParameters As TableLayoutPanel
    Friend WithEvents Label_ProjectParameters As Label
    Friend WithEvents TableLayoutPanel_ProjectThresholds As TableLayoutPanel
    Friend WithEvents Label_ProjectLossThreshStatic As Label
    Friend WithEvents Label_ProjectEventLossReflectivityStatic As Label
    Friend WithEvents Label_ProjectLinkLossThreshStatic As Label
    Friend WithEvents Label_ProjectSystemORLThreshStatic As Label
    Friend WithEvents TableLayoutPanel_ProjectNotes As TableLayoutPanel
    Friend WithEvents Label_ProjectOperatorStatic As Label
    Friend WithEvents Label_ProjectCustomerStatic As Label
    Friend WithEvents Label_ProjectDateStatic As Label
    Friend WithEvents Label_ProjectFromStatic As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label_ProjectToStatic As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Tab_Scope As TabPage
    Friend WithEvents Label3 As Label
    Friend WithEvents PictureBox_Scope As PictureBox
    Friend WithEvents BackgroundWorker_UpdateFileList As System.ComponentModel.BackgroundWorker
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Tab_LTS As TabPage
    Friend WithEvents DataGridView_LTS As DataGridView
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents TextBox_LTS_Image2_Label As TextBox
    Friend WithEvents TextBox_LTS_Image1_Label As TextBox
    Friend WithEvents PictureBox_LTS_Image2 As PictureBox
    Friend WithEvents PictureBox_LTS_Image1 As PictureBox
    Friend WithEvents Button_LTS_Image2_SelectClear As Button
    Friend WithEvents Button_LTS_Image1_SelectClear As Button
    Friend WithEvents TextBox_LTS_Customer As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents GroupBox_LTS_Images As GroupBox
    Friend WithEvents GroupBox_LTS_Header As GroupBox
    Friend WithEvents GroupBox_LTS_File As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
End Class
