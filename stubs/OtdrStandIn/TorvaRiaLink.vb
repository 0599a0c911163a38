' Stands in for the OTDR's remote front-panel link, as TorvaRia (002) expects it: the instrument polls
' with 0x01, reads the PC's one-command reply (code + argument bytes), applies it to the simulated
' OTDR of Fiber.vb, and pushes ID (0x05), full (0x64), graph (0x67), measurement (0x68), parameter
' (0x69) and event (0x6A) packets, laid out as TorvaRia's packet readers (Main.PacketReaders.vb) read them:
' big-endian, signed values with 8000h added, losses in 1/1000 dB, distances in mm.

Public Class TorvaRiaLink
    Public Const TracePoints As Integer = 240
    Public Const TraceHeight As Integer = 190
    Public Const MapPoints As Integer = 128
    Public Const GraphWidthPx As Integer = 535  ' width of TorvaRia's Graph, for code 90 (mouse X)
    Public Const PollMs As Integer = 40
    Public Const TickMs As Integer = 250

    Private ReadOnly port As VirtualPort
    Private ReadOnly otdr As Otdr
    Private ReadOnly log As TextWriter
    Private connected As Boolean
    Public Stopping As Boolean
    ''' <summary>Ends Run on the PC's close (0xFE), for an instrument that goes back to its own protocol then.</summary>
    Public StopOnClose As Boolean

    Public Sub New(port As VirtualPort, otdr As Otdr, log As TextWriter)
        Me.port = port
        Me.otdr = otdr
        Me.log = log
    End Sub

    ''' <summary>Polls, applies replies and pushes scan updates until Stopping is set.</summary>
    Public Sub Run()
        Dim lastTick As DateTime = DateTime.Now
        Dim ticks As Integer
        port.Drain()
        SyncLock otdr
            otdr.Restart()
        End SyncLock
        Do Until Stopping
            port.Write(New Byte() {&H1})
            Dim code As Integer = port.ReadByte(If(connected, 500, 1000))
            If code < 0 Then
                If connected Then log.WriteLine("no reply to poll: PC gone")
                connected = False
                Continue Do
            End If
            If Not connected Then log.WriteLine("PC answered a poll: connected")
            connected = True
            SyncLock otdr
                HandleReply(code)
                If connected AndAlso (DateTime.Now - lastTick).TotalMilliseconds >= TickMs Then
                    Dim seconds As Double = (DateTime.Now - lastTick).TotalSeconds
                    lastTick = DateTime.Now
                    Dim wasScanning As Boolean = otdr.Scanning
                    If otdr.Tick(seconds) Then
                        ticks += 1
                        If wasScanning AndAlso Not otdr.Scanning Then
                            log.WriteLine("scan done: " & otdr.AveragesDone & " averages")
                            port.Write(FullUpdate())
                        Else
                            port.Write(Join(ParametersPacket(), MeasurementsPacket(), GraphPacket()))
                            If ticks Mod 8 = 0 Then port.Write(EventsPacket())
                        End If
                    End If
                End If
            End SyncLock
            Thread.Sleep(PollMs)
        Loop
    End Sub

    ''' <summary>Argument bytes after each reply code, as TorvaRia's RespondToStatusRequest writes them.</summary>
    Public Shared Function ArgumentLength(code As Integer) As Integer
        Select Case code
            Case &H20 : Return 1 + 262144
            Case &H6A, &HB7 : Return 4
            Case &H71 : Return 6
            Case &H73 : Return 1
            Case &H5A, &H5B, &H6B To &H6D, &H90 To &H92, &HB0 To &HB4, &HB8, &HB9, &HBD, &HBE, &HC4 To &HC9, &HD2 : Return 2
            Case Else : Return 0
        End Select
    End Function

    Private Sub HandleReply(code As Integer)
        Dim args(ArgumentLength(code) - 1) As Byte
        For i As Integer = 0 To args.Length - 1
            Dim b As Integer = port.ReadByte(500)
            If b < 0 Then
                log.WriteLine("got 0x{0:X2} but only {1} of its {2} argument bytes", code, i, args.Length)
                Return
            End If
            args(i) = CByte(b)
        Next
        Dim u16 As Integer = If(args.Length >= 2, args(0) * 256 + args(1), 0)
        If code = &H1 Then Return
        If code <> &H20 Then
            log.WriteLine("got 0x{0:X2}{1}{2}", code, If(args.Length > 0, " " & BitConverter.ToString(args).Replace("-", " "), ""), Describe(code))
        Else
            log.WriteLine("got 0x20 and a {0}-byte firmware image (not flashed)", args.Length - 1)
        End If
        Dim changed As Boolean = True
        Select Case code
            Case &H5 : port.Write(IdPacket()) : port.Write(FullUpdate()) : changed = False
            Case &HFE : log.WriteLine("PC is closing the port") : connected = False : changed = False : Stopping = StopOnClose
            Case 106 : otdr.RangeM = Math.Max(500, Math.Min(256000, (CInt(args(0)) << 24) Or (CInt(args(1)) << 16) Or (CInt(args(2)) << 8) Or args(3)))
            Case 107
                If Array.IndexOf(otdr.Lasers, u16) >= 0 Then otdr.WavelengthNm = u16 Else log.WriteLine("  no laser at {0} nm", u16) : changed = False
            Case 108 : otdr.PulseNs = Math.Max(1, u16)
            Case 109
                If u16 >= 1 AndAlso u16 <= 6 Then otdr.AverageIndex = u16 Else log.WriteLine("  averaging index {0} unknown", u16) : changed = False
            Case 110, 111, 112 : otdr.LossMode = code - 110
            Case 113
                For i As Integer = 0 To 2
                    otdr.LsaOffset(i) = args(2 * i) * 256 + args(2 * i + 1) - &H8000
                Next
            Case 115 : otdr.HighRes = args(0) <> 0
            Case 116 : otdr.RangeM = Array.Find(Otdr.Ranges, Function(r) r >= otdr.Fiber.LengthKm * 1500)
            Case 101 : otdr.Scanning = True
            Case 102 : otdr.RangeM = NextOf(Otdr.Ranges, otdr.RangeM)
            Case 103 : otdr.WavelengthNm = NextOf(otdr.Lasers, otdr.WavelengthNm)
            Case 104, 186 : otdr.PulseNs = NextOf(Otdr.Pulses, otdr.PulseNs)
            Case 105 : otdr.AverageIndex = otdr.AverageIndex Mod 6 + 1
            Case 90 : MoveCursor(CInt(u16 * CLng(Otdr.Samples) \ GraphWidthPx), False)
            Case 91 : MoveCursor(If(u16 >= &H8000, u16 - &H10000, u16) * (Otdr.Samples \ TracePoints), True)
            Case 184 : otdr.ActiveCursor = 1 - otdr.ActiveCursor
            Case 185 : otdr.LossMode = (otdr.LossMode + 1) Mod 3
            Case 208
                otdr.Scanning = Not otdr.Scanning
                port.Write(ParametersPacket())
                changed = False
            Case Else : changed = False
        End Select
        If changed Then
            ' A new acquisition setting starts the scan over; cursor and loss-mode changes re-read the trace.
            If (code >= 101 AndAlso code <= 109) OrElse code = 115 OrElse code = 116 OrElse code = 186 Then otdr.Restart()
            port.Write(FullUpdate())
        End If
    End Sub

    Private Function Describe(code As Integer) As String
        Select Case code
            Case &H5 : Return " (ID request)"
            Case &HFE : Return " (close)"
            Case 106 : Return " (set range)"
            Case 107 : Return " (set wavelength)"
            Case 108 : Return " (set pulse width)"
            Case 109 : Return " (set averaging)"
            Case 110 : Return " (loss mode off)"
            Case 111 : Return " (loss mode average)"
            Case 112 : Return " (loss mode LSA)"
            Case 113 : Return " (LSA offsets)"
            Case 90, 91 : Return " (move cursor)"
            Case Else : Return ""
        End Select
    End Function

    Private Function NextOf(values() As Integer, current As Integer) As Integer
        Return values((Array.IndexOf(values, current) + 1) Mod values.Length)
    End Function

    Private Sub MoveCursor(samples As Integer, relative As Boolean)
        Dim pos As Integer = If(otdr.ActiveCursor = 0, otdr.CursorA, otdr.CursorB)
        pos = Math.Max(0, Math.Min(Otdr.Samples - 1, If(relative, pos + samples, samples)))
        If otdr.ActiveCursor = 0 Then otdr.CursorA = pos Else otdr.CursorB = pos
    End Sub

    ' ---------------- packets ----------------

    Private Shared Sub U16(b As List(Of Byte), v As Integer)
        b.Add(CByte((v >> 8) And &HFF)) : b.Add(CByte(v And &HFF))
    End Sub

    Private Shared Sub U32(b As List(Of Byte), v As Long)
        For shift As Integer = 24 To 0 Step -8
            b.Add(CByte((v >> shift) And &HFF))
        Next
    End Sub

    ''' <summary>A signed value in thousandths, sent with 8000h added.</summary>
    Private Shared Sub Signed(b As List(Of Byte), v As Double)
        U16(b, Math.Max(0, Math.Min(&HFFFF, CInt(Math.Round(v * 1000)) + &H8000)))
    End Sub

    Private Shared Sub Text(b As List(Of Byte), s As String, length As Integer)
        For i As Integer = 0 To length - 1
            b.Add(If(i < s.Length, CByte(AscW(s(i))), CByte(0)))
        Next
    End Sub

    ''' <summary>A code byte followed by the payloads the adders write.</summary>
    Private Shared Function Packet(code As Byte, ParamArray adders() As Action(Of List(Of Byte))) As Byte()
        Dim b As New List(Of Byte) From {code}
        For Each add As Action(Of List(Of Byte)) In adders
            add(b)
        Next
        Return b.ToArray()
    End Function

    Private Shared Function Join(ParamArray packets()() As Byte) As Byte()
        Dim all As New List(Of Byte)
        For Each p As Byte() In packets
            all.AddRange(p)
        Next
        Return all.ToArray()
    End Function

    Public Function IdPacket() As Byte()
        Return Packet(&H5, AddressOf AddId)
    End Function

    Private Sub AddId(b As List(Of Byte))
        Text(b, "1.07", 10)
        For i As Integer = 0 To 3
            U16(b, otdr.Lasers(i))
        Next
        Text(b, "SIM 1.0", 12)
    End Sub

    Private Sub AddParameters(b As List(Of Byte))
        Dim km As Integer = otdr.RangeM \ 1000
        U16(b, If(otdr.RangeM < 1000, 0, If(km > 255, 255, km)))
        U16(b, otdr.PulseNs)
        U16(b, otdr.WavelengthNm)
        U32(b, CLng(Math.Round(otdr.IOR * 100000)))
        U16(b, otdr.AveragesDone)
        U16(b, otdr.TotalAverages)
        b.Add(If(otdr.HighRes, CByte(1), CByte(0)))
        b.Add(CByte(otdr.LossMode))
        b.Add(If(otdr.Scanning, CByte(1), CByte(0)))
        U16(b, CInt(DbPerDiv() * 10))
    End Sub

    Public Function ParametersPacket() As Byte()
        Return Packet(&H69, AddressOf AddParameters)
    End Function

    Private lines(1, 3) As Double

    Private Sub AddMeasurements(b As List(Of Byte))
        Dim aLoss, bLoss, twoPoint, attenuation As Double
        otdr.Measure(aLoss, bLoss, twoPoint, attenuation, lines)
        U16(b, otdr.CursorA \ (Otdr.Samples \ TracePoints))
        U32(b, CLng(otdr.CursorA * otdr.SpacingKm * 1000000.0))
        U16(b, otdr.CursorB \ (Otdr.Samples \ TracePoints))
        U32(b, CLng(otdr.CursorB * otdr.SpacingKm * 1000000.0))
        b.Add(CByte(otdr.ActiveCursor))
        Signed(b, aLoss)
        Signed(b, bLoss)
        Signed(b, attenuation)
        Signed(b, twoPoint)
        b.Add(0) ' distance mode: km
        b.Add(CByte(otdr.LossMode))
    End Sub

    Public Function MeasurementsPacket() As Byte()
        Return Packet(&H68, AddressOf AddMeasurements)
    End Function

    ''' <summary>dB per division: the ten divisions reach from just above the launch level to below the
    ''' lowest level in range (the fiber's level at the range end, or the noise floor past the end).</summary>
    Public Function DbPerDiv() As Double
        Dim spike As Double
        Dim lowest As Double = Math.Max(otdr.EffectiveNoiseFloorDb, otdr.IdealLevel(otdr.RangeKm, spike, 0))
        Dim span As Double = 3 - (lowest - 2)
        Return Math.Min(8, Math.Max(1, Math.Ceiling(span / 10)))
    End Function

    ''' <summary>Screen height (0 at the bottom) of a level, the top being 3 dB above launch.</summary>
    Private Function Pixel(level As Double, height As Integer) As Integer
        Dim bottom As Double = 3 - 10 * DbPerDiv()
        Return CInt(Math.Max(0, Math.Min(height, (level - bottom) / (3 - bottom) * height)))
    End Function

    Private Sub AddGraph(b As List(Of Byte))
        Dim per As Integer = Otdr.Samples \ TracePoints
        For x As Integer = 0 To TracePoints - 1
            Dim sum As Double, peak As Double = Double.MinValue, spike As Boolean
            sum = 0
            For i As Integer = x * per To x * per + per - 1
                sum += otdr.Trace(i) : peak = Math.Max(peak, otdr.Trace(i)) : spike = spike Or otdr.Spike(i)
            Next
            b.Add(CByte(Pixel(If(spike, peak, sum / per), TraceHeight)))
        Next
        ' The map shows the same range in 128 points, 128 high.
        Dim mapPer As Double = Otdr.Samples / MapPoints
        For x As Integer = 0 To MapPoints - 1
            Dim peak As Double = Double.MinValue
            For i As Integer = CInt(x * mapPer) To CInt((x + 1) * mapPer) - 1
                peak = Math.Max(peak, otdr.Trace(i))
            Next
            b.Add(CByte(Pixel(peak, MapPoints)))
        Next
        U16(b, otdr.CursorA \ per)
        U16(b, otdr.CursorB \ per)
        U16(b, 1) ' zoom: the whole range
        U16(b, 0) : U16(b, 0) : U16(b, MapPoints) : U16(b, MapPoints)
        Dim aLoss, bLoss, twoPoint, attenuation As Double
        otdr.Measure(aLoss, bLoss, twoPoint, attenuation, lines)
        For l As Integer = 0 To 1
            U16(b, CInt(lines(l, 0)) \ per) : U16(b, Pixel(lines(l, 1), TraceHeight))
            U16(b, CInt(lines(l, 2)) \ per) : U16(b, Pixel(lines(l, 3), TraceHeight))
        Next
    End Sub

    Public Function GraphPacket() As Byte()
        Return Packet(&H67, AddressOf AddGraph)
    End Function

    Private Sub AddEvents(b As List(Of Byte))
        Dim found As List(Of FoundEvent) = otdr.FindEvents()
        Dim count As Integer = Math.Min(50, found.Count)
        b.Add(CByte(count))
        For i As Integer = 0 To 49
            If i < count Then
                Dim fe As FoundEvent = found(i)
                U16(b, i + 1)
                b.Add(If(fe.Pass, CByte(1), CByte(0)))
                b.Add(CByte(If(fe.Kind = EventKind.FiberEnd, 4, If(fe.Reflective, 3, If(fe.LossDb < 0, 2, 1)))))
                U32(b, CLng(fe.DistanceKm * 1000000.0))
                Signed(b, fe.LossDb)
                Signed(b, fe.CumulativeDb)
                U16(b, CInt(Math.Min(65.535, fe.AttenuationDbKm) * 1000))
            Else
                For k As Integer = 1 To 14
                    b.Add(0)
                Next
            End If
        Next
    End Sub

    Public Function EventsPacket() As Byte()
        Return Packet(&H6A, AddressOf AddEvents)
    End Function

    ''' <summary>Parameters, measurements, graph and events, then the interlace offset and count.</summary>
    Public Function FullUpdate() As Byte()
        Return Packet(&H64, AddressOf AddParameters, AddressOf AddMeasurements, AddressOf AddGraph, AddressOf AddEvents, AddressOf AddInterlace)
    End Function

    Private Sub AddInterlace(b As List(Of Byte))
        U16(b, &H8000) ' average interlace offset: none on a simulated fiber
        U16(b, If(otdr.HighRes, 4, 1))
    End Sub

    ''' <summary>One line of the instrument's state for the operator console.</summary>
    Public Function Status() As String
        Return String.Format("range {0} m, pulse {1} ns, {2} nm, averages {3}/{4}{5}, loss mode {6}, cursors {7}/{8}, {9} dB/div, PC {10}",
                             otdr.RangeM, otdr.PulseNs, otdr.WavelengthNm, otdr.AveragesDone, otdr.TotalAverages,
                             If(otdr.Scanning, " (scanning)", ""), otdr.LossMode, otdr.CursorA, otdr.CursorB, DbPerDiv(),
                             If(connected, "connected", "not connected"))
    End Function
End Class
