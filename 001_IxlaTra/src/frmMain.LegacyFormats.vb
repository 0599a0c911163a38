' Reads legacy two-character LTS measurement codes and a length-prefixed, checksummed data block
' from SerialPort1, parses tagged trace text into ZedGraph points, and provides ListView column
' comparers. LoadTraceFile depends on MyGetParam to pull each tagged value, on MyGetBSL for the
' back-scatter level and on MyGetKmPerPoint for point spacing, so LoadTrace.FileString must be
' filled before it is called. SaveOTDRCodeFromRAM pauses ConnectionManagerThread while it uses the
' port, so the two do not read SerialPort1 at the same time. The key-press handler keeps its
' progress in DebugPasswordCounter between keystrokes.
Imports System.Threading
Imports System.IO
Imports System.Drawing.Image
Imports System.Drawing.Text

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a one-measurement OldLTSFile from two characters read from the port. In the first
    ''' table the offset from "@" acts as bits: 4 sets AutoTest, 2 clears dBm and 1 clears Positive,
    ''' so "F" (offset 6) gives AutoTest true, dBm false and Positive true. In the second table "@"
    ''' to "E" pick the six wavelengths and "H" to "M" (offset 8 higher) pick the same six with
    ''' OverRange set.
    ''' </summary>
    Function DecodeStupidOldLTSFormatBytes() As OldLTSFile
        ' ch1 and ch2 hold one-character strings, so the Select Case branches compare against
        ' string literals.
        Dim ch1, ch2 As Object
        ch1 = ChrW(SerialPort1.ReadChar)
        DecodeStupidOldLTSFormatBytes = New OldLTSFile
        DecodeStupidOldLTSFormatBytes.Measurement(0) = New OldLTSFileMeasurement
        ' Valid starts true and is cleared only when a character matches no case.
        DecodeStupidOldLTSFormatBytes.Measurement(0).Valid = True
        Select Case ch1
            Case "@"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = True
            Case "A"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = False
            Case "B"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = True
            Case "C"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = False
            Case "D"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = True
            Case "E"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = False
            Case "F"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = True
            Case "G"
                DecodeStupidOldLTSFormatBytes.Measurement(0).AutoTest = True
                DecodeStupidOldLTSFormatBytes.Measurement(0).dBm = False
                DecodeStupidOldLTSFormatBytes.Measurement(0).Positive = False
            Case Else
                DecodeStupidOldLTSFormatBytes.Measurement(0).Valid = False
                ' An unknown first character returns at once with Valid false, and the second
                ' character is not read from the port.
                Exit Function
        End Select
        ch2 = ChrW(SerialPort1.ReadChar)
        Select Case ch2
            Case "@"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 850
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = False
            Case "A"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1300
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = False
            Case "B"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1310
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = False
            Case "C"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1490
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = False
            Case "D"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1550
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = False
            Case "E"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1625
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = False
            Case "H"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 850
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = True
            Case "I"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1300
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = True
            Case "J"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1310
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = True
            Case "K"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1490
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = True
            Case "L"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1550
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = True
            Case "M"
                DecodeStupidOldLTSFormatBytes.Measurement(0).Wavelength = 1625
                DecodeStupidOldLTSFormatBytes.Measurement(0).OverRange = True
            ' An unknown second character clears Valid, but the flags set from the first character
            ' are kept in the returned object.
            Case Else
                DecodeStupidOldLTSFormatBytes.Measurement(0).Valid = False
        End Select
        Return DecodeStupidOldLTSFormatBytes
    End Function

    ''' <summary>
    ''' Requests a data block from the device, checks its 16-bit word sum and saves it as
    ''' c:\code.bin. The reply is four big-endian length bytes followed by that many payload bytes,
    ''' and the last two payload bytes hold the expected sum.
    ''' </summary>
    Sub SaveOTDRCodeFromRAM()
        Dim oklength As Byte
        Dim length As UInteger
        Dim buffer() As Byte
        Dim CRC As UShort
        Dim CalcCRC32 As UInteger

        ' The Finally block resumes this thread on every exit path, including the early Exit Sub
        ' when the port is closed.
        ConnectionManagerThread.Suspend()
        Try

        If SerialPort1.IsOpen = False Then
            Exit Sub
        End If
        ' Handshake loop: sends the &HF3 command every 250 ms until the first reply byte is &H4B.
        ' Any other byte empties the buffer so the next attempt starts clean.
        Do

            System.Threading.Thread.Sleep(250)
            SerialPort1.Write(New Byte() {&HF3}, 0, 1)
            ' Spins without a delay or timeout until at least one byte has arrived.
            Do
                If SerialPort1.BytesToRead > 0 Then Exit Do
            Loop
            oklength = SerialPort1.ReadByte
            If oklength = &H4B Then Exit Do
            SerialPort1.DiscardInBuffer() ' Mono's ReadExisting waits for a byte when none has come
        Loop
        System.Threading.Thread.Sleep(250)
        ' Drops anything left over from the handshake before the length header is read.
        SerialPort1.DiscardInBuffer()
        Do While SerialPort1.BytesToRead < 4
            ' DoEvents keeps the form responsive while the header and, later, the payload arrive.
            My.Application.DoEvents()
        Loop
        ' Assembles the length most significant byte first, so the bytes 00 00 01 04 give 260.
        length = SerialPort1.ReadByte
        length <<= 8
        length = length Or SerialPort1.ReadByte
        length <<= 8
        length = length Or SerialPort1.ReadByte
        length <<= 8
        length = length Or SerialPort1.ReadByte
        ' The buffer holds exactly length bytes, and the checksum is stored in its last two.
        ReDim buffer(length - 1)
        Do While SerialPort1.BytesToRead < length
            My.Application.DoEvents()
        Loop
        SerialPort1.Read(buffer, 0, length)
        CRC = buffer(length - 2)
        CRC <<= 8
        CRC = CRC Or buffer(length - 1)
        CalcCRC32 = 0
        Dim ctr As Integer
        ' Adds each big-endian 16-bit word from offset 0 up to length-3 and keeps the running
        ' total below 65536. The loop exits only when ctr equals length-2, so length must be even
        ' and at least 4.
        Do
            Dim WordCalc As UShort
            WordCalc = buffer(ctr)
            WordCalc <<= 8
            WordCalc = WordCalc Or buffer(ctr + 1)
            CalcCRC32 += WordCalc
            CalcCRC32 = CalcCRC32 Mod 65536
            ctr += 2
            If ctr = length - 2 Then Exit Do
        Loop
        If CalcCRC32 = CRC Then
            ' On a match the file is written, and its path is placed on the clipboard as a
            ' FileDrop so it can be pasted as a file.
            System.IO.File.WriteAllBytes("c:\code.bin", buffer)
            MessageBox.Show("Success. File copied to clipboard.", "Success", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim AddToClipboard As String() = {"c:\code.bin"}
            Dim DataToClipboard As System.Windows.Forms.DataObject = _
                                            New DataObject(DataFormats.FileDrop, AddToClipboard)
            Clipboard.SetDataObject(DataToClipboard, True)
        Else
            MessageBox.Show("CRC check failed. Try again.", "Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Finally
            ConnectionManagerThread.Resume()
        End Try
    End Sub

    ''' <summary>
    ''' Opens frmDebug after the keys d, b and g are typed in that order. Any other key, including a
    ''' repeated correct one, resets the counter, so typing "ddbg" does not open it.
    ''' </summary>
    Private Sub frmMain_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If CStr(e.KeyChar) = "d" And DebugPasswordCounter = 0 Then
            DebugPasswordCounter = 1
        ElseIf CStr(e.KeyChar) = "b" And DebugPasswordCounter = 1 Then
            DebugPasswordCounter = 2
        ElseIf CStr(e.KeyChar) = "g" And DebugPasswordCounter = 2 Then
            frmDebug.Show()
            DebugPasswordCounter = 0
        Else
            DebugPasswordCounter = 0
        End If
    End Sub
    ''' <summary>
    ''' Returns the back-scatter level as a string, chosen first by pulse-width group and then by
    ''' wavelength. A known pulse width with an unlisted wavelength falls out of the If chain and
    ''' returns Nothing, while an unknown pulse width returns "0". For 1550 the four groups give 69,
    ''' 62, 52 and 42.
    ''' </summary>
    Function MyGetBSL(ByVal Wavelength As String, ByVal PulseWidth As String) As String
        'FVS200 Back Scatter Level by pulse width and wavelength
        If PulseWidth = "Short" Or PulseWidth = "5ns" Or PulseWidth = "10ns" Or PulseWidth = "30ns" Then
            ' Wavelength is a String compared with numbers, so each test converts it to a number
            ' first.
            If Wavelength = 850 Then Return "55"
            If Wavelength = 1300 Then Return "63"
            If Wavelength = 1310 Then Return "64"
            If Wavelength = 1490 Then Return "68"
            If Wavelength = 1550 Then Return "69"
            If Wavelength = 1625 Then Return "70"
            If Wavelength = 1471 Then Return "68"
            If Wavelength = 1491 Then Return "68"
            If Wavelength = 1511 Then Return "68"
            If Wavelength = 1531 Then Return "69"
            If Wavelength = 1551 Then Return "69"
            If Wavelength = 1571 Then Return "69"
            If Wavelength = 1591 Then Return "70"
            If Wavelength = 1611 Then Return "70"
        ElseIf PulseWidth = "Medium" Or PulseWidth = "100ns" Or PulseWidth = "300ns" Then
            If Wavelength = 850 Then Return "48"
            If Wavelength = 1300 Then Return "56"
            If Wavelength = 1310 Then Return "57"
            If Wavelength = 1490 Then Return "61"
            If Wavelength = 1550 Then Return "62"
            If Wavelength = 1625 Then Return "63"
            If Wavelength = 1471 Then Return "61"
            If Wavelength = 1491 Then Return "61"
            If Wavelength = 1511 Then Return "61"
            If Wavelength = 1531 Then Return "62"
            If Wavelength = 1551 Then Return "62"
            If Wavelength = 1571 Then Return "62"
            If Wavelength = 1591 Then Return "63"
            If Wavelength = 1611 Then Return "63"
        ElseIf PulseWidth = "Long" Or PulseWidth = "1000ns" Or PulseWidth = "3000ns" Then
            If Wavelength = 850 Then Return "38"
            If Wavelength = 1300 Then Return "46"
            If Wavelength = 1310 Then Return "47"
            If Wavelength = 1490 Then Return "51"
            If Wavelength = 1550 Then Return "52"
            If Wavelength = 1625 Then Return "53"
            If Wavelength = 1471 Then Return "51"
            If Wavelength = 1491 Then Return "51"
            If Wavelength = 1511 Then Return "51"
            If Wavelength = 1531 Then Return "52"
            If Wavelength = 1551 Then Return "52"
            If Wavelength = 1571 Then Return "52"
            If Wavelength = 1591 Then Return "53"
            If Wavelength = 1611 Then Return "53"
        ElseIf PulseWidth = "Extended" Or PulseWidth = "10000ns" Or PulseWidth = "20000ns" Then
            If Wavelength = 850 Then Return "28"
            If Wavelength = 1300 Then Return "36"
            If Wavelength = 1310 Then Return "37"
            If Wavelength = 1490 Then Return "41"
            If Wavelength = 1550 Then Return "42"
            If Wavelength = 1625 Then Return "43"
            If Wavelength = 1471 Then Return "41"
            If Wavelength = 1491 Then Return "41"
            If Wavelength = 1511 Then Return "41"
            If Wavelength = 1531 Then Return "42"
            If Wavelength = 1551 Then Return "42"
            If Wavelength = 1571 Then Return "42"
            If Wavelength = 1591 Then Return "43"
            If Wavelength = 1611 Then Return "43"
        Else
            Return "0"
        End If
    End Function
    ''' <summary>
    ''' Gives distance per data point in km. A Range of "Short" picks the finer step, and any other
    ''' Range gives a step four times larger. An unknown pulse width reaches End Function and
    ''' returns 0.
    ''' </summary>
    Function MyGetKmPerPoint(ByVal PulseWidth As String, ByVal Range As String) As Single
        Select Case PulseWidth
            Case "Short"
                If Range = "Short" Then Return 0.00025
                Return 0.001
            Case "Medium"
                If Range = "Short" Then Return 0.001
                Return 0.004
            Case "Long"
                If Range = "Short" Then Return 0.004
                Return 0.016
            Case "Extended"
                If Range = "Short" Then Return 0.016
                Return 0.064
        End Select
    End Function
    ''' <summary>
    ''' Returns the text between StartKey and EndKey, skipping two characters after the start key
    ''' and two before the end key. For "[IOR]" + 2 chars + "1468" + 2 chars + "[/IOR]", SPos is
    ''' 0+5+2=7, EPos is 13-2=11, and the result is the four characters "1468".
    ''' </summary>
    Function MyGetParam(ByVal text As String, ByVal StartKey As String, ByVal EndKey As String) As String
        Dim SPos, EPos As Integer
        SPos = text.IndexOf(StartKey) + StartKey.Length + 2
        EPos = text.IndexOf(EndKey) - 2
        ' IndexOf returns -1 for a missing key, and subtracting 2 gives -3.
        If EPos = -3 Then Return "" ' End key not found
        If EPos - SPos < 0 Then Return "" ' No text between the start and end keys
        Return text.Substring(SPos, EPos - SPos)
    End Function
    ''' <summary>
    ''' Fills a TraceFile from its FileString: it reads the settings tags, derives the scan-mode
    ''' text, back-scatter level and point spacing, then converts the trace lines into
    ''' distance/level points.
    ''' </summary>
    Sub LoadTraceFile(ByVal LoadTrace As TraceFile)
        Dim datapoints() As String = {""}
        Dim MyParam As String
        Dim MyParams() As String
        Dim AverageModeRAW As Double
        LoadTrace.ASeries = False
        MyParam = MyGetParam(LoadTrace.FileString, "[TraceData]", "[/TraceData]")
        ' Splits the trace block on carriage returns, so each element is one sample line.
        MyParams = MyParam.Split(CChar(vbCr))
        LoadTrace.ZeroOffset = MyGetParam(LoadTrace.FileString, "[ZeroOffset]", "[/ZeroOffset]")
        Try
            LoadTrace.TimeStamp = Date.Parse(MyGetParam(LoadTrace.FileString, "[TimeStamp]", "[/TimeStamp]"))
        Catch ex As Exception

            ' A missing or unparsable time stamp falls back to the current time rather than
            ' stopping the load.
            LoadTrace.TimeStamp = Now
        End Try
        ' IOR is stored times 1000 in the file, so 1468 becomes 1.468.
        LoadTrace.IOR = MyGetParam(LoadTrace.FileString, "[IOR]", "[/IOR]") / 1000
        LoadTrace.Wavelength = MyGetParam(LoadTrace.FileString, "[Wavelength]", "[/Wavelength]")
        LoadTrace.PulseWidth = MyGetParam(LoadTrace.FileString, "[PulseWidth]", "[/PulseWidth]")
        LoadTrace.Range = MyGetParam(LoadTrace.FileString, "[Range]", "[/Range]")
        LoadTrace.CurrentAverage = MyGetParam(LoadTrace.FileString, "[CurrentAverage]", "[/CurrentAverage]")
        LoadTrace.AverageMode = MyGetParam(LoadTrace.FileString, "[Averages]", "[/Averages]")
        ' Gives percent complete. For example, 1024 of 2048 averages gives 50, shown as "Short
        ' (50%)".
        AverageModeRAW = CDbl(LoadTrace.CurrentAverage) / CDbl(LoadTrace.AverageMode) * 100
        If CDbl(LoadTrace.AverageMode) = 64 Then
            LoadTrace.ScanMode = "Real Time"
        ElseIf CDbl(LoadTrace.AverageMode) = 2048 Then
            If CDbl(LoadTrace.CurrentAverage) = 2048 Then
                LoadTrace.ScanMode = "Short (Done)"
            Else
                LoadTrace.ScanMode = "Short (" & FormatNumber(AverageModeRAW.ToString, 0) & "%)"
            End If
        Else
            If CDbl(LoadTrace.CurrentAverage) = 65280 Then
                LoadTrace.ScanMode = "Long (Done)"
            Else
                LoadTrace.ScanMode = "Long (" & FormatNumber(AverageModeRAW.ToString, 0) & "%)"
            End If
        End If
        LoadTrace.BackScatter = MyGetBSL(LoadTrace.Wavelength, LoadTrace.PulseWidth)
        ' A pulse width outside these four names leaves dBPerKmSpace unchanged.
        Select Case LoadTrace.PulseWidth
            Case "Short"
                LoadTrace.dBPerKmSpace = 126
            Case "Medium"
                LoadTrace.dBPerKmSpace = 32
            Case "Long"
                LoadTrace.dBPerKmSpace = 6
            Case "Extended"
                LoadTrace.dBPerKmSpace = 6
        End Select
        Dim KmPerPoint As Single
        KmPerPoint = MyGetKmPerPoint(LoadTrace.PulseWidth, LoadTrace.Range)
        ' Converts the km step into the user's display unit, for example 0.001 km becomes about
        ' 0.00328 kilofeet.
        If My.Settings.Units = UoM.Unit.KILOFEET Then
            KmPerPoint *= 3.28084F
        ElseIf My.Settings.Units = UoM.Unit.MILES Then
            KmPerPoint *= 0.6213712F
        End If
        Dim MyList As New ZedGraph.PointPairList
        Dim MyListA As New ZedGraph.PointPairList
        Dim ctr1 As Integer = 0
        Dim ctr2 As Integer = 0


        ' The first ZeroOffset lines are skipped, and ctr1 counts only the kept lines, so the
        ' first kept sample sits at distance 0.
        For Each item As String In MyParams
            If ctr2 < LoadTrace.ZeroOffset Then
                ctr2 += 1
            Else
                Try
                    ' Distance is index times step, scaled by 1.499 over IOR. Level is the stored
                    ' value divided by 1000. With a 0.00025 km step and IOR 1.499, sample 100
                    ' lands at 0.025 km.
                    MyList.Add((ctr1) * KmPerPoint * (1.499 / LoadTrace.IOR), item / 1000)
                Catch ex As Exception
                    ' A line that does not convert to a number repeats the previous point, so the
                    ' index still advances and later samples keep their distances.
                    If MyList.Count > 0 Then MyList.Add(MyList(MyList.Count - 1).X, MyList(MyList.Count - 1).Y)
                End Try
                ctr1 += 1
            End If
        Next
        LoadTrace.TraceData = MyList
    End Sub

    ''' <summary>
    ''' Sorts ListView rows by the text of one column, with a string comparison.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        Private column As Integer

        Private order As SortOrder

        Public Sub New()
            column = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(_column As Integer, ByVal order As SortOrder)
            Me.column = _column
            Me.order = order
        End Sub

        ''' <summary>
        ''' A row with only one subitem has no column text to compare. When x has one subitem the
        ''' result is 0, and when only y has one the result is 1.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim itemX As ListViewItem = CType(x, ListViewItem)
            Dim itemY As ListViewItem = CType(y, ListViewItem)
            If itemX.SubItems.Count = 1 Then
                Return 0
            ElseIf itemY.SubItems.Count = 1 Then
                Return 1
            Else
                Dim returnVal As Object = String.Compare(itemX.SubItems(column).Text, itemY.SubItems(column).Text)
                ' The sign is flipped when order is Ascending.
                If order = SortOrder.Ascending Then returnVal *= -1
                Return CInt(returnVal)
            End If
        End Function

    End Class

    ''' <summary>
    ''' Sorts ListView rows by a column holding slash-separated dates: the third part is compared
    ''' first as the year, then the first part, then the second.
    ''' </summary>
    Public Class ListViewItemComparer_Date
        Implements IComparer

        Private column As Integer

        Private order As SortOrder

        Public Sub New()
            column = 0
            order = SortOrder.Ascending
        End Sub

        Public Sub New(_column As Integer, ByVal _order As SortOrder)
            column = _column
            order = _order
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim itemX As ListViewItem = CType(x, ListViewItem)
            Dim itemY As ListViewItem = CType(y, ListViewItem)
            If itemX.SubItems.Count = 1 Then
                Return 0
            ElseIf itemY.SubItems.Count = 1 Then
                Return 1
            Else
                Dim partsX() As String = itemX.SubItems(column).Text.Split("/"c)
                Dim partsY() As String = itemY.SubItems(column).Text.Split("/"c)
                Dim firstX, firstY, secondX, secondY, yearX, yearY, result As Integer
                Try
                    ' A part that is not numeric leaves its value at 0. A text with fewer than
                    ' three parts throws on indexing and is treated as equal.
                    Integer.TryParse(partsX(0), firstX)
                    Integer.TryParse(partsY(0), firstY)
                    Integer.TryParse(partsX(1), secondX)
                    Integer.TryParse(partsY(1), secondY)
                    Integer.TryParse(partsX(2), yearX)
                    Integer.TryParse(partsY(2), yearY)
                Catch ex As Exception
                    Return 0
                End Try
                ' For example, "03/15/2021" against "12/01/2020" gives 1 on the year alone, before
                ' any sign flip.
                If yearX > yearY Then
                    result = 1
                ElseIf yearX < yearY Then
                    result = -1
                ElseIf firstX > firstY Then
                    result = 1
                ElseIf firstX < firstY Then
                    result = -1
                ElseIf secondX > secondY Then
                    result = 1
                ElseIf secondX < secondY Then
                    result = -1
                Else
                    result = 0
                End If
                ' As in the text comparer, Ascending negates the result.
                If order = SortOrder.Ascending Then result *= -1
                Return result
            End If
        End Function

    End Class

    Partial Public Class ListViewItemComparer_Numeric
        Implements IComparer

        Private column As Integer

        Private order As SortOrder

        ''' <summary>
        ''' The default constructor picks column 0 and SortOrder.Ascending, matching the other
        ''' comparers.
        ''' </summary>
        Public Sub New()
            column = 0
            order = SortOrder.Ascending
        End Sub

        ''' <summary>
        ''' Stores the column to compare and the requested sort order.
        ''' </summary>
        Public Sub New(_column As Integer, ByVal _order As SortOrder)
            column = _column
            order = _order
        End Sub

    End Class

End Class
