<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_TelcordiaHeaderEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_TelcordiaHeaderEditor))
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtOperator = New System.Windows.Forms.TextBox()
        Me.txtLocationTo = New System.Windows.Forms.TextBox()
        Me.txtCableType = New System.Windows.Forms.TextBox()
        Me.txtTestDate = New System.Windows.Forms.TextBox()
        Me.txtCableId = New System.Windows.Forms.TextBox()
        Me.txtFiberType = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtheadernotes = New System.Windows.Forms.TextBox()
        Me.txtLocationFrom = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.btnSaveChanges = New System.Windows.Forms.Button()
        Me.txtFiberID = New System.Windows.Forms.TextBox()
        Me.lblFiberID = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.BtnApplyToFolder = New System.Windows.Forms.Button()
        Me.BtnApplyToSelection = New System.Windows.Forms.Button()
        Me.lblJobID = New System.Windows.Forms.Label()
        Me.txtJobID = New System.Windows.Forms.TextBox()
        Me.txtCustomer = New System.Windows.Forms.TextBox()
        Me.lblCustomer = New System.Windows.Forms.Label()
        Me.txtCompany = New System.Windows.Forms.TextBox()
        Me.lblCompany = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'txtOperator
        '
        resources.ApplyResources(Me.txtOperator, "txtOperator")
        Me.txtOperator.Name = "txtOperator"
        '
        'txtLocationTo
        '
        resources.ApplyResources(Me.txtLocationTo, "txtLocationTo")
        Me.txtLocationTo.Name = "txtLocationTo"
        '
        'txtCableType
        '
        resources.ApplyResources(Me.txtCableType, "txtCableType")
        Me.txtCableType.Name = "txtCableType"
        '
        'txtTestDate
        '
        resources.ApplyResources(Me.txtTestDate, "txtTestDate")
        Me.txtTestDate.Name = "txtTestDate"
        '
        'txtCableId
        '
        resources.ApplyResources(Me.txtCableId, "txtCableId")
        Me.txtCableId.Name = "txtCableId"
        '
        'txtFiberType
        '
        resources.ApplyResources(Me.txtFiberType, "txtFiberType")
        Me.txtFiberType.Name = "txtFiberType"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtheadernotes
        '
        resources.ApplyResources(Me.txtheadernotes, "txtheadernotes")
        Me.txtheadernotes.Name = "txtheadernotes"
        '
        'txtLocationFrom
        '
        resources.ApplyResources(Me.txtLocationFrom, "txtLocationFrom")
        Me.txtLocationFrom.Name = "txtLocationFrom"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'btnSaveChanges
        '
        resources.ApplyResources(Me.btnSaveChanges, "btnSaveChanges")
        Me.btnSaveChanges.Name = "btnSaveChanges"
        Me.btnSaveChanges.UseVisualStyleBackColor = True
        '
        'txtFiberID
        '
        resources.ApplyResources(Me.txtFiberID, "txtFiberID")
        Me.txtFiberID.Name = "txtFiberID"
        '
        'lblFiberID
        '
        resources.ApplyResources(Me.lblFiberID, "lblFiberID")
        Me.lblFiberID.Name = "lblFiberID"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'BtnApplyToFolder
        '
        resources.ApplyResources(Me.BtnApplyToFolder, "BtnApplyToFolder")
        Me.BtnApplyToFolder.Name = "BtnApplyToFolder"
        Me.BtnApplyToFolder.UseVisualStyleBackColor = True
        '
        'BtnApplyToSelection
        '
        resources.ApplyResources(Me.BtnApplyToSelection, "BtnApplyToSelection")
        Me.BtnApplyToSelection.Name = "BtnApplyToSelection"
        Me.BtnApplyToSelection.UseVisualStyleBackColor = True
        '
        'lblJobID
        '
        resources.ApplyResources(Me.lblJobID, "lblJobID")
        Me.lblJobID.Name = "lblJobID"
        '
        'txtJobID
        '
        resources.ApplyResources(Me.txtJobID, "txtJobID")
        Me.txtJobID.Name = "txtJobID"
        '
        'txtCustomer
        '
        resources.ApplyResources(Me.txtCustomer, "txtCustomer")
        Me.txtCustomer.Name = "txtCustomer"
        '
        'lblCustomer
        '
        resources.ApplyResources(Me.lblCustomer, "lblCustomer")
        Me.lblCustomer.Name = "lblCustomer"
        '
        'txtCompany
        '
        resources.ApplyResources(Me.txtCompany, "txtCompany")
        Me.txtCompany.Name = "txtCompany"
        '
        'lblCompany
        '
        resources.ApplyResources(Me.lblCompany, "lblCompany")
        Me.lblCompany.Name = "lblCompany"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Form_TelcordiaHeaderEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtFiberType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCompany)
        Me.Controls.Add(Me.lblCompany)
        Me.Controls.Add(Me.txtCustomer)
        Me.Controls.Add(Me.lblCustomer)
        Me.Controls.Add(Me.txtJobID)
        Me.Controls.Add(Me.lblJobID)
        Me.Controls.Add(Me.BtnApplyToSelection)
        Me.Controls.Add(Me.BtnApplyToFolder)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblFiberID)
        Me.Controls.Add(Me.txtFiberID)
        Me.Controls.Add(Me.btnSaveChanges)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtLocationFrom)
        Me.Controls.Add(Me.txtheadernotes)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtCableId)
        Me.Controls.Add(Me.txtTestDate)
        Me.Controls.Add(Me.txtCableType)
        Me.Controls.Add(Me.txtLocationTo)
        Me.Controls.Add(Me.txtOperator)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_TelcordiaHeaderEditor"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtOperator As System.Windows.Forms.TextBox
    Friend WithEvents txtLocationTo As System.Windows.Forms.TextBox
    Friend WithEvents txtCableType As System.Windows.Forms.TextBox
    Friend WithEvents txtTestDate As System.Windows.Forms.TextBox
    Friend WithEvents txtCableId As System.Windows.Forms.TextBox
    Friend WithEvents txtFiberType As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtheadernotes As System.Windows.Forms.TextBox
    Friend WithEvents txtLocationFrom As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents btnSaveChanges As System.Windows.Forms.Button
    Friend WithEvents txtFiberID As System.Windows.Forms.TextBox
    Friend WithEvents lblFiberID As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnApplyToFolder As System.Windows.Forms.Button
    Friend WithEvents BtnApplyToSelection As System.Windows.Forms.Button
    Friend WithEvents lblJobID As System.Windows.Forms.Label
    Friend WithEvents txtJobID As System.Windows.Forms.TextBox
    Friend WithEvents txtCustomer As System.Windows.Forms.TextBox
    Friend WithEvents lblCustomer As System.Windows.Forms.Label
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
