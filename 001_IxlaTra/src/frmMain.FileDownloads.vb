' Pulls fixed-size file records from the instrument's serial buffer and saves them as files in a
' chosen folder. Each download method first reads a file count from the buffer's head, then loops
' over the records. For each record it calls GetNewBytes and DoEvents until SerialPortData holds
' enough bytes, reads the record, and writes one output file. Progress text reaches the connection
' tooltip through Invoke. Trace records are saved first and converted to Telcordia .sor files only
' after every record is in. ToLocalFileName makes device-supplied names usable as local file
' names, and GetUniqueFilePath picks an unused name for the text trace writer.
Imports Ionic.Zip
Imports MyToolbox

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "File Download"

#Region "Trace"

    ''' <summary>
    ''' Expects a header at index: 5 bytes, then two big-endian 16-bit counts at index+5 and
    ''' index+7, then 8448-byte trace records from index+9. Only the second count, NumFiles, sets
    ''' the number of passes. All records are saved before any .sor conversion starts, and the
    ''' buffer is trimmed once from the start position ct to the position after the last record.
    ''' </summary>
    Public Sub DownloadTraceFiles(ByVal index As Integer)
        Dim ct As Integer = index
        Dim data As Byte() = Me.SerialPortData.Read(index, 5)
        Dim fnc1 As String
        Dim fn As String
        Dim TitleArray(15) As Char
        Dim FileNameLength As Integer
        Dim DestPath As String
        Dim FileCount As Integer
        Dim NumFiles As Integer
        Dim isRetry As Integer = 1
        Dim DeleteArray(255) As Char
        Dim SaveFiles As New Collection

        DestPath = My.Settings.FileDirectory

        ' Big-endian: the first byte is shifted up 8 bits and the second is ORed in, so bytes
        ' 0x01,0x2C give 300.
        FileCount = Me.SerialPortData.Read(index + 5)
        FileCount <<= 8
        FileCount = FileCount Or Me.SerialPortData.Read(index + 6)

        NumFiles = Me.SerialPortData.Read(index + 7)
        NumFiles <<= 8
        NumFiles = NumFiles Or Me.SerialPortData.Read(index + 8)

        index = index + 9

        If NumFiles = 0 Then NumFiles = 1 'in case the value retrned is 0, set the value to 1 so that at least 1 cycle is executed

        For FileCount = 0 To NumFiles - 1 'loop controlled by NumFiles

            Me.Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {"Downloading trace " & (FileCount + 1).ToString & " of " & NumFiles.ToString, Me.TSB_ConnectionStatus.Bounds.X, Me.TSB_ConnectionStatus.Bounds.Y + 30})

            ' GetWriteIndex - index is the count of buffered bytes past the current record's
            ' start, so this waits until one whole 8448-byte record has arrived.
            Do Until (Me.SerialPortData.GetWriteIndex - index >= 8448)
                ' If the port is closed while waiting, the sub ends at once, with no buffer
                ' trimming and no conversion of traces already saved.
                If SerialPort1 Is Nothing Then Exit Sub
                Me.GetNewBytes(False)
                My.Application.DoEvents()
            Loop

            Dim RawData(8447) As Byte

            RawData = Me.SerialPortData.Read(index, 8448)

            ' The title is restored to 15 slots each pass because an earlier pass may have shrunk
            ' it.
            Array.Resize(TitleArray, 15)
            ' The name sits at offset 8128 of the record and is at most 15 characters. The first
            ' NUL (the Char default that Nothing compares to) cuts the array to the characters
            ' before it.
            For FileNameLength = 0 To 14
                TitleArray(FileNameLength) = Convert.ToChar(RawData(8128 + FileNameLength))
                If TitleArray(FileNameLength) = Nothing Then
                    Array.Resize(TitleArray, FileNameLength)
                    Exit For
                End If
            Next

            ' Device names may hold characters Windows rejects, so they are sanitized before being
            ' used as a path.
            fnc1 = ToLocalFileName(New String(TitleArray))
            fn = IO.Path.Combine(DestPath, fnc1 & ".TRC")

            Dim NameFix As Integer = 0
            Dim holdFNC As String = fnc1
            ' If the name is taken, " (n)" is tried, starting at n = 0, before the first dot or at
            ' the end. For example, an existing FIBER1.TRC leads to FIBER1 (0).TRC, then FIBER1
            ' (1).TRC. fnc1 is reset to the original name on each pass so suffixes do not pile up.
            Do While System.IO.File.Exists(fn)
                fnc1 = holdFNC
                Dim ParenIndex As Integer

                DeleteArray = NameFix.ToString.ToCharArray

                ParenIndex = fnc1.IndexOf(".")
                If ParenIndex < 0 Then ParenIndex = fnc1.Length
                fnc1 = fnc1.Insert(ParenIndex, " (")
                fnc1 = fnc1.Insert(ParenIndex + 2, New String(DeleteArray))
                fnc1 = fnc1.Insert(ParenIndex + DeleteArray.Length + 2, ")"c)


                fn = IO.Path.Combine(DestPath, fnc1 & ".TRC")
                NameFix = NameFix + 1
            Loop

            Array.Resize(DeleteArray, 255)

            isRetry = 1

            ' On a failed save, No skips past this record, trims the buffer up to it, and returns
            ' without converting any saved trace. Yes falls through, so the record is stepped over
            ' and its path still goes into SaveFiles.
            Try
                Me.SaveOTDRFileFromOVXInstrumentFile(fn, RawData)
            Catch ex As Exception
                If MessageBox.Show(My.Resources.str_File_transfer_failed__would_you_like_to_continue_the_download & vbCrLf & vbCrLf & My.Resources.str_System_message_follows & vbCrLf & ex.Message, My.Resources.str_Transfer_Error, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then
                    index = index + 8448
                    Me.SerialPortData.Remove(ct, index)
                    Return
                End If
            End Try
            ' Advancing by a full record keeps index on the next record's first byte, whatever the
            ' save did.
            index = index + 8448

            SaveFiles.Add(fn)

        Next

        Me.SerialPortData.Remove(ct, index)

        ' Conversion runs after the buffer is trimmed. A failure on one trace shows an error box,
        ' and the remaining traces are still converted.
        For Each CFN As String In SaveFiles
            Try
                Me.ConvertTRCToSOR(CFN)
            Catch ex As Exception
                MessageBox.Show(My.Resources.str_Failed_to_convert_trace_to_Telcordia_format, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Next

        Me.Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {My.Resources.str_Download_Complete, Me.TSB_ConnectionStatus.Bounds.X - 110, Me.TSB_ConnectionStatus.Bounds.Y + 30})
    End Sub

    ''' <summary>
    ''' Writes a .sor file with the same base name in the same folder as the .TRC. It reads the text
    ''' file into a TraceFile, lets LoadTraceFile fill its fields, and copies those fields into the
    ''' Telcordia blocks before a single Save.
    ''' </summary>
    Public Sub ConvertTRCToSOR(ByVal TRCPath As String)
        Dim NewFilePath As String

        NewFilePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(TRCPath), System.IO.Path.GetFileNameWithoutExtension(TRCPath) & ".sor")

        Dim tf As New TraceFile

        tf.FilePath = TRCPath
        Dim sr As New System.IO.StreamReader(TRCPath)
        tf.FileString = sr.ReadToEnd
        sr.Close()

        ' Every tf property used below (wavelength, pulse width, range, IOR, averages, time stamp,
        ' TraceData) is read after this call.
        Me.LoadTraceFile(tf)

        ' A new file: Save clears the bytes of the file and of its map first, so both start empty.
        Dim sor As New Telcordia_SR4731_File(NewFilePath) With {.Data = {}}
        sor.MapBlock.Data = {}
        ' The supplier "TTI" has the reader space the points as LoadTraceFile does (KmPerPoint *
        ' 1.499 / IOR) and take a sample as thousandths of a dB below its top level.
        sor.SupplierParamsBlock.SupName = "TTI"
        sor.GeneralParamsBlock.NominalWavelength = tf.Wavelength
        Dim KmPerPoint As Single = MyGetKmPerPoint(tf.PulseWidth, tf.Range)
        With sor.FixedParamsBlock
            ' UTC is whole seconds since the Unix epoch, taken from the trace's own time stamp as
            ' a local Date with no time-zone shift.
            .UTC = (tf.TimeStamp - New Date(1970, 1, 1)).TotalSeconds
            .DistanceUnit = "km"
            .ActualWavelength = tf.Wavelength
            .TotalPulseWidths = 1
            ' The pulse widths in ns whose backscatter levels are the ones MyGetBSL gives.
            Select Case tf.PulseWidth
                ' A pulse-width text that none of these four cases matches leaves PulseWidths as
                ' it was.
                Case "Short" : .PulseWidths = {20}
                Case "Medium" : .PulseWidths = {100}
                Case "Long" : .PulseWidths = {1000}
                Case "Extended" : .PulseWidths = {10000}
            End Select
            .DataSpacings = {CInt(KmPerPoint * 1000 * 333564)}
            .NumDataPoints = {tf.TraceData.Count}
            ' The group index is stored as IOR times 100000, so an IOR of 1.4682 becomes 146820.
            .GroupIndex = tf.IOR * 100000
            .NumAverages = tf.AverageMode
            ' The range is the length the points span, in 100 ps of light in the fiber (IOR /
            ' 0.0299792458 per metre), and in tenths of a km.
            .AcquisitionRange = tf.TraceData.Count * KmPerPoint * 1000 * 1.499 / 0.0299792458
            ' For example, 1000 points at 0.01 km per point with IOR 1.5 give 1000 × 0.01 × 1.499
            ' / 1.5 × 10 ≈ 99.93 tenths of a km.
            .AcquisitionRangeDistance = tf.TraceData.Count * KmPerPoint * 1.499 / tf.IOR * 10
            .TraceType = "ST"
        End With
        With sor.DataPointsBlock
            .NumDataPoints = tf.TraceData.Count
            .NumScaleFactors = 1
            .NumDataPointsUsingScaleFactor = {.NumDataPoints}
            ' One scale factor of 1000 covers every point. A level Y below 0 or above 65.535 dB
            ' makes CUShort throw OverflowException, and the whole conversion fails.
            .ScaleFactors = {1000}
            ' A .TRC level counts up from 0 and a .sor sample down from the top, both in
            ' thousandths of a dB: 65535 minus the level keeps every level a UInt16 can hold.
            .DataPointsForScaleFactor = {tf.TraceData.Select(Function(p) CUShort(65535 - p.Y * 1000)).ToArray()}
        End With
        ' The date and time are also stored as separate month, day, year, hour and minute fields
        ' in the custom block, with no seconds.
        sor.Custom2Block.CompleteAverages = tf.CurrentAverage
        With sor.CustomBlock
            .Month = tf.TimeStamp.Month
            .Day = tf.TimeStamp.Day
            .Year = tf.TimeStamp.Year
            .Hour = tf.TimeStamp.Hour
            .Minute = tf.TimeStamp.Minute
        End With
        sor.Save()
    End Sub

    ''' <summary>
    ''' Ignores index and works from buffer position 0. It drops 4 bytes, takes a one-byte file
    ''' count, and then handles 54912-byte image records. Files go to the folder last chosen in
    ''' FolderBrowserDialog_ScopeSave.
    ''' </summary>
    Public Sub DownloadScope2Files(ByVal index As Integer)
        Dim da(54911) As Byte
        Dim DestDirect As String


        DestDirect = Me.FolderBrowserDialog_ScopeSave.SelectedPath

        ' The 4 leading bytes are discarded first, so after this the count byte sits at position
        ' 0.
        Me.SerialPortData.Remove(0, 4)

        Dim FileCount As Integer = Me.SerialPortData.Read(0)
        Me.SerialPortData.Remove(0)

        ' The loop always makes 100 passes. FileCount only feeds the progress text, so the sub
        ' returns only after 100 records or when the port closes.
        For a As Integer = 0 To 99
            Me.Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), {My.Resources.str_Downloading_scope_file & " " & (a + 1).ToString & " " & My.Resources.str_of & " " & FileCount.ToString & " to " & DestDirect, Me.TSB_ConnectionStatus.Bounds.X - 50, Me.TSB_ConnectionStatus.Bounds.Y + 30, 20000})

            ' Each record is read from position 0, so this waits until the buffer holds 54912
            ' bytes from its start.
            Do Until Me.SerialPortData.GetWriteIndex >= 54912
                If SerialPort1 Is Nothing Then Exit Sub
                Me.GetNewBytes(False)
                My.Application.DoEvents()
            Loop

            Array.Resize(da, 54912)

            da = Me.SerialPortData.Read(0, 54912)
            Me.SerialPortData.Remove(0, 54911)

            ' Only records whose first byte is 0xAA produce a file. Any other record is still
            ' removed from the buffer and skipped silently.
            If da(0) = &HAA Then
                Dim c(11) As Char
                c(0) = ChrW(da(1))
                c(1) = ChrW(da(2))
                c(2) = ChrW(da(3))
                c(3) = ChrW(da(4))

                c(4) = ChrW(da(5))
                c(5) = ChrW(da(6))
                c(6) = ChrW(da(7))
                c(7) = ChrW(da(8))

                c(8) = ChrW(da(9))
                c(9) = ChrW(da(10))
                c(10) = ChrW(da(11))
                c(11) = ChrW(da(12))

                Dim Filename As String
                Filename = New String(c)
                ' Bytes 1 to 12 hold the name. It is trimmed and sanitized, and an existing file
                ' of the same name is replaced because FileMode.Create truncates it.
                Filename = ToLocalFileName(Filename.Trim)
                Filename &= ".bmp"

                Dim bw As System.IO.BinaryWriter

                ' If the file cannot be opened, the error is shown and the record is dropped, but
                ' the loop goes on to the next one.
                Try
                    bw = New System.IO.BinaryWriter(New System.IO.FileStream(IO.Path.Combine(DestDirect, Filename), System.IO.FileMode.Create))
                Catch ex As Exception
                    MessageBox.Show(My.Resources.str_Scope_file_could_not_be_saved_System_message_follows & vbCrLf & vbCrLf & ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue For
                End Try
                ' The 54 bytes below form a fixed image header that is the same for every record.
                ' Pixel data follows at once.
                Try
                bw.Write(Convert.ToByte(&H42)) 'header stuff
                bw.Write(Convert.ToByte(&H4D)) 'header stuff
                bw.Write(Convert.ToByte(&H56)) 'header stuff
                bw.Write(Convert.ToByte(&HFB)) 'header stuff

                bw.Write(Convert.ToByte(&H2)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H36)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H28)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&HF0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&HE4)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H1)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H18)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H20)) 'header stuff
                bw.Write(Convert.ToByte(&HFB)) 'header stuff

                bw.Write(Convert.ToByte(&H2)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                bw.Write(Convert.ToByte(&H0)) 'header stuff
                bw.Write(Convert.ToByte(&H0)) 'header stuff

                ' Pixels start at byte 23 of the record, giving 54912 - 23 = 54889 source bytes.
                ' Each becomes one gray level written three times as equal colour bytes.
                For b As Integer = 23 To da.Length - 1
                    Dim r As Byte = ScopeToRGBConvert(da(b))
                    bw.Write(r)
                    bw.Write(r)
                    bw.Write(r)
                Next

                Finally
                    ' The writer is closed even if a write throws. With no Catch, that exception
                    ' then leaves the sub.
                    bw.Close()
                End Try
            End If
        Next

    End Sub

    ''' <summary>
    ''' Maps one raw scope byte to a gray level: 175 and below give black, and 240 and above give
    ''' white.
    ''' </summary>
    Public Function ScopeToRGBConvert(ByVal val As Byte) As Byte
        If val <= 175 Then
            Return Convert.ToByte(&H0)
        ElseIf val >= 240 Then
            Return Convert.ToByte(&HFF)
        Else
            ' Only 176 to 239 reach this branch without leaving the Byte range, giving (val - 176)
            ' * 4. For example, 200 becomes 96 and 239 becomes 252. Values below 176 are taken
            ' by the first branch.
            val -= 176
            val = val * 4
            Return val
        End If
    End Function

    ''' <summary>
    ''' Reads a one-byte image count at index+3 and then takes 65120-byte images from buffer
    ''' position 0. Each image is saved as SCOPE1.bmp, SCOPE2.bmp and so on in the settings folder,
    ''' and files from an earlier download are overwritten.
    ''' </summary>
    Public Sub DownloadScopeFiles(ByVal index As Integer)
        Dim data As Integer = 0
        Dim TempData As Integer = 0
        Dim bw As System.IO.BinaryWriter
        Dim Filename As String
        Dim temp As Integer
        Dim FileCount As Integer = 0
        Dim rgb24(195359) As Byte
        Dim DestDirect As String

        ' The count is read before Remove runs, while it is still at index+3. A count of 0 skips
        ' the loop and only shows the completion text.
        TempData = Me.SerialPortData.Read(index + 3)
        Me.SerialPortData.Remove(0, index + 3)

        DestDirect = My.Settings.FileDirectory

        For FileCount = 1 To TempData
            Filename = "SCOPE" & Convert.ToString(FileCount) & ".bmp"

            Me.Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {My.Resources.str_Downloading_scope_file & " " & FileCount.ToString & " " & My.Resources.str_of & " " & TempData.ToString & " to " & DestDirect, Me.TSB_ConnectionStatus.Bounds.X - 50, Me.TSB_ConnectionStatus.Bounds.Y + 30})

            ' The whole image must be buffered from position 0 before any byte is copied.
            Do Until Me.SerialPortData.GetWriteIndex >= 65120
                If SerialPort1 Is Nothing Then Exit Sub
                Me.GetNewBytes(False)
                My.Application.DoEvents()
            Loop

            data = 0
            ' k is also advanced twice inside the body, so each pass fills three slots and Next
            ' moves past them. The 195360 slots take exactly 65120 source bytes, written raw as
            ' gray with no ScopeToRGBConvert mapping.
            For k As Integer = 0 To 195359
                temp = Me.SerialPortData.Read(data)
                data += 1

                rgb24(k) = temp
                k += 1

                rgb24(k) = temp
                k += 1

                rgb24(k) = temp

            Next

            ' The image is removed only after all 65120 bytes are copied, so the next image again
            ' starts at position 0.
            Me.SerialPortData.Remove(0, 65120)

            Try
                ' A failed open shows the error and skips to the next image. Its bytes were
                ' already removed above, so that image is lost.
                bw = New System.IO.BinaryWriter(New System.IO.FileStream(IO.Path.Combine(DestDirect, Filename), System.IO.FileMode.Create))
            Catch ex As Exception
                MessageBox.Show(My.Resources.str_Scope_file_could_not_be_saved_System_message_follows & vbCrLf & vbCrLf & ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Continue For
            End Try
            bw.Write(Convert.ToByte(&H42)) 'header stuff
            bw.Write(Convert.ToByte(&H4D)) 'header stuff
            bw.Write(Convert.ToByte(&H56)) 'header stuff
            bw.Write(Convert.ToByte(&HFB)) 'header stuff

            bw.Write(Convert.ToByte(&H2)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H36)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H28)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H28)) 'header stuff
            bw.Write(Convert.ToByte(&H1)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&HDC)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H1)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H18)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H20)) 'header stuff
            bw.Write(Convert.ToByte(&HFB)) 'header stuff

            bw.Write(Convert.ToByte(&H2)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            bw.Write(Convert.ToByte(&H0)) 'header stuff
            bw.Write(Convert.ToByte(&H0)) 'header stuff

            ' The 54 header bytes above are followed by the 195360 pixel bytes in a single write.
            bw.Write(rgb24)
            bw.Close()
        Next

        Me.Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {My.Resources.str_Download_Complete, Me.TSB_ConnectionStatus.Bounds.X, Me.TSB_ConnectionStatus.Bounds.Y + 30})
    End Sub

    ''' <summary>
    ''' Downloads 1056-byte OSA records that start at buffer offset 4 and writes each one unchanged
    ''' to a file named from its first bytes. Offsets into the buffer grow as records are read, and
    ''' nothing is removed from the buffer.
    ''' </summary>
    Public Sub DownloadOSAFiles()
        Dim FileCount As Integer = 0
        Dim NumFiles As Integer
        Dim Files(NumFiles, 1056) As Byte
        Dim fs As System.IO.FileStream
        Dim FileName As String
        Dim enc As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding

        Dim DestDirect As String = My.Settings.FileDirectory

        NumFiles = Me.SerialPortData.Read(FileCount)
        NumFiles <<= 8
        NumFiles = NumFiles Or Me.SerialPortData.Read(FileCount + 1)

        ' The count used is the big-endian value of bytes 2 and 3, because this read replaces the
        ' value built from bytes 0 and 1.
        NumFiles = Me.SerialPortData.Read(FileCount + 2)
        NumFiles <<= 8
        NumFiles = NumFiles Or Me.SerialPortData.Read(FileCount + 3)

        FileCount = FileCount + 4
        For i As Integer = 0 To NumFiles - 1
            Dim Name(13) As Byte
            Me.Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {"Downloading OSA file " & (i + 1).ToString & " of " & NumFiles.ToString, Me.TSB_ConnectionStatus.Bounds.X, Me.TSB_ConnectionStatus.Bounds.Y + 30})

            ' Waits until the 1056 bytes of the current record, counted from offset FileCount, are
            ' buffered.
            Do Until (Me.SerialPortData.GetWriteIndex - FileCount >= 1056)
                If SerialPort1 Is Nothing Then Exit Sub
                Me.GetNewBytes(False)
                My.Application.DoEvents()
            Loop
            Dim ByteArray(1056) As Byte
            ByteArray = Me.SerialPortData.Read(FileCount, 1056)
            FileCount = FileCount + 1056
            ' The name is up to 13 bytes and ends at the first zero byte. Name has 14 slots, so
            ' unused slots stay zero and the Trim below removes them.
            For s As Integer = 0 To 12
                If ByteArray(s) = &H0 Then Exit For
                Name(s) = ByteArray(s)
            Next
            FileName = enc.GetString(Name)
            FileName = FileName.Trim(CType(vbNullChar, Char))
            FileName = ToLocalFileName(FileName)

            Try
                ' The whole record, name bytes included, is written, and an existing file of that
                ' name is replaced. An empty name leaves the path ending in the separator, so
                ' File.Create throws and the loop stops.
                Dim fnc As String = DestDirect & "\" & FileName
                fs = System.IO.File.Create(fnc)
                fs.Write(ByteArray, 0, 1056)
                fs.Close()
                fs.Dispose()
            Catch ex As Exception
                MessageBox.Show("An error occured while saving the file. System message follows:" & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit For
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Follows the same flow as DownloadOSAFiles with 320-byte records: the count comes from bytes
    ''' 2 and 3, records start at offset 4, and each file is named from its first 13 bytes.
    ''' </summary>
    Public Sub DownloadCWDMFiles()
        Dim FileCount As Integer = 0
        Dim NumFiles As Integer
        Dim Files(NumFiles, 318) As Byte
        Dim fs As System.IO.FileStream
        Dim FileName As String
        Dim enc As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding

        Dim DestDirect As String = My.Settings.FileDirectory

        NumFiles = Me.SerialPortData.Read(FileCount)
        NumFiles <<= 8
        NumFiles = NumFiles Or Me.SerialPortData.Read(FileCount + 1)

        NumFiles = Me.SerialPortData.Read(FileCount + 2)
        NumFiles <<= 8
        NumFiles = NumFiles Or Me.SerialPortData.Read(FileCount + 3)

        FileCount = FileCount + 4
        For i As Integer = 0 To NumFiles - 1
            Dim Name(13) As Byte
            Me.Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), {"Downloading OSA file " & (i + 1).ToString & " of " & NumFiles.ToString, Me.TSB_ConnectionStatus.Bounds.X, Me.TSB_ConnectionStatus.Bounds.Y + 30})


            ' Waits for the current 320-byte record past offset FileCount before it is read.
            Do Until (Me.SerialPortData.GetWriteIndex - FileCount >= 320)
                If SerialPort1 Is Nothing Then Exit Sub
                Me.GetNewBytes(False)
                My.Application.DoEvents()
            Loop

            Dim ByteArray(320) As Byte
            ByteArray = Me.SerialPortData.Read(FileCount, 320)
            FileCount = FileCount + 320
            For s As Integer = 0 To 12
                If ByteArray(s) = &H0 Then Exit For
                Name(s) = ByteArray(s)
            Next
            FileName = enc.GetString(Name)
            FileName = FileName.Trim(CType(vbNullChar, Char))
            FileName = ToLocalFileName(FileName)

            Try
                Dim fnc As String = DestDirect & "\" & FileName
                fs = System.IO.File.Create(fnc)
                fs.Write(ByteArray, 0, 320)
                fs.Close()
                fs.Dispose()
            Catch ex As Exception
                MessageBox.Show("An error occured while saving the file. System message follows:" & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit For
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Swaps each character that the platform forbids in file names for an underscore. For example,
    ''' A/B becomes A_B. Empty input comes back empty.
    ''' </summary>
    Private Function ToLocalFileName(ByVal name As String) As String
        Dim chars As Char() = name.ToCharArray()
        Dim invalid As Char() = System.IO.Path.GetInvalidFileNameChars()
        For i As Integer = 0 To chars.Length - 1
            If Array.IndexOf(invalid, chars(i)) >= 0 Then chars(i) = "_"c
        Next
        Dim result As New String(chars)
        ' A name made only of dots would mean the current or parent folder, so the dots become
        ' underscores. For example, ... becomes ___.
        If result.Length > 0 AndAlso result.Trim("."c).Length = 0 Then
            result = result.Replace("."c, "_"c)
        End If
        Return result
    End Function

    ''' <summary>
    ''' Always adds a counter, even when the plain name is free: C:\T\a.TRC gives C:\T\a_1.TRC, then
    ''' a_2.TRC, and so on, until the name is unused.
    ''' </summary>
    Public Function GetUniqueFilePath(ByVal Path As String) As String
        Dim Counter As Integer = 1
        Dim ImagePath As String
        Dim absoPath As String

        ' Keeps the text before the file name, including the trailing separator, so the new name
        ' can be joined to it directly.
        absoPath = Path.Remove(Path.IndexOf(System.IO.Path.GetFileName(Path)))

        ImagePath = absoPath & System.IO.Path.GetFileNameWithoutExtension(Path) & "_" & Counter.ToString & System.IO.Path.GetExtension(Path)

        Do While My.Computer.FileSystem.FileExists(ImagePath) = True
            Counter += 1
            ImagePath = absoPath & System.IO.Path.GetFileNameWithoutExtension(Path) & "_" & Counter.ToString & System.IO.Path.GetExtension(Path)
        Loop

        Return ImagePath
    End Function

    ''' <summary>
    ''' Turns a raw instrument file into a tagged text trace in which each value sits between [Tag]
    ''' and [/Tag] lines. Samples come from the start of FileData and settings from a block that
    ''' starts 1056 bytes before FileSize. An existing target is never overwritten, because a
    ''' numbered name is chosen instead.
    ''' </summary>
    Public Sub SaveOTDRFileFromOVXAInstrumentFile(ByVal NewFilePath As String, ByVal FileData As Byte(), ByVal FileSize As Integer)
        If My.Computer.FileSystem.FileExists(NewFilePath) Then
            NewFilePath = Me.GetUniqueFilePath(NewFilePath)
        End If

        ' o is the offset of the settings block. Each field below is read at a fixed distance from
        ' it.
        Dim o As Object = FileSize - 1056

        Dim st As IO.StreamWriter = New IO.StreamWriter(NewFilePath, False)
        ' The sample count is a big-endian 32-bit value in bytes 4 to 7. Samples follow from byte
        ' 8.
        Dim numSamp As Integer = FileData(4)
        numSamp <<= 8
        numSamp = numSamp Or FileData(5)
        numSamp <<= 8
        numSamp = numSamp Or FileData(6)
        numSamp <<= 8
        numSamp = numSamp Or FileData(7)

        st.WriteLine("[OVXA Trace File]")

        ' The name takes up to 16 bytes and ends at the first zero byte.
        Dim t(15) As Char
        For c As Integer = 0 To 15
            If FileData(o + c) = Nothing Then
                Array.Resize(t, c)
                Exit For
            End If
            t(c) = ChrW(FileData(o + c))
        Next
        Dim str As String
        str = New String(t)
        str = str.Trim()
        st.WriteLine("[Name]")
        st.WriteLine(str)
        st.WriteLine("[/Name]")

        ' Two-byte fields here are big-endian, with the high byte first.
        Dim wavelength As Integer = FileData(o + 17)
        wavelength <<= 8
        wavelength = wavelength Or FileData(o + 18)
        st.WriteLine("[Wavelength]")
        st.WriteLine(wavelength)
        st.WriteLine("[/Wavelength]")

        Dim ior As Integer = FileData(o + 19)
        ior <<= 8
        ior = ior Or FileData(o + 20)
        st.WriteLine("[IOR]")
        st.WriteLine(ior)
        st.WriteLine("[/IOR]")

        Dim pulse As String = ""
        Dim pw As Integer = FileData(o + 21)
        ' Pulse, range and resolution codes map to fixed texts. A code not listed writes an empty
        ' line between the tags.
        If pw = &H0 Then pulse = "5ns"
        If pw = &H1 Then pulse = "10ns"
        If pw = &H2 Then pulse = "30ns"
        If pw = &H3 Then pulse = "100ns"
        If pw = &H4 Then pulse = "300ns"
        If pw = &H5 Then pulse = "1000ns"
        If pw = &H6 Then pulse = "3000ns"
        If pw = &H7 Then pulse = "10000ns"
        If pw = &H8 Then pulse = "20000ns"

        st.WriteLine("[PulseWidth]")
        st.WriteLine(pulse)
        st.WriteLine("[/PulseWidth]")

        Dim rge As String = ""
        Dim ygp As Integer = FileData(o + 22)
        If ygp = &H0 Then rge = "1km"
        If ygp = &H1 Then rge = "4km"
        If ygp = &H2 Then rge = "16km"
        If ygp = &H3 Then rge = "64km"
        If ygp = &H4 Then rge = "256km"
        If ygp = &H5 Then rge = "128km"
        If ygp = &H6 Then rge = "250m"

        st.WriteLine("[Range]")
        st.WriteLine(rge)
        st.WriteLine("[/Range]")

        Dim resolution As String = ""
        Dim resis As Integer = FileData(o + 23)
        If resis = &H0 Then resolution = "Low"
        If resis = &H1 Then resolution = "High"

        st.WriteLine("[Resolution]")
        st.WriteLine(resolution)
        st.WriteLine("[/Resolution]")

        Dim numAve As Integer = FileData(o + 24)
        numAve <<= 8
        numAve = numAve Or FileData(o + 25)
        st.WriteLine("[Averages]")
        st.WriteLine(numAve)
        st.WriteLine("[/Averages]")

        Dim currAve As Integer = FileData(o + 26)
        currAve <<= 8
        currAve = currAve Or FileData(o + 27)
        st.WriteLine("[CurrentAverage]")
        st.WriteLine(currAve)
        st.WriteLine("[/CurrentAverage]")

        Dim ZeroOffset As Integer = FileData(o + 30)
        ZeroOffset <<= 8
        ZeroOffset = ZeroOffset Or FileData(o + 31)
        st.WriteLine("[ZeroOffset]")
        st.WriteLine(ZeroOffset)
        st.WriteLine("[/ZeroOffset]")

        ' The time stamp bytes are stored in the order hour, minute, year, month, day.
        Dim StampHRS As Integer = FileData(o + 32)
        Dim StampMIN As Integer = FileData(o + 33)
        Dim StampYRS As Integer = FileData(o + 34)
        Dim StampMTH As Integer = FileData(o + 35)
        Dim StampDY As Integer = FileData(o + 36)

        Dim NewDTS As Date
        ' The date is built as year/month/day hour:minute and parsed with that exact layout. If
        ' parsing fails, the current time is written, so the tag always holds a date.
        Try
            NewDTS = Date.ParseExact(StampYRS.ToString & "/" & StampMTH.ToString & "/" & StampDY.ToString & " " & StampHRS.ToString & ":" & StampMIN.ToString, "y/M/d H:m", System.Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            NewDTS = Now
        End Try

        st.WriteLine("[TimeStamp]")
        st.WriteLine(NewDTS)
        st.WriteLine("[/TimeStamp]")


        st.WriteLine("[TraceData]")
        ' The loop runs from 0 to numSamp, so numSamp + 1 values are written. For example, numSamp
        ' 4 reads bytes 8 to 17 as five big-endian 16-bit values.
        For X As Integer = 0 To numSamp
            Dim yval As Integer = FileData(X * 2 + 8)
            yval <<= 8
            yval = yval Or FileData(X * 2 + 9)
            st.WriteLine(yval)
        Next

        st.WriteLine("[/TraceData]")


        'string stuff
        Dim tm(99) As Char
        ' Notes are up to 100 bytes starting at o + 100 and end at the first 0xFF byte. That slot
        ' and any later ones are left as NUL characters.
        For c As Integer = 0 To 99
            If FileData(o + 100 + c) = &HFF Then
                tm(c) = vbNullChar
                Exit For
            End If
            tm(c) = ChrW(FileData(o + 100 + c))
        Next
        Dim strs As String
        strs = New String(tm)
        strs = strs.Trim()
        st.WriteLine("[Header_Notes]")
        st.WriteLine(strs)
        st.WriteLine("[/Header_Notes]")

        st.WriteLine("[/OVXA Trace File]")
        st.Close()
    End Sub

#End Region

#End Region

End Class
