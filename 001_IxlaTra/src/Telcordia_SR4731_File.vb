' Reads and writes a block-structured binary OTDR trace file and moves its contents to and from an
' OTDR_Trace_Class. Load pulls the whole file into Data; the Map block, which lists each block's
' ID, revision and length in file order, slices Data into the nested block objects, and each
' block's Parse decodes its own bytes with the little-endian Parse_ helpers.
' ConvertToInternalTraceFormat fills the trace's header, thresholds, plot points and events, and
' ConvertFromInternalTraceFormat copies edited values back into the blocks. Save calls every
' block's Pack, packs the Map last from the resulting buffer lengths, and writes Map plus blocks
' in directory order. SupParams must be parsed before KeyEvents, and data points must be converted
' before key events, because later steps read what earlier ones set.
Imports System.IO

Public Class Telcordia_SR4731_File
    ''' <summary>
    ''' Path used by Load, LoadForFileList and Save. ConvertFromInternalTraceFormat overwrites it
    ''' with the trace's own path, so a later Save writes there.
    ''' </summary>
    Public FilePath As String
    ''' <summary>
    ''' After Load this holds the whole file; after LoadForFileList only the prefix that was read;
    ''' Save rebuilds it from the block buffers before writing. MapBlock reads the slice for each
    ''' block from this array, so it must be filled before MapBlock.Parse or ParseForFileList runs.
    ''' </summary>
    Public Data() As Byte

    ''' <summary>
    ''' The Map block is handed this file so its parse methods can read Parent.Data and store each
    ''' slice into the sibling block objects, and so Pack can see which sibling buffers exist.
    ''' </summary>
    Public MapBlock As TelcordiaMapBlock = New TelcordiaMapBlock(Me)
    Public GeneralParamsBlock As TelcordiaGeneralParamsBlock = New TelcordiaGeneralParamsBlock
    Public SupplierParamsBlock As TelcordiaSupplierParamsBlock = New TelcordiaSupplierParamsBlock
    Public FixedParamsBlock As TelcordiaFixedParamsBlock = New TelcordiaFixedParamsBlock
    ''' <summary>
    ''' The key-events block needs this file because its Parse reads SupplierParamsBlock.TTIFile to
    ''' choose the per-event byte layout.
    ''' </summary>
    Public KeyEventsBlock As TelcordiaKeyEventsBlock = New TelcordiaKeyEventsBlock(Me)
    ''' <summary>
    ''' Load never calls LinkParamsBlock.Parse; its Data is filled only by MapBlock.Parse.
    ''' </summary>
    Public LinkParamsBlock As TelcordiaLinkParamsBlock = New TelcordiaLinkParamsBlock
    Public DataPointsBlock As TelcordiaDataPointsBlock = New TelcordiaDataPointsBlock
    Public CustomBlock As TelcordiaCustomBlock = New TelcordiaCustomBlock
    Public Custom2Block As TelcordiaCustom2Block = New TelcordiaCustom2Block
    Public Custom3Block As TelcordiaCustom3Block = New TelcordiaCustom3Block
    Public Custom4Block As TelcordiaCustom4Block = New TelcordiaCustom4Block
    ''' <summary>
    ''' The two scope-image blocks differ only in their ID text, TTI_SCOPE and TTI_SCOPE2, and so in
    ''' how many header bytes precede the image bytes.
    ''' </summary>
    Public CustomScopeImageBlock As TelcordiaCustomScopeImageBlock = New TelcordiaCustomScopeImageBlock
    Public CustomScopeImageBlock2 As TelcordiaCustomScopeImageBlock2 = New TelcordiaCustomScopeImageBlock2
    Public CustomLTSBlock As TelcordiaCustomLTSBlock = New TelcordiaCustomLTSBlock
    Public CustomTrendBlock As TelcordiaCustomTrendBlock = New TelcordiaCustomTrendBlock
    Public CustomTrendBlock2 As TelcordiaCustomTrendBlock2 = New TelcordiaCustomTrendBlock2

    ''' <summary>
    ''' Only stores the path; no file access happens until Load, LoadForFileList or Save is called.
    ''' </summary>
    Public Sub New(ByVal Path As String)
        FilePath = Path
    End Sub

    ''' <summary>
    ''' Quick load that reads only as much of the file as is needed for GenParams and FxdParams. It
    ''' scans the file in 200-byte windows for the ASCII text DataPts, stops at its second
    ''' occurrence, then rereads the file from the start up to 100 bytes past that point. Returns
    ''' False when fewer than two occurrences exist, when the Map header is missing, or when any
    ''' parse throws.
    ''' </summary>
    Public Function LoadForFileList() As Boolean
        Dim s As FileStream
        Dim Read As Integer
        Dim Offset As Integer
        Dim Block As Integer
        Dim i As Integer
        Dim b As Byte

        Try
            s = New FileStream(FilePath, FileMode.Open, FileAccess.Read)
            Block = 0
            Offset = 0
            ' Data serves as a 200-byte scan window during the search; it is replaced by the real
            ' file prefix once the scan ends.
            ReDim Preserve Data(200 - 1)
            i = 0

            ' Offset counts windows already read, so the window at file position Offset * 200 is
            ' loaded and Offset then points at the next one.
            s.Position = Offset * 200
            s.Read(Data, 0, 200)
            Offset += 1

            ' The outer loop counts complete matches of DataPts; the inner loop finds one match
            ' and leaves i just past its last letter.
            Do
                Do
                    ' The window now in Data started at (Offset - 1) * 200; once that start is at
                    ' or past the file length, no further match is possible and the method gives
                    ' up with False.
                    If (Offset - 1) * 200 >= s.Length Then
                        s.Close()
                        Return False
                    End If
                    ' Searches the current window from i for a D. When none is found the For
                    ' leaves i at 200, which the next step uses to load the following window.
                    For i = i To 200 - 1
                        b = Data(i)
                        If b = Asc("D"c) Then Exit For
                    Next

                    ' No D in the rest of this window, so the next 200 bytes are loaded and
                    ' scanning restarts at position 0.
                    If b <> Asc("D"c) Then
                        If i = 200 Then
                            i = 0
                            s.Position = Offset * 200
                            s.Read(Data, 0, 200)
                            Offset += 1
                        End If
                        Continue Do
                    End If

                    ' Each following letter is checked after advancing i; whenever i reaches 200
                    ' the next window is loaded first, so a match that straddles two windows is
                    ' still found, for example a D at byte 199 followed by ata at bytes 0 to 2 of
                    ' the next window.
                    i += 1
                    If i = 200 Then
                        i = 0
                        s.Position = Offset * 200
                        s.Read(Data, 0, 200)
                        Offset += 1
                    End If

                    ' On a mismatch the inner loop restarts with i still on the mismatched byte,
                    ' so that byte is tested again as a possible D starting a new match.
                    If Not (Data(i) = Asc("a"c)) Then Continue Do
                    i += 1
                    If i = 200 Then
                        i = 0
                        s.Position = Offset * 200
                        s.Read(Data, 0, 200)
                        Offset += 1
                    End If

                    If Not (Data(i) = Asc("t"c)) Then Continue Do
                    i += 1
                    If i = 200 Then
                        i = 0
                        s.Position = Offset * 200
                        s.Read(Data, 0, 200)
                        Offset += 1
                    End If

                    If Not (Data(i) = Asc("a"c)) Then Continue Do
                    i += 1
                    If i = 200 Then
                        i = 0
                        s.Position = Offset * 200
                        s.Read(Data, 0, 200)
                        Offset += 1
                    End If

                    If Not (Data(i) = Asc("P"c)) Then Continue Do
                    i += 1
                    If i = 200 Then
                        i = 0
                        s.Position = Offset * 200
                        s.Read(Data, 0, 200)
                        Offset += 1
                    End If

                    If Not (Data(i) = Asc("t"c)) Then Continue Do
                    i += 1
                    If i = 200 Then
                        i = 0
                        s.Position = Offset * 200
                        s.Read(Data, 0, 200)
                        Offset += 1
                    End If

                    If Not (Data(i) = Asc("s"c)) Then Continue Do
                    i += 1
                    If i = 200 Then
                        i = 0
                        s.Position = Offset * 200
                        s.Read(Data, 0, 200)
                        Offset += 1
                    End If

                    ' All seven letters D, a, t, a, P, t, s matched; i now points at the byte
                    ' after the s.
                    Exit Do
                Loop

                ' The first match is normally the DataPts name in the Map directory and the second
                ' the start of the DataPts block itself; the scan stops after the second.
                Block += 1
                If Block = 2 Then Exit Do
            Loop


            ' s.Position is the end of the current window after a full read, so Position - 200 + i
            ' is the file offset after the match and Read is that plus 100. Example: a match
            ' ending at offset 450 leaves the third window (400 to 599) loaded, Position 600 and i
            ' 51, so Read = 600 - 100 + 51 = 551 bytes.
            Read = s.Position - 100 + i
            ' The prefix is reread from the start so Data holds a contiguous copy of the first
            ' Read bytes for the block slicing below.
            s.Position = 0
            ReDim Preserve Data(Read - 1)
            s.Read(Data, 0, Read)
            s.Close()

            Dim BlockID As String
            Dim Length As Integer
            Dim Index As Integer = 0
            ' The file must open with the NUL-terminated text Map; anything else is rejected
            ' before any block is sliced.
            BlockID = Parse_ReadString(Data, Index)
            If Not (BlockID = "Map") Then Return False
            ' The Map header is Map plus NUL (4 bytes) and a 2-byte revision, so the Map block's
            ' 4-byte length starts at offset 6.
            Index = 6
            Length = Parse_ReadInt32(Data, Index)
            ' Throws InvalidDataException when the stated Map length is negative or longer than
            ' the bytes read; the outer Catch turns that into False.
            Parse_CheckCount(Length, 1, Data, 0)

            ' MapBlock.Data gets its own copy of the Map bytes; the sizing is exactly Length
            ' bytes.
            ReDim Preserve MapBlock.Data(Length - 1)
            Array.Copy(Data, 0, MapBlock.Data, 0, Length)

            ' ParseForFileList slices only GenParams and FxdParams. If either lies beyond the
            ' prefix that was read, Parse_CheckCount throws and the file is reported as not
            ' loadable.
            Try
                MapBlock.ParseForFileList()
            Catch ex As Exception
                Return False
            End Try

            ' Only the two blocks needed by ConvertToInternalTraceFormatForFileList are decoded;
            ' SupParams is not, so TTIFile keeps its default False here.
            Try
                If Not GeneralParamsBlock.Parse Then Return False
            Catch ex As Exception
                Return False
            End Try
            Try
                If Not FixedParamsBlock.Parse Then Return False
            Catch ex As Exception
                Return False
            End Try

            Return True
        Catch ex As Exception
            ' Any exception, such as a missing file or a read past the end of Data, ends the quick
            ' load with False.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Full load: reads the whole file, slices every known block via the Map, and decodes them.
    ''' GenParams, SupParams, FxdParams, KeyEvents and DataPts must each parse or the method returns
    ''' False; the custom blocks are optional and their failures are ignored.
    ''' </summary>
    Public Function Load() As Boolean
        Dim s As FileStream
        Dim Length As Integer

        Try
            s = New FileStream(FilePath, FileMode.Open, FileAccess.Read)
            ' The whole file is read with one Read call into Data sized to the file length; the
            ' stream is closed before parsing.
            ReDim Preserve Data(s.Length - 1)
            s.Read(Data, 0, s.Length)
            s.Close()

            Dim BlockID As String
            Dim Index As Integer = 0
            ' Same Map header check as LoadForFileList: the file must start with Map and a length
            ' that fits in the file.
            BlockID = Parse_ReadString(Data, Index)
            If Not (BlockID = "Map") Then Return False
            Index = 6
            Length = Parse_ReadInt32(Data, Index)
            Parse_CheckCount(Length, 1, Data, 0)

            ReDim Preserve MapBlock.Data(Length - 1)
            Array.Copy(Data, 0, MapBlock.Data, 0, Length)

            ' MapBlock.Parse copies each listed block's bytes into the matching block object. A
            ' required block missing from the directory leaves that block's Data as Nothing, and
            ' its Parse then throws, which is caught below as a failed load.
            Try
                MapBlock.Parse()
            Catch ex As Exception
                Return False
            End Try

            ' A Parse that returns False (wrong block ID) and a Parse that throws both end the
            ' load with False.
            Try
                If Not GeneralParamsBlock.Parse Then Return False
            Catch ex As Exception
                Return False
            End Try
            Try
                ' SupParams must precede KeyEvents: it sets TTIFile, which decides whether each
                ' key event carries the extra fixed fields or a comment string.
                If Not SupplierParamsBlock.Parse Then Return False
            Catch ex As Exception
                Return False
            End Try
            Try
                If Not FixedParamsBlock.Parse Then Return False
            Catch ex As Exception
                Return False
            End Try
            ' KeyEvents parsing also sorts the events by propagation time and, on TTI files
            ' without an end event, relabels events before conversion sees them.
            Try
                If Not KeyEventsBlock.Parse Then Return False
            Catch ex As Exception
                Return False
            End Try
            ' The sample values decoded here are what ConvertToInternalTraceFormat_DataPts turns
            ' into plot points.
            Try
                If Not DataPointsBlock.Parse Then Return False
            Catch ex As Exception
                Return False
            End Try
            ' Each custom block Parse returns False when its block was not in the file; these
            ' results and any exceptions are ignored so a file without custom blocks still loads.
            Try
                CustomBlock.Parse()
            Catch ex As Exception
            End Try
            Try
                Custom2Block.Parse()
            Catch ex As Exception
            End Try
            Try
                Custom3Block.Parse()
            Catch ex As Exception
            End Try
            Try
                Custom4Block.Parse()
            Catch ex As Exception
            End Try
            Try
                CustomScopeImageBlock.Parse()
            Catch ex As Exception
            End Try
            Try
                CustomScopeImageBlock2.Parse()
            Catch ex As Exception
            End Try
            Try
                CustomLTSBlock.Parse()
            Catch ex As Exception
            End Try
            Try
                CustomTrendBlock.Parse()
            Catch ex As Exception
            End Try
            Try
                CustomTrendBlock2.Parse()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Any exception outside the per-block Try statements, such as a file read failure or a
            ' bad Map header, ends the load with False.
            Return False
        End Try

        ' Reached only when every required block parsed; optional blocks may be absent or partly
        ' decoded.
        Return True
    End Function

    ''' <summary>
    ''' Writes the file at FilePath from the current block fields. Every block is packed first so
    ''' its Data holds fresh bytes, the Map is packed last from those buffers, and the buffers are
    ''' concatenated in the same order the Map lists them. Blocks whose Data is Nothing after
    ''' packing are left out of both the directory and the file.
    ''' </summary>
    Public Sub Save()
        Dim Length As Integer = 0
        Dim Index As Integer = 0

        ' Pack rebuilds each block's Data from its fields. A Pack that throws, for example on a
        ' string field that is Nothing, stops Save before anything is written.
        GeneralParamsBlock.Pack()
        SupplierParamsBlock.Pack()
        FixedParamsBlock.Pack()

        KeyEventsBlock.Pack()
        LinkParamsBlock.Pack()

        ' LinkParamsBlock.Pack is empty, so the link parameters are written back exactly as they
        ' were loaded. DataPointsBlock.Pack writes the samples Parse read (or a new file's).
        DataPointsBlock.Pack()

        ' CustomBlock, Custom2Block, Custom3Block and Custom4Block always fill Data, so these four
        ' are written even when the loaded file lacked them. The scope blocks set Data to Nothing
        ' when there is no image, and the trend blocks pack only when they were loaded.
        CustomBlock.Pack()
        Custom2Block.Pack()
        Custom3Block.Pack()
        Custom4Block.Pack()
        CustomScopeImageBlock.Pack()
        CustomScopeImageBlock2.Pack()
        CustomLTSBlock.Pack()
        CustomTrendBlock.Pack()
        CustomTrendBlock2.Pack()

        ' The Map must be packed after all other blocks, because its directory lists only blocks
        ' whose Data is not Nothing and records each buffer's current length.
        MapBlock.Pack()
        ' Total file length is the Map plus every present block. Example: a 44-byte Map, 100-byte
        ' GenParams and 200-byte FxdParams give 344 bytes.
        Length += MapBlock.Data.Length
        If Not (GeneralParamsBlock.Data Is Nothing) Then Length += GeneralParamsBlock.Data.Length
        If Not (SupplierParamsBlock.Data Is Nothing) Then Length += SupplierParamsBlock.Data.Length
        If Not (FixedParamsBlock.Data Is Nothing) Then Length += FixedParamsBlock.Data.Length
        If Not (KeyEventsBlock.Data Is Nothing) Then Length += KeyEventsBlock.Data.Length
        If Not (LinkParamsBlock.Data Is Nothing) Then Length += LinkParamsBlock.Data.Length
        If Not (DataPointsBlock.Data Is Nothing) Then Length += DataPointsBlock.Data.Length
        If Not (CustomBlock.Data Is Nothing) Then Length += CustomBlock.Data.Length
        If Not (Custom2Block.Data Is Nothing) Then Length += Custom2Block.Data.Length
        If Not (Custom3Block.Data Is Nothing) Then Length += Custom3Block.Data.Length
        If Not (Custom4Block.Data Is Nothing) Then Length += Custom4Block.Data.Length
        If Not (CustomScopeImageBlock.Data Is Nothing) Then Length += CustomScopeImageBlock.Data.Length
        If Not (CustomScopeImageBlock2.Data Is Nothing) Then Length += CustomScopeImageBlock2.Data.Length
        If Not (CustomLTSBlock.Data Is Nothing) Then Length += CustomLTSBlock.Data.Length
        If Not (CustomTrendBlock.Data Is Nothing) Then Length += CustomTrendBlock.Data.Length
        If Not (CustomTrendBlock2.Data Is Nothing) Then Length += CustomTrendBlock2.Data.Length

        ' Data must already exist, which Load or LoadForFileList ensures, because Array.Clear is
        ' given it before the resize.
        Array.Clear(Data, 0, Data.Length)
        ReDim Preserve Data(Length - 1)
        ' The Map goes first and the blocks follow in exactly the order MapBlock.Pack lists them;
        ' MapBlock.Parse locates each block by summing lengths in directory order, so the two
        ' orders must stay identical.
        Array.Copy(MapBlock.Data, 0, Data, Index, MapBlock.Data.Length)
        Index += MapBlock.Data.Length
        If Not (GeneralParamsBlock.Data Is Nothing) Then
            Array.Copy(GeneralParamsBlock.Data, 0, Data, Index, GeneralParamsBlock.Data.Length)
            Index += GeneralParamsBlock.Data.Length
        End If
        If Not (SupplierParamsBlock.Data Is Nothing) Then
            Array.Copy(SupplierParamsBlock.Data, 0, Data, Index, SupplierParamsBlock.Data.Length)
            Index += SupplierParamsBlock.Data.Length
        End If
        If Not (FixedParamsBlock.Data Is Nothing) Then
            Array.Copy(FixedParamsBlock.Data, 0, Data, Index, FixedParamsBlock.Data.Length)
            Index += FixedParamsBlock.Data.Length
        End If

        If Not (KeyEventsBlock.Data Is Nothing) Then
            Array.Copy(KeyEventsBlock.Data, 0, Data, Index, KeyEventsBlock.Data.Length)
            Index += KeyEventsBlock.Data.Length
        End If

        If Not (LinkParamsBlock.Data Is Nothing) Then
            Array.Copy(LinkParamsBlock.Data, 0, Data, Index, LinkParamsBlock.Data.Length)
            Index += LinkParamsBlock.Data.Length
        End If

        If Not (DataPointsBlock.Data Is Nothing) Then
            Array.Copy(DataPointsBlock.Data, 0, Data, Index, DataPointsBlock.Data.Length)
            Index += DataPointsBlock.Data.Length
        End If

        If Not (CustomBlock.Data Is Nothing) Then
            Array.Copy(CustomBlock.Data, 0, Data, Index, CustomBlock.Data.Length)
            Index += CustomBlock.Data.Length
        End If

        If Not (Custom2Block.Data Is Nothing) Then
            Array.Copy(Custom2Block.Data, 0, Data, Index, Custom2Block.Data.Length)
            Index += Custom2Block.Data.Length
        End If

        If Not (Custom3Block.Data Is Nothing) Then
            Array.Copy(Custom3Block.Data, 0, Data, Index, Custom3Block.Data.Length)
            Index += Custom3Block.Data.Length
        End If

        If Not (Custom4Block.Data Is Nothing) Then
            Array.Copy(Custom4Block.Data, 0, Data, Index, Custom4Block.Data.Length)
            Index += Custom4Block.Data.Length
        End If

        If Not (CustomScopeImageBlock.Data Is Nothing) Then
            Array.Copy(CustomScopeImageBlock.Data, 0, Data, Index, CustomScopeImageBlock.Data.Length)
            Index += CustomScopeImageBlock.Data.Length
        End If

        If Not (CustomScopeImageBlock2.Data Is Nothing) Then
            Array.Copy(CustomScopeImageBlock2.Data, 0, Data, Index, CustomScopeImageBlock2.Data.Length)
            Index += CustomScopeImageBlock2.Data.Length
        End If

        If Not (CustomLTSBlock.Data Is Nothing) Then
            Array.Copy(CustomLTSBlock.Data, 0, Data, Index, CustomLTSBlock.Data.Length)
            Index += CustomLTSBlock.Data.Length
        End If

        If Not (CustomTrendBlock.Data Is Nothing) Then
            Array.Copy(CustomTrendBlock.Data, 0, Data, Index, CustomTrendBlock.Data.Length)
            Index += CustomTrendBlock.Data.Length
        End If

        If Not (CustomTrendBlock2.Data Is Nothing) Then
            Array.Copy(CustomTrendBlock2.Data, 0, Data, Index, CustomTrendBlock2.Data.Length)
            Index += CustomTrendBlock2.Data.Length
        End If

        ' FileMode.Create truncates an existing file, so the written file is exactly Data.Length
        ' bytes.
        Dim s As FileStream = New FileStream(FilePath, FileMode.Create, FileAccess.Write)
        s.Write(Data, 0, Data.Length)
        s.Close()
    End Sub

    ''' <summary>
    ''' Conversion for the quick file-list path: only header and fixed parameters are copied,
    ''' matching the blocks LoadForFileList decoded. The trace keeps a reference to this file
    ''' object.
    ''' </summary>
    Public Function ConvertToInternalTraceFormatForFileList(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Not ConvertToInternalTraceFormat_GenParams(Trace, FirstErrorMessage) Then Return False
        If Not ConvertToInternalTraceFormat_FxdParams(Trace, FirstErrorMessage) Then Return False
        Trace.TelcordiaFile = Me
        Return True
    End Function

    ''' <summary>
    ''' Full conversion into the trace. GenParams sets the nominal wavelength, FxdParams may
    ''' override it and sets MetersPerPoint, pulse width and range, DataPts builds the point list,
    ''' and KeyEvents builds span and event objects from those points. The custom steps that follow
    ''' can override earlier values: TTI replaces the test date, TT2 the average count, and Trend2
    ''' the company, customer and job set by TT3.
    ''' </summary>
    Public Function ConvertToInternalTraceFormat(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Not ConvertToInternalTraceFormat_GenParams(Trace, FirstErrorMessage) Then Return False
        If Not ConvertToInternalTraceFormat_FxdParams(Trace, FirstErrorMessage) Then Return False
        If Not ConvertToInternalTraceFormat_DataPts(Trace, FirstErrorMessage) Then Return False
        If Not ConvertToInternalTraceFormat_KeyEvents(Trace, FirstErrorMessage) Then Return False
        ' Results of these later steps are ignored, but exceptions from them, such as an
        ' undecodable scope image, propagate to the caller.
        ConvertToInternalTraceFormat_TTI(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_TT2(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_TT3(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_TT4(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_ScopeImage(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_ScopeImage2(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_LTSFile(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_TrendFile(Trace, FirstErrorMessage)
        ConvertToInternalTraceFormat_Trend2(Trace, FirstErrorMessage)
        ' Calculate_LinkLoss is given the file already attached to the trace, since TelcordiaFile
        ' is set to this object only on the next line.
        Trace.Calculate_LinkLoss(Trace.TelcordiaFile)
        Trace.TelcordiaFile = Me
        Return True
    End Function

    ''' <summary>
    ''' Copies GenParams fields into the trace header. Always returns True; it creates the header
    ''' when the trace has none.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_GenParams(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        Dim FiberType As String = ""

        ' Fiber type code 652 maps to the single-mode string, 651 to the multi-mode string, and
        ' any other code to the unknown string.
        If GeneralParamsBlock.FiberType = 652 Then
            FiberType = My.Resources.str_Single_Mode
        ElseIf GeneralParamsBlock.FiberType = 651 Then
            FiberType = My.Resources.str_Multi_Mode
        Else
            FiberType = My.Resources.str_Unknown
        End If

        If Trace.Header Is Nothing Then Trace.Header = New HeaderInfo
        Trace.Header.CableID = GeneralParamsBlock.CableID.Trim
        Trace.Header.FiberID = GeneralParamsBlock.FiberID.Trim
        Trace.Header.FiberType = FiberType
        ' Nominal wavelength is an integer in nm; picometres are nm times 1000, so 1550 gives
        ' 1550000.
        Trace.WavelengthString = GeneralParamsBlock.NominalWavelength.ToString & " nm"
        Trace.WavelengthInPicometers = GeneralParamsBlock.NominalWavelength * 1000
        Trace.Header.LocationFrom = GeneralParamsBlock.OriginatingLocation.Trim
        Trace.Header.LocationTo = GeneralParamsBlock.TerminatingLocation.Trim
        Trace.Header.CableType = GeneralParamsBlock.CableCode.Trim
        ' The stored integer is divided by 1000, so 2500 becomes 2.5;
        ' ConvertFromInternalTraceFormat_GenParams multiplies by 1000 on the way back.
        Trace.UserOffset = GeneralParamsBlock.UserOffset / 1000.0
        Trace.Header.OperatorName = GeneralParamsBlock.Operator_.Trim
        Trace.Header.Notes = GeneralParamsBlock.Comment.Trim

        Return True
    End Function
    ''' <summary>
    ''' GenParams.Parse assigns the returned string to the Int16 NominalWavelength, so a numeric
    ''' string is converted and rounded to an integer while an empty string makes that conversion
    ''' throw.
    ''' </summary>
    Private Shared Function CheckDWDMWavelength(ByVal wavelength As Short) As String
        ' Added 6/19/2009:
        ' Output simliar to how Yokogawa modifies the trace to display the DWDM wavelength instead of the exact WL.
        ' Expected input is the Expanded wavelength. e.g. 3825 or 13020 (ZERO PRECISION)        
        Select Case wavelength
            ' Example: 3825 gives 3825 * 4 / 10 + 0.2 = 1530.2, which GenParams.Parse stores as
            ' 1530; 3912 gives 1565.0.
            Case 3825 To 3912  ' DWDM Frequency 38, 61, 84, 107, 12 (0.5 nm increments)
                Dim dwdm As Double
                dwdm = (wavelength * 4) / 10 + 0.2
                Return dwdm.ToString ' display in frequency
            ' Example: 15500 gives 1550, so the stored nominal wavelength becomes 1550.
            Case 15000 To 16000 ' SUM band
                Dim dwdm As Double
                dwdm = wavelength / 10
                Return dwdm.ToString ' display in wavelength
            ' For any other value the empty string cannot become an Int16, the cast throws, and
            ' GenParams.Parse returns False, which fails Load.
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Copies acquisition settings into the trace: wavelength refinement, a backscatter value
    ''' looked up from pulse width and wavelength, pulse width, test date, IOR, distance unit,
    ''' thresholds, metres per point, range and the range text. Always returns True; the trace
    ''' header must already exist, which the GenParams step ensures.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_FxdParams(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        Dim DateTime_ As DateTime

        'check for dwdm wavelength
        If FixedParamsBlock.ActualWavelength > 10000 Then
            ' Values above 10000 are treated as tenths of a nanometre: 15501 gives 1550.1 nm and
            ' 1550100 picometres, replacing the nominal value set by the GenParams step.
            Trace.WavelengthString = (FixedParamsBlock.ActualWavelength / 10).ToString & " nm"
            Trace.WavelengthInPicometers = FixedParamsBlock.ActualWavelength * 100
        ElseIf FixedParamsBlock.ActualWavelength = 1650 Then
            GeneralParamsBlock.NominalWavelength = 1650
            Trace.WavelengthString = GeneralParamsBlock.NominalWavelength.ToString & " nm"
        End If

        'Get Backscatter / IOR
        Dim Bs As Single

        ' Backscatter comes from a table keyed by pulse width and nominal wavelength; for example
        ' 100 at 1550 gives 62. A pulse width or wavelength outside the listed values leaves Bs at
        ' 0.
        Select Case FixedParamsBlock.PulseWidth
            Case 5
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 61.0F
                    Case 1300
                        Bs = 69.0F
                    Case 1310
                        Bs = 70.0F
                    Case 1490
                        Bs = 74.0F
                    Case 1550
                        Bs = 75.0F
                    Case 1625
                        Bs = 76.0F
                    Case 1650
                        Bs = 76.0F
                End Select
            Case 10
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 58.0F
                    Case 1300
                        Bs = 66.0F
                    Case 1310
                        Bs = 67.0F
                    Case 1490
                        Bs = 71.0F
                    Case 1550
                        Bs = 72.0F
                    Case 1625
                        Bs = 73.0F
                    Case 1650
                        Bs = 73.0F
                End Select
            Case 20
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 55.0F
                    Case 1300
                        Bs = 63.0F
                    Case 1310
                        Bs = 64.0F
                    Case 1490
                        Bs = 68.0F
                    Case 1550
                        Bs = 69.0F
                    Case 1625
                        Bs = 70.0F
                    Case 1650
                        Bs = 70.0F
                End Select
            Case 30
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 53.0F
                    Case 1300
                        Bs = 61.0F
                    Case 1310
                        Bs = 62.0F
                    Case 1490
                        Bs = 66.0F
                    Case 1550
                        Bs = 67.0F
                    Case 1625
                        Bs = 68.0F
                    Case 1650
                        Bs = 68.0F
                End Select
            Case 100
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 48.0F
                    Case 1300
                        Bs = 56.0F
                    Case 1310
                        Bs = 57.0F
                    Case 1490
                        Bs = 61.0F
                    Case 1550
                        Bs = 62.0F
                    Case 1625
                        Bs = 63.0F
                    Case 1650
                        Bs = 63.0F
                End Select
            Case 300
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 43.0F
                    Case 1300
                        Bs = 51.0F
                    Case 1310
                        Bs = 52.0F
                    Case 1490
                        Bs = 56.0F
                    Case 1550
                        Bs = 57.0F
                    Case 1625
                        Bs = 58.0F
                    Case 1650
                        Bs = 58.0F
                End Select
            Case 1000
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 38.0F
                    Case 1300
                        Bs = 46.0F
                    Case 1310
                        Bs = 47.0F
                    Case 1490
                        Bs = 51.0F
                    Case 1550
                        Bs = 52.0F
                    Case 1625
                        Bs = 53.0F
                    Case 1650
                        Bs = 53.0F
                End Select
            Case 3000
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 33.0F
                    Case 1300
                        Bs = 41.0F
                    Case 1310
                        Bs = 42.0F
                    Case 1490
                        Bs = 46.0F
                    Case 1550
                        Bs = 47.0F
                    Case 1625
                        Bs = 48.0F
                    Case 1650
                        Bs = 48.0F
                End Select
            Case 10000
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 28.0F
                    Case 1300
                        Bs = 36.0F
                    Case 1310
                        Bs = 37.0F
                    Case 1490
                        Bs = 41.0F
                    Case 1550
                        Bs = 42.0F
                    Case 1625
                        Bs = 43.0F
                    Case 1650
                        Bs = 43.0F
                End Select
            Case 20000
                Select Case GeneralParamsBlock.NominalWavelength
                    Case 850
                        Bs = 25.0F
                    Case 1300
                        Bs = 33.0F
                    Case 1310
                        Bs = 34.0F
                    Case 1490
                        Bs = 38.0F
                    Case 1550
                        Bs = 39.0F
                    Case 1625
                        Bs = 40.0F
                    Case 1650
                        Bs = 40.0F
                End Select
        End Select

        ' The first pulse width from the FxdParams list is used directly as nanoseconds for the
        ' trace.
        Trace.PulseWidthInNanoseconds = FixedParamsBlock.PulseWidth
        Trace.PulseWidthString = Trace.PulseWidthInNanoseconds.ToString & " ns"

        ' UTC is seconds since 1970-01-01 00:00; AddSeconds turns it into a Date.
        DateTime_ = New Date(1970, 1, 1, 0, 0, 0, 0)
        DateTime_ = DateTime_.AddSeconds(FixedParamsBlock.UTC)

        ' A year before 2000 or after 3000 is rejected; a UTC of 0 gives 1970, so the file's
        ' creation time is used instead, or the 1970 epoch when the trace has no file path.
        If (DateTime_.Year < 2000) Or (DateTime_.Year > 3000) Then
            If Not Trace.FilePath Is Nothing Then
                DateTime_ = System.IO.File.GetCreationTime(Trace.FilePath)
            Else
                DateTime_ = New Date(1970, 1, 1, 0, 0, 0, 0)
            End If
        End If

        Trace.Header.TestDate = DateTime_
        ' The IOR is stored on the trace as text; the range calculation below reads it back from
        ' that text.
        Trace.IOR = FixedParamsBlock.IOR.ToString
        Trace.DistanceUnit = FixedParamsBlock.DistanceUnit
        Trace.BackScatter = Bs

        ' The average count is turned into the trace's average setting by the helper; a nonzero
        ' CompleteAverages in TT2 replaces it later.
        Trace.CurrentAverage = Util.GetScanTimeFromNumAverageSetting(FixedParamsBlock.NumAverages)

        Trace.dBOffset = "0"

        ' Thresholds are stored in thousandths: a LossThresh of 200 gives 0.2, used for both
        ' splice and connector loss.
        Trace.Thresholds.SpliceLoss.Value = FixedParamsBlock.LossThresh / 1000.0F
        Trace.Thresholds.ConnectorLoss.Value = Trace.Thresholds.SpliceLoss.Value
        ' Reflectance thresholds are stored positive and shown negative: 40000 gives -40. A zero
        ' threshold disables the reflectance check.
        Trace.Thresholds.Reflectance.Value = -(FixedParamsBlock.ReflThresh / 1000.0F)
        If Trace.Thresholds.Reflectance.Value = 0.0 Then Trace.Thresholds.Reflectance.Enabled = False
        ' EOFThresh was already multiplied by 10 in FxdParams.Parse, so a stored 300 becomes 3000
        ' there and 3.0 here.
        Trace.Thresholds.EOF.Value = FixedParamsBlock.EOFThresh / 1000.0F

        ' Example: DataSpacing 333564 with IOR 1.499 and a zero global adjustment gives (333564 /
        ' 333564) * (1.499 / 1.499) = 1.0.
        Trace.MetersPerPoint = (FixedParamsBlock.DataSpacing / 333564.0) * (1.499 / (FixedParamsBlock.IOR + frmMain.Global_IOR_Adjustment))

        ' With no acquisition range, RangeInMeters stays as it was and the DataPts step chooses a
        ' range from the trace length.
        If Not (FixedParamsBlock.AcquisitionRange = 0) Then
            ' Example: AcquisitionRange 100000 with IOR 1.5 gives 100000 * 0.0299792458 / 1.5 =
            ' 1998.6, stored unrounded in Range.InMeters and rounded to 1999 in RangeInMeters.
            Dim RangeInKilometers As Double = (FixedParamsBlock.AcquisitionRange * (0.0299792458 / (Trace.IOR + frmMain.Global_IOR_Adjustment)))
            Trace.Range.InMeters = RangeInKilometers
            Trace.RangeInMeters = Math.Round(RangeInKilometers, 0)
        End If


        '*** v2.0.9b changes ***
        If SupplierParamsBlock.TTIFile = True Then
            ' For TTI files the range distance is in whole units when the unit is mt: 2500 gives
            ' 2.5 Km and 800 gives 800 mt.
            If Trace.DistanceUnit = "mt" Then
                If FixedParamsBlock.AcquisitionRangeDistance >= 1000 Then
                    Trace.RangeString = ((FixedParamsBlock.AcquisitionRangeDistance / 1000.0).ToString & " Km")
                Else
                    Trace.RangeString = FixedParamsBlock.AcquisitionRangeDistance.ToString & " " & Trace.DistanceUnit
                End If
            Else
                ' Other TTI units store the range in tenths, so 125 gives 12.5 followed by the
                ' unit.
                Trace.RangeString = (FixedParamsBlock.AcquisitionRangeDistance / 10.0).ToString & " " & FixedParamsBlock.DistanceUnit 'v2.0.9b
            End If
        ElseIf Not FixedParamsBlock.AcquisitionRangeDistance = 0 Then
            ' For other suppliers a nonzero range distance is shown as stored, followed by the
            ' unit.
            Trace.RangeString = FixedParamsBlock.AcquisitionRangeDistance.ToString & " " & FixedParamsBlock.DistanceUnit
        ElseIf Not FixedParamsBlock.AcquisitionRange = 0 Then
            ' Otherwise the text is built from RangeInMeters for km and mt units only; any other
            ' unit leaves RangeString unchanged.
            If FixedParamsBlock.DistanceUnit.ToUpper = "KM" Then
                Trace.RangeString = (Trace.RangeInMeters / 1000.0).ToString & " " & FixedParamsBlock.DistanceUnit
            ElseIf FixedParamsBlock.DistanceUnit.ToUpper = "MT" Then
                Trace.RangeString = (Trace.RangeInMeters).ToString & " " & FixedParamsBlock.DistanceUnit
            End If
        End If
        '***

        Return True
    End Function

    ''' <summary>
    ''' Builds the trace's plot points from the first scale-factor set of DataPts, and picks a
    ''' display range when none was set. The point list is replaced on every call, and
    ''' ConvertToInternalTraceFormat_TT4 calls this again after marking the launch span. Always
    ''' returns True.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_DataPts(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        Dim DataSpacingInMeters As Double

        'v2.0.9b
        Dim VelocityOfLight As Double
        ' TTI files use the same spacing formula as MetersPerPoint in the FxdParams step.
        If SupplierParamsBlock.TTIFile = True Then
            DataSpacingInMeters = ((FixedParamsBlock.DataSpacing / 333564.0) * (1.499 / (FixedParamsBlock.IOR + frmMain.Global_IOR_Adjustment)))
        Else
            ' Other files scale by the IOR-adjusted factor and divide by 10000: DataSpacing 100000
            ' with IOR 1.5 gives about 0.19986.
            VelocityOfLight = 0.0299792458 / (FixedParamsBlock.IOR + frmMain.Global_IOR_Adjustment)
            DataSpacingInMeters = (FixedParamsBlock.DataSpacing * VelocityOfLight / 10000.0)
        End If

        Dim TotalDistance As Double
        ' The range is the bucket whose lower bound the total exceeds; each bound is three
        ' quarters of its range. Example: 0.2 * 30000 points = 6000 is not above 6000, so it falls
        ' to the next bucket and gives 4000.
        If Trace.RangeInMeters = 0 Then
            TotalDistance = DataSpacingInMeters * DataPointsBlock.NumDataPoints
            If TotalDistance > 192000 Then
                Trace.RangeInMeters = 256000
            ElseIf TotalDistance > 96000 Then
                Trace.RangeInMeters = 128000
            ElseIf TotalDistance > 48000 Then
                Trace.RangeInMeters = 64000
            ElseIf TotalDistance > 24000 Then
                Trace.RangeInMeters = 32000
            ElseIf TotalDistance > 12000 Then
                Trace.RangeInMeters = 16000
            ElseIf TotalDistance > 6000 Then
                Trace.RangeInMeters = 8000
            ElseIf TotalDistance > 3000 Then
                Trace.RangeInMeters = 4000
            ElseIf TotalDistance > 1500 Then
                Trace.RangeInMeters = 2000
            ElseIf TotalDistance > 750 Then
                Trace.RangeInMeters = 1000
            ElseIf TotalDistance > 375 Then
                Trace.RangeInMeters = 500
            Else
                Trace.RangeInMeters = 250
            End If
        End If

        ' A new list is created so a repeated call does not append a second copy of the points.
        Trace.ZedGraph.PointList = New ZedGraph.PointPairList

        Dim TotalLoss As Double = 0.0
        Dim LevelF As Object

        ' The launch location is read once per rebuild and subtracted from every x value below.
        LevelF = Trace.GetLaunchLocationInKm

        ' NumDataPoints must not exceed the point count of scale-factor set 0, or the indexing
        ' below throws.
        For i As Integer = 0 To (DataPointsBlock.NumDataPoints - 1)
            ' x is the sample index times spacing / 1000, less the user offset. Example: spacing
            ' 0.5 and i = 2000 give 1.0; with UserOffset 0.1 this is 0.9.
            Dim Distance As Double = (i * (DataSpacingInMeters / 1000.0)) - Trace.UserOffset
            ' The value is then scaled for the file's unit: KF multiplies by 3.28084, FT by
            ' 3280.84, MI by 0.621371; km and mt leave it as is. The 0.9 above becomes 2952.756
            ' for FT.
            If FixedParamsBlock.DistanceUnit.ToUpper = "KF" Then
                Distance *= 3.28084
            ElseIf FixedParamsBlock.DistanceUnit.ToUpper = "FT" Then
                Distance *= 3280.84
            ElseIf FixedParamsBlock.DistanceUnit.ToUpper = "MI" Then
                Distance *= 0.621371
            End If
            Distance -= LevelF
            ' Samples are stored in thousandths and subtracted from a base: raw 20000 gives 44.0
            ' for most files and 20.0 for TTI files, which use a base of 40.
            If SupplierParamsBlock.TTIFile = True Then
                Trace.ZedGraph.PointList.Add(Distance, 40.0 - (DataPointsBlock.DataPointsForScaleFactor(0)(i) / 1000.0)) 'v2.0.9b
            Else
                Trace.ZedGraph.PointList.Add(Distance, 64.0 - (DataPointsBlock.DataPointsForScaleFactor(0)(i) / 1000.0)) 'v2.0.9b
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Finds the first index after a pulse-dependent dead zone where a regression over a short
    ''' window of plot points has a positive slope below a wavelength-dependent limit. The window
    ''' slides one point at a time; if it reaches EndIndex without an acceptable slope, StartIndex
    ''' is returned. The plot points and MetersPerPoint must already be set.
    ''' </summary>
    Public Function FindLaunchLevelIndex(ByVal StartIndex As Integer, ByVal EndIndex As Integer, ByRef Trace As OTDR_Trace_Class) As Integer
        Dim IndexA, IndexB As Integer
        Dim EndOfPulseIndex As Double
        Dim MinPointsForR2 As Integer

        ' MinPointsForR2 is the slope limit: 5 for wavelengths under 1350000 pm, otherwise 2.
        If Trace.WavelengthInPicometers < 1350000 Then
            MinPointsForR2 = 5
        Else
            MinPointsForR2 = 2
        End If


        ' Window geometry: pulse width in ns / 10, in points, at least 5. The first window starts
        ' two such lengths after StartIndex and spans at least 14 points. Example: 100 ns at 0.5 m
        ' per point gives 20, IndexA = StartIndex + 40, IndexB = IndexA + 20; at 4 m per point 2.5
        ' is raised to 5, IndexA = StartIndex + 10 and the span is raised to 14.
        Dim PulseWidth As Double = CDbl(Trace.PulseWidthInNanoseconds) / 10.0
        Dim NumOfTen As Double = PulseWidth / Trace.MetersPerPoint
        If NumOfTen < 5 Then NumOfTen = 5
        EndOfPulseIndex = StartIndex + NumOfTen
        IndexA = EndOfPulseIndex + NumOfTen
        If NumOfTen < 14 Then NumOfTen = 14
        IndexB = IndexA + NumOfTen

        ' These lookups throw when the first window runs past the end of the point list; the
        ' KeyEvents step catches that exception.
        Dim PointA As ZedGraph.PointPair = Trace.ZedGraph.PointList(IndexA)
        Dim PointB As ZedGraph.PointPair = Trace.ZedGraph.PointList(IndexB)

        Dim Slope As Double

        Do
            Dim tempPointList As ZedGraph.PointPairList
            Dim tempIndex As Integer

            tempPointList = New ZedGraph.PointPairList
            tempIndex = 0

            Dim LevelOneStart As Double = Trace.ZedGraph.PointList(IndexA).X
            Dim LevelOneEnd As Double = Trace.ZedGraph.PointList(IndexB).X

            ' Points IndexA through IndexB inclusive are copied so the regression works on the
            ' window alone.
            For j As Integer = IndexA To IndexB
                tempPointList.Add(Trace.ZedGraph.PointList(j))
                tempIndex += 1
            Next

            ' ZedGraph's LinearRegression fits a line to the copied points over the window's x
            ' range.
            tempPointList = tempPointList.LinearRegression(tempPointList, tempIndex, LevelOneStart, LevelOneEnd)

            Dim XDistance As Double = tempPointList(tempPointList.Count - 1).X - tempPointList(0).X
            Dim XDistanceKM As Double = UoM.Convert_FromCurrent_ToKilometers(XDistance)
            ' Slope is the fall in y from the first to the last fitted point per kilometre, with
            ' the x span converted to km by UoM. Example: y falling from 20.0 to 19.7 over 0.1 km
            ' gives 3.
            Slope = (tempPointList(0).Y - tempPointList(tempPointList.Count - 1).Y) / XDistanceKM

            ' A slope of 3 is accepted under the limit of 5 but rejected under the limit of 2, in
            ' which case the window moves one point to the right.
            If Slope < MinPointsForR2 And Slope > 0 Then
                Exit Do
            Else
                IndexA += 1
                IndexB += 1
                ' Once the window's end would pass EndIndex - 1, the search stops and StartIndex
                ' is returned as the launch level.
                If IndexB > EndIndex - 1 Then
                    Return StartIndex
                Else
                    PointA = Trace.ZedGraph.PointList(IndexA) 'v2.0.9b adjust LAUNCH LEVEL marker indices
                    PointB = Trace.ZedGraph.PointList(IndexB)
                End If
            End If
        Loop

        Return IndexA
    End Function

    ''' <summary>
    ''' Rebuilds the trace's event collection from the key events. Each key event produces a span
    ''' event, from the launch level after the previous event up to this event, followed by the
    ''' event itself. It also records the optical return loss and link length, and fills Link.Loss
    ''' when that is still 0. Requires the plot points from the DataPts step. Always returns True.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_KeyEvents(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        Dim SpliceLossesEnabled As Boolean = False

        'Key Events Block
        Dim Event_ As OTDR_Event_Class = Nothing
        Dim LaunchEvent As OTDR_Event_Class = Nothing

        Dim LinkDistance As Double = 0.0
        Dim LastEventDistanceInKM As OTDR_Event_Class = Nothing

        Dim LastEvent As TelcordiaKeyEventsBlock.TelcordiaKeyEvent = Nothing

        Dim PreviousIndex As Integer = 0

        ' The collection is cleared so the events are rebuilt from scratch on every conversion.
        If Trace.Events Is Nothing Then Trace.Events.Collection = New Collection
        Trace.Events.Collection.Clear()

        ' Key events are already sorted by propagation time by KeyEventsBlock.Parse, so
        ' PreviousIndex grows from one event to the next.
        For i As Integer = 0 To (KeyEventsBlock.Events.Length - 1)
            LastEvent = KeyEventsBlock.Events(i)

            ' An L in the second code character ends the list; KeyEventsBlock.Parse places it on
            ' the last event of a TTI file that shares its index with an earlier event when no E
            ' or R event exists.
            If LastEvent.EventCode(1) = "L" Then Exit For

            Try
                LaunchEvent = New OTDR_Event_Class(Trace)
                ' The launch level is searched between the previous event's index and this one.
                LaunchEvent.SpanBeginIndex = FindLaunchLevelIndex(PreviousIndex, LastEvent.DataPointIndex, Trace)
                LaunchEvent.SpanEndIndex = LastEvent.DataPointIndex
                LaunchEvent.Index = LaunchEvent.SpanBeginIndex
                LaunchEvent.Flags.Span = True

                ' TwoPoint is the y difference between span start and span end.
                LaunchEvent.TwoPoint = Trace.ZedGraph.PointList.Item(LaunchEvent.SpanBeginIndex).Y - Trace.ZedGraph.PointList.Item(LaunchEvent.SpanEndIndex).Y
                ' DistanceInKilometers first holds the span length to get dB per km, then is reset
                ' to the distance from the previous event. Example: previous 0, launch level 40,
                ' event 1040, 0.5 m per point: span 0.5 km and a 0.2 drop give 0.4 per km, then
                ' distance becomes 1040 * 0.5 / 1000 = 0.52.
                LaunchEvent.DistanceInKilometers = (LaunchEvent.SpanEndIndex - LaunchEvent.SpanBeginIndex) * Trace.MetersPerPoint / 1000.0
                LaunchEvent.dBPerKilometer = LaunchEvent.TwoPoint / LaunchEvent.DistanceInKilometers
                LaunchEvent.DistanceInKilometers = (LaunchEvent.SpanEndIndex - PreviousIndex) * Trace.MetersPerPoint / 1000.0
                PreviousIndex = LaunchEvent.SpanEndIndex

                ' An R event records its span start as the receive index and an A event records
                ' its span end as the launch index, replacing the values read from TT4; the TT4
                ' step then matches spans against these.
                If LastEvent.EventCode(1) = "R" Then Custom4Block.ReceiveIndex = LaunchEvent.SpanBeginIndex 'v2.0.9.d fix connector marker for 23 factory
                If LastEvent.EventCode(1) = "A" Then Custom4Block.LaunchIndex = LaunchEvent.SpanEndIndex

                ' The span is keyed by its index plus S so it never collides with the event key,
                ' which is the bare index. Spans with a negative distance are not added.
                If Not (LaunchEvent.DistanceInKilometers < 0.0) Then Trace.Events.Collection.Add(LaunchEvent, LaunchEvent.Index.ToString & "S", Nothing, Nothing)

            Catch ex As Exception
                ' An exception anywhere in the span part, such as a launch window past the end of
                ' the points, skips this key event entirely, including its own event below.
                Continue For
            End Try

            Event_ = New OTDR_Event_Class(Trace)
            Event_.dBPerKilometer = LastEvent.dBPerKm / 1000.0
            ' For files whose supplier is not TTI, KeyEventsBlock.Parse never reads
            ' DataPointIndex, TwoPointLoss or dBPerKm, so they stay 0 here. Example distance:
            ' index 2000 at 0.5 m per point gives 1.0.
            Event_.DistanceInKilometers = LastEvent.DataPointIndex * Trace.MetersPerPoint / 1000.0
            Event_.PropagationTime = LastEvent.EventPropagationTime
            Event_.Index = LastEvent.DataPointIndex
            Event_.Loss = LastEvent.EventLoss / 1000.0
            Event_.Reflectance = LastEvent.EventReflectance / 1000.0
            Event_.TwoPoint = LastEvent.TwoPointLoss / 1000.0

            ' The first code character sets the flags: 0 non-reflective, 1 reflective, 2
            ' reflective and saturated, 3 macro; any other character leaves the flags at their
            ' defaults.
            If LastEvent.EventCode(0) = "0" Then
                Event_.Flags.Reflective = False
            ElseIf LastEvent.EventCode(0) = "1" Then
                Event_.Flags.Reflective = True
            ElseIf LastEvent.EventCode(0) = "2" Then
                Event_.Flags.Reflective = True
                Event_.Flags.Saturated = True
            ElseIf LastEvent.EventCode(0) = "3" Then
                Event_.Flags.Macro = True
            End If

            ' An E marks the end of fibre; the last such event is kept for the link length below.
            If LastEvent.EventCode(1) = "E" Then
                Event_.Flags.EOF = True
                LastEventDistanceInKM = Event_
            Else
                Event_.Flags.EOF = False
            End If


            '*** check for PON events on TELCORDIA files *** v2.0.9b
            If LastEvent.EventCode(1) = "P" Then
                ' P events take a splitter count from their loss in 3 dB steps starting under 6: a
                ' loss of 8.5 gives 4, and 18 or more gives 64.
                Event_.Flags.PON_3_6_9 = True
                Trace.PON_3_6_9 = True
                If Event_.Loss < 6.0 Then
                    Event_.SplitterCount = 2
                ElseIf Event_.Loss < 9.0 Then
                    Event_.SplitterCount = 4
                ElseIf Event_.Loss < 12.0 Then
                    Event_.SplitterCount = 8
                ElseIf Event_.Loss < 15.0 Then
                    Event_.SplitterCount = 16
                ElseIf Event_.Loss < 18.0 Then
                    Event_.SplitterCount = 32
                Else
                    Event_.SplitterCount = 64
                End If
            ElseIf LastEvent.EventCode(1) = "Q" Then
                ' Q events use steps shifted down by 1 dB, so the same loss of 8.5 gives 8.
                Event_.Flags.PON_2_5_8 = True
                Trace.PON_2_5_8 = True
                If Event_.Loss < 5.0 Then
                    Event_.SplitterCount = 2
                ElseIf Event_.Loss < 8.0 Then
                    Event_.SplitterCount = 4
                ElseIf Event_.Loss < 11.0 Then
                    Event_.SplitterCount = 8
                ElseIf Event_.Loss < 14.0 Then
                    Event_.SplitterCount = 16
                ElseIf Event_.Loss < 17.0 Then
                    Event_.SplitterCount = 32
                Else
                    Event_.SplitterCount = 64
                End If
            Else
                ' Events that are neither P nor Q have both PON flags cleared and no splitter
                ' count.
                Event_.Flags.PON_3_6_9 = False
                Event_.Flags.PON_2_5_8 = False
                Event_.SplitterCount = 0
            End If

            '***

            Try
                ' A second event at the same data-point index has the same key, so Collection.Add
                ' throws and that event is silently dropped.
                Trace.Events.Collection.Add(Event_, Event_.Index, Nothing, Nothing)
            Catch ex As Exception
            End Try
        Next

        ' Optical return loss is stored in thousandths.
        Trace.Link.ORL = KeyEventsBlock.OpticalReturnLoss / 1000.0

        ' With an end event, link length is that event's distance, since LinkDistance stays 0.0
        ' here.
        If Not (LastEventDistanceInKM Is Nothing) Then
            Trace.Link.DistanceInKilometers = LastEventDistanceInKM.DistanceInKilometers - LinkDistance
            ' When no link loss was set, it is taken from the plot: the y value at the launch
            ' level before the first real event minus the y value at the end event.
            If Trace.Link.Loss = 0.0 Then
                Dim NewFirstEvent As OTDR_Event_Class
                Dim StartIndex As Integer
                Dim EndIndex As Integer
                ' Collection items are 1-based; if item 1 is a span, item 2 is its event.
                NewFirstEvent = Trace.Events.Collection.Item(1)
                If NewFirstEvent.Flags.Span = True Then NewFirstEvent = Trace.Events.Collection.Item(2)
                StartIndex = FindLaunchLevelIndex(0, NewFirstEvent.Index, Trace)
                EndIndex = LastEventDistanceInKM.Index
                Trace.Link.Loss = Trace.ZedGraph.PointList(StartIndex).Y - Trace.ZedGraph.PointList(EndIndex).Y
            End If
        Else
            ' Without an end event the loop keeps the last non-span event in collection order, and
            ' link length is its distance, or 0 when there is none.
            Dim FirstEvent As OTDR_Event_Class
            FirstEvent = Nothing
            For Each Event_ In Trace.Events.Collection
                If Event_.Flags.Span = False Then FirstEvent = Event_
            Next
            If FirstEvent Is Nothing Then
                Trace.Link.DistanceInKilometers = 0.0
            Else
                Trace.Link.DistanceInKilometers = FirstEvent.DistanceInKilometers
            End If
        End If

        If SpliceLossesEnabled Then ConvertToInternalTraceFormat_DataPts(Trace, FirstErrorMessage)

        Return True
    End Function

    ''' <summary>
    ''' Overrides the FxdParams test date with the TTI block's date and sets the timestamp. When no
    ''' TTI block was loaded, DotNetDate still holds the default Date value and that is what is
    ''' assigned.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_TTI(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        Trace.Header.TestDate = CustomBlock.DotNetDate
        Trace.TimeStamp = CustomBlock.DotNetDate

        Return True
    End Function

    ''' <summary>
    ''' Enables link-loss and system-ORL thresholds from TT2 values; both are marked valid and
    ''' enabled whether or not a TT2 block was loaded.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_TT2(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        'Custom2Block
        Trace.Thresholds.LinkLoss.Valid = True
        Trace.Thresholds.LinkLoss.Enabled = True
        ' LinkThresh is in thousandths: 1500 gives 1.5.
        Trace.Thresholds.LinkLoss.Value = Math.Round(Custom2Block.LinkThresh / 1000.0F, 2)
        Trace.Thresholds.SystemORL.Valid = True
        Trace.Thresholds.SystemORL.Enabled = True
        ' ORLThresh is in tenths: 275 gives 27.5.
        Trace.Thresholds.SystemORL.Value = Math.Round(Custom2Block.ORLThresh / 10.0F, 2)
        ' A nonzero CompleteAverages replaces the average setting derived from FxdParams.
        If Not (Custom2Block.CompleteAverages = 0) Then Trace.CurrentAverage = CStr(CUInt(Custom2Block.CompleteAverages))
    End Function

    Private Function ConvertToInternalTraceFormat_TT3(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        'Custom3Block
        Trace.Header.JobID = Custom3Block.JobID
        Trace.Header.Customer = Custom3Block.Customer
        Trace.Header.Company = Custom3Block.Company

        Return True
    End Function

    ''' <summary>
    ''' Restores cursor, splice offset and zoom state from TT4 and flags the launch and receive
    ''' spans. Runs after the KeyEvents step because it matches span indices against LaunchIndex and
    ''' ReceiveIndex, which that step may have overwritten.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_TT4(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        'CustomBlock4
        Trace.CursorAIndex = Custom4Block.CursorAIndex
        Trace.CursorBIndex = Custom4Block.CursorBIndex
        ' Only the first eight splice offsets are copied, matching the eight that TT4 stores.
        For i As Integer = 0 To 7
            Trace.SpliceOffset(i) = Custom4Block.SpliceOffsets(i)
        Next
        Trace.ActiveCursor = Custom4Block.ActiveCursor
        Trace.Zoom = Custom4Block.Zoom
        Trace.ZoomY = Custom4Block.ZoomY

        'RWM Enabled For Specific Traces
        Dim Event_ As OTDR_Event_Class

        ' The first span whose end equals LaunchIndex becomes the launch span, and the points are
        ' rebuilt so the x offset from GetLaunchLocationInKm is read again after the flag is set.
        For Each Event_ In Trace.Events.Collection
            If Not Event_.Flags.Span Then Continue For
            If Event_.SpanEndIndex = Custom4Block.LaunchIndex Then
                Event_.Flags.Launch = True

                ConvertToInternalTraceFormat_DataPts(Trace, FirstErrorMessage)

                Exit For
            End If
        Next

        ' The first span whose start equals ReceiveIndex becomes the receive span; when the file
        ' stored 0, ReceiveIndex holds &H7FFFFFFF and no span matches.
        For Each Event_ In Trace.Events.Collection
            If Not Event_.Flags.Span Then Continue For
            If Event_.SpanBeginIndex = Custom4Block.ReceiveIndex Then
                Event_.Flags.Receive = True
                Exit For
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Decodes the stored scope image bytes into a Bitmap; no image leaves the trace unchanged.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_ScopeImage(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If CustomScopeImageBlock.ImageRaw Is Nothing Then Return True
        ' The MemoryStream is left open because a GDI+ image created from a stream needs that
        ' stream for its lifetime; bytes that are not an image make Image.FromStream throw to the
        ' caller.
        Trace.ScopeImage = CType(Image.FromStream(New MemoryStream(CustomScopeImageBlock.ImageRaw)), Bitmap)
        Return True
    End Function

    Private Function ConvertToInternalTraceFormat_ScopeImage2(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        ' Same as the first scope image, using the second scope block.
        If CustomScopeImageBlock2.ImageRaw Is Nothing Then Return True
        Trace.ScopeImage2 = CType(Image.FromStream(New MemoryStream(CustomScopeImageBlock2.ImageRaw)), Bitmap)
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the trace's LTS file object from the raw bytes held by the LTS block.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_LTSFile(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If CustomLTSBlock.LTSFile Is Nothing Then Return True
        Trace.LTSFile = New Class_LTS_File(CustomLTSBlock.LTSFile.raw)
    End Function

    ''' <summary>
    ''' Copies trend metadata and limits to the trace and maps the stored test standard text to one
    ''' of the application's standard objects.
    ''' </summary>
    Private Function ConvertToInternalTraceFormat_TrendFile(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If CustomTrendBlock Is Nothing Then Return True
        ' BlockID is set only by CustomTrendBlock.Parse, so Nothing here means no trend block was
        ' loaded.
        If CustomTrendBlock.BlockID Is Nothing Then Return True

        Trace.TrendData.TrendFile = True
        Trace.TrendData.CalibrationDate = CustomTrendBlock.CalibrationDate
        Trace.TrendData.ModelNumber = CustomTrendBlock.ModelNumber
        Trace.TrendData.SerialNumber = CustomTrendBlock.SerialNumber
        Trace.TrendData.TestStandard = CustomTrendBlock.TestStandard
        Trace.TrendData.VersionNumber = CustomTrendBlock.VersionNumber
        Trace.TrendData.SpliceLossEnabled = CustomTrendBlock.SpliceLossEnabled
        Trace.TrendData.ConnectorLossEnabled = CustomTrendBlock.ConnectorLossEnabled
        Trace.TrendData.SystemORLEnabled = CustomTrendBlock.SystemORLEnabled
        Trace.TrendData.LinkLossEnabled = CustomTrendBlock.LinkLossEnabled
        Trace.TrendData.LengthEnabled = CustomTrendBlock.LengthEnabled
        Trace.TrendData.AttenuationEnabled = CustomTrendBlock.AttenuationEnabled
        Trace.TrendData.SpliceLossMax = CustomTrendBlock.SpliceLossMax
        Trace.TrendData.ConnectorLossMax = CustomTrendBlock.ConnectorLossMax
        Trace.TrendData.SystemORLMax = CustomTrendBlock.SystemORLMax
        Trace.TrendData.LinkLossMax = CustomTrendBlock.LinkLossMax
        Trace.TrendData.LengthMax = CustomTrendBlock.LengthMax
        Trace.TrendData.AttenuationMax = CustomTrendBlock.AttenuationMax

        '***New 8/20/2011
        If CustomTrendBlock.TestStandard.Contains("ANSI/TIA 568.3-E: 2022") Then
            ' The text was read as a fixed-width field and may end in NUL bytes, so the test is
            ' Contains rather than equality; the first listed standard found in the text wins.
            Trace.TestStandard = My.Forms.frmMain.STANDARD_ANSI_TIA_568_3_E_2022
        ElseIf CustomTrendBlock.TestStandard.Contains("ISO/IEC 14763-3: 2014") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_ISO_IEC_14763_3_2014
        ElseIf CustomTrendBlock.TestStandard.Contains("ISO/IEC 11801-2017") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_ISO_IEC_11801_2017
        ElseIf CustomTrendBlock.TestStandard.Contains("EN 50173: 2018") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_EN_50173_2018

        ElseIf CustomTrendBlock.TestStandard.Contains("1G-SX OM1") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_1G_SX_OM1
        ElseIf CustomTrendBlock.TestStandard.Contains("1G-SX OM2") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_1G_SX_OM2
        ElseIf CustomTrendBlock.TestStandard.Contains("1G-LX OMx") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_1G_LX_OMX
        ElseIf CustomTrendBlock.TestStandard.Contains("10G-S OM3") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_10G_S_OM3
        ElseIf CustomTrendBlock.TestStandard.Contains("10G-S OM4") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_10G_S_OM4
        ElseIf CustomTrendBlock.TestStandard.Contains("10G-LX4 OMx") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_10G_LX4_OMX
        ElseIf CustomTrendBlock.TestStandard.Contains("40G-SR4 OM3") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_40G_SR4_OM3
        ElseIf CustomTrendBlock.TestStandard.Contains("40G-SR4 OM4") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_40G_SR4_OM4
        ElseIf CustomTrendBlock.TestStandard.Contains("100G-SR4 OM3") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_100G_SR4_OM3
        ElseIf CustomTrendBlock.TestStandard.Contains("100G-SR4 OM4") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_100G_SR4_OM4
        ElseIf CustomTrendBlock.TestStandard.Contains("100G-SR10 OM3") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_100G_SR10_OM3
        ElseIf CustomTrendBlock.TestStandard.Contains("100G-SR10 OM4") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_100G_SR10_OM4

        ElseIf CustomTrendBlock.TestStandard.Contains("1G-LX SM") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_1G_LX_SM
        ElseIf CustomTrendBlock.TestStandard.Contains("10G-LX4 SM") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_10G_LX4_SM
        ElseIf CustomTrendBlock.TestStandard.Contains("10G-E SM") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_10G_E_SM
        ElseIf CustomTrendBlock.TestStandard.Contains("10G-L SM") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_10G_L_SM
        ElseIf CustomTrendBlock.TestStandard.Contains("40G-LR4 SM") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_40G_LR4_SM
        ElseIf CustomTrendBlock.TestStandard.Contains("100G-LR4 SM") Then
            Trace.TestStandard = My.Forms.frmMain.STANDARD_100G_LR4_SM

        Else 'Unknown test standard
            ' Unrecognised text clears the standard and replaces the stored name with the
            ' manual-limits string.
            Trace.TestStandard = Nothing
            Trace.TrendData.TestStandard = My.Resources.str_Manual_Limits

        End If
    End Function

    Private Function ConvertToInternalTraceFormat_Trend2(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        ' Copies company, customer and job from TREND2 when that block was loaded, replacing the
        ' values taken from TT3.
        If CustomTrendBlock2 Is Nothing Then Return True
        If CustomTrendBlock2.BlockID Is Nothing Then Return True

        '*** add company/customer names *** v2.0.4g
        Trace.Header.Company = CustomTrendBlock2.CompanyName
        Trace.Header.Customer = CustomTrendBlock2.CustomerName
        Trace.Header.JobID = CustomTrendBlock2.JobID
        '***
    End Function

    ''' <summary>
    ''' Copies edited trace values back into the blocks so Save can write them. SupParams, DataPts
    ''' and the TTI date block are not touched and keep their loaded values. Returns False at the
    ''' first step that does, though most steps always return True.
    ''' </summary>
    Public Function ConvertFromInternalTraceFormat(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        ' Save writes to this path afterwards.
        FilePath = Trace.FilePath
        If Not ConvertFromInternalTraceFormat_GenParams(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_FxdParams(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_KeyEvents(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_TT2(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_TT3(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_TT4(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_ScopeImage(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_ScopeImage2(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_LTSFile(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_TrendFile(Trace, FirstErrorMessage) Then Return False
        If Not ConvertFromInternalTraceFormat_Trend2(Trace, FirstErrorMessage) Then Return False '*** add company name *** v2.0.5

        Return True
    End Function


    ''' <summary>
    ''' Copies header text and user offset into GenParams; fiber type and wavelength are not written
    ''' back. A trace without a header leaves the block unchanged.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_GenParams(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Trace.Header Is Nothing Then Return True

        GeneralParamsBlock.CableID = Trace.Header.CableID
        GeneralParamsBlock.FiberID = Trace.Header.FiberID
        GeneralParamsBlock.OriginatingLocation = Trace.Header.LocationFrom
        GeneralParamsBlock.TerminatingLocation = Trace.Header.LocationTo
        GeneralParamsBlock.CableCode = Trace.Header.CableType
        ' The offset is stored in thousandths: 2.5 becomes 2500.
        GeneralParamsBlock.UserOffset = Trace.UserOffset * 1000.0 'v2.0.9b
        GeneralParamsBlock.Operator_ = Trace.Header.OperatorName
        GeneralParamsBlock.Comment = Trace.Header.Notes

        Return True
    End Function

    ''' <summary>
    ''' Copies IOR, distance unit and thresholds into FxdParams.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_FxdParams(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        Try
            ' An IOR text that does not parse leaves the previous IOR and GroupIndex unchanged.
            FixedParamsBlock.IOR = Double.Parse(Trace.IOR)
            ' GroupIndex holds the IOR times 100000: 1.4682 becomes 146820, the inverse of
            ' FxdParams.Parse.
            FixedParamsBlock.GroupIndex = FixedParamsBlock.IOR * 100000.0
        Catch ex As Exception

        End Try
        FixedParamsBlock.DistanceUnit = Trace.DistanceUnit

        ' The scaled values go into UInt16 fields, so a value that scales outside 0 to 65535, such
        ' as a negative loss or a positive reflectance, makes CUShort throw and this step is not
        ' guarded.
        FixedParamsBlock.LossThresh = CUShort(Trace.Thresholds.SpliceLoss.Value * 1000.0) 'v2.0.9b - More precision
        FixedParamsBlock.ReflThresh = CUShort(-(Trace.Thresholds.Reflectance.Value * 1000.0))
        ' EOF is stored times 100 while Parse multiplied by 10 and the reader divides by 1000: a
        ' file value of 300 reads as 3.0 and is stored back as 300.
        FixedParamsBlock.EOFThresh = CUShort(Trace.Thresholds.EOF.Value * 100.0)

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the key events array from the trace's non-span events in collection order, encoding
    ''' flags as event-code characters and scaling values to thousandths. Also stores ORL and link
    ''' loss.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_KeyEvents(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        Dim NumEvents As Integer = 0

        'Compute Number of Events
        For Each Event_ As OTDR_Event_Class In Trace.Events.Collection
            ' Only non-span events are written; spans are rebuilt from the plot on the next load.
            If Not Event_.Flags.Span Then NumEvents += 1 'v2.0.0 Exclude Span Events
        Next

        'Resize the array
        ReDim Preserve KeyEventsBlock.Events(NumEvents - 1)

        'Update number of Events in Block
        KeyEventsBlock.NumberOfEvents = CShort(NumEvents)

        ' With no non-span events the array above is empty and NumberOfEvents is 0, so Pack writes
        ' only the block header and the trailing link fields.
        Dim i = 0

        ' This loop must skip exactly the events the counting loop skipped, or the index i would
        ' run past the array.
        For Each Event_ As OTDR_Event_Class In Trace.Events.Collection
            If Event_.Flags.Span Then Continue For

            KeyEventsBlock.Events(i) = New TelcordiaKeyEventsBlock.TelcordiaKeyEvent
            With KeyEventsBlock.Events(i)
                Dim s(6) As Char

                'Event Code
                'First Byte
                If (Event_.Flags.Reflective And Event_.Flags.Saturated) Then
                    ' First character by priority: saturated reflective 2, macro 3, reflective 1,
                    ' otherwise 0. A macro event that is also reflective and saturated is written
                    ' as 2.
                    s(0) = "2"c
                ElseIf Event_.Flags.Macro Then
                    s(0) = "3"c
                ElseIf Event_.Flags.Reflective Then
                    s(0) = "1"c
                Else
                    s(0) = "0"c
                End If

                'Second Byte
                If Event_.Flags.EOF Then
                    ' Second character by priority: E, R, A, L, P, Q, else F; only the first
                    ' matching flag is kept.
                    s(1) = "E"c
                ElseIf Event_.Flags.Receive Then
                    s(1) = "R"c
                ElseIf Event_.Flags.Launch Then
                    s(1) = "A"c
                ElseIf Event_.Flags.TTI_Link Then
                    s(1) = "L"c
                ElseIf Event_.Flags.PON_3_6_9 Then '*** v2.0.9b check for PON on TELCORDIA files
                    s(1) = "P"c
                ElseIf Event_.Flags.PON_2_5_8 Then
                    s(1) = "Q"c
                Else
                    s(1) = "F"c
                End If

                'Byte 3 4 5 6
                s(2) = "9"c
                ' The remaining four code characters are always 9.
                s(3) = "9"c
                s(4) = "9"c
                s(5) = "9"c

                ' Events are renumbered from 1 in collection order.
                .EventNumber = i + 1
                .EventPropagationTime = Event_.PropagationTime
                ' Per-kilometre attenuation, loss and reflectance are stored in thousandths: a
                ' loss of 0.35 becomes 350.
                .AttenuationCoefficientLeadInFiber = Event_.dBPerKilometer * 1000
                .EventLoss = Event_.Loss * 1000.0
                .EventReflectance = Event_.Reflectance * 1000.0
                .EventCode(0) = s(0)
                .EventCode(1) = s(1)
                .EventCode(2) = s(2)
                .EventCode(3) = s(3)
                .EventCode(4) = s(4)
                .EventCode(5) = s(5)
                .LossMeasurementTechnique(0) = "L"c
                .LossMeasurementTechnique(1) = "S"c
                .MarkerLocations(0) = 0
                .MarkerLocations(1) = 0
                .MarkerLocations(2) = 0
                .MarkerLocations(3) = 0
                .MarkerLocations(4) = 0
                .Comment = ""
                .dBPerKm = Event_.dBPerKilometer * 1000
                ' Distance is stored in metres-style thousandths of a kilometre: 0.52 km becomes
                ' 520.
                .DistanceInKmX1000 = Event_.DistanceInKilometers * 1000
                .DataPointIndex = Event_.Index
                .TwoPointLoss = Event_.TwoPoint * 1000.0
            End With

            i += 1
        Next

        ' ORL and link loss are also stored in thousandths.
        KeyEventsBlock.OpticalReturnLoss = Trace.Link.ORL * 1000.0
        KeyEventsBlock.LinkLoss = Trace.Link.Loss * 1000.0

        Return True
    End Function

    ''' <summary>
    ''' Stores link and ORL thresholds in TT2 units, the inverse of the TT2 read: 1.5 becomes 1500
    ''' and 27.5 becomes 275. Skipped when the trace has no header.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_TT2(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Trace.Header Is Nothing Then Return True

        Custom2Block.LinkThresh = Trace.Thresholds.LinkLoss.Value * 1000
        Custom2Block.ORLThresh = Trace.Thresholds.SystemORL.Value * 10

        Return True
    End Function

    ''' <summary>
    ''' Stores job, customer and company text into TT3; skipped when the trace has no header.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_TT3(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Trace.Header Is Nothing Then Return True

        Custom3Block.JobID = Trace.Header.JobID
        Custom3Block.Customer = Trace.Header.Customer
        Custom3Block.Company = Trace.Header.Company

        Return True
    End Function

    ''' <summary>
    ''' Stores cursor, splice offset and zoom state into TT4 along with the launch and receive span
    ''' indices.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_TT4(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        'CustomBlock4
        Custom4Block.CursorAIndex = Trace.CursorAIndex
        Custom4Block.CursorBIndex = Trace.CursorBIndex

        For i As Integer = 0 To 7
            Custom4Block.SpliceOffsets(i) = Trace.SpliceOffset(i)
        Next

        Custom4Block.ActiveCursor = Trace.ActiveCursor
        Custom4Block.Zoom = Trace.Zoom
        Custom4Block.ZoomY = Trace.ZoomY


        ' LaunchIndex becomes the end index of the last launch-flagged event, or 0 when none is
        ' flagged.
        Custom4Block.LaunchIndex = 0
        For Each Event_ As OTDR_Event_Class In Trace.Events.Collection
            If Event_.Flags.Launch Then Custom4Block.LaunchIndex = Event_.SpanEndIndex
        Next

        ' ReceiveIndex becomes the start index of the last receive-flagged event, or 0, which the
        ' next TT4 Parse turns back into its no-match value.
        Custom4Block.ReceiveIndex = 0
        For Each Event_ As OTDR_Event_Class In Trace.Events.Collection
            If Event_.Flags.Receive Then Custom4Block.ReceiveIndex = Event_.SpanBeginIndex
        Next

        Return True
    End Function

    ''' <summary>
    ''' Stores the trace's scope image as bytes, or clears them so Pack drops the block.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_ScopeImage(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Trace.ScopeImage Is Nothing Then
            CustomScopeImageBlock.ImageRaw = Nothing
        Else
            CustomScopeImageBlock.ImageRaw = Trace.ScopeImage.ToByteArray()
        End If

        Return True
    End Function

    Private Function ConvertFromInternalTraceFormat_ScopeImage2(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Trace.ScopeImage2 Is Nothing Then
            CustomScopeImageBlock2.ImageRaw = Nothing
        Else
            CustomScopeImageBlock2.ImageRaw = Trace.ScopeImage2.ToByteArray()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Clearing LTSFile makes Pack exit early, leaving whatever Data the block already held; a
    ''' present LTS file replaces the whole block object.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_LTSFile(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If Trace.LTSFile Is Nothing Then
            CustomLTSBlock.LTSFile = Nothing
        Else
            ' The new block starts with revision 0 and no Data; Pack fills Data during Save before
            ' the Map is packed, so the block is listed.
            CustomLTSBlock = New TelcordiaCustomLTSBlock(Trace.LTSFile.raw)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Copies trend settings and limits into the trend block; the block is written only if it was
    ''' loaded, because its Pack skips when Data is Nothing.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_TrendFile(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If CustomTrendBlock Is Nothing Then Return True

        ' For non-trend traces only the text fields are blanked; the enabled flags and limits keep
        ' their previous values.
        If Trace.TrendData.TrendFile = False Then
            CustomTrendBlock.CalibrationDate = ""
            CustomTrendBlock.ModelNumber = ""
            CustomTrendBlock.SerialNumber = ""
            CustomTrendBlock.TestStandard = ""
            CustomTrendBlock.VersionNumber = ""
        Else
            CustomTrendBlock.CalibrationDate = Trace.TrendData.CalibrationDate
            CustomTrendBlock.ModelNumber = Trace.TrendData.ModelNumber
            CustomTrendBlock.SerialNumber = Trace.TrendData.SerialNumber
            CustomTrendBlock.TestStandard = Trace.TrendData.TestStandard
            CustomTrendBlock.VersionNumber = Trace.TrendData.VersionNumber
            CustomTrendBlock.LinkLossEnabled = Trace.TrendData.LinkLossEnabled
            CustomTrendBlock.SpliceLossEnabled = Trace.TrendData.SpliceLossEnabled
            CustomTrendBlock.ConnectorLossEnabled = Trace.TrendData.ConnectorLossEnabled
            CustomTrendBlock.SystemORLEnabled = Trace.TrendData.SystemORLEnabled
            CustomTrendBlock.LengthEnabled = Trace.TrendData.LengthEnabled
            CustomTrendBlock.AttenuationEnabled = Trace.TrendData.AttenuationEnabled
            CustomTrendBlock.LinkLossMax = Trace.TrendData.LinkLossMax
            CustomTrendBlock.SpliceLossMax = Trace.TrendData.SpliceLossMax
            CustomTrendBlock.ConnectorLossMax = Trace.TrendData.ConnectorLossMax
            CustomTrendBlock.SystemORLMax = Trace.TrendData.SystemORLMax
            CustomTrendBlock.LengthMax = Trace.TrendData.LengthMax
            CustomTrendBlock.AttenuationMax = Trace.TrendData.AttenuationMax

            ' The standard's name replaces the copied text; with no standard the manual-limits
            ' string is stored.
            If Not (Trace.TestStandard Is Nothing) Then
                CustomTrendBlock.TestStandard = Trace.TestStandard.Name '**v2.0.1 update test standard name here
            Else
                CustomTrendBlock.TestStandard = My.Resources.str_Manual_Limits
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Stores company, customer and job into TREND2; non-trend traces blank all four text fields,
    ''' including LongFilename, which is otherwise left as loaded.
    ''' </summary>
    Private Function ConvertFromInternalTraceFormat_Trend2(ByRef Trace As OTDR_Trace_Class, ByRef FirstErrorMessage As String) As Boolean
        If CustomTrendBlock2 Is Nothing Then Return True

        If Trace.TrendData.TrendFile = False Then
            CustomTrendBlock2.LongFilename = ""
            CustomTrendBlock2.CompanyName = ""
            CustomTrendBlock2.CustomerName = ""
            CustomTrendBlock2.JobID = ""
        Else
            CustomTrendBlock2.CompanyName = Trace.Header.Company
            CustomTrendBlock2.CustomerName = Trace.Header.Customer
            CustomTrendBlock2.JobID = Trace.Header.JobID
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the last key event that either has E or e as its second code character or has 0 or 1
    ''' as its first code character with zero reflectance. Returns Nothing when no event matches or
    ''' the array is empty.
    ''' </summary>
    Public Function GetLinkEvent() As TelcordiaKeyEventsBlock.TelcordiaKeyEvent
        Dim EventIndex As Integer
        Dim Event_ As TelcordiaKeyEventsBlock.TelcordiaKeyEvent

        Event_ = Nothing

        For EventIndex = 0 To KeyEventsBlock.Events.Length - 1
            ' Later matches replace earlier ones. Example: events 0F with reflectance 0, 1F with
            ' -45000, then 0E return the 0E event; if 0E came first, the 0F event would be
            ' returned.
            If (Char.ToUpper(KeyEventsBlock.Events(EventIndex).EventCode(1)) = "E"c) Or
            ((KeyEventsBlock.Events(EventIndex).EventCode(0) = "1"c Or KeyEventsBlock.Events(EventIndex).EventCode(0) = "0"c) And KeyEventsBlock.Events(EventIndex).EventReflectance = 0) Then
                Event_ = KeyEventsBlock.Events(EventIndex)
            End If
        Next

        Return Event_
    End Function

    ''' <summary>
    ''' Holds the directory block at the start of the file. Its first entry describes the Map itself
    ''' and is followed by the block count; every other entry gives a block ID, revision and byte
    ''' length, in the order the blocks follow in the file.
    ''' </summary>
    Public Class TelcordiaMapBlock
        ''' <summary>
        ''' Parse methods read block bytes from Parent.Data and store them in Parent's block
        ''' objects; Pack reads those objects' Data to build the directory.
        ''' </summary>
        Public Parent As Telcordia_SR4731_File
        Public Data() As Byte

        ''' <summary>
        ''' Revision of the Map entry; written back unchanged by Pack.
        ''' </summary>
        Public RevisionNumber As UInt16
        Public NumberOfBlocks As Int16

        Public Sub New(ByVal p As Telcordia_SR4731_File)
            Parent = p
        End Sub

        ''' <summary>
        ''' Walks the directory and copies only the GenParams and FxdParams slices. Because the
        ''' bytes come from the partial read of LoadForFileList, a slice beyond it makes
        ''' Parse_CheckCount throw.
        ''' </summary>
        Public Sub ParseForFileList()
            Dim Index As Integer = 0
            Dim pos As Integer = 0
            Dim BlockID As String
            Dim RevNum As UInt16
            Dim Length As Integer
            Dim b As Integer

            ' The block count sits right after the Map's own entry: Map plus NUL (4 bytes),
            ' revision (2) and length (4) put it at offset 10.
            NumberOfBlocks = Parse_ReadInt16(Data, 10)

            ' Every entry is an NUL-terminated ID, a 2-byte revision and a 4-byte length.
            For b = 0 To NumberOfBlocks - 1
                BlockID = Parse_ReadString(Data, Index)
                RevNum = Parse_ReadUInt16(Data, Index)
                Length = Parse_ReadInt32(Data, Index)

                ' After the first entry, which is the Map's own, the 2-byte block count is
                ' skipped.
                If b = 0 Then Index += 2

                ' The Map entry only records its revision; its length still advances pos, since
                ' the Map occupies the start of the file.
                If BlockID = "Map" Then
                    RevisionNumber = RevNum
                ElseIf BlockID = "GenParams" Then
                    Parent.GeneralParamsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.GeneralParamsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.GeneralParamsBlock.Data, 0, Length)
                ElseIf BlockID = "FxdParams" Then
                    Parent.FixedParamsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.FixedParamsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.FixedParamsBlock.Data, 0, Length)
                End If

                ' pos is the file offset of the next block: the sum of all earlier lengths.
                ' Example: a 44-byte Map followed by a 100-byte GenParams puts FxdParams at 144.
                pos += Length
            Next
        End Sub

        ''' <summary>
        ''' Walks the directory and copies every recognised block's slice into its object.
        ''' Unrecognised IDs are skipped but their lengths still advance pos; a repeated ID
        ''' overwrites the earlier copy.
        ''' </summary>
        Public Sub Parse()
            Dim Index As Integer = 0
            Dim pos As Integer = 0
            Dim BlockID As String
            Dim RevNum As UInt16
            Dim Length As Integer
            Dim b As Integer

            NumberOfBlocks = Parse_ReadInt16(Data, 10)

            For b = 0 To NumberOfBlocks - 1
                BlockID = Parse_ReadString(Data, Index)
                RevNum = Parse_ReadUInt16(Data, Index)
                Length = Parse_ReadInt32(Data, Index)

                If b = 0 Then Index += 2

                ' Each slice is checked against the file with Parse_CheckCount, so a length
                ' running past the file throws and Load reports failure.
                If BlockID = "Map" Then
                    RevisionNumber = RevNum
                ElseIf BlockID = "GenParams" Then
                    Parent.GeneralParamsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.GeneralParamsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.GeneralParamsBlock.Data, 0, Length)
                ElseIf BlockID = "SupParams" Then
                    Parent.SupplierParamsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.SupplierParamsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.SupplierParamsBlock.Data, 0, Length)
                ElseIf BlockID = "FxdParams" Then
                    Parent.FixedParamsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.FixedParamsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.FixedParamsBlock.Data, 0, Length)
                ElseIf BlockID = "KeyEvents" Then
                    Parent.KeyEventsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.KeyEventsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.KeyEventsBlock.Data, 0, Length)
                ElseIf BlockID = "LnkParams" Then
                    Parent.LinkParamsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.LinkParamsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.LinkParamsBlock.Data, 0, Length)
                ElseIf BlockID = "DataPts" Then
                    Parent.DataPointsBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.DataPointsBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.DataPointsBlock.Data, 0, Length)
                ElseIf BlockID = "TTI" Then
                    Parent.CustomBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.CustomBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.CustomBlock.Data, 0, Length)
                ElseIf BlockID = "TT2" Then
                    Parent.Custom2Block.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.Custom2Block.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.Custom2Block.Data, 0, Length)
                ElseIf BlockID = "TT3" Then
                    Parent.Custom3Block.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.Custom3Block.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.Custom3Block.Data, 0, Length)
                ElseIf BlockID = "TT4" Then
                    Parent.Custom4Block.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.Custom4Block.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.Custom4Block.Data, 0, Length)
                ElseIf BlockID = "TTI_SCOPE" Then
                    Parent.CustomScopeImageBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.CustomScopeImageBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.CustomScopeImageBlock.Data, 0, Length)
                ElseIf BlockID = "TTI_SCOPE2" Then
                    Parent.CustomScopeImageBlock2.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.CustomScopeImageBlock2.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.CustomScopeImageBlock2.Data, 0, Length)
                ElseIf BlockID = "TTI_LTS" Then
                    Parent.CustomLTSBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.CustomLTSBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.CustomLTSBlock.Data, 0, Length)
                ElseIf BlockID = "TREND" Then
                    Parent.CustomTrendBlock.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.CustomTrendBlock.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.CustomTrendBlock.Data, 0, Length)
                ElseIf BlockID = "TREND2" Then
                    Parent.CustomTrendBlock2.RevisionNumber = RevNum
                    Parse_CheckCount(Length, 1, Parent.Data, pos)
                    ReDim Preserve Parent.CustomTrendBlock2.Data(Length - 1)
                    Array.Copy(Parent.Data, pos, Parent.CustomTrendBlock2.Data, 0, Length)
                End If

                pos += Length
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds the directory from the sibling blocks' current Data: an entry for each buffer
        ''' that is not Nothing, in a fixed order that Save follows when concatenating. Must run
        ''' after every other block's Pack.
        ''' </summary>
        Public Sub Pack()
            Dim Index As Integer = 0
            Dim pos As Integer = 0
            Dim Length As Integer = 0

            ' The count starts at 1 for the Map's own entry.
            NumberOfBlocks = 1
            ' The 2 bytes hold the block count written after the Map entry.
            Length += 2
            Length += "Map".Length + 1
            If Not (Parent.GeneralParamsBlock.Data Is Nothing) Then Length += "GenParams".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.SupplierParamsBlock.Data Is Nothing) Then Length += "SupParams".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.FixedParamsBlock.Data Is Nothing) Then Length += "FxdParams".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.KeyEventsBlock.Data Is Nothing) Then Length += "KeyEvents".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.LinkParamsBlock.Data Is Nothing) Then Length += "LnkParams".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.DataPointsBlock.Data Is Nothing) Then Length += "DataPts".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.CustomBlock.Data Is Nothing) Then Length += "TTI".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.Custom2Block.Data Is Nothing) Then Length += "TT2".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.Custom3Block.Data Is Nothing) Then Length += "TT3".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.Custom4Block.Data Is Nothing) Then Length += "TT4".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.CustomScopeImageBlock.Data Is Nothing) Then Length += "TTI_SCOPE".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.CustomScopeImageBlock2.Data Is Nothing) Then Length += "TTI_SCOPE2".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.CustomLTSBlock.Data Is Nothing) Then Length += "TTI_LTS".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.CustomTrendBlock.Data Is Nothing) Then Length += "TREND".Length + 1 : NumberOfBlocks += 1
            If Not (Parent.CustomTrendBlock2.Data Is Nothing) Then Length += "TREND2".Length + 1 : NumberOfBlocks += 1

            ' Each entry adds 6 bytes for revision and length. Example: Map, GenParams and
            ' FxdParams give 2 + 4 + 10 + 10 + 6 * 3 = 44.
            Length += 6 * NumberOfBlocks
            ' Data must already exist, which Load ensures; after the resize every byte up to
            ' Length is rewritten below.
            Array.Clear(Data, 0, Data.Length)
            ReDim Preserve Data(Length - 1)

            ' The length in the Map's own entry is the Map block's total size, which is also where
            ' the first following block starts.
            Pack_WriteString("Map", Data, Index)
            Pack_WriteUInt16(RevisionNumber, Data, Index)
            Pack_WriteInt32(Length, Data, Index)
            Pack_WriteInt16(NumberOfBlocks, Data, Index)

            ' Entries are written in the same order as Save copies the blocks, so the offsets
            ' rebuilt by Parse match the file.
            If Not (Parent.GeneralParamsBlock.Data Is Nothing) Then
                Pack_WriteString("GenParams", Data, Index)
                Pack_WriteUInt16(Parent.GeneralParamsBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.GeneralParamsBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.SupplierParamsBlock.Data Is Nothing) Then
                Pack_WriteString("SupParams", Data, Index)
                Pack_WriteUInt16(Parent.SupplierParamsBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.SupplierParamsBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.FixedParamsBlock.Data Is Nothing) Then
                Pack_WriteString("FxdParams", Data, Index)
                Pack_WriteUInt16(Parent.FixedParamsBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.FixedParamsBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.KeyEventsBlock.Data Is Nothing) Then
                Pack_WriteString("KeyEvents", Data, Index)
                Pack_WriteUInt16(Parent.KeyEventsBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.KeyEventsBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.LinkParamsBlock.Data Is Nothing) Then
                Pack_WriteString("LnkParams", Data, Index)
                Pack_WriteUInt16(Parent.LinkParamsBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.LinkParamsBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.DataPointsBlock.Data Is Nothing) Then
                Pack_WriteString("DataPts", Data, Index)
                Pack_WriteUInt16(Parent.DataPointsBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.DataPointsBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.CustomBlock.Data Is Nothing) Then
                Pack_WriteString("TTI", Data, Index)
                Pack_WriteUInt16(Parent.CustomBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.CustomBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.Custom2Block.Data Is Nothing) Then
                Pack_WriteString("TT2", Data, Index)
                Pack_WriteUInt16(Parent.Custom2Block.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.Custom2Block.Data.Length, Data, Index)
            End If
            If Not (Parent.Custom3Block.Data Is Nothing) Then
                Pack_WriteString("TT3", Data, Index)
                Pack_WriteUInt16(Parent.Custom3Block.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.Custom3Block.Data.Length, Data, Index)
            End If
            If Not (Parent.Custom4Block.Data Is Nothing) Then
                Pack_WriteString("TT4", Data, Index)
                Pack_WriteUInt16(Parent.Custom4Block.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.Custom4Block.Data.Length, Data, Index)
            End If
            If Not (Parent.CustomScopeImageBlock.Data Is Nothing) Then
                Pack_WriteString("TTI_SCOPE", Data, Index)
                Pack_WriteUInt16(Parent.CustomScopeImageBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.CustomScopeImageBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.CustomScopeImageBlock2.Data Is Nothing) Then
                Pack_WriteString("TTI_SCOPE2", Data, Index)
                Pack_WriteUInt16(Parent.CustomScopeImageBlock2.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.CustomScopeImageBlock2.Data.Length, Data, Index)
            End If
            If Not (Parent.CustomLTSBlock.Data Is Nothing) Then
                Pack_WriteString("TTI_LTS", Data, Index)
                Pack_WriteUInt16(Parent.CustomLTSBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.CustomLTSBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.CustomTrendBlock.Data Is Nothing) Then
                Pack_WriteString("TREND", Data, Index)
                Pack_WriteUInt16(Parent.CustomTrendBlock.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.CustomTrendBlock.Data.Length, Data, Index)
            End If
            If Not (Parent.CustomTrendBlock2.Data Is Nothing) Then
                Pack_WriteString("TREND2", Data, Index)
                Pack_WriteUInt16(Parent.CustomTrendBlock2.RevisionNumber, Data, Index)
                Pack_WriteInt32(Parent.CustomTrendBlock2.Data.Length, Data, Index)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds the general parameters block: language code, cable and fibre IDs, fibre type, nominal
    ''' wavelength, locations, cable code, data flag, user offset, operator and comment. Parse and
    ''' Pack use the same field order.
    ''' </summary>
    Public Class TelcordiaGeneralParamsBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String
        Public LanguageCode As String = ""
        Public CableID As String = ""
        Public FiberID As String = ""
        ''' <summary>
        ''' A code mapped to a fibre type string by the GenParams conversion (652 and 651 are
        ''' recognised).
        ''' </summary>
        Public FiberType As Int16
        Public NominalWavelength As Int16
        Public OriginatingLocation As String = ""
        Public TerminatingLocation As String = ""
        Public CableCode As String = ""
        Public CurrentDataFlag As String = ""
        ''' <summary>
        ''' Stored in thousandths; the GenParams conversion divides by 1000.
        ''' </summary>
        Public UserOffset As Int32
        Public UserOffsetDistance As Int32
        Public Operator_ As String = ""
        Public Comment As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Decodes the block after checking its ID; strings are NUL-terminated and integers
        ''' little-endian. Returns False when the ID does not match or when an out-of-range
        ''' wavelength cannot be converted.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            ' The ID check compares the nine letters and then skips the next byte without checking
            ' it.
            If Not Parse_MatchString(Data, Index, "GenParams") Then
                Return False
            Else
                ' The language code is two single characters with no terminator.
                LanguageCode = Parse_ReadCharacter(Data, Index)
                LanguageCode &= Parse_ReadCharacter(Data, Index)

                CableID = Parse_ReadString(Data, Index)
                FiberID = Parse_ReadString(Data, Index)
                FiberType = Parse_ReadInt16(Data, Index)
                NominalWavelength = Parse_ReadInt16(Data, Index)
                OriginatingLocation = Parse_ReadString(Data, Index)
                TerminatingLocation = Parse_ReadString(Data, Index)
                CableCode = Parse_ReadString(Data, Index)

                CurrentDataFlag = Parse_ReadCharacter(Data, Index)
                CurrentDataFlag &= Parse_ReadCharacter(Data, Index)
                UserOffset = Parse_ReadInt32(Data, Index)
                UserOffsetDistance = Parse_ReadInt32(Data, Index)
                Operator_ = Parse_ReadString(Data, Index)
                Comment = Parse_ReadString(Data, Index)

                ' Wavelengths outside 850 to 1650 are passed through CheckDWDMWavelength: 3850
                ' becomes 1540, and a value it does not recognise, such as 1700, makes the
                ' assignment throw and Parse return False. A wavelength of 0 is left as is.
                If (NominalWavelength > 0) And ((NominalWavelength < 850) Or (NominalWavelength > 1650)) Then
                    Try
                        NominalWavelength = CheckDWDMWavelength(NominalWavelength)
                    Catch ex As Exception
                        Return False
                    End Try
                End If

                Return True
            End If
        End Function

        ''' <summary>
        ''' Rebuilds Data from the fields; Data is resized to exactly the packed length, so all of
        ''' it is rewritten.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer
            Dim Index As Integer = 0

            ' The fixed part is 26 bytes: 10 for GenParams plus NUL, 2 language, 2 fibre type, 2
            ' wavelength, 2 data flag and two 4-byte offsets; each string adds its length plus one
            ' NUL.
            Length = 26 + (CableID.Length + 1) + (FiberID.Length + 1) + (OriginatingLocation.Length + 1) + (TerminatingLocation.Length + 1) + (CableCode.Length + 1) + (Operator_.Length + 1) + (Comment.Length + 1)
            ReDim Preserve Data(Length - 1)

            ' Codes shorter than two characters are replaced by defaults so the two fixed
            ' character slots can be written; longer codes are cut to their first two characters.
            If LanguageCode.Length < 2 Then LanguageCode = "EN"
            If CurrentDataFlag.Length < 2 Then CurrentDataFlag = "BC"

            Pack_WriteString("GenParams", Data, Index)
            Pack_WriteCharacter(LanguageCode.Chars(0), Data, Index)
            Pack_WriteCharacter(LanguageCode.Chars(1), Data, Index)
            Pack_WriteString(CableID, Data, Index)
            Pack_WriteString(FiberID, Data, Index)
            Pack_WriteInt16(FiberType, Data, Index)
            Pack_WriteInt16(NominalWavelength, Data, Index)
            Pack_WriteString(OriginatingLocation, Data, Index)
            Pack_WriteString(TerminatingLocation, Data, Index)
            Pack_WriteString(CableCode, Data, Index)

            Pack_WriteCharacter(CurrentDataFlag.Chars(0), Data, Index)
            Pack_WriteCharacter(CurrentDataFlag.Chars(1), Data, Index)

            Pack_WriteInt32(UserOffset, Data, Index)
            Pack_WriteInt32(UserOffsetDistance, Data, Index)
            Pack_WriteString(Operator_, Data, Index)
            Pack_WriteString(Comment, Data, Index)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the supplier parameters block: supplier name, model and serial number. TTIFile,
    ''' derived from the name, selects the TTI-specific layouts and scales elsewhere in this class.
    ''' </summary>
    Public Class TelcordiaSupplierParamsBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String
        Public SupName As String
        Public ModelNumber As String = ""
        Public SerialNumber As String = ""

        ''' <summary>
        ''' True only when the supplier name is exactly TTI; it changes key-event layout, data
        ''' spacing, the plot's y base and range text.
        ''' </summary>
        Public TTIFile As Boolean

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Decodes the three NUL-terminated strings after checking the block ID.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Not Parse_MatchString(Data, Index, "SupParams") Then
                Return False
            Else
                SupName = Parse_ReadString(Data, Index)
                ModelNumber = Parse_ReadString(Data, Index)
                SerialNumber = Parse_ReadString(Data, Index)

                TTIFile = False
                If SupName = "TTI" Then TTIFile = True

                Return True
            End If
        End Function

        ''' <summary>
        ''' SupName has no initial value, so Pack needs a prior Parse or an assignment.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer
            Dim Index As Integer = 0

            ' 10 bytes for SupParams plus NUL, then each string plus its NUL.
            Length = 10 + (SupName.Length + 1) + (ModelNumber.Length + 1) + (SerialNumber.Length + 1)
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("SupParams", Data, Index)
            Pack_WriteString(SupName, Data, Index)
            Pack_WriteString(ModelNumber, Data, Index)
            Pack_WriteString(SerialNumber, Data, Index)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the fixed parameters block: timestamp, unit, wavelength, offsets, per-pulse arrays,
    ''' group index, averaging, range, noise, thresholds, trace type and window coordinates.
    ''' </summary>
    Public Class TelcordiaFixedParamsBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String
        ''' <summary>
        ''' Seconds since 1970, read as an unsigned 32-bit value.
        ''' </summary>
        Public UTC As Long
        Public DistanceUnit As String
        Public ActualWavelength As Int16
        Public AcquisitionOffset As Int32
        Public AcquisitionOffsetDistance As Int32
        Public TotalPulseWidths As Int16
        ''' <summary>
        ''' These three arrays each hold TotalPulseWidths entries; only entry 0 of the pulse widths
        ''' and spacings is used for the trace.
        ''' </summary>
        Public PulseWidths() As Int16
        Public PulseWidth As Int16
        Public DataSpacings() As Int32
        Public NumDataPoints() As Int32
        Public DataSpacing As Double
        Public GroupIndex As Int32
        ''' <summary>
        ''' Derived from GroupIndex, which is the value actually stored in the file.
        ''' </summary>
        Public IOR As Double
        Public BackscatterCoefficient As Int16
        Public NumAverages As Int32
        Public AverageTime As UInt16
        Public AcquisitionRange As Int32
        Public AcquisitionRangeDistance As Int32
        Public FrontPanelOffset As Int32
        Public NoiseFloorLevel As UInt16
        Public NoiseFloorScaleFactor As Int16
        Public PowerOffset As UInt16
        Public LossThresh As UInt16
        Public ReflThresh As UInt16
        ''' <summary>
        ''' Held at ten times the file value; see Parse.
        ''' </summary>
        Public EOFThresh As UInt16
        Public TraceType As String
        Public WindowCoord1 As Int32
        Public WindowCoord2 As Int32
        Public WindowCoord3 As Int32
        Public WindowCoord4 As Int32

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Decodes the block in file order after checking its ID. The pulse-width count is checked
        ''' against the remaining bytes first, and the four window coordinates are optional.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Not Parse_MatchString(Data, Index, "FxdParams") Then
                Return False
            Else
                ' The 4-byte timestamp is unsigned, so it is kept in a Long.
                UTC = Parse_ReadUInt32(Data, Index)
                DistanceUnit = Parse_ReadCharacter(Data, Index)
                DistanceUnit &= Parse_ReadCharacter(Data, Index)
                ActualWavelength = Parse_ReadInt16(Data, Index)
                AcquisitionOffset = Parse_ReadInt32(Data, Index)
                AcquisitionOffsetDistance = Parse_ReadInt32(Data, Index)
                TotalPulseWidths = Parse_ReadInt16(Data, Index)
                ' Each pulse width carries 10 bytes in total: a 2-byte width, a 4-byte spacing and
                ' a 4-byte point count.
                Parse_CheckCount(TotalPulseWidths, 10, Data, Index)

                ReDim Preserve PulseWidths(TotalPulseWidths - 1)
                Dim i As Integer
                For i = 0 To TotalPulseWidths - 1
                    PulseWidths(i) = Parse_ReadInt16(Data, Index)
                Next
                ' A count of 0 leaves the arrays empty and this index throws, which fails the
                ' load.
                PulseWidth = PulseWidths(0)

                ReDim Preserve DataSpacings(TotalPulseWidths - 1)
                Dim j As Integer
                For j = 0 To TotalPulseWidths - 1
                    DataSpacings(j) = Parse_ReadInt32(Data, Index)
                Next
                DataSpacing = DataSpacings(0)

                ReDim Preserve NumDataPoints(TotalPulseWidths - 1)
                Dim k As Integer
                For k = 0 To TotalPulseWidths - 1
                    NumDataPoints(k) = Parse_ReadInt32(Data, Index)
                Next

                GroupIndex = Parse_ReadInt32(Data, Index)
                ' Example: a group index of 146820 gives an IOR of 1.4682.
                IOR = GroupIndex / 100000.0
                BackscatterCoefficient = Parse_ReadInt16(Data, Index)
                NumAverages = Parse_ReadInt32(Data, Index)
                AverageTime = Parse_ReadUInt16(Data, Index)
                AcquisitionRange = Parse_ReadInt32(Data, Index)
                AcquisitionRangeDistance = Parse_ReadInt32(Data, Index)
                FrontPanelOffset = Parse_ReadInt32(Data, Index)
                NoiseFloorLevel = Parse_ReadUInt16(Data, Index)
                NoiseFloorScaleFactor = Parse_ReadInt16(Data, Index)
                PowerOffset = Parse_ReadUInt16(Data, Index)
                LossThresh = Parse_ReadUInt16(Data, Index)
                ReflThresh = Parse_ReadUInt16(Data, Index)
                ' The stored value is multiplied by 10 into a UInt16, so a stored value above 6553
                ' overflows, Parse throws and the load fails.
                EOFThresh = Parse_ReadUInt16(Data, Index) * 10 'v2.0.3
                TraceType = Parse_ReadString(Data, Index)
                ' Blocks that end before the window coordinates leave them at 0.
                Try
                    WindowCoord1 = Parse_ReadInt32(Data, Index)
                    WindowCoord2 = Parse_ReadInt32(Data, Index)
                    WindowCoord3 = Parse_ReadInt32(Data, Index)
                    WindowCoord4 = Parse_ReadInt32(Data, Index)
                Catch ex As Exception
                    WindowCoord1 = 0
                    WindowCoord2 = 0
                    WindowCoord3 = 0
                    WindowCoord4 = 0
                End Try
                Return True
            End If
        End Function

        ''' <summary>
        ''' Rebuilds Data from the fields; DistanceUnit needs at least two characters, TraceType
        ''' must not be Nothing, and the three arrays need TotalPulseWidths entries each.
        ''' </summary>
        Public Sub Pack()
            ' The fixed part is 80 bytes: FxdParams plus NUL and 18 bytes of header fields, 36
            ' bytes of scalar fields after the arrays, and 16 for the window coordinates; each
            ' pulse width adds 10 and the trace type adds its length plus NUL.
            Dim Length As Integer = 80
            Dim Index As Integer = 0

            Length += TotalPulseWidths * 10
            Length += (TraceType.Length + 1)
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("FxdParams", Data, Index)
            Pack_WriteUInt32(UTC, Data, Index)
            Pack_WriteCharacter(DistanceUnit.Chars(0), Data, Index)
            Pack_WriteCharacter(DistanceUnit.Chars(1), Data, Index)
            Pack_WriteInt16(ActualWavelength, Data, Index)
            Pack_WriteInt32(AcquisitionOffset, Data, Index)
            Pack_WriteInt32(AcquisitionOffsetDistance, Data, Index)
            Pack_WriteInt16(TotalPulseWidths, Data, Index)

            Dim i As Integer
            For i = 0 To TotalPulseWidths - 1
                Pack_WriteInt16(PulseWidths(i), Data, Index)
            Next

            Dim j As Integer
            For j = 0 To TotalPulseWidths - 1
                Pack_WriteInt32(DataSpacings(j), Data, Index)
            Next

            Dim k As Integer
            For k = 0 To TotalPulseWidths - 1
                Pack_WriteInt32(NumDataPoints(k), Data, Index)
            Next

            Pack_WriteInt32(GroupIndex, Data, Index)
            Pack_WriteInt16(BackscatterCoefficient, Data, Index)
            Pack_WriteInt32(NumAverages, Data, Index)
            Pack_WriteUInt16(AverageTime, Data, Index)
            Pack_WriteInt32(AcquisitionRange, Data, Index)
            Pack_WriteInt32(AcquisitionRangeDistance, Data, Index)
            Pack_WriteInt32(FrontPanelOffset, Data, Index)
            Pack_WriteUInt16(NoiseFloorLevel, Data, Index)
            Pack_WriteInt16(NoiseFloorScaleFactor, Data, Index)
            Pack_WriteUInt16(PowerOffset, Data, Index)
            Pack_WriteUInt16(LossThresh, Data, Index)
            Pack_WriteUInt16(ReflThresh, Data, Index)
            ' EOFThresh is written as held, without the division by 10 that Parse's multiplication
            ' implies.
            Pack_WriteUInt16(EOFThresh, Data, Index)
            Pack_WriteString(TraceType, Data, Index)
            ' The window coordinates are always written, so a block read without them grows by 16
            ' bytes when saved.
            Pack_WriteInt32(WindowCoord1, Data, Index)
            Pack_WriteInt32(WindowCoord2, Data, Index)
            Pack_WriteInt32(WindowCoord3, Data, Index)
            Pack_WriteInt32(WindowCoord4, Data, Index)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the key events block: an event count, the events, link loss and ORL with their marker
    ''' positions. Each event's layout depends on whether the file came from a TTI supplier.
    ''' </summary>
    Public Class TelcordiaKeyEventsBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        ''' <summary>
        ''' Used only to read SupplierParamsBlock.TTIFile while parsing.
        ''' </summary>
        Public Parent As Telcordia_SR4731_File

        Public BlockID As String
        ''' <summary>
        ''' Must match Events.Length when Pack runs, since Pack loops over this count.
        ''' </summary>
        Public NumberOfEvents As Int16
        Public Events() As TelcordiaKeyEvent
        Public LinkLoss As Int32
        ''' <summary>
        ''' Two marker positions each for link loss and ORL; Parse and Pack read and write both.
        ''' </summary>
        Public LinkLossMarkerPositions(1) As Int32
        Public OpticalReturnLoss As UInt16
        Public OpticalReturnLossMarkerPositions(1) As Int32

        ''' <summary>
        ''' Zeroes the counts and marker positions; Events stays Nothing until Parse or the
        ''' conversion from a trace sets it.
        ''' </summary>
        Public Sub New(ByVal p As Telcordia_SR4731_File)
            Parent = p
            NumberOfEvents = 0
            LinkLoss = 0
            LinkLossMarkerPositions(0) = 0
            LinkLossMarkerPositions(1) = 0
            OpticalReturnLoss = 0
            OpticalReturnLossMarkerPositions(0) = 0
            OpticalReturnLossMarkerPositions(1) = 0
        End Sub

        ''' <summary>
        ''' Decodes the events and trailing link fields, then on TTI files without an end or receive
        ''' event relabels events sharing the last index, and finally sorts events by propagation
        ''' time.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0
            Dim EOFFound As Boolean = False

            If Not Parse_MatchString(Data, Index, "KeyEvents") Then
                Return False
            Else
                NumberOfEvents = Parse_ReadInt16(Data, Index)
                ' Each event needs at least 42 bytes: number 2, time 4, attenuation 2, loss 2,
                ' reflectance 4, code 6, technique 2 and five 4-byte markers.
                Parse_CheckCount(NumberOfEvents, 42, Data, Index)
                ReDim Preserve Events(NumberOfEvents - 1)
                For i As Integer = 0 To (NumberOfEvents - 1)
                    Events(i) = New TelcordiaKeyEvent
                    Events(i).EventNumber = Parse_ReadInt16(Data, Index)
                    Events(i).EventPropagationTime = Parse_ReadInt32(Data, Index)
                    Events(i).AttenuationCoefficientLeadInFiber = Parse_ReadInt16(Data, Index)
                    Events(i).EventLoss = Parse_ReadInt16(Data, Index)
                    Events(i).EventReflectance = Parse_ReadInt32(Data, Index)
                    For j As Integer = 0 To 5
                        Events(i).EventCode(j) = Parse_ReadCharacter(Data, Index)
                    Next
                    For j As Integer = 0 To 1
                        Events(i).LossMeasurementTechnique(j) = Parse_ReadCharacter(Data, Index)
                    Next
                    For j As Integer = 0 To 4
                        Events(i).MarkerLocations(j) = Parse_ReadInt32(Data, Index)
                    Next

                    ' TTI files add 13 bytes per event: pass/fail, two-point loss, dB per km,
                    ' data-point index and distance.
                    If Parent.SupplierParamsBlock.TTIFile Then
                        Events(i).PassFail = Parse_ReadCharacter(Data, Index)
                        Events(i).TwoPointLoss = Parse_ReadInt16(Data, Index)
                        Events(i).dBPerKm = Parse_ReadInt16(Data, Index)
                        Events(i).DataPointIndex = Parse_ReadUInt32(Data, Index)
                        Events(i).DistanceInKmX1000 = Parse_ReadInt32(Data, Index)
                    Else
                        ' Other files carry a NUL-terminated comment instead, and a distance of -1
                        ' marks that no distance was stored.
                        Events(i).Comment = Parse_ReadString(Data, Index)
                        Events(i).DistanceInKmX1000 = -1
                    End If

                    ' An E or R second code character counts as an end event for the TTI
                    ' relabelling below.
                    If Events(i).EventCode(1) = "E"c Or Events(i).EventCode(1) = "R"c Then EOFFound = True
                Next
                ' The trailer is link loss, two markers, ORL and two markers: 22 bytes.
                LinkLoss = Parse_ReadInt32(Data, Index)
                For i As Integer = 0 To 1
                    LinkLossMarkerPositions(i) = Parse_ReadInt32(Data, Index)
                Next i
                OpticalReturnLoss = Parse_ReadUInt16(Data, Index)
                For i As Integer = 0 To 1
                    OpticalReturnLossMarkerPositions(i) = Parse_ReadInt32(Data, Index)
                Next


                'Trap vs Test vs DataTools
                If Parent.SupplierParamsBlock.TTIFile And Not EOFFound Then AttemptToFixOldTTIFileWithNoEnd()

                'Sort Events 
                SortEvents()

                Return True
            End If
        End Function

        ''' <summary>
        ''' Returns a new array with a copy of e placed before the event at Position, every existing
        ''' event copied, and the count raised by one. Position must be below Events.Length for e to
        ''' be placed.
        ''' </summary>
        Public Sub Insert(ByVal Position As Integer, ByVal e As TelcordiaKeyEvent)
            Dim tempArray(0) As TelcordiaKeyEvent

            For i As Integer = 0 To Events.Length - 1
                If i = Position Then
                    ' tempArray always has one spare slot at the end that receives the next copy.
                    ' Example: two events and Position 1 give e0, e, e1 after the spare slot is
                    ' trimmed.
                    tempArray(tempArray.Length - 1) = New TelcordiaKeyEvent(e)
                    ReDim Preserve tempArray(tempArray.Length)
                End If
                tempArray(tempArray.Length - 1) = New TelcordiaKeyEvent(Events(i))
                ReDim Preserve tempArray(tempArray.Length)
            Next

            ' The spare slot left after the last copy is removed.
            ReDim Preserve tempArray(tempArray.Length - 2)
            Events = tempArray
            NumberOfEvents += 1
        End Sub

        ''' <summary>
        ''' Rebuilds Data with every event in the 55-byte TTI layout.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer
            Dim Index As Integer = 0

            ' 34 bytes are KeyEvents plus NUL, the 2-byte count and the 22-byte trailer; each
            ' event takes 42 shared bytes plus 13 TTI bytes.
            Length = 34 + (NumberOfEvents * 55)
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("KeyEvents", Data, Index)
            Pack_WriteInt16(NumberOfEvents, Data, Index)
            For i As Integer = 0 To NumberOfEvents - 1
                Pack_WriteInt16(Events(i).EventNumber, Data, Index)
                Pack_WriteInt32(Events(i).EventPropagationTime, Data, Index)
                Pack_WriteInt16(Events(i).AttenuationCoefficientLeadInFiber, Data, Index)
                Pack_WriteInt16(Events(i).EventLoss, Data, Index)
                Pack_WriteInt32(Events(i).EventReflectance, Data, Index)
                For j As Integer = 0 To 5
                    Pack_WriteCharacter(Events(i).EventCode(j), Data, Index)
                Next
                For j As Integer = 0 To 1
                    Pack_WriteCharacter(Events(i).LossMeasurementTechnique(j), Data, Index)
                Next
                For j As Integer = 0 To 4
                    Pack_WriteInt32(Events(i).MarkerLocations(j), Data, Index)
                Next
                ' The five TTI fields are written for every event and no comment string is
                ' written, whatever the supplier.
                Pack_WriteCharacter(Events(i).PassFail, Data, Index)
                Pack_WriteInt16(Events(i).TwoPointLoss, Data, Index)
                Pack_WriteInt16(Events(i).dBPerKm, Data, Index)
                Pack_WriteUInt32(Events(i).DataPointIndex, Data, Index)
                Pack_WriteUInt32(Events(i).DistanceInKmX1000, Data, Index)
            Next
            Pack_WriteInt32(LinkLoss, Data, Index)
            For i As Integer = 0 To 1
                Pack_WriteInt32(LinkLossMarkerPositions(i), Data, Index)
            Next i
            Pack_WriteUInt16(OpticalReturnLoss, Data, Index)
            For i As Integer = 0 To 1
                Pack_WriteInt32(OpticalReturnLossMarkerPositions(i), Data, Index)
            Next
        End Sub

        ''' <summary>
        ''' On TTI files with no end or receive event, any earlier event with the same data-point
        ''' index as the last event is marked E and the last is marked L. Example: indices 100, 500,
        ''' 500 make the second event E and the third L, so the conversion stops before the third.
        ''' </summary>
        Private Sub AttemptToFixOldTTIFileWithNoEnd()
            If Events.Length = 0 Then Exit Sub
            ' Uses the last event in file order, since this runs before sorting.
            Dim Index As Long = Events(Events.Length - 1).DataPointIndex

            For i As Integer = 0 To Events.Length - 2
                If Events(i).DataPointIndex = Index Then
                    Events(i).EventCode(1) = "E"c
                    Events(Events.Length - 1).EventCode(1) = "L"c
                End If
            Next
        End Sub

        ''' <summary>
        ''' Selection sort by propagation time, ascending. Ties keep their file order because only a
        ''' strictly smaller time replaces the current choice. Example: times 300, 100, 200 come out
        ''' as 100, 200, 300.
        ''' </summary>
        Private Sub SortEvents()
            Dim Index As Int32 = -1
            Dim Value As Int32 = Int32.MaxValue
            Dim tempEvents(Events.Length - 1) As TelcordiaKeyEvent

            For j As Integer = 0 To (Events.Length - 1)
                Value = Int32.MaxValue
                Index = -1
                For i As Integer = 0 To Events.Length - 1
                    ' Int32.MaxValue marks an event as already chosen, so every propagation time
                    ' must be below it; if an unchosen event already holds it, Index stays -1 and
                    ' the copy throws.
                    If Not (Events(i).EventPropagationTime = Int32.MaxValue) Then
                        If (Events(i).EventPropagationTime < Value) Then
                            Value = Events(i).EventPropagationTime
                            Index = i
                        End If
                    End If
                Next

                'DeepCopy Event into tempEvents
                tempEvents(j) = New TelcordiaKeyEvent(Events(Index))
                ' The sorted array holds copies, so marking the original as taken does not alter
                ' the times the sorted events keep.
                Events(Index).EventPropagationTime = Int32.MaxValue ' knock this event out of the running
            Next

            'Lastly, copy the New list into the original one
            Events = tempEvents
        End Sub

        ''' <summary>
        ''' One key event, holding both the shared fields and the TTI-only fields; the constructors
        ''' size the fixed arrays.
        ''' </summary>
        Public Class TelcordiaKeyEvent
            Public EventNumber As Int16
            Public EventPropagationTime As Int32
            Public AttenuationCoefficientLeadInFiber As Int16
            Public EventLoss As Int16
            Public EventReflectance As Int32
            ''' <summary>
            ''' Six code characters: the first encodes reflectivity, the second the event kind.
            ''' </summary>
            Public EventCode() As Char
            Public LossMeasurementTechnique() As Char
            Public MarkerLocations() As Int32
            Public PassFail As Char
            Public TwoPointLoss As Int16
            Public dBPerKm As Int16
            Public DataPointIndex As UInt32
            ''' <summary>
            ''' -1 when read from a non-TTI file.
            ''' </summary>
            Public DistanceInKmX1000 As Int32
            Public Comment As String

            ''' <summary>
            ''' Sizes the arrays to 6 code characters, 2 technique characters and 5 marker
            ''' locations.
            ''' </summary>
            Public Sub New()
                ReDim EventCode(5)
                ReDim LossMeasurementTechnique(1)
                ReDim MarkerLocations(4)
            End Sub

            ''' <summary>
            ''' Copies field by field into fresh arrays so the copy shares no array with CopyFrom;
            ''' Insert and SortEvents rely on this.
            ''' </summary>
            Public Sub New(ByVal CopyFrom As TelcordiaKeyEvent)
                ReDim EventCode(5)
                ReDim LossMeasurementTechnique(1)
                ReDim MarkerLocations(4)

                EventNumber = CopyFrom.EventNumber
                EventPropagationTime = CopyFrom.EventPropagationTime
                AttenuationCoefficientLeadInFiber = CopyFrom.AttenuationCoefficientLeadInFiber
                EventLoss = CopyFrom.EventLoss
                EventReflectance = CopyFrom.EventReflectance

                EventCode(0) = CopyFrom.EventCode(0)
                EventCode(1) = CopyFrom.EventCode(1)
                EventCode(2) = CopyFrom.EventCode(2)
                EventCode(3) = CopyFrom.EventCode(3)
                EventCode(4) = CopyFrom.EventCode(4)
                EventCode(5) = CopyFrom.EventCode(5)

                LossMeasurementTechnique(0) = CopyFrom.LossMeasurementTechnique(0)
                LossMeasurementTechnique(1) = CopyFrom.LossMeasurementTechnique(1)

                MarkerLocations(0) = CopyFrom.MarkerLocations(0)
                MarkerLocations(1) = CopyFrom.MarkerLocations(1)
                MarkerLocations(2) = CopyFrom.MarkerLocations(2)
                MarkerLocations(3) = CopyFrom.MarkerLocations(3)
                MarkerLocations(4) = CopyFrom.MarkerLocations(4)

                PassFail = CopyFrom.PassFail
                TwoPointLoss = CopyFrom.TwoPointLoss
                dBPerKm = CopyFrom.dBPerKm
                DataPointIndex = CopyFrom.DataPointIndex
                DistanceInKmX1000 = CopyFrom.DistanceInKmX1000
                Comment = CopyFrom.Comment
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Keeps link parameter bytes only as the Map copied them; no fields are decoded.
    ''' </summary>
    Public Class TelcordiaLinkParamsBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16

        Public Sub New()
        End Sub

        Public Sub Parse()
        End Sub

        Public Sub Pack()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the data points block: the total point count and, for each scale factor, its point
    ''' count, its factor and its unsigned 16-bit samples.
    ''' </summary>
    Public Class TelcordiaDataPointsBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String = ""

        Public NumDataPoints As Int32
        Public NumScaleFactors As Int16
        ''' <summary>
        ''' These three arrays each have one entry per scale factor.
        ''' </summary>
        Public NumDataPointsUsingScaleFactor() As Int32
        Public ScaleFactors() As Int16
        ''' <summary>
        ''' One sample array per scale factor; the DataPts conversion reads only set 0.
        ''' </summary>
        Public DataPointsForScaleFactor()() As UInt16

        ''' <summary>
        ''' Decodes the sample sets after checking the block ID, checking each count against the
        ''' bytes left before sizing an array.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Not Parse_MatchString(Data, Index, "DataPts") Then
                Return False
            Else
                NumDataPoints = Parse_ReadInt32(Data, Index)
                NumScaleFactors = Parse_ReadInt16(Data, Index)
                ' Each scale factor header takes 6 bytes: a 4-byte point count and a 2-byte
                ' factor.
                Parse_CheckCount(NumScaleFactors, 6, Data, Index)

                ReDim Preserve NumDataPointsUsingScaleFactor(NumScaleFactors - 1)
                ReDim Preserve ScaleFactors(NumScaleFactors - 1)
                ReDim Preserve DataPointsForScaleFactor(NumScaleFactors - 1)

                For i As Integer = 0 To NumScaleFactors - 1
                    NumDataPointsUsingScaleFactor(i) = Parse_ReadInt32(Data, Index)
                    ' The check starts 2 bytes on because the factor value is still to be read
                    ' before the samples, each 2 bytes.
                    Parse_CheckCount(NumDataPointsUsingScaleFactor(i), 2, Data, Index + 2)
                    ReDim Preserve DataPointsForScaleFactor(i)(NumDataPointsUsingScaleFactor(i) - 1)
                    ScaleFactors(i) = Parse_ReadInt16(Data, Index)
                    For j As Integer = 0 To NumDataPointsUsingScaleFactor(i) - 1
                        DataPointsForScaleFactor(i)(j) = Parse_ReadUInt16(Data, Index)
                    Next
                Next

                Return True
            End If
        End Function

        ''' <summary>
        ''' Every per-factor array must have NumScaleFactors entries and each sample set its stated
        ''' count.
        ''' </summary>
        Public Sub Pack()
            Dim Index As Integer = 0
            ' 14 is "DataPts" plus NUL (8), the point count (4) and the scale factor count (2);
            ' each scale factor adds its point count (4), the factor (2) and 2 bytes per point.
            Dim Length As Integer = 14

            ' Example: one scale factor with 1000 points gives 14 + 6 + 2000 = 2020 bytes.
            For i As Integer = 0 To NumScaleFactors - 1
                Length += 6 + NumDataPointsUsingScaleFactor(i) * 2
            Next
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("DataPts", Data, Index)
            Pack_WriteInt32(NumDataPoints, Data, Index)
            Pack_WriteInt16(NumScaleFactors, Data, Index)
            For i As Integer = 0 To NumScaleFactors - 1
                Pack_WriteInt32(NumDataPointsUsingScaleFactor(i), Data, Index)
                Pack_WriteInt16(ScaleFactors(i), Data, Index)
                For j As Integer = 0 To NumDataPointsUsingScaleFactor(i) - 1
                    Pack_WriteUInt16(DataPointsForScaleFactor(i)(j), Data, Index)
                Next
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Holds the TTI date block: month, day, year, hour and minute, plus the same moment as a Date.
    ''' </summary>
    Public Class TelcordiaCustomBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String
        ''' <summary>
        ''' Defaults give month 0, which is not a valid Date; a block packed with these defaults
        ''' therefore reads back as the current time.
        ''' </summary>
        Public Month As UInt16 = 0
        Public Day As UInt16 = 1
        Public Year As UInt16 = 1970
        Public Hour As UInt16 = 0
        Public Minute As UInt16 = 0
        ''' <summary>
        ''' Set only by Parse; stays at the default Date value when no TTI block was read.
        ''' </summary>
        Public DotNetDate As Date

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Decodes five 16-bit date parts after checking the block ID; returns False when the block
        ''' was not loaded.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TTI") Then
                Return False
            Else
                Month = Parse_ReadUInt16(Data, Index)
                Day = Parse_ReadUInt16(Data, Index)
                Year = Parse_ReadUInt16(Data, Index)
                Hour = Parse_ReadUInt16(Data, Index)
                Minute = Parse_ReadUInt16(Data, Index)

                ' Parts that do not form a valid date, such as month 0, fall back to the current
                ' time.
                Try
                    DotNetDate = New Date(Year, Month, Day, Hour, Minute, 0)
                Catch ex As Exception
                    DotNetDate = Now
                End Try

                Return True
            End If
        End Function

        ''' <summary>
        ''' Always packs 14 bytes, TTI plus NUL and five 2-byte fields, so Save always writes this
        ''' block.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0

            Length = 14
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("TTI", Data, Index)
            Pack_WriteUInt16(Month, Data, Index)
            Pack_WriteUInt16(Day, Data, Index)
            Pack_WriteUInt16(Year, Data, Index)
            Pack_WriteUInt16(Hour, Data, Index)
            Pack_WriteUInt16(Minute, Data, Index)
        End Sub
    End Class

    ''' <summary>
    ''' Holds ORL and link thresholds and an optional completed-average count.
    ''' </summary>
    Public Class TelcordiaCustom2Block
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String
        Public ORLThresh As UInt16 = 0
        Public LinkThresh As UInt16 = 0
        Public CompleteAverages As UInt16 = 0

        ''' <summary>
        ''' Decodes two thresholds after checking the block ID; returns False when the block was not
        ''' loaded.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TT2") Then
                Return False
            Else
                ORLThresh = Parse_ReadUInt16(Data, Index)
                LinkThresh = Parse_ReadUInt16(Data, Index)
                ' Shorter blocks without the average count keep 0, and the read past the end is
                ' swallowed.
                Try
                    CompleteAverages = Parse_ReadUInt16(Data, Index)
                Catch
                End Try

                Return True
            End If
        End Function

        ''' <summary>
        ''' 8 bytes for TT2 plus NUL and two thresholds, plus 2 when CompleteAverages is nonzero, so
        ''' a zero count is simply omitted.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0

            If Not (CompleteAverages = 0) Then
                Length = 10
            Else
                Length = 8
            End If
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("TT2", Data, Index)
            Pack_WriteUInt16(ORLThresh, Data, Index)
            Pack_WriteUInt16(LinkThresh, Data, Index)
            If Not (CompleteAverages = 0) Then
                Pack_WriteUInt16(CompleteAverages, Data, Index)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds job, customer and company text.
    ''' </summary>
    Public Class TelcordiaCustom3Block
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String
        Public JobID As String = ""
        Public Customer As String = ""
        Public Company As String = ""

        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TT3") Then
                Return False
            Else
                JobID = Parse_ReadString(Data, Index)
                Customer = Parse_ReadString(Data, Index)
                Company = Parse_ReadString(Data, Index)

                Return True
            End If
        End Function

        ''' <summary>
        ''' TT3 plus NUL takes 4 bytes and each string adds its length plus one NUL; always packed,
        ''' so always written.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0

            Length = 4 + (JobID.Length + 1) + (Customer.Length + 1) + (Company.Length + 1)
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("TT3", Data, Index)
            Pack_WriteString(JobID, Data, Index)
            Pack_WriteString(Customer, Data, Index)
            Pack_WriteString(Company, Data, Index)
        End Sub
    End Class

    ''' <summary>
    ''' Holds cursor positions, eight splice offsets, the active cursor, zoom levels, and launch and
    ''' receive span indices.
    ''' </summary>
    Public Class TelcordiaCustom4Block
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String
        Public CursorAIndex As Integer
        Public CursorBIndex As Integer
        ''' <summary>
        ''' Declared with nine elements, but only indices 0 to 7 are read, written or copied.
        ''' </summary>
        Public SpliceOffsets(8) As Integer
        Public ActiveCursor As Integer
        Public Zoom As Double
        Public ZoomY As Double
        ''' <summary>
        ''' Kept as Double because the file stores these indices times 1000.
        ''' </summary>
        Public LaunchIndex As Double
        Public ReceiveIndex As Double

        ''' <summary>
        ''' Defaults used when no TT4 block is loaded; Pack writes them because it always packs.
        ''' </summary>
        Public Sub New()
            CursorAIndex = 0
            CursorBIndex = 0
            SpliceOffsets(0) = -64
            SpliceOffsets(1) = 0
            SpliceOffsets(2) = 32
            SpliceOffsets(3) = 64
            SpliceOffsets(4) = -64
            SpliceOffsets(5) = 0
            SpliceOffsets(6) = 32
            SpliceOffsets(7) = 64
            Zoom = 1.0
            ZoomY = 1.0
            LaunchIndex = 0.0
        End Sub

        ''' <summary>
        ''' Decodes the fields after checking the block ID; the last value, ZoomY, is optional.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TT4") Then
                Return False
            Else
                CursorAIndex = Parse_ReadInt32(Data, Index)
                CursorBIndex = Parse_ReadInt32(Data, Index)
                SpliceOffsets(0) = Parse_ReadInt32(Data, Index)
                SpliceOffsets(1) = Parse_ReadInt32(Data, Index)
                SpliceOffsets(2) = Parse_ReadInt32(Data, Index)
                SpliceOffsets(3) = Parse_ReadInt32(Data, Index)
                SpliceOffsets(4) = Parse_ReadInt32(Data, Index)
                SpliceOffsets(5) = Parse_ReadInt32(Data, Index)
                SpliceOffsets(6) = Parse_ReadInt32(Data, Index)
                SpliceOffsets(7) = Parse_ReadInt32(Data, Index)
                ActiveCursor = Parse_ReadInt32(Data, Index)
                ' Zoom and both indices are stored times 1000: 2500 gives 2.5, and 1030000 gives
                ' index 1030.
                Zoom = Parse_ReadInt32(Data, Index) / 1000.0F
                LaunchIndex = Parse_ReadInt32(Data, Index) / 1000.0F
                ReceiveIndex = Parse_ReadInt32(Data, Index) / 1000.0F
                ' Blocks without ZoomY keep a zoom of 1.0.
                Try
                    ZoomY = Parse_ReadInt32(Data, Index) / 1000.0F
                Catch ex As Exception
                    ZoomY = 1.0
                End Try
                ' A stored receive index of 0 is replaced with &H7FFFFFFF so no span matches it in
                ' the TT4 step.
                If ReceiveIndex = 0 Then ReceiveIndex = &H7FFFFFFF

                Return True
            End If
        End Function

        ''' <summary>
        ''' 64 bytes: TT4 plus NUL (4) and fifteen 4-byte values; always packed, so always written.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0

            Length = 64
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("TT4", Data, Index)
            Pack_WriteInt32(CursorAIndex, Data, Index)
            Pack_WriteInt32(CursorBIndex, Data, Index)
            Pack_WriteInt32(SpliceOffsets(0), Data, Index)
            Pack_WriteInt32(SpliceOffsets(1), Data, Index)
            Pack_WriteInt32(SpliceOffsets(2), Data, Index)
            Pack_WriteInt32(SpliceOffsets(3), Data, Index)
            Pack_WriteInt32(SpliceOffsets(4), Data, Index)
            Pack_WriteInt32(SpliceOffsets(5), Data, Index)
            Pack_WriteInt32(SpliceOffsets(6), Data, Index)
            Pack_WriteInt32(SpliceOffsets(7), Data, Index)
            Pack_WriteInt32(ActiveCursor, Data, Index)
            ' Zoom and indices are written times 1000 and rounded to Int32: 2.5 becomes 2500.
            Pack_WriteInt32(Zoom * 1000.0, Data, Index)
            Pack_WriteInt32(LaunchIndex * 1000.0, Data, Index)
            Pack_WriteInt32(ReceiveIndex * 1000.0, Data, Index)
            Pack_WriteInt32(ZoomY * 1000.0, Data, Index)
        End Sub
    End Class


    ''' <summary>
    ''' Holds the raw bytes of the first scope image; they are stored whole after the block ID.
    ''' </summary>
    Public Class TelcordiaCustomScopeImageBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String

        ''' <summary>
        ''' Nothing when no image was loaded or assigned.
        ''' </summary>
        Public ImageRaw() As Byte = Nothing

        ''' <summary>
        ''' Takes every byte after the ID as the image.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TTI_SCOPE") Then
                Return False
            Else
                ' The 10 bytes skipped are TTI_SCOPE plus NUL.
                ReDim Preserve ImageRaw(Data.Length - 10 - 1)
                Parse_ReadByteArray(ImageRaw, Data, Index)
            End If
        End Function

        ''' <summary>
        ''' Writes the ID and the image bytes, or sets Data to Nothing so the Map and Save leave the
        ''' block out.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0

            ' An image that is Nothing or empty removes the block from the saved file.
            If ImageRaw Is Nothing Then
                Data = Nothing
            Else
                If ImageRaw.Length = 0 Then
                    Data = Nothing
                Else
                    Length = 10 + ImageRaw.Length
                    ReDim Preserve Data(Length - 1)

                    Pack_WriteString("TTI_SCOPE", Data, Index)
                    Pack_WriteByteArray(ImageRaw, Data, Index)
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Same as the first scope block, with the ID TTI_SCOPE2.
    ''' </summary>
    Public Class TelcordiaCustomScopeImageBlock2
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String

        Public ImageRaw() As Byte = Nothing

        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TTI_SCOPE2") Then
                Return False
            Else
                ' The 11 bytes skipped are TTI_SCOPE2 plus NUL.
                ReDim Preserve ImageRaw(Data.Length - 11 - 1)
                Parse_ReadByteArray(ImageRaw, Data, Index)
            End If
        End Function

        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0

            If ImageRaw Is Nothing Then
                Data = Nothing
            Else
                If ImageRaw.Length = 0 Then
                    Data = Nothing
                Else
                    Length = 11 + ImageRaw.Length
                    ReDim Preserve Data(Length - 1)

                    Pack_WriteString("TTI_SCOPE2", Data, Index)
                    Pack_WriteByteArray(ImageRaw, Data, Index)
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds an embedded LTS file as raw bytes after the block ID.
    ''' </summary>
    Public Class TelcordiaCustomLTSBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16 = 0
        Public BlockID As String

        Public LTSFile As Class_LTS_File = Nothing

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds the LTS object from bytes; used when a trace's LTS file replaces this block
        ''' before Save.
        ''' </summary>
        Public Sub New(ByRef data() As Byte)
            LTSFile = New Class_LTS_File(data)
        End Sub

        ''' <summary>
        ''' Copies the bytes after the ID into a new LTS object and has it parse them.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TTI_LTS") Then
                Return False
            Else
                LTSFile = New Class_LTS_File
                ' The 8 bytes skipped are TTI_LTS plus NUL.
                ReDim Preserve LTSFile.raw(Data.Length - 8 - 1)
                Parse_ReadByteArray(LTSFile.raw, Data, Index)
                LTSFile.parse()
            End If
        End Function

        ''' <summary>
        ''' Writes the ID and the LTS raw bytes.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0

            ' Without an LTS object, Data is left as it is, so bytes loaded earlier stay listed
            ' and written.
            If LTSFile Is Nothing Then Exit Sub
            Length = 8 + LTSFile.raw.Length
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("TTI_LTS", Data, Index)
            Pack_WriteByteArray(LTSFile.raw, Data, Index)
        End Sub
    End Class

    ''' <summary>
    ''' Holds trend metadata as fixed-width ASCII fields and six limits, each with an enable flag.
    ''' </summary>
    Public Class TelcordiaCustomTrendBlock
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String

        ''' <summary>
        ''' Read as fixed-width fields (32, 16, 16, 32 and 16 bytes), so the strings can carry
        ''' trailing NUL characters.
        ''' </summary>
        Public ModelNumber As String = ""
        Public SerialNumber As String = ""
        Public VersionNumber As String = ""
        Public TestStandard As String = ""
        Public CalibrationDate As String = ""

        Public LinkLossEnabled As Boolean = False
        Public SpliceLossEnabled As Boolean = False
        Public ConnectorLossEnabled As Boolean = False
        Public SystemORLEnabled As Boolean = False
        Public LengthEnabled As Boolean = False
        Public AttenuationEnabled As Boolean = False

        ''' <summary>
        ''' Stored in ten-thousandths and rounded to two decimals on read.
        ''' </summary>
        Public LinkLossMax As Single = 0.0
        Public SpliceLossMax As Single = 0.0
        Public ConnectorLossMax As Single = 0.0
        Public SystemORLMax As Single = 0.0
        Public LengthMax As Single = 0.0
        Public AttenuationMax As Single = 0.0

        ''' <summary>
        ''' Decodes the fixed-width text, then an enable byte and an Int32 limit for each setting;
        ''' the length and attenuation pairs are optional.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0
            Dim TempArray(31) As Byte
            Dim TempArray2(15) As Byte
            Dim Temp As Integer

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TREND") Then
                Return False
            Else
                BlockID = "TREND"

                ' GetString keeps NUL padding, so a 5-letter model name gives a 32-character
                ' string.
                Parse_ReadByteArray(TempArray, Data, Index)
                ModelNumber = System.Text.Encoding.ASCII.GetString(TempArray)

                Parse_ReadByteArray(TempArray2, Data, Index)
                SerialNumber = System.Text.Encoding.ASCII.GetString(TempArray2)

                Parse_ReadByteArray(TempArray2, Data, Index)
                VersionNumber = System.Text.Encoding.ASCII.GetString(TempArray2)

                Parse_ReadByteArray(TempArray, Data, Index)
                TestStandard = System.Text.Encoding.ASCII.GetString(TempArray)

                Parse_ReadByteArray(TempArray2, Data, Index)
                CalibrationDate = System.Text.Encoding.ASCII.GetString(TempArray2)

                ' Any nonzero flag byte reads as True; a limit of 15000 becomes 1.5.
                LinkLossEnabled = Parse_ReadBool(Data, Index)
                Temp = Parse_ReadInt32(Data, Index)
                LinkLossMax = Math.Round((Temp / 10000.0), 2)

                SpliceLossEnabled = Parse_ReadBool(Data, Index)
                Temp = Parse_ReadInt32(Data, Index)
                SpliceLossMax = Math.Round((Temp / 10000.0), 2)

                ConnectorLossEnabled = Parse_ReadBool(Data, Index)
                Temp = Parse_ReadInt32(Data, Index)
                ConnectorLossMax = Math.Round((Temp / 10000.0), 2)

                SystemORLEnabled = Parse_ReadBool(Data, Index)
                Temp = Parse_ReadInt32(Data, Index)
                SystemORLMax = Math.Round((Temp / 10000.0), 2)
                ' Older blocks without these two pairs keep their defaults and the read past the
                ' end is swallowed.
                Try
                    LengthEnabled = Parse_ReadBool(Data, Index)
                    Temp = Parse_ReadInt32(Data, Index)
                    LengthMax = Math.Round((Temp / 10000.0), 2)

                    AttenuationEnabled = Parse_ReadBool(Data, Index)
                    Temp = Parse_ReadInt32(Data, Index)
                    AttenuationMax = Math.Round((Temp / 10000.0), 2)
                Catch ex As Exception
                End Try

                Return True
            End If
        End Function

        ''' <summary>
        ''' Writes the block only when it was loaded; the length is fixed.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0
            Dim TempArray(31) As Byte
            Dim TempArray2(15) As Byte

            ' A block that was never loaded stays Nothing, so the Map and Save leave it out.
            If Data Is Nothing Then Exit Sub

            ' 148 bytes: TREND plus NUL (6), 112 bytes of text, and six 5-byte flag and limit
            ' pairs.
            Length = 148
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("TREND", Data, Index)

            ' Each text is resized to its field width, cutting longer text and padding shorter
            ' text with zeros.
            TempArray = System.Text.Encoding.ASCII.GetBytes(ModelNumber)
            ReDim Preserve TempArray(32 - 1)
            Pack_WriteByteArray(TempArray, Data, Index)

            TempArray2 = System.Text.Encoding.ASCII.GetBytes(SerialNumber)
            ReDim Preserve TempArray2(16 - 1)
            Pack_WriteByteArray(TempArray2, Data, Index)

            TempArray2 = System.Text.Encoding.ASCII.GetBytes(VersionNumber)
            ReDim Preserve TempArray2(16 - 1)
            Pack_WriteByteArray(TempArray2, Data, Index)

            TempArray = System.Text.Encoding.ASCII.GetBytes(TestStandard)
            ReDim Preserve TempArray(32 - 1)
            Pack_WriteByteArray(TempArray, Data, Index)

            TempArray2 = System.Text.Encoding.ASCII.GetBytes(CalibrationDate)
            ReDim Preserve TempArray2(16 - 1)
            Pack_WriteByteArray(TempArray2, Data, Index)

            ' CByte(True) is 255, which Parse reads back as True.
            Pack_WriteByte(CByte(LinkLossEnabled), Data, Index)
            ' Limits are stored times 10000 and rounded: 1.5 becomes 15000.
            Pack_WriteUInt32(LinkLossMax * 10000.0F, Data, Index)

            Pack_WriteByte(CByte(SpliceLossEnabled), Data, Index)
            Pack_WriteUInt32(SpliceLossMax * 10000.0F, Data, Index)

            Pack_WriteByte(CByte(ConnectorLossEnabled), Data, Index)
            Pack_WriteUInt32(ConnectorLossMax * 10000.0F, Data, Index)

            Pack_WriteByte(CByte(SystemORLEnabled), Data, Index)
            Pack_WriteUInt32(SystemORLMax * 10000.0F, Data, Index)

            Pack_WriteByte(CByte(LengthEnabled), Data, Index)
            Pack_WriteUInt32(LengthMax * 10000.0F, Data, Index)

            Pack_WriteByte(CByte(AttenuationEnabled), Data, Index)
            Pack_WriteUInt32(AttenuationMax * 10000.0F, Data, Index)
        End Sub
    End Class

    ''' <summary>
    ''' Holds a long filename, company, customer and job as NUL-terminated text.
    ''' </summary>
    Public Class TelcordiaCustomTrendBlock2
        Public Data() As Byte

        Public RevisionNumber As UInt16
        Public BlockID As String

        Public LongFilename As String = ""
        Public CompanyName As String = ""
        Public CustomerName As String = ""
        Public JobID As String = ""

        ''' <summary>
        ''' Decodes the four strings after checking the block ID and marks the block as loaded by
        ''' setting BlockID.
        ''' </summary>
        Public Function Parse() As Boolean
            Dim Index As Integer = 0

            If Data Is Nothing Then Return False
            If Not Parse_MatchString(Data, Index, "TREND2") Then
                Return False
            Else
                BlockID = "TREND2"

                LongFilename = Parse_ReadString(Data, Index)
                CompanyName = Parse_ReadString(Data, Index)
                CustomerName = Parse_ReadString(Data, Index)
                JobID = Parse_ReadString(Data, Index)

                Return True
            End If
        End Function

        ''' <summary>
        ''' Writes the block only when it was loaded; each string is ASCII bytes followed by a NUL.
        ''' </summary>
        Public Sub Pack()
            Dim Length As Integer = 0
            Dim Index As Integer = 0
            Dim TempArray(31) As Byte
            Dim TempArray2(24) As Byte

            ' A block that was never loaded stays Nothing, so the Map and Save leave it out.
            If Data Is Nothing Then Exit Sub

            ' TREND2 plus NUL takes 7 bytes; each string adds its length plus one NUL.
            Length = 7 + (LongFilename.Length + 1) + (CompanyName.Length + 1) + (CustomerName.Length + 1) + (JobID.Length + 1)
            ReDim Preserve Data(Length - 1)

            Pack_WriteString("TREND2", Data, Index)

            ' ASCII encoding gives one byte per character, replacing characters outside ASCII with
            ' a question mark, so the byte count matches the length computed above.
            TempArray = System.Text.Encoding.ASCII.GetBytes(LongFilename)
            Pack_WriteByteArray(TempArray, Data, Index)
            Pack_WriteByte(0, Data, Index)

            TempArray2 = System.Text.Encoding.ASCII.GetBytes(CompanyName)
            Pack_WriteByteArray(TempArray2, Data, Index)
            Pack_WriteByte(0, Data, Index)

            TempArray2 = System.Text.Encoding.ASCII.GetBytes(CustomerName)
            Pack_WriteByteArray(TempArray2, Data, Index)
            Pack_WriteByte(0, Data, Index)

            TempArray2 = System.Text.Encoding.ASCII.GetBytes(JobID)
            Pack_WriteByteArray(TempArray2, Data, Index)
            Pack_WriteByte(0, Data, Index)
        End Sub
    End Class

#Region "Parse/Pack Help Functions"
    ''' <summary>
    ''' Reads single-byte characters from Index until a NUL, leaving Index after the NUL. Each byte
    ''' becomes the character with the same code; a string with no NUL reads past the end and
    ''' throws.
    ''' </summary>
    Public Shared Function Parse_ReadString(ByRef Data() As Byte, ByRef Index As Integer) As String
        Dim f As String

        f = ""

Read_Again:

        Dim c As Char = ChrW(Data(Index))
        Index += 1
        If c = ChrW(0) Then Return f
        f &= c
        GoTo Read_Again
    End Function

    ''' <summary>
    ''' Compares Match against the bytes at Index, returning False at the first difference with
    ''' Index left partway. On success it skips one more byte, the terminator, without checking its
    ''' value.
    ''' </summary>
    Private Shared Function Parse_MatchString(ByRef Data() As Byte, ByRef Index As Integer, ByVal Match As String) As Boolean
        For i As Integer = 0 To Match.Length - 1
            Dim c As Char = ChrW(Data(Index))
            Index += 1
            If Not (c = Match.Chars(i)) Then Return False
        Next
        Index += 1
        Return True
    End Function

    ''' <summary>
    ''' Reads one byte as a character and advances Index by one.
    ''' </summary>
    Private Shared Function Parse_ReadCharacter(ByRef Data() As Byte, ByRef Index As Integer) As Char
        Dim f As Char = ChrW(Data(Index))
        Index += 1
        Return f
    End Function

    ''' <summary>
    ''' Little-endian: the second byte is the high byte. Example: 34 12 hex gives 4660, and FF FF
    ''' gives -1.
    ''' </summary>
    Private Shared Function Parse_ReadInt16(ByRef Data() As Byte, ByRef Index As Integer) As Int16
        Dim f As Int16 = Data(Index + 1)
        f = f << 8
        f = f Or Data(Index)
        Index += 2
        Return f
    End Function

    ''' <summary>
    ''' Same little-endian order as the signed read, without a sign: FF FF gives 65535.
    ''' </summary>
    Private Shared Function Parse_ReadUInt16(ByRef Data() As Byte, ByRef Index As Integer) As UInt16
        Dim f As UInt16 = Data(Index + 1)
        f = f << 8
        f = f Or Data(Index)
        Index += 2
        Return f
    End Function

    ''' <summary>
    ''' Little-endian over four bytes: 01 00 00 00 gives 1, and FF FF FF FF gives -1.
    ''' </summary>
    Private Shared Function Parse_ReadInt32(ByRef Data() As Byte, ByRef Index As Integer) As Int32
        Dim f As Int32 = Data(Index + 3)
        f = f << 8
        f = f Or Data(Index + 2)
        f = f << 8
        f = f Or Data(Index + 1)
        f = f << 8
        f = f Or Data(Index + 0)
        Index += 4
        Return f
    End Function

    ''' <summary>
    ''' Same byte order as the signed read, but FF FF FF FF gives 4294967295.
    ''' </summary>
    Private Shared Function Parse_ReadUInt32(ByRef Data() As Byte, ByRef Index As Integer) As UInt32
        Dim f As UInt32 = Data(Index + 3)
        f = f << 8
        f = f Or Data(Index + 2)
        f = f << 8
        f = f Or Data(Index + 1)
        f = f << 8
        f = f Or Data(Index + 0)
        Index += 4
        Return f
    End Function

    ''' <summary>
    ''' Any nonzero byte is True; Index always advances by one.
    ''' </summary>
    Private Shared Function Parse_ReadBool(ByRef data() As Byte, ByRef Index As Integer) As Boolean
        If (data(Index) = 0) Then
            Index += 1
            Return False
        End If
        Index += 1
        Return True
    End Function

    ''' <summary>
    ''' Copies exactly val.Length bytes from Index, so the caller sizes val to the field; reading
    ''' past the end of Data throws.
    ''' </summary>
    Private Shared Sub Parse_ReadByteArray(ByRef val() As Byte, ByRef Data() As Byte, ByRef Index As Integer)
        For i As Integer = 0 To val.Length - 1
            val(i) = Data(Index)
            Index += 1
        Next
    End Sub

    ''' <summary>
    ''' Throws InvalidDataException when Count is negative or Count times ElementSize is more than
    ''' the bytes from Index to the end. Example: 3 events of 42 bytes need 126, but Data of 130
    ''' bytes read from Index 12 leaves 118, so it throws.
    ''' </summary>
    Private Shared Sub Parse_CheckCount(ByVal Count As Long, ByVal ElementSize As Integer, ByRef Data() As Byte, ByVal Index As Integer)
        ' The product is computed in Long, so a large count cannot wrap around and pass the check.
        If Count < 0 OrElse Count * ElementSize > CLng(Data.Length) - Index Then
            Throw New InvalidDataException("Count exceeds the remaining block data.")
        End If
    End Sub

    ''' <summary>
    ''' Writes each character as one byte, then a NUL; a character above U+00FF makes Convert.ToByte
    ''' throw.
    ''' </summary>
    Public Shared Sub Pack_WriteString(ByVal s As String, ByRef Data() As Byte, ByRef Index As Integer)
        For i As Integer = 0 To s.Length - 1
            Data(Index) = Convert.ToByte(s.Chars(i))
            Index += 1
        Next
        Data(Index) = 0
        Index += 1
    End Sub

    ''' <summary>
    ''' Writes one character as one byte; a character above U+00FF throws.
    ''' </summary>
    Private Shared Sub Pack_WriteCharacter(ByVal c As Char, ByRef Data() As Byte, ByRef Index As Integer)
        Data(Index) = Convert.ToByte(c)
        Index += 1
    End Sub

    ''' <summary>
    ''' Writes the low byte then the high byte: 4660 gives 34 12 hex, and -1 gives FF FF.
    ''' </summary>
    Private Shared Sub Pack_WriteInt16(ByVal val As Int16, ByRef Data() As Byte, ByRef Index As Integer)
        Data(Index) = Convert.ToByte(val And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 8 And &HFF)
        Index += 1
    End Sub

    ''' <summary>
    ''' Same byte order as the signed write.
    ''' </summary>
    Private Shared Sub Pack_WriteUInt16(ByVal val As UInt16, ByRef Data() As Byte, ByRef Index As Integer)
        Data(Index) = Convert.ToByte(val And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 8 And &HFF)
        Index += 1
    End Sub

    ''' <summary>
    ''' Writes four bytes, least significant first: 1 gives 01 00 00 00.
    ''' </summary>
    Private Shared Sub Pack_WriteInt32(ByVal val As Int32, ByRef Data() As Byte, ByRef Index As Integer)
        Data(Index) = Convert.ToByte(val And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 8 And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 16 And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 24 And &HFF)
        Index += 1
    End Sub

    ''' <summary>
    ''' The parameter is Int32, so a UInt32 or Long argument above Int32.MaxValue throws on
    ''' conversion; other values, including -1 (written FF FF FF FF), produce the same bytes as
    ''' Pack_WriteInt32.
    ''' </summary>
    Private Shared Sub Pack_WriteUInt32(ByVal val As Int32, ByRef Data() As Byte, ByRef Index As Integer)
        Data(Index) = Convert.ToByte(val And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 8 And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 16 And &HFF)
        Index += 1
        Data(Index) = Convert.ToByte(val >> 24 And &HFF)
        Index += 1
    End Sub

    ''' <summary>
    ''' Copies all of val into Data from Index; Data must have room for every byte.
    ''' </summary>
    Private Shared Sub Pack_WriteByteArray(ByRef val() As Byte, ByRef Data() As Byte, ByRef Index As Integer)
        For i As Integer = 0 To val.Length - 1
            Data(Index) = val(i)
            Index += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes one byte and advances Index.
    ''' </summary>
    Private Shared Sub Pack_WriteByte(ByVal val As Byte, ByRef Data() As Byte, ByRef Index As Integer)
        Data(Index) = val
        Index += 1
    End Sub

#End Region

End Class
