''' <summary>
''' Exercises Main through Harness: each test builds a Harness in a Using block, then either raises
''' a control's event and reads what Main answers to the next poll, or pushes an instrument packet
''' whose first byte picks the section (5 ID, &amp;H64 full update, &amp;H67 graph, &amp;H68
''' measurements, &amp;H69 parameters, &amp;H6A events) and checks the labels, curves or table it
''' fills. Push runs CommThread_ReadCommand once per packet, so most tests need no running COM
''' thread. Tests built with start:=True let COMThread answer the polls itself. The last test drives
''' the program against OtdrStandIn.exe over a real port.
''' </summary>
Public Class MainJobsTests

    ' Payloads as the readers in Main.PacketReaders.vb lay them out.
    Private Shared Function Parameters(range As Integer, pulse As Integer, total As Integer, lossMode As Byte) As Byte()
        ' Only range, pulse, total averages and loss mode vary; the other words stay fixed, so
        ' 1310 shows as Wavelength: 1310 in every case, and the fixed 60 against a total of 240
        ' shows as Avg: 60 (25%).
        Return Harness.Cat(Harness.U16(range, pulse, 1310, 2, &H3D84, 60, total), CByte(1), lossMode, CByte(1), Harness.U16(40))
    End Function

    ''' <summary>
    ''' The word pairs &amp;H13,&amp;H12D0 and &amp;H4C,&amp;H4B40 read high word first as 1250000
    ''' and 5000000, which show as 1.2500 Km and 5.0000 Km; losses carry an &amp;H8000 offset, so
    ''' &amp;H8000-50 shows as -0.0500 dB.
    ''' </summary>
    Private Shared ReadOnly Measurements As Byte() = Harness.Cat(Harness.U16(30, &H13, &H12D0, 120, &H4C, &H4B40), CByte(1),
        Harness.U16(&H8000 - 50, &H8000 + 1200, &H8000 + 200, &H8000 + 850), CByte(0), CByte(2))

    Private Shared Function Graph() As Byte()
        ' 240 trace samples and a 128-byte map come first, then words whose first two, 24 and 120,
        ' become the X of the two cursor curves.
        Dim trace(239) As Byte, map(127) As Byte
        For i As Integer = 0 To 239
            ' Mod 191 keeps each sample within a byte and makes sample 200 read 200 Mod 191 = 9,
            ' the value checked on the graph.
            trace(i) = CByte(i Mod 191)
        Next
        Return Harness.Cat(trace, map, Harness.U16(24, 120, 1, 0, 0, 128, 128, 24, 100, 120, 80, 120, 80, 144, 70))
    End Function

    Private Shared Function Events(secondPasses As Byte) As Byte()
        ' A leading 2, then two 14-byte records (number word, pass byte, type byte, five words),
        ' then 48 zeroed records; secondPasses is the second record's pass byte, so 0 marks it
        ' failed.
        Return Harness.Cat(CByte(2), Harness.U16(1), CByte(1), CByte(3), Harness.U16(&H13, &H12D0, &H8000 + 350, &H8000 + 600, 201),
                           Harness.U16(2), secondPasses, CByte(1), Harness.U16(&H77, &H4C0, &H8000 + 360, &H8000 + 2260, 197), New Byte(48 * 14 - 1) {})
    End Function

    Private Shared Function Hex(bytes() As Byte) As String
        ' BitConverter joins bytes with dashes; spaces match the InlineData strings, whose word
        ' count also says how many bytes to receive.
        Return BitConverter.ToString(bytes).Replace("-", " ")
    End Function

    ''' <summary>
    ''' Each item queues a command that Main returns as the answer to the next poll: 0F A0 is 4000
    ''' for the 4 km item, 27 10 is 10000 ns, 05 1E is 1310 nm.
    ''' </summary>
    <Theory>
    <InlineData("KmToolStripMenuItem1", "6A 00 00 0F A0")>
    <InlineData("Ns10000ToolStripMenuItem7", "6C 27 10")>
    <InlineData("WL1310", "6B 05 1E")>
    <InlineData("Short10RTToolStripMenuItem", "6D 00 02")>
    <InlineData("LSAToolStripMenuItem", "70")>
    <InlineData("Range_Label", "66")>
    Public Sub SettingItemAnswersTheNextPollWithItsCommand(item As String, expected As String)
        Using h As New Harness()
            Harness.Raise(h.Ctl(item), "OnClick", EventArgs.Empty)
            h.Push(1)
            Assert.Equal(expected, Hex(h.Receive(expected.Split(" "c).Length)))
        End Using
    End Sub

    ''' <summary>
    ''' The offsets go out as three words offset by &amp;H8000: the -3 typed into the P1 box becomes
    ''' 7F FD in the middle word, and the two untouched ones stay 80 00.
    ''' </summary>
    <Fact>
    Public Sub LsaOffsetBoxSendsAllThreeOffsetsAndClearsTheBoxes()
        ' Mono disposes no drop-down with its menu item (a finalizer would), so the shown one is disposed here.
        Using h As New Harness(), menu As ToolStripDropDown = h.Ctl("OffsetPoint1ToolStripMenuItem").DropDown
            ' Both drop-downs are opened as a user would open them to reach the box, so the offset
            ' menu holds the keyboard when Enter is pressed.
            h.Ctl("SetLossModeToolStripMenuItem").ShowDropDown()
            h.Ctl("OffsetPoint1ToolStripMenuItem").ShowDropDown()
            ' The pointer on the box selects it; Enter then goes to the open menu first.
            h.Ctl("LSAP1OffsetTextBox").Select()
            h.Ctl("LSAP1OffsetTextBox").Text = "-3"
            Harness.Press(Keys.Enter, h.Ctl("LSAP1OffsetTextBox").TextBox, menu)
            h.Push(1)
            Assert.Equal("71 80 00 7F FD 80 00", Hex(h.Receive(7)))
            Assert.Equal("", h.Ctl("LSAP1OffsetTextBox").Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClockTickShowsTheTime()
        Using h As New Harness()
            ' Blanking the label first means only the tick can have written the time checked
            ' below.
            h.Ctl("DateTimeLabel").Text = ""
            Harness.Raise(h.Ctl("ClockUpdateTimer"), "OnTick", EventArgs.Empty)
            Assert.Equal(Now.ToString.Substring(0, 8), h.Ctl("DateTimeLabel").Text.Substring(0, 8))
        End Using
    End Sub

    <Fact>
    Public Sub IdShowsFirmwareAndLasersAndEndsTheIdRequests()
        Using h As New Harness()
            ' Firmware text fills a 10-byte field, then four laser words with 0 for an empty slot,
            ' then model text in a 12-byte field; 1625 is not listed, so its item is hidden.
            h.Push(Harness.Cat(CByte(5), Encoding.ASCII.GetBytes("1.07"), New Byte(5) {}, Harness.U16(850, 1310, 1550, 0), Encoding.ASCII.GetBytes("SIM 1.0"), New Byte(4) {}))
            Assert.Equal("FW: 1.07", h.Ctl("FirmwareVersionLabel").Text)
            Assert.True(h.Ctl("WL1310").Available)
            Assert.False(h.Ctl("WL1625").Available)
            ' Polls are answered 01, then 05 once (the first reply asks for the model), then 01 again.
            For Each expected As Byte In {1, 5, 1}
                h.Push(1)
                Assert.Equal(expected, h.Receive(1)(0))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Km/Div is a tenth of the range (4 km gives 0.4), a total of 0 averages reads Real Time, and
    ''' 20000 ns reads 20us.
    ''' </summary>
    <Theory>
    <InlineData(4, 100, 240, "Range: 4km", "0.4Km/Div", "Pulse: 100ns", "Avg: 60 (25%)")>
    <InlineData(0, 10, 0, "Range: 500m", "0.05Km/Div", "Pulse: 10ns", "Avg: Real Time")>
    <InlineData(255, 20000, 240, "Range: 256km", "25.6Km/Div", "Pulse: 20us", "Avg: 60 (25%)")>
    Public Sub ParametersShowOnTheLabels(range As Integer, pulse As Integer, total As Integer, rangeText As String, kmText As String, pulseText As String, avgText As String)
        Using h As New Harness()
            h.Push(Harness.Cat(CByte(&H69), Parameters(range, pulse, total, 0)))
            Assert.Equal({"Wavelength: 1310", "IOR: 1.46820", rangeText, "Resolution: High", pulseText, avgText, kmText, "4dB/Div"},
                         {h.Ctl("Wavelength_Label").Text, h.Ctl("IOR_Label").Text, h.Ctl("Range_Label").Text, h.Ctl("Resolution_Label").Text,
                          h.Ctl("Pulse_Label").Text, h.Ctl("Average_Label").Text, h.Ctl("KmPerDiv").Text, h.Ctl("dBPerDiv").Text})
        End Using
    End Sub

    <Fact>
    Public Sub PulseWidthMenuOffersTheWidthsOfTheReportedRange()
        Using h As New Harness()
            h.Push(Harness.Cat(CByte(&H69), Parameters(4, 100, 240, 0)))
            ' The widths are applied when the drop-down opens; for a 4 km range only 10 and 1000
            ' ns of the four items checked stay available.
            h.Ctl("SetPulseWidthToolStripMenuItem").ShowDropDown()
            h.Ctl("SetPulseWidthToolStripMenuItem").HideDropDown()
            Assert.Equal({False, True, True, False}, {h.Ctl("Ns5ToolStripMenuItem").Available, h.Ctl("Ns10ToolStripMenuItem1").Available,
                                                      h.Ctl("Ns1000ToolStripMenuItem5").Available, h.Ctl("Ns3000ToolStripMenuItem6").Available})
        End Using
    End Sub

    <Fact>
    Public Sub MeasurementsShowOnTheCursorAndLossLabels()
        Using h As New Harness()
            h.Push(Harness.Cat(CByte(&H68), Measurements))
            Assert.Equal({"1.2500 Km", "5.0000 Km", "3.7500 Km", "-0.0500 dB", "1.2000 dB", "0.8500 dB", "0.200 dB/Km"},
                         {h.Ctl("Label_CursorAPosition").Text, h.Ctl("Label_CursorBPosition").Text, h.Ctl("Label_CursorAToB").Text,
                          h.Ctl("Label_ALoss").Text, h.Ctl("Label_BLoss").Text, h.Ctl("Label_2Point").Text, h.Ctl("Label_dBPerKm").Text})
        End Using
    End Sub

    <Fact>
    Public Sub GraphDrawsTraceAndCursorsAndLsaLinesOnlyInLsaMode()
        Using h As New Harness()
            Dim pane As GraphPane = h.Ctl("Graph").GraphPane
            h.Push(Harness.Cat(CByte(&H67), Graph()))
            ' Loss mode is still off, so the trace and the two cursor lines make three curves.
            Assert.Equal(3, pane.CurveList.Count)
            Assert.Equal(240, pane.CurveList(0).Points.Count)
            Assert.Equal(9.0, pane.CurveList(0).Points(200).Y)
            Assert.Equal({24.0, 120.0}, {pane.CurveList(1).Points(0).X, pane.CurveList(2).Points(0).X})
            ' Loss mode 2 switches to LSA, after which a new graph adds two LSA lines; the first
            ' of them has its second point at level 80.
            h.Push(Harness.Cat(CByte(&H69), Parameters(4, 100, 240, 2)))
            h.Push(Harness.Cat(CByte(&H67), Graph()))
            Assert.Equal(5, pane.CurveList.Count)
            Assert.Equal(80.0, pane.CurveList(3).Points(1).Y)
        End Using
    End Sub

    <Fact>
    Public Sub EventsFillTheTableAndAFailedEventRaisesTheSiren()
        Using h As New Harness()
            h.Push(Harness.Cat(CByte(&H6A), Events(0)))
            Dim table As DataGridView = h.Ctl("EventTable")
            Assert.Equal({"1", "1.2500 Km", "0.350 dB", "0.600 dB", "0.201 dB/Km", "Reflective"},
                         {table.Rows(0).Cells(0).Value, table.Rows(0).Cells(2).Value, table.Rows(0).Cells(3).Value,
                          table.Rows(0).Cells(4).Value, table.Rows(0).Cells(5).Value, table.Rows(0).Cells(6).Value})
            ' The second record's type byte 1 reads Loss; rows past the two records show an empty
            ' distance.
            Assert.Equal("Loss", table.Rows(1).Cells(6).Value)
            Assert.Equal("", table.Rows(2).Cells(2).Value)
            ' A failed record puts an image on the firmware label; a packet in which both records
            ' pass clears it.
            Assert.NotNull(h.Ctl("FirmwareVersionLabel").Image)
            h.Push(Harness.Cat(CByte(&H6A), Events(1)))
            Assert.Null(h.Ctl("FirmwareVersionLabel").Image)
        End Using
    End Sub

    <Fact>
    Public Sub FullUpdateShowsEverySection()
        Using h As New Harness()
            ' The sections follow in the order of their own packets, then a trailer of &H8000+3
            ' and 4, read as average offset 3 and interlace 4.
            h.Push(Harness.Cat(CByte(&H64), Parameters(4, 100, 240, 2), Measurements, Graph(), Events(1), Harness.U16(&H8000 + 3, 4)))
            Assert.Equal("Range: 4km", h.Ctl("Range_Label").Text)
            Assert.Equal("5.0000 Km", h.Ctl("Label_CursorBPosition").Text)
            Assert.Equal(5, h.Ctl("Graph").GraphPane.CurveList.Count)
            Assert.Equal("2", h.Ctl("EventTable").Rows(1).Cells(0).Value)
            Assert.Equal("Interlace 4, average offset 3", h.Ctl("AutoInterlaceCalThisRangeToolStripMenuItem").ToolTipText)
        End Using
    End Sub

    <Fact>
    Public Sub KeyOnTheFocusedGraphAnswersTheNextPoll()
        ' Once started, COMThread answers polls itself, so the test sends the poll bare instead of
        ' pushing it.
        Using h As New Harness(start:=True)
            Harness.Raise(h.Ctl("Graph"), "OnMouseEnter", EventArgs.Empty)
            Harness.Press(Keys.NumPad6, h.Form.ActiveControl)
            h.Send(1)
            ' NumPad6 moves the cursor one step: 5B, then the word 00 01.
            Assert.Equal("5B 00 01", Hex(h.Receive(3)))
        End Using
    End Sub

    <Fact>
    Public Sub LeftButtonHeldOnTheGraphSendsThePointersPosition()
        Using h As New Harness(start:=True)
            Dim graph As Control = h.Ctl("Graph")
            ' The pointer is placed over the same point the event names, at X 48.
            Cursor.Position = graph.PointToScreen(New Drawing.Point(48, 100))
            Harness.Raise(graph, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 48, 100, 0))
            ' Polls repeat until the 5A answer comes through; its word 00 30 is the pointer's X,
            ' 48.
            Harness.WaitFor(Function() h.Poll() = &H5A)
            Assert.Equal("00 30", Hex(h.Receive(2)))
            Harness.Raise(graph, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 48, 100, 0))
            ' Releasing the button must stop the timer that kept sending the position.
            Assert.False(h.Ctl("ScrollTimer").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub WheelTurnOverTheGraphMovesTheCursorANotch()
        Using h As New Harness()
            Harness.Raise(h.Ctl("Graph"), "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 48, 100, -120))
            h.Push(1)
            ' One notch down (delta -120) goes out as step -1 in two's complement, FF FF, unlike
            ' the &H8000-offset words.
            Assert.Equal("5B FF FF", Hex(h.Receive(3)))
        End Using
    End Sub

    <Fact>
    Public Sub ExitSendsCloseOnTheNextPoll()
        Using h As New Harness(start:=True)
            Dim received As New List(Of Byte)
            ' Polls on a worker for as long as COMThread lives, as the instrument keeps polling,
            ' so the last code received is Main's final answer.
            Dim poller = Threading.Tasks.Task.Run(
                Sub()
                    While h.Form.COMThread.IsAlive
                        received.Add(h.Poll())
                    End While
                End Sub)
            Harness.Raise(h.Ctl("ExitToolStripMenuItem"), "OnClick", EventArgs.Empty)
            poller.Wait(5000)
            Assert.Equal(&HFE, received.Last())
            Assert.False(h.Port.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub EndToEndAgainstTheStandInInstrument()
        Dim port As String = Path.Combine(Path.GetTempPath(), "torvaria-e2e-" & Guid.NewGuid().ToString("N"))
        Dim log As New Concurrent.ConcurrentQueue(Of String)
        ' OtdrStandIn.exe runs under mono on its own port path; its output lines are queued for
        ' seen, which skips the null that ends the stream.
        Dim sim As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OtdrStandIn.exe") & """ " & port) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        AddHandler sim.OutputDataReceived, Sub(s, e) log.Enqueue(e.Data)
        sim.BeginOutputReadLine()
        Dim seen As Func(Of String, Boolean) = Function(text) log.Any(Function(l) l IsNot Nothing AndAlso l.Contains(text))
        Try
            Harness.WaitFor(Function() seen("ready"))
            ' A given port starts the harness without socat, so Main opens that port and runs
            ' COMThread itself.
            Using h As New Harness(port)
                ' 64km is the acquisition's starting range of 64000 m, reported before any setting
                ' is changed.
                Harness.WaitFor(Function() h.Ctl("FirmwareVersionLabel").Text = "FW: 1.07" AndAlso h.Ctl("Range_Label").Text = "Range: 64km")
                Harness.Raise(h.Ctl("KmToolStripMenuItem1"), "OnClick", EventArgs.Empty)
                Harness.WaitFor(Function() h.Ctl("Range_Label").Text = "Range: 4km" AndAlso h.Ctl("KmPerDiv").Text = "0.4Km/Div")
                Harness.Raise(h.Ctl("LSAToolStripMenuItem"), "OnClick", EventArgs.Empty)
                Harness.WaitFor(Function() h.Ctl("Graph").GraphPane.CurveList.Count = 5)
                ' 1.25 km is where the simulated fiber's first event lies.
                Assert.Equal("1.2500 Km", h.Ctl("EventTable").Rows(0).Cells(2).Value)
                Harness.Raise(h.Ctl("ExitToolStripMenuItem"), "OnClick", EventArgs.Empty)
                Harness.WaitFor(Function() seen("got 0xFE"))
            End Using
        Finally
            ' quit on standard input ends the process; it is killed if it has not exited within
            ' five seconds.
            sim.StandardInput.WriteLine("quit")
            If Not sim.WaitForExit(5000) Then sim.Kill()
        End Try
    End Sub

End Class
