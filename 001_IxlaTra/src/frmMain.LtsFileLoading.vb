' Reads light-source test results from two big-endian binary layouts into DataGridView1 and
' captures a serial download of such results into a tagged text file. It also drives the grid's
' navigation, column visibility, view toggle, printing and CSV export, and builds the scope menu
' and toolbar. Both loaders fill one grid column per known wavelength. Each loader ends by setting
' the six TSB_LTS_chk check states, and the CheckStateChanged handlers then show or hide grid
' columns 0 to 5. So a wavelength absent from a file ends up with a hidden column. A 56-byte file
' handed to the 7000A loader is passed on to the 5000A loader.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Net.Sockets
Imports System.IO.Ports.SerialPort
Imports System.IO.Ports
Imports ZedGraph
Imports System.IO
Imports System.IO.FileStream
Imports Ionic.Zip
Imports System.Drawing.Printing
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reverses the four bytes of a 32-bit value by taking the lowest byte first and shifting it up
    ''' as each higher byte is appended. For example, &amp;H11223344 becomes &amp;H44332211.
    ''' </summary>
    Public Function EndianSwap(ByVal val As UInteger) As UInteger
        EndianSwap = CUInt(val And &HFF)
        EndianSwap <<= 8
        EndianSwap = CUInt(EndianSwap Or (val >> 8 And &HFF))
        EndianSwap <<= 8
        EndianSwap = CUInt(EndianSwap Or (val >> 16 And &HFF))
        EndianSwap <<= 8
        EndianSwap = CUInt(EndianSwap Or (val >> 24 And &HFF))
    End Function

    ''' <summary>
    ''' Swaps the two bytes, so &amp;H1234 becomes &amp;H3412; the file readers use it to turn
    ''' big-endian file fields into native values.
    ''' </summary>
    Public Function EndianSwap(ByVal val As UInt16) As UInt16
        ' Little Endian to Big Endian or vice versa

        EndianSwap = CUShort(val And &HFF)
        EndianSwap <<= 8
        EndianSwap = CUShort(EndianSwap Or ((val >> 8) And &HFF))
    End Function

    ''' <summary>
    ''' The Int16 shift drops the bits pushed past 16, and the mask removes any sign bits from the
    ''' right shift. For example, 255 (&amp;H00FF) becomes &amp;HFF00, which is -256.
    ''' </summary>
    Public Function EndianSwap(ByVal val As Int16) As Int16
        ' Little Endian to Big Endian or vice versa

        EndianSwap = CShort(val And &HFF)
        EndianSwap <<= 8
        EndianSwap = CShort(EndianSwap Or ((val >> 8) And &HFF))
    End Function

    ''' <summary>
    ''' Converts dBm to power as 10^(dBm/10) milliwatts, then rescales it to match the unit label
    ''' the 5000A loader picks. Below -40 dBm the result is in nanowatts (x1e6); below -20 dBm it is
    ''' in microwatts (x1000); otherwise it is in milliwatts. For example, -30 dBm gives 0.001 mW,
    ''' returned as 1 (uW), and -50 dBm gives 1e-5 mW, returned as 10 (nW).
    ''' </summary>
    Function dBmToWatt(ByVal val As Double) As Double


        dBmToWatt = CDbl(val) / CDbl(10)
        dBmToWatt = CDbl(10 ^ dBmToWatt)

        If (val < -40) Then
            dBmToWatt = dBmToWatt * 1000000
        ElseIf (val < -20) Then
            dBmToWatt = dBmToWatt * 1000
        End If

    End Function

    ''' <summary>
    ''' Fills a single grid row, headed "1", from the four measurement sets of a 5000A file, placing
    ''' each set in the column named after its wavelength. node.Name is used as the file path.
    ''' </summary>
    Sub LTS_Load5000AFile(ByRef node As TreeNode)
        Dim Fs As BinaryReader
        Dim i As Integer
        Dim Units As String
        Dim wave As Integer
        Dim abval As Double
        Dim relval As Double
        Dim fail As Boolean

        'From the 5000A LTS manual (LST FILE FORMAT)
        'Offset 	 Description 	Code (hex) 	 Data Type 	# of Last Byte Read 
        '// Start of File Header // 
        '0x00 	File Type Header 	"LST50000F" 	Character 	0x09 
        '0x09 	CRC 		Unsigned Long 	0x0D 
        '0x0D 	Absolute VS Relative 	    Byte 	0x0E 
        '// Start Save Data // 
        '0x0E 	Wavelength1 	    Unsigned Integer 	0x10 
        '0x10 	Absolute Value1 (in fixed format) 	        Integer 	0x12 
        '0x12 	Relative Value1 (in fixed format) 	        Integer 	0x14 
        '0x14 	Data_Valid1 	    Byte 	0x15 
        '0x15 	Fail1 	            Byte 	0x16 
        'Data four times //we have 4 sets of data 

        Fs = New BinaryReader(File.Open(node.Name, FileMode.Open))



        '0x0E 	Wavelength      Unsigned Integer 	0x10 
        '0x10 	Absolute Value  Integer 	        0x12 
        '0x12 	Relative Value 	Integer 	        0x14 
        '0x14 	Data_Valid 	    Byte 	            0x15 
        '0x15 	Fail 	        Byte 	            0x16

        Try
        ' The fixed part consumes 11 header chars, a 4-byte CRC and an absolute/relative flag,
        ' then four sets of wavelength, absolute and relative words, each a 16-bit field swapped
        ' from big-endian.
        Dim Header As Char() = Fs.ReadChars(11)

        Dim Crc = EndianSwap(Fs.ReadUInt32()) 'CRC

        Dim IsdBm = Fs.ReadBoolean()   'Absolute VS Relative

        '1
        Dim Wavelength1 = EndianSwap(Fs.ReadUInt16())
        Dim AbsVal1 = EndianSwap(Fs.ReadInt16())
        Dim RelVal1 = EndianSwap(Fs.ReadInt16())

        ' After each of the first three sets, three flag bytes are consumed; the fourth set has
        ' two. Of these, only Data_Valid is used later.
        Dim Data_Valid1 = Fs.ReadBoolean()
        Dim Fail1 = Fs.ReadBoolean()
        Dim Fail1a = Fs.ReadBoolean()
        '2 
        Dim Wavelength2 = EndianSwap(Fs.ReadUInt16())
        Dim AbsVal2 = EndianSwap(Fs.ReadInt16())
        Dim RelVal2 = EndianSwap(Fs.ReadInt16())

        Dim Data_Valid2 = Fs.ReadBoolean()
        Dim Fail2 = Fs.ReadBoolean()
        Dim Fail2a = Fs.ReadBoolean()
        '3 
        Dim Wavelength3 = EndianSwap(Fs.ReadUInt16())
        Dim AbsVal3 = EndianSwap(Fs.ReadInt16())
        Dim RelVal3 = EndianSwap(Fs.ReadInt16())

        Dim Data_Valid3 = Fs.ReadBoolean()
        Dim Fail3 = Fs.ReadBoolean()
        Dim Fail3a = Fs.ReadBoolean()
        '4
        Dim Wavelength4 = EndianSwap(Fs.ReadUInt16())
        Dim AbsVal4 = EndianSwap(Fs.ReadInt16())
        Dim RelVal4 = EndianSwap(Fs.ReadInt16())

        Dim Data_Valid4 = Fs.ReadBoolean()
        Dim Fail4 = Fs.ReadBoolean()


        Dim IsSingleMode As Boolean = True

        ' Together with the single-mode flag, these four bytes bring a 56-byte file to its end.
        Dim data2 As Byte() = New Byte(3) {}

        data2 = Fs.ReadBytes(4)

        Dim Units1 As String

        ' For a 56-byte file, ReadBytes(10) and ReadBytes(4) return empty arrays at end of stream,
        ' so data2(0) throws and the catch picks the default dBm/dB units. Longer files can mark
        ' ORL with an "O" in the first byte read here.
        Try
            IsSingleMode = Fs.ReadBoolean()
            Fs.ReadBytes(10)
            data2 = Fs.ReadBytes(4)

            If (ChrW(data2(0)) = "O") Then
                Units = " ORL"
                Units1 = " ORL"
            Else
                ' When IsdBm is set and the file is not ORL, Units stays unassigned here; the loop
                ' below sets it per set from the absolute reading.
                If Not (IsdBm) Then
                    Units = " dBm"
                    Units1 = " dB"
                End If


            End If
        Catch ex As Exception
            Units = " dBm"
            Units1 = " dB"
        End Try


        Dim has850 As Boolean = False
        Dim has1300 As Boolean = False
        Dim has1310 As Boolean = False
        Dim has1490 As Boolean = False
        Dim has1550 As Boolean = False
        Dim has1625 As Boolean = False

        ' Clears previous results, hides column 6 and adds the one row that all four sets write
        ' into.
        DataGridView1.SuspendLayout()
        DataGridView1.Rows.Clear()
        DataGridView1.Columns(6).Visible = False
        DataGridView1.Rows.Add()
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Visible = True
        DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).HeaderCell.Value = "1"

        For i = 1 To 4
            Dim HeaderString As String = CStr(i)
            Select Case (i)
                Case 1
                    wave = Wavelength1
                    ' Values are stored in hundredths, so a raw 1234 reads as 12.34. The raw value
                    ' -32768 becomes -327.68, which is tested below as the no-reading marker.
                    abval = CDbl(AbsVal1 / 100.0)
                    relval = CDbl(RelVal1 / 100.0)
                    ' fail actually holds Data_Valid; when it is False, the relative cell reads
                    ' "N/A".
                    fail = Data_Valid1
                Case 2
                    wave = Wavelength2
                    abval = CDbl(AbsVal2 / 100.0)
                    relval = CDbl(RelVal2 / 100.0)
                    fail = Data_Valid2
                Case 3
                    wave = Wavelength3
                    abval = CDbl(AbsVal3 / 100.0)
                    relval = CDbl(RelVal3 / 100.0)
                    fail = Data_Valid3
                Case 4
                    wave = Wavelength4
                    abval = CDbl(AbsVal4 / 100.0)
                    relval = CDbl(RelVal4 / 100.0)
                    fail = Data_Valid4
            End Select

            ' Keeps the dBm value, because abval may be converted to power below and the relative
            ' figure must be computed in dB.
            Dim absdBm As Double = abval
            ' Picks the power unit from the same thresholds that dBmToWatt uses, so the label
            ' matches the scaled number. For example, -35 dBm gets "uW" and becomes 0.316 (uW).
            ' The no-reading markers are left unconverted so the equality test below still matches
            ' them.
            If (IsdBm) Then
                If abval < -40 Then
                    Units = "nW"
                    Units1 = "nW"
                ElseIf abval < -20 Then
                    Units = "uW"
                    Units1 = "uW"
                Else
                    Units = "mW"
                    Units1 = "mW"
                End If

                If (abval <> -327.68) And (abval <> 327.68) Then abval = dBmToWatt(abval)
            End If

            Dim waveString As String

            ' The cell name chosen here selects the grid column, and the flag later checks the
            ' matching toolbar button. A wavelength outside these six leaves no cell and no flag.
            If (wave = 850) Then
                has850 = True
                waveString = "c850"

            ElseIf (wave = 1300) Then
                has1300 = True
                waveString = "c1300"
            ElseIf (wave = 1310) Then
                has1310 = True
                waveString = "c1310"
            ElseIf (wave = 1490) Then
                has1490 = True
                waveString = "c1490"
            ElseIf (wave = 1550) Then
                has1550 = True
                waveString = "c1550"
            ElseIf (wave = 1625) Then
                has1625 = True
                waveString = "c1625"
            Else
                Continue For
            End If

            Dim rowString1 As String
            Dim rowString2 As String

            If (abval = -327.68) Or (abval = 327.68) Then
                rowString1 = "-----------------"
                rowString2 = "-----------------"
            Else
                ' Format "00.00" pads to two integer digits, and a "+" is added for non-negative
                ' values. For example, 5.5 becomes "+05.50" followed by the unit.
                If abval >= 0 Then
                    rowString1 = "+" & Format(abval, "00.00").ToString() + Units
                Else
                    rowString1 = Format(abval, "00.00").ToString() + Units
                End If

                If Not fail Or (relval = -327.68) Or (relval = 327.68) Then
                    rowString2 = "N/A"
                Else
                    ' Relative result is the stored dBm reading minus the relative field. For
                    ' example, absdBm -3.20 with relval -1.00 gives "-02.20 dB".
                    If absdBm - relval >= 0 Then
                        rowString2 = "+" & Format(absdBm - relval, "00.00").ToString() + " dB"
                    Else
                        rowString2 = Format(absdBm - relval, "00.00").ToString() + " dB"
                    End If
                End If
            End If


            ' Value holds the absolute text and Tag holds the relative text for the same cell.
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells.Item(waveString).Value = rowString1
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells.Item(waveString).Tag = rowString2

        Next


        ' Setting CheckState raises CheckStateChanged, whose handlers at the end of this file show
        ' or hide the wavelength's column.
        If has850 Then
            TSB_LTS_chk850.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk850.CheckState = CheckState.Unchecked
        End If

        If has1300 Then
            TSB_LTS_chk1300.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1300.CheckState = CheckState.Unchecked
        End If

        If has1310 Then
            TSB_LTS_chk1310.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1310.CheckState = CheckState.Unchecked
        End If

        If has1490 Then
            TSB_LTS_chk1490.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1490.CheckState = CheckState.Unchecked
        End If

        If has1550 Then
            TSB_LTS_chk1550.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1550.CheckState = CheckState.Unchecked
        End If


        If has1625 Then
            TSB_LTS_chk1625.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1625.CheckState = CheckState.Unchecked
        End If


        DataGridView1.ResumeLayout()
        Finally
            ' The Finally closes the reader even when a read runs past the end of a short file and
            ' throws.
            Fs.Close()
        End Try


    End Sub


    ''' <summary>
    ''' Loads a 7000A file, adding one visible grid row per set whose wavelength is recognised. The
    ''' row header is the set number, so skipped sets leave gaps such as rows "1" and "3".
    ''' </summary>
    Sub LTS_Load7000AFile(ByRef node As TreeNode)
        Dim Fs As BinaryReader
        Dim i As Integer
        Dim wave As Integer
        Dim abval As Double
        Dim relval As Double

        Dim fileinfo As FileInfo = New FileInfo(node.Name)

        ' A 56-byte file has the 5000A layout, so it is handed to that loader instead.
        If (fileinfo.Length = 56) Then
            LTS_Load5000AFile(node)
            Exit Sub
        End If


        Fs = New BinaryReader(File.Open(node.Name, FileMode.Open))


        Try
        ' Layout is an 11-char header and a 4-byte CRC, then four 7-byte sets. Each set holds
        ' wavelength, absolute and relative as big-endian 16-bit words plus one valid byte, for 43
        ' bytes in all. The valid flags are read but not used when filling the grid.
        Dim Header As Char() = Fs.ReadChars(11)

        Dim Crc = EndianSwap(Fs.ReadUInt32()) 'CRC


        '1
        Dim Wavelength1 = EndianSwap(Fs.ReadInt16())
        Dim AbsVal1 = EndianSwap(Fs.ReadInt16())
        Dim RelVal1 = EndianSwap(Fs.ReadInt16())

        Dim Data_Valid1 = Fs.ReadBoolean()

        '2 
        Dim Wavelength2 = EndianSwap(Fs.ReadInt16())
        Dim AbsVal2 = EndianSwap(Fs.ReadInt16())
        Dim RelVal2 = EndianSwap(Fs.ReadInt16())

        Dim Data_Valid2 = Fs.ReadBoolean()

        '3 
        Dim Wavelength3 = EndianSwap(Fs.ReadInt16())
        Dim AbsVal3 = EndianSwap(Fs.ReadInt16())
        Dim RelVal3 = EndianSwap(Fs.ReadInt16())

        Dim Data_Valid3 = Fs.ReadBoolean()

        '4
        Dim Wavelength4 = EndianSwap(Fs.ReadInt16())
        Dim AbsVal4 = EndianSwap(Fs.ReadInt16())
        Dim RelVal4 = EndianSwap(Fs.ReadInt16())

        Dim Data_Valid4 = Fs.ReadBoolean()

        Dim has850 As Boolean = False
        Dim has1300 As Boolean = False
        Dim has1310 As Boolean = False
        Dim has1490 As Boolean = False
        Dim has1550 As Boolean = False
        Dim has1625 As Boolean = False


        DataGridView1.SuspendLayout()
        DataGridView1.Rows.Clear()
        DataGridView1.Columns(6).Visible = False
        For i = 1 To 4
            Dim HeaderString As String = CStr(i)
            Select Case (i)
                Case 1
                    wave = Wavelength1
                    abval = CDbl(AbsVal1 / 100.0)
                    relval = CDbl(RelVal1 / 100.0)
                Case 2
                    wave = Wavelength2
                    abval = CDbl(AbsVal2 / 100.0)
                    relval = CDbl(RelVal2 / 100.0)
                Case 3
                    wave = Wavelength3
                    abval = CDbl(AbsVal3 / 100.0)
                    relval = CDbl(RelVal3 / 100.0)
                Case 4
                    wave = Wavelength4
                    abval = CDbl(AbsVal4 / 100.0)
                    relval = CDbl(RelVal4 / 100.0)
            End Select

            Dim waveString As String

            If (wave = 850) Then
                has850 = True
                waveString = "c850"

            ElseIf (wave = 1300) Then
                has1300 = True
                waveString = "c1300"
            ElseIf (wave = 1310) Then
                has1310 = True
                waveString = "c1310"
            ElseIf (wave = 1490) Then
                has1490 = True
                waveString = "c1490"
            ElseIf (wave = 1550) Then
                has1550 = True
                waveString = "c1550"
            ElseIf (wave = 1625) Then
                has1625 = True
                waveString = "c1625"
            Else
                Continue For
            End If

            ' A row is added only after the wavelength is accepted. It is added hidden while its
            ' cells are filled and made visible afterwards.
            DataGridView1.Rows.Add()
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Visible = False

            Dim rowString1 As String
            Dim rowString2 As String

            If (abval = -327.68) Or (abval = 327.68) Then
                rowString1 = "-----------------"
                rowString2 = "-----------------"
            Else
                If abval >= 0 Then
                    rowString1 = "+" & Format(abval, "00.00").ToString() + " dBm"
                Else
                    rowString1 = Format(abval, "00.00").ToString() + " dBm"
                End If

                ' When the relative field is the -327.68 marker, the relative cell shows the
                ' absolute reading itself, unformatted. For example, -3.2 becomes "-3.2 dB".
                If relval = -327.68 Then
                    If abval >= 0 Then
                        rowString2 = "+" & abval.ToString() + " dB"
                    Else
                        rowString2 = abval.ToString() + " dB"
                    End If
                Else
                    If abval - relval >= 0 Then
                        rowString2 = "+" & Format(abval - relval, "00.00").ToString() + " dB"
                    Else
                        rowString2 = Format(abval - relval, "00.00").ToString() + " dB"
                    End If
                End If


            End If

            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Visible = True
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).HeaderCell.Value = i.ToString()
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells.Item(waveString).Value = rowString1
            DataGridView1.Rows.Item(DataGridView1.Rows.Count - 1).Cells.Item(waveString).Tag = rowString2

        Next

        If has850 Then
            TSB_LTS_chk850.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk850.CheckState = CheckState.Unchecked
        End If

        If has1300 Then
            TSB_LTS_chk1300.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1300.CheckState = CheckState.Unchecked
        End If

        If has1310 Then
            TSB_LTS_chk1310.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1310.CheckState = CheckState.Unchecked
        End If

        If has1490 Then
            TSB_LTS_chk1490.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1490.CheckState = CheckState.Unchecked
        End If

        If has1550 Then
            TSB_LTS_chk1550.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1550.CheckState = CheckState.Unchecked
        End If


        If has1625 Then
            TSB_LTS_chk1625.CheckState = CheckState.Checked
        Else
            TSB_LTS_chk1625.CheckState = CheckState.Unchecked
        End If

        DataGridView1.ResumeLayout()
        Finally
            Fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Waits until 240000 bytes (10000 packets of 24 bytes) have been collected from the serial
    ''' port. It then decodes each packet into up to four wavelength records and writes them to a
    ''' new .lts text file in the configured directory.
    ''' </summary>
    Public Sub LTS_Download()
        Dim ByteIndex As Integer = 0
        Dim PacketData(9999)() As Byte

        Dim WaveLength As UInt16
        Dim AbsValue As Int16
        Dim RelValue As Int16


        Dim sPath As String = My.Settings.FileDirectory
        ' Name is month-day-year hour-minute with no zero padding, so a download at minute 5 gets
        ' "5", not "05". A second download in the same minute overwrites the first file.
        Dim SFilename As String = Now.Month.ToString() & "-" & Now.Day.ToString() & "-" & Now.Year.ToString() & " " & Now.Hour.ToString() & "-" & Now.Minute.ToString() & ".lts"
        Dim file As New System.IO.StreamWriter(sPath & "\" + SFilename)


        SerialPortData.Remove(0)
        SerialPortData.Remove(0)
        SerialPortData.Remove(0)

        ' GetNewBytes pulls more serial data each pass. The progress tooltip goes through Invoke
        ' so it runs on the form's thread; for example, a write index of 120000 shows 50%.
        Do Until SerialPortData.GetWriteIndex >= 240000
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), "LTS file download in progress... " & Convert.ToInt16((SerialPortData.WriteIndex / 240000) * 100).ToString() & "%", TSB_ConnectionStatus.Bounds.X - 180, TSB_ConnectionStatus.Bounds.Y + 30)

        Loop

        For i = 0 To 9999


            Dim HasData As Boolean = False


            ' Packets are read back to back from the start of the buffer, 24 bytes each, so packet
            ' i starts at byte 24*i.
            PacketData(i) = SerialPortData.Read(ByteIndex, 24)
            ByteIndex = ByteIndex + 24

            ' Each 6-byte set is big-endian: bytes 0-1 hold the wavelength, 2-3 the absolute value
            ' and 4-5 the relative value, in hundredths. For example, bytes FF 38 give &HFF38 =
            ' -200, written as -2.
            WaveLength = PacketData(i)(0)
            WaveLength <<= 8
            WaveLength = CUShort(WaveLength Or PacketData(i)(1))

            AbsValue = PacketData(i)(2)
            AbsValue <<= 8
            AbsValue = AbsValue Or PacketData(i)(3)

            RelValue = PacketData(i)(4)
            RelValue <<= 8
            RelValue = RelValue Or PacketData(i)(5)

            ' A zero wavelength marks an empty set, which is not written. Each written set becomes
            ' a <F{packet}.{set}> block with wavelength, absolute and relative on separate lines,
            ' followed by a blank line.
            If (WaveLength > 0) Then
                file.WriteLine("<F" + i.ToString() + ".1>")
                file.WriteLine(WaveLength.ToString())
                file.WriteLine((AbsValue / 100.0).ToString())
                file.WriteLine((RelValue / 100.0).ToString())
                file.WriteLine("</F" + i.ToString() + ".1>")
                file.WriteLine()
                HasData = True
            End If

            WaveLength = PacketData(i)(6)
            WaveLength <<= 8
            WaveLength = CUShort(WaveLength Or PacketData(i)(7))

            AbsValue = PacketData(i)(8)
            AbsValue <<= 8
            AbsValue = AbsValue Or PacketData(i)(9)

            RelValue = PacketData(i)(10)
            RelValue <<= 8
            RelValue = RelValue Or PacketData(i)(11)

            If (WaveLength > 0) Then
                file.WriteLine("<F" + i.ToString() + ".2>")
                file.WriteLine(WaveLength.ToString())
                file.WriteLine((AbsValue / 100.0).ToString())
                file.WriteLine((RelValue / 100.0).ToString())
                file.WriteLine("</F" + i.ToString() + ".2>")
                file.WriteLine()
                HasData = True
            End If

            WaveLength = PacketData(i)(12)
            WaveLength <<= 8
            WaveLength = CUShort(WaveLength Or PacketData(i)(13))

            AbsValue = PacketData(i)(14)
            AbsValue <<= 8
            AbsValue = AbsValue Or PacketData(i)(15)

            RelValue = PacketData(i)(16)
            RelValue <<= 8
            RelValue = RelValue Or PacketData(i)(17)

            If (WaveLength > 0) Then
                file.WriteLine("<F" + i.ToString() + ".3>")
                file.WriteLine(WaveLength.ToString())
                file.WriteLine((AbsValue / 100.0).ToString())
                file.WriteLine((RelValue / 100.0).ToString())
                file.WriteLine("</F" + i.ToString() + ".3>")
                file.WriteLine()
                HasData = True
            End If

            WaveLength = PacketData(i)(18)
            WaveLength <<= 8
            WaveLength = CUShort(WaveLength Or PacketData(i)(19))

            AbsValue = PacketData(i)(20)
            AbsValue <<= 8
            AbsValue = AbsValue Or PacketData(i)(21)

            RelValue = PacketData(i)(22)
            RelValue <<= 8
            RelValue = RelValue Or PacketData(i)(23)

            If (WaveLength > 0) Then
                file.WriteLine("<F" + i.ToString() + ".4>")
                file.WriteLine(WaveLength.ToString())
                file.WriteLine((AbsValue / 100.0).ToString())
                file.WriteLine((RelValue / 100.0).ToString())
                file.WriteLine("</F" + i.ToString() + ".4>")
                file.WriteLine()
                HasData = True
            End If

        Next

        file.Close()
        Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), "LTS file download complete!", TSB_ConnectionStatus.Bounds.X - 110, TSB_ConnectionStatus.Bounds.Y + 30)

    End Sub

    ''' <summary>
    ''' Scrolls the grid so that the row number typed into the jump box is at the top. Text that is
    ''' not a number turns the box red.
    ''' </summary>
    Public Sub LTS_JumpTo(ByVal sedner As Object, ByVal e As EventArgs) Handles TSB_LTS_JumpToTextBox.TextChanged

        Try
            Dim index As Integer = Convert.ToInt32(TSB_LTS_JumpToTextBox.Text)
            ' Returning when the grid is already at this row also ends the exchange with
            ' LTS_Scroll, which writes into this box.
            If (index = DataGridView1.FirstDisplayedScrollingRowIndex) Then
                Exit Sub
            End If

            TSB_LTS_JumpToTextBox.BackColor = Color.White
            ' An index outside the grid's rows throws here and is ignored, leaving the box white
            ' and the grid where it was.
            Try
                DataGridView1.FirstDisplayedScrollingRowIndex = index
            Catch

            End Try

        Catch
            TSB_LTS_JumpToTextBox.BackColor = Color.Red
        End Try


    End Sub

    ''' <summary>
    ''' Copies the grid's top row index into the jump box after scrolling. While the box holds text
    ''' that is not a number, the conversion throws and the box is left as it is.
    ''' </summary>
    Public Sub LTS_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles DataGridView1.Scroll

        Try
            Dim index As Object = Convert.ToInt32(TSB_LTS_JumpToTextBox.Text)
            If (index = DataGridView1.FirstDisplayedScrollingRowIndex) Then
                Exit Sub
            End If
            TSB_LTS_JumpToTextBox.Text = DataGridView1.FirstDisplayedScrollingRowIndex.ToString
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Columns 0 to 5 belong to 850, 1300, 1310, 1490, 1550 and 1625 nm in that order. Each handler
    ''' ties one column's visibility to its toolbar check state.
    ''' </summary>
    Public Sub LTS_chk850_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TSB_LTS_chk850.CheckStateChanged
        DataGridView1.Columns(0).Visible = TSB_LTS_chk850.Checked
    End Sub

    Public Sub LTS_chk1300_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TSB_LTS_chk1300.CheckStateChanged
        DataGridView1.Columns(1).Visible = TSB_LTS_chk1300.Checked
    End Sub

    Public Sub LTS_chk1310_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TSB_LTS_chk1310.CheckStateChanged
        DataGridView1.Columns(2).Visible = TSB_LTS_chk1310.Checked
    End Sub
    Public Sub LTS_chk1490_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TSB_LTS_chk1490.CheckStateChanged
        DataGridView1.Columns(3).Visible = TSB_LTS_chk1490.Checked
    End Sub
    Public Sub LTS_chk1550_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TSB_LTS_chk1550.CheckStateChanged
        DataGridView1.Columns(4).Visible = TSB_LTS_chk1550.Checked
    End Sub
    Public Sub LTS_chk1625_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TSB_LTS_chk1625.CheckStateChanged
        DataGridView1.Columns(5).Visible = TSB_LTS_chk1625.Checked
    End Sub

    ''' <summary>
    ''' The button text records the current view. Clicking while it reads "Absolute (dBm)" switches
    ''' to the relative view, and any other text switches back to the absolute view.
    ''' </summary>
    Public Sub LTS_ViewButton_Click(sender As Object, e As EventArgs) Handles TSB_LTS_ViewButton.Click
        If (TSB_LTS_ViewButton.Text = "Absolute (dBm)") Then
            TSB_LTS_ViewButton.Text = "Relative (dB)"

            LTS_SetView_dB()

        Else

            TSB_LTS_ViewButton.Text = "Absolute (dBm)"
            LTS_SetView_dBm()


        End If

    End Sub

    ''' <summary>
    ''' Previews the loaded LTS file if there is one; otherwise it previews every selected file in
    ''' the list, using each item's Name as the path. The print document is disposed once the modal
    ''' preview closes.
    ''' </summary>
    Public Sub LTS_PrintPreview()
        Dim Printobj As Class_Print_LTS_Trend = New Class_Print_LTS_Trend()

        'Try to see if a previously open file count be found
        If LTS_LoadedFile IsNot Nothing Then
            Printobj.printVars.fileCollection.Add(LTS_LoadedFile.LoadedFilePath)
        Else

            'Attempt to find a file in the list
            If ListView_FileList.SelectedItems.Count > 0 Then
                For Each Item As ListViewItem In ListView_FileList.SelectedItems
                    Printobj.printVars.fileCollection.Add(Item.Name)
                Next
            End If
        End If

        PrintPreviewDialog1.Document = Printobj.Document
        PrintPreviewDialog1.ShowDialog()
        Printobj.Document.Dispose()

    End Sub

    ''' <summary>
    ''' Collects files the same way as LTS_PrintPreview and prints only if the print dialog returns
    ''' OK. The dialog's printer settings are applied last, so they replace any settings passed in
    ''' through PrintSettings.
    ''' </summary>
    Private Sub LTS_Print(Optional ByVal DifferentSettings As Boolean = False, Optional ByVal PrintSettings As PrinterSettings = Nothing)

        Dim Printobj As Class_Print_LTS_Trend = New Class_Print_LTS_Trend()

        If DifferentSettings Then
            Printobj.Document.PrinterSettings = PrintSettings
        End If

        'Try to see if a previously open file count be found
        If LTS_LoadedFile IsNot Nothing Then
            Printobj.printVars.fileCollection.Add(LTS_LoadedFile.LoadedFilePath)
        Else

            'Attempt to find a file in the list
            If ListView_FileList.SelectedItems.Count > 0 Then
                For Each Item As ListViewItem In ListView_FileList.SelectedItems
                    Printobj.printVars.fileCollection.Add(Item.Name)
                Next
            End If
        End If

        If PrintDialog1.ShowDialog = DialogResult.OK Then
            Printobj.Document.PrinterSettings = PrintDialog1.PrinterSettings
            PrintDialog1.Document = Printobj.Document
            PrintDialog1.Document.Print()
        End If


    End Sub

    ''' <summary>
    ''' Writes one CSV row per measurement of each selected file, grouped by wavelength in the order
    ''' 850, 1300, 1310, 1490, 1550 and 1625 nm. Measurements at any other wavelength are not
    ''' written.
    ''' </summary>
    Private Sub LTS_ExportCSV()
        Dim listOfFiles As New List(Of String)

        ' The warning does not end the method; with nothing selected, the export still asks for a
        ' file name and writes only the header row.
        If ListView_FileList.SelectedItems.Count = 0 Then
            MessageBox.Show(My.Resources.str_No_file_selected___, My.Resources.str_Warning)
        End If


        For Each Item As ListViewItem In ListView_FileList.SelectedItems
            listOfFiles.Add(Item.Name)
        Next

        SaveFileDialog1.Filter = "CSV File|*.csv"
        SaveFileDialog1.InitialDirectory = My.Settings.FileDirectory
        If SaveFileDialog1.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If

        Dim OutputFileWriter As System.IO.StreamWriter = Nothing

        ' Any exception ends the export and shows its message.
        Try

            OutputFileWriter = My.Computer.FileSystem.OpenTextFileWriter(SaveFileDialog1.FileName, False)

            OutputFileWriter.WriteLine(My.Resources.str_Filename & "," & My.Resources.str_Test_Date & "," & My.Resources.str_Wavelength & ",Absolute(dBm),Relative(dB),Reference(dBm)")

            For Each filepath In listOfFiles
                Dim Filename As String = System.IO.Path.GetFileName(filepath)
                Dim TestDate As String = ""
                Dim Location As String = ""
                Dim absValue As String = ""
                Dim relValue As String = ""
                Dim appValue As String = ""
                Dim qrwvl As String = ""
                Dim LTSFile As LTS = New LTS(False)

                LTSFile.loadFile(filepath)
                TestDate = LTSFile.HeaderInfo.TestDate

                Dim wave As Integer

                For i = 0 To 5

                    If (i = 0) Then
                        wave = 850
                    End If

                    If (i = 1) Then
                        wave = 1300
                    End If
                    If (i = 2) Then
                        wave = 1310
                    End If
                    If (i = 3) Then
                        wave = 1490
                    End If
                    If (i = 4) Then
                        wave = 1550
                    End If

                    If (i = 5) Then
                        wave = 1625
                    End If

                    For Each row In LTSFile.measurements

                        If row.wavelength <> wave Then Continue For
                        absValue = row.value.ToString() & "dBm"
                        ' Relative values use three decimals, so 0.5 is written as "0.500dB".
                        relValue = row.relative.ToString("F3") & "dB"
                        appValue = row.reference.ToString() & "dBm"

                        OutputFileWriter.WriteLine(Filename & "," & TestDate & "," & wave.ToString() & "nm," & absValue & "," & relValue & "," & appValue)
                    Next

                Next

            Next

            OutputFileWriter.Close()



        Catch ex As Exception
            MessageBox.Show(ex.Message, My.Resources.str_Warning)
        Finally
            If OutputFileWriter IsNot Nothing Then OutputFileWriter.Close()
        End Try

    End Sub

    Sub CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged

    End Sub

    ''' <summary>
    ''' Rebuilds the main menu from scratch with a File menu and a Help menu. Firmware update and
    ''' resource-file loading appear under Help only while connected to one of the listed instrument
    ''' models.
    ''' </summary>
    Public Sub Scope_DrawMenuBar()
        MainMenu.Items.Clear()

        Menu_File.DropDownItems.Clear()
        Menu_File.DropDownItems.Add(Menu_File_Open)
        Menu_File.DropDownItems.Add(New ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_Print)
        Menu_File.DropDownItems.Add(Menu_File_PrintPreview)
        Menu_File.DropDownItems.Add(New ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_Exit)

        MainMenu.Items.Add(Menu_File)

        Menu_Help.DropDownItems.Clear()
        If Connection.Connected And (
             Connection.InstrumentModel = "FTE 7000-A (OTDR)" Or
             Connection.InstrumentModel = "OFT-3 v2 (OTDR)" Or
             Connection.InstrumentModel = "OTR-700 (OTDR)" Or
             Connection.InstrumentModel = "OVR Bobcat II (OTDR)" Or
                                     Connection.InstrumentModel = "FTE 7000-A" Or
                                     Connection.InstrumentModel = "OFT-3 v2" Or
                                     Connection.InstrumentModel = "OTR-700" Or
                                     Connection.InstrumentModel = "OVR Bobcat II" Or
                                     Connection.InstrumentModel = "FTE-8100 (OSA)" Or
                                     Connection.InstrumentModel = "FIS OSR-80 (OSA)" Or
                                     Connection.InstrumentModel = "OFT DWDM-2 (OSA)" Or
                                     Connection.InstrumentModel = "??? (8100 OSA)" Or
                                     Connection.InstrumentModel = "FTE-5100-A" Or
                                     Connection.InstrumentModel = "FTE 5000-A" Or
                                     Connection.InstrumentModel = "OV4") Then

            Menu_Help.DropDownItems.Add(Menu_Help_7000AFirmwareUpdate)
            Menu_Help.DropDownItems.Add(Menu_Help_LoadResourceFiles)
        End If


        Menu_Help.DropDownItems.Add(Menu_Help_Help)

        Menu_Help.DropDownItems.Add(Menu_Help_About)

        MainMenu.Items.Add(Menu_Help)

        Me.BackColor = Color.LightCyan

    End Sub

    ''' <summary>
    ''' Appends the open, print, preview and connection-status buttons to the toolbar without
    ''' clearing the items already there.
    ''' </summary>
    Public Sub Scope_DrawToolBar()


        MainToolStrip.Items.Add(TSB_Open)
        MainToolStrip.Items.Add(TSB_Print)
        MainToolStrip.Items.Add(TSB_PrintPreview)
        MainToolStrip.Items.Add(New ToolStripSeparator)
        MainToolStrip.Items.Add(TSB_ConnectionStatus)

    End Sub

    ''' <summary>
    ''' Shows path, creation time and size for the file whose path is stored in the clicked picture
    ''' box's Tag. The exact type test means senders of any other type, including subclasses of
    ''' PictureBox, are ignored.
    ''' </summary>
    Public Sub ScopeDynamicPictureBox_Click(ByVal sender As Object, ByVal e As EventArgs)

        If sender.GetType IsNot GetType(PictureBox) Then
            Exit Sub
        End If

        Dim tempPictureBox As PictureBox = CType(sender, Windows.Forms.PictureBox)
        Dim fi As FileInfo = New FileInfo(tempPictureBox.Tag.ToString())

        MessageBox.Show("Path: " & tempPictureBox.Tag.ToString() & vbCrLf & "Date: " & File.GetCreationTime(tempPictureBox.Tag.ToString()).ToString() & vbCrLf & "Size: " & fi.Length.ToString() & " bytes" & vbCrLf & _
                        vbCrLf & "To associate a scope image with an OTDR trace file please load a trace in the OTDR instrument tab and click the scope image box in the lower right hand corner." & vbCrLf & vbCrLf & _
                        "To download scope files from a connected instrument please select File>CopyPC on the instrument. The scope files will be saved to the directory of the file/folder selected in the file list.", "File Details", MessageBoxButtons.OK, MessageBoxIcon.Information)


    End Sub


End Class
