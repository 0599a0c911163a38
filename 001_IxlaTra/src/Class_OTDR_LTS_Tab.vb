''' <summary>
''' Fills the main form's LTS grid from an LTS file's four measurement slots and skips any slot
''' whose wavelength is zero. The file can come from a path, be passed in directly, or be taken from
''' the graph's primary trace by Refresh. Each of these clears and rebuilds the table, which stays
''' empty when there is no file.
''' </summary>
Public Class Class_OTDR_LTS_Tab
    Public File As Class_LTS_File = Nothing

    Public Sub New()

    End Sub

    Public Sub SetFile(ByVal path As String)
        File = New Class_LTS_File(path)
        UpdateTable()
    End Sub

    Public Sub SetFile(ByRef f As Class_LTS_File)
        File = f
        UpdateTable()
    End Sub

    Public Sub UpdateTable()
        frmMain.DataGridView_LTS.Rows.Clear()
        If File Is Nothing Then Exit Sub
        For i As Integer = 0 To 3
            If File.measurements(i).wavelength = 0 Then
                Continue For
            End If
            frmMain.DataGridView_LTS.Rows.Add(New Object() {File.measurements(i).wavelength, File.measurements(i).absolute, File.measurements(i).relative, File.measurements(i).reference})
        Next
    End Sub

    Public Sub Refresh()
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then
            File = Nothing
        Else
            File = frmMain.OTDR.Graph.PrimaryTrace.LTSFile
        End If
        UpdateTable()
        frmMain.Tab_LTS.Refresh
    End Sub
End Class
