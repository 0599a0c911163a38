' Drives an OTDR front panel that talks to the instrument over a single serial port. On load it
' sizes the trace buffers, records packet payload lengths, opens the port and starts a
' highest-priority background thread; on close it stops that thread before closing the port. Keys,
' mouse actions, buttons and menu items only store a request in NextCommand for that thread to
' send. ReadZeroOffset and ReadLTSUpdate parse big-endian fields from the port and pass redrawing
' to the Update methods through Invoke, because only the form's thread may touch controls.
' Firmware images go out in 1056-byte blocks with a progress bar, and received files are written
' to the path chosen in the save dialog.
Imports System.IO
Imports System.IO.Ports
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.Drawing.Bitmap
Imports System.Object
Imports System.Byte

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>The port a program that shows this panel inside itself hands over (IxlaTra's instrument panels); Nothing when started from the command line.</summary>
    Public PortName As String

    ''' <summary>
    ''' The UI is built and every buffer and command slot is prepared before the port opens and the
    ''' thread starts, so the thread, started last, never meets unsized arrays or empty slots.
    ''' </summary>
    Private Sub Main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Args() As String
        Dim argstring As String
        Dim arg As String
        Dim index As Integer
        Dim ex As Exception

        Args = Environment.GetCommandLineArgs()
        argstring = ""
        For Each arg In Args
            argstring = argstring & arg & vbNewLine
        Next

        InitializeUI()

        ' The 240 trace samples match the Graph X axis (0 to 240) and the 128 map samples match
        ' the Map axis (0 to 128) set in InitializeUI. The dual trace holds the 512 bytes
        ' ReadDualUpdate reads, and two LSA lines are kept. Events starts empty, so UpdateEvents
        ' blanks every row.
        Array.Resize(OTDR.TraceData, 240 * 1)
        Array.Resize(OTDR.DualTraceData, 512)
        Array.Resize(OTDR.MapData, 128)
        Array.Resize(OTDR.DualmapData, 128)
        Array.Resize(OTDR.Measurements.LSALine, 2)
        Array.Resize(OTDR.Events, 0)
        ' Payload bytes after each packet's code byte; the readers lay them out.
        PacketLength.ID = 30
        PacketLength.Parameters = 19
        PacketLength.Measurements = 23
        ' Worked sizes: GraphUpdate = 240 + 128 + 30 = 398. Events = 1 + 50 × 14 = 701, which is
        ' one byte plus fifty 14-byte entries, the same fifty as the event table rows. FullUpdate
        ' = 19 + 23 + 398 + 701 + 4 = 1145.
        PacketLength.GraphUpdate = 240 + 128 + 30
        PacketLength.Events = 1 + 50 * 14
        PacketLength.FullUpdate = PacketLength.Parameters + PacketLength.Measurements + PacketLength.GraphUpdate + PacketLength.Events + 4
        ' Fills all 21 slots, 0 to 20, with code-0 commands so that none is Nothing.
        For index = 0 To 20
            CommandSequence(index) = New Command(0)
        Next
        Try
            ' A port handed over in PortName wins; otherwise the first command-line argument is
            ' used, because Args(0) is the program itself. With no argument, Args(1) throws, the
            ' message is shown, and the fixed fallback name is used instead.
            SerialPort1.PortName = If(PortName, Args(1))
        Catch ex
            MessageBox.Show("This application can only be run from the main OTDR software that installed it.", "Error", MessageBoxButtons.OK)
            SerialPort1.PortName = "COM196"
        End Try

        ' Code 1 is the request already waiting when the thread starts.
        NextCommand.CommandCode = 1
        SerialPort1.Open()

        ' Main_FormClosing waits for this thread to reach Stopped before closing the port.
        COMThread = New Threading.Thread(AddressOf COMThreadMethod)
        COMThread.Priority = Threading.ThreadPriority.Highest
        COMThread.Start()

    End Sub

    ''' <summary>
    ''' Raising COMThreadRequestClose asks the thread to finish. The wait loop keeps pumping
    ''' messages with DoEvents because the thread marshals UI updates through Invoke, which would
    ''' block forever if the UI thread just waited. The timers stop and the port closes only after
    ''' the thread has stopped, so the thread never reads a closed port.
    ''' </summary>
    Private Sub Main_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If (COMThread IsNot Nothing) Then
            COMThreadRequestClose = True
            While COMThread.ThreadState <> Threading.ThreadState.Stopped
                Application.DoEvents()
            End While
        End If

        ScrollTimer.Stop()
        ClockUpdateTimer.Stop()
        SerialPort1.Close()

    End Sub

    ''' <summary>
    ''' Both charts are stripped of titles, legends, scales, borders and mouse interaction so they
    ''' act as plain drawing surfaces. Setting Chart.Rect to the whole pane Rect, with IsRectAuto
    ''' off, makes the plotting area fill the control.
    ''' </summary>
    Private Sub InitializeUI()

        Dim EventRow As DataGridViewRow

        DateTimeLabel.Text = Now.ToString
        ' Exactly 50 rows are created here, once; UpdateEvents fills or blanks these rows and
        ' never adds or removes any.
        EventTable.Rows.Add(50)
        For Each EventRow In EventTable.Rows
            EventRow.Cells(1).Value = My.Resources.EventTypeBlank
        Next
        Map.IsShowContextMenu = False
        Map.IsEnableHPan = False
        Map.IsEnableHZoom = False
        Map.IsEnableHEdit = False
        Map.IsEnableVEdit = False
        Map.IsEnableVPan = False
        Map.IsEnableVZoom = False

        Map.GraphPane.Title.IsVisible = False
        Map.GraphPane.Legend.IsVisible = False
        Map.GraphPane.XAxis.Title.IsVisible = False
        Map.GraphPane.YAxis.Title.IsVisible = False
        Map.GraphPane.XAxis.Scale.IsVisible = False
        Map.GraphPane.YAxis.Scale.IsVisible = False
        Map.GraphPane.Border.IsVisible = False
        Map.GraphPane.Chart.Border.IsVisible = False
        Map.GraphPane.Chart.IsRectAuto = False
        Map.GraphPane.Chart.Rect = Map.GraphPane.Rect
        Map.GraphPane.Title.IsVisible = False
        Map.GraphPane.XAxis.IsVisible = False
        Map.GraphPane.YAxis.IsVisible = False
        Map.GraphPane.Chart.Border.IsVisible = False
        Map.GraphPane.XAxis.Scale.Min = 0
        Map.GraphPane.XAxis.Scale.Max = 128
        Map.GraphPane.XAxis.MajorGrid.IsVisible = False
        Map.GraphPane.XAxis.IsAxisSegmentVisible = False
        Map.GraphPane.YAxis.Scale.Min = 0
        Map.GraphPane.YAxis.Scale.Max = 128
        Map.GraphPane.YAxis.MajorGrid.IsVisible = True
        Map.GraphPane.YAxis.IsAxisSegmentVisible = False

        Graph.IsShowContextMenu = False
        Graph.IsEnableHPan = False
        Graph.IsEnableHZoom = False
        Graph.IsEnableHEdit = False
        Graph.IsEnableVEdit = False
        Graph.IsEnableVPan = False
        Graph.IsEnableVZoom = False

        Graph.GraphPane.Title.IsVisible = False
        Graph.GraphPane.Legend.IsVisible = False
        Graph.GraphPane.XAxis.Title.IsVisible = False
        Graph.GraphPane.YAxis.Title.IsVisible = False
        Graph.GraphPane.XAxis.Scale.IsVisible = False
        Graph.GraphPane.YAxis.Scale.IsVisible = False
        Graph.GraphPane.Border.IsVisible = False
        Graph.GraphPane.Chart.Border.IsVisible = False
        Graph.GraphPane.Chart.IsRectAuto = False
        Graph.GraphPane.Chart.Rect = Graph.GraphPane.Rect
        Graph.GraphPane.Chart.Fill.Color = Color.FromArgb(255, 224, 224, 176)
        Graph.GraphPane.Chart.Fill.Type = ZedGraph.FillType.Solid
        Graph.GraphPane.Chart.Fill.SecondaryValueGradientColor = Color.FromArgb(255, 224, 224, 176)
        Graph.Margin = New Padding(0)
        Graph.GraphPane.Margin.All = 0
        ' A range of 0 to 240 in steps of 24 gives ten vertical divisions, and 0 to 190 in steps
        ' of 19 below gives ten horizontal ones. UpdateParameters labels each division as a tenth
        ' of the range (40 km gives 4 Km/Div), and the cursor lines in UpdateGraph run from 0 to
        ' 190, the full height.
        Graph.GraphPane.XAxis.Scale.Min = 0
        Graph.GraphPane.XAxis.Scale.Max = 240
        Graph.GraphPane.XAxis.Scale.MajorStep = 24
        Graph.GraphPane.XAxis.Scale.MinorStep = 24
        Graph.GraphPane.XAxis.MajorTic.IsInside = False
        Graph.GraphPane.XAxis.MajorTic.IsOutside = False
        Graph.GraphPane.XAxis.MajorTic.IsOpposite = False
        Graph.GraphPane.XAxis.MajorGrid.IsVisible = True
        Graph.GraphPane.XAxis.MajorGrid.Color = Color.Gray
        Graph.GraphPane.XAxis.IsAxisSegmentVisible = False
        Graph.GraphPane.YAxis.Scale.Min = 0
        Graph.GraphPane.YAxis.Scale.Max = 190
        Graph.GraphPane.YAxis.Scale.MajorStep = 19
        Graph.GraphPane.YAxis.Scale.MinorStep = 19
        Graph.GraphPane.YAxis.MajorTic.IsInside = False
        Graph.GraphPane.YAxis.MajorTic.IsOutside = False
        Graph.GraphPane.YAxis.MajorTic.IsOpposite = False
        Graph.GraphPane.YAxis.MajorGrid.IsVisible = True
        Graph.GraphPane.YAxis.MajorGrid.Color = Color.Gray
        Graph.GraphPane.YAxis.IsAxisSegmentVisible = False

    End Sub
    ''' <summary>
    ''' Each key replaces NextCommand rather than queueing it, so if several arrive before it is
    ''' read, only the last survives. Command 91 takes a signed step: ±1 here, the wheel Delta in
    ''' Graph_MouseWheel. Other keys do nothing.
    ''' </summary>
    Private Sub Main_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            NextCommand = New Command(208)
        ElseIf e.KeyCode = Keys.NumPad4 Then
            NextCommand = New Command(91, -1)
        ElseIf e.KeyCode = Keys.NumPad6 Then
            NextCommand = New Command(91, 1)
        ElseIf e.KeyCode = Keys.NumPad8 Then
            NextCommand = New Command(185)
        ElseIf e.KeyCode = Keys.NumPad5 Then
            NextCommand = New Command(184)
        ElseIf e.KeyCode = Keys.P Then
            NextCommand = New Command(186)
        End If
    End Sub

    Private Sub UpdateZeroOffset()

        ZeroOffsetTextBox.Text = ZeroOffset.ToString


    End Sub

    ''' <summary>
    ''' All six wavelength labels are hidden first. Then each of the four Wavelength entries that
    ''' equals one of the six known values shows its label. Other values show nothing, and a
    ''' repeated value just shows the same label again. When UpdateSetupFlag is set, the setup form
    ''' is shown as well.
    ''' </summary>
    Private Sub UpdateFWVersionLabel()
        Dim index As Integer

        FirmwareVersionLabel.Text = "FW: " & Version
        WL850.Visible = False
        WL1300.Visible = False
        WL1310.Visible = False
        WL1490.Visible = False
        WL1550.Visible = False
        WL1625.Visible = False

        For index = 0 To 3
            If Wavelength(index) = 850 Then
                WL850.Visible = True
            ElseIf Wavelength(index) = 1300 Then
                WL1300.Visible = True
            ElseIf Wavelength(index) = 1310 Then
                WL1310.Visible = True
            ElseIf Wavelength(index) = 1490 Then
                WL1490.Visible = True
            ElseIf Wavelength(index) = 1550 Then
                WL1550.Visible = True
            ElseIf Wavelength(index) = 1625 Then
                WL1625.Visible = True
            End If
        Next

        If UpdateSetupFlag = True Then
            Form_Setup.Show()
        End If

    End Sub

    ''' <summary>
    ''' Each call adds one 1056-byte block. Both senders call this 248 times: 248 × 1056 = 261,888,
    ''' which stays 256 short of the &amp;H40000 = 262,144 maximum. The value never passes the
    ''' maximum, which would make the ProgressBar throw.
    ''' </summary>
    Private Sub UpdateProgressBar()
        ProgressBar1.Value += 1056
        ProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' The maximum equals the 262,144 bytes both firmware senders transmit, and the Continuous
    ''' style fills the bar in proportion.
    ''' </summary>
    Private Sub ResetEnableProgressBar()
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = &H40000
        ProgressBar1.Value = 0
        ProgressBar1.Style = ProgressBarStyle.Continuous
        ProgressBar1.Visible = True
    End Sub

    ''' <summary>
    ''' SendFirmwareFaster calls this after its last block, so the bar keeps moving as a marquee;
    ''' SendFirmwareImage hides the bar with DisableProgressBar instead.
    ''' </summary>
    Private Sub SwitchProgressBar()
        ProgressBar1.Style = ProgressBarStyle.Marquee
    End Sub

    Private Sub DisableProgressBar()
        ProgressBar1.Visible = False
        ProgressBar1.Refresh()
    End Sub

    ''' <summary>
    ''' &amp;H8000S is the Short value -32768 and &amp;H7FFF is 32767. These two extremes are shown
    ''' as Low and High; any other value is in hundredths of a dB, so 1234 becomes "12.34" and -50
    ''' becomes "-0.50". Refresh repaints the label at once.
    ''' </summary>
    Private Sub UpdateLTSMeasurement()
        Dim dB As Double

        If OTDR.LTSMeasurement = &H8000S Then
            LTSMeasurementLabel.Text = OTDR.LTSPMWL.ToString & ": Low"
        ElseIf OTDR.LTSMeasurement = &H7FFF Then
            LTSMeasurementLabel.Text = OTDR.LTSPMWL.ToString & ": High"
        Else
            dB = Convert.ToDouble(OTDR.LTSMeasurement) / 100
            LTSMeasurementLabel.Text = OTDR.LTSPMWL.ToString & ": " & vbCrLf & dB.ToString("#0.00")
        End If
        LTSMeasurementLabel.Refresh()
    End Sub

    Private Sub UpdateParameters()
        Dim km As Double

        Wavelength_Label.Text = "Wavelength: " & OTDR.Wavelength.ToString
        IOR_Label.Text = "IOR: " & OTDR.IOR.ToString("0.00000")
        ' Range 0 stands for 500 m and 255 for 256 km.
        If OTDR.Range = 0 Then
            km = 0.5
        ElseIf OTDR.Range = 255 Then
            km = 256
        Else
            km = OTDR.Range
        End If
        ' Only Range 0 falls below 1 km and is shown in metres (0.5 gives "500m"); Range 40 gives
        ' "40km".
        If km < 1 Then
            Range_Label.Text = "Range: " & (km * 1000).ToString & "m"
        Else
            Range_Label.Text = "Range: " & km.ToString & "km"
        End If
        Resolution_Label.Text = "Resolution: " & If(OTDR.HighRes, "High", "Low")
        ' Widths from 1000 up are shown in microseconds (2500 gives "2.5us"); smaller ones are
        ' shown in nanoseconds (500 gives "500ns").
        If OTDR.PulseWidth >= 1000 Then
            Pulse_Label.Text = "Pulse: " & (OTDR.PulseWidth / 1000).ToString & "us"
        Else
            Pulse_Label.Text = "Pulse: " & OTDR.PulseWidth.ToString & "ns"
        End If
        ' A total of 0 averages means real time: the trace is never averaged.
        If OTDR.TotalAverages = 0 Then
            Average_Label.Text = "Avg: Real Time"
        Else
            ' Integer division truncates: 32 of 128 gives "25%" and 1 of 3 gives "33%". The
            ' real-time branch above also keeps a TotalAverages of 0 out of this division.
            Average_Label.Text = "Avg: " & OTDR.Averages.ToString & " (" & (OTDR.Averages * 100 \ OTDR.TotalAverages).ToString & "%)"
        End If
        ' The graph is ten divisions wide and ten high.
        KmPerDiv.Text = (km / 10).ToString & "Km/Div"
        dBPerDiv.Text = OTDR.DBPerDivision.ToString & "dB/Div"
        ScanButton.BackgroundImage = If(OTDR.Scanning, My.Resources.StopButton, My.Resources.StartButton)
    End Sub

    ''' <summary>
    ''' Each label shows a string already formatted by OTDR. An ActiveCursor of 0 selects the A
    ''' image; any other value selects B.
    ''' </summary>
    Private Sub UpdateMeasurements()
        Label_CursorAPosition.Text = OTDR.CursorA.DistanceString
        Label_CursorBPosition.Text = OTDR.CursorB.DistanceString
        Label_CursorAToB.Text = OTDR.Measurements.TwoPointDistanceString
        Label_ALoss.Text = OTDR.Measurements.ALossString
        Label_BLoss.Text = OTDR.Measurements.BLossString
        Label_2Point.Text = OTDR.Measurements.TwoPointLossString
        Label_dBPerKm.Text = OTDR.Measurements.AttenuationString
        CursorButton.BackgroundImage = If(OTDR.ActiveCursor = 0, My.Resources.CursorAButton, My.Resources.CursorBButton)
    End Sub

    ''' <summary>
    ''' Redraws both panes from OTDR: the trace (and the dual trace when loaded), cursor A in blue
    ''' and B in red, and the LSA lines in LSA loss mode; the map shows the whole fiber.
    ''' </summary>
    Private Sub UpdateGraph()
        Dim trace As New ZedGraph.PointPairList
        Dim overview As New ZedGraph.PointPairList
        Dim index As Integer

        ' Clearing first stops curves piling up: each call rebuilds every curve from the current
        ' OTDR data. X is the sample index, so trace point n sits at x = n on the 0 to 240 axis.
        Graph.GraphPane.CurveList.Clear()
        For index = 0 To OTDR.TraceData.Length - 1
            trace.Add(index, OTDR.TraceData(index))
        Next
        Graph.GraphPane.AddCurve("", trace, Color.Black, ZedGraph.SymbolType.None)
        If OTDR.DualTraceEnabled Then
            Dim dual As New ZedGraph.PointPairList
            For index = 0 To OTDR.DualTraceData.Length - 1
                dual.Add(index, OTDR.DualTraceData(index))
            Next
            Graph.GraphPane.AddCurve("", dual, Color.Gray, ZedGraph.SymbolType.None)
        End If
        ' Each cursor is a two-point vertical line at its Coordinate, spanning the whole 0 to 190
        ' height.
        Graph.GraphPane.AddCurve("", New Double() {OTDR.CursorA.Coordinate, OTDR.CursorA.Coordinate}, New Double() {0, 190}, Color.Blue, ZedGraph.SymbolType.None)
        Graph.GraphPane.AddCurve("", New Double() {OTDR.CursorB.Coordinate, OTDR.CursorB.Coordinate}, New Double() {0, 190}, Color.Red, ZedGraph.SymbolType.None)
        ' One segment is drawn per LSALine entry, from Left to Right, only in LSA loss mode;
        ' Main_Load sizes two entries.
        If OTDR.LossMode = LossMode.LSA Then
            For index = 0 To OTDR.Measurements.LSALine.Length - 1
                With OTDR.Measurements.LSALine(index)
                    Graph.GraphPane.AddCurve("", New Double() {.Left.X, .Right.X}, New Double() {.Left.Y, .Right.Y}, Color.Green, ZedGraph.SymbolType.None)
                End With
            Next
        End If
        ' AxisChange recomputes the layout after the curve changes and Invalidate schedules a
        ' repaint; without them the new curves would not appear.
        Graph.AxisChange()
        Graph.Invalidate()

        Map.GraphPane.CurveList.Clear()
        For index = 0 To OTDR.MapData.Length - 1
            overview.Add(index, OTDR.MapData(index))
        Next
        Map.GraphPane.AddCurve("", overview, Color.Black, ZedGraph.SymbolType.None)
        ' Five points are used, the last repeating the first, so the outline of the map window
        ' closes.
        With OTDR.MapWindowRect
            Map.GraphPane.AddCurve("", New Double() {.Left, .Right, .Right, .Left, .Left}, New Double() {.Bottom, .Bottom, .Top, .Top, .Bottom}, Color.Blue, ZedGraph.SymbolType.None)
        End With
        Map.AxisChange()
        Map.Invalidate()
    End Sub

    ''' <summary>
    ''' Fills the first rows of the fixed 50-row table from OTDR.Events and blanks the rest.
    ''' </summary>
    Private Sub UpdateEvents()
        Dim index As Integer
        Dim row As DataGridViewRow

        ' The loop runs over the table rows, not the events, so more than 50 events show only the
        ' first 50. Rows past the last event are blanked so a shorter list leaves no stale
        ' entries.
        For index = 0 To EventTable.Rows.Count - 1
            row = EventTable.Rows(index)
            If index < OTDR.Events.Length Then
                With OTDR.Events(index)
                    row.Cells(0).Value = .Index.ToString
                    ' TypeID values 1 to 4 pick an icon; any other value gets the blank one.
                    Select Case .TypeID
                        Case 1 : row.Cells(1).Value = My.Resources.Loss
                        Case 2 : row.Cells(1).Value = My.Resources.Gain
                        Case 3 : row.Cells(1).Value = My.Resources.Reflection
                        Case 4 : row.Cells(1).Value = My.Resources.EOF
                        Case Else : row.Cells(1).Value = My.Resources.EventTypeBlank
                    End Select
                    row.Cells(2).Value = .Distance
                    row.Cells(3).Value = .Splice
                    row.Cells(4).Value = .TwoPoint
                    row.Cells(5).Value = .dBPerKm
                    row.Cells(6).Value = .Type
                End With
            Else
                row.Cells(0).Value = ""
                row.Cells(1).Value = My.Resources.EventTypeBlank
                row.Cells(2).Value = ""
                row.Cells(3).Value = ""
                row.Cells(4).Value = ""
                row.Cells(5).Value = ""
                row.Cells(6).Value = ""
            End If
        Next
    End Sub

    Private Sub UpdateAvgIntOffset()
        AutoInterlaceCalThisRangeToolStripMenuItem.ToolTipText = "Interlace " & Interlace.ToString & ", average offset " & InterlaceOffset.ToString
    End Sub

    Private Sub EnableSiren()
        FirmwareVersionLabel.Image = My.Resources.Siren
    End Sub

    Private Sub DisableSiren()
        FirmwareVersionLabel.Image = Nothing
    End Sub
    ''' <summary>
    ''' Two bytes arrive high byte first: 0x01 then 0x2C give 0x012C = 300. Invoke runs the textbox
    ''' update on the form's thread.
    ''' </summary>
    Private Sub ReadZeroOffset()
        Dim ZeroOffsetHolder As UShort

        ZeroOffsetHolder = SerialPort1.ReadByte
        ZeroOffsetHolder = ZeroOffsetHolder << 8
        ZeroOffsetHolder = ZeroOffsetHolder Or SerialPort1.ReadByte
        ZeroOffset = ZeroOffsetHolder
        Invoke(New UpdateZeroOffset_Delegate(AddressOf UpdateZeroOffset))

    End Sub
    ''' <summary>
    ''' Reads nine bytes in a fixed order. First come four 16-bit fields, high byte first:
    ''' LTSMeasurement, LTSSourceWL, LTSPMWL and LTSMod. Last is one flag byte, where 0 means not
    ''' scanning and any other value means scanning. The label is then redrawn on the form's thread
    ''' through Graph.Invoke.
    ''' </summary>
    Private Sub ReadLTSUpdate()

        OTDR.LTSMeasurement = SerialPort1.ReadByte
        OTDR.LTSMeasurement = OTDR.LTSMeasurement << 8
        OTDR.LTSMeasurement = OTDR.LTSMeasurement Or SerialPort1.ReadByte

        OTDR.LTSSourceWL = SerialPort1.ReadByte
        OTDR.LTSSourceWL = OTDR.LTSSourceWL << 8
        OTDR.LTSSourceWL = OTDR.LTSSourceWL Or SerialPort1.ReadByte

        OTDR.LTSPMWL = SerialPort1.ReadByte
        OTDR.LTSPMWL = OTDR.LTSPMWL << 8
        OTDR.LTSPMWL = OTDR.LTSPMWL Or SerialPort1.ReadByte

        OTDR.LTSMod = SerialPort1.ReadByte
        OTDR.LTSMod = OTDR.LTSMod << 8
        OTDR.LTSMod = OTDR.LTSMod Or SerialPort1.ReadByte

        If SerialPort1.ReadByte = 0 Then
            OTDR.Scanning = False
        Else
            OTDR.Scanning = True
        End If

        Graph.Invoke(New UpdateLTSMeasurement_Delegate(AddressOf UpdateLTSMeasurement))

    End Sub

    ''' <summary>
    ''' Polls every 1 ms until all 640 bytes (512 + 128) are buffered, so that the two Reads, which
    ''' may return fewer bytes than asked, get them in full. No redraw happens here; setting
    ''' DualTraceEnabled makes the next UpdateGraph add the gray curve.
    ''' </summary>
    Private Sub ReadDualUpdate()

        While (SerialPort1.BytesToRead < 512 + 128)
            Sleep(1)
        End While
        SerialPort1.Read(OTDR.DualTraceData, 0, 512)
        SerialPort1.Read(OTDR.DualmapData, 0, 128)

        OTDR.DualTraceEnabled = True

    End Sub

    ''' <summary>
    ''' The file named in SaveFileDialog1 is created or truncated before any byte arrives. A
    ''' four-byte length comes first, high byte first, so 00 00 10 00 means 4096. The loop then
    ''' waits until that many bytes are buffered, reads them in one call and writes them. Finally
    ''' closes the file even when a read throws.
    ''' </summary>
    Private Sub ReceiveFileForSave()
        Dim filesize As UInteger
        Dim filedata(0) As Byte
        Dim filestream As New BinaryWriter(System.IO.File.Open(SaveFileDialog1.FileName, IO.FileMode.Create, IO.FileAccess.Write))
        Try

        While (SerialPort1.BytesToRead < 4)
            Sleep(1)
        End While
        filesize = SerialPort1.ReadByte
        filesize = filesize << 8
        filesize = filesize Or SerialPort1.ReadByte
        filesize = filesize << 8
        filesize = filesize Or SerialPort1.ReadByte
        filesize = filesize << 8
        filesize = filesize Or SerialPort1.ReadByte
        While (SerialPort1.BytesToRead < filesize)
            Sleep(1)
        End While
        Array.Resize(filedata, filesize)
        SerialPort1.Read(filedata, 0, filesize)
        filestream.Write(filedata, 0, filesize)
        Finally
        filestream.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Writes the checksum byte CRC, computed in FirmwareUpgradeToolStripMenuItem_Click, first.
    ''' Then it sends 248 blocks of 1056 bytes, pausing 25 ms and stepping the progress bar after
    ''' each, and finally 256 bytes: 248 × 1056 + 256 = 262,144 = &amp;H40000. Finally closes the
    ''' file.
    ''' </summary>
    Private Sub SendFirmwareFaster()
        Dim PacketCount As Integer = 0
        Dim FileCount As Integer = 0
        Dim FileInterface As New BinaryReader(System.IO.File.Open(OpenFileDialog1.FileName, IO.FileMode.Open))
        Dim data(1056) As Byte
        Try

        Graph.Invoke(New ResetEnableProgressBar_Delegate(AddressOf ResetEnableProgressBar))
        SerialPort1.Write(New Byte() {CRC}, 0, 1)

        For PacketCount = 0 To 247
            FileInterface.Read(data, 0, 1056)
            SerialPort1.Write(data, 0, 1056)
            Sleep(25)
            Graph.Invoke(New UpdateProgressBar_Delegate(AddressOf UpdateProgressBar))
        Next
        FileInterface.Read(data, 0, 256)
        SerialPort1.Write(data, 0, 256)
        Graph.Invoke(New SwitchProgressBar_Delegate(AddressOf SwitchProgressBar))

        Finally
        FileInterface.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Sends the same 262,144 bytes with one Write per byte (FileCount 0 to &amp;H3FFFF) and no
    ''' checksum byte ahead. PacketCount counts to 1056, then the code pauses 25 ms and steps the
    ''' bar, for 248 steps; the last 256 bytes go without a step. ReadByte throws at the end of the
    ''' stream if the file is shorter than that.
    ''' </summary>
    Private Sub SendFirmwareImage()
        Dim PacketCount As Integer = 0
        Dim FileCount As Integer = 0
        Dim FileInterface As New BinaryReader(System.IO.File.Open(OpenFileDialog1.FileName, IO.FileMode.Open))
        Try

        Graph.Invoke(New ResetEnableProgressBar_Delegate(AddressOf ResetEnableProgressBar))

        For FileCount = 0 To &H3FFFF

            SerialPort1.Write(New Byte() {FileInterface.ReadByte}, 0, 1)

            PacketCount += 1

            If (PacketCount = 1056) Then
                PacketCount = 0
                Sleep(25)
                Graph.Invoke(New UpdateProgressBar_Delegate(AddressOf UpdateProgressBar))

            End If
        Next

        Graph.Invoke(New DisableProgressBar_Delegate(AddressOf DisableProgressBar))

        Finally
        FileInterface.Close()
        End Try
    End Sub

    Private Sub ClockUpdateTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClockUpdateTimer.Tick

        DateTimeLabel.Text = Now.ToString

    End Sub

    ''' <summary>
    ''' Runs only while the left button is held on Graph: Graph_MouseDownEvent starts the timer and
    ''' Graph_MouseUpEvent stops it. Each tick sends the pointer's x in Graph client pixels as
    ''' command 90, so a pointer 150 px from the left edge sends 150. A negative x, left of the
    ''' control, sends nothing.
    ''' </summary>
    Private Sub ScrollTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScrollTimer.Tick
        Dim horizontal_position As Integer

        horizontal_position = Graph.PointToClient(Cursor.Position).X

        If horizontal_position < 0 Then Exit Sub
        NextCommand = New Command(90, horizontal_position)

    End Sub

    ''' <summary>
    ''' Focus is needed because WinForms delivers wheel messages to the focused control, and
    ''' Graph_MouseWheel only hears them once Graph has focus.
    ''' </summary>
    Private Sub Graph_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Graph.MouseEnter
        Graph.Focus()

    End Sub

    ' ZedGraph's MouseDown and MouseUp hide the Control events and are never raised; its
    ' MouseDownEvent and MouseUpEvent are, and False lets ZedGraph carry on with the click.
    Private Function Graph_MouseDownEvent(ByVal sender As ZedGraph.ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles Graph.MouseDownEvent
        If e.Button = MouseButtons.Left Then ScrollTimer.Start()
    End Function

    Private Function Graph_MouseUpEvent(ByVal sender As ZedGraph.ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles Graph.MouseUpEvent
        ' Stops the timer on the release of any button.
        ScrollTimer.Stop()
    End Function

    Private Sub Graph_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Graph.MouseWheel
        ' e.Delta is passed unchanged and is signed; a standard wheel gives a multiple of 120 per
        ' notch.
        NextCommand = New Command(91, e.Delta)
    End Sub

    ''' <summary>
    ''' Adds every byte modulo 256 and returns the two's complement, so the file's bytes plus this
    ''' byte sum to 0 modulo 256. For example, bytes 0x10 and 0x20 sum to 0x30; 0x30 Xor 0xFF =
    ''' 0xCF, plus 1 gives 0xD0, and 0x30 + 0xD0 = 0x100. A sum of 0 gives (0xFF + 1) And 0xFF = 0.
    ''' The whole file is read into memory first.
    ''' </summary>
    Private Function CalculateFileCRC(ByVal File As String) As Byte
        Dim filedata(0) As Byte
        Dim sum As UShort = 0
        Dim index As Integer
        Dim filestream As New BinaryReader(System.IO.File.Open(File, IO.FileMode.Open, IO.FileAccess.Read))

        Array.Resize(filedata, filestream.BaseStream.Length)
        filestream.Read(filedata, 0, filestream.BaseStream.Length)
        filestream.Close()

        For index = 0 To filedata.Length - 1
            sum = (sum + filedata(index)) And &HFF
        Next
        sum = ((sum Xor &HFF) + 1) And &HFF
        Return Convert.ToByte(sum)
    End Function
    ''' <summary>
    ''' Once the user confirms a file, command 32 is stored and the file's checksum is kept in CRC,
    ''' which SendFirmwareFaster writes as its first byte. Cancelling leaves both untouched.
    ''' </summary>
    Private Sub FirmwareUpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        OpenFileDialog1.Filter = "Contoso Binary Files|*.bin"
        OpenFileDialog1.InitialDirectory = Application.StartupPath
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            NextCommand = New Command(32)
            CRC = CalculateFileCRC(OpenFileDialog1.FileName)
        Else
            Exit Sub
        End If

    End Sub

    Private Sub SaveStateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        NextCommand = New Command(2)
    End Sub

    ''' <summary>
    ''' Switching to LTS mode shows the LTS panel, and switching to OTDR mode below hides it.
    ''' </summary>
    Private Sub SetLTSModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        NextCommand = New Command(65)
        LTSPanel.Visible = True
    End Sub

    Private Sub SetOTDRModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        NextCommand = New Command(64)
        LTSPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Enabling shows the last chosen source text kept in LTS_SourceWL, while disabling shows OFF.
    ''' LTS_SourceEnabled decides whether the wavelength buttons update the label straight away.
    ''' </summary>
    Private Sub EnableLaserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_EnableSource.Click
        NextCommand = New Command(147)
        Label_LTS_Source.Text = LTS_SourceWL
        LTS_SourceEnabled = True
    End Sub

    Private Sub DisableLaserToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_DisableSource.Click
        NextCommand = New Command(148)
        Label_LTS_Source.Text = "Source: OFF"
        LTS_SourceEnabled = False
    End Sub

    ''' <summary>
    ''' Command 146 carries the modulation frequency: 0 for CW, otherwise 270, 1000 or 2000.
    ''' </summary>
    Private Sub CWToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_MODCW.Click
        NextCommand = New Command(146, 0)
        Label_LTS_MOD.Text = "Mod: CW"
    End Sub

    Private Sub HzToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_MOD270.Click
        NextCommand = New Command(146, 270)
        Label_LTS_MOD.Text = "Mod: 270"
    End Sub

    Private Sub HzToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_MOD1000.Click
        NextCommand = New Command(146, 1000)
        Label_LTS_MOD.Text = "Mod: 1000"
    End Sub

    Private Sub HzToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_MOD2000.Click
        NextCommand = New Command(146, 2000)
        Label_LTS_MOD.Text = "Mod: 2000"
    End Sub

    ''' <summary>
    ''' Command 144 carries the source wavelength. The text is always remembered in LTS_SourceWL but
    ''' is shown only while the source is enabled; otherwise the label keeps its current text until
    ''' EnableLaserToolStripMenuItem_Click shows it.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_Source850.Click
        NextCommand = New Command(144, 850)
        LTS_SourceWL = "Source: 850"
        If LTS_SourceEnabled = True Then
            Label_LTS_Source.Text = LTS_SourceWL
        End If
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_Source1300.Click
        NextCommand = New Command(144, 1300)
        LTS_SourceWL = "Source: 1300"
        If LTS_SourceEnabled = True Then
            Label_LTS_Source.Text = LTS_SourceWL
        End If
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_Source1310.Click
        NextCommand = New Command(144, 1310)
        LTS_SourceWL = "Source: 1310"
        If LTS_SourceEnabled = True Then
            Label_LTS_Source.Text = LTS_SourceWL
        End If
    End Sub

    Private Sub ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_Source1490.Click
        NextCommand = New Command(144, 1490)
        LTS_SourceWL = "Source: 1490"
        If LTS_SourceEnabled = True Then
            Label_LTS_Source.Text = LTS_SourceWL
        End If
    End Sub

    Private Sub ToolStripMenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_Source1550.Click
        NextCommand = New Command(144, 1550)
        LTS_SourceWL = "Source: 1550"
        If LTS_SourceEnabled = True Then
            Label_LTS_Source.Text = LTS_SourceWL
        End If
    End Sub

End Class
