Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports Ionic.Zip


Partial Public Class frmMain
    Inherits Form

#Region "Public Object Declarations"

#End Region

#Region "Communication Methods"
    ' Implement thread sleeping to avoid using up CPU time
    Public Sub ConnectionManager()
        Dim Buff(65000) As Byte
        Dim BytesRead As Integer
        Dim CommandBuff(1) As Byte
        Dim SystemPorts() As String
        Dim ScopeModel As Integer
        Dim StartTime As Date
        Dim ModelName As String

        ' Each pass either polls an established connection or takes one step of the search for an
        ' instrument. The loop has no exit, so it ends only with the thread that runs it. Controls
        ' are reached only through Invoke from here.
        Do
            If Connection.Connected = True Then
                ' Connection to instrument has been started
                GetNewBytes()
                ' A download started from FindCommands runs inside GetNewBytes, so it holds up
                ' this loop until it returns. Between polls, the 100 ms pause sets how often
                ' pending bytes are collected.
                Thread.Sleep(100)
            Else
                ' Connection to the instrument has not been started
                If SerialPort1 Is Nothing Then
                    ' SerialPort1 is Nothing at start and after GetNewBytes or Disconnect drop it.
                    ' It is rebuilt from the port name and rate kept in Connection. The large
                    ' driver read buffer lets a big burst wait between polls.
                    SerialPort1 = New Ports.SerialPort(Connection.PortName, Connection.BaudRate)
                    SerialPort1.ReadBufferSize = 10000000
                End If
                SystemPorts = Ports.SerialPort.GetPortNames()
                ' With no ports present the saved list is emptied. The first port to appear then
                ' makes SystemPorts exactly one longer than PortNamesListSave, and it is probed as
                ' a new device below.
                If SystemPorts.Length = 0 Then
                    ' No ports available
                    ReDim PortNamesListSave(-1)
                    Thread.Sleep(500)
                Else
                    ' Com ports are available
                    If Connection.PortName Is Nothing Then
                        If Ports.SerialPort.GetPortNames.Length = 0 Then
                            Thread.Sleep(1000)
                        Else
                            Try
                                ' We have not attempted to connect to a port yet.. start with port 1, set the baud rate and see what happens
                                Connection.PortName = Ports.SerialPort.GetPortNames()(0)
                                SerialPort1.PortName = Connection.PortName
                                SerialPort1.Open()
                                SafeBaseStream = SerialPort1.BaseStream()
                            Catch
                                'Do nothing
                            End Try
                            Thread.Sleep(500)
                        End If
                    Else
                        ' Has com port list changed?
                        Try
                            ' A newly plugged device is detected by the list growing by exactly
                            ' one. Both lists are sorted and compared position by position, and
                            ' the first mismatch, or the last entry when all earlier ones match,
                            ' is the new port. Example: saved {COM1, COM3} and now {COM1, COM2,
                            ' COM3} gives COM2 at position 1; now {COM1, COM3, COM4} gives COM4.
                            If SystemPorts.Length = PortNamesListSave.Length + 1 Then
                                ' The port is closed before PortName is changed, as SerialPort
                                ' refuses a new name on an open port.
                                SerialPort1.Close()
                                ' New device added. .Find it
                                Array.Sort(SystemPorts)
                                Array.Sort(PortNamesListSave)
                                For n As Integer = 0 To SystemPorts.Length - 1
                                    If n = SystemPorts.Length - 1 Then
                                        ' Last element of array
                                        SerialPort1.PortName = SystemPorts(n)
                                        Connection.PortName = SystemPorts(n)
                                        Exit For
                                    ElseIf String.Compare(SystemPorts(n), PortNamesListSave(n)) <> 0 Then
                                        SerialPort1.PortName = SystemPorts(n)
                                        Connection.PortName = SystemPorts(n)
                                        Exit For
                                    End If
                                Next

                                ' See if the instrument is connected by sending it some information and looking for a response
                                Invoke(New MethodInvoker(Sub() ' the status icon on the window's thread, as MenuBar_Update
                                TSB_ConnectionStatus.Image = My.Resources.Connect_Pending
                                TSB_ConnectionStatus.Text = My.Resources.str_Connected
                                TSB_ConnectionStatus.ToolTipText = My.Resources.str_Connection_pending_authentication
                                End Sub))
                                Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 141, TSB_ConnectionStatus.Bounds.Y + 27)

                                ' The new port is opened at 115600 and given up to 300 ms to send
                                ' at least 4 bytes on its own. Only when nothing at all has
                                ' arrived is the byte 4 sent: first at this rate, then after each
                                ' further silent 300 ms at 231200, 462962 and finally 924800. The
                                ' rate is changed on the open port without reopening it.
                                SerialPort1.BaudRate = 115600
                                SerialPort1.Open()

                                SafeBaseStream = SerialPort1.BaseStream()

                                StartTime = Now
                                StartTime = StartTime.AddMilliseconds(300)
                                ' This wait spins without sleeping and ends early once 4 bytes are
                                ' waiting, so a quick answer is not held for the whole 300 ms.
                                Do While StartTime > Now
                                    If SerialPort1.BytesToRead >= 4 Then
                                        Exit Do
                                    End If
                                Loop

                                If SerialPort1.BytesToRead = 0 Then
                                    SerialPort1.Write({4}, 0, 1)

                                    StartTime = Now
                                    StartTime = StartTime.AddMilliseconds(300)
                                    Do While StartTime > Now
                                        If SerialPort1.BytesToRead >= 4 Then
                                            Exit Do
                                        End If
                                    Loop

                                    If SerialPort1.BytesToRead = 0 Then
                                        SerialPort1.BaudRate = 231200
                                        SerialPort1.Write({4}, 0, 1)

                                        StartTime = Now
                                        StartTime = StartTime.AddMilliseconds(300)
                                        Do While StartTime > Now
                                            If SerialPort1.BytesToRead >= 4 Then
                                                Exit Do
                                            End If
                                        Loop

                                        If SerialPort1.BytesToRead = 0 Then
                                            SerialPort1.BaudRate = 462962
                                            SerialPort1.Write({4}, 0, 1)

                                            StartTime = Now
                                            StartTime = StartTime.AddMilliseconds(300)
                                            Do While StartTime > Now
                                                If SerialPort1.BytesToRead >= 4 Then
                                                    Exit Do
                                                End If
                                            Loop

                                            ' At 924800 the byte is sent with no wait of its own;
                                            ' whatever has arrived is looked at by the Try block
                                            ' below.
                                            If SerialPort1.BytesToRead = 0 Then
                                                SerialPort1.BaudRate = 924800
                                                SerialPort1.Write({4}, 0, 1)
                                            End If
                                        End If
                                    End If
                                End If
                                ' The port goes back to 115600 whichever rate drew an answer.
                                ' Bytes already received stay in the input buffer for the Try
                                ' block below, which finds the instrument's own rate in them.
                                SerialPort1.BaudRate = 115600
                            End If
                        Catch
                        End Try
                        ' This block runs on every pass of the search branch, not only after a new
                        ' port. Whatever port is open, from the probe above or from the rotation
                        ' at the end, is checked for at least 4 waiting bytes.
                        Try
                            If SerialPort1.IsOpen = True Then
                                If SerialPort1.BytesToRead >= 4 Then
                                    ' Check to see if we are receiving commands from the instrument. If so, the instrument is working at
                                    Connection.BaudRate = 0
                                    BytesRead = SerialPort1.BytesToRead
                                    SerialPort1.Read(Buff, 0, BytesRead)
                                    ' Each position is tried as the start of one of two 3-byte
                                    ' markers followed by a rate byte, and the first match wins.
                                    ' Stopping at BytesRead - 4 keeps n + 3 inside the bytes read;
                                    ' with exactly 4 bytes only position 0 is tried.
                                    For n As Integer = 0 To BytesRead - 4
                                        If Buff(n) = &H54 And Buff(n + 1) = &H54 And Buff(n + 2) = &H49 Then
                                            Connection.BaudRate = BRRToBaudRate(Buff(n + 3))
                                            Exit For
                                        ElseIf Buff(n) = &H54 And Buff(n + 1) = &H4C And Buff(n + 2) = &H53 Then
                                            Connection.BaudRate = BRRToBaudRate(Buff(n + 3))
                                            Exit For
                                        End If
                                    Next
                                    ' If there is a baud rate to try, then try it...
                                    If Connection.BaudRate > 0 Then
                                        ' Okay, we think we know what the baud rate is. Set it and try a Get Login Info command
                                        ' We are sending a "Get Login Info" command to the scope to see if we can connect to it
                                        Dim StartTime1 As Date
                                        Dim Found1 As Boolean = False

                                        ' Instrument Login Command
                                        CommandBuff(0) = 203

                                        ' Allow for connection and response 
                                        SerialPort1.Close()
                                        ' The port is reopened at the rate taken from the marker
                                        ' and the login byte is sent. The code then waits out the
                                        ' full 500 ms, with no early exit, before counting the
                                        ' reply. The deadline is set before Open, so time spent
                                        ' opening comes out of the 500 ms.
                                        SerialPort1.BaudRate = Connection.BaudRate
                                        StartTime1 = Now
                                        StartTime1 = StartTime1.AddMilliseconds(500)
                                        SerialPort1.Open()
                                        SafeBaseStream = SerialPort1.BaseStream()
                                        SerialPort1.Write(CommandBuff, 0, 1)

                                        Do While StartTime1 > Now
                                        Loop

                                        ' Check to see if there is data back from the instrument
                                        BytesRead = SerialPort1.BytesToRead
                                        ' Continue Do leaves the port open at this rate and skips
                                        ' the rotation, so the next pass reads this same port
                                        ' again instead of moving on.
                                        If BytesRead < 4 Then
                                            ' No.. the instrument is busy.. go back try again...
                                            Thread.Sleep(250)
                                            Continue Do
                                        End If

                                        ' Yes, we have response from the instrument at this port and baud rate
                                        ' Read response from the port
                                        SerialPort1.Read(Buff, 0, BytesRead)

                                        ' Close the serial port
                                        SerialPort1.Close()

                                        ' Figure out the instrument model
                                        For n As Integer = 0 To BytesRead - 4
                                            ' The reply is searched for the marker byte &H4D. The
                                            ' three bytes after it are the model number and a
                                            ' 16-bit version, high byte first. Example: &H4D, 2,
                                            ' &H07, &HD0 gives ScopeModel 2 and InstrumentVersion
                                            ' 2000.
                                            If Buff(n) = &H4D Then
                                                Found1 = True
                                                ScopeModel = Buff(n + 1)
                                                Connection.InstrumentVersion = Buff(n + 2)
                                                Connection.InstrumentVersion <<= 8
                                                Connection.InstrumentVersion = Connection.InstrumentVersion Or Buff(n + 3)
                                                Exit For
                                            End If
                                        Next
                                        ' Without the marker the port, closed just above, is not
                                        ' open on the next pass. That pass skips the check, and
                                        ' the rotation moves to the next port.
                                        If Found1 = False Then
                                            ' Did not find anything useful in the response - try again..
                                            Thread.Sleep(500)
                                            Continue Do
                                        End If

                                        ' We have a response from the instrument on a port and at a baud rate
                                        ' Something is connected to this port at this baud rate.. go ahead and setup the scope and get on with it
                                        SerialPort1.Open()

                                        ' Turn off debug feature if it is on
                                        SerialPort1.Write({&HF3}, 0, 1)
                                        ' After byte &HF3 is sent, the port is left closed.
                                        ' Connected, set below, sends later passes to GetNewBytes:
                                        ' its first call reopens the port and returns, and its
                                        ' later calls read from it.
                                        SerialPort1.Close()

                                        ' Model 0 is split by firmware version. With the example
                                        ' above, a version of 1999 gives ModelName_0, and 2000 or
                                        ' more gives ModelName_0a. Model numbers not listed here
                                        ' get "TBD".
                                        If ScopeModel = 0 And Connection.InstrumentVersion < 2000 Then
                                            ModelName = ModelName_0
                                        ElseIf ScopeModel = 0 Then
                                            ModelName = ModelName_0a
                                        ElseIf ScopeModel = 1 Then
                                            ModelName = ModelName_1
                                        ElseIf ScopeModel = 2 Then
                                            ModelName = ModelName_2
                                        ElseIf ScopeModel = 3 Then
                                            ModelName = ModelName_3
                                        ElseIf ScopeModel = 4 Then
                                            ModelName = ModelName_4
                                        ElseIf ScopeModel = 10 Then
                                            ModelName = ModelName_10
                                        ElseIf ScopeModel = 11 Then
                                            ModelName = ModelName_11
                                        ElseIf ScopeModel = 12 Then
                                            ModelName = ModelName_12
                                        ElseIf ScopeModel = 13 Then
                                            ModelName = ModelName_13
                                        ElseIf ScopeModel = 14 Then
                                            ModelName = ModelName_14
                                        ElseIf ScopeModel = 20 Then
                                            ModelName = ModelName_20
                                        ElseIf ScopeModel = 25 Then
                                            ModelName = ModelName_25
                                        Else
                                            ModelName = "TBD"
                                        End If

                                        ' FindCommands compares this name with "CWDM (OSA)" to
                                        ' choose between DownloadCWDMFiles and DownloadOSAFiles.
                                        Connection.InstrumentModel = ModelName
                                        Connection.Connected = True
                                        Invoke(New MethodInvoker(AddressOf MenuBar_Update)) ' on the window's thread: Mono's controls break when another thread changes them
                                        Invoke(New MethodInvoker(Sub() ' the status icon on the window's thread, as MenuBar_Update
                                        TSB_ConnectionStatus.Image = My.Resources.Connected
                                        TSB_Connect.ToolTipText = My.Resources.str_Start_VI & " " & Connection.InstrumentModel
                                        MainToolStrip.Refresh()

                                        ' Tell the PC GUI to update it's connection icon
                                        TSB_ConnectionStatus.Text = My.Resources.str_Connected
                                        TSB_ConnectionStatus.ToolTipText = My.Resources.str_Connected_to_Instrument
                                        End Sub))

                                        ' Update connection tooltip
                                        Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 139, TSB_ConnectionStatus.Bounds.Y + 27)
                                        ' After the pause, the next pass finds Connected True and
                                        ' switches to polling through GetNewBytes.
                                        Thread.Sleep(500)
                                        Continue Do
                                    Else
                                        ' Set baud rate back to 115200
                                        Connection.BaudRate = 115200
                                    End If
                                ElseIf TSB_ConnectionStatus.Text = My.Resources.str_Connected Then
                                    Invoke(New MethodInvoker(Sub() ' the status icon on the window's thread, as MenuBar_Update
                                    TSB_ConnectionStatus.Image = My.Resources.Disconnected
                                    TSB_ConnectionStatus.Text = My.Resources.str_Disconnected
                                    ' Update connection tooltip
                                    TSB_ConnectionStatus.ToolTipText = My.Resources.str_Connection_Failed
                                    End Sub))
                                    ScopeConnectionCheckTimer.Enabled = True
                                    Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 141, TSB_ConnectionStatus.Bounds.Y + 27)
                                End If
                                ' The port is closed here so the rotation below can set a new
                                ' PortName.
                                If SerialPort1.IsOpen = True Then
                                    SerialPort1.Close()
                                End If
                            Else
                                ' Bummer!! try again with another port and see if we can initialize communication with the instrument
                            End If
                        Catch

                        End Try

                        ' Try another port
                        PortNameIndexSave += 1
                        ' PortNameIndexSave walks round the current port list and wraps to 0 past
                        ' the end. With 3 ports, index 2 becomes 3 and then 0.
                        If PortNameIndexSave > SystemPorts.Length - 1 Then
                            PortNameIndexSave = 0
                        End If
                        ' The next port is opened at 115200 and left open for the check at the top
                        ' of the Try block on the next pass. The current port list becomes the
                        ' saved one only when Open succeeds, so the new-device test above compares
                        ' against the list seen at the last successful open.
                        Connection.PortName = SystemPorts(PortNameIndexSave)
                        Try
                            If SerialPort1.IsOpen = True Then
                                SerialPort1.Close()
                            End If
                            SerialPort1.PortName = Connection.PortName
                            SerialPort1.BaudRate = 115200
                            SerialPort1.Open()

                            SafeBaseStream = SerialPort1.BaseStream()

                            Array.Clear(PortNamesListSave, 0, PortNamesListSave.Length)
                            Array.Resize(PortNamesListSave, SystemPorts.Length)
                            SystemPorts.CopyTo(PortNamesListSave, 0)
                        Catch
                        End Try
                        ' One second per port sets the pace of the search while no instrument
                        ' answers.
                        Thread.Sleep(1000)
                    End If
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' All waiting bytes are appended to SerialPortData, and unless SearchCommands is False,
    ''' FindCommands acts on them. Download routines call this with False inside their wait loops,
    ''' so the bytes they wait for are only added, not handed to FindCommands again while a download
    ''' is in progress.
    ''' </summary>
    Public Sub GetNewBytes(Optional ByVal SearchCommands As Boolean = True)
        If SerialPort1 Is Nothing Then
            Exit Sub
        End If
        Try
            ' A closed port is opened and the call returns without reading, so reads begin on the
            ' following call.
            If SerialPort1.IsOpen = False Then
                SerialPort1.Open()
                SafeBaseStream = SerialPort1.BaseStream()
                Exit Sub
            End If

            Dim BytesRead = SerialPort1.BytesToRead
            If BytesRead = 0 Then
                Exit Sub
            End If

            ' A new array sized to the count just taken is passed to SerialPortData.Add on each
            ' call.
            Dim Buff(BytesRead - 1) As Byte
            SerialPort1.Read(Buff, 0, BytesRead)

            ' Add new data to serial port data
            SerialPortData.Add(Buff)

            If SearchCommands = True Then
                FindCommands()

            End If

        Catch
            ' Any failure drops SerialPort1 and SafeBaseStream. The download wait loops test
            ' SerialPort1 Is Nothing, which is how they learn to stop, and ConnectionManager
            ' rebuilds the port on a later pass.
            If SerialPort1 IsNot Nothing Then
                If SerialPort1.IsOpen = True Then
                    SerialPort1.Close()
                ElseIf SafeBaseStream IsNot Nothing Then
                    ' Free up the serial port pin object allocated to becaue of error..
                    GC.SuppressFinalize(SafeBaseStream)
                End If
                SerialPort1 = Nothing
                SafeBaseStream = Nothing
            End If

            ' The status changes go through Invoke because this can run off the window's thread;
            ' called on the window's thread, Invoke runs the delegate directly.
            Invoke(New MethodInvoker(Sub() ' the status icon on the window's thread, as MenuBar_Update
            TSB_ConnectionStatus.Image = My.Resources.Disconnected
            TSB_ConnectionStatus.Text = My.Resources.str_Disconnected
            TSB_ConnectionStatus.ToolTipText = My.Resources.str_Disconnected & vbCr & My.Resources.str_Click_to_manually_connect
            End Sub))
            ScopeConnectionCheckTimer.Enabled = True

            ' Update connection tooltip
            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 95, TSB_ConnectionStatus.Bounds.Y + 27)

            ' With Connected False, ConnectionManager's next pass searches again, starting from
            ' the port name still kept in Connection.
            Connection.Connected = False
            Invoke(New MethodInvoker(AddressOf MenuBar_Update))
            Invoke(New MethodInvoker(Sub() TSB_Connect.ToolTipText = My.Resources.str_Start_VI__Instrument_not_connected))
        End Try
    End Sub

    ''' <summary>
    ''' The buffer is scanned for the markers that open a file transfer and handed to the matching
    ''' Download routine, which reads the rest of the transfer itself. The instrument-specific
    ''' markers are checked first because several contain the shorter generic ones: "5000A_LTS"
    ''' contains "LTS" and "7000A_SCP" contains "SCP". Each return path calls EndCriticalRegion to
    ''' match BeginCriticalRegion.
    ''' </summary>
    Public Sub FindCommands()
        Dim TraceIndex As Integer
        Dim Index As Integer
        Dim ScopeIndex As Integer
        Dim ScopeIndex2 As Integer
        Dim LTSIndex As Integer
        Dim CopyIndex As Integer

        Dim SORIndex As Integer
        Dim PJTIndex As Integer
        Dim LTS7000AIndex As Integer
        Dim SCP7000AIndex As Integer
        Dim OSA8100AIndex As Integer
        Dim SCP8100AIndex As Integer
        Dim OSA7800AIndex As Integer
        Dim SCP7800AIndex As Integer

        ' Disable interruption
        Thread.BeginCriticalRegion()

        ' Find OTDR Trace Files
        TraceIndex = 0 - 1
        Index = 0 - 1
        ScopeIndex = 0 - 1

        ' Find files sent via ConnectionManager
        Index = SerialPortData.IndexOf("GENERAL_FILE_UPLOAD")
        ' A general upload takes priority over every other marker. No trimming is done here
        ' because DownloadGeneralFile clears the buffer itself.
        If Index > -1 Then
            DownloadGeneralFile()
            Thread.EndCriticalRegion()
            Exit Sub
        End If

        ' Find 5000A LTS File
        LTSIndex = SerialPortData.IndexOf("5000A_LTS")
        If LTSIndex > -1 Then
            ' "5000A_LTS" has nine characters, so LTSIndex + 8 is the position of its last
            ' character, and the removal is measured to there. The nine-character 5100A and 7000A
            ' markers below use the same offset.
            SerialPortData.Remove(0, LTSIndex + 8)
            Download5000ALTSFile()   ' Don't remove this
            Thread.EndCriticalRegion()
            Exit Sub
        End If

        ' Find 5100A SCP File
        Dim indexOf5100ASCP As Integer = SerialPortData.IndexOf("5100A_SCP")
        If indexOf5100ASCP > -1 Then
            SerialPortData.Remove(0, indexOf5100ASCP + 8)
            Download5100SCPFile()  ' Don't remove this
            Thread.EndCriticalRegion()
            Exit Sub
        End If

        ' Find 7000A SOR File Transmission
        SORIndex = SerialPortData.IndexOf("7000A_SOR")
        ' Find 7000A PJT File Transmission
        PJTIndex = SerialPortData.IndexOf("7000A_PJT")
        ' Find 7000A LTS File Transmission
        LTS7000AIndex = SerialPortData.IndexOf("7000A_LTS")
        ' Find 7000A SCP File Transmission
        SCP7000AIndex = SerialPortData.IndexOf("7000A_SCP")
        ' Find 8100A OSA File Transmission
        OSA8100AIndex = SerialPortData.IndexOf("TTI 8100 OSA")
        ' Find 8100A SCP File Transmission
        SCP8100AIndex = SerialPortData.IndexOf("8100 SCP")
        ' Find 8100 CWDM OSA File Transmission
        Dim OSACWDMIndex As Integer = SerialPortData.IndexOf("TTI 8100CWDM")
        ' Find 7800A OSA File Transmission
        OSA7800AIndex = SerialPortData.IndexOf("7800_OSA")
        ' Find 7800A SCP File Transmission
        SCP7800AIndex = SerialPortData.IndexOf("7800_SCP")

        Dim DebugDataflashDumpIndex As Integer = SerialPortData.IndexOf("Debug_DumpDataflash")

        ' All indices were taken before any removal, and only the first branch that matches acts,
        ' so each index is used on the buffer it was measured in. Among the 7000A transfers the
        ' order is LTS, SCP, PJT, then SOR, whatever their positions in the buffer.
        If LTS7000AIndex > -1 Then
            SerialPortData.Remove(0, LTS7000AIndex + 8)
            Download7000ALTSFile()
            Thread.EndCriticalRegion()
            Exit Sub

        ElseIf SCP7000AIndex > -1 Then
            SerialPortData.Remove(0, SCP7000AIndex + 8)
            Download7000ASCPFile()
            Thread.EndCriticalRegion()
            Exit Sub

        ElseIf PJTIndex > -1 Then
            SerialPortData.Remove(0, PJTIndex + 8)
            Download7000APJTFile()
            Thread.EndCriticalRegion()
            Exit Sub

        ElseIf SORIndex > -1 Then
            SerialPortData.Remove(0, SORIndex + 8)
            Download7000ASORFile()
            Thread.EndCriticalRegion()
            Exit Sub

        ElseIf OSA8100AIndex > -1 Or OSACWDMIndex > -1 Then
            ' Here the removal stops before the marker, so the marker stays in the buffer for
            ' Download8100OSAFile. A marker at position 0 needs no removal, which the > 0 test
            ' gives.
            If OSA8100AIndex > 0 Then
                SerialPortData.Remove(0, OSA8100AIndex - 1)

            ElseIf OSACWDMIndex > 0 Then
                SerialPortData.Remove(0, OSACWDMIndex - 1)

            End If
            Download8100OSAFile()
            Thread.EndCriticalRegion()
            Exit Sub

        ElseIf OSA7800AIndex > -1 Then
            ' The 7800 branches do not return. After their download, the generic markers below are
            ' searched in what remains.
            SerialPortData.Remove(0, OSA7800AIndex + 8)
            Download7800OSAFiles()

        ElseIf SCP7800AIndex > -1 Then
            SerialPortData.Remove(0, SCP7800AIndex + 8)
            Download7800ScopeFiles()
        End If

        ' The generic markers act in the order START, TRACE, COPY, SCP, SCOPE, LTS, and only the
        ' first found acts. TRACE without START does nothing, which also keeps the size limit
        ' below from clearing the buffer while more bytes arrive.
        TraceIndex = SerialPortData.IndexOf("TRACE")
        Index = SerialPortData.IndexOf("START")
        ScopeIndex = SerialPortData.IndexOf("SCP")
        ScopeIndex2 = SerialPortData.IndexOf("SCOPE")
        LTSIndex = SerialPortData.IndexOf("LTS")
        CopyIndex = SerialPortData.IndexOf("COPY")

        ' Find Trace Files
        If Index > -1 Then
            SerialPortData.Remove(0, Index - 1)
            DownloadTraceFiles(0)
        ElseIf TraceIndex > -1 Then
            ' Do Nothing
        ElseIf CopyIndex > -1 Then
            ' For COPY the removal reaches CopyIndex + 3, the last character of the four-letter
            ' marker. The download routine is chosen by the model name found at login.
            SerialPortData.Remove(0, CopyIndex + 3)
            If Connection.InstrumentModel = "CWDM (OSA)" Then
                DownloadCWDMFiles()
            Else
                DownloadOSAFiles()
            End If
        ElseIf ScopeIndex > -1 Then
            SerialPortData.Remove(0, ScopeIndex - 1)
            DownloadScopeFiles(0)
        ElseIf ScopeIndex2 > -1 Then
            SerialPortData.Remove(0, ScopeIndex2 - 1)
            DownloadScope2Files(0)
        ElseIf LTSIndex > -1 Then
            SerialPortData.Remove(0, LTSIndex - 1)
            LTS_Download()
        ElseIf SerialPortData.GetWriteIndex > 1000000 Then
            SerialPortData.Clear()
        End If

        ' Find oVxA Traces
        Index = SerialPortData.IndexOf({&H0, &H0, &H31, &H80})
        If Not Index > 0 Then
            Index = SerialPortData.IndexOf({&H0, &H0, &H46, &H20})
        End If

        If Not Index > 0 Then
            Index = SerialPortData.IndexOf({&H0, &H0, &H84, &H0})
        End If

        If Not Index > 0 Then
            Index = SerialPortData.IndexOf({&H0, &H0, &HFF, &HC0})
        End If

        If Not Index > 0 Then
            Index = SerialPortData.IndexOf({&H0, &H3, &HB0, &HA0})
        End If

        ' The two bytes before the signature form a count, high byte first, that must be 500 or
        ' less. Example: &H01, &HF4 gives 500 and the trace is downloaded. &H01, &HF5 gives 501,
        ' and the buffer is trimmed into the signature so the same bytes are not matched again.
        If Index > 1 Then
            Dim temp As Integer = SerialPortData.Buffer(Index - 2)
            temp <<= 8
            temp = temp Or SerialPortData.Buffer(Index - 1)
            '' Check to see if file is 500 bytes or less
            '' This check is just to prevent us from going down a false path
            If temp > 500 Then
                SerialPortData.Remove(0, Index + 3)
                Thread.EndCriticalRegion()
                Exit Sub
            End If
            ' Removing up to Index - 3 keeps the two count bytes ahead of the signature in the
            ' buffer, and at Index 2 nothing is removed. DownloadOVXATraceFiles then reads its
            ' trace count from the first two bytes.
            If Index >= 3 Then
                SerialPortData.Remove(0, Index - 3)
            End If
            DownloadOVXATraceFiles()

            Thread.EndCriticalRegion()
            Exit Sub
        End If

        ' Find Debug Dataflash Dump
        If DebugDataflashDumpIndex > -1 Then
            SerialPortData.Remove(0, DebugDataflashDumpIndex + 19)
            Debug_ReceiveDataflashDump()
            Thread.EndCriticalRegion()
            Exit Sub
        End If

        Thread.EndCriticalRegion()
    End Sub

    ''' <summary>
    ''' A length-prefixed image is read from the buffer and written to the path held by frmDebug.
    ''' </summary>
    Public Sub Debug_ReceiveDataflashDump()
        Dim DataLength As Integer
        Dim i As Integer
        Dim FilePath = frmDebug.FilePath
        Dim FromAddress As UInteger
        Dim ToAddress As UInteger
        Dim FileData() As Byte

        Try
            FromAddress = UInteger.Parse(frmDebug.AddressFrom)
        Catch ex As Exception
            FromAddress = 0
        End Try
        Try
            ToAddress = UInteger.Parse(frmDebug.AddressTo)
        Catch ex As Exception
            ToAddress = 0
        End Try
        ' Confirm file length - Parse out length of dataflash image
        Do While SerialPortData.GetWriteIndex() < 4
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        Loop
        DataLength = SerialPortData.Read(0)
        DataLength <<= 8
        DataLength = DataLength Or SerialPortData.Read(1)
        DataLength <<= 8
        DataLength = DataLength Or SerialPortData.Read(2)
        DataLength <<= 8
        DataLength = DataLength Or SerialPortData.Read(3)
        SerialPortData.Remove(0, 4)

        ' A length of 0 makes FileData empty, and an empty file is written.
        ReDim FileData(DataLength - 1)

        Do While SerialPortData.GetWriteIndex() < DataLength
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        Loop

        ' Bytes are copied from the buffer's start, as the 4 length bytes have already been
        ' removed.
        For i = 0 To DataLength - 1
            FileData(i) = SerialPortData.Read(i)
        Next
        SerialPortData.Remove(0, DataLength - 1)
        Try
            ' A write failure is shown to the user; the bytes have been taken from the buffer
            ' either way.
            File.WriteAllBytes(FilePath, FileData)
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike GetNewBytes, this sets controls directly and calls MenuBar_Update itself rather than
    ''' through Invoke. With SerialPort1 dropped, ConnectionManager builds a new port for
    ''' Connection.PortName on its next search pass.
    ''' </summary>
    Public Sub Disconnect(ByVal showMessage As Boolean)

        If SerialPort1 IsNot Nothing Then
            If SerialPort1.IsOpen = True Then
                SerialPort1.Close()
            ElseIf SafeBaseStream IsNot Nothing Then
                ' Free up the serial port pin object allocated to becaue of error..
                GC.SuppressFinalize(SafeBaseStream)
            End If
            SerialPort1 = Nothing
            SafeBaseStream = Nothing
        End If

        TSB_ConnectionStatus.Image = My.Resources.Disconnected
        TSB_ConnectionStatus.Text = My.Resources.str_Disconnected
        TSB_ConnectionStatus.ToolTipText = My.Resources.str_Disconnected & vbCr & My.Resources.str_Click_to_manually_connect
        ScopeConnectionCheckTimer.Enabled = True

        ' Update connection tooltip
        Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), TSB_ConnectionStatus.ToolTipText, TSB_ConnectionStatus.Bounds.X - 95, TSB_ConnectionStatus.Bounds.Y + 27)

        Connection.Connected = False
        MenuBar_Update()

        ' Inform user to disconnect the rest of the cable
        If showMessage = True Then
            ' ConnectionManagerThread is suspended while the message is up, so no reconnection
            ' starts before the cable is pulled. frmInstrumentVI passes False, having suspended
            ' the thread itself.
            ConnectionManagerThread.Suspend()
            MessageBox.Show(My.Resources.str_Please_disconnect_the_USB_cable_from_the_instrument_BEFORE_selecting_OK, My.Resources.str_Disconnect_From_Instrument, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ConnectionManagerThread.Resume()
        End If
    End Sub

    ''' <summary>
    ''' The button only disconnects; connecting is left to ConnectionManager's search.
    ''' </summary>
    Public Sub TSB_ConnectionStatus_Click(sender As Object, e As EventArgs) Handles TSB_ConnectionStatus.Click
        If Connection.Connected = True Then
            ' Already connected so disconnect
            Disconnect(True)
        End If
    End Sub
