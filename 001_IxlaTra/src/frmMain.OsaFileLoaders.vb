' Reads binary result files from an optical spectrum analyser into the shared OSAFileData record
' and then redraws the form's ZedGraph chart, tables and labels from that record. Each loader
' opens the file read-only, fills every per-channel array for slots 1 to 88, and writes defaults
' where the file holds no value. It then decodes big-endian fields at fixed byte offsets and
' optionally reads a text header block. The graph and the form's views are rebuilt only after
' OSAFileData is fully populated, because they read from it rather than from the file.
Imports ZedGraph

Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the eight-channel layout. The timestamp, total power, eight channel powers and eight
    ''' min/max/avg triples sit back to back from 0x0C, and an optional text header follows a marker
    ''' at 0x420.
    ''' </summary>
    Public Sub Load7800OSAFile(ByVal FilePath As String)
        Dim i As Integer
        Dim Fiji As Integer

        Dim TestYear As Integer
        Dim TestMonth As Integer
        Dim TestDay As Integer
        Dim TestHour As Integer
        Dim TestMin As Integer
        Dim OSAFileStream As IO.FileStream
        Dim StreamReader As System.IO.StreamReader

        ' If the open fails, the method returns before touching OSAFileData, so the previously
        ' loaded data and graph stay as they were.
        Try
            OSAFileStream = IO.File.Open(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Catch ex As Exception
            MessageBox.Show("The file could not be opened, system message follows:" & vbCrLf & ex.Message,
                                                             "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        'assign some default values in case they aren't set in the file
        OSAFileData.NumChannels = 8

        ' The arrays are used from index 1. X is the channel number and Z is the bar base, so
        ' every bar is drawn from -99.99 up to its power value.
        For i = 1 To 88
            OSAFileData.GraphDataZ(i) = -99.99
            OSAFileData.GraphDataX(i) = i
        Next i

        ' Five 16-bit big-endian fields follow each other: month at 0x0C, day at 0x0E, year at
        ' 0x10, hour at 0x12 and minute at 0x14. Each value is the first byte shifted left 8, ORed
        ' with the second. For example, bytes 00 0C give 12.
        OSAFileStream.Seek(&HC, IO.SeekOrigin.Begin)
        TestMonth = OSAFileStream.ReadByte
        TestMonth = TestMonth << 8 Or OSAFileStream.ReadByte
        TestDay = OSAFileStream.ReadByte
        TestDay = TestDay << 8 Or OSAFileStream.ReadByte
        TestYear = OSAFileStream.ReadByte
        TestYear = TestYear << 8 Or OSAFileStream.ReadByte

        ' this formula should give us the right # for years from 2000 to 2099
        TestYear += 2000
        TestHour = OSAFileStream.ReadByte
        TestHour = TestHour << 8 Or OSAFileStream.ReadByte
        TestMin = OSAFileStream.ReadByte
        TestMin = TestMin << 8 Or OSAFileStream.ReadByte

        ' If the fields form an impossible date or time, such as month 0 or minute 75, the
        ' DateTime constructor throws and the load continues with the computer's current time.
        Try
            OSAFileData.Timestamp = New DateTime(TestYear, TestMonth, TestDay, TestHour, TestMin, 0)
        Catch
            OSAFileData.Timestamp = Now()
        End Try

        ' Total power is four big-endian bytes at 0x16 to 0x19, in hundredths. Because the Integer
        ' shifts drop the high bits, a first byte of 0x80 or more makes the value negative. For
        ' example, 00 00 03 E8 gives 1000, or 10.00, and FF FF FC 18 gives -1000, or -10.00.
        OSAFileStream.Seek(&H16, IO.SeekOrigin.Begin)
        Fiji = OSAFileStream.ReadByte

        Fiji = Fiji << 8 Or OSAFileStream.ReadByte
        Fiji = Fiji << 8 Or OSAFileStream.ReadByte
        Fiji = Fiji << 8
        Fiji = Fiji Or OSAFileStream.ReadByte
        OSAFileData.TotalPower = Fiji / 100

        ' Channel powers start right after total power, four bytes each in the same signed
        ' hundredths form. Eight channels end at 0x39. Slots 9 to 88 read no bytes, so the stream
        ' position stays correct.
        OSAFileStream.Seek(&H1A, IO.SeekOrigin.Begin)
        For i = 1 To 88
            If i > 8 Then
                ' if there are more thne 8 channels, just set them to -99.99
                OSAFileData.GraphDataY(i) = -99.99
            Else
                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.GraphDataY(i) = Fiji / 100
            End If
        Next i

        ' Channel frequencies are not read from the file. They come from this fixed table, and
        ' zero marks every unused slot.
        OSAFileData.Frequency(1) = 203
        OSAFileData.Frequency(2) = 201
        OSAFileData.Frequency(3) = 198
        OSAFileData.Frequency(4) = 196
        OSAFileData.Frequency(5) = 193
        OSAFileData.Frequency(6) = 191
        OSAFileData.Frequency(7) = 188
        OSAFileData.Frequency(8) = 186
        For i = 9 To 88
            OSAFileData.Frequency(i) = 0
        Next i

        ' Each channel has twelve bytes here: min, max and avg, each a four-byte signed value in
        ' hundredths. Eight channels cover 0x3C to 0x9B.
        OSAFileStream.Seek(&H3C, IO.SeekOrigin.Begin)
        For i = 1 To 88
            If i > 8 Then
                OSAFileData.Min(i) = -99.99
                OSAFileData.Max(i) = -99.99
                OSAFileData.Avg(i) = -99.99
            Else
                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.Min(i) = Fiji / 100

                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.Max(i) = Fiji / 100

                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.Avg(i) = Fiji / 100
            End If
        Next i

        'Load file header data if exists.  We don't do this by BinaryReader because
        ' the file would be too large and unwieldly.  instead, we use a streamreader,
        ' but that requires personal attention from the programmer for skipping to
        ' correct locations and eliminating bytes at the end of each string 
        OSAFileData.HeaderData.ClearAll()

        ' The header is read only when the byte at 0x420 equals 170, which is 0xAA. Otherwise the
        ' header fields stay as ClearAll left them.
        OSAFileStream.Seek(&H420, IO.SeekOrigin.Begin)
        If OSAFileStream.ReadByte = 170 Then
            ' if the byte at this location is 0xAA, there is more file header data
            OSAFileStream.Close()
            ' The binary stream is closed first, then the file is reopened as text. The base
            ' stream can be positioned at 0x421 because the reader has not buffered anything
            ' before its first ReadLine. Fourteen lines are consumed in this exact order, so
            ' changing the order shifts every field. A line past the end of the file comes back as
            ' Nothing.
            StreamReader = New System.IO.StreamReader(FilePath)
            StreamReader.BaseStream.Seek(&H421, IO.SeekOrigin.Begin)
            OSAFileData.HeaderData.CableID = StreamReader.ReadLine()
            OSAFileData.HeaderData.CableType = StreamReader.ReadLine()
            OSAFileData.HeaderData.Company = StreamReader.ReadLine()
            OSAFileData.HeaderData.Customer = StreamReader.ReadLine()
            OSAFileData.HeaderData.Description = StreamReader.ReadLine()
            OSAFileData.HeaderData.FiberID = StreamReader.ReadLine()
            OSAFileData.HeaderData.FiberType = StreamReader.ReadLine()
            OSAFileData.HeaderData.LocationFrom = StreamReader.ReadLine()
            OSAFileData.HeaderData.LocationTo = StreamReader.ReadLine()
            OSAFileData.HeaderData.Model = StreamReader.ReadLine()
            OSAFileData.HeaderData.Notes = StreamReader.ReadLine()
            OSAFileData.HeaderData.OperatorName = StreamReader.ReadLine()
            OSAFileData.HeaderData.Serial = StreamReader.ReadLine()
            OSAFileData.HeaderData.TestDate = StreamReader.ReadLine()
            StreamReader.Close()
        Else
            OSAFileStream.Close()
        End If

        ' The chart is rebuilt from scratch, and a single high-low bar curve spans from GraphDataZ
        ' up to GraphDataY for each X.
        InitializeOSAGraph()
        OSA_Graph.GraphPane.CurveList.Clear()
        Dim myHiLowBarItem As HiLowBarItem
        myHiLowBarItem = OSA_Graph.GraphPane.AddHiLowBar("Bars", OSAFileData.GraphDataX, OSAFileData.GraphDataY, OSAFileData.GraphDataZ, Color.Black)
        myHiLowBarItem.Bar.Fill = New ZedGraph.Fill(Color.LightGray, Color.Black)
        ' An X range of 0 to 9 leaves one unit of margin around channels 1 to 8. The four text
        ' boxes are then filled from the axis scales, so they match whatever range was just set.
        OSA_Graph.GraphPane.XAxis.Scale.Min = 0
        OSA_Graph.GraphPane.XAxis.Scale.Max = 9
        OSA_Graph.GraphPane.YAxis.Scale.Min = -50
        OSA_Graph.GraphPane.YAxis.Scale.Max = 10
        ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString
        ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString
        SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString
        SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString

        ' Auto-scaling and the tilt line run only when their toggles are checked. Auto-scaling
        ' runs first. The tables, labels and redraw then all read the freshly loaded OSAFileData.
        If AutoSizeButton.Checked = True Then
            DoAutoScale()
        End If

        If PowerTilt.Checked = True Then
            CalcTiltLine()
        End If

        UpdateTable()
        PopulateExtendedStatsTable()
        UpdateLabels()
        UpdateOSAMiniTable()
        OSA_Graph.Refresh()
    End Sub

    ''' <summary>
    ''' Loads a CWDM layout that stores no date, no min/max/avg and no text header. It holds eight
    ''' 16-bit channel powers and an optional total power guarded by a marker byte.
    ''' </summary>
    Public Sub Load8100CWDMFile(ByVal FilePath As String)

        Dim i As Integer
        ' Short is used so that the two-byte fields come out as signed 16-bit values.
        Dim Fiji As Short
        Dim I1 As Byte
        Dim OSAFileStream As IO.FileStream
        Try
            OSAFileStream = IO.File.Open(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Catch ex As Exception
            MessageBox.Show("The file could not be opened, system message follows:" & vbCrLf & ex.Message,
                                                           "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        'assign default values in cases they aren't set in the file
        OSAFileData.NumChannels = 8

        For i = 1 To 88
            OSAFileData.GraphDataZ(i) = -99.99
            OSAFileData.GraphDataX(i) = i
        Next i

        ' only getting time on computer...
        OSAFileData.Timestamp = Now()

        ' skip to the last power byte
        OSAFileStream.Seek(&HF0, IO.SeekOrigin.Begin)
        ' Total power exists only when the byte at 0xF0 is 0xAA. It is then read from 0xF1 to
        ' 0xF2. Without the marker, -99.99 is used.
        I1 = OSAFileStream.ReadByte
        If I1 = &HAA Then
            ' the total power ranges from -100 to +23.0, so it's going to take 16 bits here
            OSAFileStream.Seek(&HF1, IO.SeekOrigin.Begin)
            Fiji = OSAFileStream.ReadByte
            ' The Short shift keeps the sign. For example, bytes FF 9C give 255 shifted to FF00,
            ' which is -256 as a Short. ORed with 0x9C that becomes -100, so the power is -1.00.
            Fiji = Fiji << 8 Or OSAFileStream.ReadByte
            OSAFileData.TotalPower = Fiji / 100
        Else
            OSAFileData.TotalPower = -99.99
        End If

        ' skip to the first power byte
        OSAFileStream.Seek(&H31, IO.SeekOrigin.Begin)
        ' Channel powers are two bytes each starting at 0x31, so the eight channels cover 0x31 to
        ' 0x40.
        For i = 1 To 88
            If i > 8 Then
                ' if there are more thne 8 channels, just set them to -99.99
                OSAFileData.GraphDataY(i) = -99.99
            Else
                ' the power for these wavelengths go from 23dBm to -100dBm
                ' this time, we have to go down to signed 16's because of this.
                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.GraphDataY(i) = Fiji / 100
            End If
        Next i

        ' assign wavelengths
        OSAFileData.Frequency(1) = 203.802
        OSAFileData.Frequency(2) = 201.068
        OSAFileData.Frequency(3) = 198.406
        OSAFileData.Frequency(4) = 195.815
        OSAFileData.Frequency(5) = 193.29
        OSAFileData.Frequency(6) = 190.829
        OSAFileData.Frequency(7) = 188.43
        OSAFileData.Frequency(8) = 186.091

        ' make sure we don't use extinct channels...
        For i = 9 To 88
            OSAFileData.Frequency(i) = 0
        Next i

        ' min / max / avg can start where it is for now..
        OSAFileStream.Seek(&H66, IO.SeekOrigin.Begin)
        ' This format supplies no statistics, so every slot, including channels 1 to 8, gets
        ' -99.99. Nothing is read from the stream.
        For i = 1 To 88
            OSAFileData.Min(i) = -99.99
            OSAFileData.Max(i) = -99.99
            OSAFileData.Avg(i) = -99.99
        Next i

        ' No header block exists in this format, so the header fields are only cleared. The stream
        ' is closed before the chart is rebuilt.
        OSAFileData.HeaderData.ClearAll()
        OSAFileStream.Close()

        InitializeOSAGraph()
        OSA_Graph.GraphPane.CurveList.Clear()
        Dim myHiLowBarItem As HiLowBarItem
        myHiLowBarItem = OSA_Graph.GraphPane.AddHiLowBar("Bars", OSAFileData.GraphDataX, OSAFileData.GraphDataY, OSAFileData.GraphDataZ, Color.Black)
        myHiLowBarItem.Bar.Fill = New ZedGraph.Fill(Color.LightGray, Color.Black)
        OSA_Graph.GraphPane.XAxis.Scale.Min = 0
        OSA_Graph.GraphPane.XAxis.Scale.Max = 9
        OSA_Graph.GraphPane.YAxis.Scale.Min = -50
        OSA_Graph.GraphPane.YAxis.Scale.Max = 10
        ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString
        ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString
        SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString
        SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString

        If AutoSizeButton.Checked = True Then
            DoAutoScale()
        End If

        If PowerTilt.Checked = True Then
            CalcTiltLine()
        End If

        UpdateTable()
        PopulateExtendedStatsTable()
        UpdateLabels()
        UpdateOSAMiniTable()
        OSA_Graph.Refresh()
    End Sub

    ''' <summary>
    ''' Same byte layout as Load7800OSAFile, but with eighteen channels. Powers run from 0x1A and
    ''' statistics from 0x66, and the header is again marked at 0x420.
    ''' </summary>
    Public Sub LoadCWDMFile(ByVal FilePath As String)
        Dim i As Integer
        Dim Fiji As Integer
        Dim TestYear As Integer
        Dim TestMonth As Integer
        Dim TestDay As Integer
        Dim TestHour As Integer
        Dim TestMin As Integer
        Dim OSAFileStream As IO.FileStream
        Dim StreamReader As System.IO.StreamReader

        Try
            OSAFileStream = IO.File.Open(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Catch ex As Exception
            MessageBox.Show("The file could not be opened, system message follows:" & vbCrLf & ex.Message,
                                                             "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        'assign some default values in case they aren't set in the file
        OSAFileData.NumChannels = 18

        For i = 1 To 88
            OSAFileData.GraphDataZ(i) = -99.99
            OSAFileData.GraphDataX(i) = i
        Next i

        ' The timestamp uses the same five 16-bit fields from 0x0C, and impossible values again
        ' fall back to the current time.
        OSAFileStream.Seek(&HC, IO.SeekOrigin.Begin)
        TestMonth = OSAFileStream.ReadByte
        TestMonth = TestMonth << 8 Or OSAFileStream.ReadByte
        TestDay = OSAFileStream.ReadByte
        TestDay = TestDay << 8 Or OSAFileStream.ReadByte
        TestYear = OSAFileStream.ReadByte
        TestYear = TestYear << 8 Or OSAFileStream.ReadByte

        ' this formula should give us the right # for years from 2000 to 2099
        TestYear += 2000
        TestHour = OSAFileStream.ReadByte
        TestHour = TestHour << 8 Or OSAFileStream.ReadByte
        TestMin = OSAFileStream.ReadByte
        TestMin = TestMin << 8 Or OSAFileStream.ReadByte

        Try
            OSAFileData.Timestamp = New DateTime(TestYear, TestMonth, TestDay, TestHour, TestMin, 0)
        Catch
            OSAFileData.Timestamp = Now()
        End Try

        OSAFileStream.Seek(&H16, IO.SeekOrigin.Begin)
        Fiji = OSAFileStream.ReadByte

        Fiji = Fiji << 8 Or OSAFileStream.ReadByte
        Fiji = Fiji << 8 Or OSAFileStream.ReadByte
        Fiji = Fiji << 8
        Fiji = Fiji Or OSAFileStream.ReadByte
        OSAFileData.TotalPower = Fiji / 100

        ' Eighteen four-byte powers occupy 0x1A to 0x61. That leaves a gap of four bytes before
        ' the statistics at 0x66.
        OSAFileStream.Seek(&H1A, IO.SeekOrigin.Begin)
        For i = 1 To 88
            If i > 18 Then
                ' if there are more thne 18 channels, just set them to -99.99
                OSAFileData.GraphDataY(i) = -99.99
            Else
                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.GraphDataY(i) = Fiji / 100
            End If
        Next i

        ' Eighteen fixed, descending frequencies for channels 1 to 18. Slots 19 to 88 are set to
        ' zero.
        OSAFileData.Frequency(1) = 236.057
        OSAFileData.Frequency(2) = 232.397
        OSAFileData.Frequency(3) = 228.849
        OSAFileData.Frequency(4) = 225.407
        OSAFileData.Frequency(5) = 222.068
        OSAFileData.Frequency(6) = 218.826
        OSAFileData.Frequency(7) = 215.678
        OSAFileData.Frequency(8) = 212.618
        OSAFileData.Frequency(9) = 209.645
        OSAFileData.Frequency(10) = 206.753
        OSAFileData.Frequency(11) = 203.94
        OSAFileData.Frequency(12) = 201.202
        OSAFileData.Frequency(13) = 198.538
        OSAFileData.Frequency(14) = 195.942
        OSAFileData.Frequency(15) = 193.414
        OSAFileData.Frequency(16) = 190.95
        OSAFileData.Frequency(17) = 188.548
        OSAFileData.Frequency(18) = 186.206
        For i = 19 To 88
            OSAFileData.Frequency(i) = 0
        Next i

        'use the absolute peak power to scale the graph surrounding the data.
        OSAFileStream.Seek(&H66, IO.SeekOrigin.Begin)
        ' Triples are read for channels 1 to 18, and every later slot gets
        ' -99.99.
        For i = 1 To 88
            If i > 18 Then
                OSAFileData.Min(i) = -99.99
                OSAFileData.Max(i) = -99.99
                OSAFileData.Avg(i) = -99.99
            Else
                ' Eighteen twelve-byte triples cover 0x66 to 0x13D, each value a signed four-byte
                ' count of hundredths.
                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.Min(i) = Fiji / 100

                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.Max(i) = Fiji / 100

                Fiji = OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                Fiji = Fiji << 8 Or OSAFileStream.ReadByte
                OSAFileData.Avg(i) = Fiji / 100
            End If
        Next i

        'Load file header data if exists.  We don't do this by BinaryReader because
        ' the file would be too large and unwieldly.  instead, we use a streamreader,
        ' but that requires personal attention from the programmer for skipping to
        ' correct locations and eliminating bytes at the end of each string 
        OSAFileData.HeaderData.ClearAll()

        ' The header marker and fourteen-line layout are identical to the eight-channel loader.
        OSAFileStream.Seek(&H420, IO.SeekOrigin.Begin)
        If OSAFileStream.ReadByte = 170 Then
            ' if the byte at this location is 0xAA, there is more file header data
            OSAFileStream.Close()
            StreamReader = New System.IO.StreamReader(FilePath)
            StreamReader.BaseStream.Seek(&H421, IO.SeekOrigin.Begin)
            OSAFileData.HeaderData.CableID = StreamReader.ReadLine()
            OSAFileData.HeaderData.CableType = StreamReader.ReadLine()
            OSAFileData.HeaderData.Company = StreamReader.ReadLine()
            OSAFileData.HeaderData.Customer = StreamReader.ReadLine()
            OSAFileData.HeaderData.Description = StreamReader.ReadLine()
            OSAFileData.HeaderData.FiberID = StreamReader.ReadLine()
            OSAFileData.HeaderData.FiberType = StreamReader.ReadLine()
            OSAFileData.HeaderData.LocationFrom = StreamReader.ReadLine()
            OSAFileData.HeaderData.LocationTo = StreamReader.ReadLine()
            OSAFileData.HeaderData.Model = StreamReader.ReadLine()
            OSAFileData.HeaderData.Notes = StreamReader.ReadLine()
            OSAFileData.HeaderData.OperatorName = StreamReader.ReadLine()
            OSAFileData.HeaderData.Serial = StreamReader.ReadLine()
            OSAFileData.HeaderData.TestDate = StreamReader.ReadLine()
            StreamReader.Close()
        Else
            OSAFileStream.Close()
        End If

        InitializeOSAGraph()
        OSA_Graph.GraphPane.CurveList.Clear()
        Dim myHiLowBarItem As HiLowBarItem
        myHiLowBarItem = OSA_Graph.GraphPane.AddHiLowBar("Bars", OSAFileData.GraphDataX, OSAFileData.GraphDataY, OSAFileData.GraphDataZ, Color.Black)
        myHiLowBarItem.Bar.Fill = New ZedGraph.Fill(Color.LightGray, Color.Black)
        ' The X range of 0 to 18 leaves margin only before channel 1, because channel 18 sits on
        ' the right edge.
        OSA_Graph.GraphPane.XAxis.Scale.Min = 0
        OSA_Graph.GraphPane.XAxis.Scale.Max = 18
        OSA_Graph.GraphPane.YAxis.Scale.Min = -50
        OSA_Graph.GraphPane.YAxis.Scale.Max = 10
        ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString
        ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString
        SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString
        SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString

        If AutoSizeButton.Checked = True Then
            DoAutoScale()
        End If

        If PowerTilt.Checked = True Then
            CalcTiltLine()
        End If

        UpdateTable()
        PopulateExtendedStatsTable()
        UpdateLabels()
        UpdateOSAMiniTable()
        OSA_Graph.Refresh()
    End Sub

    ''' <summary>
    ''' Handles a tree selection by loading the file through Load8100OSAFile_Newer and then
    ''' rebuilding the chart. It scales the Y axis for the high-power flag and uses NumChannels
    ''' instead of a fixed channel count.
    ''' </summary>
    Public Sub OSA_TreeViewAfterSelect_New(ByVal FullPath As String)
        Dim i As Integer

        ' Selecting a folder or a path that no longer exists does nothing, so OSAFileData and the
        ' chart keep their previous contents.
        If IO.Directory.Exists(FullPath) = True Then Exit Sub
        If IO.File.Exists(FullPath) = False Then Exit Sub

        OSAFileData.FilePath = FullPath
        ' The path is stored before loading. Everything after this line reads the values the
        ' loader left in OSAFileData.
        Load8100OSAFile_Newer(FullPath)

        ' When the high-power flag is set, 20 is added to each channel power up to NumChannels and
        ' to the total power. For example, -12.50 becomes 7.50. This is why the Y range below
        ' shifts upward.
        If OSAFileData.HighPowerFlag = True Then
            For i = 1 To OSAFileData.NumChannels
                OSAFileData.GraphDataY(i) += 20
            Next
            OSAFileData.TotalPower += 20
        End If
        ' Old curves are removed so that repeated selections do not stack bar sets on the chart.
        OSA_Graph.GraphPane.CurveList.Clear()

        ' Clear up the graph
        Dim myHiLowBarItem As HiLowBarItem
        myHiLowBarItem = OSA_Graph.GraphPane.AddHiLowBar("Bars", OSAFileData.GraphDataX,
                                                         OSAFileData.GraphDataY, OSAFileData.GraphDataZ, Color.Black)
        myHiLowBarItem.Bar.Fill = New ZedGraph.Fill(Color.LightGray, Color.Black)
        OSA_Graph.GraphPane.XAxis.Scale.Min = 0
        ' The X range grows with the channel count. For example, 8 channels give 0 to 9, one unit
        ' of margin on each side.
        OSA_Graph.GraphPane.XAxis.Scale.Max = OSAFileData.NumChannels + 1
        ' Here InitializeOSAGraph runs after the bar curve and X range are set, whereas the file
        ' loaders call it before clearing the curves.
        InitializeOSAGraph()
        ' High-power data is shown from -30 to 20, and other data from -50 to 0. The text boxes
        ' below copy whichever range was chosen.
        If OSAFileData.HighPowerFlag Then
            OSA_Graph.GraphPane.YAxis.Scale.Min = -30
            OSA_Graph.GraphPane.YAxis.Scale.Max = 20
        Else
            OSA_Graph.GraphPane.YAxis.Scale.Min = -50
            OSA_Graph.GraphPane.YAxis.Scale.Max = 0
        End If
        ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString
        ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString
        SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString
        SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString

        If AutoSizeButton.Checked = True Then
            DoAutoScale()
        End If

        If PowerTilt.Checked = True Then
            CalcTiltLine()
        End If

        UpdateTable()
        PopulateExtendedStatsTable()

        UpdateLabels()
        UpdateOSAMiniTable()
        OSA_Graph.Refresh()
        ' The views are refreshed first, and the application is resized as the very last step.
        ResizeApplication()
    End Sub

End Class
