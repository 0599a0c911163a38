<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class File_List_Column_Select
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(File_List_Column_Select))
        Me.CheckBox_FileListColumnSelect_Date = New System.Windows.Forms.CheckBox()
        Me.CheckBox_FileListColumnSelect_Range = New System.Windows.Forms.CheckBox()
        Me.CheckBox_FileListColumnSelect_Wavelength = New System.Windows.Forms.CheckBox()
        Me.Button_FileListColumnSelect_Save = New System.Windows.Forms.Button()
        Me.CheckBox_FileListColumnSelect_PulseWidth = New System.Windows.Forms.CheckBox()
        Me.CheckBox_FileListColumnSelect_Pass = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'CheckBox_FileListColumnSelect_Date
        '
        resources.ApplyResources(Me.CheckBox_FileListColumnSelect_Date, "CheckBox_FileListColumnSelect_Date")
        Me.CheckBox_FileListColumnSelect_Date.Name = "CheckBox_FileListColumnSelect_Date"
        Me.CheckBox_FileListColumnSelect_Date.UseVisualStyleBackColor = True
        '
        'CheckBox_FileListColumnSelect_Range
        '
        resources.ApplyResources(Me.CheckBox_FileListColumnSelect_Range, "CheckBox_FileListColumnSelect_Range")
        Me.CheckBox_FileListColumnSelect_Range.Name = "CheckBox_FileListColumnSelect_Range"
        Me.CheckBox_FileListColumnSelect_Range.UseVisualStyleBackColor = True
        '
        'CheckBox_FileListColumnSelect_Wavelength
        '
        resources.ApplyResources(Me.CheckBox_FileListColumnSelect_Wavelength, "CheckBox_FileListColumnSelect_Wavelength")
        Me.CheckBox_FileListColumnSelect_Wavelength.Name = "CheckBox_FileListColumnSelect_Wavelength"
        Me.CheckBox_FileListColumnSelect_Wavelength.UseVisualStyleBackColor = True
        '
        'Button_FileListColumnSelect_Save
        '
        resources.ApplyResources(Me.Button_FileListColumnSelect_Save, "Button_FileListColumnSelect_Save")
        Me.Button_FileListColumnSelect_Save.Name = "Button_FileListColumnSelect_Save"
        Me.Button_FileListColumnSelect_Save.UseVisualStyleBackColor = True
        '
        'CheckBox_FileListColumnSelect_PulseWidth
        '
        resources.ApplyResources(Me.CheckBox_FileListColumnSelect_PulseWidth, "CheckBox_FileListColumnSelect_PulseWidth")
        Me.CheckBox_FileListColumnSelect_PulseWidth.Name = "CheckBox_FileListColumnSelect_PulseWidth"
        Me.CheckBox_FileListColumnSelect_PulseWidth.UseVisualStyleBackColor = True
        '
        'CheckBox_FileListColumnSelect_Pass
        '
        resources.ApplyResources(Me.CheckBox_FileListColumnSelect_Pass, "CheckBox_FileListColumnSelect_Pass")
        Me.CheckBox_FileListColumnSelect_Pass.Name = "CheckBox_FileListColumnSelect_Pass"
        Me.CheckBox_FileListColumnSelect_Pass.UseVisualStyleBackColor = True
        '
        'File_List_Column_Select
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CheckBox_FileListColumnSelect_Pass)
        Me.Controls.Add(Me.CheckBox_FileListColumnSelect_PulseWidth)
        Me.Controls.Add(Me.Button_FileListColumnSelect_Save)
        Me.Controls.Add(Me.CheckBox_FileListColumnSelect_Wavelength)
        Me.Controls.Add(Me.CheckBox_FileListColumnSelect_Range)
        Me.Controls.Add(Me.CheckBox_FileListColumnSelect_Date)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "File_List_Column_Select"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox_FileListColumnSelect_Date As CheckBox
    Friend WithEvents CheckBox_FileListColumnSelect_Range As CheckBox
    Friend WithEvents CheckBox_FileListColumnSelect_Wavelength As CheckBox
    Friend WithEvents Button_FileListColumnSelect_Save As Button
    Friend WithEvents CheckBox_FileListColumnSelect_PulseWidth As CheckBox
    Friend WithEvents CheckBox_FileListColumnSelect_Pass As CheckBox
End Class
