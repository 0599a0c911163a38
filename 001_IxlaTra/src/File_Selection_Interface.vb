''' <summary>
''' A form that fetches the project list and file list from a connected instrument over the main
''' form's serial port and shows both in list views, where the user checks the files to copy and
''' picks a target folder. Loading is deferred to a timer tick, so the form appears before the
''' blocking serial exchange starts. Init suspends the main form's connection manager thread,
''' handshakes, reads projects, then reads files. Closing the form sends a final byte and resumes
''' that thread. The nested classes hold project settings, file records, fixed-length packet parsing
''' and column sorting.
''' </summary>
Public Class File_Selection_Interface

    ''' <summary>
    ''' Project settings as read from the instrument. Each numeric field lives in a Raw structure
    ''' and has a display string beside it, and ProcessRaw rebuilds the strings from the raw values.
    ''' XmlSerializer in Save and Load writes and reads all public fields, strings included.
    ''' </summary>
    <Serializable>
    Public Class InstrumentProject
        ''' <summary>
        ''' Both arrays are sized to four entries by every constructor and are filled four values
        ''' each by ReadProjectFromInstrument.
        ''' </summary>
        Structure LaserStruct
            Public Wavelength() As UInt16
            Public IOR() As UInt16
        End Structure
        Structure LossRawStruct
            Public Offset() As UInt16
            Public Mode As Byte
        End Structure
        Structure LossStruct
            Public Offset() As String
            Public Mode As String
        End Structure
        ''' <summary>
        ''' Holds the numbers exactly as decoded from a project packet; ParameterStruct keeps these
        ''' alongside their formatted text.
        ''' </summary>
        Structure ParameterRawStruct
            Public Averages As UInt16
            Public PulseWidth As UInt16
            Public Wavelength As UInt16
            Public Range As UInt16
            Public UnitOfMeasure As UInt16
            Public EventSensitivity As UInt16
            Public LossMeasurement As LossRawStruct
        End Structure
        Structure ParameterStruct
            Public Raw As ParameterRawStruct
            Public Averages As String
            Public PulseWidth As String
            Public Wavelength As String
            Public Range As String
            Public UnitOfMeasure As String
            Public EventSensitivity As String
            Public LossMeasurement As LossStruct
        End Structure
        Structure ThresholdsRawStruct
            Public LossThreshold As UInt16
            Public ReflectivityThreshold As UInt16
            Public EOFLossThreshold As UInt16
            Public LinkLossThreshold As UInt16
            Public SystemORLThreshold As UInt16
        End Structure
        Structure ThresholdStruct
            Public Raw As ThresholdsRawStruct
            Public LossThreshold As String
            Public ReflectivityThreshold As String
            Public EOFLossThreshold As String
            Public LinkLossThreshold As String
            Public SystemORLThreshold As String
        End Structure
        Structure NotesStruct
            Public OperatorName As String
            Public CustomerName As String
            Public DateString As String
            Public LocationFrom As String
            Public LocationTo As String
        End Structure
        ''' <summary>
        ''' Address and GUID come first in each project packet, and a value of all ones in either
        ''' one marks the end of the list.
        ''' </summary>
        Public GUID As UInt32 = 0
        Public Address As UInt32 = 0
        Public Name As String = ""
        Public Parameters As ParameterStruct
        Public Thresholds As ThresholdStruct
        Public Notes As NotesStruct
        Public Lasers As LaserStruct

        ''' <summary>
        ''' XmlSerializer needs this parameterless constructor; it also sizes the four-entry arrays
        ''' that ReadU16Array and Copy index into.
        ''' </summary>
        Public Sub New()
            ReDim Preserve Lasers.IOR(3)
            ReDim Preserve Lasers.Wavelength(3)
            ReDim Preserve Parameters.Raw.LossMeasurement.Offset(3)
            ReDim Preserve Parameters.LossMeasurement.Offset(3)
        End Sub
        ''' <summary>
        ''' Used for the "[DEFAULT]" project placeholder with address and GUID 0.
        ''' </summary>
        Public Sub New(_Address As UInt32, _GUID As UInt32, _Name As String)
            GUID = _GUID
            Address = _Address
            Name = _Name

            ReDim Preserve Lasers.IOR(3)
            ReDim Preserve Lasers.Wavelength(3)
            ReDim Preserve Parameters.Raw.LossMeasurement.Offset(3)
            ReDim Preserve Parameters.LossMeasurement.Offset(3)
        End Sub
        ''' <summary>
        ''' Needs both objects to have four-entry laser arrays, because indexes 0 to 3 are copied
        ''' one by one into this object's own arrays. Load uses it to move a deserialized instance
        ''' into this one.
        ''' </summary>
        Public Sub Copy(ByRef p As InstrumentProject)
            Address = p.Address
            GUID = p.GUID

            Lasers.IOR(0) = p.Lasers.IOR(0)
            Lasers.IOR(1) = p.Lasers.IOR(1)
            Lasers.IOR(2) = p.Lasers.IOR(2)
            Lasers.IOR(3) = p.Lasers.IOR(3)

            Lasers.Wavelength(0) = p.Lasers.Wavelength(0)
            Lasers.Wavelength(1) = p.Lasers.Wavelength(1)
            Lasers.Wavelength(2) = p.Lasers.Wavelength(2)
            Lasers.Wavelength(3) = p.Lasers.Wavelength(3)

            Name = p.Name

            Notes.CustomerName = p.Notes.CustomerName
            Notes.DateString = p.Notes.DateString
            Notes.LocationFrom = p.Notes.LocationFrom
            Notes.LocationTo = p.Notes.LocationTo
            Notes.OperatorName = p.Notes.OperatorName

            Parameters.Averages = p.Parameters.Averages
            Parameters.EventSensitivity = p.Parameters.EventSensitivity
            Parameters.LossMeasurement = p.Parameters.LossMeasurement
            Parameters.PulseWidth = p.Parameters.PulseWidth
            Parameters.Range = p.Parameters.Range
            Parameters.Raw.Averages = p.Parameters.Raw.Averages
            Parameters.Raw.EventSensitivity = p.Parameters.Raw.EventSensitivity
            Parameters.Raw.LossMeasurement = p.Parameters.Raw.LossMeasurement
            Parameters.Raw.PulseWidth = p.Parameters.Raw.PulseWidth
            Parameters.Raw.Range = p.Parameters.Raw.Range
            Parameters.Raw.UnitOfMeasure = p.Parameters.Raw.UnitOfMeasure
            Parameters.Raw.Wavelength = p.Parameters.Raw.Wavelength
            Parameters.UnitOfMeasure = p.Parameters.UnitOfMeasure
            Parameters.Wavelength = p.Parameters.Wavelength

            Thresholds.EOFLossThreshold = p.Thresholds.EOFLossThreshold
            Thresholds.LinkLossThreshold = p.Thresholds.LinkLossThreshold
            Thresholds.LossThreshold = p.Thresholds.LossThreshold
            Thresholds.Raw.EOFLossThreshold = p.Thresholds.Raw.EOFLossThreshold
            Thresholds.Raw.LinkLossThreshold = p.Thresholds.Raw.LinkLossThreshold
            Thresholds.Raw.LossThreshold = p.Thresholds.Raw.LossThreshold
            Thresholds.Raw.ReflectivityThreshold = p.Thresholds.Raw.ReflectivityThreshold
            Thresholds.Raw.SystemORLThreshold = p.Thresholds.Raw.SystemORLThreshold
            Thresholds.ReflectivityThreshold = p.Thresholds.ReflectivityThreshold
            Thresholds.SystemORLThreshold = p.Thresholds.SystemORLThreshold
        End Sub
        ''' <summary>
        ''' FileMode.Create truncates any existing file. Missing parent folders are created before
        ''' the write, and an exception from opening or serializing ends in the empty Catch.
        ''' </summary>
        Public Sub Save(path As String)
            'save project data in a project file
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(InstrumentProject))
            Dim dir As String = System.IO.Path.GetDirectoryName(path)
            If Not System.IO.Directory.Exists(dir) Then
                System.IO.Directory.CreateDirectory(dir)
            End If
            Try
                Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Create)
                serializer.Serialize(fs, Me)
                fs.Close()
            Catch ex As Exception
                'catch write errors
            End Try
        End Sub
        ''' <summary>
        ''' If Deserialize throws, Finally still closes the stream and the exception reaches the
        ''' caller, so ProcessRaw does not run.
        ''' </summary>
        Public Sub Load(path As String)
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(InstrumentProject))
            Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Open)
            Try
                Dim p As InstrumentProject = serializer.Deserialize(fs)
                Copy(p)
            Finally
                fs.Close()
            End Try
            ' Rebuilds the display strings from the loaded raw values.
            ProcessRaw()
        End Sub
        ''' <summary>
        ''' Turns raw values into display text and writes "?" for any value it cannot format or does
        ''' not recognize.
        ''' </summary>
        Public Sub ProcessRaw()
            Try
                Parameters.Averages = Parameters.Raw.Averages.ToString
            Catch ex As Exception
                Parameters.Averages = "?"
            End Try
            Try
                Parameters.PulseWidth = Parameters.Raw.PulseWidth.ToString + " ns"
            Catch ex As Exception
                Parameters.PulseWidth = "?"
            End Try
            Try
                ' Raw.Wavelength is an index into Lasers.Wavelength, not a length in nm. For
                ' example, index 1 with Lasers.Wavelength(1) = 1550 gives "1550 nm", while an
                ' index above 3 throws and yields "?".
                Parameters.Wavelength = Lasers.Wavelength(Parameters.Raw.Wavelength).ToString + " nm"
            Catch ex As Exception
                Parameters.Wavelength = "?"
            End Try
            ' The unit string keeps its leading space so it can follow a number directly.
            If Parameters.Raw.UnitOfMeasure = 0 Then
                Parameters.UnitOfMeasure = " Km"
            ElseIf Parameters.Raw.UnitOfMeasure = 1 Then
                Parameters.UnitOfMeasure = " Kf"
            ElseIf Parameters.Raw.UnitOfMeasure = 2 Then
                Parameters.UnitOfMeasure = " Mi"
            Else
                Parameters.UnitOfMeasure = "?"
            End If
            ' Only the listed raw codes are recognized, and both 255 and 256 display as "256 Km".
            If Parameters.Raw.Range = 1 Then
                Parameters.Range = "1 Km"
            ElseIf Parameters.Raw.Range = 4 Then
                Parameters.Range = "4 Km"
            ElseIf Parameters.Raw.Range = 16 Then
                Parameters.Range = "16 Km"
            ElseIf Parameters.Raw.Range = 64 Then
                Parameters.Range = "64 Km"
            ElseIf Parameters.Raw.Range = 128 Then
                Parameters.Range = "128 Km"
            ElseIf Parameters.Raw.Range = 255 Then ' Bug in the unit's course measure software that made the max range 255 Km
                Parameters.Range = "256 Km"
            ElseIf Parameters.Raw.Range = 256 Then
                Parameters.Range = "256 Km"
            Else
                Parameters.Range = "?"
            End If
            Try
                ' Raw thresholds are thousandths of a dB. For example, raw 350 becomes 0.35 and
                ' shows "0.35 dB"; "f2" follows the current culture's decimal separator.
                Thresholds.LossThreshold = (Thresholds.Raw.LossThreshold / 1000).ToString("f2") + " dB"
            Catch ex As Exception
                Thresholds.LossThreshold = "?"
            End Try
            Try
                Thresholds.ReflectivityThreshold = (Thresholds.Raw.ReflectivityThreshold / 1000).ToString("f2") + " dB"
            Catch ex As Exception
                Thresholds.ReflectivityThreshold = "?"
            End Try
            Try
                Thresholds.EOFLossThreshold = (Thresholds.Raw.EOFLossThreshold / 1000).ToString("f2") + " dB"
            Catch ex As Exception
                Thresholds.EOFLossThreshold = "?"
            End Try
            Try
                Thresholds.LinkLossThreshold = (Thresholds.Raw.LinkLossThreshold / 1000).ToString("f2") + " dB"
            Catch ex As Exception
                Thresholds.LinkLossThreshold = "?"
            End Try
            Try
                Thresholds.SystemORLThreshold = (Thresholds.Raw.SystemORLThreshold / 1000).ToString("f2") + " dB"
            Catch ex As Exception
                Thresholds.SystemORLThreshold = "?"
            End Try

        End Sub
    End Class
    ''' <summary>
    ''' One file entry from the instrument's file list. Data stays empty until Download is called.
    ''' </summary>
    Public Class InstrumentFile
        Public GUID As UInt32 = 0                   'Unique globally ID#
        Public ProjectGUID As UInt32
        Public Address As UInt32 = 0
        Public Name As String = ""                  'what it says on the tin
        Public LongName As String                   'what it says on the tin
        Public Type As String = ""                  'scope/ltp/otdr
        Public DateStamp As Date = New Date(2000, 1, 1, 0, 0, 0)            'date & time
        Public Project As String
        ''' <summary>
        ''' Holds the raw file bytes. Download fills it, Save writes it out and GetLongName searches
        ''' it.
        ''' </summary>
        Public Data() As Byte                       'contains all the data of the file
        Public Sub New()
            LongName = ""
        End Sub
        Public Sub New(_Address As UInt32, _GUID As UInt32, _Name As String, _Type As String, _DateStamp As Date, _ProjectGUID As UInt32)
            GUID = _GUID
            Address = _Address
            Name = _Name
            Type = _Type
            DateStamp = _DateStamp
            ProjectGUID = _ProjectGUID
            Project = ""
        End Sub

        ''' <summary>
        ''' Opens the port itself and closes it in Finally, so the port must be closed on entry. The
        ''' request is byte 0x48 followed by the file address. The reply is a 4-byte big-endian size
        ''' and then that many bytes of file content.
        ''' </summary>
        Public Sub Download(ByRef port As System.IO.Ports.SerialPort, Optional ByRef progressBar As ProgressBar = Nothing)
            Dim pk As New Packet(4)

            Dim fileSize As UInt32

            port.Open()
            Try
            Threading.Thread.Sleep(100)
            ' The 100 ms pauses space the command from the address bytes and from the port
            ' opening.
            port.Write({&H48}, 0, 1)                                                                                        ' write command
            Threading.Thread.Sleep(100)
            ' The address is sent most significant byte first. For example, 0x00012A40 goes out as
            ' 00, 01, 2A, 40.
            port.Write({CByte(Address >> 24 And 255)}, 0, 1)
            port.Write({CByte(Address >> 16 And 255)}, 0, 1)
            port.Write({CByte(Address >> 8 And 255)}, 0, 1)
            port.Write({CByte(Address And 255)}, 0, 1)

            ' No timeout is given, so this waits until four bytes arrive.
            pk.Read(port)

            fileSize = pk.ReadU32()

            ' A zero size leaves Data unchanged; the Finally block still closes the port.
            If fileSize = 0 Then
                Exit Sub
            End If

            ' The progress bar, if passed, is scaled to fileSize and advances as chunks arrive.
            pk = New Packet(fileSize)
            pk.Read(port, progressBar)
            Threading.Thread.Sleep(100)
            ' Data is resized to exactly the received length before the copy.
            ReDim Preserve Data(pk.data.Length - 1)
            Array.Copy(pk.data, Data, pk.data.Length)

            Finally
                port.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Returns "" on success, otherwise a message describing the failure. Name is placed under
        ''' the folder, and parent folders are created when missing.
        ''' </summary>
        Public Function Save(path As String) As String
            Dim full_path As String = IO.Path.Combine(path, Name)
            Dim baseName As String = IO.Path.GetFileNameWithoutExtension(full_path)
            Dim extension As String = IO.Path.GetExtension(full_path)
            Dim count As Integer
            Try
                ' Rejects names that resolve outside the chosen folder, such as ones with ".."
                ' parts or rooted paths.
                If Not IsInsideFolder(path, full_path) Then
                    Return "Invalid file name: " & Name
                End If
                If Not IO.Directory.Exists(IO.Path.GetDirectoryName(full_path)) Then
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(full_path))
                End If
            Catch ex As Exception
                Return ex.Message
            End Try
            ' An existing file is never overwritten. For example, if "trace.sor" exists it tries
            ' "trace~1.sor", then "trace~2.sor", until one is free.
            count = 1
            While IO.File.Exists(full_path)
                full_path = IO.Path.Combine(path, baseName & "~" & count.ToString & extension)
                count += 1
            End While
            Try
                IO.File.WriteAllBytes(full_path, Data)
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function
        ''' <summary>
        ''' Both paths go through GetFullPath, so relative parts like ".." are resolved before
        ''' comparing.
        ''' </summary>
        Private Shared Function IsInsideFolder(folder As String, candidate As String) As Boolean
            ' Adding one trailing separator stops a sibling folder from matching. For example,
            ' root "C:\data\" does not prefix "C:\database\x".
            Dim root As String = IO.Path.GetFullPath(folder).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim full As String = IO.Path.GetFullPath(candidate)
            ' The strict length test rejects the folder itself. The comparison ignores case.
            Return full.Length > root.Length AndAlso full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        End Function
        ''' <summary>
        ''' Looks for the ASCII marker "TREND2" in Data. The first occurrence is skipped, and at the
        ''' second the text starting 7 bytes after the marker's start is taken as LongName. Returns
        ''' True only when that second marker is found.
        ''' </summary>
        Public Function GetLongName() As Boolean
            Dim found As Boolean = False
            Dim chars(32) As Char
            ' The bound Data.Length - 7 keeps i + 5 inside the array. With fewer than 7 bytes the
            ' loop does not run and the result is False.
            For i As Integer = 0 To Data.Length - 7
                'Note, this assumes all chars are 1 byte in there.
                If Data(i) = Asc("T") And Data(i + 1) = Asc("R") And Data(i + 2) = Asc("E") And Data(i + 3) = Asc("N") And Data(i + 4) = Asc("D") And Data(i + 5) = Asc("2") Then
                    ' The first match only sets the flag; the name is read at the next match.
                    If found = False Then
                        found = True
                        Continue For
                    End If
                    ' Copies at most 33 bytes, one per char. It stops at a zero byte or at the end
                    ' of Data. For example, a marker at i = 100 reads from byte 107 on.
                    For x As Integer = 0 To 32
                        If i + 7 + x >= Data.Length Then
                            Exit For
                        End If
                        Dim char1 As Char = ChrW(Data(i + 7 + x))
                        If char1 = vbNullChar Then
                            Exit For
                        End If
                        chars(x) = char1
                    Next
                    Try
                        ' Unfilled slots of chars are zero, so the Replace removes them before
                        ' trimming.
                        LongName = New String(chars)
                        LongName = LongName.Replace(Chr(0), "")
                        LongName = LongName.Trim
                        Return True
                    Catch ex As Exception
                        Return False
                    End Try
                End If
            Next
            Return False
        End Function
    End Class
    ''' <summary>
    ''' A fixed-length receive buffer plus a forward-only cursor for decoding big-endian fields. The
    ''' caller reads the whole packet first, then takes fields in wire order.
    ''' </summary>
    Public Class Packet
        Public lengthInBytes As Integer
        Public data() As Byte
        ''' <summary>
        ''' Advanced by every Read* call. Nothing checks it against lengthInBytes, so reading past
        ''' the packet throws IndexOutOfRangeException.
        ''' </summary>
        Private readPointer As Integer
        Public Sub New(byteLength As Integer)
            lengthInBytes = byteLength
            readPointer = 0
            ReDim Preserve data(byteLength - 1)
        End Sub
        ''' <summary>
        ''' Blocks until lengthInBytes bytes have arrived, copying whatever is available on each
        ''' pass without sleeping. With a nonzero timeout it returns False if no new bytes arrive
        ''' within that span; data read so far stays in the buffer. With timeout 0 it waits
        ''' indefinitely.
        ''' </summary>
        Public Function Read(ByRef sp As System.IO.Ports.SerialPort, Optional ByRef pbar As ProgressBar = Nothing, Optional timeoutInMilliseconds As Integer = 0) As Boolean

            Dim index As Integer = 0
            Dim ret As Integer
            ' Nothing here is Date.MinValue, which the later "target <> Nothing" test treats as
            ' "no timeout set".
            Dim target As Date = Nothing
            If timeoutInMilliseconds <> 0 Then
                target = Now.AddMilliseconds(timeoutInMilliseconds)
            End If
            If pbar IsNot Nothing Then
                pbar.Maximum = lengthInBytes
                pbar.Value = 0
                pbar.Refresh()
            End If
            While index < lengthInBytes
                ret = sp.BytesToRead
                If sp.BytesToRead > 0 Then
                    ' Never reads past the packet, so bytes of the next packet stay in the port
                    ' buffer.
                    If index + ret > lengthInBytes Then
                        sp.Read(data, index, lengthInBytes - index)
                        index = lengthInBytes
                    Else
                        sp.Read(data, index, ret)
                        index += ret
                    End If
                    If pbar IsNot Nothing Then
                        pbar.Value = index
                        pbar.Refresh()
                    End If
                    ' The deadline restarts after every chunk, so the timeout measures silence,
                    ' not total time. For example, with 1000 ms a slow but steady stream never
                    ' times out.
                    If timeoutInMilliseconds <> 0 Then
                        target = Now.AddMilliseconds(timeoutInMilliseconds)
                    End If
                End If
                If target <> Nothing Then
                    If Now > target Then
                        Return False
                    End If
                End If
            End While
            If pbar IsNot Nothing Then
                pbar.Value = pbar.Maximum
                pbar.Refresh()
            End If
            Return True
        End Function
        ''' <summary>
        ''' Returns the byte at the cursor, then moves it forward one.
        ''' </summary>
        Public Function ReadByte() As Byte
            readPointer += 1
            Return data(readPointer - 1)
        End Function
        ''' <summary>
        ''' Copies length bytes from the cursor into arr, which must already hold at least length
        ''' elements.
        ''' </summary>
        Public Sub ReadByteArray(ByRef arr() As Byte, length As Integer)
            Array.Copy(data, readPointer, arr, 0, length)
            readPointer += length
        End Sub
        Private Function TrimCharArray(ByRef d() As Byte)
            For i As Integer = 0 To d.Length - 1
                If d(i) = 0 Then
                    Array.Resize(d, i)
                    Exit For
                End If
            Next
        End Function
        ''' <summary>
        ''' Consumes exactly length bytes whatever the text length, keeping later fields aligned.
        ''' The text is cut at the first zero byte, decoded as ASCII and trimmed. For example,
        ''' "ABC",0,0 gives "ABC".
        ''' </summary>
        Public Function ReadString(length As Integer) As String
            Dim tempData(length - 1) As Byte
            ReadByteArray(tempData, length)
            TrimCharArray(tempData)
            Return System.Text.Encoding.ASCII.GetString(tempData).Trim
        End Function
        ''' <summary>
        ''' Big-endian. For example, bytes 01 2C give 0x012C = 300.
        ''' </summary>
        Public Function ReadU16() As UInt16
            Dim val As UInt16
            val = data(readPointer)
            val <<= 8
            val = val Or data(readPointer + 1)
            readPointer += 2
            Return val
        End Function
        Public Sub ReadU16Array(ByRef arr() As UInt16, length As Integer)
            For i As Integer = 0 To length - 1
                arr(i) = ReadU16()
            Next
        End Sub
        ''' <summary>
        ''' Big-endian over four bytes. For example, 00 00 01 00 gives 256.
        ''' </summary>
        Public Function ReadU32() As UInt32
            Dim val As UInt32
            val = data(readPointer)
            val <<= 8
            val = val Or data(readPointer + 1)
            val <<= 8
            val = val Or data(readPointer + 2)
            val <<= 8
            val = val Or data(readPointer + 3)
            readPointer += 4
            Return val
        End Function
    End Class

    ''' <summary>
    ''' Compares the text of one sub-item column with String.Compare. Dates and numbers therefore
    ''' sort as text, not by value.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer

        Private column As Integer
        Public Sub New()
            column = 0
        End Sub
        Public Sub New(ByVal _column As Integer)
            column = _column
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Return [String].Compare(DirectCast(x, ListViewItem).SubItems(column).Text, DirectCast(y, ListViewItem).SubItems(column).Text)
        End Function
    End Class
    ''' <summary>
    ''' Keyed by the project GUID as a string, plus "[DEFAULT]". Button_TransferFiles_Click passes
    ''' this same collection to File_Transfer_Interface.
    ''' </summary>
    Public Projects As New Collection
    ''' <summary>
    ''' InstrumentFile entries keyed by GUID. GetFileFromListViewItem finds them through the list
    ''' item's Tag.
    ''' </summary>
    Dim Files As New Collection
    ''' <summary>
    ''' Only set when a folder is picked in the dialog. Init fills the text box from settings
    ''' without touching this field.
    ''' </summary>
    Dim Path As String
    ''' <summary>
    ''' Runs once from the first timer tick. Any failed step closes the form, and FormClosed then
    ''' resumes the thread suspended here. Projects are read before files because each file row
    ''' looks up its project name in Projects.
    ''' </summary>
    Private Sub Init()
        ' Keeps the connection manager thread from using SerialPort1 while this form exchanges
        ' data on it.
        frmMain.ConnectionManagerThread.Suspend()
        If frmMain.SerialPort1.IsOpen = False Then
            Me.Close()
            Exit Sub
        End If

        If Connect() = False Then
            Me.Close()
            Exit Sub
        End If


        If Get_Projects() = False Then
            Me.Close()
            Exit Sub
        End If

        If Get_Files() = False Then
            Me.Close()
            Exit Sub
        End If

        ' The text box starts at the saved default folder.
        TextBox_FileTransfer_SavePath.Text = My.Settings.FileDirectory

        Label1.Text = My.Resources.str_1__Select_files_to_copy_to_PC

        TabControl1.Enabled = True
        Button_SelectFolder.Enabled = True
        Button_TransferFiles.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sends 0xF3 every 250 ms until a byte 75 comes back, discarding any other reply. Without the
    ''' 75 within 5 seconds (an instrument off or silent) it returns False.
    ''' </summary>
    Private Function Connect() As Boolean
        Dim r As Byte
        Dim TimeOut As DateTime = Now.AddSeconds(5)
        ' Each pass sends one 0xF3 probe after a 250 ms pause. The 5-second deadline is fixed
        ' before the loop and does not restart.
        While True
            System.Threading.Thread.Sleep(250)
            frmMain.SerialPort1.Write({&HF3}, 0, 1)
            ' Busy-waits for any reply byte, checking the deadline on every spin.
            While True
                If Now > TimeOut Then Return False
                If frmMain.SerialPort1.BytesToRead > 0 Then
                    Exit While
                End If
            End While
            r = frmMain.SerialPort1.ReadByte
            If r = 75 Then
                'Instrument or host responded, either way we're connected.
                Exit While
            End If
            frmMain.SerialPort1.DiscardInBuffer() ' Mono's ReadExisting waits for a byte when none has come
        End While
        ' The pause and discard clear any extra bytes after the 75 before the next command.
        System.Threading.Thread.Sleep(250)
        frmMain.SerialPort1.DiscardInBuffer()
        Return True
    End Function
    ''' <summary>
    ''' Sends "G" and expects "G" echoed back, then reads 46-byte file records until the end marker.
    ''' Each record becomes an InstrumentFile and a list row. The wait for the echo has no timeout;
    ''' DoEvents keeps the form responsive meanwhile.
    ''' </summary>
    Private Function Get_Files() As Boolean
        Dim b As Byte
        Dim fadd As UInt32
        Dim fguid As UInt32
        Dim pguid As UInt32
        Dim fname As String = ""
        Dim ftype As String = ""
        Dim fdate As Date
        Dim project As String

        Files.Clear()
        ListView_FileTransfer_FilesOnInstrument.Items.Clear()

        'Get files on instrument
        frmMain.SerialPort1.DiscardInBuffer()

        frmMain.SerialPort1.Write({Asc("G")}, 0, 1)
        While frmMain.SerialPort1.BytesToRead = 0
            Application.DoEvents()
        End While
        b = frmMain.SerialPort1.ReadByte
        If b <> Asc("G") Then
            Return False
        End If
        ' Each record is read with no timeout, so a stalled instrument blocks here.
        While ReadFileFromInstrument(fadd, fguid, fname, ftype, pguid, fdate)
            fname = fname.Trim

            Dim f As New InstrumentFile(fadd, fguid, fname, ftype, fdate, pguid)
            Try
                ' A GUID already in Files makes Add throw. The first entry is kept, but the list
                ' row below is still added for the duplicate.
                Files.Add(f, fguid)
            Catch ex As Exception
            End Try
            ' Row layout: column 0 empty, 1 type, 2 project name, 3 file name, 4 date. The select
            ' handlers and the resize handler rely on these indexes. Tag holds the GUID for
            ' GetFileFromListViewItem.
            Dim i As New ListViewItem
            f.Project = GetProjectNameFromGUID(f.ProjectGUID, Projects)
            i.Tag = fguid
            i.Text = ""
            i.SubItems.Add(f.Type)
            i.SubItems.Add(f.Project)
            i.SubItems.Add(f.Name)
            i.SubItems.Add(f.DateStamp.ToString)
            ListView_FileTransfer_FilesOnInstrument.Items.Add(i)
            Me.Refresh()
        End While

        Return True
    End Function
    ''' <summary>
    ''' Decodes one 46-byte record. The layout is address (4), GUID (4), project GUID (4), name
    ''' (16), type (8) and five 16-bit values for month, day, year, hour and minute. Returns False
    ''' at the end marker.
    ''' </summary>
    Private Function ReadFileFromInstrument(ByRef Addr As UInt32, ByRef GUID As UInt32, ByRef fileName As String, ByRef Type As String, ByRef pGUID As UInt32, ByRef _date As Date) As Boolean
        Dim _name(15) As Byte
        Dim type_(8) As Byte
        Dim day As UInt16
        Dim month As UInt16
        Dim year As UInt16
        Dim hour As UInt16
        Dim minutes As UInt16

        Dim pk As New Packet(46)
        pk.Read(frmMain.SerialPort1)
        Addr = pk.ReadU32()
        GUID = pk.ReadU32()
        ' All ones in GUID or address marks the end of the list; the rest of that record is not
        ' decoded.
        If (GUID = &HFFFFFFFFUI) Or (Addr = &HFFFFFFFFUI) Then
            Return False
        End If
        pGUID = pk.ReadU32()
        pk.ReadByteArray(_name, 16)
        pk.ReadByteArray(type_, 8)
        month = pk.ReadU16()
        day = pk.ReadU16()
        year = pk.ReadU16()
        hour = pk.ReadU16()
        minutes = pk.ReadU16()
        ' An impossible date, such as month 0, falls back to the current time instead of failing
        ' the record.
        Try
            _date = New Date(year, month, day, hour, minutes, 0)
        Catch ex As Exception
            _date = Now
        End Try

        ' The name is cut at its first zero byte. A full 16-byte name with no zero is kept whole.
        For i As Integer = 0 To 15
            If _name(i) = 0 Then
                Array.Resize(_name, i)
                Exit For
            End If
        Next

        fileName = System.Text.Encoding.ASCII.GetString(_name)

        For i As Integer = 0 To 7
            If type_(i) = 0 Then
                Array.Resize(type_, i)
                Exit For
            End If
        Next

        Type = System.Text.Encoding.ASCII.GetString(type_)

        Return True
    End Function
    ''' <summary>
    ''' Sends "F", expects "F" echoed back, then reads 197-byte project records until the end marker
    ''' or 1 second of silence. The "[DEFAULT]" entry is always added first.
    ''' </summary>
    Private Function Get_Projects() As Boolean
        'this will get projects from the instrument, and put their characteristics in the listview
        Dim p As InstrumentProject
        Dim b As Byte
        Dim itm As ListViewItem

        Projects.Clear()
        ' GUID 0 placeholder. Because it is first in the collection, GetProjectNameFromGUID maps
        ' GUID 0 to "[DEFAULT]".
        Projects.Add(New InstrumentProject(0, 0, "[DEFAULT]"), "[DEFAULT]")

        'get projects on instrument
        frmMain.SerialPort1.DiscardInBuffer()

        frmMain.SerialPort1.Write({Asc("F")}, 0, 1)
        While frmMain.SerialPort1.BytesToRead = 0
            Application.DoEvents()
        End While
        b = frmMain.SerialPort1.ReadByte
        If b <> Asc("F") Then 'assuming the instrument will answer "F" to a command "F"
            Return False
        End If

        ' A fresh object per record, since Projects keeps references to each one added.
        While True
            p = New InstrumentProject
            If ReadProjectFromInstrument(p) = False Then
                Exit While
            Else
                Try
                    ' A repeated GUID makes Add throw and is skipped, so the first project with
                    ' that GUID wins.
                    Projects.Add(p, CStr(p.GUID))
                Catch ex As Exception
                End Try
            End If
        End While

        ListView_FileTransfer_ProjectsOnInstrument.Items.Clear()

        ' One row per project, "[DEFAULT]" included, with the name in column 1 and the other
        ' columns blank.
        For Each a As InstrumentProject In Projects
            itm = New ListViewItem
            itm.Text = ""
            itm.SubItems.Add(a.Name)
            itm.SubItems.Add("")
            itm.SubItems.Add("")
            itm.SubItems.Add("")
            ListView_FileTransfer_ProjectsOnInstrument.Items.Add(itm)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Reads one project record. The 197 bytes are: address 4, GUID 4, name 17, six U16 settings
    ''' 12, three arrays of four U16 24, mode 1, five 25-byte notes 125, five U16 thresholds 10. The
    ''' reads must stay in this exact order.
    ''' </summary>
    Private Function ReadProjectFromInstrument(ByRef pr As InstrumentProject) As Boolean
        Dim pk As New Packet(197)
        ' One second without new bytes ends the list as well.
        If pk.Read(frmMain.SerialPort1, , 1000) = False Then
            Return False
        End If
        pr.Address = pk.ReadU32()
        pr.GUID = pk.ReadU32
        If (pr.GUID = &HFFFFFFFFUI) Or (pr.Address = &HFFFFFFFFUI) Then
            Return False
        End If
        pr.Name = pk.ReadString(17)
        pr.Parameters.Raw.Averages = pk.ReadU16
        pr.Parameters.Raw.PulseWidth = pk.ReadU16
        pr.Parameters.Raw.Wavelength = pk.ReadU16
        pr.Parameters.Raw.Range = pk.ReadU16
        pr.Parameters.Raw.UnitOfMeasure = pk.ReadU16
        pr.Parameters.Raw.EventSensitivity = pk.ReadU16
        ' These calls fill the four-entry arrays that the InstrumentProject constructor allocated.
        pk.ReadU16Array(pr.Lasers.Wavelength, 4)
        pk.ReadU16Array(pr.Lasers.IOR, 4)
        pk.ReadU16Array(pr.Parameters.Raw.LossMeasurement.Offset, 4)
        pr.Parameters.Raw.LossMeasurement.Mode = pk.ReadByte
        pr.Notes.CustomerName = pk.ReadString(25)
        pr.Notes.OperatorName = pk.ReadString(25)
        pr.Notes.DateString = pk.ReadString(25)
        pr.Notes.LocationFrom = pk.ReadString(25)
        pr.Notes.LocationTo = pk.ReadString(25)
        pr.Thresholds.Raw.LossThreshold = pk.ReadU16
        pr.Thresholds.Raw.ReflectivityThreshold = pk.ReadU16
        pr.Thresholds.Raw.EOFLossThreshold = pk.ReadU16
        pr.Thresholds.Raw.LinkLossThreshold = pk.ReadU16
        pr.Thresholds.Raw.SystemORLThreshold = pk.ReadU16
        ' Builds the display strings now so the object is ready to show or save.
        pr.ProcessRaw()

        Return True
    End Function
    ''' <summary>
    ''' Returns the name of the first project whose GUID matches, or "[DEFAULT]" when none does.
    ''' </summary>
    Public Shared Function GetProjectNameFromGUID(GUID As UInt32, ByRef Projects As Microsoft.VisualBasic.Collection) As String
        For Each a As InstrumentProject In Projects
            If GUID = a.GUID Then
                Return a.Name
            End If
        Next
        Return "[DEFAULT]"
    End Function
    ''' <summary>
    ''' Finds the file whose GUID equals the row's Tag, which Get_Files set to that GUID.
    ''' </summary>
    Public Function GetFileFromListViewItem(ByRef i As ListViewItem) As InstrumentFile
        For Each a As InstrumentFile In Files
            If a.GUID = i.Tag Then
                Return a
            End If
        Next
    End Function

    ''' <summary>
    ''' Only prepares the UI and starts the timer. The serial work runs from Timer1_Tick so the form
    ''' can paint first.
    ''' </summary>
    Private Sub File_Transfer_Interface_Load(sender As Object, e As EventArgs) Handles Me.Load
        Label1.Text = My.Resources.str_Please_wait__reading_data_from_instrument___
        TabControl1.Enabled = False
        ' Switches to the second tab while loading.
        TabControl1.SelectedIndex = 1
        Button_SelectFolder.Enabled = False
        Button_TransferFiles.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Sends 0x04 to the instrument when the port is still open. It then resumes the thread that
    ''' Init suspended.
    ''' </summary>
    Private Sub File_Transfer_Interface_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If frmMain.SerialPort1.IsOpen Then
            frmMain.SerialPort1.Write({&H4}, 0, 1)
        End If
        frmMain.ConnectionManagerThread.Resume()
    End Sub

    ''' <summary>
    ''' Stopping first makes Init run only once.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        Init()
    End Sub

    ' On the list's own resize: the path box resizes before the list has its size (about 5 px a column).
    Private Sub TextBox_FileTransfer_SavePath_Resize(sender As Object, e As EventArgs) Handles ListView_FileTransfer_FilesOnInstrument.Resize
        ListView_FileTransfer_FilesOnInstrument.Columns(0).Width = 22
        ListView_FileTransfer_FilesOnInstrument.Columns(1).Width = 60
        ' Columns 0 and 1 take 82 px. The width minus 90 is split evenly over the last three
        ' columns. For example, width 400 gives w = 310, and each column gets 310 / 3 ≈ 103.3,
        ' rounded to 103.
        Dim w = ListView_FileTransfer_FilesOnInstrument.Size.Width - 90
        ListView_FileTransfer_FilesOnInstrument.Columns(2).Width = w / 3
        ListView_FileTransfer_FilesOnInstrument.Columns(3).Width = w / 3
        ListView_FileTransfer_FilesOnInstrument.Columns(4).Width = w / 3
    End Sub

    ''' <summary>
    ''' Assigning a new comparer makes the list re-sort by the clicked column, always in
    ''' String.Compare order.
    ''' </summary>
    Private Sub ListView_FileList_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView_FileTransfer_FilesOnInstrument.ColumnClick
        'sort based on column
        ListView_FileTransfer_FilesOnInstrument.ListViewItemSorter = New ListViewItemComparer(e.Column)
    End Sub

    ''' <summary>
    ''' The dialog opens at the saved default folder. Cancelling leaves Path and the text box
    ''' unchanged.
    ''' </summary>
    Private Sub Button_SelectFolder_Click(sender As Object, e As EventArgs) Handles Button_SelectFolder.Click
        FolderBrowserDialog1.SelectedPath = My.Settings.FileDirectory
        If FolderBrowserDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        Path = FolderBrowserDialog1.SelectedPath
        TextBox_FileTransfer_SavePath.Text = Path
    End Sub

    ''' <summary>
    ''' Hands the same Projects collection to File_Transfer_Interface and shows that form.
    ''' </summary>
    Private Sub Button_TransferFiles_Click(sender As Object, e As EventArgs) Handles Button_TransferFiles.Click
        File_Transfer_Interface.Projects = Projects
        File_Transfer_Interface.Show()
    End Sub

    ''' <summary>
    ''' The project and date items read SelectedItems(0), so they are enabled only with exactly one
    ''' selected row.
    ''' </summary>
    Private Sub ContextMenuStrip_FileList_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip_FileList.Opening
        If ListView_FileTransfer_FilesOnInstrument.SelectedItems.Count = 1 Then
            SelectAllFromThisProjectToolStripMenuItem.Enabled = True
            SelectAllFromThisDateToolStripMenuItem.Enabled = True
        Else
            SelectAllFromThisProjectToolStripMenuItem.Enabled = False
            SelectAllFromThisDateToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        For Each i As ListViewItem In ListView_FileTransfer_FilesOnInstrument.Items
            i.Checked = True
        Next
    End Sub

    Private Sub SelectNoneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectNoneToolStripMenuItem.Click
        For Each i As ListViewItem In ListView_FileTransfer_FilesOnInstrument.Items
            i.Checked = False
        Next
    End Sub

    ''' <summary>
    ''' Checks rows whose type column is exactly "OTDR" and unchecks all others, replacing the
    ''' previous selection. The Scope and LTS handlers below work the same way.
    ''' </summary>
    Private Sub SelectAllOTDRToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllOTDRToolStripMenuItem.Click
        For Each i As ListViewItem In ListView_FileTransfer_FilesOnInstrument.Items
            If i.SubItems(1).Text = "OTDR" Then
                i.Checked = True
            Else
                i.Checked = False
            End If
        Next
    End Sub

    Private Sub SelectAllScopeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllScopeToolStripMenuItem.Click
        For Each i As ListViewItem In ListView_FileTransfer_FilesOnInstrument.Items
            If i.SubItems(1).Text = "Scope" Then
                i.Checked = True
            Else
                i.Checked = False
            End If
        Next
    End Sub

    Private Sub SelectAllLTSToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllLTSToolStripMenuItem.Click
        For Each i As ListViewItem In ListView_FileTransfer_FilesOnInstrument.Items
            If i.SubItems(1).Text = "LTS" Then
                i.Checked = True
            Else
                i.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Checks the rows whose project column matches the selected row's and unchecks all others.
    ''' </summary>
    Private Sub SelectAllFromThisProjectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllFromThisProjectToolStripMenuItem.Click
        Dim projectName As String = ListView_FileTransfer_FilesOnInstrument.SelectedItems(0).SubItems(2).Text
        For Each i As ListViewItem In ListView_FileTransfer_FilesOnInstrument.Items
            If i.SubItems(2).Text = projectName Then
                i.Checked = True
            Else
                i.Checked = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares dates only, ignoring the time. For example, two stamps on the same day at different
    ''' times both match.
    ''' </summary>
    Private Sub SelectAllFromThisDateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllFromThisDateToolStripMenuItem.Click
        ' The column text was written by DateStamp.ToString, so parsing it back uses the same
        ' current culture.
        Dim datestring As String = Date.Parse(ListView_FileTransfer_FilesOnInstrument.SelectedItems(0).SubItems(4).Text).ToShortDateString
        For Each i As ListViewItem In ListView_FileTransfer_FilesOnInstrument.Items
            If Date.Parse(i.SubItems(4).Text).ToShortDateString = datestring Then
                i.Checked = True
            Else
                i.Checked = False
            End If
        Next
    End Sub
End Class
