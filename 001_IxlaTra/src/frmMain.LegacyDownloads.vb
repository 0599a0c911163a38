' Polls a serial-connected instrument, finds framed file transfers in the incoming bytes and saves
' each received trace to the configured download folder; a separate routine dumps LTS-1500
' readings to a text file. Two polling paths exist. TestCurrentConnection2 appends port bytes to
' the shared DataReceived buffer, ParseSerialInput looks for a "START" header, and DownloadFiles2
' completes one 8457-byte packet. TestCurrentConnection scans one large read for the same header
' and hands the rest to the three-argument DownloadFiles2, which pulls further 8448-byte files
' straight off the port. Both paths share SerialPort1 and SafeBaseStream, and any exception while
' polling tears the port down, marks the connection lost and re-enables the scope prompt timer.
' ConnectionManagerTimerTick starts ConnectionManager on a background thread, which
' DownloadLTS1500Files suspends while it drives the port itself through SendCommand.
Imports System.Threading
Imports System.IO
Imports System.IO.Ports
Imports System.IO.Compression

Partial Public Class frmMain
    Inherits Form


    ' Connect to instrument. Formerly waited for results here: now a busy poll and send then continuous parse byte stream
    ' Previously, busy poll, send command, wait for answer
    ' Prefer to just send and always poll (and response comes in asynchronously as packets are recieved and parsed
    ' Parse packets as they look like a packet rather than looking for specific data the function called in a wait loop
    ' wants to see
    Public Sub TestCurrentConnection2()

        ' Only runs when the status text is not already "Connected", so the tooltip is rebuilt and
        ' shown once per transition rather than on every poll.
        If TSB_ConnectionStatus.Text <> "Connected" Then
            TSB_ConnectionStatus.Text = "Connected"
            TSB_ConnectionStatus.ToolTipText = "Connected to " & Connection.InstrumentModel & " v." & Connection.InstrumentVersion.ToString & ControlChars.NewLine & "on " & Connection.PortName & " at " & Connection.BaudRate.ToString & " bits/second"
            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 139, TSB_ConnectionStatus.Bounds.Y + 27})
            TSB_ConnectionStatus.Image = My.Resources.Connected
        End If

        Try

            ' Don't know if this ever returns an error
            ' Should try resetting the port if it is open but stops responding
            If SerialPort1.IsOpen = False Then
                ' Opening here is also how a closed port recovers; its base stream is kept in
                ' SafeBaseStream so the catch block can still suppress its finalizer when the port
                ' is no longer open.
                SerialPort1.Open()
                SafeBaseStream = SerialPort1.BaseStream
            End If

            Dim x
            ' Just get bytes in the buffer, buffers or other streaming will accumulate packets over time

            Dim RxBytes = SerialPort1.BytesToRead

            If RxBytes > 0 Then ' Byte, byte, byte, ...
                ' x records the old length so the new bytes land after those still unparsed; e.g.
                ' 3 leftover bytes plus 20 new ones gives a 23-byte buffer filled from index 3.
                x = DataReceived.Length
                Array.Resize(DataReceived, DataReceived.Length + RxBytes)
                SerialPort1.Read(DataReceived, x, RxBytes)

                ' ParseSerialInput consumes DataReceived from the front, so whatever it leaves,
                ' such as a partial header after a timeout, is kept for the next poll.
                ParseSerialInput()
            End If

        Catch ex As Exception
            ' Any failure while polling is treated as a lost connection: the port is closed if
            ' still open, otherwise the kept base stream has its finalizer suppressed, and both
            ' references end up Nothing.
            If SerialPort1 IsNot Nothing Then
                If SerialPort1.IsOpen = True Then
                    SerialPort1.Close()
                ElseIf SafeBaseStream IsNot Nothing Then
                    GC.SuppressFinalize(SafeBaseStream)
                End If
                SerialPort1 = Nothing
                SafeBaseStream = Nothing
            End If

            TSB_ConnectionStatus.Image = My.Resources.Disconnected
            TSB_ConnectionStatus.Text = "Disconnected"
            TSB_ConnectionStatus.ToolTipText = "Disconnected" & ControlChars.Cr & "Click to manually connect"

            ' Re-enabling this timer lets ScopeConnectionCheckTimer_Tick offer the scope download
            ' again after a disconnect.
            ScopeConnectionCheckTimer.Enabled = True

            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 95, TSB_ConnectionStatus.Bounds.Y + 27})
            ' Connected = False is what makes ConnectionManagerTimerTick switch back to its 10 ms
            ' interval.
            Connection.Connected = False
            MenuBar_Update()

        End Try

    End Sub


    ''' <summary>
    ''' Scans DataReceived from the front: a leading 83 (ASCII 'S') is checked as a possible "START"
    ''' header and any other leading byte is dropped, until the buffer is empty or a short header
    ''' times out.
    ''' </summary>
    Public Sub ParseSerialInput()
        Dim LeadByte As Integer = 0
        Dim x
        ' The loop condition is the buffer length, so it runs while any byte is left; LeadByte is
        ' never changed from 0, so only index 0 is ever tested.
        While DataReceived.Length()
            ' check for leadbyte
            If DataReceived(LeadByte) = 83 Then
                ' Minimum bytes to parse a checksum
                x = 9 - DataReceived.Length
                ' x is how many bytes are still missing from the 9-byte header (5 marker bytes
                ' plus two 16-bit counts); e.g. a 4-byte buffer waits for 5 more. If they do not
                ' arrive within one second the method returns and the partial header stays
                ' buffered for the next poll.
                If x > 0 Then
                    Dim TimeOut As DateTime = Now().AddSeconds(1)
                    While SerialPort1.BytesToRead < x
                        If Now > TimeOut Then
                            Exit Sub
                        End If
                    End While
                    ' After the busy wait on BytesToRead the buffer is grown to exactly 9 bytes
                    ' and the missing tail is read in.
                    Array.Resize(DataReceived, DataReceived.Length + x)
                    SerialPort1.Read(DataReceived, DataReceived.Length - x, x)
                End If
                ' Only a full "START" marker triggers a download; a lone 'S' followed by other
                ' bytes falls through and is discarded like any other byte.
                If ChrW(DataReceived(0)) = "S" And ChrW(DataReceived(1)) = "T" And ChrW(DataReceived(2)) = "A" And ChrW(DataReceived(3)) = "R" And ChrW(DataReceived(4)) = "T" Then

                    DownloadFiles2()
                End If
                ' Zeroing the lead byte means the next pass takes the Else branch and drops it, so
                ' after a download or a false 'S' scanning resumes from the following byte. When
                ' DownloadFiles2 has reset the buffer to a single zero byte, this empties it and
                ' ends the loop.
                DataReceived(0) = Nothing

            Else
                ' Drops the first byte by copying the rest into a shorter array; for a 1-byte
                ' buffer NewArray is empty (upper bound -1), the buffer shrinks to zero length and
                ' the loop ends.
                Dim NewArray(DataReceived.Length - 1 - 1) As Byte
                Array.ConstrainedCopy(DataReceived, 1, NewArray, 0, DataReceived.Length - 1)
                Array.Resize(DataReceived, DataReceived.Length - 1)
                Array.Copy(NewArray, DataReceived, NewArray.Length)
                LeadByte = 0
            End If
        End While

    End Sub

    ''' <summary>
    ''' Completes and saves one file from a packet whose header sits at the start of DataReceived: 9
    ''' header bytes plus 8448 file bytes, 8457 in all.
    ''' </summary>
    Public Sub DownloadFiles2()

        Dim FileSize As Int32
        Dim MemUsed As Int32

        Dim Remaining As Int32

        Dim StartTime As DateTime = Now().AddSeconds(3)
        Dim FileData(8447) As Byte
        Dim Filename(15) As Char
        Dim StartFiles As String
        Dim NewFilename As String
        Dim NewChar(255) As Char
        Dim FilenameCounter = 1

        ' Both counts are big-endian 16-bit values; e.g. bytes 0x01 0x2C give 300. Only MemUsed
        ' affects what happens below.
        FileSize = DataReceived(5)
        FileSize <<= 8
        FileSize = FileSize Or DataReceived(6)
        MemUsed = DataReceived(7)
        MemUsed <<= 8
        MemUsed = MemUsed Or DataReceived(8)

        ' Remaining is what the port still owes to reach 8457 bytes: 8448 when only the header is
        ' buffered, and zero or negative once the whole packet is already there.
        Remaining = 8457 - DataReceived.Length

        If Remaining > 0 Then
            ' Waits up to three seconds, counted from StartTime set on entry; on timeout
            ' ReadExisting discards what has arrived of the rest of the packet and nothing is
            ' saved.
            While SerialPort1.BytesToRead < Remaining
                If Now() > StartTime Then
                    SerialPort1.ReadExisting()
                    Exit Sub
                End If
            End While
            Array.Resize(DataReceived, 8457)
            SerialPort1.Read(DataReceived, DataReceived.Length - Remaining, Remaining)
        End If


        ' Only the 8448 bytes after the header are passed on; any bytes buffered beyond offset
        ' 8457 stay in DataReceived.
        Array.ConstrainedCopy(DataReceived, 9, FileData, 0, 8448)

        StartFiles = My.Settings.FileDirectory

        'get filename from file
        Dim counter As Integer = 0
        ' The trace name is read from offset 0x1FC0 (8128) of the file data, up to 15 characters,
        ' stopping at a zero byte; e.g. "FIBER1" then 0 gives a 6-character name. If no zero
        ' appears, Filename keeps its 16th, still-null element, which ToTraceFileName turns into
        ' an underscore.
        While counter < 15
            Filename(counter) = ChrW(FileData(&H1FC0 + counter))
            If Filename(counter) = ChrW(0) Then
                Array.Resize(Filename, counter)
                Exit While
            End If
            counter += 1
        End While
        NewFilename = ToTraceFileName(Filename)

        Dim ReturnFilename As String = StartFiles & "\" & NewFilename & ".TRC"

        ' Collisions get an underscore and random lowercase letters inserted before the first dot,
        ' or at the end when there is none, with one more letter each round; e.g. FIBER1 exists,
        ' so FIBER1_k is tried, then FIBER1_k_qd. rand.Next(97, 122) excludes its upper bound, so
        ' letters run a to y.
        While File.Exists(ReturnFilename)
            Dim rand As New Random()
            Array.Resize(NewChar, FilenameCounter)
            For i As Integer = 0 To FilenameCounter - 1
                NewChar(i) = ChrW(rand.Next(97, 122))
            Next
            Dim Index As Integer = NewFilename.IndexOf(".")
            If Index < 0 Then Index = NewFilename.Length
            NewFilename = NewFilename.Insert(Index, "_")
            NewFilename = NewFilename.Insert(Index + 1, NewChar)
            ReturnFilename = StartFiles & "\" & NewFilename & ".TRC"
            FilenameCounter = FilenameCounter + 1
        End While
        Array.Resize(NewChar, 255)
        FilenameCounter = 1
        Try
            ' Conversion and writing happen in SaveOTDRFileFromOVXInstrumentFile; if it throws,
            ' the user sees the message and DataReceived is left as it is.
            SaveOTDRFileFromOVXInstrumentFile(ReturnFilename, FileData)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Transfer Error")
            Exit Sub
        End Try

        ' When MemUsed is zero the buffer is cut to one zero byte that ParseSerialInput then
        ' discards; otherwise the full packet stays in DataReceived and is rescanned byte by byte.
        If MemUsed = 0 Then
            Array.Resize(DataReceived, 1)
            DataReceived(0) = 0
        End If

    End Sub

    ''' <summary>
    ''' Polls every 10 ms while disconnected and every 50 ms once connected; the interval is only
    ''' switched between those two values, so any other setting is left alone.
    ''' </summary>
    Public Sub ConnectionManagerTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConnectionManagerTimer.Tick
        If Connection.Connected = True And ConnectionManagerTimer.Interval = 10 Then
            ConnectionManagerTimer.Interval = 50
        End If

        If Connection.Connected = False And ConnectionManagerTimer.Interval = 50 Then
            ConnectionManagerTimer.Interval = 10
        End If

        ' At most one ConnectionManager thread runs at a time, and a tick while it is alive does
        ' nothing. Starting one also stops this timer, so ticks resume only when something else
        ' starts it again; as a background thread it does not keep the process alive.
        If ConnectionManagerThread IsNot Nothing Then
            If ConnectionManagerThread.IsAlive = True Then
                Exit Sub
            End If
        End If

        ConnectionManagerThread = New Thread(AddressOf ConnectionManager)
        ConnectionManagerThread.Priority = ThreadPriority.Lowest
        ConnectionManagerThread.IsBackground = True
        ConnectionManagerThread.Start()
        ConnectionManagerTimer.Stop()
    End Sub

    ''' <summary>
    ''' Alternative poll that reads one large chunk and looks for the "START" header anywhere in it,
    ''' rather than the byte-by-byte DataReceived path of TestCurrentConnection2.
    ''' </summary>
    Public Sub TestCurrentConnection()
        Dim CommStatus

        Dim RxCount
        Dim RxStatusBuffer(65000) As Byte ' I just need enough to see if the instrment replyed or not

        If TSB_ConnectionStatus.Text <> "Connected" Then
            TSB_ConnectionStatus.Text = "Connected"
            TSB_ConnectionStatus.ToolTipText = "Connected to " & Connection.InstrumentModel & " v." & Connection.InstrumentVersion.ToString & ControlChars.NewLine & "on " & Connection.PortName & " at " & Connection.BaudRate.ToString & " bits/second"
            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 139, TSB_ConnectionStatus.Bounds.Y + 27})
            TSB_ConnectionStatus.Image = My.Resources.Connected
        End If

        Try

            ' Don't know if this ever returns an error
            ' Should try resetting the port if it is open but stops responding
            If SerialPort1.IsOpen = False Then
                SerialPort1.Open()
                SafeBaseStream = SerialPort1.BaseStream
            End If

            Dim RxBytes As Integer
            ' Only runs for a seekable base stream: each of the first two reads is undone by
            ' restoring the position, and the third leaves the stream one byte further on.
            If SerialPort1.BaseStream.CanSeek Then
                RxCount = SerialPort1.BaseStream.Position
                CommStatus = SerialPort1.BaseStream.ReadByte
                SerialPort1.BaseStream.Position = RxCount
                CommStatus = SerialPort1.BaseStream.ReadByte
                SerialPort1.BaseStream.Position = RxCount
                CommStatus = SerialPort1.BaseStream.ReadByte
            End If

            RxBytes = SerialPort1.BytesToRead

            ' Nothing is read until more than 1000 bytes are waiting, so short traffic stays in
            ' the port buffer for a later poll.
            If (RxBytes > 1000) Then
                SerialPort1.Read(RxStatusBuffer, 0, RxBytes)

                ' The scan stops 9 bytes before the end so a header found at p always has its
                ' marker and both counts inside the data read; e.g. 1200 bytes are scanned at p =
                ' 0 to 1190.
                For p As Integer = 0 To RxBytes - 10

                    ' 83, 84, 65, 82, 84 are the ASCII codes of "START". Trimming the buffer to
                    ' RxBytes lets the called overload work out how many file bytes actually
                    ' arrived after the header.
                    If RxStatusBuffer(p) = 83 And RxStatusBuffer(p + 1) = 84 And RxStatusBuffer(p + 2) = 65 And RxStatusBuffer(p + 3) = 82 And RxStatusBuffer(p + 4) = 84 Then
                        Array.Resize(RxStatusBuffer, RxBytes)
                        Dim FileTotal As Int32 = RxStatusBuffer(p + 5)
                        FileTotal <<= 8
                        FileTotal = FileTotal Or RxStatusBuffer(p + 6)
                        Dim DataLeft As Int32 = RxStatusBuffer(p + 7)
                        DataLeft <<= 8
                        DataLeft = DataLeft Or RxStatusBuffer(p + 8)
                        ' DataLeft is passed as NumFiles, the number of files to save including
                        ' the one starting at p + 9. The scan carries on afterwards, so a later
                        ' "START" in the same buffer is handled too.
                        DownloadFiles2(RxStatusBuffer, p + 9, DataLeft)
                    End If

                Next
            End If


        Catch ex As Exception
            ' Same teardown as in TestCurrentConnection2, with the Connect button's tooltip also
            ' changed to show there is no instrument.
            If SerialPort1 IsNot Nothing Then
                If SerialPort1.IsOpen = True Then
                    SerialPort1.Close()
                ElseIf SafeBaseStream IsNot Nothing Then
                    GC.SuppressFinalize(SafeBaseStream)
                End If
                SerialPort1 = Nothing
                SafeBaseStream = Nothing
            End If

            TSB_ConnectionStatus.Image = My.Resources.Disconnected
            TSB_ConnectionStatus.Text = "Disconnected"
            TSB_ConnectionStatus.ToolTipText = "Disconnected" & ControlChars.Cr & "Click to manually connect"

            ScopeConnectionCheckTimer.Enabled = True

            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 95, TSB_ConnectionStatus.Bounds.Y + 27})
            Connection.Connected = False
            MenuBar_Update()
            TSB_Connect.ToolTipText = "Start VI: *Instrument not connected*"
        End Try

    End Sub


    ''' <summary>
    ''' For the OVX and OVP OTDR models only (other models do nothing), saves NumFiles traces of
    ''' 8448 bytes each. The first comes from Data at StartIndex, topped up from the port if short,
    ''' and each later one is read whole from the port.
    ''' </summary>
    Public Sub DownloadFiles2(ByRef Data() As Byte, ByVal StartIndex As Integer, ByVal NumFiles As Integer)

        Dim File1(8447) As Byte
        Dim File2(8447) As Byte
        Dim Remaining As Int32
        Dim CurrentSize As Integer = Data.Length - StartIndex
        Dim Filename(15) As Char
        Dim Counter = 1
        Dim NewChar(255) As Char


        Dim StartFiles As String = My.Settings.FileDirectory

        If Connection.InstrumentModel = "OVX (OTDR)" Or Connection.InstrumentModel = "OVP (OTDR)" Then
            ' When fewer than 8448 file bytes came with the header, the rest is waited for (up to
            ' three seconds) and stitched on; e.g. 2000 buffered bytes leave 6448 to read into
            ' File1, which is trimmed to that size and copied after the 2000 in File2.
            If CurrentSize < 8448 Then
                Dim TimeOut = Now().AddSeconds(3)
                Remaining = 8448 - CurrentSize

                While SerialPort1.BytesToRead < Remaining
                    If Now() > TimeOut Then
                        MessageBox.Show("File transfer failed. Please restart the instrument and try again.", "Warning", MessageBoxButtons.OK)
                        SerialPort1.BaseStream.Flush()
                        Exit Sub
                    End If
                End While
                SerialPort1.Read(File1, 0, Remaining)
                Array.Resize(File1, Remaining)

                Array.Copy(Data, StartIndex, File2, 0, CurrentSize)

                File1.CopyTo(File2, CurrentSize)
            Else
                ' Bytes in Data beyond the first 8448 are not used here; later files come from the
                ' port.
                Array.Copy(Data, StartIndex, File2, 0, 8448)
            End If

            ' Same name extraction as in the single-file path: up to 15 characters from offset
            ' 0x1FC0, stopping at a zero byte.
            For p As Integer = 0 To 14
                Filename(p) = ChrW(File2(&H1FC0 + p))
                If Filename(p) = ChrW(0) Then
                    Array.Resize(Filename, p)
                    Exit For
                End If
            Next

            Dim NewFilename As String = ToTraceFileName(Filename)

            Dim Index As Integer
            Dim ReturnFilename As String = StartFiles & "\" & NewFilename & ".TRC"

            ' Same collision renaming as the other DownloadFiles2: an underscore and a growing run
            ' of random letters go before the first dot, or at the end.
            While File.Exists(ReturnFilename)
                Dim rand As New Random()
                Array.Resize(NewChar, Counter)
                For i As Integer = 0 To Counter - 1
                    NewChar(i) = ChrW(rand.Next(97, 122))
                Next
                Index = NewFilename.IndexOf(".")
                If Index < 0 Then Index = NewFilename.Length
                NewFilename = NewFilename.Insert(Index, "_")
                NewFilename = NewFilename.Insert(Index + 1, NewChar)
                ReturnFilename = StartFiles & "\" & NewFilename & ".TRC"
                Counter = Counter + 1
            End While
            Array.Resize(NewChar, 255)
            Counter = 1

            Try
                SaveOTDRFileFromOVXInstrumentFile(ReturnFilename, File2)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Transfer Error")
                Exit Sub
            End Try

            ' NumFiles counts the file just saved, so the loop fetches NumFiles - 1 more; e.g. 3
            ' means two further reads from the port, and both 0 and 1 stop after the first file.
            If NumFiles = 0 Then
                Exit Sub
            Else
                For i As Integer = 1 To NumFiles - 1
                    Array.Resize(File2, 8448)

                    Dim FileTimeOut = Now().AddSeconds(3)
                    ' Each further file waits up to three seconds for all 8448 bytes to be
                    ' buffered before a single Read takes them; a timeout abandons the remaining
                    ' files.
                    While SerialPort1.BytesToRead < 8448
                        If Now() > FileTimeOut Then
                            MessageBox.Show("File transfer failed. Please restart the instrument and try again.", "Warning", MessageBoxButtons.OK)
                            Exit Sub
                        End If
                    End While
                    SerialPort1.Read(File2, 0, 8448)


                    ' Filename is reset to 15 slots because the previous name may have shrunk it;
                    ' with no zero byte, all 15 characters are kept.
                    Array.Resize(Filename, 15)
                    For p As Integer = 0 To 14
                        Filename(p) = ChrW(File2(&H1FC0 + p))
                        If Filename(p) = ChrW(0) Then
                            Array.Resize(Filename, p)
                            Exit For
                        End If
                    Next

                    NewFilename = ToTraceFileName(Filename)

                    Dim Index2 As Integer
                    ReturnFilename = StartFiles & "\" & NewFilename & ".TRC"

                    While File.Exists(ReturnFilename)
                        Dim rand As New Random()
                        Array.Resize(NewChar, Counter)
                        For j As Integer = 0 To Counter - 1
                            NewChar(j) = ChrW(rand.Next(97, 122))
                        Next
                        Index2 = NewFilename.IndexOf(".")
                        If Index2 < 0 Then Index2 = NewFilename.Length
                        NewFilename = NewFilename.Insert(Index2, "_")
                        NewFilename = NewFilename.Insert(Index2 + 1, NewChar)
                        ReturnFilename = StartFiles & "\" & NewFilename & ".TRC"
                        Counter = Counter + 1
                    End While

                    Array.Resize(NewChar, 255)
                    Counter = 1


                    ' A failed save stops the rest of the batch; files saved earlier in the loop
                    ' are not touched.
                    Try
                        SaveOTDRFileFromOVXInstrumentFile(ReturnFilename, File2)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Transfer Error")
                        Exit For
                    End Try


                Next

            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows the scope download prompt once: the timer disables itself before asking, and the
    ''' disconnect handling in the polling methods enables it again. Agreeing and picking a folder
    ''' sends the single byte 0x10 to the instrument.
    ''' </summary>
    Private Sub ScopeConnectionCheckTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScopeConnectionCheckTimer.Tick
        If Connection.InstrumentModel = ModelName_4 Then
            ScopeConnectionCheckTimer.Enabled = False
            If MessageBox.Show("Download files from attached video scope instrument?" & ControlChars.NewLine & ControlChars.NewLine & "(If you select no, the software will need to be restarted to see this message again)", ModelName_4, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                Exit Sub
            Else
                FolderBrowserDialog_ScopeSave.Description = "Select a folder for the scope files to be downloaded."
                If FolderBrowserDialog_ScopeSave.ShowDialog() = DialogResult.Cancel Then 'prompt user to choose a folder for the scope file storage
                    Exit Sub
                Else
                    SerialPort1.Write({&H10}, 0, 1)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dumps an LTS-1500's stored readings to a text file: 2000 records of 3 measurements each are
    ''' read over a user-chosen COM port at 19200 baud and written out as tagged blocks.
    ''' </summary>
    Public Sub DownloadLTS1500Files()
        Dim lts1500measurements(12000) As Char
        Dim lts1500wavelength As String
        Dim X, Y As Integer
        Dim OLDLTS(1999) As OldLTSFile
        Dim Temp As Integer
        Dim COMPort As String

        Refresh()

        If frmEnterCOMPort.ShowDialog = DialogResult.Cancel Then
            Exit Sub
        Else
            COMPort = frmEnterCOMPort.ListBox1.SelectedItem
        End If

        SaveFileDialog1.OverwritePrompt = True
        SaveFileDialog1.Filter = "LTS Dump File (*.lts)|*.lts"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.DefaultExt = ".lts"
        SaveFileDialog1.FileName = ""

        If SaveFileDialog1.ShowDialog <> DialogResult.Cancel Then
            ' ConnectionManagerThread is suspended for the transfer; each Exit Sub below, as well
            ' as the normal end, resumes it.
            ConnectionManagerThread.Suspend()
        Else
            Exit Sub
        End If


        LTSDumpFileName = SaveFileDialog1.FileName
        Me.Refresh()

        ' The port is closed first because PortName can only be changed on a closed port;
        ' SendCommand then reopens it with these settings.
        SerialPort1.Close()

        SerialPort1.PortName = COMPort
        SerialPort1.BaudRate = 19200
        SerialPort1.ReadTimeout = 2000
        SerialPort1.WriteTimeout = 50

        ' SendCommand reports no failure, so whether the port ended up open is what decides if the
        ' transfer goes on.
        SendCommand(Chr(18))

        If SerialPort1.IsOpen = False Then
            MessageBox.Show("Please make sure the COM port is set correctly, the USB cable is connected to the LTS-1500, and that it is turned on.", "Transfer Failed", MessageBoxButtons.OK)
            ConnectionManagerThread.Resume()
            Exit Sub
        Else
            ' After a one-second pause, each of the 6000 measurements waits up to 500 ms, by tick
            ' count, for at least 2 bytes before decoding.
            Thread.Sleep(1000)
            For X = 0 To 1999
                OLDLTS(X) = New OldLTSFile
                For Y = 0 To 2
                    OLDLTS(X).Measurement(Y) = New OldLTSFileMeasurement

                    Dim TimeOut As Integer = My.Computer.Clock.TickCount + 500
                    ' Check for new data before processing
                    While SerialPort1.BytesToRead < 2

                        If My.Computer.Clock.TickCount > TimeOut Then
                            MessageBox.Show("Please make sure the COM port is set correctly, the USB cable is connected to the LTS-1500, and that it is turned on.", "Transfer Failed", MessageBoxButtons.OK)
                            ConnectionManagerThread.Resume()
                            Exit Sub
                        End If
                    End While


                    Try
                    ' For a measurement marked Valid, the four following ASCII digits give a value
                    ' with two decimals, e.g. "1234" becomes 1*10 + 2 + 3/10 + 4/100 = 12.34, and
                    ' a fifth byte is read and discarded; otherwise a single byte is discarded.
                    OLDLTS(X).Measurement(Y) = DecodeStupidOldLTSFormatBytes().Measurement(0)
                    If OLDLTS(X).Measurement(Y).Valid = True Then
                        ' conveniently, ASCII digits convert easily
                        Temp = SerialPort1.ReadByte - &H30
                        OLDLTS(X).Measurement(Y).Measurement = Temp * 10
                        Temp = SerialPort1.ReadByte - &H30
                        OLDLTS(X).Measurement(Y).Measurement += Temp
                        Temp = SerialPort1.ReadByte - &H30
                        OLDLTS(X).Measurement(Y).Measurement += Temp / 10
                        Temp = SerialPort1.ReadByte - &H30
                        OLDLTS(X).Measurement(Y).Measurement += Temp / 100
                        Temp = SerialPort1.ReadByte
                    Else
                        Temp = SerialPort1.ReadByte
                    End If
                    Catch ex As Exception
                        ' Any exception, including a ReadByte that runs past the 2000 ms
                        ' ReadTimeout, aborts the transfer with nothing written.
                        MessageBox.Show("Please make sure the COM port is set correctly, the USB cable is connected to the LTS-1500, and that it is turned on.", "Transfer Failed", MessageBoxButtons.OK)
                        ConnectionManagerThread.Resume()
                        Exit Sub
                    End Try

                Next Y
            Next X

            Dim SW As New StreamWriter(LTSDumpFileName)

            For X = 0 To 1999
                For Y = 0 To 2
                    lts1500wavelength = OLDLTS(X).Measurement(Y).Wavelength.ToString
                    ' Each measurement becomes a block like <F5.1>, its wavelength, its signed
                    ' value, a 0, then </F5.1> and a blank line.
                    SW.Write("<F" & X.ToString & "." & Y.ToString & ">" & ControlChars.NewLine)
                    SW.Write(lts1500wavelength & ControlChars.NewLine)

                    lts1500wavelength = ""
                    If OLDLTS(X).Measurement(Y).Positive = False Then
                        lts1500wavelength = "-"
                    End If
                    lts1500wavelength &= OLDLTS(X).Measurement(Y).Measurement.ToString

                    ' Over-range values are replaced by 99.99 or -99.99 according to the sign,
                    ' overwriting the '-' prefix added above rather than doubling it.
                    If OLDLTS(X).Measurement(Y).OverRange Then
                        If OLDLTS(X).Measurement(Y).Positive Then
                            lts1500wavelength = 99.99
                        Else
                            lts1500wavelength = -99.99
                        End If
                    End If

                    SW.Write(lts1500wavelength & ControlChars.NewLine)
                    SW.Write(0 & ControlChars.NewLine)
                    SW.Write("</F" & X.ToString & "." & Y.ToString & ">" & ControlChars.NewLine & ControlChars.NewLine)
                Next Y


            Next X
            ' The writer is closed only after all 6000 blocks are written.
            SW.Close()
            ConnectionManagerThread.Resume()
        End If

    End Sub

    ''' <summary>
    ''' Sends Command up to five times until the instrument answers with a line of "f", opening the
    ''' port first if needed. Failures are not reported: it just returns, with the port closed after
    ''' a failed write.
    ''' </summary>
    Private Sub SendCommand(ByVal Command As String)
        Dim LCR As String = Nothing
        Dim NCount As Short = Nothing
        SerialFailed = False
        ' An open failure is retried once after a 300 ms busy wait; a second failure returns
        ' without sending anything.
        If SerialPort1.IsOpen = False Then
            Try
                SerialPort1.Open()
            Catch ex As Exception
                Dim aaa As DateTime
                aaa = Now.AddMilliseconds(300)
                While Now < aaa
                End While
                Try
                    SerialPort1.Open()
                Catch ex1 As Exception
                    Exit Sub
                End Try
            End Try
        Else
            Try
                ' Pending input is discarded so the line read below comes after this command, with
                ' one retry after 250 ms.
                If SerialPort1.BytesToRead <> 0 Then
                    SerialPort1.DiscardInBuffer()
                End If
            Catch ex As Exception
                Dim aaa As DateTime
                aaa = Now.AddMilliseconds(250)
                While Now < aaa
                End While
                Try
                    If SerialPort1.BytesToRead <> 0 Then
                        SerialPort1.DiscardInBuffer()
                    End If
                Catch ex1 As Exception
                    Exit Sub
                End Try
            End Try
        End If

        ' The loop also stops if SerialFailed becomes True while it runs; it is reset to False on
        ' entry.
        While NCount < 5 And Not SerialFailed
            Try
                SerialPort1.Write(Command)
            Catch ex As Exception
                Try
                    SerialPort1.Close()
                Catch ex1 As Exception

                End Try
                Exit Sub
            End Try

            ' Any reply other than "f" leads to a 240 ms busy wait and an input flush before the
            ' next attempt.
            LCR = MySerialPort.RecieveLine(SerialPort1)
            NCount += 1
            If LCR = "f" Then
                Exit Sub
            Else
                'wait a bit
                Dim p As DateTime
                p = Now.AddMilliseconds(240)
                While Now < p
                End While
                Try
                    If SerialPort1.BytesToRead <> 0 Then
                        SerialPort1.DiscardInBuffer()
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try
            End If
        End While

    End Sub


    ''' <summary>
    ''' Opens the port if needed and records its base stream in SafeBaseStream, as the other polls
    ''' do, then reads the pending byte count.
    ''' </summary>
    Public Sub TestCurrentConnection2222()

        ' Don't know if this ever returns an error
        ' Should try resetting the port if it is open but stops responding
        If SerialPort1.IsOpen = False Then
            SerialPort1.Open()
            SafeBaseStream = SerialPort1.BaseStream
        End If

        Dim RxBytes = SerialPort1.BytesToRead

    End Sub

    ' Keeps the name sent by the instrument as a single file name inside the download folder
    Private Shared Function ToTraceFileName(ByVal Name As String) As String
        ' Every character listed by Path.GetInvalidFileNameChars, including the '/' separator and
        ' the null character, becomes an underscore, e.g. "A/B" gives "A_B"; an empty name stays
        ' empty, giving a file called just .TRC.
        Dim Invalid() As Char = Path.GetInvalidFileNameChars()
        Dim Chars() As Char = Name.ToCharArray()
        For i As Integer = 0 To Chars.Length - 1
            If Array.IndexOf(Invalid, Chars(i)) >= 0 Then
                Chars(i) = "_"c
            End If
        Next
        Return New String(Chars)
    End Function


End Class
