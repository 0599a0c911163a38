Imports System.Runtime.Serialization.Formatters.Binary


<Serializable> _
Public Class OSA_File_Class

    'START File Attributes
    Public FilePath As String
    Public Name As String
    Public Timestamp As DateTime
    Public TotalPower As Double
    Public HighPowerFlag As Boolean
    Public HighResFlag As Boolean
    'STOP File Attributes

    'START Graph Attributes
    Public GraphDataX(100) As Double
    Public GraphDataY(100) As Double
    Public GraphDataZ(100) As Double
    'STOP Graph Attributes

    'START Channel Data
    Public NumChannels As Integer
    Public ITUChannels As Boolean
    ''' <summary>
    ''' Both loaders store channel n at index n and leave index 0 untouched, so the channel arrays
    ''' hold at most 100 channels.
    ''' </summary>
    Public Frequency(100) As Double
    Public Pow(100) As Double
    Public Min(100) As Double
    Public Max(100) As Double
    Public Avg(100) As Double
    Public PassThresholdHigh As Double
    Public PassThresholdLow As Double
    'STOP Channel Data

    'START Header Data
    Public Version As UInt32
    Public HeaderData As HeaderClass
    'STOP Header Data

    Private Loaded As Boolean = False
    Private DWDM As Boolean = False

    ''' <summary>
    ''' Every array slot 0 to 100 is zeroed and TotalPower starts at -99.99, the same value
    ''' Load_DWDM treats as an empty channel slot. Timestamp = Nothing leaves it at
    ''' DateTime.MinValue until getDate or a deserialized copy fills it.
    ''' </summary>
    Public Sub New()

        'Initialize Values
        FilePath = ""
        Name = ""
        TimeStamp = Nothing
        TotalPower = -99.99
        HighPowerFlag = False
        HighResFlag = False
        NumChannels = 0
        ITUChannels = False
        PassThresholdHigh = 0
        PassThresholdLow = 0

        'START Initialize Header Data
        HeaderData = New HeaderClass()
        'STOP Initialize Header Data

        For i As Integer = 0 To 100

            GraphDataX(i) = 0
            GraphDataY(i) = 0
            GraphDataZ(i) = 0


            Frequency(i) = 0
            Pow(i) = 0
            Min(i) = 0
            Max(i) = 0
            Avg(i) = 0

        Next


    End Sub


    ''' <summary>
    ''' The Double arrays are cloned, so later edits to either object's arrays do not reach the
    ''' other. The private flags are copied too, which is how a deserialized object passes its
    ''' Loaded state to this one.
    ''' </summary>
    Public Sub CopyFrom(original As OSA_File_Class)
        FilePath = original.FilePath
        Name = original.Name
        Timestamp = original.Timestamp
        TotalPower = original.TotalPower
        HighPowerFlag = original.HighPowerFlag
        HighResFlag = original.HighResFlag

        ' Clone the GraphData arrays to ensure deep copies
        GraphDataX = CType(original.GraphDataX.Clone(), Double())
        GraphDataY = CType(original.GraphDataY.Clone(), Double())
        GraphDataZ = CType(original.GraphDataZ.Clone(), Double())

        NumChannels = original.NumChannels
        ITUChannels = original.ITUChannels

        ' Clone the channel data arrays
        Frequency = CType(original.Frequency.Clone(), Double())
        Pow = CType(original.Pow.Clone(), Double())
        Min = CType(original.Min.Clone(), Double())
        Max = CType(original.Max.Clone(), Double())
        Avg = CType(original.Avg.Clone(), Double())

        PassThresholdHigh = original.PassThresholdHigh
        PassThresholdLow = original.PassThresholdLow
        Version = original.Version

        HeaderData = New HeaderClass(original.HeaderData)

        Loaded = original.Loaded
        DWDM = original.DWDM
    End Sub


    Public Function SerializeToFile(Path As String) As Boolean
        If Not Loaded Then
            Return False
        End If

        Dim _BF As New BinaryFormatter
        Try
            ' File.Create overwrites an existing file at Path. Any exception from creating or
            ' serializing is reported only as a False result.
            Using _FS As System.IO.FileStream = System.IO.File.Create(Path)
                _BF.Serialize(_FS, Me)
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function


    Public Function DeserializeFromFile(Path As String) As Boolean
        ' The binder lets only this class and its header out of the file, never a type it names.
        Dim bf As New BinaryFormatter With {.Binder = New OsaFileBinder}

        Try
            'Read data in binary format from file
            Using fs As IO.FileStream = System.IO.File.OpenRead(Path)
                'Creating object from binary data (deserializing it)
                Dim o As Object = bf.Deserialize(fs)
                ' The binder admits HeaderClass as well as this class. If a file's root object is
                ' a HeaderClass, this cast throws, and the Catch below turns that into False.
                Dim c As OSA_File_Class = CType(o, OSA_File_Class)

                'Copying attributes of 'o' to 'us'
                Me.CopyFrom(c)
                ' This replaces the path stored inside the file, so a later Save writes back to
                ' the file that was actually read.
                Me.FilePath = Path
            End Using

        Catch ex As Exception
            'Not serialized data, the caller tries the other formats
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Binds the two types a saved OSA file holds, OSA_File_Class and HeaderClass, and refuses any
    ''' other.
    ''' </summary>
    Private Class OsaFileBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Only the full type name is compared and assemblyName is ignored. A type with the same
        ''' namespace and name binds whichever assembly wrote it.
        ''' </summary>
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            For Each t As Type In {GetType(OSA_File_Class), GetType(HeaderClass)}
                If typeName = t.FullName Then Return t
            Next
            Throw New System.Runtime.Serialization.SerializationException("Not an OSA file type: " & typeName)
        End Function
    End Class

    ''' <summary>
    ''' Deserializing is tried first. Only if that fails is the file read as raw bytes and sent to a
    ''' parser chosen by its first byte. A non-empty newFilePath replaces FilePath before either
    ''' attempt.
    ''' </summary>
    Public Function Load(Optional newFilePath As String = "") As Boolean
        'Load will attempt to load other formats of graph data

        If newFilePath <> "" Then
            FilePath = newFilePath
        End If
        If FilePath = "" Then Return False

        'First try to deserialize the file path
        If Not DeserializeFromFile(FilePath) Then

            Dim fileData As Byte()
            Try
                fileData = System.IO.File.ReadAllBytes(FilePath)
            Catch ex As Exception
                MessageBox.Show("Could not read file")
                Return False
            End Try

            Try
                ' An empty file makes fileData(0) throw, and the Catch then leaves Loaded False. A
                ' file too short for a parser's fixed offsets fails the same way.
                If ChrW(fileData(0)) = "T" Then
                    Loaded = Load_DWDM(fileData)
                ElseIf ChrW(fileData(0)) = "N" Then
                    Loaded = Load_CWDM(fileData)
                Else
                    Loaded = False
                End If
            Catch ex As Exception
                Loaded = False
            End Try

        End If 'check for old data format

        'Return true if the file was loaded
        Return Loaded

    End Function


    Private Function Load_DWDM(ByRef data() As Byte) As Boolean
        NumChannels = 0
        ' Bytes 1 to 11 must equal this fixed signature. A mismatch returns False after only
        ' NumChannels has been reset.
        If data(1) <> &H54 Then Return False
        If data(2) <> &H49 Then Return False
        If data(3) <> &H20 Then Return False
        If data(4) <> &H38 Then Return False
        If data(5) <> &H31 Then Return False
        If data(6) <> &H30 Then Return False
        If data(7) <> &H30 Then Return False
        If data(8) <> &H20 Then Return False
        If data(9) <> &H4F Then Return False
        If data(10) <> &H53 Then Return False
        If data(11) <> &H41 Then Return False

        ITUChannels = True
        DWDM = True


        'START Header Data
        getVersion(data, 13)
        getDate(data, 17)
        getName(data, 32)
        getPassThresholdHigh(data, 58)
        getPassThresholdLow(data, 60)
        'STOP Header Data

        'Get Total Power
        TotalPower = getInt16(data, 65) / 100


        'START Graph Attributes
        For i As Integer = 0 To 99
            If (i * 10) + 76 >= data.Length Then Exit For ' a 1056-byte record holds 98 slots
            ' Each 10-byte slot starting at byte 67 holds Pow, Frequency, Min, Max and Avg as
            ' 2-byte signed hundredths. The guard above checks the slot's last byte, 76 + 10i,
            ' against the array length.
            Pow(i + 1) = getInt16(data, (i * 10) + 67) / 100
            Frequency(i + 1) = getInt16(data, (i * 10) + 69) / 100
            Min(i + 1) = getInt16(data, (i * 10) + 71) / 100
            Max(i + 1) = getInt16(data, (i * 10) + 73) / 100
            Avg(i + 1) = getInt16(data, (i * 10) + 75) / 100

        Next

        ' The first Pow equal to -99.99 (raw -9999) ends the channel list. If Pow(1) to Pow(40)
        ' are real and Pow(41) is -99.99, NumChannels becomes 40; if no slot holds the marker, it
        ' stays 100. Slots the guard skipped keep whatever values they already had.
        NumChannels = 100
        For i As Integer = 1 To 100
            If Pow(i) = -99.99 Then
                NumChannels = i - 1
                Exit For
            End If
        Next
        Return True

    End Function 'load DWDM format

    ''' <summary>
    ''' This format has exactly 18 channels of 15 bytes each, starting at byte 57, and the header
    ''' thresholds sit at 51 and 53 instead of 58 and 60.
    ''' </summary>
    Private Function Load_CWDM(ByRef data() As Byte) As Boolean
        NumChannels = 0
        If data(1) <> &H45 Then Return False
        If data(2) <> &H57 Then Return False
        If data(3) <> &H20 Then Return False
        If data(4) <> &H38 Then Return False
        If data(5) <> &H32 Then Return False
        If data(6) <> &H30 Then Return False
        If data(7) <> &H30 Then Return False
        If data(8) <> &H20 Then Return False
        If data(9) <> &H4F Then Return False
        If data(10) <> &H53 Then Return False
        If data(11) <> &H41 Then Return False

        NumChannels = 18
        ITUChannels = False
        DWDM = False

        'START Header Data
        Me.getVersion(data, 13)
        Me.getDate(data, 17)
        Me.getName(data, 32)
        Me.getPassThresholdHigh(data, 51)
        Me.getPassThresholdLow(data, 53)

        Dim temp As UInt32

        'START Graph Attributes
        For i As Integer = 0 To 17

            ' Power is a 4-byte big-endian single-precision float. It is read as a UInt32, its
            ' bytes are reversed and reinterpreted as a Single, which gives the big-endian value
            ' on a little-endian host.
            temp = ReverseEndian(BitConverter.ToUInt32(data, (i * 15) + 57))
            Dim tempdata() As Byte
            tempdata = BitConverter.GetBytes(temp)
            Pow(i + 1) = BitConverter.ToSingle(tempdata, 0)
            ' Within a record, frequency occupies bytes 61 to 64 (unsigned, divided by 1000), byte
            ' 65 is not read, and Min, Max and Avg follow at 66, 68 and 70. The next record then
            ' starts at 72.
            Frequency(i + 1) = getUint32(data, (i * 15) + 61) / 1000
            Min(i + 1) = getInt16(data, (i * 15) + 66) / 100
            Max(i + 1) = getInt16(data, (i * 15) + 68) / 100
            Avg(i + 1) = getInt16(data, (i * 15) + 70) / 100
        Next
        Return True

    End Function 'LoadCWDM

    ''' <summary>
    ''' With no As clause the Boolean result comes back as an Object. It is False whenever Load has
    ''' not succeeded.
    ''' </summary>
    Public Function Save()
        If Not Loaded Then Return False
        Return SerializeToFile(FilePath)
    End Function


    ''' <summary>
    ''' At most 17 bytes are copied, stopping at the first zero byte, and pos trims the buffer to
    ''' the copied length. Bytes 41 42 00 give "AB".
    ''' </summary>
    Public Sub getName(ByRef data() As Byte, i As Integer)
        Dim pos As Integer = 0
        Dim buffer() As Char = New Char() {}
        Array.Resize(buffer, 17)
        For j As Integer = 0 To 16
            If data(i + j) = &H0 Then
                Exit For
            Else
                buffer(j) = ChrW(data(i + j))
                pos += 1
            End If
        Next
        Array.Resize(buffer, pos)
        Name = New String(buffer)

    End Sub

    ''' <summary>
    ''' The four bytes are read big-endian, so 00 00 01 02 gives Version = 258.
    ''' </summary>
    Public Sub getVersion(ByRef data() As Byte, i As Integer)
        Version = data(i)
        Version <<= 8
        Version = Version Or data(i + 1)
        Version <<= 8
        Version = Version Or data(i + 2)
        Version <<= 8
        Version = Version Or data(i + 3)
    End Sub


    ''' <summary>
    ''' The 15 characters at offset i are parsed with Convert.ToDateTime. Text that will not parse
    ''' sets Timestamp to the current time.
    ''' </summary>
    Public Sub getDate(ByRef data() As Byte, i As Integer)
        Dim ts As String = ""

        Dim buffer() As Char = New Char() {}
        Array.Resize(buffer, 15)

        For j As Integer = 0 To 14
            buffer(j) = ChrW(data(i + j))

        Next
        ts = New String(buffer)

        Try
            TimeStamp = Convert.ToDateTime(ts)
        Catch ex As Exception

            TimeStamp = Now
        End Try
    End Sub

    ''' <summary>
    ''' This reads a file's date without keeping the object. A serialized file answers from its
    ''' stored Timestamp; otherwise the raw date text at byte 17 is parsed the same way the loaders
    ''' do.
    ''' </summary>
    Public Shared Function getDate(path As String) As Date

        Dim temp As New OSA_File_Class
        If temp.DeserializeFromFile(path) Then Return temp.Timestamp
        Dim data() As Byte
        Try
            data = IO.File.ReadAllBytes(path)
        Catch ex As Exception
            Return Date.Now
        End Try
        ' The date text occupies bytes 17 to 31, so any file shorter than 32 bytes cannot hold it.
        If data.Length < 32 Then Return Date.Now

        Dim ts As String = ""
        Dim buffer() As Char = New Char() {}
        Array.Resize(buffer, 15)

        For j As Integer = 0 To 14
            buffer(j) = ChrW(data(17 + j))

        Next
        ts = New String(buffer)

        Dim tempDT As Date
        Try
            tempDT = Convert.ToDateTime(ts)
        Catch ex As Exception
            ' Unlike the instance getDate, a failed parse here gives today's date at midnight
            ' rather than the current time.
            tempDT = New DateTime(Now.Year, Now.Month, Now.Day)
        End Try

        Return tempdt

    End Function 'GetDate Shared

    ''' <summary>
    ''' Both thresholds are signed big-endian hundredths read through getInt16, so raw 250 becomes
    ''' 2.50.
    ''' </summary>
    Public Sub getPassThresholdHigh(ByRef data() As Byte, i As Integer)
        PassThresholdHigh = getInt16(data, i) / 100
    End Sub

    Public Sub getPassThresholdLow(ByRef data() As Byte, i As Integer)
        PassThresholdLow = getInt16(data, i) / 100
    End Sub

    ''' <summary>
    ''' The high byte is shifted into the Short's sign position, so values at or above 0x8000 come
    ''' out negative. For example, FF FE gives -2.
    ''' </summary>
    Public Function getInt16(ByRef data() As Byte, i As Integer) As Short
        Dim temp As Short
        temp = data(i)
        temp <<= 8
        temp = temp Or data(i + 1)
        Return temp
    End Function

    Public Function getUint16(ByRef data() As Byte, i As Integer) As UInt16
        Dim temp As UShort
        temp = data(i)
        temp <<= 8
        temp = temp Or data(i + 1)
        Return temp
    End Function


    ''' <summary>
    ''' Four bytes are read big-endian, so 00 01 86 A0 gives 100000, which becomes a Frequency of
    ''' 100 once divided by 1000.
    ''' </summary>
    Public Function getUint32(ByRef data() As Byte, i As Integer) As UInt32
        Dim temp As UInt32
        temp = data(i)
        temp <<= 8
        temp = temp Or data(i + 1)
        temp <<= 8
        temp = temp Or data(i + 2)
        temp <<= 8
        temp = temp Or data(i + 3)
        Return temp
    End Function

    ''' <summary>
    ''' The four bytes are swapped end for end, so 0x11223344 becomes 0x44332211 on any host.
    ''' </summary>
    Public Function ReverseEndian(ByVal i As UInt32) As UInt32
        Dim iBytes() As Byte = BitConverter.GetBytes(i)
        'reverse the array
        Array.Reverse(iBytes)
        'put back in a uInt32 and write to the output
        ReverseEndian = BitConverter.ToUInt32(iBytes, 0)
    End Function

End Class
