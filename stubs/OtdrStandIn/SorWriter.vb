' Stands in for the OTDR instrument's file store: it saves an acquisition of the simulated fiber
' (Fiber.vb) as a Telcordia SR-4731 .sor file with the blocks and fields IxlaTra's reader reads
' (Map, GenParams, SupParams, FxdParams, KeyEvents, DataPts and the custom TTI, TT2, TT3, TT4 and,
' for a certification, TREND blocks, in the order its Save writes them; the reader checks no
' checksum). The supplier name is the one that reader takes for the instrument maker's own layout
' (events with a fixed tail), the layout its Save writes back.
'   SorWriter.SorBytes(otdr)          the bytes of a .sor for the last acquisition of an Otdr
'   mono OtdrStandIn.exe write-sor DIR  writes the sample set listed in WriteSamples
Imports System.Text

Public Class SorHeader
    Public CableId As String = "CBL-01"
    Public FiberId As String = "F001"
    Public FromLocation As String = "Central Office"
    Public ToLocation As String = "Cabinet 7"
    Public OperatorName As String = "Stand-in"
    Public Comment As String = ""
    Public JobId As String = "JOB-100"
    Public Customer As String = "Test customer"
    Public Company As String = "Test company"
    Public SpliceThresholdDb As Double = 0.3
    Public ReflectanceThresholdDb As Double = -40
    Public EndThresholdDb As Double = 3
    Public LinkThresholdDb As Double = 12
    Public OrlThresholdDb As Double = 27.5
    Public TestTime As Date = New Date(2026, 12, 1, 9, 30, 0)
    Public Trend As Boolean              ' adds the TREND block: a certification with these limits
    Public ConnectorThresholdDb As Double = 0.75
End Class

