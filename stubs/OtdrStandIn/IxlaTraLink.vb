' Stands in for the instruments IxlaTra (001) talks to over its serial port, one model at a time: the
' FTE-7000-A OTDR (model 12), the FTE-7500 OTDR (model 0), the FTE-8100 OSA (model 13) and the Video
' Scope (model 4). It beacons "TTI"<BRR> until the PC logs in (0xCB -> 4D model verHi verLo), answers
' the hot-plug check (0x04), F3 ('K'), the file browser ('F' projects, 'G' files, 0x48 fetch), the
' resource upload (0x07, "TTI" c c len data -> 'K'), the scope request (0x10), the dataflash dump
' (0x3C from to) and the firmware image (0x20 crc image -> 'K'), and pushes files on operator words
' (the OTDRs' "code": length, RAM code and its sum, which the debug console reads back after F3).
' On 100 it speaks the remote front panel's protocol (TorvaRiaLink.vb) until the panel closes (0xFE).
' Every byte is computed from the simulated fiber of Fiber.vb and the instrument's own files.

Imports System.Collections.Concurrent
Imports System.Linq

Public Class IxlaTraLink
    Public Const Brr As Byte = 107              ' 100000000 / ((107 + 1) * 8) = 115741 baud
    Public Const FirmwareSize As Integer = &H40000
    Public Const ProjectRecord As Integer = 197
    Public Const FileRecord As Integer = 46

    ''' <summary>Model name on the command line: model byte and firmware version.</summary>
    Public Shared ReadOnly Models As New Dictionary(Of String, Integer()) From {
        {"7000a", {12, 100}}, {"7500", {0, 1500}}, {"7500a", {0, 2100}}, {"8100", {13, 100}}, {"scope", {4, 100}}}

    ''' <summary>The pushes each model makes, as operator words.</summary>
    Public Shared ReadOnly Pushes As New Dictionary(Of Integer, String()) From {
        {12, {"sor", "lts", "scp", "pjt", "code"}}, {0, {"start", "code"}}, {13, {"osa"}}, {4, {"scope", "scp"}}}

    Public Class StoredFile
        Public Address As Integer
        Public Guid As Integer
        Public Project As Integer
        Public Name As String
        Public Type As String
        Public Data As Byte()
    End Class

    Private ReadOnly port As VirtualPort
    Private ReadOnly otdr As Otdr
    Private ReadOnly log As TextWriter
    Public ReadOnly Model As Integer
    Public ReadOnly Version As Integer
    Public ReadOnly Projects As New Dictionary(Of Integer, String)
    Public ReadOnly Files As New List(Of StoredFile)
    Public ReadOnly Received As New List(Of KeyValuePair(Of Integer, Byte()))
    Public Firmware As Byte()
    Public ReadOnly Measured As Date = Date.Now         ' when the stored files were measured
    Public Connected As Boolean
    Public Stopping As Boolean
    Private ReadOnly queue As New ConcurrentQueue(Of String)
    Private identifiedUntil As Date
    Private lastHandshake As Date

    Public Sub New(port As VirtualPort, otdr As Otdr, log As TextWriter, modelName As String)
        Me.port = port
        Me.otdr = otdr
        Me.log = log
        Model = Models(modelName)(0)
        Version = Models(modelName)(1)
        StoreFiles()
    End Sub

    ''' <summary>The instrument's memory: two projects and the files of its kind in each.</summary>
    Private Sub StoreFiles()
        Projects.Add(101, "RING-NORTH")
        Projects.Add(102, "CAMPUS")
        For Each p As Integer In Projects.Keys
            For Each wl As Integer In {1310, 1550}
                If Model = 4 Then Exit For
                Dim kind As String = If(Model = 13, "OSA", "OTDR")
                Dim data As Byte() = If(Model = 13, OsaFile(Projects(p) & "-" & wl), OtdrFile(wl, Projects(p) & "-" & wl))
                AddFile(p, Projects(p).Substring(0, 4) & wl, kind, data)
            Next
            If Model = 12 Then AddFile(p, Projects(p).Substring(0, 4) & "-LOSS", "LTS", LtsFile(p - 100))
            AddFile(p, Projects(p).Substring(0, 4) & "-FACE", "Scope", ScopeFile(p))
        Next
    End Sub

    Private Sub AddFile(project As Integer, name As String, type As String, data As Byte())
        Dim address As Integer = &H10000
        If Files.Count > 0 Then address = Files(Files.Count - 1).Address + ((Files(Files.Count - 1).Data.Length + &HFFF) \ &H1000) * &H1000
        Files.Add(New StoredFile With {.Address = address, .Guid = 5000 + Files.Count, .Project = project, .Name = name, .Type = type, .Data = data})
    End Sub

    ' ---------------- the link ----------------

    ''' <summary>Beacons until logged in, then answers the PC and makes the pushes the operator asks for.</summary>
    Public Sub Run()
        port.Drain()
        Dim lastBeacon As Date = Date.MinValue
        Do Until Stopping
            If Not Connected AndAlso Date.Now > identifiedUntil AndAlso (Date.Now - lastBeacon).TotalMilliseconds >= 200 Then
                port.Write(Beacon())
                lastBeacon = Date.Now
            End If
            Dim b As Integer = port.ReadByte(50)
            If b >= 0 Then
                Handle(b)
            Else
                Dim word As String = Nothing
                If queue.TryDequeue(word) Then Push(word)
            End If
        Loop
    End Sub

    Public Shared Function Beacon() As Byte()
        Return {CByte(AscW("T"c)), CByte(AscW("T"c)), CByte(AscW("I"c)), Brr}
    End Function

    ''' <summary>An operator word: a push of this model, or replug.</summary>
    Public Function Command(word As String) As String
        Dim parts() As String = word.Split(" "c)
        If parts(0) = "replug" Then
            Connected = False
            identifiedUntil = Date.MinValue
            Return "cable replugged: beaconing"
        End If
        If Array.IndexOf(Pushes(Model), parts(0)) < 0 Then Return "this model pushes: " & String.Join(", ", Pushes(Model))
        If Not Connected Then Return "not connected"
        queue.Enqueue(word)
        Return "pushing " & word
    End Function

    Private Sub Handle(b As Integer)
        Select Case b
            Case &HCB
                log.WriteLine("got 0xCB (login): model {0}, version {1}", Model, Version)
                port.Write({&H4D, CByte(Model), CByte(Version >> 8), CByte(Version And &HFF)})
                identifiedUntil = Date.Now.AddSeconds(2)
            Case &HF3
                port.Write({&H4B})
                lastHandshake = Date.Now
                log.WriteLine("got 0xF3: 'K'")
                If Not Connected AndAlso Date.Now <= identifiedUntil Then log.WriteLine("PC connected")
                Connected = Connected OrElse Date.Now <= identifiedUntil
            Case &H4
                log.WriteLine("got 0x04 (hot-plug check / leave mode)")
                port.Write(Beacon())
            Case AscW("F"c)
                log.WriteLine("got 'F': {0} projects", Projects.Count)
                Dim all As New List(Of Byte) From {CByte(AscW("F"c))}
                For Each p As KeyValuePair(Of Integer, String) In Projects
                    all.AddRange(ProjectBytes(p.Key, p.Value))
                Next
                all.AddRange(Filled(ProjectRecord, &HFF))
                port.Write(all.ToArray())
            Case AscW("G"c)
                log.WriteLine("got 'G': {0} files", Files.Count)
                Dim all As New List(Of Byte) From {CByte(AscW("G"c))}
                For Each f As StoredFile In Files
                    all.AddRange(FileBytes(f))
                Next
                all.AddRange(Filled(FileRecord, &HFF))
                port.Write(all.ToArray())
            Case &H48
                Dim address As Long = ReadU32(2000)
                Dim f As StoredFile = Files.Find(Function(x) x.Address = address)
                Dim data As Byte() = If(f Is Nothing, {CByte(&HFF)}, f.Data)
                log.WriteLine("got 0x48 {0:X8}: sending {1} ({2} bytes)", address, If(f Is Nothing, "nothing stored", f.Name), data.Length)
                Dim all As New List(Of Byte)
                BE(all, data.Length, 4)
                all.AddRange(data)
                port.Write(all.ToArray())
            Case &H7 : ReceiveResources()
            Case &H10
                log.WriteLine("got 0x10 (scope download request)")
                If Model = 4 Then Push("scope")
            Case &H3C
                Dim first As Long = ReadU32(3000), last As Long = ReadU32(3000)
                log.WriteLine("got 0x3C: dataflash {0} to {1}", first, last)
                Dim dump(CInt(Math.Max(0, last - first)) - 1) As Byte
                For i As Integer = 0 To dump.Length - 1
                    dump(i) = Dataflash(first + i)
                Next
                port.Write(dump)
            Case &H20 : ReceiveFirmware()
            Case 100
                log.WriteLine("got 100 (remote front panel): TorvaRia's protocol until the panel closes")
                Dim panel As New TorvaRiaLink(port, otdr, log) With {.StopOnClose = True}
                panel.Run()
                log.WriteLine(Command("replug"))
            Case Else
                log.WriteLine("got 0x{0:X2} (not a command of this model)", b)
        End Select
    End Sub

    ''' <summary>A byte of the instrument's flash: stored files lie at their addresses, the rest is erased.</summary>
    Public Function Dataflash(address As Long) As Byte
        For Each f As StoredFile In Files
            If address >= f.Address AndAlso address < f.Address + f.Data.Length Then Return f.Data(CInt(address - f.Address))
        Next
        Return &HFF
    End Function

    Private Function ReadU32(timeoutMs As Integer) As Long
        Dim v As Long
        For i As Integer = 1 To 4
            Dim b As Integer = port.ReadByte(timeoutMs)
            If b < 0 Then Return -1
            v = (v << 8) Or b
        Next
        Return v
    End Function

    Private Function ReadBytes(count As Integer, timeoutMs As Integer) As Byte()
        Dim data(count - 1) As Byte
        For i As Integer = 0 To count - 1
            Dim b As Integer = port.ReadByte(timeoutMs)
            If b < 0 Then Return Nothing
            data(i) = CByte(b)
        Next
        Return data
    End Function

    ''' <summary>After 0x07: "TTI" c c, then u32 length and the file ('K' when kept), or "TTI" 7 7 alone to end.</summary>
    Private Sub ReceiveResources()
        log.WriteLine("got 0x07: resource upload")
        Do
            Dim head As Byte() = ReadBytes(5, 5000)
            If head Is Nothing OrElse head(0) <> CByte(AscW("T"c)) OrElse head(1) <> CByte(AscW("T"c)) OrElse head(2) <> CByte(AscW("I"c)) Then
                log.WriteLine("resource upload: no file header, upload over")
                Return
            End If
            Dim length As Long = ReadU32(2500)
            If length < 0 Then
                log.WriteLine("resource upload ends ({0} files kept)", Received.Count)
                Return
            End If
            Dim data As Byte() = ReadBytes(CInt(length), 3000)
            If data Is Nothing Then
                log.WriteLine("resource upload: file {0} cut short", head(3))
                Return
            End If
            SyncLock Received
                Received.Add(New KeyValuePair(Of Integer, Byte())(head(3), data))
            End SyncLock
            log.WriteLine("kept resource file {0}: {1} bytes", head(3), data.Length)
            Thread.Sleep(500) ' writing it to flash takes a moment
            port.Write({&H4B})
        Loop
    End Sub

    ''' <summary>After 0x20: the CRC byte (the two's complement of the image's byte sum), then the image; 'K' if image and CRC add to 0 mod 256.</summary>
    Private Sub ReceiveFirmware()
        Dim crc As Integer = port.ReadByte(3000)
        Dim image As Byte() = ReadBytes(FirmwareSize, 3000)
        If crc < 0 OrElse image Is Nothing Then
            log.WriteLine("got 0x20 but the firmware image was cut short")
            port.Write({CByte(AscW("E"c))})
            Return
        End If
        Dim sum As Integer
        For Each b As Byte In image
            sum = (sum + b) And &HFF
        Next
        If ((sum + crc) And &HFF) = 0 Then
            Firmware = image
            log.WriteLine("firmware image of {0} bytes accepted (CRC 0x{1:X2})", image.Length, crc)
            port.Write({&H4B})
        Else
            log.WriteLine("firmware image rejected: bytes sum to 0x{0:X2}, CRC 0x{1:X2} does not make it 0", sum, crc)
            port.Write({CByte(AscW("E"c))})
        End If
    End Sub

    ' ---------------- pushes ----------------

    Private Sub Push(word As String)
        Dim parts() As String = word.Split(" "c)
        Select Case parts(0)
            Case "sor"
                Dim sor As Byte() = SorFile(otdr.WavelengthNm, "FIBER" & otdr.WavelengthNm)
                Named("7000A_SOR", "FIBER" & otdr.WavelengthNm, sor, sor.Length + 41)
            Case "lts"
                Dim lts As Byte() = LtsFile(1)
                Named("7000A_LTS", "LOSS-1", lts, lts.Length)
            Case "scp"
                If Model = 4 Then
                    Dim all As New List(Of Byte) From {&HFF, CByte(AscW("S"c)), CByte(AscW("C"c)), CByte(AscW("P"c)), 2}
                    For k As Integer = 1 To 2
                        all.AddRange(Gray(296, 220, k, 0, 255))
                        all.Add(&HFF)
                    Next
                    Send(all.ToArray(), 5)
                Else
                    Dim rgb As New List(Of Byte)
                    For Each g As Byte In Gray(240, 200, 1, 0, 255)
                        rgb.AddRange({CByte(g * 0.75), g, g})
                    Next
                    Named("7000A_SCP", "FACE-1", rgb.ToArray(), rgb.Count)
                End If
            Case "pjt"
                Dim name As String = If(parts.Length > 1, parts(1), Projects(101))
                Dim all As New List(Of Byte)(Ascii("7000A_PJT"))
                all.Add(CByte(name.Length))
                all.AddRange(Ascii(name))
                Send(all.ToArray(), all.Count)
            Case "start"
                Dim n As Integer = If(parts.Length > 1, CInt(parts(1)), 2)
                Dim all As New List(Of Byte) From {&HFF}
                all.AddRange(Ascii("START"))
                BE(all, n, 2) : BE(all, n, 2)
                For k As Integer = 0 To n - 1
                    all.AddRange(TraceRecord(otdr.Lasers(1 + k Mod 2), k))
                Next
                all.Add(&HFF)
                Send(all.ToArray(), 10)
            Case "code"
                ' The operator began the code download. The PC discards what comes within 250 ms
                ' of its F3 handshake, so the code goes no sooner than 500 ms after it.
                Thread.Sleep(CInt(Math.Max(0, 500 - (Date.Now - lastHandshake).TotalMilliseconds)))
                Dim code As Byte() = RamCode()
                Dim all As New List(Of Byte)
                BE(all, code.Length, 4)
                all.AddRange(code)
                Send(all.ToArray(), 4)
            Case "osa"
                ' The PC takes a pushed record as its first 1056 bytes.
                Dim osa As Byte() = OsaFile("SPECTRUM-1").Take(1056).ToArray()
                Send(Join({&HFF}, osa), 1 + osa.Length)
            Case "scope"
                Dim all As New List(Of Byte) From {&HFF}
                all.AddRange(Ascii("SCOPE"))
                all.Add(3)
                For k As Integer = 0 To 99
                    Dim record(54911) As Byte
                    If k < 3 Then
                        record(0) = &HAA
                        Array.Copy(Ascii(("PORT-" & (k + 1)).PadRight(12)), 0, record, 1, 12)
                        ' The image the PC's BMP header declares: 240 x 228, rows from the bottom; the
                        ' record's last 169 pixel bytes are black.
                        Dim face As Byte() = Gray(240, 228, k + 1, 160, 255)
                        For y As Integer = 0 To 227
                            Array.Copy(face, (227 - y) * 240, record, 23 + y * 240, 240)
                        Next
                        Array.Copy(Filled(169, 160), 0, record, 23 + 240 * 228, 169)
                    End If
                    all.AddRange(record)
                Next
                Send(all.ToArray(), 7)
        End Select
        log.WriteLine("pushed " & word)
        Thread.Sleep(1000)
    End Sub

    ''' <summary>"MARKER" u8 L name u32 size, written at once, then the data.</summary>
    Private Sub Named(marker As String, name As String, data As Byte(), size As Integer)
        Dim all As New List(Of Byte)(Ascii(marker))
        all.Add(CByte(name.Length))
        all.AddRange(Ascii(name))
        BE(all, size, 4)
        Dim header As Integer = all.Count
        all.AddRange(data)
        Send(all.ToArray(), header)
    End Sub

    ''' <summary>Writes the marker and its header in one piece, then the rest (which the PC reads in pieces).</summary>
    Public Sub Send(bytes As Byte(), header As Integer)
        port.Write(bytes.Take(header).ToArray())
        Thread.Sleep(50)
        If bytes.Length > header Then port.Write(bytes.Skip(header).ToArray())
    End Sub

    ' ---------------- what the instrument stores ----------------

    ''' <summary>
    ''' The spacing of a 7500 record's samples, with its long pulse (1000 ns) and long range: 16 m at
    ''' an IOR of 1.499, at the IOR the record carries.
    ''' </summary>
    Public ReadOnly Property TraceSpacingKm As Double
        Get
            Return 0.016 * 1.499 / (CInt(otdr.IOR * 1000) / 1000.0)
        End Get
    End Property

    ''' <summary>
    ''' One FTE-7500 trace record (8448 bytes): 4064 levels in 1/1000 dB above the noise floor, the
    ''' name, wavelength, IOR, pulse and range codes (long and long), averages, zero offset and the
    ''' time stamp.
    ''' </summary>
    Public Function TraceRecord(wavelengthNm As Integer, k As Integer) As Byte()
        Dim r(8447) As Byte
        Dim saved() As Integer = {otdr.WavelengthNm, otdr.PulseNs}
        otdr.WavelengthNm = wavelengthNm : otdr.PulseNs = 1000
        Dim floor As Double = otdr.NoiseFloorDb - 20
        Dim spacingKm As Double = TraceSpacingKm, rnd As New Random(wavelengthNm + k)
        For i As Integer = 0 To 4063
            Dim spike As Double
            Dim y As Double = otdr.IdealLevel((i - 20) * spacingKm, spike, spacingKm / 2) + spike
            y = Math.Max(y, floor) + (rnd.NextDouble() - 0.5) * 0.02
            Dim v As Integer = CInt(Math.Max(0, Math.Min(65535, (y - floor) * 1000)))
            r(2 * i) = CByte(v >> 8) : r(2 * i + 1) = CByte(v And &HFF)
        Next
        otdr.WavelengthNm = saved(0) : otdr.PulseNs = saved(1)
        Array.Copy(Ascii("FIBER0" & (k + 1) & "." & wavelengthNm \ 10), 0, r, 8128, 11)
        Dim t As Date = Date.Now
        Dim fields() As Integer = {wavelengthNm, CInt(otdr.IOR * 1000)}
        For i As Integer = 0 To 1
            r(8144 + 2 * i) = CByte(fields(i) >> 8) : r(8145 + 2 * i) = CByte(fields(i) And &HFF)
        Next
        r(8148) = 2 : r(8149) = 1
        r(8150) = 2048 >> 8 : r(8152) = 2048 >> 8
        r(8155) = 20
        r(8156) = CByte(t.Hour) : r(8157) = CByte(t.Minute) : r(8158) = CByte(t.Month) : r(8159) = CByte(t.Day) : r(8160) = CByte(t.Year Mod 100)
        Return r
    End Function

    ''' <summary>
    ''' A fiber end face seen through the scope, w x h gray levels from lo to hi: the cladding, the
    ''' lit core, and dirt that grows with the launch connector's reflectance; image k of a set
    ''' moves the dirt. Rows run from the top.
    ''' </summary>
    Public Function Gray(w As Integer, h As Integer, k As Integer, lo As Integer, hi As Integer) As Byte()
        Dim px(w * h - 1) As Byte
        Dim launch As FiberEvent = otdr.Fiber.Events(0)
        Dim spots As Integer = CInt(Math.Max(1, (launch.ReflectanceDb + 60) / 3))
        Dim rnd As New Random(k * 7919 + spots)
        Dim dirt As New List(Of Double())
        For s As Integer = 1 To spots
            dirt.Add({rnd.NextDouble() * w, rnd.NextDouble() * h, 2 + rnd.NextDouble() * 6})
        Next
        Dim cx As Double = w / 2, cy As Double = h / 2, rc As Double = Math.Min(w, h) * 0.42
        For y As Integer = 0 To h - 1
            For x As Integer = 0 To w - 1
                Dim r As Double = Math.Sqrt((x - cx) ^ 2 + (y - cy) ^ 2)
                Dim level As Double = If(r < rc * 0.08, 0.97, If(r < rc, 0.6 + 0.03 * Math.Cos(r / 6), 0.12))
                For Each d As Double() In dirt
                    If (x - d(0)) ^ 2 + (y - d(1)) ^ 2 < d(2) ^ 2 Then level = 0.25
                Next
                px(y * w + x) = CByte(lo + (hi - lo) * level)
            Next
        Next
        Return px
    End Function

    ''' <summary>A 7000-A scope file: 50 header bytes, then 240 x 200 palette indices in swapped pairs.</summary>
    Public Function ScopeFile(k As Integer) As Byte()
        Dim data(50 + 48000 - 1) As Byte
        Array.Copy(Ascii("FACE"), data, 4)
        Dim px As Byte() = Gray(240, 200, k, 0, 255)
        For i As Integer = 0 To px.Length - 1
            ' Palette grays are 255 - (255 - p) * 3, so p = 255 - (255 - gray) / 3.
            data(50 + (i Xor 1)) = CByte(255 - (255 - px(i)) \ 3)
        Next
        Return data
    End Function

    ''' <summary>
    ''' The code in the OTDR's RAM as the debug console reads it back: model, version and the start
    ''' of the firmware image it runs (erased flash before any upgrade), then the 16-bit sum of its
    ''' big-endian words; 4094 bytes in all, as the PC waits until its port holds them and a pty
    ''' holds no more than 4095.
    ''' </summary>
    Public Function RamCode() As Byte()
        Dim code As New List(Of Byte) From {CByte(Model), CByte(Version >> 8), CByte(Version And &HFF), 0}
        code.AddRange(If(Firmware, Filled(FirmwareSize, &HFF)).Take(4088))
        Dim sum As Integer
        For i As Integer = 0 To code.Count - 1 Step 2
            sum = (sum + code(i) * 256 + code(i + 1)) And &HFFFF
        Next
        BE(code, sum, 2)
        Return code.ToArray()
    End Function

    ''' <summary>A stored 7000-A OTDR file: a 41-byte header, the .sor, "EOF".</summary>
    Public Function OtdrFile(wavelengthNm As Integer, name As String) As Byte()
        Dim sor As Byte() = SorFile(wavelengthNm, name)
        Dim header(40) As Byte
        Array.Copy(Ascii("OTDR " & name), header, Math.Min(41, name.Length + 5))
        Return Join(header, sor, Ascii("EOF"))
    End Function

    ''' <summary>A Telcordia .sor (SorWriter.vb) of the simulated fiber, acquired at the instrument's range and pulse.</summary>
    Public Function SorFile(wavelengthNm As Integer, name As String) As Byte()
        Return SorWriter.SorBytes(SorWriter.Acquired(otdr.Fiber, wavelengthNm, otdr.RangeM, otdr.PulseNs), New SorHeader With {.FiberId = name})
    End Function

    ''' <summary>A 7000-A .lts (LtsWriter.vb) of loss test n through the fiber.</summary>
    Public Function LtsFile(n As Integer) As Byte()
        Return LtsWriter.Lts(n, Measured)
    End Function

    ''' <summary>An FTE-8100 DWDM record (OsaWriter.vb) of the spectrum through the fiber.</summary>
    Public Function OsaFile(name As String) As Byte()
        Return OsaWriter.Dwdm(1, name, Measured)
    End Function

    ' ---------------- records ----------------

    Private Function ProjectBytes(guid As Integer, name As String) As Byte()
        Dim b As New List(Of Byte)
        BE(b, &H1000 * guid, 4) : BE(b, guid, 4)
        Text(b, name, 17)
        BE(b, 2048, 2) : BE(b, otdr.PulseNs, 2) : BE(b, 2, 2) : BE(b, otdr.RangeM \ 1000, 2) : BE(b, 0, 2) : BE(b, 3, 2)
        For Each wl As Integer In otdr.Lasers
            BE(b, wl, 2)
        Next
        For i As Integer = 1 To 4
            BE(b, CInt(otdr.IOR * 10000), 2)
        Next
        For i As Integer = 1 To 4
            BE(b, 0, 2)
        Next
        b.Add(CByte(otdr.LossMode))
        Text(b, "Northwind", 25) : Text(b, "Operator 1", 25) : Text(b, Date.Now.ToString("MM/dd/yyyy"), 25)
        Text(b, "CO-" & guid, 25) : Text(b, "END-" & guid, 25)
        For Each thr As Integer In {300, 40000, 3000, 20000, 27000}
            BE(b, thr, 2)
        Next
        Return b.ToArray()
    End Function

    Private Function FileBytes(f As StoredFile) As Byte()
        Dim b As New List(Of Byte)
        BE(b, f.Address, 4) : BE(b, f.Guid, 4) : BE(b, f.Project, 4)
        Text(b, f.Name, 16) : Text(b, f.Type, 8)
        Dim t As Date = Date.Now
        For Each v As Integer In {t.Month, t.Day, t.Year, t.Hour, t.Minute}
            BE(b, v, 2)
        Next
        Return b.ToArray()
    End Function

    Private Shared Function Filled(count As Integer, value As Byte) As Byte()
        Dim b(count - 1) As Byte
        For i As Integer = 0 To count - 1
            b(i) = value
        Next
        Return b
    End Function

    Public Shared Function Ascii(s As String) As Byte()
        Return System.Text.Encoding.ASCII.GetBytes(s)
    End Function

    ''' <summary>Text in a field of length bytes, NUL-padded.</summary>
    Private Shared Sub Text(b As List(Of Byte), s As String, length As Integer)
        b.AddRange(Ascii(s.PadRight(length, ChrW(0)).Substring(0, length)))
    End Sub

    ''' <summary>v as a big-endian number of n bytes.</summary>
    Private Shared Sub BE(b As List(Of Byte), v As Long, n As Integer)
        For shift As Integer = 8 * (n - 1) To 0 Step -8
            b.Add(CByte((v >> shift) And &HFF))
        Next
    End Sub

    Private Shared Function Join(ParamArray parts()() As Byte) As Byte()
        Return parts.SelectMany(Function(p) p).ToArray()
    End Function

    ' ---------------- console ----------------

    ''' <summary>Runs the stand-in for IxlaTra on the port until the operator types quit.</summary>
    Public Shared Function RunConsole(path As String, modelName As String) As Integer
        Using port As New VirtualPort(path)
            port.Open()
            Dim link As New IxlaTraLink(port, New Otdr(New Fiber()), Console.Out, modelName)
            Dim worker As New Thread(AddressOf link.Run)
            worker.IsBackground = True
            worker.Start()
            Console.WriteLine("{0} stand-in (model {1}) ready: the PC opens {2} (type help)", modelName, link.Model, port.PcPath)
            Do
                Dim line As String = Console.ReadLine()
                If line Is Nothing Then worker.Join() : Exit Do
                line = line.Trim().ToLowerInvariant()
                Select Case line
                    Case ""
                    Case "help" : Console.WriteLine("words: {0} (pushes), replug, files, status, quit", String.Join(", ", Pushes(link.Model)))
                    Case "status" : Console.WriteLine("model {0} v{1}, PC {2}, {3} resource files kept, firmware {4}", link.Model, link.Version, If(link.Connected, "connected", "not connected"), link.Received.Count, If(link.Firmware Is Nothing, "none", link.Firmware.Length & " bytes"))
                    Case "files"
                        For Each f As StoredFile In link.Files
                            Console.WriteLine("{0:X8} {1,-16} {2,-6} {3} {4} bytes", f.Address, f.Name, f.Type, link.Projects(f.Project), f.Data.Length)
                        Next
                    Case "quit", "exit"
                        link.Stopping = True
                        worker.Join(2000)
                        Exit Do
                    Case Else : Console.WriteLine(link.Command(line))
                End Select
            Loop
        End Using
        Return 0
    End Function
End Class
