''' <summary>
''' Edits the header of the main window's primary trace and writes it back to disk, either to that
''' trace's file or in bulk to files in the main file list. On load, the text boxes are filled from
''' the primary trace's header held in memory, and only when that trace's file still exists. Each
''' save path first copies the text boxes onto the in-memory primary trace with ApplyHeaderToTrace.
''' It then calls SaveHeader per file, which reloads the file from disk, applies the same fields and
''' saves it. Closing the form refreshes the main window's identification tab, so the edited
''' in-memory header is shown there.
''' </summary>
Public Class Form_TelcordiaHeaderEditor
    Public HeaderFile As String

    Private Sub frmHeader_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The checks run in order, so each one reads FilePath only after the earlier one has shown
        ' the value is present.
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then Exit Sub
        If frmMain.OTDR.Graph.PrimaryTrace.FilePath Is Nothing Then Exit Sub
        If IO.File.Exists(frmMain.OTDR.Graph.PrimaryTrace.FilePath) = False Then Exit Sub
        LoadHeader(frmMain.OTDR.Graph.PrimaryTrace.FilePath)
    End Sub

    Public Sub LoadHeader(ByVal FilePath As String)
        ' Values come from the primary trace's header already held in memory, not from a fresh
        ' read of a file.
        txtCableId.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.CableID
        txtCableType.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.CableType
        txtCompany.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.Company
        txtJobID.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.JobID
        txtCustomer.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.Customer

        txtFiberID.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.FiberID
        txtFiberType.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.FiberType
        txtheadernotes.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.Notes
        txtLocationFrom.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.LocationFrom
        txtLocationTo.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.LocationTo
        txtOperator.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.OperatorName
        txtTestDate.Text = frmMain.OTDR.Graph.PrimaryTrace.Header.TestDate
    End Sub

    Public Sub SaveHeader(ByVal FilePath As String)
        ' Each file is opened as its own trace object, so saving one file leaves the others and
        ' the displayed trace untouched. If Load returns False the file is skipped without any
        ' message and nothing is written.
        Dim htrace As New OTDR_Trace_Class(FilePath)
        If htrace.Load = False Then Exit Sub
        ApplyHeaderToTrace(htrace)
        htrace.Save()
    End Sub

    Private Sub ApplyHeaderToTrace(ByRef trace As OTDR_Trace_Class)
        trace.Header.TestDate = txtTestDate.Text
        trace.Header.OperatorName = txtOperator.Text
        ' Cable and fiber IDs are copied only onto the primary trace's own file. With primary
        ' a.sor and a bulk apply to b.sor, b.sor gets the test date, operator, notes and the other
        ' fields but keeps its own CableID and FiberID.
        If trace.FilePath = frmMain.OTDR.Graph.PrimaryTrace.FilePath Then trace.Header.CableID = txtCableId.Text
        If trace.FilePath = frmMain.OTDR.Graph.PrimaryTrace.FilePath Then trace.Header.FiberID = txtFiberID.Text
        trace.Header.FiberType = txtFiberType.Text
        trace.Header.CableType = txtCableType.Text
        trace.Header.LocationFrom = txtLocationFrom.Text
        trace.Header.LocationTo = txtLocationTo.Text
        trace.Header.Notes = txtheadernotes.Text
        trace.Header.JobID = txtJobID.Text
        trace.Header.Customer = txtCustomer.Text
        trace.Header.Company = txtCompany.Text
    End Sub

    Private Sub btnSaveChanges_Click(sender As Object, e As EventArgs) Handles btnSaveChanges.Click
        If frmMain.OTDR.Graph.PrimaryTrace IsNot Nothing Then
            ' Updating the in-memory trace first keeps the display in step with what is written to
            ' disk.
            ApplyHeaderToTrace(frmMain.OTDR.Graph.PrimaryTrace)
            SaveHeader(frmMain.OTDR.Graph.PrimaryTrace.FilePath)
        End If
        ' The form closes even when there is no primary trace and nothing was saved.
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub BtnApplyToFolder_Click(sender As Object, e As EventArgs) Handles BtnApplyToFolder.Click
        If MessageBox.Show(My.Resources.str_Are_you_sure_you_want_to_apply_this_header_info_to_all_files_in_same_directory, My.Resources.str_Confirm_mass_header_change, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
        ' With no primary trace there are no header values to copy, so the form just closes.
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then Me.Close() : Exit Sub
        ApplyHeaderToTrace(frmMain.OTDR.Graph.PrimaryTrace)
        ' A file that fails is reported, and the files after it still get the header.
        ' Item names hold file paths. Entries whose file no longer exists are skipped.
        For Each item As ListViewItem In frmMain.ListView_FileList.Items
            Try
                ' The entries come from the main window's file list, not from a fresh scan of the
                ' directory.
                If IO.File.Exists(item.Name) Then SaveHeader(item.Name)
            Catch ex As Exception
                MessageBox.Show(item.Name & Environment.NewLine & ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next
        Me.Close()
    End Sub

    Private Sub BtnApplyToSelection_Click(sender As Object, e As EventArgs) Handles BtnApplyToSelection.Click
        ' This guard runs before the confirmation, so the user is not asked to confirm an empty
        ' batch.
        If frmMain.ListView_FileList.SelectedItems.Count = 0 Then
            MessageBox.Show(My.Resources.str_No_traces_are_selected_in_the_file_list, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If MessageBox.Show(My.Resources.str_Are_you_sure_you_want_to_apply_this_header_to_all_selected_files, My.Resources.str_Confirm_mass_header_change, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then Exit Sub
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then Me.Close() : Exit Sub
        ApplyHeaderToTrace(frmMain.OTDR.Graph.PrimaryTrace)
        For Each item As ListViewItem In frmMain.ListView_FileList.SelectedItems
            Try
                ' As in the folder case, a failure on one file is reported and the remaining
                ' selected files are still processed.
                If IO.File.Exists(item.Name) Then SaveHeader(item.Name)
            Catch ex As Exception
                MessageBox.Show(item.Name & Environment.NewLine & ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next
        Me.Close()
    End Sub

    Private Sub frmTelcordiaHeader_FormClosed(sender As System.Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' The primary trace's header may have been changed in memory, so the tab is redrawn to
        ' show the new values.
        frmMain.Tab_Identification.Refresh()
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        Form_Fiber_ID_Generation.ShowDialog()
    End Sub
End Class
