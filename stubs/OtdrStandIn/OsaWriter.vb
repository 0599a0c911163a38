' Stands in for the OSA instrument's saved records (.osa files), a device that is not rebuilt here. The
' layouts are the ones IxlaTra's OSA_File_Class reads: a DWDM record ("TTI 8100 OSA", 100 channel slots
' of five big-endian 16-bit values in hundredths) and a CWDM record ("NEW 8200 OSA", 18 channels of a
' float power, a frequency in GHz and three 16-bit values). The spectrum is computed here: each
' channel's launch level less the loss of the stand-in's fiber (Fiber.vb) at the channel's wavelength.

Public Class OsaWriter
    Public Const C As Double = 299792.458           ' km/s: THz <-> nm
    Public Const DwdmChannels As Integer = 40       ' ITU 100 GHz grid, 192.10 to 196.00 THz
    Public Const PassHigh As Double = -3, PassLow As Double = -15

    ''' <summary>Loss of the fiber end to end at any wavelength: the slope between Fiber's wavelengths, plus its events.</summary>
    Public Shared Function FiberLoss(f As Fiber, nm As Double) As Double
        Dim pts() As Integer = {1310, 1490, 1550, 1625}
        Dim k As Integer = If(nm < 1490, 0, If(nm < 1550, 1, 2))
        Dim t As Double = (nm - pts(k)) / (pts(k + 1) - pts(k))
        Dim db As Double = (f.Attenuation(pts(k)) + t * (f.Attenuation(pts(k + 1)) - f.Attenuation(pts(k)))) * f.LengthKm
        For Each ev As FiberEvent In f.Events
            If ev.Kind = EventKind.Bend Then
                db += ev.LossDb * (nm / 1310.0) ^ 6
            ElseIf ev.Kind <> EventKind.FiberEnd Then
                db += ev.LossDb
            End If
        Next
        Return db
    End Function

    ''' <summary>Received powers (dBm) of count channels: each one's launch level less the fiber's loss at its wavelength.</summary>
    Private Shared Function Received(count As Integer, nm As Func(Of Integer, Double), launch As Func(Of Integer, Double)) As Double()
        Dim f As New Fiber()
        Dim p(count - 1) As Double
        For k As Integer = 0 To count - 1
            p(k) = Math.Round(launch(k) - FiberLoss(f, nm(k)), 2)
        Next
        Return p
    End Function

    ''' <summary>DWDM channel powers on the 100 GHz grid; record n drops one channel to show a failing level.</summary>
    Public Shared Function DwdmPowers(n As Integer) As Double()
        Dim p() As Double = Received(DwdmChannels, Function(k) C / (192.1 + 0.1 * k), Function(k) 2 + 0.8 * Math.Sin(0.45 * k + n))
        p((7 * n + 5) Mod DwdmChannels) -= 14
        Return p
    End Function

    Public Shared Function TotalPower(p() As Double) As Double
        Dim mw As Double
        For Each v As Double In p
            If v > -99 Then mw += 10 ^ (v / 10)
        Next
        Return Math.Round(10 * Math.Log10(mw), 2)
    End Function

    ''' <summary>A DWDM record as OSA_File_Class.Load_DWDM reads it (1067 bytes).</summary>
    Public Shared Function Dwdm(n As Integer, name As String, taken As Date) As Byte()
        Dim b() As Byte = NewRecord(67 + 100 * 10, "TTI 8100 OSA", taken, name, 58)
        Dim p() As Double = DwdmPowers(n)
        Put16(b, 65, TotalPower(p))
        Dim rnd As New Random(n)
        For i As Integer = 0 To 99
            Dim o As Integer = 67 + 10 * i
            If i < DwdmChannels Then
                Put16(b, o, p(i))
                Put16(b, o + 2, 192.1 + 0.1 * i)
                Put16(b, o + 4, p(i) - 0.2 - 0.1 * rnd.NextDouble())
                Put16(b, o + 6, p(i) + 0.1 + 0.1 * rnd.NextDouble())
                Put16(b, o + 8, p(i) - 0.03)
            Else
                For j As Integer = 0 To 8 Step 2
                    Put16(b, o + j, If(j = 2, 0, -99.99))
                Next
            End If
        Next
        Return b
    End Function

    ''' <summary>CWDM channel powers at 1271 to 1611 nm; the four lowest channels are dark.</summary>
    Public Shared Function CwdmPowers(n As Integer) As Double()
        Dim p() As Double = Received(18, Function(k) 1271 + 20 * k, Function(k) 1.5 - 0.3 * ((k + n) Mod 3))
        Array.Copy({-60.0, -60.0, -60.0, -60.0}, p, 4)
        Return p
    End Function

    ''' <summary>A CWDM record as OSA_File_Class.Load_CWDM reads it (327 bytes).</summary>
    Public Shared Function Cwdm(n As Integer, name As String, taken As Date) As Byte()
        Dim b() As Byte = NewRecord(57 + 18 * 15, "NEW 8200 OSA", taken, name, 51)
        Dim p() As Double = CwdmPowers(n)
        For i As Integer = 0 To 17
            Dim o As Integer = 57 + 15 * i
            Dim pw() As Byte = BitConverter.GetBytes(CSng(p(i)))
            Array.Reverse(pw)
            Array.Copy(pw, 0, b, o, 4)
            Dim ghz As UInteger = CUInt(Math.Round(C / (1271 + 20 * i) * 1000))
            For j As Integer = 0 To 3
                b(o + 4 + j) = CByte((ghz >> (24 - 8 * j)) And &HFF)
            Next
            If i < 4 Then
                Put16(b, o + 9, -99.99) : Put16(b, o + 11, -99.99) : Put16(b, o + 13, -99.99)
            Else
                Put16(b, o + 9, p(i) - 0.25) : Put16(b, o + 11, p(i) + 0.15) : Put16(b, o + 13, p(i) - 0.04)
            End If
        Next
        Return b
    End Function

    ''' <summary>A record of size bytes with its label, version, date text (15 characters), name (up to 16 characters) and pass levels.</summary>
    Private Shared Function NewRecord(size As Integer, tag As String, taken As Date, name As String, passAt As Integer) As Byte()
        Dim b(size - 1) As Byte
        Text.Encoding.ASCII.GetBytes(tag).CopyTo(b, 0)
        b(14) = &HF : b(15) = &H69 : b(16) = &HB4          ' version 1010100
        Text.Encoding.ASCII.GetBytes(taken.ToString("yyyy-MM-dd").PadRight(15)).CopyTo(b, 17)
        Text.Encoding.ASCII.GetBytes(Left(name, 16)).CopyTo(b, 32)
        Put16(b, passAt, PassHigh) : Put16(b, passAt + 2, PassLow)
        Return b
    End Function

    ''' <summary>A value in hundredths as a big-endian 16-bit word.</summary>
    Private Shared Sub Put16(b() As Byte, o As Integer, value As Double)
        PutWord(b, o, CShort(Math.Round(value * 100)))
    End Sub

    Friend Shared Sub PutWord(b() As Byte, o As Integer, v As Integer)
        b(o) = CByte((v >> 8) And &HFF)
        b(o + 1) = CByte(v And &HFF)
    End Sub

    ''' <summary>Writes count DWDM and count CWDM records into dir; returns their paths.</summary>
    Public Shared Function WriteFiles(dir As String, count As Integer) As List(Of String)
        Dim paths As New List(Of String)
        Directory.CreateDirectory(dir)
        For n As Integer = 1 To count
            Dim taken As Date = New Date(2026, 11, 2).AddDays(n)
            paths.Add(Path.Combine(dir, "DWDM_" & n & ".osa"))
            File.WriteAllBytes(paths(paths.Count - 1), Dwdm(n, "DWDM_" & n, taken))
            paths.Add(Path.Combine(dir, "CWDM_" & n & ".osa"))
            File.WriteAllBytes(paths(paths.Count - 1), Cwdm(n, "CWDM_" & n, taken))
        Next
        Return paths
    End Function
End Class