Public Class SorWriter
    Public Const SupplierName As String = "TTI"
    Public Const TopLevelDb As Double = 40       ' sample 0; a sample is thousandths of a dB below it
    Public Const LaunchLevelDb As Double = 30    ' where the trace starts (0 dB in Otdr.Trace)

    Private ReadOnly buf As New List(Of Byte)

    ''' <summary>The bytes of a .sor for the Otdr's last acquisition (Trace) and its event analysis.</summary>
    Public Shared Function SorBytes(otdr As Otdr, Optional header As SorHeader = Nothing) As Byte()
        If header Is Nothing Then header = New SorHeader
        Dim blocks As New List(Of KeyValuePair(Of String, Byte()))
        blocks.Add(New KeyValuePair(Of String, Byte())("GenParams", GenParams(otdr, header)))
        blocks.Add(New KeyValuePair(Of String, Byte())("SupParams", Block("SupParams", Sub(w) w.Str(SupplierName).Str("OTDR stand-in").Str("SN-0001"))))
        blocks.Add(New KeyValuePair(Of String, Byte())("FxdParams", FxdParams(otdr, header)))
        blocks.Add(New KeyValuePair(Of String, Byte())("KeyEvents", KeyEvents(otdr)))
        blocks.Add(New KeyValuePair(Of String, Byte())("DataPts", DataPts(otdr)))
        Dim t As Date = header.TestTime
        blocks.Add(New KeyValuePair(Of String, Byte())("TTI", Block("TTI", Sub(w) w.U16(t.Month).U16(t.Day).U16(t.Year).U16(t.Hour).U16(t.Minute))))
        blocks.Add(New KeyValuePair(Of String, Byte())("TT2", Block("TT2", Sub(w) w.U16(CInt(header.OrlThresholdDb * 10)).U16(CInt(header.LinkThresholdDb * 1000)).U16(Math.Max(1, otdr.AveragesDone)))))
        blocks.Add(New KeyValuePair(Of String, Byte())("TT3", Block("TT3", Sub(w) w.Str(header.JobId).Str(header.Customer).Str(header.Company))))
        blocks.Add(New KeyValuePair(Of String, Byte())("TT4", Block("TT4", Sub(w)
                                                                               w.I32(otdr.CursorA).I32(otdr.CursorB)
                                                                               For Each o As Integer In {-64, 0, 32, 64, -64, 0, 32, 64}
                                                                                   w.I32(o)
                                                                               Next
                                                                               w.I32(otdr.ActiveCursor).I32(1000).I32(0).I32(0).I32(1000)
                                                                           End Sub)))
        If header.Trend Then blocks.Add(New KeyValuePair(Of String, Byte())("TREND", Trend(header)))
        ' The Map block: its own entry first, then one entry (name, revision, length) per block.
        Dim mapLength As Integer = 2
        For Each b In blocks
            mapLength += b.Key.Length + 1 + 6
        Next
        mapLength += 4 + 6
        Dim map As New SorWriter
        map.Str("Map").U16(200).I32(mapLength).I16(blocks.Count + 1)
        For Each b In blocks
            map.Str(b.Key).U16(200).I32(b.Value.Length)
        Next
        Dim all As New List(Of Byte)(map.buf)
        For Each b In blocks
            all.AddRange(b.Value)
        Next
        Return all.ToArray()
    End Function

    Private Shared Function GenParams(otdr As Otdr, h As SorHeader) As Byte()
        Dim fiberType As Integer = If(otdr.WavelengthNm < 1000, 651, 652)
        Return Block("GenParams", Sub(w) w.Chars("EN").Str(h.CableId).Str(h.FiberId).I16(fiberType).I16(otdr.WavelengthNm) _
                         .Str(h.FromLocation).Str(h.ToLocation).Str("G.652").Chars("BC").I32(0).I32(0).Str(h.OperatorName).Str(h.Comment))
    End Function

    ''' <summary>Data spacing as the reader turns it back into metres per point (for this supplier).</summary>
    Public Shared Function DataSpacing(otdr As Otdr) As Integer
        Return CInt(otdr.SpacingKm * 1000 * 333564.0 * otdr.IOR / 1.499)
    End Function

    Private Shared Function FxdParams(otdr As Otdr, h As SorHeader) As Byte()
        Dim utc As Long = CLng((h.TestTime - New Date(1970, 1, 1)).TotalSeconds)
        Return Block("FxdParams", Sub(w) w.I32(CInt(utc)).Chars("km").I16(otdr.WavelengthNm).I32(0).I32(0) _
                         .I16(1).I16(otdr.PulseNs).I32(DataSpacing(otdr)).I32(Otdr.Samples) _
                         .I32(CInt(otdr.IOR * 100000)).I16(If(otdr.WavelengthNm < 1000, 700, 800)).I32(otdr.AverageIndex) _
                         .U16(Otdr.AverageSeconds(otdr.AverageIndex - 1)).I32(CInt(otdr.RangeM * otdr.IOR / 0.0299792458)) _
                         .I32(otdr.RangeM \ 100).I32(0).U16(CInt(-otdr.EffectiveNoiseFloorDb * 1000)).I16(1000).U16(0) _
                         .U16(CInt(h.SpliceThresholdDb * 1000)).U16(CInt(-h.ReflectanceThresholdDb * 1000)).U16(CInt(h.EndThresholdDb * 100)) _
                         .Str("ST").I32(0).I32(0).I32(0).I32(0))
    End Function

    ''' <summary>
    ''' Fixed-width texts (model, serial, version, test standard, calibration date; no standard is
    ''' manual limits) and six limits, each an enabled byte and the value x 10000: link loss,
    ''' splice loss, connector loss, system ORL, length and attenuation.
    ''' </summary>
    Private Shared Function Trend(h As SorHeader) As Byte()
        Return Block("TREND", Sub(w)
                                  For Each f In {Tuple.Create("OTDR stand-in", 32), Tuple.Create("SN-0001", 16), Tuple.Create("1.0", 16), Tuple.Create("", 32), Tuple.Create("01/01/2026", 16)}
                                      w.Chars(f.Item1.PadRight(f.Item2, ChrW(0)))
                                  Next
                                  For Each limit In {h.LinkThresholdDb, h.SpliceThresholdDb, h.ConnectorThresholdDb, h.OrlThresholdDb, 0, 0}
                                      w.Chars(If(limit > 0, ChrW(1), ChrW(0))).I32(CInt(limit * 10000))
                                  Next
                              End Sub)
    End Function

    ''' <summary>One sample per point of the acquisition, clipped to the 0 .. 65.535 dB span below the top.</summary>
    Private Shared Function DataPts(otdr As Otdr) As Byte()
        Return Block("DataPts", Sub(w)
                                    w.I32(Otdr.Samples).I16(1).I32(Otdr.Samples).I16(1000)
                                    For i As Integer = 0 To Otdr.Samples - 1
                                        Dim level As Double = LaunchLevelDb + otdr.Trace(i)
                                        w.U16(CInt(Math.Max(0, Math.Min(65535, (TopLevelDb - level) * 1000))))
                                    Next
                                End Sub)
    End Function

    ''' <summary>The instrument's event table (Otdr.FindEvents) with the fixed-tail event layout, the link loss and ORL.</summary>
    Private Shared Function KeyEvents(otdr As Otdr) As Byte()
        Dim found As List(Of FoundEvent) = otdr.FindEvents()
        Dim reflected As Double = 10 ^ (-32 / 10.0)  ' backscatter's share of the return
        Dim linkLoss As Double = 0
        Return Block("KeyEvents", Sub(w)
                                      w.I16(found.Count)
                                      For n As Integer = 0 To found.Count - 1
                                          Dim fe As FoundEvent = found(n)
                                          ' The event's point is the last sample before its step or reflection starts; its
                                          ' propagation time is counted as IxlaTra counts an event it adds (0.1 ns per 2.998 cm).
                                          Dim index As Integer = CInt(Math.Ceiling(fe.DistanceKm / otdr.SpacingKm - 0.5)) - 1
                                          Dim refl As Double = ReflectanceAt(otdr, fe)
                                          Dim isEnd As Boolean = fe.Kind = EventKind.FiberEnd
                                          If refl <> 0 Then reflected += 10 ^ ((refl - 2 * fe.CumulativeDb) / 10)
                                          If isEnd Then linkLoss = fe.CumulativeDb
                                          Dim loss As Double = If(isEnd, 0, fe.LossDb)
                                          w.I16(n + 1).I32(CInt(index * otdr.SpacingKm * 1000 / 0.0299792458)).I16(CInt(fe.AttenuationDbKm * 1000)) _
                                           .I16(CInt(loss * 1000)).I32(CInt(refl * 1000)) _
                                           .Chars(If(fe.Reflective, "1", "0") & If(isEnd, "E", "F") & "9999").Chars("LS").I32(0).I32(0).I32(0).I32(0).I32(0) _
                                           .Chars(If(fe.Pass, "P", "F")).I16(CInt(loss * 1000)).I16(CInt(fe.AttenuationDbKm * 1000)).I32(index).I32(CInt(fe.DistanceKm * 1000))
                                      Next
                                      w.I32(CInt(linkLoss * 1000)).I32(0).I32(0).U16(CInt(-10 * Math.Log10(reflected) * 1000)).I32(0).I32(0)
                                  End Sub)
    End Function

    ''' <summary>The reflectance the fiber has at a found event (0 for a non-reflective one).</summary>
    Private Shared Function ReflectanceAt(otdr As Otdr, fe As FoundEvent) As Double
        For Each ev As FiberEvent In otdr.Fiber.Events
            If Math.Abs(ev.DistanceKm - fe.DistanceKm) < 0.000001 Then Return ev.ReflectanceDb
        Next
        Return 0
    End Function

    ''' <summary>A block: its name (NUL-ended) and the fields body writes.</summary>
    Private Shared Function Block(name As String, body As Action(Of SorWriter)) As Byte()
        Dim w As New SorWriter
        w.Str(name)
        body(w)
        Return w.buf.ToArray()
    End Function

    Private Function Str(s As String) As SorWriter
        buf.AddRange(Encoding.ASCII.GetBytes(s)) : buf.Add(0)
        Return Me
    End Function

    Private Function Chars(s As String) As SorWriter
        buf.AddRange(Encoding.ASCII.GetBytes(s))
        Return Me
    End Function

    Private Function I16(v As Integer) As SorWriter
        buf.AddRange(BitConverter.GetBytes(CShort(v)))
        Return Me
    End Function

    Private Function U16(v As Integer) As SorWriter
        buf.AddRange(BitConverter.GetBytes(CUShort(v)))
        Return Me
    End Function

    Private Function I32(v As Integer) As SorWriter
        buf.AddRange(BitConverter.GetBytes(v))
        Return Me
    End Function

    ''' <summary>A fully averaged acquisition of a fiber at one wavelength, range and pulse.</summary>
    Public Shared Function Acquired(fiber As Fiber, wavelengthNm As Integer, rangeM As Integer, pulseNs As Integer) As Otdr
        Dim o As New Otdr(fiber) With {.WavelengthNm = wavelengthNm, .RangeM = rangeM, .PulseNs = pulseNs, .Noise = New Random(wavelengthNm + rangeM + pulseNs)}
        o.AveragesDone = o.TotalAverages
        o.Scanning = False
        o.Acquire()
        Return o
    End Function

    ''' <summary>
    ''' A fiber with these events (distance km, loss dB, reflectance dB; the last one is the end).
    ''' Fiber.LengthKm stays the default fiber's: past the end event the trace is the noise alone.
    ''' </summary>
    Public Shared Function MakeFiber(ParamArray events()() As Double) As Fiber
        Dim f As New Fiber()
        f.Events.Clear()
        For i As Integer = 0 To events.Length - 1
            Dim e() As Double = events(i)
            Dim kind As EventKind = If(i = events.Length - 1, EventKind.FiberEnd, If(e(2) <> 0, EventKind.Connector, If(e.Length > 3, EventKind.Bend, EventKind.Splice)))
            f.Events.Add(New FiberEvent(e(0), e(1), e(2), kind))
        Next
        Return f
    End Function

    ''' <summary>The same fiber seen from its far end: events mirrored, a splice's loss as that direction reads it.</summary>
    Public Shared Function Reversed(fiber As Fiber, lengthKm As Double, Optional gainerSeenBack As Double = 0.21) As Fiber
        Dim f As New Fiber()
        f.Events.Clear()
        For i As Integer = fiber.Events.Count - 2 To 0 Step -1
            Dim ev As FiberEvent = fiber.Events(i)
            f.Events.Add(New FiberEvent(lengthKm - ev.DistanceKm, If(ev.LossDb < 0, gainerSeenBack, ev.LossDb), ev.ReflectanceDb, ev.Kind))
        Next
        Dim fend As FiberEvent = fiber.Events(fiber.Events.Count - 1)
        f.Events.Add(New FiberEvent(lengthKm, 0, fend.ReflectanceDb, EventKind.FiberEnd))
        Return f
    End Function

    ''' <summary>
    ''' The sample set: the default fiber at 1310 and 1550 nm, the same fiber at 1550 nm from its far
    ''' end (the bidirectional pair), a drop fiber with a macrobend at 1310 and 1550 nm (its bend
    ''' loses 0.2 dB at 1310 nm and about 0.55 dB at 1550 nm) and a multimode campus fiber at 850 nm
    ''' with a splice over the loss threshold; the drop and campus files are certifications (TREND).
    ''' </summary>
    Public Shared Function WriteSamples(dir As String) As Integer
        Directory.CreateDirectory(dir)
        Dim feeder As New Fiber()
        Dim drop As Fiber = MakeFiber({0.5, 0.3, -45}, {1.6, 0.05, 0}, {2.9, 0.2, 0, 1}, {4.2, 0, -20})
        Dim campus As Fiber = MakeFiber({0.3, 0.4, -40}, {0.9, 0.55, 0}, {1.8, 0, -16})
        Dim files As New List(Of Tuple(Of String, Otdr, SorHeader)) From {
            Tuple.Create("feeder_1310.sor", Acquired(feeder, 1310, 64000, 1000), New SorHeader),
            Tuple.Create("feeder_1550.sor", Acquired(feeder, 1550, 64000, 1000), New SorHeader),
            Tuple.Create("feeder_1550_BA.sor", Acquired(Reversed(feeder, feeder.LengthKm), 1550, 64000, 1000), New SorHeader With {.FromLocation = "Cabinet 7", .ToLocation = "Central Office"}),
            Tuple.Create("drop_1310.sor", Acquired(drop, 1310, 16000, 100), New SorHeader With {.CableId = "DROP-12", .FiberId = "F012", .ToLocation = "Building 3", .Trend = True}),
            Tuple.Create("drop_1550.sor", Acquired(drop, 1550, 16000, 100), New SorHeader With {.CableId = "DROP-12", .FiberId = "F012", .ToLocation = "Building 3", .Trend = True}),
            Tuple.Create("campus_850.sor", Acquired(campus, 850, 4000, 30), New SorHeader With {.CableId = "MM-CAMPUS", .FiberId = "F004", .FromLocation = "Hall A", .ToLocation = "Hall B", .LinkThresholdDb = 3, .Trend = True})}
        For Each f In files
            File.WriteAllBytes(Path.Combine(dir, f.Item1), SorBytes(f.Item2, f.Item3))
            Console.WriteLine("{0}: {1} nm, {2} events", f.Item1, f.Item2.WavelengthNm, f.Item2.FindEvents().Count)
        Next
        Return 0
    End Function
End Class
