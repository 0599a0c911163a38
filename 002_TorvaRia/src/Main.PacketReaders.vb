Imports System.IO
Imports System.IO.Ports
Imports ZedGraph
Imports System.Text

Partial Public Class Main
    Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Both dialogs must be confirmed before any state changes; cancelling either one leaves
  ''' FullAutoMode and the command queue as they were.
  ''' </summary>
  Private Sub AutoSaveFilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoSaveFilesToolStripMenuItem.Click
    FolderBrowserDialog1.Description = "Please select a directory to save traces to."
    Dim Result As DialogResult = FolderBrowserDialog1.ShowDialog()

    If Result = DialogResult.Cancel Then
      Exit Sub
    Else
      ' The dialog can return OK with a path that no longer exists, so it is checked again here.
      If Not Directory.Exists(FolderBrowserDialog1.SelectedPath) Then
        MessageBox.Show("Selected directory is not valid.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Exit Sub
      End If
    End If

    '' DIRECTORY IS VALID SO GIVE USER LAST CHANCE TO CONNECT ONLY THE TRUSTED CABLES
    Result = MessageBox.Show("Please make sure that ~1km (short) fibers that have been cleaned and tested are connected to both the SM and MM ports BEFORE clicking OK to continue." & _
                             vbNewLine & vbNewLine & _
                             "If you have not tested the connections please select cancel and do so before trying again.", _
                             "Attention!", _
                             MessageBoxButtons.OKCancel, _
                             MessageBoxIcon.Exclamation)

    ' Cancel here also returns before FullAutoMode or any command is set, so nothing is queued.
    If Result = DialogResult.Cancel Then
      Exit Sub
    End If

    '' START THE SEQUENCE
    FullAutoMode = 6

    ' Code 106 has the same value as Commands.ReadEvents.
    NextCommand = New Command(106, 1)

    ''  setup pulse width commands
    CommandSequence(0) = New Command(108, 5)
    CommandSequence(1) = New Command(115, 0)
    CommandSequence(2) = New Command(107, 1310)
    CommandSequence(3) = New Command(109, 800)
    CommandSequence(4) = New Command(101)

  End Sub

  ''' <summary>
  ''' The image is always written as JPEG, whatever extension Path carries.
  ''' </summary>
  Public Sub SaveScreenshot(ByVal Path As String)
    Using bm As New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppArgb)
      Using gr As Graphics = Graphics.FromImage(bm)
        ' This copies whatever is on screen at the form's bounds, so any window covering the form ends
        ' up in the image.
        gr.CopyFromScreen(Left, Top, 0, 0, Size, CopyPixelOperation.SourceCopy)
      End Using
      bm.Save(Path, Imaging.ImageFormat.Jpeg)
    End Using
  End Sub

#Region " TYPES "
  ''' <summary>
  ''' A command code with eleven argument slots (indices 0 to 10); slots a constructor does not set
  ''' stay 0.
  ''' </summary>
  Public Class Command
    Public CommandCode As UInteger
    Public CommandArgs(10) As Integer

    Public Sub New(ByVal Code As UInteger)
      CommandCode = Code
    End Sub

    Public Sub New(ByVal Code As UInteger, ByVal Arg1 As Integer)
      CommandCode = Code
      CommandArgs(0) = Arg1
    End Sub

    Public Sub New(ByVal Code As UInteger, ByVal Arg1 As Integer, ByVal Arg2 As Integer)
      CommandCode = Code
      CommandArgs(0) = Arg1
      CommandArgs(1) = Arg2
    End Sub

    Public Sub New(ByVal Code As UInteger, ByVal Arg1 As Integer, ByVal Arg2 As Integer, ByVal Arg3 As Integer)
      CommandCode = Code
      CommandArgs(0) = Arg1
      CommandArgs(1) = Arg2
      CommandArgs(2) = Arg3
    End Sub
  End Class

  Public Enum Commands As Integer
    WriteStatus = 1
    ReadID = 5
    ReadFullUpdate = 100
    ReadGraphUpdate = 103
    ReadMeasurements = 104
    ReadParameters = 105
    ReadEvents = 106
  End Enum

  Public Structure CursorStruct
    Public Index As Integer
    Public Distance As Double
    Public DistanceString As String
    Public Coordinate As Integer
  End Structure

  Public Structure EventStruct
    Public Index As UInteger
    Public Pass As Boolean
    Public Distance As String
    Public Splice As String
    Public TwoPoint As String
    Public dBPerKm As String
    Public [Type] As String
    Public TypeID As UShort
  End Structure

  Public Structure InstrumentStruct
    Public Measurements As MeasurementStruct
    Public CursorA As CursorStruct
    Public CursorB As CursorStruct
    Public ActiveCursor As Integer
    Public Zoom As Integer
    Public TraceData() As Byte
    Public MapData() As Byte
    Public DualTraceData() As Byte
    Public DualmapData() As Byte
    Public DualTraceEnabled As Boolean
    Public Events() As EventStruct
    Public Scanning As Boolean
    Public PulseWidth As Integer
    Public Range As Integer
    Public Averages As Integer
    Public TotalAverages As Integer
    Public Wavelength As Integer
    Public IOR As Double
    Public MapWindowRect As Rect
    Public LTSMeasurement As Short
    Public LTSSourceWL As Integer
    Public LTSPMWL As Integer
    Public LTSMod As Integer
    Public HighRes As Boolean
    Public LossMode As LossMode
    Public DBPerDivision As Double
  End Structure

  Public Structure LSALineStruct
    Public Left As Point
    Public Right As Point
  End Structure

  Public Enum LossMode As Integer
    Disabled = 0
    Average = 1
    LSA = 2
  End Enum

  Public Structure MeasurementStruct
    Public ALoss As Double
    Public BLoss As Double
    Public ALossString As String
    Public BLossString As String
    Public Attenuation As Double
    Public AttenuationString As String
    Public TwoPoint As Double
    Public TwoPointLossString As String
    Public TwoPointDistanceString As String
    Public LSALine() As LSALineStruct
    Public DistanceMode As Integer
    Public LossMeasurementMode As Integer
  End Structure

  ''' <summary>
  ''' Holds four edges, not a width and height; width is Right minus Left.
  ''' </summary>
  Public Structure Rect
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
  End Structure

  ''' <summary>
  ''' Payload length in bytes of each packet the instrument pushes, after its code byte.
  ''' </summary>
  Public Structure PacketLengthStruct
    Public ID As Integer
    Public FullUpdate As Integer
    Public GraphUpdate As Integer
    Public Measurements As Integer
    Public Parameters As Integer
    Public Events As Integer
  End Structure
#End Region

#Region " DELEGATES "
  Delegate Sub UpdateFWVersionLabel_Delegate()
  Delegate Sub UpdateMeasurements_Delegate()
  Delegate Sub UpdateParameters_Delegate()

  Delegate Sub UpdateProgressBar_Delegate()
  Delegate Sub UpdateZeroOffset_Delegate()
  Delegate Sub UpdateAvgIntOffset_Delegate()
  Delegate Sub DisableProgressBar_Delegate()
  Delegate Sub ResetEnableProgressBar_Delegate()

  Delegate Sub UpdateGraph_Delegate()
  Delegate Sub UpdateLTSMeasurement_Delegate()

  Delegate Sub UpdateEvents_Delegate()
  Delegate Sub EnableSiren_Delegate()
  Delegate Sub DisableSiren_Delegate()


  Delegate Sub SwitchProgressBar_Delegate()

#End Region

#Region " PACKET READERS "
  ' Every packet is its code byte followed by a payload of PacketLength bytes, big-endian, with no
  ' header or checksum. Signed values travel with 8000h added, as command 113 sends them; losses are
  ' in thousandths of a dB and distances in millimetres.

  ''' <summary>
  ''' Waits until the whole payload is buffered, then takes it in one Read. A pty reports at most
  ''' 4095 bytes waiting, so no payload is longer than that.
  ''' </summary>
  Private Function ReadPacket(ByVal length As Integer) As Packet
    Dim p As New Packet(length)
    While (SerialPort1.BytesToRead < length)
      Sleep(1)
    End While
    SerialPort1.Read(p.data, 0, length)
    Return p
  End Function

  ''' <summary>
  ''' Runs a screen update on the UI thread and waits for it, as Invoke does, but stops waiting once
  ''' a close is requested: FormClosing then busy-waits for this thread and runs no update.
  ''' </summary>
  Private Sub ShowOnScreen(ByVal update As [Delegate])
    If COMThreadRequestClose Or COMThreadClose2 Then Exit Sub
    Dim result As IAsyncResult = BeginInvoke(update)
    While Not result.IsCompleted
      If COMThreadRequestClose Then Exit Sub
      Sleep(1)
    End While
  End Sub

  ' ID: version (10 chars), four laser wavelengths (U16 nm, 0 = none), SW version (12 chars).
  Private Sub ReadID()
    Dim p As Packet = ReadPacket(PacketLength.ID)
    Dim index As Integer

    Version = p.ReadString(10)
    For index = 0 To 3
      Wavelength(index) = p.ReadU16()
    Next
    Dim sw As String = p.ReadString(12)
    Array.Clear(SWVer, 0, SWVer.Length)
    sw.CopyTo(0, SWVer, 0, Math.Min(sw.Length, SWVer.Length))
    ShowOnScreen(New UpdateFWVersionLabel_Delegate(AddressOf UpdateFWVersionLabel))
  End Sub

  ' Full update: parameters, measurements, graph and events in that order, then the averaged
  ' interlace offset (U16 signed) and the interlace count (U16).
  Private Sub ReadFullUpdate()
    Dim p As Packet = ReadPacket(PacketLength.FullUpdate)

    ParseParameters(p)
    ParseMeasurements(p)
    ParseGraph(p)
    ParseEvents(p)
    InterlaceOffset = CInt(p.ReadU16()) - &H8000
    Interlace = p.ReadU16()
    ShowOnScreen(New UpdateParameters_Delegate(AddressOf UpdateParameters))
    ShowOnScreen(New UpdateMeasurements_Delegate(AddressOf UpdateMeasurements))
    ShowOnScreen(New UpdateGraph_Delegate(AddressOf UpdateGraph))
    UpdateEventsAndSiren()
    ShowOnScreen(New UpdateAvgIntOffset_Delegate(AddressOf UpdateAvgIntOffset))
  End Sub

  Private Sub ReadGraphUpdate()
    Dim p As Packet = ReadPacket(PacketLength.GraphUpdate)

    ParseGraph(p)
    ShowOnScreen(New UpdateGraph_Delegate(AddressOf UpdateGraph))
  End Sub

  Private Sub ReadMeasurements()
    Dim p As Packet = ReadPacket(PacketLength.Measurements)

    ParseMeasurements(p)
    ShowOnScreen(New UpdateMeasurements_Delegate(AddressOf UpdateMeasurements))
  End Sub

  Private Sub ReadParameters()
    Dim p As Packet = ReadPacket(PacketLength.Parameters)

    ParseParameters(p)
    ShowOnScreen(New UpdateParameters_Delegate(AddressOf UpdateParameters))
  End Sub

  Private Sub ReadEvents()
    Dim p As Packet = ReadPacket(PacketLength.Events)

    ParseEvents(p)
    UpdateEventsAndSiren()
  End Sub

  ' A failed event raises the siren; a table without one clears it.
  Private Sub UpdateEventsAndSiren()
    Dim index As Integer
    Dim failed As Boolean = False

    For index = 0 To OTDR.Events.Length - 1
      If OTDR.Events(index).Pass = False Then failed = True
    Next
    ShowOnScreen(New UpdateEvents_Delegate(AddressOf UpdateEvents))
    If failed Then
      ShowOnScreen(New EnableSiren_Delegate(AddressOf EnableSiren))
    Else
      ShowOnScreen(New DisableSiren_Delegate(AddressOf DisableSiren))
    End If
  End Sub

  ' Parameters: range (U16 km, 0 = 500 m, 255 = 256 km), pulse (U16 ns), wavelength (U16 nm),
  ' IOR (U32, 1/100000), averages done and total (U16 each, total 0 = real time), high
  ' resolution, loss mode and scanning (a byte each), dB per division (U16, 1/10 dB).
  Private Sub ParseParameters(ByVal p As Packet)
    OTDR.Range = p.ReadU16()
    OTDR.PulseWidth = p.ReadU16()
    OTDR.Wavelength = p.ReadU16()
    OTDR.IOR = p.ReadU32() / 100000.0
    OTDR.Averages = p.ReadU16()
    OTDR.TotalAverages = p.ReadU16()
    OTDR.HighRes = (p.ReadByte() <> 0)
    OTDR.LossMode = p.ReadByte()
    OTDR.Scanning = (p.ReadByte() <> 0)
    OTDR.DBPerDivision = p.ReadU16() / 10.0
  End Sub

  ' Measurements: cursor A then B (U16 trace index, U32 distance in mm), active cursor (byte, 0 =
  ' A), A loss, B loss, attenuation (dB/km) and 2-point loss (U16 signed each), distance mode and
  ' loss measurement mode (a byte each).
  Private Sub ParseMeasurements(ByVal p As Packet)
    OTDR.CursorA.Index = p.ReadU16()
    OTDR.CursorA.Distance = p.ReadU32() / 1000000.0
    OTDR.CursorA.DistanceString = OTDR.CursorA.Distance.ToString("0.0000") & " Km"
    OTDR.CursorB.Index = p.ReadU16()
    OTDR.CursorB.Distance = p.ReadU32() / 1000000.0
    OTDR.CursorB.DistanceString = OTDR.CursorB.Distance.ToString("0.0000") & " Km"
    OTDR.ActiveCursor = p.ReadByte()
    With OTDR.Measurements
      .ALoss = (CInt(p.ReadU16()) - &H8000) / 1000.0
      .BLoss = (CInt(p.ReadU16()) - &H8000) / 1000.0
      .Attenuation = (CInt(p.ReadU16()) - &H8000) / 1000.0
      .TwoPoint = (CInt(p.ReadU16()) - &H8000) / 1000.0
      .ALossString = .ALoss.ToString("0.0000") & " dB"
      .BLossString = .BLoss.ToString("0.0000") & " dB"
      .AttenuationString = .Attenuation.ToString("0.000") & " dB/Km"
      .TwoPointLossString = .TwoPoint.ToString("0.0000") & " dB"
      .TwoPointDistanceString = Math.Abs(OTDR.CursorB.Distance - OTDR.CursorA.Distance).ToString("0.0000") & " Km"
      .DistanceMode = p.ReadByte()
      .LossMeasurementMode = p.ReadByte()
    End With
  End Sub

  ' Graph: 240 trace pixels (0 to 190), 128 map pixels (0 to 128), cursor A and B X (U16), zoom
  ' (U16), map window rect (4 x U16), then the two LSA lines (left X, Y, right X, Y as U16 each).
  Private Sub ParseGraph(ByVal p As Packet)
    Dim index As Integer

    p.ReadByteArray(OTDR.TraceData, 240)
    p.ReadByteArray(OTDR.MapData, 128)
    OTDR.CursorA.Coordinate = p.ReadU16()
    OTDR.CursorB.Coordinate = p.ReadU16()
    OTDR.Zoom = p.ReadU16()
    OTDR.MapWindowRect.Left = p.ReadU16()
    OTDR.MapWindowRect.Top = p.ReadU16()
    OTDR.MapWindowRect.Right = p.ReadU16()
    OTDR.MapWindowRect.Bottom = p.ReadU16()
    For index = 0 To 1
      OTDR.Measurements.LSALine(index).Left = New Point(p.ReadU16(), p.ReadU16())
      OTDR.Measurements.LSALine(index).Right = New Point(p.ReadU16(), p.ReadU16())
    Next
  End Sub

  ' Events: a count (byte), then 50 records of index (U16), pass (byte), type (byte: 1 loss, 2
  ' gain, 3 reflection, 4 fiber end), distance (U32 mm), splice loss and 2-point loss (U16 signed
  ' each) and attenuation (U16, 1/1000 dB/km); records past the count are padding.
  Private Sub ParseEvents(ByVal p As Packet)
    Dim count As Integer = p.ReadByte()
    Dim index As Integer
    Dim ev As EventStruct

    Array.Resize(OTDR.Events, count)
    For index = 0 To 49
      ev.Index = p.ReadU16()
      ev.Pass = (p.ReadByte() <> 0)
      ev.TypeID = p.ReadByte()
      ev.Distance = (p.ReadU32() / 1000000.0).ToString("0.0000") & " Km"
      ev.Splice = ((CInt(p.ReadU16()) - &H8000) / 1000.0).ToString("0.000") & " dB"
      ev.TwoPoint = ((CInt(p.ReadU16()) - &H8000) / 1000.0).ToString("0.000") & " dB"
      ev.dBPerKm = (p.ReadU16() / 1000.0).ToString("0.000") & " dB/Km"
      Select Case ev.TypeID
        Case 1 : ev.Type = "Loss"
        Case 2 : ev.Type = "Gain"
        Case 3 : ev.Type = "Reflective"
        Case 4 : ev.Type = "Fiber End"
        Case Else : ev.Type = ""
      End Select
      If index < count Then OTDR.Events(index) = ev
    Next
  End Sub
#End Region

End Class

''' <summary>
''' Reads fields from data in order, each read advancing readPointer; reading past the end throws
''' IndexOutOfRangeException.
''' </summary>
Public Class Packet

#Region " LOCAL VARIABLES "
  Public lengthInBytes As Integer
  Public data() As Byte
  Private readPointer As Integer
#End Region

#Region " CTOR "
  Public Sub New(ByVal byteLength As Integer)
    lengthInBytes = byteLength
    readPointer = 0
    ' Resizing an unallocated array creates a zero-filled array of byteLength bytes.
    Array.Resize(data, byteLength)
  End Sub
#End Region

#Region " READ FUNCTIONS "
  Public Function ReadByte() As Byte
    readPointer = readPointer + 1
    Return data(readPointer - 1)
  End Function

  Public Sub ReadByteArray(ByRef arr() As Byte, ByVal length As Integer)
    ' If length runs past the end of data, Array.Copy throws and readPointer is not advanced.
    Array.Copy(data, readPointer, arr, 0, length)
    readPointer += length
  End Sub

  ''' <summary>
  ''' Cuts d at its first zero byte, and the caller sees the shorter array because d is ByRef; with
  ''' no zero byte d is unchanged.
  ''' </summary>
  Private Function TrimCharArray(ByRef d() As Byte)

    For i As Integer = 0 To d.Length - 1
      If d(i) = 0 Then
        Array.Resize(d, i)
        Exit For
      End If
    Next

  End Function

  Public Function ReadString(ByVal length As Integer) As String
    ' str(length) holds length + 1 bytes and the last one is never written, so a terminator is
    ' always found; length 4 with bytes "AB", 0, "C" gives "AB".
    Dim str(length) As Byte
    ReadByteArray(str, length)

    TrimCharArray(str)
    ' Trim also strips leading and trailing spaces from the field.
    Return System.Text.Encoding.ASCII.GetString(str).Trim
  End Function


  ''' <summary>
  ''' Big-endian: bytes 0x12, 0x34 give 0x1234 (4660).
  ''' </summary>
  Public Function ReadU16() As UInt16
    Dim temp As UInt16
    temp = data(readPointer)
    temp = temp << 8
    temp = temp Or data(readPointer + 1)
    readPointer += 2
    Return temp
  End Function

  ''' <summary>
  ''' Big-endian: bytes 0x00, 0x00, 0x01, 0x02 give 258.
  ''' </summary>
  Public Function ReadU32() As UInt32
    Dim temp As UInt32
    temp = data(readPointer)
    temp <<= 8
    temp = temp Or data(readPointer + 1)
    temp <<= 8
    temp = temp Or data(readPointer + 2)
    temp <<= 8
    temp = temp Or data(readPointer + 3)
    readPointer += 4
    Return temp
  End Function


#End Region

End Class
