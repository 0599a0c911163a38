Imports Ionic.Zip
Imports System.IO
Public Class UploadResourcesUI
    Public ZipFilePath As String = ""
    Public TempDirectoryPath As String = ""
    Public NumberOfFilesToUpload As Integer = 0
    Public FilesToUpload() As FileToUploadClass

    Private Sub UploadResourcesUI_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button_Go_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button_Go.Click
        Main()
    End Sub

    Private Sub Main()
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Me.Close()
            Return
        End If
        ' The button is disabled and repainted at once so a second click cannot start another
        ' upload while this thread is busy.
        Button_Go.Enabled = False
        Button_Go.Refresh()
        ZipFilePath = OpenFileDialog1.FileName

        ' On failure ExtractResourceArchive has already shown the error and removed any folder it
        ' created, and the form stays open.
        If ExtractResourceArchive(ZipFilePath) = False Then
            Button_Go.Enabled = True
            Return
        End If

        ' Parsing failed after extraction, so the extracted folder is removed here before the form
        ' closes.
        If ParseCommandFile(TempDirectoryPath) = False Then
            Me.Hide()
            Try
                Directory.Delete(TempDirectoryPath, True)
            Catch ex As Exception
                MessageBox.Show(My.Resources.Resources.str_Could_not_delete_temporary_directory & ControlChars.NewLine & TempDirectoryPath & ControlChars.NewLine & My.Resources.Resources.str_Please_delete_it_manually, My.Resources.Resources.str_Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
            Me.Close()
            Return
        End If

        'Get the ball rolling by sending the first command
        frmMain.SerialPort1.Write(New Byte() {7}, 0, 1)
        'Give the receiving instrument a chance to catch up
        Threading.Thread.Sleep(1000)


        Dim i As Integer
        Dim j As Integer
        Dim Response As Object
        Dim ResponseByte As Byte

        For i = 0 To NumberOfFilesToUpload - 1

            'Clear the buffer
            frmMain.SerialPort1.DiscardInBuffer() ' Mono's ReadExisting waits for a byte when none has come

            'Wait for a response to all the startup bytes
            Response = frmMain.SerialPort1.BytesToRead

            ProgressBar_File.Maximum = FilesToUpload(i).size
            ProgressBar_File.Value = 0
            ProgressBar_File.Refresh()
            UploadFile(FilesToUpload(i), ProgressBar_File)
            ProgressBar_File.Value = ProgressBar_File.Maximum
            ' The total progress Maximum is the number of command lines, so each entry advances it
            ' by one.
            ProgressBar_Total.Value += 1
            ProgressBar_File.Refresh()
            ProgressBar_Total.Refresh()

            'Provide a short pause before checking for the response character "K"
            For j = 1 To 100
                System.Threading.Thread.Sleep(1)
                System.Windows.Forms.Application.DoEvents()
            Next

            'Wait for the response
            Response = frmMain.SerialPort1.BytesToRead()
            ' DoEvents keeps the window repainting while this thread polls the port. An instrument
            ' that has not answered within 10 seconds is taken as a wrong response.
            Dim TimeOut As DateTime = Now.AddSeconds(10)
            While Response = 0 And Now < TimeOut
                System.Windows.Forms.Application.DoEvents()
                Response = frmMain.SerialPort1.BytesToRead()
            End While

            'Check that the response is valid
            ResponseByte = If(Response = 0, 0, CByte(frmMain.SerialPort1.ReadByte()))
            ' 75 is the ASCII code of "K", the instrument's acknowledgement.
            If ResponseByte <> 75 Then
                Try
                    Directory.Delete(TempDirectoryPath, True)
                Catch ex As Exception
                End Try
                Me.Close()
                Return
            End If
        Next

        'When we get here, wait a bit - try to prevent the instrument from 
        'hard resetting before it is finished receiving the final file or files
        System.Threading.Thread.Sleep(1000)

        'The very last thing is to send it the command to set idle state if components are bootable
        frmMain.SerialPort1.Write("TTI")
        ' This uses the same framing as each upload, "TTI" followed by the command byte twice
        ' (here 7), but with no length or data after it.
        frmMain.SerialPort1.Write(New Byte() {&H7, &H7}, 0, 2)


        ProgressBar_Total.Value = ProgressBar_Total.Maximum
        ProgressBar_Total.Refresh()

        'Provide a short pause before waking up the MainForm
        Dim k As Integer
        For k = 1 To 100
            System.Threading.Thread.Sleep(2)
            System.Windows.Forms.Application.DoEvents()
        Next

        Me.Hide()

        'Show the program the way we found it
        Try
            Directory.Delete(TempDirectoryPath, True)
        Catch ex As Exception
            MessageBox.Show(My.Resources.Resources.str_Could_not_delete_temporary_directory & ControlChars.NewLine & TempDirectoryPath & ControlChars.NewLine & My.Resources.Resources.str_Please_delete_it_manually, My.Resources.Resources.str_Warning, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        MessageBox.Show(My.Resources.Resources.str_Download_Complete & ControlChars.NewLine & My.Resources.Resources.str_Please_manually_restart_the_instrument, My.Resources.Resources.str_Finished, MessageBoxButtons.OK, MessageBoxIcon.Information)

        Me.Close()

    End Sub

    Private Function ExtractResourceArchive(ByVal path As String) As Boolean
        'Check to make sure the zip file actually exists
        If File.Exists(path) = False Then
            MessageBox.Show(My.Resources.Resources.str_Could_not_find_file_specified, My.Resources.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If

        'Pick a random temporary directory
        Dim rand As Integer
        Randomize()
        ' Rnd returns at least 0 and less than 1, so the suffix runs from 1000000 to 9999999 and
        ' always has seven digits.
        rand = CInt(Math.Ceiling(1000000 + (Rnd() * 8999999)))
        TempDirectoryPath = "C:\Temp_" & rand.ToString
        ' CreateDirectory does not fail when the folder exists, so a repeated random name reuses
        ' that folder and the extraction overwrites matching files.
        Directory.CreateDirectory(TempDirectoryPath)

        'Try to extract that zip file
        Try
            Using Zip = ZipFile.Read(path)
                Zip.ExtractAll(TempDirectoryPath, ExtractExistingFileAction.OverwriteSilently)
            End Using
        Catch ex As Exception
            MessageBox.Show(String.Format(My.Resources.Resources.str_There_was_a_problem_extracting_that_zip_file & "  {0}", ex.Message), My.Resources.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Warning _
                    , MessageBoxDefaultButton.Button1)

            Try
                Directory.Delete(TempDirectoryPath, True)
            Catch ex2 As Exception
            End Try

            Return False
        End Try

        Return True

    End Function

    Public Function ParseCommandFile(ByVal folderPath As String) As Boolean
        'First check if the command file is present
        Dim commandFilePath As String = Path.Combine(folderPath, "command.txt") ' the folder the archive was extracted to
        Dim commandFileText As String = ""
        If File.Exists(commandFilePath) = False Then
            MessageBox.Show(My.Resources.Resources.str_Upgrade_command_file_was_not_found_in_the_selected_archive, My.Resources.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)

            Return False
        End If

        Try
            commandFileText = File.ReadAllText(commandFilePath)
        Catch ex As Exception
            MessageBox.Show(My.Resources.Resources.str_Error_reading_command_file, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        'The command file is just a series of lines.  Each line contains a command byte, filename, length, and description
        Dim commandFileLinesArray As String()
        Dim commandFileLineArray As String()
        ' Lines are split on carriage return and line feed, and empty entries such as the one after
        ' a trailing line break are dropped.
        commandFileLinesArray = commandFileText.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)

        'Setup the progress bar
        NumberOfFilesToUpload = commandFileLinesArray.Length
        ProgressBar_Total.Maximum = NumberOfFilesToUpload

        Array.Resize(FilesToUpload, NumberOfFilesToUpload)

        For i As Integer = 0 To NumberOfFilesToUpload - 1
            commandFileLineArray = commandFileLinesArray(i).Split("|")
            FilesToUpload(i) = New FileToUploadClass
            Dim command As Integer
            Try
                command = commandFileLineArray(0)
            Catch ex As Exception
                MessageBox.Show("Could not determine the command code for one or more of the commands listed in the command file. Failed to convert command ID String to Integer." _
                                , "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End Try
            FilesToUpload(i).command = CInt(command)

            FilesToUpload(i).path = Path.Combine(folderPath, commandFileLineArray(1))
            FilesToUpload(i).description = commandFileLineArray(2)
            'For now just ignore the file length stored in the command file.  We can just check the length in code
            If Not IsInsideFolder(folderPath, FilesToUpload(i).path) OrElse Not File.Exists(FilesToUpload(i).path) Then
                FilesToUpload(i).skip = True
                FilesToUpload(i).size = 0
            Else
                FilesToUpload(i).skip = False
                Dim FileInfo As New FileInfo(FilesToUpload(i).path)
                ' FileInfo.Length is a Long stored into an Integer, so a file larger than
                ' Integer.MaxValue bytes overflows here.
                FilesToUpload(i).size = FileInfo.Length
            End If
        Next

        Return True

    End Function

    Private Function IsInsideFolder(ByVal basePath As String, ByVal candidatePath As String) As Boolean
        Try
            ' The trailing separator stops a sibling such as C:\Temp_1234567X from matching the
            ' base C:\Temp_1234567, and the comparison ignores case as Windows paths do.
            Dim baseFull As String = Path.GetFullPath(basePath).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim candidateFull As String = Path.GetFullPath(candidatePath)
            Return candidateFull.StartsWith(baseFull, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' A path that cannot be resolved counts as outside the folder, so its entry is
            ' skipped.
            Return False
        End Try
    End Function

    Public Function UploadFile(ByRef file As FileToUploadClass, ByRef ProgressBar As ProgressBar) As Boolean
        ' Skipped entries send nothing over the port and report success.
        If file.skip = True Then
            Return True
        End If

        Dim stream As FileStream = New FileStream(file.path, FileMode.Open)
        Dim numBytes As Integer
        numBytes = file.size

        Dim data() As Byte
        ReDim data(0 To numBytes - 1)


        Dim bytesSent As Integer = 0
        Dim page As Integer = 0
        Dim checksum As Integer = 0



        stream.Read(data, 0, numBytes)
        stream.Close()

        ' simple checksum, just add up all the bytes (and reduce it modulo 0xFFFF if
        ' it exceeds that value).
        Dim checksumi As Integer
        For checksumi = 0 To data.Length - 1
            checksum += data(checksumi)
            If (checksum > 65535) Then
                checksum = checksum Mod 65535
            End If
        Next


        TextBox_Status.Text = My.Resources.Resources.str_Uploading & " " & file.description
        TextBox_Status.Refresh()

        'Setup the call. We always send the string "TTI" followed by the command byte twice, then the length

        frmMain.SerialPort1.Write("TTI")
        ' Command values are narrowed from Integer to Byte, so a command outside 0 to 255 throws
        ' OverflowException here.
        frmMain.SerialPort1.Write(New Byte() {file.command, file.command}, 0, 2)

        'Give the receiving instrument some time to reset the file buffer
        System.Threading.Thread.Sleep(1000)

        ' The length goes out big-endian, most significant byte first, so 70000 (&H00011170) is
        ' sent as 00 01 11 70.
        frmMain.SerialPort1.Write(New Byte() {CByte((numBytes >> 24) And CInt(&HFF))}, 0, 1)
        frmMain.SerialPort1.Write(New Byte() {CByte((numBytes >> 16) And CInt(&HFF))}, 0, 1)
        frmMain.SerialPort1.Write(New Byte() {CByte((numBytes >> 8) And CInt(&HFF))}, 0, 1)
        frmMain.SerialPort1.Write(New Byte() {CByte(numBytes And CInt(&HFF))}, 0, 1)

        'Give the receiving instrument some time to catch up
        System.Threading.Thread.Sleep(1000)

        While bytesSent < data.Length
            numBytes = data.Length - bytesSent
            If (numBytes > 256) Then
                numBytes = 256
            End If
            ' page * 256 equals bytesSent because every chunk but the last is exactly 256 bytes,
            ' so a 600 byte file goes out as 256, 256 and 88.
            frmMain.SerialPort1.Write(data, page * 256, numBytes)
            bytesSent += numBytes
            page += 1
            If ProgressBar IsNot Nothing Then
                ' The chunk sizes add up to the file size that was set as Maximum, so Value ends
                ' exactly at Maximum.
                ProgressBar.Value += numBytes
            End If

            'Catch the instrument up
            System.Threading.Thread.Sleep(100)
        End While

    End Function
End Class

''' <summary>
''' Holds one command file entry. Skip is set for missing or out-of-folder files, and their size is
''' then 0.
''' </summary>
Public Class FileToUploadClass
    Public path As String
    Public description As String
    Public size As Integer
    Public command As Integer
    Public skip As Boolean
End Class
