' Stands in for the fiber under test and the OTDR's optical front end: a simulated fiber (backscatter
' slope per wavelength, splices, connectors, a bend, the fiber end, a noise floor) and an acquisition
' that turns the instrument's settings into a trace, cursor readings and an event table. Nothing here
' knows a wire protocol; TorvaRiaLink.vb and IxlaTraLink.vb encode what this computes.

Public Enum EventKind
    Splice
    Connector
    Bend
    FiberEnd
End Enum

Public Class FiberEvent
    Public DistanceKm As Double
    Public LossDb As Double          ' at 1310 nm for a bend, at every wavelength otherwise
    Public ReflectanceDb As Double   ' 0 = non-reflective
    Public Kind As EventKind

    Public Sub New(distanceKm As Double, lossDb As Double, reflectanceDb As Double, kind As EventKind)
        Me.DistanceKm = distanceKm
        Me.LossDb = lossDb
        Me.ReflectanceDb = reflectanceDb
        Me.Kind = kind
    End Sub
End Class

Public Class Fiber
    Public ReadOnly Events As New List(Of FiberEvent)
    Public ReadOnly LengthKm As Double = 21.37

    Public Sub New()
        Events.Add(New FiberEvent(1.25, 0.35, -42, EventKind.Connector))
        Events.Add(New FiberEvent(2.6, 0.08, 0, EventKind.Splice))
        Events.Add(New FiberEvent(7.8, 0.1, 0, EventKind.Bend))
        Events.Add(New FiberEvent(12.4, 0.55, -38, EventKind.Connector))
        Events.Add(New FiberEvent(15.1, -0.07, 0, EventKind.Splice))
        Events.Add(New FiberEvent(18.3, 0.22, 0, EventKind.Splice))
        Events.Add(New FiberEvent(LengthKm, 0, -14, EventKind.FiberEnd))
    End Sub

    ''' <summary>Backscatter slope in dB/km.</summary>
    Public Function Attenuation(wavelengthNm As Integer) As Double
        Select Case wavelengthNm
            Case 850 : Return 2.3
            Case 1300 : Return 0.42
            Case 1310 : Return 0.34
            Case 1490 : Return 0.23
            Case 1550 : Return 0.2
            Case 1625 : Return 0.23
            Case Else : Return 0.3
        End Select
    End Function

    ''' <summary>A bend loses more the longer the wavelength; other events lose the same.</summary>
    Public Function EventLoss(ev As FiberEvent, wavelengthNm As Integer) As Double
        If ev.Kind = EventKind.Bend Then Return ev.LossDb * (wavelengthNm / 1310.0) ^ 6
        Return ev.LossDb
    End Function
End Class

Public Class FoundEvent
    Public DistanceKm As Double
    Public LossDb As Double
    Public CumulativeDb As Double
    Public AttenuationDbKm As Double
    Public Kind As EventKind
    Public Reflective As Boolean
    Public Pass As Boolean
End Class

''' <summary>
''' The instrument's settings and its last acquisition. Samples dense points span the range; the
''' launch level is 0 dB and levels fall with distance (one-way dB, as an OTDR displays them).
''' </summary>
Public Class Otdr
    Public Const Samples As Integer = 2400
    Public Shared ReadOnly Ranges() As Integer = {500, 1000, 4000, 16000, 64000, 128000, 256000}
    Public Shared ReadOnly Pulses() As Integer = {5, 10, 30, 100, 300, 1000, 3000, 10000, 20000}
    Public Shared ReadOnly AverageSeconds() As Integer = {0, 15, 60, 240, 960, 2400} ' index 1 to 6
    Public Const AveragesPerSecond As Integer = 16

    Public ReadOnly Fiber As Fiber
    Public ReadOnly Lasers() As Integer = {850, 1310, 1550, 1625}
    Public RangeM As Integer = 64000
    Public PulseNs As Integer = 1000
    Public WavelengthNm As Integer = 1550
    Public IOR As Double = 1.4682
    Public AverageIndex As Integer = 2
    Public HighRes As Boolean
    Public LossMode As Integer          ' 0 off, 1 average, 2 LSA
    Public LsaOffset(2) As Integer      ' samples added to the LSA fit ends
    Public Scanning As Boolean = True
    Public AveragesDone As Integer
    Public CursorA As Integer = 240     ' sample index
    Public CursorB As Integer = 720
    Public ActiveCursor As Integer      ' 0 = A, 1 = B

    Public Trace(Samples - 1) As Double
    Public Spike(Samples - 1) As Boolean
    Public Noise As New Random()        ' SorWriter.Acquired seeds it, for a file set that is the same on every run

    Public Sub New(fiber As Fiber)
        Me.Fiber = fiber
    End Sub

    Public ReadOnly Property RangeKm As Double
        Get
            Return RangeM / 1000.0
        End Get
    End Property

    Public ReadOnly Property SpacingKm As Double
        Get
            Return RangeKm / Samples
        End Get
    End Property

    ''' <summary>Pulse length in the fiber (two-way), in km.</summary>
    Public ReadOnly Property PulseKm As Double
        Get
            Return PulseNs * 0.000299792458 / (2 * IOR)
        End Get
    End Property

    ''' <summary>0 = real time, otherwise the averages one scan takes.</summary>
    Public ReadOnly Property TotalAverages As Integer
        Get
            Return AverageSeconds(AverageIndex - 1) * AveragesPerSecond
        End Get
    End Property

    ''' <summary>Single-shot noise floor: longer pulses reach further; 850 nm sources are weaker.</summary>
    Public ReadOnly Property NoiseFloorDb As Double
        Get
            Dim nf As Double = -(14 + 6 * Math.Log10(PulseNs / 5.0))
            If WavelengthNm = 850 Then nf += 3
            Return nf
        End Get
    End Property

    ''' <summary>The floor after the averages done so far (each 4x halves the noise amplitude).</summary>
    Public ReadOnly Property EffectiveNoiseFloorDb As Double
        Get
            Return NoiseFloorDb - 5 * Math.Log10(Math.Max(1, AveragesDone))
        End Get
    End Property

    ''' <summary>A setting changed: the scan starts over.</summary>
    Public Sub Restart()
        AveragesDone = 0
        Scanning = True
        Acquire()
    End Sub

    ''' <summary>One scan step: averages pile up until the total is reached (real time never ends).</summary>
    Public Function Tick(seconds As Double) As Boolean
        If Not Scanning Then Return False
        If TotalAverages = 0 Then
            AveragesDone = 1
        Else
            AveragesDone = Math.Min(TotalAverages, AveragesDone + CInt(seconds * AveragesPerSecond))
            If AveragesDone >= TotalAverages Then Scanning = False
        End If
        Acquire()
        Return True
    End Function

    ''' <summary>Noise-free level at distance d: slope, event steps spread over the pulse, end drop.</summary>
    Public Function IdealLevel(d As Double, ByRef spikeDb As Double, halfSpacing As Double) As Double
        Dim y As Double = -Fiber.Attenuation(WavelengthNm) * Math.Min(d, Fiber.LengthKm)
        Dim L As Double = Math.Max(PulseKm, 0.000001)
        Dim linear As Double = 1
        spikeDb = 0
        ' The launch connector's reflection at 0 blinds the first pulse length.
        If d - halfSpacing <= L Then spikeDb = SpikeHeight(-45)
        For Each ev As FiberEvent In Fiber.Events
            Dim ramp As Double = Math.Max(0, Math.Min(1, (d - ev.DistanceKm) / L))
            If ev.Kind = EventKind.FiberEnd Then
                linear = 1 - ramp
            Else
                y -= Fiber.EventLoss(ev, WavelengthNm) * ramp
            End If
            If ev.ReflectanceDb <> 0 AndAlso d + halfSpacing >= ev.DistanceKm AndAlso d - halfSpacing <= ev.DistanceKm + L Then
                spikeDb = Math.Max(spikeDb, SpikeHeight(ev.ReflectanceDb))
            End If
        Next
        If linear <= 0 Then Return Double.NegativeInfinity
        Return y + 10 * Math.Log10(linear)
    End Function

    ''' <summary>Reflection peak above the backscatter: stronger reflections and shorter pulses stand out more.</summary>
    Public Function SpikeHeight(reflectanceDb As Double) As Double
        Return Math.Max(0, Math.Min(30, (62 + reflectanceDb) / 2.4 + 2.5 * Math.Log10(1000.0 / PulseNs)))
    End Function

    ''' <summary>Fills Trace with the levels of one acquisition, noise included.</summary>
    Public Sub Acquire()
        Dim sigma As Double = 10 ^ (NoiseFloorDb / 10) / Math.Sqrt(Math.Max(1, AveragesDone))
        For i As Integer = 0 To Samples - 1
            Dim spikeDb As Double
            Dim y As Double = IdealLevel(i * SpacingKm, spikeDb, SpacingKm / 2)
            Dim p As Double = If(Double.IsNegativeInfinity(y), 0, 10 ^ ((y + spikeDb) / 10))
            Dim u1 As Double = 1 - Noise.NextDouble(), u2 As Double = Noise.NextDouble()
            p += sigma * Math.Sqrt(-2 * Math.Log(u1)) * Math.Cos(2 * Math.PI * u2)
            Trace(i) = 10 * Math.Log10(Math.Abs(p) + 1.0E-12)
            Spike(i) = spikeDb > 0
        Next
    End Sub

    ''' <summary>Least-squares line through Trace(first..last): level = a + b * sample.</summary>
    Public Function Fit(first As Integer, last As Integer, ByRef a As Double, ByRef b As Double) As Boolean
        first = Math.Max(0, first) : last = Math.Min(Samples - 1, last)
        Dim n As Integer = last - first + 1
        If n < 2 Then Return False
        Dim sx, sy, sxx, sxy As Double
        For i As Integer = first To last
            sx += i : sy += Trace(i) : sxx += CDbl(i) * i : sxy += i * Trace(i)
        Next
        b = (n * sxy - sx * sy) / (n * sxx - sx * sx)
        a = (sy - b * sx) / n
        Return True
    End Function

    ''' <summary>The level the loss mode reads at a sample: raw, averaged over 21 samples, or the A-B fit.</summary>
    Private Function LevelAt(sample As Integer, a As Double, b As Double) As Double
        If LossMode = 2 Then Return a + b * sample
        If LossMode = 1 Then
            Dim sum As Double, n As Integer
            For i As Integer = Math.Max(0, sample - 10) To Math.Min(Samples - 1, sample + 10)
                sum += Trace(i) : n += 1
            Next
            Return sum / n
        End If
        Return Trace(sample)
    End Function

    ''' <summary>
    ''' Cursor readings: A and B losses from the launch level, the 2-point loss and attenuation between
    ''' them, and in LSA mode the two fitted lines (A to B, and the stretch after B) as sample/level ends.
    ''' </summary>
    Public Sub Measure(ByRef aLoss As Double, ByRef bLoss As Double, ByRef twoPoint As Double, ByRef attenuation As Double, lines(,) As Double)
        Dim first As Integer = Math.Min(CursorA, CursorB), last As Integer = Math.Max(CursorA, CursorB)
        Dim a As Double, b As Double, a1 As Double, b1 As Double
        Dim s0 As Integer = first + LsaOffset(0), s1 As Integer = last + LsaOffset(1)
        Dim s2 As Integer = Math.Min(Samples - 1, last + 240 + LsaOffset(2))
        Fit(s0, s1, a, b)
        Fit(last, s2, a1, b1)
        Dim la As Double = LevelAt(CursorA, a, b), lb As Double = LevelAt(CursorB, a, b)
        aLoss = -la
        bLoss = -lb
        twoPoint = la - lb
        Dim km As Double = Math.Abs(CursorB - CursorA) * SpacingKm
        attenuation = If(km > 0, Math.Abs(twoPoint) / km, 0)
        lines(0, 0) = s0 : lines(0, 1) = a + b * s0 : lines(0, 2) = s1 : lines(0, 3) = a + b * s1
        lines(1, 0) = last : lines(1, 1) = a1 + b1 * last : lines(1, 2) = s2 : lines(1, 3) = a1 + b1 * s2
    End Sub

    ''' <summary>
    ''' Event analysis on the acquired trace: every fiber event inside the range that stands above the
    ''' noise is measured by fitting the backscatter of the sections before and after it.
    ''' </summary>
    Public Function FindEvents() As List(Of FoundEvent)
        Dim found As New List(Of FoundEvent)
        Dim floor As Double = EffectiveNoiseFloorDb + 3
        Dim pulseSamples As Integer = CInt(Math.Ceiling(PulseKm / SpacingKm))
        Dim starts As New List(Of Integer) From {0}
        For Each ev As FiberEvent In Fiber.Events
            starts.Add(CInt(ev.DistanceKm / SpacingKm))
        Next
        starts.Add(Samples)
        For k As Integer = 0 To Fiber.Events.Count - 1
            Dim ev As FiberEvent = Fiber.Events(k)
            If ev.DistanceKm >= RangeKm Then Exit For
            Dim ie As Integer = starts(k + 1)
            Dim a0, b0, a1, b1 As Double
            If Not Fit(starts(k) + pulseSamples + 2, ie - 2, a0, b0) Then Continue For
            Dim before As Double = a0 + b0 * ie
            If before < floor Then Exit For
            Dim fe As New FoundEvent With {.DistanceKm = ev.DistanceKm, .Kind = ev.Kind, .Reflective = ev.ReflectanceDb <> 0}
            fe.AttenuationDbKm = Math.Max(0, -b0 / SpacingKm)
            If ev.Kind = EventKind.FiberEnd Then
                fe.LossDb = before - EffectiveNoiseFloorDb
                fe.CumulativeDb = -before
                fe.Pass = True
            Else
                If Not Fit(ie + pulseSamples + 2, starts(k + 2) - 2, a1, b1) Then Continue For
                fe.LossDb = before - (a1 + b1 * ie)
                If Not fe.Reflective AndAlso Math.Abs(fe.LossDb) < 0.03 Then Continue For
                fe.CumulativeDb = -(a1 + b1 * ie)
                fe.Pass = If(fe.Reflective, fe.LossDb <= 0.75, Math.Abs(fe.LossDb) <= 0.3)
            End If
            found.Add(fe)
        Next
        Return found
    End Function
End Class
