''' <summary>
''' Dialog that lets the user choose which of five file-list columns are shown. On load, each
''' checkbox is set from its matching boolean in My.Settings. On Save, each checkbox state is
''' written back to the same setting, the dialog closes, and frmMain is asked to refresh its file
''' list.
''' </summary>
Public Class File_List_Column_Select

    ''' <summary>
    ''' Each setting is copied to its own checkbox, so the dialog opens showing the current column
    ''' choices. Closing without pressing Save leaves the settings untouched.
    ''' </summary>
    Private Sub File_List_Column_Select_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If My.Settings.ColumnEnabled_Date = True Then
            CheckBox_FileListColumnSelect_Date.Checked = True
        Else
            CheckBox_FileListColumnSelect_Date.Checked = False
        End If
        If My.Settings.ColumnEnabled_Range = True Then
            CheckBox_FileListColumnSelect_Range.Checked = True
        Else
            CheckBox_FileListColumnSelect_Range.Checked = False
        End If
        If My.Settings.ColumnEnabled_Wavelength = True Then
            CheckBox_FileListColumnSelect_Wavelength.Checked = True
        Else
            CheckBox_FileListColumnSelect_Wavelength.Checked = False
        End If
        If My.Settings.ColumnEnabled_PulseWidth = True Then
            CheckBox_FileListColumnSelect_PulseWidth.Checked = True
        Else
            CheckBox_FileListColumnSelect_PulseWidth.Checked = False
        End If
        If My.Settings.ColumnEnabled_Pass = True Then
            CheckBox_FileListColumnSelect_Pass.Checked = True
        Else
            CheckBox_FileListColumnSelect_Pass.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Writes back the same five setting and checkbox pairs that Load reads, so adding a column
    ''' means adding a branch in both methods.
    ''' </summary>
    Private Sub Button_FileListColumnSelect_Save_Click(sender As Object, e As EventArgs) Handles Button_FileListColumnSelect_Save.Click
        If CheckBox_FileListColumnSelect_Date.Checked = True Then
            My.Settings.ColumnEnabled_Date = True
        Else
            My.Settings.ColumnEnabled_Date = False
        End If
        If CheckBox_FileListColumnSelect_Range.Checked = True Then
            My.Settings.ColumnEnabled_Range = True
        Else
            My.Settings.ColumnEnabled_Range = False
        End If
        If CheckBox_FileListColumnSelect_Wavelength.Checked = True Then
            My.Settings.ColumnEnabled_Wavelength = True
        Else
            My.Settings.ColumnEnabled_Wavelength = False
        End If
        If CheckBox_FileListColumnSelect_PulseWidth.Checked = True Then
            My.Settings.ColumnEnabled_PulseWidth = True
        Else
            My.Settings.ColumnEnabled_PulseWidth = False
        End If
        If CheckBox_FileListColumnSelect_Pass.Checked = True Then
            My.Settings.ColumnEnabled_Pass = True
        Else
            My.Settings.ColumnEnabled_Pass = False
        End If
        ' Closing the form does not stop this handler, so the refresh below still runs after the
        ' dialog is gone.
        Me.Close()
        'Update FileList
        frmMain.FileList_Refresh()
    End Sub
End Class
