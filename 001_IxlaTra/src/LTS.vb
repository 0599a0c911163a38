Imports System.IO

''' <summary>
''' One loss-test file held as four byte sections: instrument data, then two optional images and an
''' optional header, each framed by a 10-byte start marker and a 10-byte end marker. With activeFile
''' False, the object parses and saves without touching frmMain.
''' </summary>
Public Class LTS

    ''' <summary>
    ''' When False, every routine that reads or writes frmMain controls returns early or skips that
    ''' part, so files that are not on screen can still be loaded and saved.
    ''' </summary>
    Public activeFile As Boolean
    ' Strings
    Public LoadedFilePath As String = Nothing
    Public HeaderInfo As LTS_Header

    ' 4 Measurements
    Public measurements(3) As LTS_Row

    ' Binary Data
    Private fileData_Instrument() As Byte
    ''' <summary>
    ''' Nothing means the section is absent and saveFile leaves it out. After a load these hold the
    ''' start marker and payload, with the end marker appended again by the loaders.
    ''' </summary>
    Private fileData_Image1() As Byte
    Private fileData_Image2() As Byte
    Private fileData_Header() As Byte

    ' CLASS METHODS

    Public Sub New()
        activeFile = False
        clearAll()
    End Sub

    Public Sub New(_activeFile As Boolean)
        activeFile = _activeFile
        clearAll()
    End Sub


    ''' <summary>
    ''' Only clearHeader does anything when activeFile is False. The byte sections are not reset
    ''' here; loadFile resets them.
    ''' </summary>
    Private Sub clearAll()
        clearGrid()
        clearHeader()
        clearImages()
    End Sub

    Private Sub clearGrid()
        If Not activeFile Then Exit Sub

        ' Clear the dataGrid
        frmMain.LTS_DataGridView.Rows.Clear()
    End Sub

    Private Sub clearHeader()
        ' Clear the header info
        HeaderInfo.Customer = ""
        HeaderInfo._Operator = ""
        HeaderInfo.Company = ""
        HeaderInfo.TestDate = ""
        HeaderInfo.CableID = ""
        HeaderInfo.FiberID = ""
        HeaderInfo.CableType = ""
        HeaderInfo.FiberType = ""
        HeaderInfo.LocationFrom = ""
        HeaderInfo.LocationTo = ""
        HeaderInfo.Notes = ""
        ' Reset the labels
        HeaderInfo.Image1Label = "Image 1"
        HeaderInfo.Image2Label = "Image 2"

        ' Update the Header Textboxes
        updateHeaderTextboxes()
    End Sub

    Private Sub clearImages()
        If Not activeFile Then Exit Sub

        ' Remove the images
        frmMain.PictureBox_LTS_Image1.Image = Nothing
        frmMain.PictureBox_LTS_Image2.Image = Nothing

        ' Set the buttons back to the default text
        frmMain.Button_LTS_Image1_SelectClear.Text = "Set Image 1"
        frmMain.Button_LTS_Image2_SelectClear.Text = "Set Image 2"
    End Sub


    Private Sub updateHeaderTextboxes()
        If Not activeFile Then Exit Sub

        ' Update the textboxes with the contents of HeaderInfo
        frmMain.TextBox_LTS_Customer.Text = HeaderInfo.Customer
        frmMain.TextBox_LTS_Operator.Text = HeaderInfo._Operator
        frmMain.TextBox_LTS_Company.Text = HeaderInfo.Company
        frmMain.TextBox_LTS_Date.Text = HeaderInfo.TestDate
        frmMain.TextBox_LTS_CableID.Text = HeaderInfo.CableID
        frmMain.TextBox_LTS_FiberID.Text = HeaderInfo.FiberID
        frmMain.TextBox_LTS_CableType.Text = HeaderInfo.CableType
        frmMain.TextBox_LTS_FiberType.Text = HeaderInfo.FiberType
        frmMain.TextBox_LTS_LocationTo.Text = HeaderInfo.LocationTo
        frmMain.TextBox_LTS_LocationFrom.Text = HeaderInfo.LocationFrom
        frmMain.TextBox_LTS_Notes.Text = HeaderInfo.Notes
        ' Update the labels
        frmMain.TextBox_LTS_Image1_Label.Text = HeaderInfo.Image1Label
        frmMain.TextBox_LTS_Image2_Label.Text = HeaderInfo.Image2Label
    End Sub


    ''' <summary>
    ''' Copies the fields and rebuilds the header bytes only. The textboxes are not refreshed, and
    ''' nothing reaches disk until saveFile runs.
    ''' </summary>
    Public Sub updateHeader_FromOtherFile(ByRef f As LTS)
        ' Update the Header using data from another file
        HeaderInfo.Customer = f.HeaderInfo.Customer
        HeaderInfo._Operator = f.HeaderInfo._Operator
        HeaderInfo.Company = f.HeaderInfo.Company
        HeaderInfo.TestDate = f.HeaderInfo.TestDate
        HeaderInfo.CableID = f.HeaderInfo.CableID
        HeaderInfo.FiberID = f.HeaderInfo.FiberID
        HeaderInfo.CableType = f.HeaderInfo.CableType
        HeaderInfo.FiberType = f.HeaderInfo.FiberType
        HeaderInfo.LocationTo = f.HeaderInfo.LocationTo
        HeaderInfo.LocationFrom = f.HeaderInfo.LocationFrom
        HeaderInfo.Notes = f.HeaderInfo.Notes
        HeaderInfo.Image1Label = f.HeaderInfo.Image1Label
        HeaderInfo.Image2Label = f.HeaderInfo.Image2Label

        ' Update the Header
        updateHeader()
    End Sub

    ''' <summary>
    ''' Layout is the start marker, then the 13 fields in HeaderInfo order each followed by a zero
    ''' byte, then the end marker. loadFile_GetHeaderData splits on zeros and needs exactly 13
    ''' pieces, so the field order here and there must match. ASCII encoding turns characters
    ''' outside 0-127 into '?'. With every field empty the result is 10 + 13 + 10 = 33 bytes.
    ''' </summary>
    Private Sub updateHeader()
        Dim headerString As String

        ' Generates the HEADER byte array
        fileData_Header = New Byte() {&H48, &H45, &H41, &H44, &HB, &HD, &H11, &H13, &H17, &H1D}
        headerString = HeaderInfo.Customer
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo._Operator
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.Company
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.TestDate
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.CableID
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.FiberID
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.CableType
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.FiberType
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.LocationTo
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.LocationFrom
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.Notes
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray

        ' Insert IMG1/2 Labels into the Header
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.Image1Label
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        headerString = HeaderInfo.Image2Label
        fileData_Header = fileData_Header.Concat(Text.Encoding.ASCII.GetBytes(headerString)).ToArray

        ' End of header
        fileData_Header = fileData_Header.Concat(New Byte() {0}).ToArray
        fileData_Header = fileData_Header.Concat(New Byte() {&H45, &H4E, &H44, &H5F, &H48, &H45, &H41, &H44, &H17, &H1D}).ToArray

    End Sub

    ''' <summary>
    ''' When activeFile is False the textboxes are ignored and the bytes are rebuilt from the
    ''' current HeaderInfo.
    ''' </summary>
    Private Sub updateHeaderFromTextboxes()
        ' Updates the Header from the values within the Header Textboxes
        ' Then calls the updateHeader() method afterwards

        If activeFile Then
            ' Update HeaderInfo object based on contents of Header textboxes
            HeaderInfo.Customer = frmMain.TextBox_LTS_Customer.Text
            HeaderInfo._Operator = frmMain.TextBox_LTS_Operator.Text
            HeaderInfo.Company = frmMain.TextBox_LTS_Company.Text
            HeaderInfo.TestDate = frmMain.TextBox_LTS_Date.Text
            HeaderInfo.CableID = frmMain.TextBox_LTS_CableID.Text
            HeaderInfo.FiberID = frmMain.TextBox_LTS_FiberID.Text
            HeaderInfo.CableType = frmMain.TextBox_LTS_CableType.Text
            HeaderInfo.FiberType = frmMain.TextBox_LTS_FiberType.Text
            HeaderInfo.LocationTo = frmMain.TextBox_LTS_LocationTo.Text
            HeaderInfo.LocationFrom = frmMain.TextBox_LTS_LocationFrom.Text
            HeaderInfo.Notes = frmMain.TextBox_LTS_Notes.Text
            ' Update the labels
            HeaderInfo.Image1Label = frmMain.TextBox_LTS_Image1_Label.Text
            HeaderInfo.Image2Label = frmMain.TextBox_LTS_Image2_Label.Text
        End If

        ' Updates the HEADER byte array to match the HeaderInfo object
        updateHeader()
    End Sub


    Public Sub disableControls()
        If Not activeFile Then Exit Sub

        ' Disable the datagrid
        frmMain.LTS_DataGridView.Enabled = False
        ' Disable the select/clear image buttons
        frmMain.Button_LTS_Image1_SelectClear.Enabled = False
        frmMain.Button_LTS_Image2_SelectClear.Enabled = False
        ' Disable image label text boxes
        frmMain.TextBox_LTS_Image1_Label.Enabled = False
        frmMain.TextBox_LTS_Image2_Label.Enabled = False
        ' Disable header textboxes
        frmMain.TextBox_LTS_Customer.Enabled = False
        frmMain.TextBox_LTS_Operator.Enabled = False
        frmMain.TextBox_LTS_Company.Enabled = False
        frmMain.TextBox_LTS_Date.Enabled = False
        frmMain.TextBox_LTS_CableID.Enabled = False
        frmMain.TextBox_LTS_FiberID.Enabled = False
        frmMain.TextBox_LTS_CableType.Enabled = False
        frmMain.TextBox_LTS_FiberType.Enabled = False
        frmMain.TextBox_LTS_LocationTo.Enabled = False
        frmMain.TextBox_LTS_LocationFrom.Enabled = False
        frmMain.TextBox_LTS_Notes.Enabled = False
        ' Disable the Apply Header to ... buttons
        frmMain.Button_LTS_ApplyHeaderToFile.Enabled = False
        frmMain.Button_LTS_ApplyHeaderToAllFiles.Enabled = False
    End Sub

    Public Sub enableControls()
        If Not activeFile Then Exit Sub

        ' Enable the datagrid
        frmMain.LTS_DataGridView.Enabled = True
        ' Enable the select/clear image buttons
        frmMain.Button_LTS_Image1_SelectClear.Enabled = True
        frmMain.Button_LTS_Image2_SelectClear.Enabled = True
        ' Enable image label text boxes
        frmMain.TextBox_LTS_Image1_Label.Enabled = True
        frmMain.TextBox_LTS_Image2_Label.Enabled = True
        ' Enable header textboxes
        frmMain.TextBox_LTS_Customer.Enabled = True
        frmMain.TextBox_LTS_Operator.Enabled = True
        frmMain.TextBox_LTS_Company.Enabled = True
        frmMain.TextBox_LTS_Date.Enabled = True
        frmMain.TextBox_LTS_CableID.Enabled = True
        frmMain.TextBox_LTS_FiberID.Enabled = True
        frmMain.TextBox_LTS_CableType.Enabled = True
        frmMain.TextBox_LTS_FiberType.Enabled = True
        frmMain.TextBox_LTS_LocationTo.Enabled = True
        frmMain.TextBox_LTS_LocationFrom.Enabled = True
        frmMain.TextBox_LTS_Notes.Enabled = True
        ' Enable the Apply Header to ... buttons
        frmMain.Button_LTS_ApplyHeaderToFile.Enabled = True
        frmMain.Button_LTS_ApplyHeaderToAllFiles.Enabled = True
    End Sub


    ''' <summary>
    ''' Wraps the image bytes between the image-1 start and end markers, the same framing loadFile
    ''' extracts. Exceptions from opening or decoding the image or from saving propagate to the caller; otherwise
    ''' True is always returned. reloadFile saves first, so the file on disk is rewritten before it
    ''' is parsed again.
    ''' </summary>
    Public Function attachImage1(ByVal path As String) As Boolean
        ' Take an image file, convert it to the specific formatting of
        ' the other LTS files (from the LTS machine) and reload the
        ' file from that formatted data.

        ' Open up the image file into a byte array:
        Dim srcImage As Image = Image.FromFile(path)
        Dim imgConverter As ImageConverter = New ImageConverter()
        ' Stored as-is so Image.FromStream can read it back once the 10-byte start marker is
        ' skipped.
        Dim imgRawData As Byte() = CType(imgConverter.ConvertTo(srcImage, GetType(Byte())), Byte())
        srcImage.Dispose()

        ' Place the image file in a special formatting, close to how
        ' the LTS machine formats such image files:
        fileData_Image1 = New Byte() {&H42, &H4D, &H50, &H31, &HB, &HD, &H11, &H13, &H17, &H1D}
        fileData_Image1 = fileData_Image1.Concat(imgRawData).ToArray
        fileData_Image1 = fileData_Image1.Concat(New Byte() {&H45, &H4E, &H44, &H5F, &H42, &H4D, &H50, &H31, &H17, &H1D}).ToArray

        ' Reload the file from it's current state (Saves, clears and re-loads the file)
        reloadFile()

        Return True
    End Function

    ''' <summary>
    ''' Same as attachImage1, with the image-2 markers.
    ''' </summary>
    Public Function attachImage2(ByVal path As String) As Boolean
        ' Take an image file, convert it to the specific formatting of
        ' the other LTS files (from the LTS machine) and reload the
        ' file from that formatted data.

        ' Open up the image file into a byte array:
        Dim srcImage As Image = Image.FromFile(path)
        Dim imgConverter As ImageConverter = New ImageConverter()
        Dim imgRawData As Byte() = CType(imgConverter.ConvertTo(srcImage, GetType(Byte())), Byte())
        srcImage.Dispose()

        ' Place the image file in a special formatting, close to how
        ' the LTS machine formats such image files:
        fileData_Image2 = New Byte() {&H42, &H4D, &H50, &H32, &HB, &HD, &H11, &H13, &H17, &H1D}
        fileData_Image2 = fileData_Image2.Concat(imgRawData).ToArray
        fileData_Image2 = fileData_Image2.Concat(New Byte() {&H45, &H4E, &H44, &H5F, &H42, &H4D, &H50, &H32, &H17, &H1D}).ToArray

        ' Reload the file from it's current state (Saves, clears and re-loads the file)
        reloadFile()

        Return True
    End Function


    ''' <summary>
    ''' Nothing makes saveFile leave the section out, and reloadFile writes that to disk straight
    ''' away.
    ''' </summary>
    Public Sub removeImage1()
        ' Remove Image 1 from the LTS file
        fileData_Image1 = Nothing

        ' Reload the file from it's current state (Saves, clears and re-loads the file)
        reloadFile()
    End Sub

    Public Sub removeImage2()
        ' Remove Image 2 from the LTS file
        fileData_Image2 = Nothing

        ' Reload the file from it's current state (Saves, clears and re-loads the file)
        reloadFile()
    End Sub


    ''' <summary>
    ''' result receives everything from the first byte of the start marker up to, but not including,
    ''' the end marker. On failure result is left untouched, which loadFile relies on. An empty
    ''' start marker means position 0. Data shorter than a marker returns False. Example: start
    ''' marker at 0, 5 payload bytes, end marker at 15 gives 15 bytes, so readers Skip(10) to reach
    ''' the payload.
    ''' </summary>
    Private Function byteArrayExtract(ByRef startMarker As Byte(), ByRef endMarker As Byte(), ByRef bytesToSearch As Byte(), ByRef result As Byte()) As Boolean
        ' Extracts the data between the markers (being markers must come before the end
        ' markers in the data to be extracted).

        Dim startPosition As Integer = -1, endPosition As Integer = -1

        '-- Find the first/start marker
        If startMarker.Length > 0 Then
            For i = 0 To (bytesToSearch.Length - startMarker.Length)
                Dim match As Boolean = True

                For j = 0 To (startMarker.Length - 1)
                    If bytesToSearch(i + j) <> startMarker(j) Then
                        match = False
                        Exit For
                    End If
                Next

                If match = True Then
                    startPosition = i
                    Exit For
                End If
            Next
        Else
            startPosition = 0
        End If

        ' Ensure we found the first/start marker
        If startPosition = -1 Then
            Return False
        End If

        '-- Find the end marker(if avalible)
        If endMarker.Length > 0 Then
            ' Searching from startPosition means an end marker that comes before the start marker
            ' is not matched.
            For i = startPosition To (bytesToSearch.Length - endMarker.Length)
                Dim match As Boolean = True

                For j = 0 To (endMarker.Length - 1)
                    If bytesToSearch(i + j) <> endMarker(j) Then
                        match = False
                        Exit For
                    End If
                Next

                If match = True Then
                    endPosition = i
                    Exit For
                End If
            Next
        Else
            endPosition = bytesToSearch.Length - 1
        End If

        ' Ensure we found the end marker
        If startPosition < 0 Or endPosition < 0 Then
            Return False
        End If

        '-- Collect the data
        result = bytesToSearch.Skip(startPosition).Take(endPosition - startPosition).ToArray

        Return True
    End Function


    ''' <summary>
    ''' Textbox edits reach the file only through this path. saveFile and reloadFile alone write the
    ''' header bytes as they already stand.
    ''' </summary>
    Public Sub saveHeader()
        ' Updates and saves the header to the file
        updateHeaderFromTextboxes()
        saveFile()
    End Sub

    ''' <summary>
    ''' The order instrument, image 1, image 2, header must match loadFile, which ends the
    ''' instrument data at the first image-1, image-2 or header start marker. Exceptions from the
    ''' write are shown in a message.
    ''' </summary>
    Public Sub saveFile()
        ' Save LTS file

        ' Make sure we have a file loaded
        If LoadedFilePath Is Nothing Then Exit Sub

        Dim fileData(-1) As Byte
        Array.Resize(fileData, fileData_Instrument.Length)
        Array.Copy(fileData_Instrument, fileData, fileData_Instrument.Length)
        If fileData_Image1 IsNot Nothing Then
            fileData = fileData.Concat(fileData_Image1).ToArray
        End If
        If fileData_Image2 IsNot Nothing Then
            fileData = fileData.Concat(fileData_Image2).ToArray
        End If
        If fileData_Header IsNot Nothing Then
            fileData = fileData.Concat(fileData_Header).ToArray
        End If

        Try
            File.WriteAllBytes(LoadedFilePath, fileData)
        Catch ex As Exception
            MessageBox.Show(LoadedFilePath & Environment.NewLine & ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Four records starting at offset 0x32. Each record is 7 bytes: a big-endian wavelength (2
    ''' bytes), a signed value and a signed reference in hundredths (2 bytes each) and a flag (1
    ''' byte). Both branches advance 7 bytes, keeping later records aligned, so the records end
    ''' before offset 78 (50 + 4 × 7). A shorter file raises IndexOutOfRangeException.
    ''' </summary>
    Private Sub loadFile_InstrumentData()
        Dim offset As Integer = &H32
        Dim odata As Short
        Dim rdata As Short

        For i = 0 To 3
            ' Check the waveform value for zero.
            ' If it is zero, then we skip over a secondary (duplicate?) value.
            ' This weird little control program is needed for compadiblity 
            ' with old LTS files.

            measurements(i).wavelength = fileData_Instrument(offset)
            measurements(i).wavelength <<= 8
            measurements(i).wavelength = measurements(i).wavelength Or fileData_Instrument(offset + 1)
            ' A zero wavelength marks an empty record. It adds no grid row, and relative keeps
            ' whatever value it held before.
            If measurements(i).wavelength = 0 Then
                ' Skip over offset by 7 bytes of unknown data
                offset += 7
                measurements(i).value = 0
                measurements(i).reference = 0
                measurements(i).flag = 0
            Else
                'Get the data
                ' Measurement Value
                offset += 2
                ' Shifting a Short wraps with no overflow check, giving a two's-complement result.
                ' Bytes FF 38 become -200, so value is -2.00.
                odata = fileData_Instrument(offset)
                odata <<= 8
                odata = odata Or fileData_Instrument(offset + 1)
                measurements(i).value = odata / 100
                ' Measurement Reference
                offset += 2
                rdata = fileData_Instrument(offset)
                rdata <<= 8
                rdata = rdata Or fileData_Instrument(offset + 1)
                measurements(i).reference = rdata / 100
                ' Measurement Flag
                offset += 2
                measurements(i).flag = fileData_Instrument(offset)
                offset += 1

                ' Compute the relative value
                measurements(i).relative = measurements(i).value - measurements(i).reference

                ' Add the datapoint to the grid
                If activeFile Then
                    frmMain.LTS_DataGridView.Rows.Add(measurements(i).wavelength.ToString, measurements(i).value.ToString & " dBm", measurements(i).relative.ToString("F3") & " dB", measurements(i).reference.ToString & " dBm")
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a new Image on each call and returns Nothing when there is no image 1. The 10 skipped
    ''' bytes are the start marker.
    ''' </summary>
    Public Function getImage1() As Image
        ' Same as loadFile_GetImageData1, but the purpose is just to get the Image 1
        ' as an Image object rather than display the image in the GUI.

        If fileData_Image1 Is Nothing Then Return Nothing

        ' Take out the header and footer (as we have it set up)
        ' They have no relevance to the image data
        Dim image_bytes() As Byte
        image_bytes = fileData_Image1.Skip(10).Take(fileData_Image1.Length - 10).ToArray
        Dim ms As New MemoryStream(image_bytes)

        Return Image.FromStream(ms)
    End Function

    Public Function getImage2() As Image
        ' Same as loadFile_GetImageData2, but the purpose is just to get the Image 2
        ' as an Image object rather than display the image in the GUI.

        If fileData_Image2 Is Nothing Then Return Nothing

        ' Take out the header and footer (as we have it set up)
        ' They have no relevance to the image data
        Dim image_bytes() As Byte
        image_bytes = fileData_Image2.Skip(10).Take(fileData_Image2.Length - 10).ToArray
        Dim ms As New MemoryStream(image_bytes)

        Return Image.FromStream(ms)
    End Function

    ''' <summary>
    ''' byteArrayExtract drops the end marker, so it is appended again here. This happens even when
    ''' activeFile is False, so saveFile still writes a complete section.
    ''' </summary>
    Private Sub loadFile_GetImageData1()

        Dim imgData As Byte()
        Dim ms As MemoryStream

        If fileData_Image1 Is Nothing Then
            ' Clear the picturebox if we have no data for it
            If activeFile Then
                frmMain.PictureBox_LTS_Image1.Image = Nothing
            End If
            Exit Sub
        End If

        If activeFile Then
            ' Take out the header and footer (as we have it set up)
            ' They have no relevance to the image data
            imgData = fileData_Image1.Skip(10).Take(fileData_Image1.Length - 10).ToArray
            ms = New MemoryStream(imgData)
            frmMain.PictureBox_LTS_Image1.Image = Image.FromStream(ms)
            frmMain.Button_LTS_Image1_SelectClear.Text = "Clear Image 1"
        End If

        ' When we can, we should read the data for the image and
        ' proccess it into something to test against the image to ensure
        ' we are reading the proper data out (such dimensions, bit depth)
        ' and color structure).

        ' Replace the footer so we can re-save the data in the file
        fileData_Image1 = fileData_Image1.Concat(New Byte() {&H45, &H4E, &H44, &H5F, &H42, &H4D, &H50, &H31, &H17, &H1D}).ToArray

    End Sub

    Private Sub loadFile_GetImageData2()

        Dim imgData As Byte()
        Dim ms As MemoryStream

        If fileData_Image2 Is Nothing Then
            ' Clear the picturebox if we have no data for it
            If activeFile Then
                frmMain.PictureBox_LTS_Image2.Image = Nothing
            End If
            Exit Sub
        End If

        If activeFile Then
            ' Take out the header and footer (as we have it set up)
            ' They have no relevance to the image data
            imgData = fileData_Image2.Skip(10).Take(fileData_Image2.Length - 10).ToArray
            ms = New MemoryStream(imgData)
            frmMain.PictureBox_LTS_Image2.Image = Image.FromStream(ms)
            frmMain.Button_LTS_Image2_SelectClear.Text = "Clear Image 2"
        End If

        ' When we can, we should read the data for the image and
        ' proccess it into something to test against the image to ensure
        ' we are reading the proper data out (such dimensions, bit depth)
        ' and color structure).

        ' Replace the footer so we can re-save the data in the file
        fileData_Image2 = fileData_Image2.Concat(New Byte() {&H45, &H4E, &H44, &H5F, &H42, &H4D, &H50, &H32, &H17, &H1D}).ToArray

    End Sub


    ''' <summary>
    ''' Falls back to the date read from the file when there is no header, or when the header does
    ''' not split into exactly 13 strings. In both cases the other fields keep their current values.
    ''' </summary>
    Private Sub loadFile_GetHeaderData()
        Dim header() As Byte
        Dim strStart As Integer
        Dim strings() As String
        Dim tmp() As Byte

        ' If we don't have a header then we will use the default information for
        ' everything else
        If fileData_Header Is Nothing Then
            HeaderInfo.TestDate = LTS.getDate(LoadedFilePath).ToString("MM/dd/yyyy")
            updateHeaderTextboxes()
            Exit Sub
        End If

        'Take out the header and footer (as we have it set up)
        ' They have no relevance to the image data
        header = fileData_Header.Skip(10).Take(fileData_Header.Length - 10).ToArray

        'Using the header, start picking out the data from the arrays
        strStart = 0
        ReDim strings(-1) 'strings - (the array of strings collection)
        ReDim tmp(-1) 'tmp - (the array for storing a single string temporarily)

        ' Each zero byte closes one string, and bytes after the last zero are ignored. For
        ' example, "A",0,0 gives "A" and "".
        For i = 0 To (header.Length - 1)
            If header(i) = 0 Then '0x00
                Array.Resize(strings, strings.Length + 1)
                tmp = header.Skip(strStart).Take(i - strStart).ToArray
                strings(strings.Length - 1) = Text.Encoding.ASCII.GetString(tmp)
                strStart = i + 1
            End If
        Next

        ' Ensure we have all the strings we need, if we don't, we will just revert
        ' to the 'automated' launchings...
        If strings.Length <> 13 Then
            HeaderInfo.TestDate = LTS.getDate(LoadedFilePath).ToString("MM/dd/yyyy")
            updateHeaderTextboxes()
            fileData_Header = fileData_Header.Concat(New Byte() {&H45, &H4E, &H44, &H5F, &H48, &H45, &H41, &H44, &H17, &H1D}).ToArray
            Exit Sub
        End If

        ' Update the HeaderInfo contents
        HeaderInfo.Customer = strings(0)
        HeaderInfo._Operator = strings(1)
        HeaderInfo.Company = strings(2)
        HeaderInfo.TestDate = strings(3)
        HeaderInfo.CableID = strings(4)
        HeaderInfo.FiberID = strings(5)
        HeaderInfo.CableType = strings(6)
        HeaderInfo.FiberType = strings(7)
        HeaderInfo.LocationTo = strings(8)
        HeaderInfo.LocationFrom = strings(9)
        HeaderInfo.Notes = strings(10)
        HeaderInfo.Image1Label = strings(11)
        HeaderInfo.Image2Label = strings(12)

        ' Update the textboxes and other elements on screen
        updateHeaderTextboxes()

        ' Replace the footer so we can re-save the data in the file
        fileData_Header = fileData_Header.Concat(New Byte() {&H45, &H4E, &H44, &H5F, &H48, &H45, &H41, &H44, &H17, &H1D}).ToArray

    End Sub

    ''' <summary>
    ''' Returns False, with no state changed, when the file fails isLTSFile. Sections that are not
    ''' found stay Nothing because byteArrayExtract leaves its result untouched on failure.
    ''' </summary>
    Public Function loadFile(ByVal path As String) As Boolean
        Dim fileData() As Byte
        Dim fileresult() As Byte
        Dim startMarker() As Byte
        Dim endMarker() As Byte


        ' Check if it is indeed a valid LTS file
        If Not LTS.isLTSFile(path) Then
            Return False
        End If

        ' Save the path for later saving
        LoadedFilePath = path
        fileData = File.ReadAllBytes(path)
        ReDim fileresult(-1)

        ' Reset the current binary data containers
        fileData_Instrument = fileData
        fileData_Image1 = Nothing
        fileData_Image2 = Nothing
        fileData_Header = Nothing

        ' Collect the data for the first image and
        ' then pass the rest of the data to the next image
        ' until all data has been collected.
        startMarker = New Byte() {}
        endMarker = New Byte() {&H42, &H4D, &H50, &H31, &HB, &HD, &H11, &H13, &H17, &H1D}
        If Not byteArrayExtract(startMarker, endMarker, fileData, fileData_Instrument) Then
            ' If there is no IMG1 data, we still need to strip
            ' that binary data out from the instrument data...
            startMarker = New Byte() {}
            endMarker = New Byte() {&H42, &H4D, &H50, &H32, &HB, &HD, &H11, &H13, &H17, &H1D}
            If Not byteArrayExtract(startMarker, endMarker, fileData, fileData_Instrument) Then
                startMarker = New Byte() {}
                endMarker = New Byte() {&H48, &H45, &H41, &H44, &HB, &HD, &H11, &H13, &H17, &H1D}
                If Not byteArrayExtract(startMarker, endMarker, fileData, fileData_Instrument) Then
                    ' Old LTS files (Pre-Fall 2019) don't have images, headers or safeguards
                    ' are done. We should ensure we can extract the data...

                End If
            End If
        End If

        ' Read all the data from the file into their specified
        ' locations:
        startMarker = New Byte() {&H42, &H4D, &H50, &H31, &HB, &HD, &H11, &H13, &H17, &H1D}
        endMarker = New Byte() {&H45, &H4E, &H44, &H5F, &H42, &H4D, &H50, &H31, &H17, &H1D}
        byteArrayExtract(startMarker, endMarker, fileData, fileData_Image1)
        startMarker = New Byte() {&H42, &H4D, &H50, &H32, &HB, &HD, &H11, &H13, &H17, &H1D}
        endMarker = New Byte() {&H45, &H4E, &H44, &H5F, &H42, &H4D, &H50, &H32, &H17, &H1D}
        byteArrayExtract(startMarker, endMarker, fileData, fileData_Image2)
        startMarker = New Byte() {&H48, &H45, &H41, &H44, &HB, &HD, &H11, &H13, &H17, &H1D}
        endMarker = New Byte() {&H45, &H4E, &H44, &H5F, &H48, &H45, &H41, &H44, &H17, &H1D}
        byteArrayExtract(startMarker, endMarker, fileData, fileData_Header)

        ' Load/Decode the data in the main files to report the measurements
        loadFile_InstrumentData()
        ' Decode the images
        loadFile_GetImageData1()
        loadFile_GetImageData2()
        ' Decode and display the header contents on load
        loadFile_GetHeaderData()

        ' Set the file group
        If activeFile Then
            frmMain.GroupBox_LTS_File.Text = "File - " & System.IO.Path.GetFileNameWithoutExtension(path)
        End If
        enableControls()

        Return True
    End Function

    Public Sub unloadFile()
        ' Clear the contents of the GUI and shared resources
        clearAll()

        ' Empty the object's contents
        Me.LoadedFilePath = Nothing

        ' Reset the GUI indicator for a file not loaded
        If activeFile Then
            frmMain.GroupBox_LTS_File.Text = "File - [None]:"
        End If
    End Sub

    ''' <summary>
    ''' Saves the in-memory sections before reading the file from disk again, so attach and remove
    ''' changes are kept. Header textbox edits that have not gone through saveHeader are replaced by
    ''' the header bytes as they stand.
    ''' </summary>
    Public Sub reloadFile()
        ' Save the current state of the loaded file
        saveFile()
        ' Unload the current state of the loaded file from the current state
        ' of the GUI:
        clearAll()
        ' Reload the file into the GUI from the (in) ...
        loadFile(LoadedFilePath)
    End Sub

    ''' <summary>
    ''' Checks only the first 10 bytes but reads the whole file. A file shorter than 10 bytes raises
    ''' IndexOutOfRangeException instead of returning False.
    ''' </summary>
    Public Shared Function isLTSFile(path As String) As Boolean
        Dim bytes() As Byte

        bytes = File.ReadAllBytes(path)

        'Verify first 4 characters are "SOF" then 0x00
        If bytes(0) <> &H53 Then Return False
        If bytes(1) <> &H4F Then Return False
        If bytes(2) <> &H46 Then Return False
        If bytes(3) <> 0 Then Return False

        'verify next 2 characters are 0x00 0x01
        If bytes(4) <> 0 Then Return False
        If bytes(5) <> 1 Then Return False

        'Verify next 4 characters are "LTS" then 0x00
        If bytes(6) <> &H4C Then Return False
        If bytes(7) <> &H54 Then Return False
        If bytes(8) <> &H53 Then Return False
        If bytes(9) <> 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Year, month and day are big-endian 16-bit values at 0x52, 0x54 and 0x56; bytes 00 0C read as
    ''' 12. Any read error, short file or impossible date returns Date.Now.
    ''' </summary>
    Public Shared Function getDate(path As String) As Date
        Dim fileData() As Byte
        Dim yOut As UInt16
        Dim mOut As UInt16
        Dim dOut As UInt16

        Try
            fileData = File.ReadAllBytes(path)

            ' Year
            yOut = fileData(&H52)
            yOut <<= 8
            yOut = yOut Or fileData(&H53) ' or with next byte
            ' Month
            mOut = fileData(&H54)
            mOut <<= 8
            mOut = mOut Or fileData(&H55) ' or with next byte
            ' Day
            dOut = fileData(&H56)
            dOut <<= 8
            dOut = dOut Or fileData(&H57) ' or with next byte

            Try
                Return New Date(yOut, mOut, dOut)
            Catch ex As Exception
                ' Error is most likely due to an invalid date or date
                ' value. Just return the current date
                Return Date.Now
            End Try

        Catch ex As Exception
            Return Date.Now
        End Try

        Return Date.Now

    End Function

    Public Structure LTS_Header
        Dim Customer As String
        Dim _Operator As String
        Dim Company As String
        Dim TestDate As String
        Dim CableID As String
        Dim FiberID As String
        Dim CableType As String
        Dim FiberType As String
        Dim LocationTo As String
        Dim LocationFrom As String
        Dim Notes As String
        Dim Image1Label As String
        Dim Image2Label As String
    End Structure

    ''' <summary>
    ''' value and reference are shown in dBm, and relative = value - reference is shown in dB. flag
    ''' is stored but never shown.
    ''' </summary>
    Public Structure LTS_Row
        Dim wavelength As UInt16
        Dim value As Double
        Dim relative As Double
        Dim reference As Double
        Dim flag As Byte
    End Structure

End Class
