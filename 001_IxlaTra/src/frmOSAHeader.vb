''' <summary>
''' Lets the user edit the header fields of the OSA file data held by frmMain's default instance. On
''' load, each text box is filled from HeaderData. Save Changes writes every box back, calls Save
''' and closes the form. Cancel closes without writing, so HeaderData keeps its earlier values.
''' </summary>
Public Class frmOSAHeader

    Public MainEnabledOnEnter As Boolean = False

    Private Sub Header_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LoadCells()

    End Sub

    ' Load Cells 
    Private Sub LoadCells()

        ' Runs only on load, so header values changed elsewhere while the form is open are not
        ' shown until it is reopened.
        txtCableId.Text = frmMain.OSAFileData.HeaderData.CableID
        txtCompanyName.Text = frmMain.OSAFileData.HeaderData.Company
        txtCustomer.Text = frmMain.OSAFileData.HeaderData.Customer
        txtFiberID.Text = frmMain.OSAFileData.HeaderData.FiberID
        txtheadernotes.Text = frmMain.OSAFileData.HeaderData.Notes
        ' The job number box carries Description both here and when saving, so both places must
        ' change together.
        txtJobNumber.Text = frmMain.OSAFileData.HeaderData.Description
        txtModelNumber.Text = frmMain.OSAFileData.HeaderData.Model
        txtOperator.Text = frmMain.OSAFileData.HeaderData.OperatorName
        txtSerialNumber.Text = frmMain.OSAFileData.HeaderData.Serial

    End Sub

    Private Sub SaveChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveChanges.Click

        frmMain.OSAFileData.HeaderData.CableID = txtCableId.Text
        frmMain.OSAFileData.HeaderData.Company = txtCompanyName.Text
        frmMain.OSAFileData.HeaderData.Customer = txtCustomer.Text
        frmMain.OSAFileData.HeaderData.Description = txtJobNumber.Text
        frmMain.OSAFileData.HeaderData.FiberID = txtFiberID.Text
        frmMain.OSAFileData.HeaderData.Model = txtModelNumber.Text
        frmMain.OSAFileData.HeaderData.Notes = txtheadernotes.Text
        frmMain.OSAFileData.HeaderData.OperatorName = txtOperator.Text
        frmMain.OSAFileData.HeaderData.Serial = txtSerialNumber.Text
        ' Save runs after all nine fields are assigned, so it stores the edited values; if Save
        ' throws, Close is not reached and the form stays open.
        frmMain.OSAFileData.Save()
        Close()

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click

        Close()

    End Sub

    Private Sub Header_Closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    End Sub

End Class
