<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOSAHeader
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtModelNumber = New System.Windows.Forms.TextBox()
        Me.lblFiberID = New System.Windows.Forms.Label()
        Me.txtFiberID = New System.Windows.Forms.TextBox()
        Me.SaveChanges = New System.Windows.Forms.Button()
        Me.txtheadernotes = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtCustomer = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCableId = New System.Windows.Forms.TextBox()
        Me.txtJobNumber = New System.Windows.Forms.TextBox()
        Me.txtOperator = New System.Windows.Forms.TextBox()
        Me.txtSerialNumber = New System.Windows.Forms.TextBox()
        Me.txtCompanyName = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(366, 214)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(143, 28)
        Me.Cancel.TabIndex = 99
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(379, 92)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 16)
        Me.Label14.TabIndex = 113
        Me.Label14.Text = "Model Number:"
        '
        'txtModelNumber
        '
        Me.txtModelNumber.Location = New System.Drawing.Point(481, 91)
        Me.txtModelNumber.MaxLength = 50
        Me.txtModelNumber.Name = "txtModelNumber"
        Me.txtModelNumber.Size = New System.Drawing.Size(177, 20)
        Me.txtModelNumber.TabIndex = 89
        '
        'lblFiberID
        '
        Me.lblFiberID.AutoSize = True
        Me.lblFiberID.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFiberID.Location = New System.Drawing.Point(412, 64)
        Me.lblFiberID.Name = "lblFiberID"
        Me.lblFiberID.Size = New System.Drawing.Size(58, 16)
        Me.lblFiberID.TabIndex = 112
        Me.lblFiberID.Text = "Fiber ID:"
        Me.lblFiberID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtFiberID
        '
        Me.txtFiberID.Location = New System.Drawing.Point(481, 63)
        Me.txtFiberID.MaxLength = 50
        Me.txtFiberID.Name = "txtFiberID"
        Me.txtFiberID.Size = New System.Drawing.Size(177, 20)
        Me.txtFiberID.TabIndex = 92
        '
        'SaveChanges
        '
        Me.SaveChanges.Location = New System.Drawing.Point(515, 214)
        Me.SaveChanges.Name = "SaveChanges"
        Me.SaveChanges.Size = New System.Drawing.Size(143, 28)
        Me.SaveChanges.TabIndex = 98
        Me.SaveChanges.Text = "Save Changes"
        Me.SaveChanges.UseVisualStyleBackColor = True
        '
        'txtheadernotes
        '
        Me.txtheadernotes.Location = New System.Drawing.Point(180, 130)
        Me.txtheadernotes.MaxLength = 500
        Me.txtheadernotes.Multiline = True
        Me.txtheadernotes.Name = "txtheadernotes"
        Me.txtheadernotes.Size = New System.Drawing.Size(478, 66)
        Me.txtheadernotes.TabIndex = 97
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(78, 131)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 110
        Me.Label5.Text = "Header Notes:"
        '
        'txtCustomer
        '
        Me.txtCustomer.Location = New System.Drawing.Point(180, 64)
        Me.txtCustomer.MaxLength = 50
        Me.txtCustomer.Name = "txtCustomer"
        Me.txtCustomer.Size = New System.Drawing.Size(177, 20)
        Me.txtCustomer.TabIndex = 87
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(106, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 16)
        Me.Label1.TabIndex = 109
        Me.Label1.Text = "Customer:"
        '
        'txtCableId
        '
        Me.txtCableId.Location = New System.Drawing.Point(481, 37)
        Me.txtCableId.MaxLength = 50
        Me.txtCableId.Name = "txtCableId"
        Me.txtCableId.Size = New System.Drawing.Size(177, 20)
        Me.txtCableId.TabIndex = 91
        '
        'txtJobNumber
        '
        Me.txtJobNumber.Location = New System.Drawing.Point(180, 11)
        Me.txtJobNumber.MaxLength = 50
        Me.txtJobNumber.Name = "txtJobNumber"
        Me.txtJobNumber.Size = New System.Drawing.Size(177, 20)
        Me.txtJobNumber.TabIndex = 84
        '
        'txtOperator
        '
        Me.txtOperator.Location = New System.Drawing.Point(481, 11)
        Me.txtOperator.MaxLength = 50
        Me.txtOperator.Name = "txtOperator"
        Me.txtOperator.Size = New System.Drawing.Size(177, 20)
        Me.txtOperator.TabIndex = 90
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Location = New System.Drawing.Point(180, 90)
        Me.txtSerialNumber.MaxLength = 50
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(177, 20)
        Me.txtSerialNumber.TabIndex = 88
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(180, 37)
        Me.txtCompanyName.MaxLength = 50
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(177, 20)
        Me.txtCompanyName.TabIndex = 85
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(412, 38)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 16)
        Me.Label9.TabIndex = 106
        Me.Label9.Text = "Cable ID:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(411, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 104
        Me.Label7.Text = "Operator:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(77, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(97, 16)
        Me.Label4.TabIndex = 102
        Me.Label4.Text = "Serial Number:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(17, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(157, 16)
        Me.Label3.TabIndex = 101
        Me.Label3.Text = "Job Number/Description:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(65, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 16)
        Me.Label2.TabIndex = 100
        Me.Label2.Text = "Company Name:"
        '
        'frmOSAHeader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(674, 251)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtModelNumber)
        Me.Controls.Add(Me.lblFiberID)
        Me.Controls.Add(Me.txtFiberID)
        Me.Controls.Add(Me.SaveChanges)
        Me.Controls.Add(Me.txtheadernotes)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtCustomer)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCableId)
        Me.Controls.Add(Me.txtJobNumber)
        Me.Controls.Add(Me.txtOperator)
        Me.Controls.Add(Me.txtSerialNumber)
        Me.Controls.Add(Me.txtCompanyName)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOSAHeader"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Header Information"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtModelNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblFiberID As System.Windows.Forms.Label
    Friend WithEvents txtFiberID As System.Windows.Forms.TextBox
    Friend WithEvents SaveChanges As System.Windows.Forms.Button
    Friend WithEvents txtheadernotes As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtCustomer As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtCableId As System.Windows.Forms.TextBox
    Friend WithEvents txtJobNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtOperator As System.Windows.Forms.TextBox
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