#End Region

#Region "Downloads"
    ''' <summary>
    ''' The whole buffer is cleared, marker included, and then a 4-byte size, high byte first, is
    ''' read. The method then waits until that many bytes are buffered before copying them out.
    ''' </summary>
    Public Sub DownloadGeneralFile()
        Dim DataBuff() As Byte
        Dim FileSize As Integer
        Dim i As Integer

        ReDim DataBuff(1)

        ' Let user know what is gening downloaded..
        Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), My.Resources.str_Downloading_file, TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30, 60 * 1000)

        SerialPortData.Clear()
        ' Get file length 
        Do While SerialPortData.GetWriteIndex() < 4
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        Loop
        FileSize = SerialPortData.Read(0)
        FileSize <<= 8
        FileSize = FileSize Or SerialPortData.Read(1)
        FileSize <<= 8
        FileSize = FileSize Or SerialPortData.Read(2)
        FileSize <<= 8
        FileSize = FileSize Or SerialPortData.Read(3)


        ' Get file itself 
        SerialPortData.Remove(0, 3)

        ' The wait ends when enough bytes are buffered, or returns without saving once SerialPort1
        ' becomes Nothing.
        Do While SerialPortData.GetWriteIndex() < FileSize
            If SerialPort1 Is Nothing Then
                Exit Sub
            End If
            GetNewBytes(False)
            My.Application.DoEvents()
        Loop

        Array.Resize(DataBuff, FileSize)
        For i = 0 To FileSize - 1
            DataBuff(i) = SerialPortData.Read(i)
        Next
        SerialPortData.Remove(0, FileSize - 1)


        ' Remove the notification tooltip about what is downloading
        Invoke(New HideConnectionToolTip_Delegate(AddressOf HideConnectionToolTip))

        Try
            ' Every general upload is written to temp.txt in the file directory, and
            ' File.WriteAllBytes replaces an earlier one.
            Dim FilePath As String = My.Settings.FileDirectory & "\" & "temp.txt"
            File.WriteAllBytes(FilePath, DataBuff)
            MessageBox.Show(My.Resources.str_File_saved_to & " " & FilePath, My.Resources.str_Complete, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' A 2-byte trace count is read, with 0 taken as one trace. Then each trace comes as a 4-byte
    ''' size, high byte first, followed by its data, and each is saved as a .trc file named from
    ''' that data.
    ''' </summary>
    Public Sub DownloadOVXATraceFiles()
        Dim FolderName As String = My.Settings.FileDirectory
        Dim NbrOfTraces As Integer
        Dim ScopeInstrumentFile(0) As Byte
        Dim FileSize As Integer
        Dim FileName As String
        Dim FileNameChars(15) As Char
        Dim FileNameString As String
        Dim index As Integer
        Dim FilePath As String
        Dim SaveFileName As New Object
        Dim ConvertedToManualmData() As Char

        ReDim ConvertedToManualmData(255)
        SaveFileName = 1

        ' Load Scope Header Data
        NbrOfTraces = SerialPortData.Read(0)
        NbrOfTraces <<= 8
        NbrOfTraces = NbrOfTraces Or SerialPortData.Read(1)
        ' This is a band-aid to make OVXA file transfer work, will need to get real number of traces from
        ' the instrument

        If NbrOfTraces = 0 Then NbrOfTraces = 1
        SerialPortData.Remove(0, 1)

        For TraceNumber As Integer = 0 To NbrOfTraces - 1
            ' Each trace starts with a fresh wait for its 4 size bytes.
            Do While SerialPortData.GetWriteIndex() < 4
                If SerialPort1 Is Nothing Then Exit Sub
                GetNewBytes(False)
                My.Application.DoEvents()
            Loop
            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), My.Resources.str_Downloading_trace & " " & (TraceNumber + 1).ToString & " " & My.Resources.str_of & " " & NbrOfTraces.ToString, TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30)
            FileSize = SerialPortData.Read(0)
            FileSize <<= 8
            FileSize = FileSize Or SerialPortData.Read(1)
            FileSize <<= 8
            FileSize = FileSize Or SerialPortData.Read(2)
            FileSize <<= 8
            FileSize = FileSize Or SerialPortData.Read(3)


            ' If the file size is greater than 241824 there is an error in the transmission
            If FileSize > 241824 Then
                MessageBox.Show("Invalid File Size. Transfer aborted.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Remove the three zeros after the file size
            SerialPortData.Remove(0, 3)

            ReDim Preserve ScopeInstrumentFile(FileSize - 1)
            ' Get the scope instrument file
            Do While SerialPortData.GetWriteIndex() < FileSize
                If SerialPort1 Is Nothing Then Exit Sub
                GetNewBytes(False)
                My.Application.DoEvents()
            Loop
            ' Read(0, FileSize) returns the trace as an array, which replaces the one sized just
            ' above.
            ScopeInstrumentFile = SerialPortData.Read(0, FileSize)
            SerialPortData.Remove(0, FileSize)

            ' The trace's name lies 1056 bytes before its end. For a 2000-byte trace it starts at
            ' 944 and runs at most 16 bytes.
            index = FileSize - 1056

            ' Get name of trace from SCP file
            ReDim Preserve FileNameChars(15)
            ' FileNameChars is reset to 16 before each trace because a previous name may have
            ' shrunk it. The name ends at the first zero byte: a zero in the first byte leaves an
            ' empty name, and with no zero all 16 bytes are used. ChrW keeps each byte's value as
            ' the character code.
            For n As Integer = 0 To 15
                If ScopeInstrumentFile(index + n) = 0 Then
                    ' Got to end of file name - set length of file name
                    ReDim Preserve FileNameChars(n - 1)
                    Exit For
                Else
                    FileNameChars(n) = ChrW(ScopeInstrumentFile(index + n))
                End If
            Next

            FileNameString = New String(FileNameChars)
            FileName = FileNameString.Trim()
            ' Only the part after the last \, / or : is kept, so "A:\X\T1" gives "T1". With none
            ' of them, LastIndexOfAny gives -1 and the whole name stays.
            FileName = FileName.Substring(FileName.LastIndexOfAny({"\"c, "/"c, ":"c}) + 1)
            FilePath = FolderName & "\" & FileName & ".trc"

            ' An existing path is passed to GetUniqueFilePath and its result is used instead.
            If File.Exists(FilePath) = True Then
                FilePath = GetUniqueFilePath(FilePath)
            End If

            ' Save the file
            Try
                ' A failed save asks whether to go on: No ends the download, and Yes moves to the
                ' next trace, whose bytes are already separate in the buffer.
                SaveOTDRFileFromOVXAInstrumentFile(FilePath, ScopeInstrumentFile, FileSize)
            Catch ex As Exception
                If MessageBox.Show(My.Resources.str_File_transfer_failed__would_you_like_to_continue_the_download & vbCrLf & vbCrLf & My.Resources.str_System_message_follows & vbCrLf & ex.Message, My.Resources.str_Transfer_Error, MessageBoxButtons.YesNo) = DialogResult.No Then
                    Exit Sub
                End If
            End Try

        Next

        ' The completion tooltip is shown even when some saves failed and the user chose to go on.
        Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), My.Resources.str_Download_Complete, TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30)
    End Sub
#End Region

End Class
