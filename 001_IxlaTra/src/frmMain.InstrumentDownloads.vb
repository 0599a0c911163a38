Partial Public Class frmMain
    Inherits System.Windows.Forms.Form


#Region "Print"

    ''' <summary>
    ''' Picks the report by the selected tab: 0 prints the OTDR report, 1 the OSA report and 2 the
    ''' LTS report. Any other index matches no case and prints nothing.
    ''' </summary>
    Public Sub Print()
        Select Case Tab_Control.SelectedIndex
            Case 0
                OTDR_Print()
            Case 1
                OSA_Print()
            Case 2
                LTS_Print(False, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same tab-to-report mapping as Print, but opens a preview window instead of sending
    ''' anything to the printer.
    ''' </summary>
    Public Sub PrintPreview()
        Select Case Tab_Control.SelectedIndex
            Case 0
                OTDR_PrintPreview()
            Case 1
                OSA_PrintPreview()
            Case 2
                LTS_PrintPreview()
        End Select
    End Sub

    Public Sub OTDR_Print(Optional ByVal DifferentSettings As Boolean = False,
                          Optional ByVal PrintSettings As Drawing.Printing.PrinterSettings = Nothing)

        ' PrintClass is declared without a type, so it is an Object and the PrintDocument access
        ' below is late-bound. It works with either clsPrintTrend or clsPrintOTDRNew as long as
        ' each exposes a PrintDocument member.
        Dim PrintClass


        ' PrimaryTrace is read right below, so a report needs at least one loaded trace.
        If OTDR.Graph.LoadedTraces.Count = 0 Then
            MessageBox.Show("There are no traces loaded to the graph. At least one trace must be loaded to the graph to print a report.",
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Trend files and ordinary traces get different report classes. Both are built from the
        ' primary trace's file path.
        If OTDR.Graph.PrimaryTrace.TrendData.TrendFile Then
            PrintClass = New clsPrintTrend(OTDR.Graph.PrimaryTrace.FilePath)
        Else
            PrintClass = New clsPrintOTDRNew(OTDR.Graph.PrimaryTrace.FilePath)
        End If

        ' Asks for the standard print dialog rather than the extended one before it is shown.
        PrintDialog1.UseEXDialog = False

        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The printer the user chose is copied onto the report's document before printing.
            ' Cancelling the dialog skips printing altogether.
            PrintClass.PrintDocument.PrinterSettings = PrintDialog1.PrinterSettings
            PrintDialog1.Document = PrintClass.PrintDocument

            PrintDialog1.Document.Print()
        End If

    End Sub

    Public Sub OTDR_PrintPreview()

        Dim PrintClass

        ' With no trace loaded, the preview falls back to the files selected in the file list and
        ' shows them as a trend report. An error appears only when both the graph and the
        ' selection are empty.
        If OTDR.Graph.LoadedTraces.Count = 0 Then

            If ListView_FileList.SelectedItems.Count = 0 Then
                MessageBox.Show("There are no traces loaded to the graph. At least one trace must be loaded to the graph to print a report.",
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Dim Files As New List(Of String)

            For Each Item As ListViewItem In ListView_FileList.SelectedItems
                ' Each item's Name, not its visible text, is passed to clsPrintTrend as the file
                ' entry.
                Files.Add(Item.Name)
            Next

            Dim PrintClass2 As New clsPrintTrend(Files)

            PrintPreviewDialog1.Document = PrintClass2.PrintDocument
            PrintPreviewDialog1.ShowDialog()

            ' Returns here so that the primary-trace code below, which needs a loaded trace, is
            ' never reached on this path.
            Exit Sub
        End If

        If OTDR.Graph.PrimaryTrace.TrendData.TrendFile Then
            PrintClass = New clsPrintTrend(OTDR.Graph.PrimaryTrace.FilePath)
        Else
            PrintClass = New clsPrintOTDRNew(OTDR.Graph.PrimaryTrace.FilePath)
        End If

        PrintPreviewDialog1.Document = PrintClass.PrintDocument
        PrintPreviewDialog1.ShowDialog()

    End Sub

    ''' <summary>
    ''' Builds one trend report that covers every file selected in the file list and prints it after
    ''' the user confirms a printer.
    ''' </summary>
    Public Sub OTDR_PrintBatch()

        Dim Files As New List(Of String)
        Dim PrintClass As clsPrintTrend

        If ListView_FileList.SelectedItems.Count = 0 Then
            MessageBox.Show("No files are selected. In order to perform a batch print at least " &
                            "one file must be selected in the file list." & vbCrLf & vbCrLf & "To select multiple " &
                            "files in the file list simply hold the control key while clicking each file.",
                            "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        For Each Item As ListViewItem In ListView_FileList.SelectedItems
            Files.Add(Item.Name)
        Next

        PrintClass = New clsPrintTrend(Files)

        If PrintDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The printer settings are copied to the document only when the dialog returns OK.
            PrintClass.PrintDocument.PrinterSettings = PrintDialog1.PrinterSettings

            PrintDialog1.UseEXDialog = False

            PrintDialog1.Document = PrintClass.PrintDocument
            PrintDialog1.Document.Print()

        End If

        ' This runs whether the user printed or cancelled, so the graph is cleared after every
        ' batch attempt that passed the selection check.
        ClearTraces()

    End Sub

#End Region


#Region "Serial Port Download Functions"

    ''' <summary>
    ''' Receives one scope image from the serial buffer and saves it as a 240 × 200 bitmap. The
    ''' stream it expects is one length byte, then a name field of that many bytes (zero-terminated
    ''' if the name is shorter), then a 4-byte big-endian payload size, then the payload at three
    ''' bytes per pixel.
    ''' </summary>
    Public Sub Download5100SCPFile()

        Dim FileBytes(1) As Byte
        Dim Packet As Byte = 0

        Dim BytesLeft As Integer = 0
        Dim BytesToDownload As Integer = 0

        Dim FileName As String
        Dim SaveFolder As String
        Dim FilePath As String
        Dim i As Integer

        Dim Trid(1) As Byte

        ' Invoke runs the tooltip update on the form's thread.
        Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), "Downloading Scope file", TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30, 60000)
        SaveFolder = My.Settings.FileDirectory

        ' The first buffered byte is the length of the name field, so the field is at most 255
        ' bytes. Remove(0, 0) drops only that byte, which shifts the name field to index 0.
        BytesToDownload = SerialPortData.Read(0)
        SerialPortData.Remove(0, 0)

        Array.Resize(FileBytes, BytesToDownload)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesToDownload + 4)
            ' Polls until the whole name field and the 4 size bytes have arrived. If the port is
            ' gone meanwhile, the method returns without saving, and the buffered bytes stay where
            ' they are.
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        ' Copies name bytes up to the first zero. Afterwards i holds the zero's index, or
        ' BytesToDownload if no zero occurs; for example, a 10-byte field holding "SCOPE1" and
        ' four zeros gives i = 6.
        For i = 0 To BytesToDownload - 1

            Packet = SerialPortData.Read(i)

            If Packet = 0 Then
                Exit For
            Else
                FileBytes(i) = Packet
            End If

        Next

        ' Removes the whole name field, padding included, because Remove's end index is inclusive.
        ' The size header now starts at index 0.
        SerialPortData.Remove(0, BytesToDownload - 1)
        ' From here on, BytesToDownload holds the real length of the name rather than the length
        ' of the field.
        BytesToDownload = i

        'Get file size
        BytesLeft = SerialPortData.Read(0)
        ' The size is assembled big-endian: the bytes 00 02 32 80 give 0x00023280 = 144000, which
        ' is exactly 240 × 200 × 3.
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(1)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(2)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(3)

        ' Drops the 4 size bytes so the payload begins at index 0.
        SerialPortData.Remove(0, 3)

        Array.Resize(Trid, BytesLeft)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesLeft)
            ' Waits until the whole payload is in the buffer before any of it is copied.
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For i = 0 To BytesLeft - 1

            Trid(i) = SerialPortData.Read(i)

        Next

        ' Clears the payload from the buffer so that the next message starts at index 0.
        SerialPortData.Remove(0, BytesLeft - 1)

        ' Trims FileBytes to the name's length so that trailing zero bytes do not end up in the
        ' filename.
        Array.Resize(FileBytes, BytesToDownload)

        FileName = System.Text.Encoding.ASCII.GetString(FileBytes)

        ' The device's name plus ".bmp" is joined to the save folder. A received name that points
        ' outside that folder is rejected by PathInFolder at save time.
        FilePath = IO.Path.Combine(SaveFolder, FileName & ".bmp")

        Invoke(New HideConnectionToolTip_Delegate(AddressOf HideConnectionToolTip))

        ' The canvas is fixed at 240 × 200, so the payload fits only when BytesLeft is at most
        ' 144000.
        Dim bmp As New Bitmap(240, 200, Drawing.Imaging.PixelFormat.Format24bppRgb)

        ' i advances by 3 on each pass (the loop's own step plus the i = i + 2 below), so each
        ' pass reads one three-byte pixel.
        For i = 0 To BytesLeft - 1

            ' Because i is always a multiple of 3, i / 3 is exact: i = 723 gives pixel 241, so y =
            ' 1 and x = 1.
            Dim y As Integer = Math.Floor(i / 3 / 240)
            Dim x As Integer = (i / 3) - y * 240

            ' The payload bytes are taken in red, green, blue order, and every pixel is fully
            ' opaque.
            bmp.SetPixel(x, y, Color.FromArgb(255, Trid(i), Trid(i + 1), Trid(i + 2)))

            i = i + 2

        Next

        ' A failed save, including a path rejected by PathInFolder, is shown in a message box. The
        ' payload has already been removed from the buffer in either case.
        Try
            bmp.Save(PathInFolder(SaveFolder, FilePath), Drawing.Imaging.ImageFormat.Bmp)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Checks that FilePath resolves to a location inside Folder and returns FilePath unchanged.
    ''' Otherwise it throws UnauthorizedAccessException, which the callers' Try blocks show as a
    ''' message.
    ''' </summary>
    Private Shared Function PathInFolder(ByVal Folder As String, ByVal FilePath As String) As String
        ' The trailing separator makes the prefix test match whole folder names. With Folder
        ' "C:\Data", "C:\DataX\a.lts" fails while "C:\Data\a.lts" passes.
        Dim Base As String = IO.Path.GetFullPath(Folder).TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
        Dim Full As String = IO.Path.GetFullPath(FilePath)
        If Not Full.StartsWith(Base, StringComparison.OrdinalIgnoreCase) Then
            Throw New UnauthorizedAccessException("The path """ & FilePath & """ lies outside the folder """ & Folder & """.")
        End If
        Return FilePath
    End Function

    ''' <summary>
    ''' Uses the same length, name, size and payload protocol as Download5100SCPFile. The difference
    ''' is that the payload is written as-is to a ".lts" file, which is then listed in the file
    ''' list.
    ''' </summary>
    Public Sub Download7000ALTSFile()

        Dim FileBytes(1) As Byte
        Dim Packet As Byte = 0

        Dim BytesLeft As Integer = 0
        Dim BytesToDownload As Integer = 0

        Dim FileName As String
        Dim SaveFolder As String
        Dim FilePath As String
        Dim i As Integer

        Dim Trid(1) As Byte

        Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), "Downloading LTS file", TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30, 60000)
        SaveFolder = My.Settings.FileDirectory

        BytesToDownload = SerialPortData.Read(0)
        SerialPortData.Remove(0, 0)

        Array.Resize(FileBytes, BytesToDownload)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesToDownload + 4)
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For i = 0 To BytesToDownload - 1

            Packet = SerialPortData.Read(i)

            If Packet = 0 Then
                Exit For
            Else
                FileBytes(i) = Packet
            End If

        Next

        SerialPortData.Remove(0, BytesToDownload - 1)
        BytesToDownload = i

        'Get file size
        BytesLeft = SerialPortData.Read(0)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(1)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(2)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(3)

        SerialPortData.Remove(0, 3)

        Array.Resize(Trid, BytesLeft)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesLeft)
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While


        For i = 0 To BytesLeft - 1

            Trid(i) = SerialPortData.Read(i)


        Next

        SerialPortData.Remove(0, BytesLeft - 1)

        Array.Resize(FileBytes, BytesToDownload)

        FileName = System.Text.Encoding.ASCII.GetString(FileBytes)

        FilePath = IO.Path.Combine(SaveFolder, FileName & ".lts")

        Invoke(New HideConnectionToolTip_Delegate(AddressOf HideConnectionToolTip))

        Try
            ' The raw payload bytes are written unchanged.
            System.IO.File.WriteAllBytes(PathInFolder(SaveFolder, FilePath), Trid)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        ' The entry is added on the form's thread after the save attempt, whatever its outcome.
        Invoke(New Action(Of String)(AddressOf FileList_AddNewEntry), FilePath) ' on the window's thread (Mono)

    End Sub

    ''' <summary>
    ''' Follows the same message protocol as the LTS download, but saves a ".sor" file and reads 41
    ''' fewer payload bytes than the size field states.
    ''' </summary>
    Public Sub Download7000ASORFile()

        Dim FileBytes(1) As Byte
        Dim Packet As Byte = 0

        Dim BytesLeft As Integer = 0
        Dim BytesToDownload As Integer = 0

        Dim FileName As String
        Dim SaveFolder As String
        Dim FilePath As String
        Dim i As Integer

        Dim Trid(1) As Byte

        Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), "Downloading trace", TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30, 60000)
        SaveFolder = My.Settings.FileDirectory

        BytesToDownload = SerialPortData.Read(0)
        SerialPortData.Remove(0, 0)

        Array.Resize(FileBytes, BytesToDownload)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesToDownload + 4)
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For i = 0 To BytesToDownload - 1

            Packet = SerialPortData.Read(i)

            If Packet = 0 Then
                Exit For
            Else
                FileBytes(i) = Packet
            End If

        Next

        SerialPortData.Remove(0, BytesToDownload - 1)
        BytesToDownload = i

        'Get file size
        BytesLeft = SerialPortData.Read(0)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(1)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(2)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(3)

        ' The number of payload bytes read is the size field minus 41; for example, a field value
        ' of 1041 means 1000 bytes are read and saved.
        BytesLeft = BytesLeft - 41

        SerialPortData.Remove(0, 3)

        Array.Resize(Trid, BytesLeft)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesLeft)
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For i = 0 To BytesLeft - 1

            Trid(i) = SerialPortData.Read(i)

        Next

        SerialPortData.Remove(0, BytesLeft - 1)

        Array.Resize(FileBytes, BytesToDownload)

        FileName = System.Text.Encoding.ASCII.GetString(FileBytes)

        FilePath = IO.Path.Combine(SaveFolder, FileName & ".sor")

        Invoke(New HideConnectionToolTip_Delegate(AddressOf HideConnectionToolTip))

        Try
            System.IO.File.WriteAllBytes(PathInFolder(SaveFolder, FilePath), Trid)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Invoke(New Action(Of String)(AddressOf FileList_AddNewEntry), FilePath) ' on the window's thread (Mono)

    End Sub

    ''' <summary>
    ''' Handles a project message, which carries only a length byte and a name field, with no size
    ''' header or payload. It creates a folder of that name under the save folder and makes that
    ''' folder the new save folder.
    ''' </summary>
    Public Sub Download7000APJTFile()

        Dim FileBytes(1) As Byte
        Dim Packet As Byte = 0

        Dim BytesToDownload As Integer = 0

        Dim FileName As String
        Dim SaveFolder As String = My.Settings.FileDirectory
        Dim FilePath As String
        Dim i As Integer

        Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), "Starting project download", TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30)

        BytesToDownload = SerialPortData.Read(0)
        SerialPortData.Remove(0, 0)

        Array.Resize(FileBytes, BytesToDownload)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesToDownload)
            ' Waits only for the name field, since no size header follows it in this message.
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For i = 0 To BytesToDownload - 1

            Packet = SerialPortData.Read(i)

            If Packet = 0 Then
                Exit For
            Else
                FileBytes(i) = Packet
            End If

        Next

        SerialPortData.Remove(0, BytesToDownload - 1)
        BytesToDownload = i

        Array.Resize(FileBytes, BytesToDownload)
        FileName = System.Text.Encoding.ASCII.GetString(FileBytes)

        ' The trailing separator means the stored directory always ends with a separator.
        FilePath = IO.Path.Combine(SaveFolder, FileName) & IO.Path.DirectorySeparatorChar
        ' CreateDirectory is outside any Try block, so a path rejected by PathInFolder, or an IO
        ' error, propagates to the caller.
        System.IO.Directory.CreateDirectory(PathInFolder(SaveFolder, FilePath))

        ' The other download methods read My.Settings.FileDirectory as their save folder, so later
        ' downloads land inside this project folder.
        My.Settings.FileDirectory = FilePath
        ' Both lists are refreshed on the form's thread so that the new folder appears.
        Invoke(New MethodInvoker(AddressOf ProjectList_Refresh))
        Invoke(New MethodInvoker(AddressOf FileList_Refresh))

    End Sub

    ''' <summary>
    ''' Uses the same scope-image protocol and bitmap decoding as Download5100SCPFile, and also adds
    ''' the saved file to the file list.
    ''' </summary>
    Public Sub Download7000ASCPFile()

        Dim FileBytes(1) As Byte
        Dim Packet As Byte = 0

        Dim BytesLeft As Integer = 0
        Dim BytesToDownload As Integer = 0

        Dim FileName As String
        Dim SaveFolder As String
        Dim FilePath As String
        Dim i As Integer

        Dim Trid(1) As Byte

        Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), "Downloading Scope file", TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30, 60000)
        SaveFolder = My.Settings.FileDirectory

        BytesToDownload = SerialPortData.Read(0)
        SerialPortData.Remove(0, 0)

        Array.Resize(FileBytes, BytesToDownload)

        While Not (SerialPortData.GetWriteIndex >= BytesToDownload + 4)
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        Dim curByte As Byte

        For i = 0 To BytesToDownload - 1

            curByte = SerialPortData.Read(i)
            ' A nonzero byte converts to True here, so the loop stops at the first zero, just like
            ' the Packet = 0 test in the other methods.
            If curByte Then
                FileBytes(i) = curByte
            Else
                Exit For
            End If

        Next

        SerialPortData.Remove(0, BytesToDownload - 1)

        BytesToDownload = i

        'Get file size
        BytesLeft = SerialPortData.Read(0)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(1)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(2)
        BytesLeft = BytesLeft << 8
        BytesLeft = BytesLeft Or SerialPortData.Read(3)

        SerialPortData.Remove(0, 3)

        Array.Resize(Trid, BytesLeft)

        'Get the rest of the data
        While Not (SerialPortData.GetWriteIndex >= BytesLeft)
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For i = 0 To BytesLeft - 1

            Trid(i) = SerialPortData.Read(i)

        Next

        SerialPortData.Remove(0, BytesLeft - 1)

        Array.Resize(FileBytes, BytesToDownload)

        FileName = System.Text.Encoding.ASCII.GetString(FileBytes)

        FilePath = IO.Path.Combine(SaveFolder, FileName & ".bmp")

        Invoke(New HideConnectionToolTip_Delegate(AddressOf HideConnectionToolTip))

        Dim bmp As New Bitmap(240, 200, Drawing.Imaging.PixelFormat.Format24bppRgb)

        For i = 0 To BytesLeft - 1

            Dim y As Integer = Math.Floor(i / 3 / 240)
            Dim x As Integer = (i / 3) - y * 240

            bmp.SetPixel(x, y, Color.FromArgb(255, Trid(i), Trid(i + 1), Trid(i + 2)))

            i = i + 2

        Next

        Try
            bmp.Save(PathInFolder(SaveFolder, FilePath), Drawing.Imaging.ImageFormat.Bmp)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' The entry is added on the form's thread after the save attempt.
        Invoke(New Action(Of String)(AddressOf FileList_AddNewEntry), FilePath) ' on the window's thread (Mono)

    End Sub

    ''' <summary>
    ''' Receives a batch of OSA traces as fixed 156-byte records and saves each one under the name
    ''' stored in its first bytes. Unlike the single-file downloads, it walks the buffer with the
    ''' DataPoint offset instead of removing bytes as it goes.
    ''' </summary>
    Public Sub Download7800OSAFiles()
        Dim NumBytesToRead As Integer
        Dim TotalNumberOfOSATracesToDownload As Integer
        Dim DataPoint As Integer = 0
        Dim SerialData(TotalNumberOfOSATracesToDownload, 156) As Byte
        Dim fs As System.IO.FileStream

        Dim FileName As String
        Dim asciiEncoding As New System.Text.ASCIIEncoding()
        Dim SaveFolder As String = My.Settings.FileDirectory

        ' The header holds two big-endian 2-byte fields, first a byte count and then the number of
        ' traces; for example, 00 03 in the second field means three traces.
        NumBytesToRead = SerialPortData.Read(DataPoint)
        NumBytesToRead = NumBytesToRead << 8
        NumBytesToRead = NumBytesToRead Or SerialPortData.Read(DataPoint + 1)

        TotalNumberOfOSATracesToDownload = SerialPortData.Read(DataPoint + 2)
        TotalNumberOfOSATracesToDownload = TotalNumberOfOSATracesToDownload << 8
        TotalNumberOfOSATracesToDownload = TotalNumberOfOSATracesToDownload Or SerialPortData.Read(DataPoint + 3)

        ' The records begin right after the 4 header bytes.
        DataPoint += 4

        For Trace As Integer = 0 To TotalNumberOfOSATracesToDownload - 1
            Dim TmpFileNameByte(13) As Byte

            ' The progress text counts traces from 1, for example "2 of 3".
            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), "Downloading OSA file " & (Trace + 1).ToString & " of " &
                       TotalNumberOfOSATracesToDownload.ToString, TSB_ConnectionStatus.Bounds.X,
                   TSB_ConnectionStatus.Bounds.Y + 30)

            'Collect the data from the serial buffer.
            While (SerialPortData.GetWriteIndex() - DataPoint) < 156
                ' Waits until a whole record lies beyond DataPoint. The second record starts at
                ' 160, so it needs the write index to reach 316.
                If SerialPort1 Is Nothing Then Exit Sub
                GetNewBytes(False)
                My.Application.DoEvents()
            End While
            Dim temp(156) As Byte
            ' The 156-byte record comes back as an array, which replaces the array declared on the
            ' line above.
            temp = SerialPortData.Read(DataPoint, 156)
            DataPoint += 156

            'Collect the filename from the serial data.
            For i As Integer = 0 To 12
                ' The filename is the record's first bytes up to a zero, at most 13 of them.
                ' TmpFileNameByte has 14 slots, so the unused ones stay zero.
                If temp(i) = 0 Then
                    Exit For
                End If
                TmpFileNameByte(i) = temp(i)
            Next

            'Convert the filename from byte array to a string
            FileName = asciiEncoding.GetString(TmpFileNameByte)
            ' Trailing zero padding is trimmed from the decoded string.
            FileName = FileName.Trim(Chr(0))

            Try
                ' The file is saved under the bare name with no extension and holds the whole
                ' record, name bytes included.
                fs = System.IO.File.Create(PathInFolder(SaveFolder, IO.Path.Combine(SaveFolder, FileName)))
                fs.Write(temp, 0, 156)
                fs.Close()
                fs.Dispose()
            Catch ex As Exception
                MessageBox.Show("An error occured while saving the file. System message follows:" &
                            vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' A failed save ends the whole batch, and the later records are left unread.
                Exit For
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Receives several scope images. Each arrives as 65120 single-byte grey levels, which are
    ''' expanded to three equal channel bytes and written after a fixed header as SCOPE1.bmp,
    ''' SCOPE2.bmp and so on.
    ''' </summary>
    Public Sub Download7800ScopeFiles()
        Dim Data_Pnt As Integer = 0
        Dim Data_Marker As Integer = 0
        Dim fs As IO.BinaryWriter
        Dim FileName As String
        Dim X As Integer
        Dim Cnt As Integer = 0
        Dim ScopeFileData(195359) As Byte

        ' The first byte is the file count. A count of 0 skips the loop and only shows the
        ' completion message.
        Dim NumberOfFiles As Integer = SerialPortData.Read(0)
        SerialPortData.Remove(0)

        Dim SaveFolder As String = My.Settings.FileDirectory


        For FileNumIdx As Integer = 1 To NumberOfFiles

            'Format the filename.
            FileName = "SCOPE" & Convert.ToString(FileNumIdx) & ".bmp"

            Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), "Downloading Scope File " & FileNumIdx.ToString & " of " &
           NumberOfFiles.ToString & " to " & SaveFolder,
           TSB_ConnectionStatus.Bounds.X - 50, TSB_ConnectionStatus.Bounds.Y + 30)

            'Collect the data from the serial buffer.
            While SerialPortData.GetWriteIndex() < 65120
                ' Waits for one file's 65120 bytes counted from index 0, which works because each
                ' file's bytes are removed once they are copied.
                If SerialPort1 Is Nothing Then Exit Sub
                GetNewBytes(False)
                My.Application.DoEvents()
            End While

            Cnt = 0
            Dim B As Integer
            Dim A As Integer = 0
            ' Each source byte is written three times. 65120 passes take Cnt from 0 to 195360,
            ' which fills all 195360 slots of ScopeFileData exactly.
            While Cnt < 195359
                B = SerialPortData.Read(A)
                A += 1
                ScopeFileData(Cnt) = B
                Cnt += 1
                ScopeFileData(Cnt) = B
                Cnt += 1
                ScopeFileData(Cnt) = B
                Cnt += 1
            End While
            ' Remove takes an inclusive end: the file's 65120 bytes are 0 to 65119.
            SerialPortData.Remove(0, 65119)

            'Write the scope file to the disk.
            Try
                ' The name is generated locally rather than received, so it is combined directly
                ' with the save folder.
                fs = New IO.BinaryWriter(New IO.FileStream(IO.Path.Combine(SaveFolder, FileName), IO.FileMode.Create))
            Catch ex As Exception
                MessageBox.Show("Scope file could not be saved, system message follows:" &
                               vbCrLf & vbCrLf & ex.Message,
                               "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' If the file cannot be created, this file is skipped. Its bytes were already
                ' removed, so the next file's data still starts at index 0.
                Continue For
            End Try

            ' The same 54 fixed bytes come before the pixel data in every file.
            fs.Write(Convert.ToByte(66)) 'BM -Bitmap file type
            fs.Write(Convert.ToByte(77)) 'BM -Bitmap file type
            fs.Write(Convert.ToByte(86)) 'VM -Value
            fs.Write(Convert.ToByte(251)) 'VM -Value
            fs.Write(Convert.ToByte(2)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(54)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(40)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(40)) 'VM -Value
            fs.Write(Convert.ToByte(1)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(220)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(1)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(24)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(32)) 'VM -Value
            fs.Write(Convert.ToByte(251)) 'VM -Value
            fs.Write(Convert.ToByte(2)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            fs.Write(Convert.ToByte(0)) 'VM -Value
            ' The expanded pixel data follows the header unchanged.
            fs.Write(ScopeFileData)
            fs.Close()

        Next

        ' This message is shown after the loop whether or not every file was saved.
        Invoke(New UpdateConnectionToolTip_Delegate(AddressOf UpdateConnectionToolTip), "Scope file download complete!", TSB_ConnectionStatus.Bounds.X,
           TSB_ConnectionStatus.Bounds.Y + 30)
    End Sub

    ''' <summary>
    ''' Receives one OSA trace as a fixed 1056-byte record and saves the whole record as
    ''' "&lt;name&gt;.osa".
    ''' </summary>
    Public Sub Download8100OSAFile()
        Dim TmpFileNameByte(16) As Byte
        Dim FileName As String
        Dim SaveFolder As String
        Dim ByteIdx As Integer
        Dim Data(1055) As Byte

        Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), "Downloading file", TSB_ConnectionStatus.Bounds.X,
           TSB_ConnectionStatus.Bounds.Y + 30, 60000)
        SaveFolder = My.Settings.FileDirectory

        'Collect the data from the serial buffer.
        While SerialPortData.GetWriteIndex() < 1056
            ' Waits until the full 1056-byte record is in the buffer.
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For ByteIdx = 0 To 1055
            Data(ByteIdx) = SerialPortData.Read(ByteIdx)
        Next

        ' Removes the record from the buffer; the end index is inclusive, so this covers bytes 0
        ' to 1055.
        SerialPortData.Remove(0, 1055)

        'The filename section of the serial data starts at byte
        'number 32 and is 17 bytes long.
        For ByteIdx = 0 To 16
            Dim TmpData As Byte = Data(ByteIdx + 32)

            If TmpData = 0 Then
                Exit For
            End If

            TmpFileNameByte(ByteIdx) = TmpData
        Next
        ' ByteIdx ends at the position of the first zero, or at 17 if there is none, so the resize
        ' keeps only the name bytes. For example, "TRACE" followed by a zero gives 5.
        Array.Resize(TmpFileNameByte, ByteIdx)

        'Convert the filename from byte array to a string
        FileName = System.Text.Encoding.ASCII.GetString(TmpFileNameByte)

        Dim FilePath As String = IO.Path.Combine(SaveFolder, FileName & ".osa") 'Create full path to file save location

        Invoke(New HideConnectionToolTip_Delegate(AddressOf HideConnectionToolTip)) 'Hide initial progress message

        'Save the OSA trace to the disk.
        Try
            ' The whole record is saved, header and name bytes included.
            System.IO.File.WriteAllBytes(PathInFolder(SaveFolder, FilePath), Data)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

#End Region

End Class
