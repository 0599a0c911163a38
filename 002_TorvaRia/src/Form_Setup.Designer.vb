<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Setup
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
    Me.Label2 = New System.Windows.Forms.Label
    Me.Label3 = New System.Windows.Forms.Label
    Me.Label4 = New System.Windows.Forms.Label
    Me.TextBox_SN = New System.Windows.Forms.TextBox
    Me.TextBox_Model = New System.Windows.Forms.TextBox
    Me.TextBox_Date = New System.Windows.Forms.TextBox
    Me.Button_Save = New System.Windows.Forms.Button
    Me.Button_Cancel = New System.Windows.Forms.Button
    Me.Label5 = New System.Windows.Forms.Label
    Me.TextBox_SW = New System.Windows.Forms.TextBox
    Me.Label6 = New System.Windows.Forms.Label
    Me.TextBox_HW = New System.Windows.Forms.TextBox
    Me.SuspendLayout()
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(12, 9)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(76, 13)
    Me.Label2.TabIndex = 1
    Me.Label2.Text = "Serial Number:"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(12, 55)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(79, 13)
    Me.Label3.TabIndex = 2
    Me.Label3.Text = "Model Number:"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(12, 101)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(96, 13)
    Me.Label4.TabIndex = 3
    Me.Label4.Text = "Manufacture Date:"
    '
    'TextBox_SN
    '
    Me.TextBox_SN.Location = New System.Drawing.Point(15, 26)
    Me.TextBox_SN.MaxLength = 10
    Me.TextBox_SN.Name = "TextBox_SN"
    Me.TextBox_SN.Size = New System.Drawing.Size(144, 20)
    Me.TextBox_SN.TabIndex = 4
    '
    'TextBox_Model
    '
    Me.TextBox_Model.Location = New System.Drawing.Point(15, 72)
    Me.TextBox_Model.MaxLength = 10
    Me.TextBox_Model.Name = "TextBox_Model"
    Me.TextBox_Model.Size = New System.Drawing.Size(144, 20)
    Me.TextBox_Model.TabIndex = 5
    '
    'TextBox_Date
    '
    Me.TextBox_Date.Location = New System.Drawing.Point(15, 117)
    Me.TextBox_Date.MaxLength = 6
    Me.TextBox_Date.Name = "TextBox_Date"
    Me.TextBox_Date.Size = New System.Drawing.Size(144, 20)
    Me.TextBox_Date.TabIndex = 6
    '
    'Button_Save
    '
    Me.Button_Save.Location = New System.Drawing.Point(299, 114)
    Me.Button_Save.Name = "Button_Save"
    Me.Button_Save.Size = New System.Drawing.Size(66, 23)
    Me.Button_Save.TabIndex = 7
    Me.Button_Save.Text = "Save"
    Me.Button_Save.UseVisualStyleBackColor = True
    '
    'Button_Cancel
    '
    Me.Button_Cancel.Location = New System.Drawing.Point(221, 114)
    Me.Button_Cancel.Name = "Button_Cancel"
    Me.Button_Cancel.Size = New System.Drawing.Size(64, 23)
    Me.Button_Cancel.TabIndex = 8
    Me.Button_Cancel.Text = "Cancel"
    Me.Button_Cancel.UseVisualStyleBackColor = True
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(218, 9)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(90, 13)
    Me.Label5.TabIndex = 9
    Me.Label5.Text = "Software Version:"
    '
    'TextBox_SW
    '
    Me.TextBox_SW.Location = New System.Drawing.Point(221, 26)
    Me.TextBox_SW.MaxLength = 10
    Me.TextBox_SW.Name = "TextBox_SW"
    Me.TextBox_SW.ReadOnly = True
    Me.TextBox_SW.Size = New System.Drawing.Size(144, 20)
    Me.TextBox_SW.TabIndex = 10
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(218, 55)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(94, 13)
    Me.Label6.TabIndex = 11
    Me.Label6.Text = "Hardware Version:"
    '
    'TextBox_HW
    '
    Me.TextBox_HW.Location = New System.Drawing.Point(221, 72)
    Me.TextBox_HW.MaxLength = 10
    Me.TextBox_HW.Name = "TextBox_HW"
    Me.TextBox_HW.Size = New System.Drawing.Size(144, 20)
    Me.TextBox_HW.TabIndex = 12
    '
    'Form_Setup
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(389, 152)
    Me.Controls.Add(Me.TextBox_HW)
    Me.Controls.Add(Me.Label6)
    Me.Controls.Add(Me.TextBox_SW)
    Me.Controls.Add(Me.Label5)
    Me.Controls.Add(Me.Button_Cancel)
    Me.Controls.Add(Me.Button_Save)
    Me.Controls.Add(Me.TextBox_Date)
    Me.Controls.Add(Me.TextBox_Model)
    Me.Controls.Add(Me.TextBox_SN)
    Me.Controls.Add(Me.Label4)
    Me.Controls.Add(Me.Label3)
    Me.Controls.Add(Me.Label2)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Form_Setup"
    Me.ShowIcon = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Initial Setup"
    Me.TopMost = True
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents TextBox_SN As System.Windows.Forms.TextBox
  Friend WithEvents TextBox_Model As System.Windows.Forms.TextBox
  Friend WithEvents TextBox_Date As System.Windows.Forms.TextBox
  Friend WithEvents Button_Save As System.Windows.Forms.Button
  Friend WithEvents Button_Cancel As System.Windows.Forms.Button
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents TextBox_SW As System.Windows.Forms.TextBox
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents TextBox_HW As System.Windows.Forms.TextBox
End Class
