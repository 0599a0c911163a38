' Stands in for the loss test set's saved measurements (binary .lts files), a device that is not rebuilt
' here. The layout is the one IxlaTra's LTS class (LTS.vb) and Class_LTS_File read: the "SOF" file
' header, the "7000_A_LTS" tag and version, four 7-byte records (wavelength, absolute and reference
' power in hundredths of a dBm, relative flag) at 0x32, the time at 0x4E, then optional image 1 and
' header sections between their start and end markers. The losses are the stand-in fiber's (Fiber.vb).

Public Class LtsWriter
    Public Shared ReadOnly Wavelengths() As Integer = {1310, 1490, 1550, 1625}

    ''' <summary>The source level the reference cord reads at each wavelength (dBm); test n adds its own drift.</summary>
    Public Shared Function Reference(n As Integer, wl As Integer) As Double
        Return Math.Round(-6.5 - (wl - 1310) / 1000.0 - 0.05 * (n Mod 3), 2)
    End Function

    ''' <summary>The power read through the fiber: the reference less the fiber's loss and test n's patch-cord loss.</summary>
    Public Shared Function Absolute(n As Integer, wl As Integer) As Double
        Return Math.Round(Reference(n, wl) - OsaWriter.FiberLoss(New Fiber(), wl) - 0.12 * n, 2)
    End Function

    ''' <summary>Test n taken at the given time; image adds image 1, header adds the text header.</summary>
    Public Shared Function Lts(n As Integer, taken As Date, Optional image As Boolean = True, Optional header As Boolean = True) As Byte()
        Dim b(&H57) As Byte
        Dim tag() As Byte = {&H53, &H4F, &H46, 0, 0, 1, &H4C, &H54, &H53, 0}
        tag.CopyTo(b, 0)
        Text.Encoding.ASCII.GetBytes("7000_A_LTS").CopyTo(b, 35)
        b(49) = 1                                   ' version 1
        For i As Integer = 0 To 3
            Dim o As Integer = &H32 + 7 * i
            OsaWriter.PutWord(b, o, Wavelengths(i))
            OsaWriter.PutWord(b, o + 2, CInt(Math.Round(Absolute(n, Wavelengths(i)) * 100)))
            OsaWriter.PutWord(b, o + 4, CInt(Math.Round(Reference(n, Wavelengths(i)) * 100)))
            b(o + 6) = 1
        Next
        Dim t() As Integer = {taken.Hour, taken.Minute, taken.Year, taken.Month, taken.Day}
        For i As Integer = 0 To 4
            OsaWriter.PutWord(b, &H4E + 2 * i, t(i))
        Next
        Dim all As New List(Of Byte)(b)
        If image Then
            all.AddRange({&H42, &H4D, &H50, &H31, &HB, &HD, &H11, &H13, &H17, &H1D})
            all.AddRange(EndFace(n))
            all.AddRange({&H45, &H4E, &H44, &H5F, &H42, &H4D, &H50, &H31, &H17, &H1D})
        End If
        If header Then
            all.AddRange({&H48, &H45, &H41, &H44, &HB, &HD, &H11, &H13, &H17, &H1D})
            Dim fields() As String = {"Metro Fiber Co.", "J. Operator", "Stand-in Test Lab", taken.ToString("MM/dd/yyyy"),
                "CBL-21", "F" & n.ToString("00"), "SM 12F", "G.652D", "Hut B", "Hut A", "Fiber " & n & " end to end",
                "End face A", "Image 2"}
            For Each s As String In fields
                all.AddRange(Text.Encoding.ASCII.GetBytes(s))
                all.Add(0)
            Next
            all.AddRange({&H45, &H4E, &H44, &H5F, &H48, &H45, &H41, &H44, &H17, &H1D})
        End If
        Return all.ToArray()
    End Function

    ''' <summary>A connector end-face picture (PNG): a cladding ring and a core whose shade follows test n.</summary>
    Public Shared Function EndFace(n As Integer) As Byte()
        Using bmp As New Drawing.Bitmap(160, 120), g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp), ms As New MemoryStream()
            g.Clear(Drawing.Color.Black)
            g.FillEllipse(Drawing.Brushes.DimGray, 30, 10, 100, 100)
            Using core As New Drawing.SolidBrush(Drawing.Color.FromArgb(255, 200 - 20 * (n Mod 5), 60))
                g.FillEllipse(core, 70, 50, 20, 20)
            End Using
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>Writes count tests into dir (the even ones without image and header); returns their paths.</summary>
    Public Shared Function WriteFiles(dir As String, count As Integer) As List(Of String)
        Dim paths As New List(Of String)
        Directory.CreateDirectory(dir)
        For n As Integer = 1 To count
            paths.Add(Path.Combine(dir, "LTS_" & n & ".lts"))
            File.WriteAllBytes(paths(n - 1), Lts(n, New Date(2026, 11, 2, 9, 0, 0).AddDays(n).AddMinutes(7 * n), n Mod 2 = 1, n Mod 2 = 1))
        Next
        Return paths
    End Function
End Class
