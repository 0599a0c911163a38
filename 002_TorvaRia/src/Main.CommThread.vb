Partial Public Class Main

    '================================
    ' COMM thread variables
    '================================

    ' Flag to terminate COMM thread

    ' Command and status data passed between comm thread and main thread
    Public NextCommand As New Command(&H0)
    ''' <summary>
    ''' Holds 21 entries, indexes 0 to 20.
    ''' </summary>
    Public CommandSequence(0 To 20) As Command

    ' Command and status data passed between comm thread and main thread
    Public OTDR As New InstrumentStruct
    ' In OTDR.Status: Bitfield MSB=LSB=> ErrCode:5 MotorState:2 SensorIn:1
    '   > MotorState: 01=Running, 10=Locked

    ' Flag to terminate COMM thread
    Public COMThreadRequestClose As Boolean = False

    Public VFLEnabled As Boolean = False

    Public Version As String = ""

    Public Wavelength(0 To 3) As UShort

    Public MouseWheelControl As Integer = 0

    Public UpdateModelOrVersion As Boolean = True

    Public FullAutoMode As Integer = 0

    Public InterlaceOffset1k(0 To 96) As Short
    Public InterlaceOffset4k(0 To 24) As Short
    Public InterlaceOffset4khr(0 To 96) As Short
    Public InterlaceOffset16k(0 To 12) As Short
    Public InterlaceOffset16khr(0 To 96) As Short
    Public InterlaceOffset64k(0 To 3) As Short
    Public InterlaceOffset64klp(0 To 3) As Short
    Public InterlaceOffset256k(0 To 4) As Short
    Public InterlaceOffset256klp(0 To 4) As Short
    Public SWVer(0 To 11) As Char

    Public ShowSetupWindow As Boolean = False

    Public UpdateSetupFlag As Boolean = False


    Public LTS_SourceEnabled As Boolean = False

    Public LTS_SourceWL As String = "Source: ???"

    Public LTS_PMWL As String = "Power Meter: ???"

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub COMThreadMethod()

        ' Infinite loop
        Do While True

            ' Exit if requested, & unless shutting down after a fail
            If COMThreadClose2 And (NextCommand.CommandCode <> &HFE) Then
                ' The thread ends only when COMThreadClose2 is set and NextCommand no longer holds
                ' &HFE, so the shutdown command queued below has to be replaced before the loop
                ' exits.
                Exit Sub
            End If

            ' Exit if requested
            If COMThreadRequestClose Then
                ' A close request becomes the &HFE command; clearing the request flag makes this
                ' run once per request.
                NextCommand.CommandCode = &HFE
                COMThreadRequestClose = False
                COMThreadClose2 = True ' Ugly hack continued
            End If

            ' The loop polls about every millisecond and reads only when bytes are waiting, so
            ' ReadByte in CommThread_ReadCommand does not block and the close flags keep being
            ' checked.
            If SerialPort1 Is Nothing Then
                Sleep(1)
            ElseIf SerialPort1.IsOpen = False Then
                Sleep(1)
            ElseIf SerialPort1.BytesToRead = 0 Then
                Sleep(1)
            Else
                CommThread_ReadCommand()
            End If

        Loop

    End Sub

    Private Sub CommThread_ReadCommand()

        ' Read a command
        Dim Command As Byte = CByte(SerialPort1.ReadByte())
        Debug.WriteLine(">> " & Command.ToString)

        ' Codes not listed are dropped; their byte has already been consumed.
        Select Case Command
            Case &H1 ' Get status
                RespondToStatusRequest()
            Case &H5 ' ID === removed in Model 500 to 1k
                ReadID()
            Case &H64 ' Get full unit status
                ReadFullUpdate()
            Case &H67 ' Get update for graphing pane
                ReadGraphUpdate()
            Case &H68 ' Get update for measurements pane
                ReadMeasurements()
            Case &H69 ' Get parameters
                ReadParameters()
            Case &H6A ' Get events
                ReadEvents()
        End Select

    End Sub

End Class
