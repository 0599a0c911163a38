' Downloads the files checked on File_Selection_Interface from the instrument over a serial port
' and saves them to the chosen folder. Load collects the files, or on the projects tab every file
' of each checked project, copies the main form's port settings and closes that port. A one-shot
' timer then starts the background worker. The worker downloads each file, turns OTDR data into
' .sor and scope data into .bmp, names and saves it, and sends progress and errors to the form's
' thread. CloseForm gives the port back to frmMain.
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.Drawing.Imaging


Public Class File_Transfer_Interface
    ''' <summary>
    ''' One instance is made per run and reused for every ReportProgress, so ProgressChanged reads
    ''' whatever values it holds when the handler runs.
    ''' </summary>
    Public Class BkgWorkerProgressClass
        Public label1 As String
        Public label2 As String
        Public totalTransferred As Integer
        Public currentTransferred As Integer
    End Class
    Dim path As String = ""
    Public Projects As Microsoft.VisualBasic.Collection
    Private FilesToDownload As New Microsoft.VisualBasic.Collection
    Private ProjectsToDownload As New Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Set in Load when the projects tab is shown; the worker then saves each file under a
    ''' subfolder named after its project.
    ''' </summary>
    Private ProjectMode As Boolean = False

    Private Sub File_Transfer_Interface_Load(sender As Object, e As EventArgs) Handles Me.Load
        path = File_Selection_Interface.TextBox_FileTransfer_SavePath.Text
        ' Any tab whose title is not Files is treated as the projects tab.
        If File_Selection_Interface.TabControl1.SelectedTab.Text = "Files" Then
            For Each lvi As ListViewItem In File_Selection_Interface.ListView_FileTransfer_FilesOnInstrument.CheckedItems
                Dim f As File_Selection_Interface.InstrumentFile
                f = File_Selection_Interface.GetFileFromListViewItem(lvi)
                FilesToDownload.Add(f)
            Next
        Else
            ProjectMode = True
            For Each lvi As ListViewItem In File_Selection_Interface.ListView_FileTransfer_ProjectsOnInstrument.CheckedItems
                ProjectsToDownload.Add(lvi.SubItems(1).Text, lvi.SubItems(1).Text)
            Next

            ' Collection items are 1-based, hence Item(i + 1). A file is taken when its third
            ' column matches the project name.
            For i As Integer = 0 To ProjectsToDownload.Count - 1
                For Each lbi As ListViewItem In File_Selection_Interface.ListView_FileTransfer_FilesOnInstrument.Items
                    If lbi.SubItems(2).Text = CStr(ProjectsToDownload.Item(i + 1)) Then
                        FilesToDownload.Add(File_Selection_Interface.GetFileFromListViewItem(lbi))
                    End If
                Next
            Next
        End If
        Label1.Text = "Complete: 0 of " & FilesToDownload.Count.ToString & " files"
        ProgressBar_Total.Maximum = FilesToDownload.Count

        ' The transfer uses this form's own port with the main port's name and baud rate, so the
        ' main port is closed first to free the device. CloseForm reopens it.
        SerialPort1.PortName = frmMain.SerialPort1.PortName
        SerialPort1.BaudRate = frmMain.SerialPort1.BaudRate

        frmMain.SerialPort1.Close()
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Stopping the timer first makes this a one-shot: the worker starts once, after Load has
    ''' returned.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Indices 0, 31, 32, 33 and 34 map to fixed colours. Every other value becomes a grey
    ''' stretched three times away from 255: 200 gives 255 - 55*3 = 90, and anything at or below 170
    ''' clamps to black.
    ''' </summary>
    Private Function ScopePaletteIndexToColor(ByVal p As Integer) As Color
        If p = 0 Then
            ScopePaletteIndexToColor = Color.Black
        ElseIf p = 34 Then
            ScopePaletteIndexToColor = Color.Red
        ElseIf p = 33 Then
            ScopePaletteIndexToColor = Color.Yellow
        ElseIf p = 32 Then
            ScopePaletteIndexToColor = Color.Green
        ElseIf p = 0 Then
            ScopePaletteIndexToColor = Color.Blue
        ElseIf p = 31 Then
            ScopePaletteIndexToColor = Color.White
        Else
            p = (255 - (255 - p) * 3) ' Favors the darker colors
            If p < 0 Then p = 0
            If p > 255 Then p = 255
            ScopePaletteIndexToColor = Color.FromArgb(255, p, p, p)
        End If
    End Function

    ''' <summary>
    ''' Reads 240 x 200 = 48000 one-byte pixels, row by row, starting at offset 50 of f.Data, and
    ''' saves them as a 24-bit BMP named f.Name in path. f.Name already ends in .bmp when the worker
    ''' calls this.
    ''' </summary>
    Private Function ConvertFrom7000AScopeFileToBitmap(ByRef f As File_Selection_Interface.InstrumentFile, ByVal path As String) As Boolean
        Dim index As Integer
        Dim x As Integer
        Dim y As Integer
        Dim b(48000) As Byte
        Dim bmp As New Bitmap(240, 200, PixelFormat.Format24bppRgb)
        Dim p1 As Integer
        Dim p2 As Integer
        Dim p1Color As Color
        Dim p2Color As Color

        index = 0
        For i As Integer = 50 To 50 + 239 + 199 * 240
            b(index) = f.Data(i)
            index += 1
        Next

        ' Pixels are handled in pairs, and each pair is written swapped, so byte 0 colours pixel 1
        ' and byte 1 colours pixel 0. The last pair is i = 23999, indices 47998 and 47999.
        For i As Integer = 0 To (239 + (199 * 240)) \ 2
            p1 = i * 2
            p2 = i * 2 + 1

            p1Color = ScopePaletteIndexToColor(b(p1))
            p2Color = ScopePaletteIndexToColor(b(p2))

            ' Row is index \ 240 and column is the remainder, so index 481 gives row 2, column 1.
            y = p1 \ 240
            x = p1 - (y * 240)
            bmp.SetPixel(x, y, p2Color)

            y = p2 \ 240
            x = p2 - (y * 240)
            bmp.SetPixel(x, y, p1Color)
        Next

        bmp.Save(IO.Path.Combine(path, f.Name), ImageFormat.Bmp)
        Return True
    End Function

    ''' <summary>
    ''' Changes the caller's array in place and, through ByRef, replaces the caller's reference
    ''' after each resize.
    ''' </summary>
    Private Function ConvertFrom7000AOTDRFileToTelcordiaSOR(ByRef d() As Byte) As Boolean
        Dim i As Integer
        Dim index As Integer

        ' Drops the first 41 bytes by shifting the rest left and then shrinking, so a 100-byte
        ' array becomes 59 bytes.
        For i = 0 To d.Length - 42
            d(i) = d(i + 41)
        Next
        Array.Resize(d, d.Length - 41)
        ' Scans back from the end for the last E, O, F sequence and cuts the array just before the
        ' E, so the marker and all after it go. With E at index 50 the result is 50 bytes. False
        ' leaves the shifted array untrimmed.
        For index = d.Length - 1 To 0 Step -1
            If d(index) = Asc("F") Then
                If (d(index - 1) = Asc("O") And d(index - 2) = Asc("E")) Then
                    Array.Resize(d, index - 2)
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim bwpc As New BkgWorkerProgressClass
        bwpc.totalTransferred = 0

        ' Cancellation is checked only between files, so a download already under way always
        ' finishes.
        For Each f As File_Selection_Interface.InstrumentFile In FilesToDownload
            If f Is Nothing Then
                Continue For
            End If

            bwpc.label2 = My.Resources.str_Currently_Downloading_ & " " & f.Name & "(" & f.Type & ")"
            BackgroundWorker1.ReportProgress(0, bwpc)

            Dim SaveFileResult As String
            Dim path0 As String 'path for this file

            ' Download fills f.Data before the counters move on, so the count shown is of files
            ' downloaded, not of files saved.
            f.Download(SerialPort1, ProgressBar_Current)
            bwpc.totalTransferred += 1
            bwpc.currentTransferred = f.Data.Length
            bwpc.label1 = "Complete: " & bwpc.totalTransferred.ToString & " of " & FilesToDownload.Count.ToString & " files"
            BackgroundWorker1.ReportProgress(0, bwpc)

            If ProjectMode = True Then
                path0 = IO.Path.Combine(path, File_Selection_Interface.GetProjectNameFromGUID(f.ProjectGUID, Projects))
            Else
                path0 = path
            End If

            ' A failed OTDR conversion is logged, but the data is still saved with a .sor
            ' extension.
            If (f.Type.ToUpper = "OTDR") Then
                If Not ConvertFrom7000AOTDRFileToTelcordiaSOR(f.Data) Then
                    AddErrorMessage(f.Name & ": " & My.Resources.str_Failed_to_convert_trace_to_Telcordia_format)
                End If
                If f.GetLongName Then
                    f.Name = f.LongName
                End If
                f.Name = f.Name & ".sor"

            ElseIf (f.Type.ToUpper = "SCOPE") Then
                f.Name = f.Name & ".bmp"
                Try
                    ConvertFrom7000AScopeFileToBitmap(f, path0)
                Catch ex As Exception
                    AddErrorMessage(f.Name & ": " & My.Resources.str_Failed_to_convert_scope_image_to_bitmap__System_message_follows_ & " " & ex.Message)
                End Try
                If BackgroundWorker1.CancellationPending Then
                    Exit For
                Else
                    Continue For
                End If

            ElseIf (f.Type.ToUpper = "LTS") Then
                f.Name = f.Name & ".lts"
            ElseIf (f.Type.ToUpper = "OSA") Then
                f.Name = f.Name & ".osa"
            End If

            ' Colons are not allowed in Windows file names, so a name such as 12:30 becomes 12-30.
            f.Name = Replace(f.Name, ":", "-")
            ' Save returns an empty string on success and an error text otherwise.
            SaveFileResult = f.Save(path0)

            If Not (SaveFileResult = "") Then
                AddErrorMessage(f.Name & ": " & SaveFileResult)
            End If

            If BackgroundWorker1.CancellationPending Then
                Exit For
            End If

            Thread.Sleep(10)
        Next
    End Sub

    Private Sub AddErrorMessage(ByVal s As String)
        ' The worker logs too: the box is changed on the window's thread.
        If InvokeRequired Then
            Invoke(New Action(Of String)(AddressOf AddErrorMessage), s)
            Return
        End If
        ' The box starts with a placeholder text that the first message replaces.
        ' RunWorkerCompleted treats any other text as a sign that errors were logged.
        If TextBox_Errors.Text = My.Resources.str_No_warnings_or_errors_so_far Then
            TextBox_Errors.Text = ""
        End If
        TextBox_Errors.AppendText(s & vbNewLine)
    End Sub

    ''' <summary>
    ''' Runs on the form's thread, so controls are set directly. UserState is the worker's shared
    ''' progress object.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        Dim bwpc As BkgWorkerProgressClass = e.UserState

        Label1.Text = bwpc.label1
        Label2.Text = bwpc.label2
        ProgressBar_Current.Value = bwpc.currentTransferred
        ProgressBar_Total.Value = bwpc.totalTransferred
        Refresh()
    End Sub

    ''' <summary>
    ''' Writes a .pjt file named after each downloaded project into that project's subfolder.
    ''' Returns the "Could not save" lines it built, or an empty string.
    ''' </summary>
    Private Function SaveProjectFiles() As String
        Dim ipr As File_Selection_Interface.InstrumentProject = Nothing
        Dim prjPath As String
        Dim outStr As String = ""

        For Each s As String In ProjectsToDownload
            For Each Proj As File_Selection_Interface.InstrumentProject In File_Selection_Interface.Projects
                If s = Proj.Name Then
                    ipr = Proj
                    Exit For
                End If
            Next
            If ipr Is Nothing Then
                outStr = outStr & "Could not save project file for: " & s & vbNewLine & vbNewLine
            Else
                prjPath = IO.Path.Combine(path, ipr.Name, ipr.Name & ".pjt")
                ipr.Save(prjPath)
            End If
        Next
        Return outStr
    End Function

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        ' A transfer the worker broke off with an exception is logged as an error.
        If e.Error IsNot Nothing Then AddErrorMessage(e.Error.Message)
        If Not (TextBox_Errors.Text = My.Resources.str_No_warnings_or_errors_so_far) Then
            ' The button becomes "Continue" so the log stays readable. Button_Cancel_Click uses
            ' the button text to decide whether to close; a cancel had disabled it.
            MessageBox.Show(My.Resources.str_Errors_occurred_during_transfer__See_error_log, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Button_Cancel.Text = My.Resources.str_Continue
            Button_Cancel.Enabled = True
        Else
            CloseForm()
        End If
    End Sub

    ''' <summary>
    ''' The order matters: this form's port is closed before frmMain reopens its own port on the
    ''' same device. The save folder is stored in settings before the main file list is refreshed.
    ''' </summary>
    Public Sub CloseForm()
        SerialPort1.Close()

        frmMain.SerialPort1.Open()

        My.Settings.FileDirectory = path
        frmMain.FileList_Refresh()
        File_Selection_Interface.Close()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The button text holds the state. Continue closes the form, and any other text requests
    ''' cancellation and disables the button until RunWorkerCompleted. The worker sees the request
    ''' only between files.
    ''' </summary>
    Private Sub Button_Cancel_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click
        If Button_Cancel.Text = My.Resources.str_Continue Then
            CloseForm()
        Else
            BackgroundWorker1.CancelAsync()
            Button_Cancel.Text = My.Resources.str_Cancellation_Pending___
            Button_Cancel.Enabled = False
        End If
    End Sub
End Class
