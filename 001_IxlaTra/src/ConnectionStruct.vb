''' <summary>
''' This is a Structure, so assignment copies every field, and setting Connected on a copy leaves
''' the original unchanged.
''' </summary>
Public Structure ConnectionStruct
    Public InstrumentModel As String ' The model ID of the connected instrument
    Public InstrumentVersion As Integer ' An integer that represents the software version of the connected instrument
    Public PortName As String ' COM1, COM2, etc
    Public BaudRate As Integer ' some number like 9600
    Public Connected As Boolean ' boolean value; True when the connection is active
End Structure
