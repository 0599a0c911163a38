<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class _7000A_FirmwareUpgradeUI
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_Upgrade = New System.Windows.Forms.Button()
        Me.ProgressBar_Image = New System.Windows.Forms.ProgressBar()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(336, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Choose a firmware image to send to the connected instrument."
        '
        'Button_Upgrade
        '
        Me.Button_Upgrade.Location = New System.Drawing.Point(12, 50)
        Me.Button_Upgrade.Name = "Button_Upgrade"
        Me.Button_Upgrade.Size = New System.Drawing.Size(120, 25)
        Me.Button_Upgrade.TabIndex = 1
        Me.Button_Upgrade.Text = "Upgrade..."
        Me.Button_Upgrade.UseVisualStyleBackColor = True
        '
        'ProgressBar_Image
        '
        Me.ProgressBar_Image.Location = New System.Drawing.Point(12, 86)
        Me.ProgressBar_Image.Name = "ProgressBar_Image"
        Me.ProgressBar_Image.Size = New System.Drawing.Size(336, 20)
        Me.ProgressBar_Image.TabIndex = 2
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Firmware image|*.bin|All files|*.*"
        '
        '_7000A_FirmwareUpgradeUI
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 118)
        Me.Controls.Add(Me.ProgressBar_Image)
        Me.Controls.Add(Me.Button_Upgrade)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "_7000A_FirmwareUpgradeUI"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Firmware Upgrade"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Upgrade As System.Windows.Forms.Button
    Friend WithEvents ProgressBar_Image As System.Windows.Forms.ProgressBar
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
End Class
