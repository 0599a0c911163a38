' Loads optical spectrum readings into the shared OSAFileData arrays and shows them on the main
' form. A tree-view selection is routed to a loader by the file's 12-byte label, an embedded
' version number and the file size; one 88-channel layout is parsed inline here. The arrays
' (powers in GraphDataY, bar bottoms in GraphDataZ, positions in GraphDataX, plus Frequency, Min,
' Max and Avg) feed the ZedGraph bar chart, the channel table, the expanded stats grid and the
' summary labels. Each loader ends by drawing bars and then calling UpdateTable,
' PopulateExtendedStatsTable, UpdateLabels and UpdateOSAMiniTable, so those read the arrays only
' after they are filled. The Y axis minimum works as a floor: readings at or below it are blanked
' or skipped. The toolstrip boxes mirror the axis limits, and SpanScaleOrThresholdChange parses
' them back into the axes and pass band.
Imports IxlaTra.CWDM_Results
Imports System.Math
Imports System.Text
Imports MyToolbox
Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the file OSA_File_Class.Load has just read into OSAFileData: bars from its channel
    ''' powers (slots past NumChannels stay at the -99.99 no-data level), then the graph, table and
    ''' label updates the older loaders below end with. The header read from the file is kept.
    ''' </summary>
    Public Sub OSA_ShowLoadedFile()
        Dim Header As HeaderClass = OSAFileData.HeaderData
        For i As Integer = 1 To 100
            OSAFileData.GraphDataX(i) = i
            ' Example: with NumChannels = 40, slots 1 to 40 take Pow(1..40) and slots 41 to 100
            ' get -99.99.
            OSAFileData.GraphDataY(i) = If(i <= OSAFileData.NumChannels, OSAFileData.Pow(i), -99.99)
            ' GraphDataZ is the low end of each hi-low bar, so each bar runs from -99.99 up to its
            ' channel's power.
            OSAFileData.GraphDataZ(i) = -99.99
        Next
        InitializeOSAGraph()
        OSAFileData.HeaderData = Header

        ' Clearing first makes the new bars replace any earlier curves, a power-tilt line
        ' included, and leaves the bars as CurveList(0), which Graph_Click reads.
        OSA_Graph.GraphPane.CurveList.Clear()
        Dim Bars As ZedGraph.HiLowBarItem = OSA_Graph.GraphPane.AddHiLowBar("Bars", OSAFileData.GraphDataX, OSAFileData.GraphDataY, OSAFileData.GraphDataZ, Color.Black)
        Bars.Bar.Fill = New ZedGraph.Fill(Color.LightGray, Color.Black)

        UpdateTable()
        PopulateExtendedStatsTable()
        UpdateLabels()
        UpdateOSAMiniTable()
        OSA_Graph.Refresh()
    End Sub

    Public Sub OSA_TreeViewAfterSelect(ByVal sPath As String)
        ' Folder selections are ignored; only an existing file path goes on to load.
        If System.IO.Directory.Exists(sPath) Then Exit Sub

        If System.IO.File.Exists(sPath) Then
            OSAFileData.FilePath = sPath

            Dim fsStream As System.IO.FileStream 'file handle/stream
            Dim sReader As IO.StreamReader 'stream reader from file (don't use with binary files)

            Dim PowerOffset As Double 'offset added to readings of high power files
            Dim LabelBytes() As Byte, CalByteString As String

            Dim oFileInfo As System.IO.FileInfo
            Dim FileSize As Long

            'initialize graph data
            For i As Integer = 0 To 99
                ' Slots 0 to 99 are reset so nothing from the previous file survives. The inline
                ' parser below overwrites only slots 1 to 88, and every other loader also starts
                ' from this blank state.
                OSAFileData.Frequency(i) = -99.99
                OSAFileData.Min(i) = -99.99
                OSAFileData.Avg(i) = -99.99
                OSAFileData.Max(i) = -99.99
                OSAFileData.GraphDataY(i) = -99.99
                OSAFileData.GraphDataX(i) = -99.99
            Next

            'open the file specified by full path
            Try
                fsStream = System.IO.File.Open(sPath, System.IO.FileMode.Open, IO.FileAccess.Read)
            Catch ex As Exception
                MessageBox.Show("The file could not be opened, system message follows:" & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End Try

            'read the label to determine file type
            ReDim LabelBytes(11)
            ' The first 12 bytes are read as an ASCII label; "TTI 8100 OSA" and "TTI 8100CWDM" are
            ' the two labels tested below.
            fsStream.Read(LabelBytes, 0, 12)
            CalByteString = System.Text.Encoding.ASCII.GetString(LabelBytes)

            'check for a TTI 8100 file
            If CalByteString = "TTI 8100 OSA" Then

                'check for version to see if it is a 2-bin file
                fsStream.Seek(13, IO.SeekOrigin.Begin)
                ' Bytes 13 to 16 (byte 12 is skipped) form one big-endian 32-bit value, first byte
                ' highest. A labelled file whose value is above 1010100 goes to
                ' OSA_TreeViewAfterSelect_New, and the stream is closed first because that routine
                ' is handed only the path.
                Dim WindowsMinimumVersion As Integer

                WindowsMinimumVersion = fsStream.ReadByte
                WindowsMinimumVersion <<= 8
                WindowsMinimumVersion = WindowsMinimumVersion Or fsStream.ReadByte
                WindowsMinimumVersion <<= 8
                WindowsMinimumVersion = WindowsMinimumVersion Or fsStream.ReadByte
                WindowsMinimumVersion <<= 8
                WindowsMinimumVersion = WindowsMinimumVersion Or fsStream.ReadByte

                If WindowsMinimumVersion > 1010100 Then
                    'new 2-Bin header
                    fsStream.Close()

                    OSA_TreeViewAfterSelect_New(sPath)
                    Exit Sub
                End If
            End If

            ' Every other file falls through to a choice by size; the stream is closed because
            ' each branch reopens the file.
            fsStream.Close()

            'get the file size
            oFileInfo = New System.IO.FileInfo(sPath)
            FileSize = oFileInfo.Length

            ' Sizes 320 and 318 go to LoadCWDMFile and size 156 goes to Load7800OSAFile, each
            ' followed by ResizeApplication; for these sizes the label is never checked.
            If FileSize = 320 Or FileSize = 318 Then 'cwdm
                LoadCWDMFile(sPath)
                ResizeApplication()

            ElseIf FileSize = 156 Then 'osa 7800
                Load7800OSAFile(sPath)
                ResizeApplication()

            Else
                ' A 1056-byte file is sent by its label to Load8100OSAFile or Load8100CWDMFile. A
                ' 1056-byte file with neither label falls through to the inline parser, like any
                ' size not matched above.
                If FileSize = 1056 Then               'if the file is 1056 bytes long check
                    ReDim LabelBytes(11)
                    Try
                        fsStream = System.IO.File.Open(sPath, System.IO.FileMode.Open, IO.FileAccess.Read)
                    Catch ex As Exception
                        MessageBox.Show("The file could not be opened, system message follows:" & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End Try

                    'read the label to determine file type
                    fsStream.Read(LabelBytes, 0, 12)
                    fsStream.Close()

                    CalByteString = System.Text.Encoding.ASCII.GetString(LabelBytes)
                    If CalByteString = "TTI 8100 OSA" Then 'if the label says 8100 OSA
                        Load8100OSAFile(sPath)              '[300] it is old data
                        ResizeApplication()
                        Exit Sub
                    ElseIf CalByteString = "TTI 8100CWDM" Then      'if the label says 8100CWDM
                        Load8100CWDMFile(sPath)                    '[305] and if it is read it as is.
                        ResizeApplication()
                        Exit Sub
                    End If
                End If

                ' &H58 is 88, the channel count of the layout parsed from here on.
                OSAFileData.NumChannels = &H58
                Try
                    fsStream = System.IO.File.Open(sPath, System.IO.FileMode.Open, IO.FileAccess.Read)
                Catch ex As Exception
                    MessageBox.Show("The file could not be opened, system message follows:" & vbNewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try

                'set the graph data to default for later use of its min and max
                For i As Integer = 1 To 88
                    ' Channels 1 to 88 get a bar bottom of -99.0 and X equal to the channel
                    ' number, so bar i stands at x = i.
                    OSAFileData.GraphDataZ(i) = -99.0#
                    OSAFileData.GraphDataX(i) = i
                Next

                ' Byte 376 is read as the high-power flag and byte 377 as the high-resolution
                ' flag; any non-zero byte sets the flag.
                fsStream.Seek(376, IO.SeekOrigin.Begin)         'read resolution flag
                Dim bytFlag As Integer

                bytFlag = fsStream.ReadByte

                If bytFlag <> 0 Then OSAFileData.HighPowerFlag = True Else OSAFileData.HighPowerFlag = False
                bytFlag = fsStream.ReadByte
                If bytFlag <> 0 Then OSAFileData.HighResFlag = True Else OSAFileData.HighResFlag = False

                ' Offsets 12 to 21 hold five big-endian 16-bit words: month, day, year counted
                ' from 2000, hour and minute.
                fsStream.Seek(12, IO.SeekOrigin.Begin)
                Dim nMonth As Integer
                Dim nDay As Integer
                Dim nYear As Integer
                Dim nHour As Integer
                Dim nMinute As Integer

                nMonth = fsStream.ReadByte
                nMonth <<= 8
                nMonth = nMonth Or fsStream.ReadByte

                nDay = fsStream.ReadByte
                nDay <<= 8
                nDay = nDay Or fsStream.ReadByte

                nYear = fsStream.ReadByte
                nYear <<= 8
                nYear = nYear Or fsStream.ReadByte
                nYear = 2000 + nYear

                nHour = fsStream.ReadByte
                nHour <<= 8
                nHour = nHour Or fsStream.ReadByte

                nMinute = fsStream.ReadByte
                nMinute <<= 8
                nMinute = nMinute Or fsStream.ReadByte

                Try
                    ' An impossible combination, such as month 0 or day 32, makes the Date
                    ' constructor throw, and the current time is used instead.
                    OSAFileData.Timestamp = New Date(nYear, nMonth, nDay, nHour, nMinute, 0)
                Catch
                    OSAFileData.Timestamp = Now
                End Try

                ' Bytes 378-379 hold the power offset in hundredths: bytes 07 D0 hex make 2000,
                ' which gives 20.00.
                fsStream.Seek(378, IO.SeekOrigin.Begin)         'Power Offset
                PowerOffset = fsStream.ReadByte
                PowerOffset <<= 8
                PowerOffset = PowerOffset Or fsStream.ReadByte
                PowerOffset = PowerOffset / 100

                'Total Power Label - little differently now
                fsStream.Seek(22, IO.SeekOrigin.Begin)
                ' Total power is stored as a positive word in hundredths and then negated: bytes
                ' 04 B0 hex make 1200, which gives -12.00. With the high-power flag set and an
                ' offset of 20.00, the result is 8.00.
                OSAFileData.TotalPower = fsStream.ReadByte  'OSAFileData.TotalPower as variable
                OSAFileData.TotalPower <<= 8
                OSAFileData.TotalPower = OSAFileData.TotalPower Or fsStream.ReadByte
                OSAFileData.TotalPower = -(OSAFileData.TotalPower / 100)
                If OSAFileData.HighPowerFlag Then OSAFileData.TotalPower += PowerOffset

                'load graph values
                fsStream.Seek(24, IO.SeekOrigin.Begin)
                ' Offsets 24 to 199 hold 88 power words, channel 1 first. Each is decoded like the
                ' total power: negated hundredths, plus the offset when the high-power flag is
                ' set.
                For i As Integer = 1 To 88
                    Dim y1 As UInteger
                    y1 = fsStream.ReadByte
                    y1 <<= 8
                    y1 = y1 Or fsStream.ReadByte
                    OSAFileData.GraphDataY(i) = -(y1 / 100) 'the power is negative
                    If OSAFileData.HighPowerFlag Then OSAFileData.GraphDataY(i) += PowerOffset
                Next

                'load frequency values
                For i As Integer = 1 To 88
                    ' After the power words the stream is already at offset 200, so the 88
                    ' frequency words follow without a seek. These values stay positive: 19310
                    ' gives 193.10.
                    Dim nFreq As Integer = 0
                    nFreq = fsStream.ReadByte
                    nFreq <<= 8
                    nFreq = nFreq Or fsStream.ReadByte
                    OSAFileData.Frequency(i) = nFreq / 100
                Next
                ' Offset 380 starts 88 six-byte records of min, max and average, ending at offset
                ' 907. Each field is a negated hundredths word, and unlike the powers none of them
                ' gets the power offset.
                fsStream.Seek(380, IO.SeekOrigin.Begin)
                'loads Min, Max, Avg values for 88 channels
                For i As Integer = 1 To 88
                    Dim ushrtMinTemp, ushrtMaxTemp, ushrtAvgTemp As UShort

                    ' Shifting a UShort left by 8 keeps 16 bits, so the two bytes form one 0 to
                    ' 65535 word before the division.
                    ushrtMinTemp = fsStream.ReadByte
                    ushrtMinTemp <<= 8
                    ushrtMinTemp = ushrtMinTemp Or fsStream.ReadByte
                    OSAFileData.Min(i) = -(ushrtMinTemp / 100)


                    ushrtMaxTemp = fsStream.ReadByte
                    ushrtMaxTemp <<= 8
                    ushrtMaxTemp = ushrtMaxTemp Or fsStream.ReadByte
                    OSAFileData.Max(i) = -(ushrtMaxTemp / 100)


                    ushrtAvgTemp = fsStream.ReadByte
                    ushrtAvgTemp <<= 8
                    ushrtAvgTemp = ushrtAvgTemp Or fsStream.ReadByte
                    OSAFileData.Avg(i) = -(ushrtAvgTemp / 100)
                Next

                'string reader for the header strings, the fields are read in each time the string reader is used
                OSAFileData.HeaderData.ClearAll()
                ' Offset 1056 lies just past the binary body. A byte of 170 there marks a header
                ' block; otherwise the header stays cleared. On a file exactly 1056 bytes long,
                ' ReadByte returns -1 at end of stream, so no header is read.
                fsStream.Seek(1056, IO.SeekOrigin.Begin)
                If fsStream.ReadByte = 170 Then
                    fsStream.Close()
                    ' The binary stream is closed and the file is reopened as text. The base
                    ' stream is moved to 1057 before the first ReadLine, while the reader's buffer
                    ' is still empty, so reading starts right after the marker byte.
                    sReader = New IO.StreamReader(sPath)

                    sReader.BaseStream.Seek(1057, IO.SeekOrigin.Begin)

                    ' Fourteen lines are read in this fixed order, one per field. If the file ends
                    ' early, ReadLine returns Nothing and the remaining fields get Nothing.
                    OSAFileData.HeaderData.CableID = sReader.ReadLine
                    OSAFileData.HeaderData.CableType = sReader.ReadLine
                    OSAFileData.HeaderData.Company = sReader.ReadLine
                    OSAFileData.HeaderData.Customer = sReader.ReadLine
                    OSAFileData.HeaderData.Description = sReader.ReadLine
                    OSAFileData.HeaderData.FiberID = sReader.ReadLine
                    OSAFileData.HeaderData.FiberType = sReader.ReadLine
                    OSAFileData.HeaderData.LocationFrom = sReader.ReadLine
                    OSAFileData.HeaderData.LocationTo = sReader.ReadLine
                    OSAFileData.HeaderData.Model = sReader.ReadLine
                    OSAFileData.HeaderData.Notes = sReader.ReadLine
                    OSAFileData.HeaderData.OperatorName = sReader.ReadLine
                    OSAFileData.HeaderData.Serial = sReader.ReadLine
                    OSAFileData.HeaderData.TestDate = sReader.ReadLine
                    sReader.Close()
                Else
                    fsStream.Close()
                End If

                'setup points on osa graph
                OSA_Graph.GraphPane.CurveList.Clear()

                Dim Do_Bars As ZedGraph.HiLowBarItem
                Do_Bars = OSA_Graph.GraphPane.AddHiLowBar("Bars", OSAFileData.GraphDataX, OSAFileData.GraphDataY, OSAFileData.GraphDataZ, Color.Black)
                Do_Bars.Bar.Fill = New ZedGraph.Fill(Color.LightGray, Color.Black)

                ' X spans 0 to 88 around bars at positions 1 to 88. The Y window is -30 to 20 when
                ' the high-power flag is set and -50 to 0 otherwise.
                OSA_Graph.GraphPane.XAxis.Scale.Min = 0
                OSA_Graph.GraphPane.XAxis.Scale.Max = 88
                If OSAFileData.HighPowerFlag Then
                    OSA_Graph.GraphPane.YAxis.Scale.Min = -30
                    OSA_Graph.GraphPane.YAxis.Scale.Max = 20
                Else
                    OSA_Graph.GraphPane.YAxis.Scale.Min = -50
                    OSA_Graph.GraphPane.YAxis.Scale.Max = 0
                End If

                'set the max, min, begin, and end values in the toolstrip
                ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString
                ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString
                SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString
                SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString

                ' Autoscale and tilt run after the default axes are set. Autoscale therefore uses
                ' the Y minimum just chosen as its floor, and the tilt line is added after the
                ' fresh bar curve.
                If AutoSizeButton.Checked Then DoAutoScale()

                If PowerTilt.Checked Then CalcTiltLine()

                InitializeOSAGraph()
                ' The table, stats grid and labels are refreshed last, because each compares
                ' readings against the Y axis minimum in force at that moment.
                UpdateTable()
                PopulateExtendedStatsTable()
                UpdateLabels()
                UpdateOSAMiniTable()

                OSA_Graph.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the channel table in column pairs: each even column shows channel numbers and the odd
    ''' column to its right shows those channels' powers. Both formulas give the same channel for a
    ''' pair: column 2 row 3 shows 2*5+3+1 = 14, and column 3 row 3 gives Floor(1.5)*10+1+3 = 14.
    ''' </summary>
    Sub UpdateTable()
        Dim iVal As Integer
        Dim dVal As Double

        'initialize an edit procedure on the datagridview (table)
        Table.BeginEdit(True)

        For TableCol As Integer = 0 To Table.Columns.Count - 1
            For TableRow As Integer = 0 To Table.Rows.Count - 1
                If TableCol Mod 2 = 0 Then                                      'channel number column
                    iVal = CInt(TableCol * 5 + TableRow + 1)                          'calculate the channel number relevent to that cell
                    ' Cells whose channel number is past NumChannels are left as they were,
                    ' neither cleared nor recoloured.
                    If iVal <= OSAFileData.NumChannels Then           'check to see if its in bounds
                        If OSAFileData.ITUChannels = True Then          'check for ITU channels
                            Table.Rows(TableRow).Cells(TableCol).Value = FormatNumber(OSA_ArbitraryToITUChannelNum(iVal), 1, TriState.False, TriState.False, TriState.False)     'change text of cell
                        Else
                            Table.Rows(TableRow).Cells(TableCol).Value = iVal.ToString
                        End If
                        Table.Rows(TableRow).Cells(TableCol).Style.BackColor = Color.FromArgb(230, 230, 255)      'make the cell lavendar
                    End If
                Else 'value column
                    Try
                        iVal = CType(Floor(TableCol / 2) * 10 + 1 + TableRow, Integer)
                        ' Exit For leaves only this column's row loop; later columns are still
                        ' visited and stop at the same check.
                        If iVal > OSAFileData.NumChannels Then Exit For
                        dVal = OSAFileData.GraphDataY(iVal)

                        ' A reading at or below the Y axis minimum shows as blank, so a -99.99
                        ' slot never prints under the default floors. Any exception, such as an
                        ' index past the array, also blanks the cell.
                        If dVal > OSA_Graph.GraphPane.YAxis.Scale.Min Then
                            Table.Rows(TableRow).Cells(TableCol).Value = FormatNumber(dVal, 1, TriState.True, TriState.False, TriState.False)
                            Table.Rows(TableRow).Cells(TableCol).Style.ForeColor = Color.Black
                        Else
                            Table.Rows(TableRow).Cells(TableCol).Value = ""
                        End If
                    Catch
                        Table.Rows(TableRow).Cells(TableCol).Value = ""
                    End Try
                End If
            Next
        Next

        'end the edit procedure, and refresh the control
        Table.EndEdit()

        Table.Refresh()
    End Sub

    ''' <summary>
    ''' Scans slots 1 to 96 and counts only readings strictly above the Y axis minimum. It tracks
    ''' their count and sum, the first and last such channel, and the highest and lowest reading
    ''' with their channels. Because the comparisons are strict, ties keep the earlier channel.
    ''' </summary>
    Sub UpdateLabels()
        Dim chcount As Integer = 0              'local variables for cumulative navigation of the data
        ' lowestchan starts at NumChannels, so that value is reported if no reading passes the
        ' floor; in that case highestchan stays 0.
        Dim lowestchan As Integer = OSAFileData.NumChannels     'initialize the lowestchan to the highest possible number of channels
        Dim highestchan As Integer = 0
        Dim highest As Double = -100
        Dim highestindex As Integer = 0
        Dim lowest As Double = 100
        Dim lowestindex As Integer = 0
        Dim total As Double = 0

        For i As Integer = 1 To 88 + 8
            If OSAFileData.GraphDataY(i) <= OSA_Graph.GraphPane.YAxis.Scale.Min Then
            Else
                chcount += 1                        'increment the number of channels
                total += OSAFileData.GraphDataY(i)
                If i < lowestchan Then lowestchan = i 'get the lowest channel
                highestchan = i
                If OSAFileData.GraphDataY(i) > highest Then
                    highest = OSAFileData.GraphDataY(i)
                    highestindex = i
                End If
                If OSAFileData.GraphDataY(i) < lowest Then
                    lowest = OSAFileData.GraphDataY(i)
                    lowestindex = i
                End If
            End If
        Next

        '---OSA---
        FileNameText.Text = ""
        If OSAFileData.Timestamp = Date.Parse("1/1/1901") Then               'if the time is brand new day the time will be set to 1/1/1901
            FileDateText.Text = ""
        Else
            FileDateText.Text = OSAFileData.Timestamp.Date.ToShortDateString
        End If
        NumChannelsText.Text = chcount.ToString & " Ch's." & " (" & lowestchan.ToString & "-" & highestchan.ToString & ")"     'number of channels text
        ' A total power below -50 is shown as not available instead of as a number.
        If OSAFileData.TotalPower < -50 Then
            TotalPowerText.Text = "Total = N/A or LOW"
        Else
            TotalPowerText.Text = "Total = " & Format(OSAFileData.TotalPower, "0.00")
        End If

        ' With no reading above the floor, highest stays -100 and lowest stays 100. The average is
        ' then 0 / 0 in Double division, which formats as NaN.
        MaxChannelText.Text = "Max = " & highest.ToString("f2") & " (" & highestindex.ToString & ")"
        MinChannelText.Text = "Min = " & lowest.ToString("f2") & " (" & lowestindex.ToString & ")"
        RngText.Text = "Rng = " & (highest - lowest).ToString("f2")
        AvgText.Text = "Avg = " & (total / chcount).ToString("f2")
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with one row per channel from 1 to NumChannels. The columns are: 0
    ''' channel, 1 wavelength, 2 frequency, 3 min, 4 power, 5 max, 6 average. Power here comes from
    ''' Pow, whereas UpdateTable shows GraphDataY.
    ''' </summary>
    Sub PopulateExtendedStatsTable()
        StatsExpanded.Rows.Clear()
        Dim Value As Double

        For i As Integer = 1 To OSAFileData.NumChannels
            StatsExpanded.Rows.Add()
            Try
                StatsExpanded.Rows(i - 1).Cells(0).Value = CType(i, Object)
                ' ITU numbering replaces the plain number. If anything in this block throws,
                ' Continue For leaves the rest of that row's cells empty.
                If OSAFileData.ITUChannels = True Then StatsExpanded.Rows(i - 1).Cells(0).Value = FormatNumber(OSA_ArbitraryToITUChannelNum(i), 1, TriState.False, TriState.False, TriState.False)
            Catch ex As Exception
                Continue For
            End Try

            StatsExpanded.Rows(i - 1).Cells(1).Value = ""
            If OSAFileData.Frequency(i) > 0 Then
                If OSAFileData.NumChannels = 18 Then 'for numchannels = 18, get rid of a decimal
                    ' The wavelength is 299792.458 divided by the frequency: 193.10 gives 1552.52,
                    ' and with 18 channels it is rounded to a whole number, 1553. Frequencies of
                    ' zero or below, including the -99.99 fill, leave the cell blank.
                    StatsExpanded.Rows(i - 1).Cells(1).Value = (299792.458 / OSAFileData.Frequency(i)).ToString("f0")
                Else
                    StatsExpanded.Rows(i - 1).Cells(1).Value = (299792.458 / OSAFileData.Frequency(i)).ToString("f2")
                End If
            End If

            StatsExpanded.Rows(i - 1).Cells(2).Value = ""
            If OSAFileData.Frequency(i) > 0 Then StatsExpanded.Rows(i - 1).Cells(2).Value = OSAFileData.Frequency(i).ToString("f2")

            Value = OSAFileData.Pow(i)
            ' The test is strict less-than, so a power exactly equal to the Y minimum is shown
            ' here even though UpdateTable blanks it.
            If Value < OSA_Graph.GraphPane.YAxis.Scale.Min Then
                StatsExpanded.Rows(i - 1).Cells(4).Value = ""
            Else
                StatsExpanded.Rows(i - 1).Cells(4).Value = Value.ToString("f2")
                ' Power colours: below PassThresholdLow is red, above PassThresholdHigh is yellow,
                ' and anything else, including a value exactly on a threshold, is green.
                If Value < OSAFileData.PassThresholdLow Then
                    StatsExpanded.Rows(i - 1).Cells(4).Style.ForeColor = Color.Red
                ElseIf Value > OSAFileData.PassThresholdHigh Then
                    StatsExpanded.Rows(i - 1).Cells(4).Style.ForeColor = Color.Yellow
                Else
                    StatsExpanded.Rows(i - 1).Cells(4).Style.ForeColor = Color.Green
                End If
            End If

            Value = OSAFileData.Min(i)
            ' -99.99 and 99.99 count as no data and show blank, as do values below the Y minimum.
            ' Max and average below follow the same rule.
            If Value = -99.99 Or Value = 99.99 Then
                StatsExpanded.Rows(i - 1).Cells(3).Value = ""
            ElseIf Value < OSA_Graph.GraphPane.YAxis.Scale.Min Then
                StatsExpanded.Rows(i - 1).Cells(3).Value = ""
            Else
                StatsExpanded.Rows(i - 1).Cells(3).Value = Value.ToString("f2")
            End If

            Value = OSAFileData.Max(i)
            If Value = -99.99 Or Value = 99.99 Then
                StatsExpanded.Rows(i - 1).Cells(5).Value = ""
            ElseIf Value < OSA_Graph.GraphPane.YAxis.Scale.Min Then
                StatsExpanded.Rows(i - 1).Cells(5).Value = ""
            Else
                StatsExpanded.Rows(i - 1).Cells(5).Value = Value.ToString("f2")
            End If

            Value = OSAFileData.Avg(i)
            If Value = -99.99 Or Value = 99.99 Then
                StatsExpanded.Rows(i - 1).Cells(6).Value = ""
            ElseIf Value < OSA_Graph.GraphPane.YAxis.Scale.Min Then
                StatsExpanded.Rows(i - 1).Cells(6).Value = ""
            Else
                StatsExpanded.Rows(i - 1).Cells(6).Value = Value.ToString("f2")
            End If
        Next
        StatsExpanded.Enabled = True
    End Sub

    ''' <summary>
    ''' The grid is repopulated just before it is shown, so it reflects the current data and floor.
    ''' </summary>
    Sub StatsExpandButton_Click(sender As Object, e As EventArgs) Handles StatsExpandButton.Click
        OSA_Graph.Visible = False
        StatsExpandButton.Visible = False
        PopulateExtendedStatsTable()
        StatsExpanded.Visible = True
        StatsCollapseButton.Visible = True
    End Sub

    ''' <summary>
    ''' Collapse also sets Table and Stats visible, which expand never changes.
    ''' </summary>
    Sub StatsCollapseButton_Click(sender As Object, e As EventArgs) Handles StatsCollapseButton.Click
        StatsExpanded.Visible = False
        StatsCollapseButton.Visible = False
        OSA_Graph.Visible = True
        Table.Visible = True
        Stats.Visible = True
        StatsExpandButton.Visible = True
    End Sub

    ''' <summary>
    ''' Fits a least-squares line with ZedGraph's LinearRegression through every channel reading
    ''' above a fixed -50 (not the axis floor), then adds the result as the "Power Tilt" curve.
    ''' </summary>
    Sub CalcTiltLine()
        Dim PPL As New ZedGraph.PointPairList
        Dim PPLTilt As ZedGraph.PointPairList = New ZedGraph.PointPairList
        Dim FinalX As Double, FinalY As Double

        For i As Integer = 1 To OSAFileData.NumChannels
            If OSAFileData.GraphDataY(i) > -50 Then
                PPL.Add(CDbl(i), OSAFileData.GraphDataY(i))
            End If
        Next
        PPLTilt = PPL.LinearRegression(PPL, PPL.Count)
        ' The fitted list is extended by one point, placed one step past its last point, using the
        ' spacing between its first two points. Example: fitted points (1, -10) and (2, -10.5)
        ' give a step of 1 in x and -0.5 in y. This needs at least two fitted points.
        FinalY = PPLTilt(1).Y - PPLTilt(0).Y
        FinalX = PPLTilt(1).X - PPLTilt(0).X

        PPLTilt.Add(PPLTilt(PPLTilt.Count - 1).X + FinalX, PPLTilt(PPLTilt.Count - 1).Y + FinalY)
        OSA_Graph.GraphPane.AddCurve("Power Tilt", PPLTilt, Color.Black, ZedGraph.SymbolType.Default)
        OSA_Graph.Refresh()
    End Sub

    ''' <summary>
    ''' When AutoSizeButton is unchecked, X is reset to 0 through NumChannels + 1 and only the Y
    ''' maximum changes (20 with the high-power flag, else 0); the Y minimum is left alone. When it
    ''' is checked, X narrows to the channels above the floor and the Y top is rounded up. Both
    ''' paths copy the new limits back to the toolstrip boxes.
    ''' </summary>
    Sub DoAutoScale()
        Dim ybottom As Double = -99
        Dim ktop As Integer
        Dim k As Integer = OSAFileData.NumChannels      'initialize k for the lowest channel number and highest channel number

        If Not AutoSizeButton.Checked Then      'code for autosize not checked condition
            OSA_Graph.GraphPane.XAxis.Scale.Min = 0
            OSA_Graph.GraphPane.XAxis.Scale.Max = OSAFileData.NumChannels + 1

            'part of newer osa file format.
            'high power data has 20db added to it
            If OSAFileData.HighPowerFlag = True Then
                OSA_Graph.GraphPane.YAxis.Scale.Max = 20
            Else
                OSA_Graph.GraphPane.YAxis.Scale.Max = 0
            End If

            OSA_Graph.AxisChange()
            OSA_Graph.Refresh()

            'return the global values of the autoscale back to toolstrip textboxes
            ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString
            ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString
            SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString
            SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString
        Else
            For i As Integer = 1 To OSAFileData.NumChannels
                If OSAFileData.GraphDataY(i) > OSA_Graph.GraphPane.YAxis.Scale.Min Then
                    ' k takes the first channel above the floor and ktop the last. Example:
                    ' channels 3 to 40 above the floor give an X span of 2 to 41. If no channel
                    ' passes, k stays NumChannels and ktop stays 0.
                    If k = OSAFileData.NumChannels Then k = i
                    ktop = i
                End If
                ' Despite its name, ybottom ends up holding the highest reading over all channels,
                ' whether or not it passes the floor, starting from -99.
                If OSAFileData.GraphDataY(i) > ybottom Then ybottom = OSAFileData.GraphDataY(i)
            Next

            OSA_Graph.GraphPane.XAxis.Scale.Min = k - 1
            OSA_Graph.GraphPane.XAxis.Scale.Max = ktop + 1

            'ensures top in units of 5 for y-axis
            OSA_Graph.GraphPane.YAxis.Scale.Max = Ceiling((ybottom + 1) / 5) * 5

            ' The Y top set just above is highest + 1 raised to the next multiple of 5: a highest
            ' reading of -3.2 gives 0, and 4.5 gives 10.
            OSA_Graph.AxisChange()
            OSA_Graph.Refresh()

            'Return the global values of the autoscale back to toolstrip textboxes
            ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString
            ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString
            SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString
            SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString
        End If
    End Sub

    ''' <summary>
    ''' The button's Checked state decides which branch of DoAutoScale runs.
    ''' </summary>
    Sub AutoSizeButton_Click(sender As Object, e As EventArgs) Handles AutoSizeButton.Click
        DoAutoScale()
    End Sub

    Sub PowerTilt_Click(sender As Object, e As EventArgs) Handles PowerTilt.CheckStateChanged
        If PowerTilt.Checked Then               'code for "power tilt" checked
            CalcTiltLine()
        Else
            ' Unchecking removes the curve by the name CalcTiltLine gives it.
            OSA_Graph.GraphPane.CurveList.Remove(OSA_Graph.GraphPane.CurveList("Power Tilt"))
            OSA_Graph.Refresh()
        End If
    End Sub

    Sub Graph_Click(sender As Object, e As MouseEventArgs) Handles OSA_Graph.MouseClick
        Dim col As Integer = 0                              'initialize column 0
        Dim mp As Point
        mp = New Point                                      'create a graph point object
        ' Selects the table value cell of the bar nearest the click. Point index n maps to row (n
        ' - 1) Mod 10 and column Floor((n - 1) / 10) * 2 + 1, so point 15 selects row 4 of column
        ' 3. This matches UpdateTable's layout because bar i sits at array index i.
        Dim curve As ZedGraph.CurveItem = OSA_Graph.GraphPane.CurveList(0)

        mp = OSA_Graph.PointToClient(Cursor.Position)                 'the mouse in graph coordinates
        If Not OSA_Graph.GraphPane.FindNearestPoint(mp, curve, col) Then Exit Sub   'finds closest point on the graph to the mouse pointer

        ' Earlier selections are cleared so only the clicked channel's cell stays selected.
        For Each Cell As DataGridViewCell In Table.SelectedCells        'cycle through each cell in the table
            Cell.Selected = False                                       'deselect the cell
        Next 'Cell

        Table.Rows((col - 1) Mod 10).Cells(CType(Floor((col - 1) / 10), Integer) * 2 + 1).Selected = True       'the closest point is selected
        Table.Refresh()
        UpdateOSAMiniTable()                                            'Mono raises no SelectionChanged for Selected = True

    End Sub

    ''' <summary>
    ''' Parses the six toolstrip boxes in order, turning each valid one azure. The first box that
    ''' fails to parse turns red and ends the routine before any axis changes; boxes after it are
    ''' not parsed and keep their colours.
    ''' </summary>
    Sub SpanScaleOrThresholdChange()
        Dim Passmin As Double, Passmax As Double
        Dim Spanbegin As Double, Spanend As Double
        Dim Yrangebegin As Double, Yrangeend As Double

        Try
            Passmin = CDbl(PassMinTextBox.Text)
            PassMinTextBox.BackColor = Color.Azure
        Catch
            PassMinTextBox.BackColor = Color.Red
            Exit Sub
        End Try

        Try
            Passmax = CDbl(PassMaxTextBox.Text)
            PassMaxTextBox.BackColor = Color.Azure
        Catch
            PassMaxTextBox.BackColor = Color.Red
            Exit Sub
        End Try

        Try
            Spanbegin = CDbl(SpanBeginTextBox.Text)
            SpanBeginTextBox.BackColor = Color.Azure
        Catch
            SpanBeginTextBox.BackColor = Color.Red
            Exit Sub
        End Try

        Try
            Spanend = CDbl(SpanEndTextBox.Text)
            SpanEndTextBox.BackColor = Color.Azure
        Catch
            SpanEndTextBox.BackColor = Color.Red
            Exit Sub
        End Try

        Try
            Yrangebegin = CDbl(ScaleMinTextBox.Text)
            ScaleMinTextBox.BackColor = Color.Azure
        Catch
            ScaleMinTextBox.BackColor = Color.Red
            Exit Sub
        End Try

        Try
            Yrangeend = CDbl(ScaleMaxTextBox.Text)
            ScaleMaxTextBox.BackColor = Color.Azure
        Catch
            ScaleMaxTextBox.BackColor = Color.Red
            Exit Sub
        End Try

        OSA_Graph.GraphPane.YAxis.Scale.Min = Yrangebegin
        OSA_Graph.GraphPane.YAxis.Scale.Max = Yrangeend

        OSA_Graph.GraphPane.XAxis.Scale.Min = Spanbegin
        OSA_Graph.GraphPane.XAxis.Scale.Max = Spanend

        ' The larger threshold becomes the box's Y and Height is the positive difference: min -20
        ' and max -5 give Y -5 and height 15, and swapped entries give the same box.
        If Passmax > Passmin Then         'defines the Pass (green) Region
            PassArea.Location.Y = Passmax
            PassArea.Location.Height = Passmax - Passmin
        Else
            PassArea.Location.Y = Passmin
            PassArea.Location.Height = Passmin - Passmax
        End If
        ' X 0 with width 100 covers positions 0 to 100, whatever the current span.
        PassArea.Location.X = 0
        PassArea.Location.Width = 100

        ' The table is redrawn because its blanking depends on the Y minimum just set.
        UpdateTable()
        OSA_Graph.AxisChange()
        OSA_Graph.Refresh()
    End Sub

End Class
