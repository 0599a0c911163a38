' Reads binary channel-power files into the shared OSAFileData arrays and shows them as a bar
' chart with two statistics grids and a channel picker grid. Load8100OSAFile reads a 32-bit value
' at offset &HD and hands the file to OSA_TreeViewAfterSelect_New when it exceeds 1010100.
' Otherwise it reads 88 channels of signed big-endian 16-bit values in hundredths, plots them,
' then calls InitializeOSAGraph and restores the axis ranges it needs. InitializeOSAGraph sizes
' everything from OSAFileData.NumChannels, so that count must be set before it runs. Selecting a
' cell in Table calls UpdateOSAMiniTable, which turns the cell into a channel number and fills the
' Stats grid.
Imports System.Drawing.Printing
Imports System.Runtime.Remoting
Imports MyToolbox
Imports System.Math
Imports ZedGraph

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "OSA / 8100 Class Graph"
    ''' <summary>
    ''' Rebuilds every grid, graph object and axis from scratch on each call, so calling it again
    ''' after the toolbar boxes or axes were changed resets them.
    ''' </summary>
    Sub InitializeOSAGraph()
        'Set locations and sizes of various UI elements
        StatsCollapseButton.Location = New Point(990, StatsCollapseButton.Location.Y)

        'Initialize Extended Stats Table
        StatsExpanded.Columns.Clear()
        StatsExpanded.Columns.Add("Ch", "Ch")
        StatsExpanded.Columns.Add("Wavelength", "Wavelength")
        StatsExpanded.Columns.Add("Frequency", "Frequency")
        StatsExpanded.Columns.Add("Min Power", "Min Pow")
        StatsExpanded.Columns.Add("Power", "Power")
        StatsExpanded.Columns.Add("Max Power", "Max Pow")
        StatsExpanded.Columns.Add("Avg Power", "Average")
        StatsExpanded.Columns("Ch").DefaultCellStyle.BackColor = Color.FromArgb(224, 223, 227)
        StatsExpanded.Rows.Clear()
        ' One extended-stats row per channel, with row index x holding channel x + 1.
        For x = 0 To OSAFileData.NumChannels - 1
            StatsExpanded.Rows.Add()
            StatsExpanded.Rows(x).Height = 14
            ' Shades rows 1, 3, 5 and so on, which are every second channel, in cells 1 to 6 only,
            ' since column 0 keeps the grey set for the whole "Ch" column.
            If x Mod 2 <> 0 Then
                StatsExpanded.Rows(x).Cells(1).Style.BackColor = Color.FromArgb(255, 230, 230, 255)
                StatsExpanded.Rows(x).Cells(2).Style.BackColor = Color.FromArgb(255, 230, 230, 255)
                StatsExpanded.Rows(x).Cells(3).Style.BackColor = Color.FromArgb(255, 230, 230, 255)
                StatsExpanded.Rows(x).Cells(4).Style.BackColor = Color.FromArgb(255, 230, 230, 255)
                StatsExpanded.Rows(x).Cells(5).Style.BackColor = Color.FromArgb(255, 230, 230, 255)
                StatsExpanded.Rows(x).Cells(6).Style.BackColor = Color.FromArgb(255, 230, 230, 255)
            End If
        Next x

        'Clear Header Information
        OSAFileData.HeaderData = New HeaderClass
        OSAFileData.HeaderData.ClearAll()
        'Reset trace scale controls to default values
        ScaleMinTextBox.Text = "-50"
        ScaleMaxTextBox.Text = "0"
        PassMinTextBox.Text = "-25"
        PassMaxTextBox.Text = "-10"
        SpanBeginTextBox.Text = "0"
        ' With 88 channels the span ends at 89, leaving one empty slot on each side of bars drawn
        ' at X = 1 to 88, the same as the X axis maximum set below.
        SpanEndTextBox.Text = (OSAFileData.NumChannels + 1).ToString()
        Stats.MultiSelect = False

        ' Cleared first, as this runs for every file shown. Mono draws no cell text in rows under
        ' 19 pixels, so the rows are that high.
        Stats.Columns.Clear()
        Stats.Columns.Add("", "")
        Stats.Columns.Add("", "")
        Stats.Columns(0).Width = Stats.Width / 2
        Stats.Columns(1).Width = Stats.Width / 2
        ' Eight rows: rows 0 to 2 and 4 to 7 get labels here and their values from
        ' UpdateOSAMiniTable in column 1, and row 3 stays blank as a spacer.
        For x = 0 To 7
            Stats.Rows.Add()
            Stats.Rows(x).Height = 19
        Next
        Stats.Rows(0).Cells(0).Value = "Channel"
        Stats.Rows(1).Cells(0).Value = "Freq."
        Stats.Rows(2).Cells(0).Value = "WL"
        Stats.Rows(4).Cells(0).Value = "Max Pow"
        Stats.Rows(5).Cells(0).Value = "Pow"
        Stats.Rows(6).Cells(0).Value = "Min Pow"
        Stats.Rows(7).Cells(0).Value = "Avg Pow"
        Stats.Rows(0).Cells(0).Selected = False
        Stats.ClearSelection()


        'Create and Add Pass Region
        PassArea.Location.X1 = 0
        PassArea.Location.Width = 100
        PassArea.Location.Y = -10
        PassArea.Location.Height = 15

        ' Drawn behind the chart border and clipped to the chart rectangle, so a band wider than
        ' the X range does not spill past the axes.
        PassArea.ZOrder = ZOrder.C_BehindChartBorder


        PassArea.IsClippedToChartRect = True
        PassArea.Tag = "Pass"

        ' The graph's objects are this pass band and the labels below, added anew for each file.
        OSA_Graph.GraphPane.GraphObjList.Clear()
        OSA_Graph.GraphPane.GraphObjList.Add(PassArea)

        'Add Floating Text Labels to Graph
        FileNameText.Tag = "Filename"
        FileDateText.Tag = "FileDate"
        NumChannelsText.Tag = "NumChannels"
        TotalPowerText.Tag = "TotalPower"
        MaxChannelText.Tag = "MaxChannel"
        MinChannelText.Tag = "MinChannel"
        RngText.Tag = "Range"
        AvgText.Tag = "Average"


        ' PaneFraction makes X and Y fractions of the whole pane (0 to 1 from the top left). This
        ' gives two label rows at 0.04 and 0.085 and four columns at 0.05, 0.22, 0.5 and 0.77, all
        ' inside the top margin of 50 set below.
        FileNameText.Location.CoordinateFrame = CoordType.PaneFraction
        FileDateText.Location.CoordinateFrame = CoordType.PaneFraction
        NumChannelsText.Location.CoordinateFrame = CoordType.PaneFraction
        TotalPowerText.Location.CoordinateFrame = CoordType.PaneFraction
        MaxChannelText.Location.CoordinateFrame = CoordType.PaneFraction
        MinChannelText.Location.CoordinateFrame = CoordType.PaneFraction
        RngText.Location.CoordinateFrame = CoordType.PaneFraction
        AvgText.Location.CoordinateFrame = CoordType.PaneFraction

        FileNameText.Location.X = 0.05
        FileDateText.Location.X = 0.05
        NumChannelsText.Location.X = 0.22
        TotalPowerText.Location.X = 0.22
        MaxChannelText.Location.X = 0.5
        MinChannelText.Location.X = 0.5
        RngText.Location.X = 0.77
        AvgText.Location.X = 0.77

        FileNameText.Location.Y = 0.04
        FileDateText.Location.Y = 0.085
        NumChannelsText.Location.Y = 0.04
        TotalPowerText.Location.Y = 0.085
        MaxChannelText.Location.Y = 0.085
        MinChannelText.Location.Y = 0.04
        RngText.Location.Y = 0.085
        AvgText.Location.Y = 0.04

        FileNameText.Location.AlignH = AlignH.Left
        FileDateText.Location.AlignH = AlignH.Left
        NumChannelsText.Location.AlignH = AlignH.Left
        TotalPowerText.Location.AlignH = AlignH.Left
        MaxChannelText.Location.AlignH = AlignH.Left
        MinChannelText.Location.AlignH = AlignH.Left
        RngText.Location.AlignH = AlignH.Left
        AvgText.Location.AlignH = AlignH.Left

        FileNameText.FontSpec.Border.IsVisible = False
        FileDateText.FontSpec.Border.IsVisible = False
        NumChannelsText.FontSpec.Border.IsVisible = False
        TotalPowerText.FontSpec.Border.IsVisible = False
        MaxChannelText.FontSpec.Border.IsVisible = False
        MinChannelText.FontSpec.Border.IsVisible = False
        RngText.FontSpec.Border.IsVisible = False
        AvgText.FontSpec.Border.IsVisible = False


        FileNameText.FontSpec.Family = "Ariel"
        FileDateText.FontSpec.Family = "Ariel"
        NumChannelsText.FontSpec.Family = "Ariel"
        TotalPowerText.FontSpec.Family = "Ariel"
        MaxChannelText.FontSpec.Family = "Ariel"
        MinChannelText.FontSpec.Family = "Ariel"
        RngText.FontSpec.Family = "Ariel"
        AvgText.FontSpec.Family = "Ariel"

        ' Labels start empty so no text from the previously shown file stays on the graph.
        FileNameText.Text = ""
        FileDateText.Text = ""
        NumChannelsText.Text = ""
        TotalPowerText.Text = ""
        MaxChannelText.Text = ""
        MinChannelText.Text = ""
        RngText.Text = ""
        AvgText.Text = ""

        OSA_Graph.GraphPane.GraphObjList.Add(FileNameText)
        OSA_Graph.GraphPane.GraphObjList.Add(FileDateText)
        OSA_Graph.GraphPane.GraphObjList.Add(NumChannelsText)
        OSA_Graph.GraphPane.GraphObjList.Add(TotalPowerText)
        OSA_Graph.GraphPane.GraphObjList.Add(MaxChannelText)
        OSA_Graph.GraphPane.GraphObjList.Add(MinChannelText)
        OSA_Graph.GraphPane.GraphObjList.Add(RngText)
        OSA_Graph.GraphPane.GraphObjList.Add(AvgText)


        With OSA_Graph.GraphPane
            'Set up XAxis
            With .XAxis
                .Type = ZedGraph.AxisType.Linear
                .MajorGrid.IsVisible = False
                .MajorTic.IsOpposite = False
                .MinorTic.IsOpposite = False
                .Title.IsVisible = False
                .Scale.Format = "f0"
                .Scale.Min = 0
                ' The X unit is the channel index, not a frequency. The range is one wider than
                ' the channel count, as with the span end box above.
                .Scale.Max = OSAFileData.NumChannels + 1
                .Scale.MajorStep = 5
                .Scale.MinorStep = 1
                .Scale.FontSpec.Size = 10
            End With

            'Set up YAxis
            With .YAxis
                .MajorGrid.IsVisible = True
                .MajorGrid.DashOn = 0
                .MajorGrid.Color = Color.Gray
                .MajorTic.IsOpposite = False
                .MinorTic.IsOpposite = False
                .Title.IsVisible = False
                .Scale.Align = ZedGraph.AlignP.Inside
                ' These match ScaleMinTextBox and ScaleMaxTextBox above. Load8100OSAFile overrides
                ' them after this call for high-power files.
                .Scale.Min = -50
                .Scale.Max = 0
                .Scale.MajorStep = 5
                .Scale.MinorStep = 1
                .Scale.FontSpec.Size = 10
            End With

            .Legend.IsVisible = False
            .Legend.Position = ZedGraph.LegendPos.BottomFlushLeft
            .Legend.IsHStack = False
            .Margin.Top = 50
            .Margin.Bottom = 5
            .Margin.Left = 5
            .Title.IsVisible = False
            .Y2Axis.IsVisible = False
        End With

        'Show Values
        OSA_Graph.IsShowPointValues = True

        'Add Background Fill
        OSA_Graph.GraphPane.Chart.Fill = New Fill(Color.LightGreen, Color.LightYellow, Color.Pink, 90.0F)

        OSA_Graph.IsShowContextMenu = False

        ' The loop below runs from 0 to NumColumns inclusive, giving 18 columns, or 20 for more
        ' than 90 channels. The columns form pairs, and each pair covers 10 channels, one per row.
        ' Nine pairs reach channel 90, so 96 channels need a tenth pair.
        Dim NumColumns As Integer

        NumColumns = 17
        If OSAFileData.NumChannels > 90 Then
            NumColumns = 19
        End If

        Table.Columns.Clear()
        Table.Rows.Clear()

        'Set up mini table under graph
        For x = 0 To NumColumns
            Table.Columns.Add(x.ToString(), "")
            ' Within each pair the even column is narrow (25) and the odd column is wide (50).
            If x Mod 2 <> 0 Then
                Table.Columns(x).Width = 50
            Else
                Table.Columns(x).Width = 25
            End If
        Next

        ' Ten rows, matching the factor of 10 per column pair that UpdateOSAMiniTable uses to
        ' compute a channel number.
        For x = 0 To 9
            Table.Rows.Add()
            Table.Rows(x).Height = 19
        Next

        ' Makes cell (0,0) the current cell, so one cell is selected. That is the single-cell
        ' selection UpdateOSAMiniTable needs.
        Table.CurrentCell = Table.Rows(0).Cells(0)

        ' ITU channel labels are longer, so the mini table font drops to 7 points.
        If OSAFileData.ITUChannels Then
            Table.Font = New Font(Table.Font.FontFamily.Name, 7, FontStyle.Regular)
        End If

        ' The preview dialog is tied to OSA_PrintDocument here but left hidden.
        OSA_PrintPreviewDialog.AutoScrollMargin = New System.Drawing.Size(0, 0)
        OSA_PrintPreviewDialog.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        OSA_PrintPreviewDialog.ClientSize = New System.Drawing.Size(400, 300)
        OSA_PrintPreviewDialog.Document = OSA_PrintDocument
        OSA_PrintPreviewDialog.Enabled = True
        OSA_PrintPreviewDialog.Name = "OSA_PrintPreviewDialog"
        OSA_PrintPreviewDialog.Visible = False
    End Sub

    ''' <summary>
    ''' Fills column 1 of Stats for the channel under the single selected Table cell. It reads
    ''' Frequency, GraphDataY, Min, Max and Avg for that channel, and the Y axis minimum for the
    ''' "Low" test.
    ''' </summary>
    Public Sub UpdateOSAMiniTable()
        Dim SelectedCell As DataGridViewCell = Nothing
        ' With no cell or several cells selected there is no single channel, so the previous
        ' values stay.
        If Table.SelectedCells.Count <> 1 Then
            Return
        End If
        ' SelectedCells offers no direct single-item access here, so the loop just keeps its only
        ' element.
        For Each cell As DataGridViewCell In Table.SelectedCells
            SelectedCell = cell
        Next

        Dim ChannelNumber As Integer

        ' Both branches give the same channel for the two cells of a pair. Column 2 row 4 gives
        ' 1*10 + 4 + 1 = 15, and column 3 row 4 gives ((3-1)/2)*10 + 4 + 1 = 15. Column 0 row 0
        ' gives channel 1.
        If SelectedCell.ColumnIndex Mod 2 = 0 Then
            ChannelNumber = ((SelectedCell.ColumnIndex / 2) * 10) + SelectedCell.RowIndex + 1
        Else
            ChannelNumber = (((SelectedCell.ColumnIndex - 1) / 2) * 10) + (SelectedCell.RowIndex) + 1
        End If

        If ChannelNumber < 0 Then Return
        ' Cells past the last channel, such as column 16 row 8 (channel 89 of 88), leave the
        ' previous values shown.
        If ChannelNumber > OSAFileData.NumChannels Then Return

        If OSAFileData.ITUChannels Then
            Stats.Rows(0).Cells(1).Value = FormatNumber(OSA_ArbitraryToITUChannelNum(ChannelNumber), 1, False, False, False)
        Else
            Stats.Rows(0).Cells(1).Value = ChannelNumber
        End If

        Stats.Rows(1).Cells(1).Value = OSAFileData.Frequency(ChannelNumber).ToString("f2")
        ' 299792.458 is the speed of light in km/s. With a frequency of 193.10 this gives 1552.52,
        ' the wavelength in nm when the frequency is in THz.
        Stats.Rows(2).Cells(1).Value = (299792.458 / OSAFileData.Frequency(ChannelNumber)).ToString("f2")

        ' -99.99 is the value the loaders put in empty slots and read files use for missing
        ' channels, so it shows as "N/A". A reading below the visible Y range shows as "Low
        ' (value)" instead of a bare number.
        If OSAFileData.GraphDataY(ChannelNumber) = -99.99 Then
            Stats.Rows(5).Cells(1).Value = "N/A"
        ElseIf OSAFileData.GraphDataY(ChannelNumber) < OSA_Graph.GraphPane.YAxis.Scale.Min Then
            Stats.Rows(5).Cells(1).Value = "Low (" & OSAFileData.GraphDataY(ChannelNumber).ToString("F2") & ")"
        Else
            Stats.Rows(5).Cells(1).Value = OSAFileData.GraphDataY(ChannelNumber)
        End If

        ' The same three-way test is repeated for Min, Max and Avg. They go to rows 6, 4 and 7,
        ' matching the labels set in InitializeOSAGraph.
        If OSAFileData.Min(ChannelNumber) = -99.99 Then
            Stats.Rows(6).Cells(1).Value = "N/A"
        ElseIf OSAFileData.Min(ChannelNumber) < OSA_Graph.GraphPane.YAxis.Scale.Min Then
            Stats.Rows(6).Cells(1).Value = "Low (" & OSAFileData.Min(ChannelNumber).ToString("f2") & ")"
        Else
            Stats.Rows(6).Cells(1).Value = OSAFileData.Min(ChannelNumber).ToString("f2")
        End If

        If OSAFileData.Max(ChannelNumber) = -99.99 Then
            Stats.Rows(4).Cells(1).Value = "N/A"
        ElseIf OSAFileData.Max(ChannelNumber) < OSA_Graph.GraphPane.YAxis.Scale.Min Then
            Stats.Rows(4).Cells(1).Value = "Low (" & OSAFileData.Max(ChannelNumber).ToString("f2") & ")"
        Else
            Stats.Rows(4).Cells(1).Value = OSAFileData.Max(ChannelNumber).ToString("f2")
        End If

        If OSAFileData.Avg(ChannelNumber) = -99.99 Then
            Stats.Rows(7).Cells(1).Value = "N/A"
        ElseIf OSAFileData.Avg(ChannelNumber) < OSA_Graph.GraphPane.YAxis.Scale.Min Then
            Stats.Rows(7).Cells(1).Value = "Low (" & OSAFileData.Avg(ChannelNumber).ToString("f2") & ")"
        Else
            Stats.Rows(7).Cells(1).Value = OSAFileData.Avg(ChannelNumber).ToString("f2")
        End If
    End Sub

    Public Sub Table_SelectionChanged(sender As Object, e As System.EventArgs) Handles Table.SelectionChanged
        UpdateOSAMiniTable()
    End Sub

    ''' <summary>
    ''' Fills OSAFileData for a 96-channel file and sets ITUChannels. Unlike Load8100OSAFile, it
    ''' does not plot, initialise the graph, read total power or apply the high-power offset.
    ''' </summary>
    Sub Load8100OSAFile_Newer(ByVal FilePath As String)
        Dim DataShort As Short
        Dim FileStreamInput As IO.FileStream
        Dim HighPowerFlag As Byte = &H0
        Dim CustomScaleFlag As Byte = &H0
        Dim CustomScaleMin As Byte = &H0
        Dim CustomScaleMax As Byte = &H59

        Try
            FileStreamInput = IO.File.Open(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Catch ex As Exception
            MessageBox.Show("The file could not be opened, system message follows:" & ControlChars.NewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try

        ' With 96 channels each block is 192 bytes: power starts at &H31 (49), then frequency at
        ' 241, min at 433, max at 625 and average at 817. The high-power byte is at 1009 and the
        ' high-res byte at 1010.
        OSAFileData.NumChannels = 96

        ' Every slot starts at -99.99, shown as "N/A" by UpdateOSAMiniTable. GraphDataZ stays at
        ' that value as the low end of each bar, and X is the channel index.
        For x As Integer = 1 To OSAFileData.NumChannels
            OSAFileData.GraphDataZ(x) = -99.99
            OSAFileData.GraphDataX(x) = x
            OSAFileData.Min(x) = -99.99
            OSAFileData.Max(x) = -99.99
            OSAFileData.Avg(x) = -99.99
        Next
        ' The timestamp is set to a fixed date rather than read from the file.
        OSAFileData.Timestamp = Date.Parse("1/1/1901")


        FileStreamInput.Seek(&H31, IO.SeekOrigin.Begin)

        'Read raw power data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            ' Builds a signed big-endian 16-bit value. The Short shift wraps into the sign bit, so
            ' bytes &HFC, &H18 give &HFC00 (-1024), Or 24 = -1000, which is stored as -10.00 after
            ' the division by 100.
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.GraphDataY(x) = DataShort / 100
        Next

        'Read raw frequency data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Frequency(x) = DataShort / 100
        Next

        'Read min data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Min(x) = DataShort / 100
        Next


        'Read max data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Max(x) = DataShort / 100
        Next

        'Read average data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Avg(x) = DataShort / 100
        Next
        ' The flag bytes follow the average block directly, since the stream position has advanced
        ' past all five blocks.
        HighPowerFlag = FileStreamInput.ReadByte
        If HighPowerFlag = &H1 Then
            OSAFileData.HighPowerFlag = True
        Else
            OSAFileData.HighPowerFlag = False
        End If
        If FileStreamInput.ReadByte = 0 Then
            OSAFileData.HighResFlag = False
        Else
            OSAFileData.HighResFlag = True
        End If

        FileStreamInput.Close()

        ' Makes UpdateOSAMiniTable show converted ITU channel numbers and InitializeOSAGraph
        ' shrink the mini table font.
        OSAFileData.ITUChannels = True

    End Sub

    ''' <summary>
    ''' Loads an 88-channel file into OSAFileData and draws it. It rebuilds the graph through
    ''' InitializeOSAGraph, then sets the axes and refreshes the tables and labels in an order that
    ''' lets later steps see the final Y range.
    ''' </summary>
    Sub Load8100OSAFile(ByVal FilePath As String)
        Dim DataShort As Short
        Dim FileStreamInput As IO.FileStream
        Dim StreamReaderInput As IO.StreamReader
        Dim HighPowerFlag As Byte = &H0
        Dim CustomScaleFlag As Byte = &H0
        Dim CustomScaleMin As Byte = &H0
        Dim CustomScaleMax As Byte = &H59
        Dim Flag0 As Byte
        Dim MaxIndex As Integer
        Dim PlotBars As ZedGraph.HiLowBarItem

        Try
            FileStreamInput = IO.File.Open(FilePath, IO.FileMode.Open, IO.FileAccess.Read)
        Catch ex As Exception
            MessageBox.Show("The file could not be opened, system message follows:" & ControlChars.NewLine & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try

        ' Four bytes at &HD to &H10 are combined big-endian into MaxIndex. Values up to 1010100
        ' continue with the 88-channel layout below.
        FileStreamInput.Seek(&HD, IO.SeekOrigin.Begin)
        MaxIndex = FileStreamInput.ReadByte
        MaxIndex <<= 8
        MaxIndex = MaxIndex Or FileStreamInput.ReadByte
        MaxIndex <<= 8
        MaxIndex = MaxIndex Or FileStreamInput.ReadByte
        MaxIndex <<= 8
        MaxIndex = MaxIndex Or FileStreamInput.ReadByte

        If MaxIndex > 1010100 Then
            ' File.Open without a share argument opens with FileShare.None, so this handle has to
            ' be closed before the newer loader opens the same file again; it is read and shown
            ' as the tree view shows a file of that layout.
            FileStreamInput.Close()
            OSA_TreeViewAfterSelect_New(FilePath)
            Return
        End If


        ' With 88 channels each block is 176 bytes: power starts at 49, then frequency at 225, min
        ' at 401, max at 577 and average at 753. The high-power byte is at 929.
        OSAFileData.NumChannels = 88

        For x As Integer = 1 To OSAFileData.NumChannels
            OSAFileData.GraphDataZ(x) = -99.99
            OSAFileData.GraphDataX(x) = x
            OSAFileData.Min(x) = -99.99
            OSAFileData.Max(x) = -99.99
            OSAFileData.Avg(x) = -99.99
        Next
        OSAFileData.Timestamp = Date.Parse("1/1/1901")

        FileStreamInput.Seek(&H31, IO.SeekOrigin.Begin)

        'Read raw power data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.GraphDataY(x) = DataShort / 100
        Next

        'Read raw frequency data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Frequency(x) = DataShort / 100
        Next

        'Read min data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Min(x) = DataShort / 100
        Next


        'Read max data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Max(x) = DataShort / 100
        Next

        'Read average data from file
        For x As Integer = 1 To OSAFileData.NumChannels
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.Avg(x) = DataShort / 100
        Next
        HighPowerFlag = FileStreamInput.ReadByte
        If HighPowerFlag = &H1 Then
            OSAFileData.HighPowerFlag = True
        Else
            OSAFileData.HighPowerFlag = False
        End If

        ' If the byte at &H3AF is 1, the bytes at &H3A4 and &H3A5 give the X span: 10 and 40 give
        ' a span of 10 to 42. Otherwise the span stays 0 to &H59 (89), which is NumChannels + 1.
        FileStreamInput.Seek(&H3AF, IO.SeekOrigin.Begin)
        Flag0 = FileStreamInput.ReadByte
        If Flag0 = &H1 Then
            FileStreamInput.Seek(&H3A4, IO.SeekOrigin.Begin)
            CustomScaleMin = FileStreamInput.ReadByte
            CustomScaleMax = FileStreamInput.ReadByte
            CustomScaleMax += 2
        End If

        ' Total power is read only when the marker byte &HAA is present. It uses the same signed
        ' two-byte hundredths encoding, and is otherwise -99.99.
        FileStreamInput.Seek(&H3B1, IO.SeekOrigin.Begin)
        CustomScaleFlag = FileStreamInput.ReadByte
        If CustomScaleFlag = &HAA Then
            DataShort = FileStreamInput.ReadByte
            DataShort <<= 8
            DataShort = DataShort Or FileStreamInput.ReadByte
            OSAFileData.TotalPower = DataShort / 100
        Else
            OSAFileData.TotalPower = -99.99
        End If

        FileStreamInput.Close()

        ' High-power files are raised by 20 dB in the plotted power and the total power, so -12.50
        ' becomes 7.50. Min, Max and Avg stay as read.
        If HighPowerFlag = &H1 Then
            For i = 1 To OSAFileData.NumChannels
                OSAFileData.GraphDataY(i) = OSAFileData.GraphDataY(i) + 20.0
            Next
            OSAFileData.TotalPower += 20.0
        End If

        ' Each bar runs from GraphDataZ (-99.99) up to the channel's power at X = channel index.
        ' Clearing first keeps only one bar curve.
        OSA_Graph.GraphPane.CurveList.Clear()
        PlotBars = OSA_Graph.GraphPane.AddHiLowBar("Bars", OSAFileData.GraphDataX, OSAFileData.GraphDataY, OSAFileData.GraphDataZ, Color.Black)
        PlotBars.Bar.Fill = New Fill(Color.LightGray, Color.Black)

        ' InitializeOSAGraph sizes the tables, the span box and the X axis from NumChannels. It
        ' also resets the Y axis to -50..0 and the toolbar boxes to their defaults, so the span,
        ' the Y range and the box texts must be set after it.
        InitializeOSAGraph()
        OSA_Graph.GraphPane.XAxis.Scale.Min = CustomScaleMin
        OSA_Graph.GraphPane.XAxis.Scale.Max = CustomScaleMax
        If HighPowerFlag = &H1 Then
            ' The -30 to 20 range is the default -50 to 0 range moved up by the same 20 dB as the
            ' data.
            OSA_Graph.GraphPane.YAxis.Scale.Min = -30
            OSA_Graph.GraphPane.YAxis.Scale.Max = 20
        Else
            OSA_Graph.GraphPane.YAxis.Scale.Min = -50
            OSA_Graph.GraphPane.YAxis.Scale.Max = 0
        End If


        ' The toolbar boxes are rewritten from the final axis ranges so they match what is drawn.
        ScaleMinTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Min.ToString()
        ScaleMaxTextBox.Text = OSA_Graph.GraphPane.YAxis.Scale.Max.ToString()
        SpanBeginTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Min.ToString()
        SpanEndTextBox.Text = OSA_Graph.GraphPane.XAxis.Scale.Max.ToString()

        ' Auto-scale and the tilt line run after the fixed ranges are set, so when enabled they
        ' replace the ranges set above.
        If AutoSizeButton.Checked = True Then DoAutoScale()
        If PowerTilt.Checked = True Then CalcTiltLine()

        ' These run last because UpdateOSAMiniTable compares values with YAxis.Scale.Min for its
        ' "Low" test, which needs the final range. The mini table then shows the cell selected by
        ' InitializeOSAGraph.
        UpdateTable()
        PopulateExtendedStatsTable()
        UpdateLabels()
        UpdateOSAMiniTable()
        OSA_Graph.Refresh()

    End Sub
#End Region


End Class
