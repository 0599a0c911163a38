<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebug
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
        Me.Button_DumpDataflash = New System.Windows.Forms.Button()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.TextBox_DumpDataflash_From = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox_DumpDataflash_To = New System.Windows.Forms.TextBox()
        Me.Button_DownloadRAMCode = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button_DumpDataflash
        '
        Me.Button_DumpDataflash.Location = New System.Drawing.Point(13, 13)
        Me.Button_DumpDataflash.Name = "Button_DumpDataflash"
        Me.Button_DumpDataflash.Size = New System.Drawing.Size(95, 23)
        Me.Button_DumpDataflash.TabIndex = 0
        Me.Button_DumpDataflash.Text = "Dump Dataflash"
        Me.Button_DumpDataflash.UseVisualStyleBackColor = True
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.FileName = "dataflash.bin"
        Me.SaveFileDialog1.Filter = "Binary Files | *.bin"
        '
        'TextBox_DumpDataflash_From
        '
        Me.TextBox_DumpDataflash_From.Location = New System.Drawing.Point(114, 15)
        Me.TextBox_DumpDataflash_From.Name = "TextBox_DumpDataflash_From"
        Me.TextBox_DumpDataflash_From.Size = New System.Drawing.Size(66, 20)
        Me.TextBox_DumpDataflash_From.TabIndex = 1
        Me.TextBox_DumpDataflash_From.Text = "596640"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(186, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "-"
        '
        'TextBox_DumpDataflash_To
        '
        Me.TextBox_DumpDataflash_To.Location = New System.Drawing.Point(202, 16)
        Me.TextBox_DumpDataflash_To.Name = "TextBox_DumpDataflash_To"
        Me.TextBox_DumpDataflash_To.Size = New System.Drawing.Size(70, 20)
        Me.TextBox_DumpDataflash_To.TabIndex = 3
        Me.TextBox_DumpDataflash_To.Text = "776866"
        '
        'Button_DownloadRAMCode
        '
        Me.Button_DownloadRAMCode.Location = New System.Drawing.Point(13, 43)
        Me.Button_DownloadRAMCode.Name = "Button_DownloadRAMCode"
        Me.Button_DownloadRAMCode.Size = New System.Drawing.Size(259, 23)
        Me.Button_DownloadRAMCode.TabIndex = 4
        Me.Button_DownloadRAMCode.Text = "Download RAM Code"
        Me.Button_DownloadRAMCode.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(13, 115)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Test"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmDebug
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 162)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button_DownloadRAMCode)
        Me.Controls.Add(Me.TextBox_DumpDataflash_To)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox_DumpDataflash_From)
        Me.Controls.Add(Me.Button_DumpDataflash)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDebug"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Debug Console"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button_DumpDataflash As System.Windows.Forms.Button
    Public WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents TextBox_DumpDataflash_From As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox_DumpDataflash_To As System.Windows.Forms.TextBox
    Friend WithEvents Button_DownloadRAMCode As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
