''' <summary>
''' Dumps a range of instrument memory over frmMain's serial port to a .bin file, and also starts a
''' RAM code save and runs a bitmap round trip. The text box handlers copy raw text into shared
''' fields. The dump button parses and checks those fields and asks for a file. It then pauses
''' frmMain's connection manager thread, writes one command byte followed by the start and end
''' addresses, and gathers incoming bytes until enough have arrived.
''' </summary>
Public Class frmDebug

    Public Shared FilePath As String
    ''' <summary>
    ''' Until a box is edited its field is Nothing, which Convert.ToUInt32 turns into 0, so an
    ''' untouched pair fails the equality check below.
    ''' </summary>
    Public Shared AddressFrom As String
    Public Shared AddressTo As String

    Private Sub Button_DumpDataflash_Click(sender As Object, e As EventArgs) Handles Button_DumpDataflash.Click
        ' These values come from the TextChanged handlers. Text that is not a decimal number
        ' is reported and the dump does not start.
        Dim AddressFrom_long As UInteger
        Dim AddressTo_long As UInteger
        Try
            ' Negative text, values above UInteger.MaxValue and non-numeric text all throw here
            ' and land in the Catch.
            AddressFrom_long = Convert.ToUInt32(AddressFrom)
            AddressTo_long = Convert.ToUInt32(AddressTo)
        Catch ex As Exception
            MessageBox.Show("Addresses must be decimal numbers.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Dim RequestedLength As UInteger
        Dim BytesToRead As UInteger
        Dim TotalByteCount As UInteger
        If AddressFrom_long = AddressTo_long Then
            MessageBox.Show("Start and end addresses cannot be equal", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        If (AddressFrom_long > AddressTo_long) Then
            MessageBox.Show("Start address must be less than end address.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        ' The end address is exclusive: from 1000 to 1256 gives 256 bytes.
        RequestedLength = AddressTo_long - AddressFrom_long
        SaveFileDialog1.Filter = "Binary File|*.bin"
        SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            FilePath = SaveFileDialog1.FileName
        Else
            Exit Sub
        End If
        Dim dataflashBlock() As Byte = {}
        ' Pausing this thread keeps other code off the port during the exchange; the Finally
        ' resumes it on every exit path, including the timeout's Exit Sub.
        frmMain.ConnectionManagerThread.Suspend()
        Try
        frmMain.SerialPort1.Write(New Byte() {60}, 0, 1)
        System.Threading.Thread.Sleep(1000)
        ' Most significant byte first, so 1000 is sent as 0, 0, 3, 232.
        frmMain.SerialPort1.Write(New Byte() {CByte(AddressFrom_long >> 24 And 255UL),
                                        CByte(AddressFrom_long >> 16 And 255UL),
                                        CByte(AddressFrom_long >> 8 And 255UL),
                                        CByte(AddressFrom_long And 255UL)}, 0, 4)
        System.Threading.Thread.Sleep(100)
        frmMain.SerialPort1.DiscardInBuffer() ' Mono's ReadExisting waits for a byte when none has come
        frmMain.SerialPort1.Write(New Byte() {CByte(AddressTo_long >> 24 And 255UL),
                                        CByte(AddressTo_long >> 16 And 255UL),
                                        CByte(AddressTo_long >> 8 And 255UL),
                                        CByte(AddressTo_long And 255UL)}, 0, 4)
        BytesToRead = 0
        TotalByteCount = 0
        ' The loop exits once at least RequestedLength bytes have arrived, or with a message when
        ' no byte has come for 5 seconds (the dump is then not saved).
        Dim TimeOut As DateTime = Now.AddSeconds(5)
        Do
            BytesToRead = CUInt(frmMain.SerialPort1.BytesToRead)
            If BytesToRead = 0 Then
                If Now > TimeOut Then
                    MessageBox.Show("The instrument stopped sending after " & TotalByteCount & " of " & RequestedLength & " bytes.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                Continue Do ' Mono's Read waits for a byte even when asked for none
            End If
            TimeOut = Now.AddSeconds(5)
            ' Resize keeps the bytes already read and grows the buffer so Read can append at
            ' offset TotalByteCount.
            System.Array.Resize(dataflashBlock, CInt(BytesToRead + TotalByteCount))
            frmMain.SerialPort1.Read(dataflashBlock, CInt(TotalByteCount), CInt(BytesToRead))
            TotalByteCount = TotalByteCount + BytesToRead
            If TotalByteCount >= RequestedLength Then
                Exit Do
            End If
        Loop
        ' Drops any bytes received past the requested count, so the file holds exactly
        ' RequestedLength bytes.
        System.Array.Resize(dataflashBlock, CInt(RequestedLength))
        Finally
            frmMain.ConnectionManagerThread.Resume()
        End Try
        ' Reached only after a complete read; False overwrites an existing file rather than
        ' appending to it.
        My.Computer.FileSystem.WriteAllBytes(FilePath, dataflashBlock, False)
        MessageBox.Show("Complete", "Complete", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
    End Sub

    Private Sub TextBox_DumpDataflash_From_TextChanged(sender As Object, e As EventArgs) Handles TextBox_DumpDataflash_From.TextChanged
        AddressFrom = TextBox_DumpDataflash_From.Text
    End Sub

    Private Sub TextBox_DumpDataflash_To_TextChanged(sender As Object, e As EventArgs) Handles TextBox_DumpDataflash_To.TextChanged
        AddressTo = TextBox_DumpDataflash_To.Text
    End Sub

    Private Sub frmDebug_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToParent()
    End Sub

    Private Sub Button_DownloadRAMCode_Click(sender As Object, e As EventArgs) Handles Button_DownloadRAMCode.Click
        ' The message box is modal, so the RAM code save starts only after the user dismisses it.
        MessageBox.Show("Close this window then begin code download on OTDR", "OTDR code download", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        frmMain.SaveOTDRCodeFromRAM()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim testbytes() As Byte
        ' Loads a bitmap from a fixed path, converts it with ToByteArray and writes the bytes to
        ' another fixed path; Using disposes the bitmap once the bytes are taken.
        Using testbmp As New Bitmap("c:\scope.bmp")
            testbytes = testbmp.ToByteArray()
        End Using
        System.IO.File.WriteAllBytes("C:\test.bmp", testbytes)
    End Sub
End Class
