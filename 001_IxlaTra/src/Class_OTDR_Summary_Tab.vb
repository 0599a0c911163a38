''' <summary>
''' Builds and maintains three side-by-side summary tables for an OTDR trace: test results, test
''' parameters and test settings. The constructor lays the tables out and keeps direct links to each
''' value cell in Cells. UpdateFromTrace fills those cells from a trace, colours failing values red
''' and writes the length, loss and attenuation pass flags back onto the trace's Link. Each cell
''' write goes through UpdateCell, which invalidates the cell's area on frmMain.Tab_Measurements and
''' re-runs AutoSize, so the columns can shift as text widths change. Paint draws the tables, and
''' MouseClick shows the failure reasons when the results table is clicked.
''' </summary>
Public Class Class_OTDR_Summary_Tab

    Public Tables(3) As My_Table_Class
    ''' <summary>
    ''' Top-left origin of the first table. AutoSize places every table at TableTop and chains
    ''' tables 1 and 2 to the right edge of the table before them, Margin pixels apart.
    ''' </summary>
    Private TableLeft As Integer
    Private TableTop As Integer
    Private Margin As Integer
    ''' <summary>
    ''' Style for value cells: white back, left-aligned text with a 4-pixel left margin.
    ''' UpdateFromTrace puts it back before each check so a value that passes loses any earlier red
    ''' colouring.
    ''' </summary>
    Private DefaultCellStyle As My_Table_Cell_Style_Class
    ''' <summary>
    ''' Same as DefaultCellStyle except for the red foreground, so switching between the two changes
    ''' only the text colour.
    ''' </summary>
    Private RedFontCellStyle As My_Table_Cell_Style_Class
    ''' <summary>
    ''' Shortcuts to the value cells in column 1 of each table, set at the end of the constructor.
    ''' </summary>
    Public Cells As CellQuickLinks

    ''' <summary>
    ''' Each field names the row it points at. Duration is the row headed by str_Averages and
    ''' receives t.CurrentAverage.
    ''' </summary>
    Public Structure CellQuickLinks
        Dim SpanLength As My_Table_Cell_Class
        Dim SpanLoss As My_Table_Cell_Class
        Dim SpanAtt As My_Table_Cell_Class
        Dim MaxSpliceLoss As My_Table_Cell_Class
        Dim SystemORL As My_Table_Cell_Class
        Dim PassFail As My_Table_Cell_Class
        Dim Wavelength As My_Table_Cell_Class
        Dim Range As My_Table_Cell_Class
        Dim PulseWidth As My_Table_Cell_Class
        Dim Duration As My_Table_Cell_Class
        Dim Resolution As My_Table_Cell_Class
        Dim DataPoints As My_Table_Cell_Class
        Dim IOR As My_Table_Cell_Class
        Dim SpliceDetThresh As My_Table_Cell_Class
        Dim ReflectionDetThresh As My_Table_Cell_Class
        Dim EOFDetThresh As My_Table_Cell_Class
    End Structure

    ''' <summary>
    ''' Styles are built first because every table setup needs them. The header cell is centred,
    ''' while label and value cells are left-aligned. Tables are placed left to right, each one's
    ''' left edge taken from the Right of the table before it, and AutoSize then repositions them
    ''' all.
    ''' </summary>
    Public Sub New()

        Dim HeadingFont As New Font("Segoe UI", 10, FontStyle.Bold, GraphicsUnit.Point)
        Dim CellFont As New Font("Segoe UI", 10, FontStyle.Regular, GraphicsUnit.Point)
        Dim HeadingStringFormat As New StringFormat
        With HeadingStringFormat
            .Alignment = StringAlignment.Near
            .LineAlignment = StringAlignment.Center
        End With
        Dim CellStringFormat As New StringFormat
        With CellStringFormat
            .Alignment = StringAlignment.Center
            .LineAlignment = StringAlignment.Center
        End With
        Dim HeadingBackColor As New SolidBrush(Color.FromArgb(255, 220, 220, 220))
        Dim CellTextBackColor As New SolidBrush(Color.FromArgb(255, 200, 200, 200))
        Dim CellValueBackColor As New SolidBrush(Color.White)
        Dim HeadingCellStyle As New My_Table_Cell_Style_Class(HeadingBackColor, HeadingFont, CellStringFormat)
        Dim TextCellStyle As New My_Table_Cell_Style_Class(CellTextBackColor, CellFont, HeadingStringFormat)
        DefaultCellStyle = New My_Table_Cell_Style_Class(CellValueBackColor, CellFont, HeadingStringFormat)
        DefaultCellStyle.leftMargin = 4
        RedFontCellStyle = New My_Table_Cell_Style_Class(CellValueBackColor, CellFont, HeadingStringFormat)
        RedFontCellStyle.foreColor = Brushes.Red
        RedFontCellStyle.leftMargin = 4

        ' One fixed height is used for every row of all three tables.
        Dim CellHeight As Integer = 19

        TableLeft = 15
        TableTop = 15
        Margin = 15

        'Setup Test Results Table
        Dim tmp_Col_Widths() As Integer = {100, 100}
        ' One more height than there are headings. The row count passed to the setup is
        ' tmp_Headings.Length.
        Dim tmp_Row_Heights() As Integer = {CellHeight, CellHeight, CellHeight, CellHeight, CellHeight, CellHeight, CellHeight}
        Dim tmp_Headings() As String = { _
            My.Resources.str_Span_Length, _
            My.Resources.str_Span_Loss, _
            My.Resources.str_2_point_Att, _
            My.Resources.str_Maximum_Splice_Loss, _
            My.Resources.str_System_ORL, _
            My.Resources.str_Pass_Fail}
        ' Column 0 receives the row labels through SetColumnTexts, and column 1 is left for
        ' values. The widths here are only a starting point, because AutoSize runs once all three
        ' tables exist.
        Dim TableSetup As New My_Table_Setup_Class(HeadingCellStyle, TextCellStyle, DefaultCellStyle, TableLeft, TableTop, tmp_Col_Widths.Length, tmp_Headings.Length, tmp_Col_Widths, tmp_Row_Heights)
        Tables(0) = New My_Table_Class(TableSetup)
        Tables(0).SetHeaderText(My.Resources.str_Test_Results)
        Tables(0).SetColumnTexts(0, tmp_Headings)

        'Setup Test Parameters Table
        tmp_Col_Widths = {75, 100}
        tmp_Row_Heights = {CellHeight, CellHeight, CellHeight, CellHeight, CellHeight, CellHeight, CellHeight}
        tmp_Headings = { _
            My.Resources.str_Wavelength, _
            My.Resources.str_Range, _
            My.Resources.str_Pulse_Width, _
            My.Resources.str_Averages, _
            My.Resources.str_Resolution, _
            My.Resources.str_Data_Points}
        ' The provisional gap here is CellHeight (19 px), but AutoSize soon moves the table to
        ' Margin (15 px) past table 0.
        TableSetup = New My_Table_Setup_Class(HeadingCellStyle, TextCellStyle, DefaultCellStyle, Tables(0).settings.Right + CellHeight, TableTop, tmp_Col_Widths.Length, tmp_Headings.Length, tmp_Col_Widths, tmp_Row_Heights)
        Tables(1) = New My_Table_Class(TableSetup)
        Tables(1).SetHeaderText(My.Resources.str_Test_Parameters)
        Tables(1).SetColumnTexts(0, tmp_Headings)

        'Setup Sweep Parameters Table
        tmp_Col_Widths = {150, 100}
        tmp_Row_Heights = {CellHeight, CellHeight, CellHeight, CellHeight, CellHeight}
        tmp_Headings = { _
            My.Resources.str_Index_of_Refraction, _
            My.Resources.str_Splice_Loss_Threshold, _
            My.Resources.str_Reflection_Loss_Threshold, _
            My.Resources.str_End_of_Fiber_Detection_Threshold}
        TableSetup = New My_Table_Setup_Class(HeadingCellStyle, TextCellStyle, DefaultCellStyle, Tables(1).settings.Right + CellHeight, TableTop, tmp_Col_Widths.Length, tmp_Headings.Length, tmp_Col_Widths, tmp_Row_Heights)
        Tables(2) = New My_Table_Class(TableSetup)
        Tables(2).SetHeaderText(My.Resources.str_Test_Settings)
        Tables(2).SetColumnTexts(0, tmp_Headings)

        ' Must run after all three tables exist, since it reads the Right of tables 0 and 1.
        AutoSize()

        'Quick link for cell updating variables
        Cells.SpanLength = Tables(0).cells(1)(0)
        Cells.SpanLoss = Tables(0).cells(1)(1)
        Cells.SpanAtt = Tables(0).cells(1)(2)
        Cells.MaxSpliceLoss = Tables(0).cells(1)(3)
        Cells.SystemORL = Tables(0).cells(1)(4)
        Cells.PassFail = Tables(0).cells(1)(5)

        Cells.Wavelength = Tables(1).cells(1)(0)
        Cells.Range = Tables(1).cells(1)(1)
        Cells.PulseWidth = Tables(1).cells(1)(2)
        Cells.Duration = Tables(1).cells(1)(3)
        Cells.Resolution = Tables(1).cells(1)(4)
        Cells.DataPoints = Tables(1).cells(1)(5)
    
        Cells.IOR = Tables(2).cells(1)(0)
        Cells.SpliceDetThresh = Tables(2).cells(1)(1)
        Cells.ReflectionDetThresh = Tables(2).cells(1)(2)
        Cells.EOFDetThresh = Tables(2).cells(1)(3)
    End Sub

    ''' <summary>
    ''' Draws the three tables in index order with the Graphics of the paint event. The signature
    ''' matches a Control.Paint handler.
    ''' </summary>
    Public Sub Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Tables(0).Draw(e)
        Tables(1).Draw(e)
        Tables(2).Draw(e)
    End Sub

    ''' <summary>
    ''' Stores the text, invalidates only that cell's print rectangle on Tab_Measurements, then
    ''' re-lays out all tables. A full UpdateFromTrace calls this about sixteen times, so AutoSize
    ''' runs once per cell.
    ''' </summary>
    Public Sub UpdateCell(ByRef cell As My_Table_Cell_Class, ByVal t As String)
        cell.text = t
        frmMain.Tab_Measurements.Invalidate(cell.rect_Print)
        AutoSize()
    End Sub

    ''' <summary>
    ''' Table 0 is anchored at the fixed origin, and each later table starts Margin to the right of
    ''' the previous one. With an origin of 15 and a table 0 ending at x=215, table 1 starts at 230.
    ''' </summary>
    Public Sub AutoSize()
        Tables(0).AutoSize(TableLeft, TableTop)
        Tables(1).AutoSize(Tables(0).settings.Right + Margin, TableTop)
        Tables(2).AutoSize(Tables(1).settings.Right + Margin, TableTop)
    End Sub

    ''' <summary>
    ''' Re-runs the summary for the graph's current primary trace. A missing primary trace blanks
    ''' every cell.
    ''' </summary>
    Public Sub Refresh()
        With frmMain.OTDR.Graph
            UpdateFromTrace(.PrimaryTrace)
        End With
    End Sub

    ''' <summary>
    ''' Checks each value against limits from at most one source, chosen in this order: TestStandard
    ''' if present, otherwise TrendData when it is a trend file, otherwise the trace's own
    ''' Thresholds. For length and attenuation only the first two sources are checked. Where a style
    ''' is changed after UpdateCell, the final Tab_Summary.Refresh repaints the cell in its new
    ''' colour.
    ''' </summary>
    Public Sub UpdateFromTrace(ByRef t As OTDR_Trace_Class)

        ' All sixteen value cells are set to empty text. Their styles are left as they were, so a
        ' red style set by an earlier trace stays on the cell.
        If t Is Nothing Then 'Blank!
            UpdateCell(Cells.DataPoints, "")
            UpdateCell(Cells.Duration, "")
            UpdateCell(Cells.EOFDetThresh, "")
            UpdateCell(Cells.IOR, "")
            UpdateCell(Cells.MaxSpliceLoss, "")
            UpdateCell(Cells.PulseWidth, "")
            UpdateCell(Cells.Range, "")
            UpdateCell(Cells.ReflectionDetThresh, "")
            UpdateCell(Cells.Resolution, "")
            UpdateCell(Cells.SpanLength, "")
            UpdateCell(Cells.SpanLoss, "")
            UpdateCell(Cells.SpanAtt, "")
            UpdateCell(Cells.SpliceDetThresh, "")
            UpdateCell(Cells.SystemORL, "")
            UpdateCell(Cells.Wavelength, "")
            UpdateCell(Cells.PassFail, "")
            frmMain.Tab_Summary.Refresh()
        Else

            Dim SpanLength As Object
            Dim SpanLoss As Double
            Dim SpanAtt As Double
            Dim SummationOfLoss As Double
            Dim SummationOfSpliceLoss As Double
            Dim MaxSpliceLoss As Double
            Dim numFaults As Integer
            Dim numSplices As Integer

            ' The flag starts as pass and is cleared only if an enabled length limit is exceeded.
            t.Link.LengthPass = True
            Cells.SpanLength.style = DefaultCellStyle
            ' Span length is in kilometres, measured from the launch location. A link at 12.5 km
            ' with launch at 0.5 km gives 12.0, shown in the current unit with three decimals. The
            ' limit comparisons below use the unconverted kilometre value.
            SpanLength = t.Link.DistanceInKilometers - t.GetLaunchLocationInKm
            UpdateCell(Cells.SpanLength, UoM.Convert_FromKilometers_ToCurrent(SpanLength).ToString("f3") & " " & UoM.Get_Printable_Suffix(UoM.GetCurrent))
            ' TestStandard takes priority, so trend limits are ignored whenever a standard is
            ' attached.
            If t.TestStandard IsNot Nothing Then
                If t.TestStandard.maxLength.Enabled Then
                    If SpanLength > t.TestStandard.maxLength.Value Then
                        Cells.SpanLength.style = RedFontCellStyle
                        t.Link.LengthPass = False
                    End If
                End If
            ElseIf t.TrendData.TrendFile Then
                If t.TrendData.LengthEnabled Then
                    If SpanLength > t.TrendData.LengthMax Then
                        Cells.SpanLength.style = RedFontCellStyle
                        t.Link.LengthPass = False
                    End If
                End If
            End If

            ' Same pattern as length: reset to pass and default style, show the loss, then check
            ' it against the one active limit source.
            t.Link.LossPass = True
            Cells.SpanLoss.style = DefaultCellStyle
            UpdateCell(Cells.SpanLoss, t.Link.Loss.ToString("f3") & " dB")
            If t.TestStandard IsNot Nothing Then
                ' Wavelengths are in picometres, so 850000 is 850 nm. A standard holds link-loss
                ' limits only for these six wavelengths, and any other wavelength, such as a DWDM
                ' channel, gets no loss check against the standard.
                If t.WavelengthInPicometers = 850000 Then
                    If t.TestStandard.maxLinkLossAt850.Enabled Then
                        If t.Link.Loss > t.TestStandard.maxLinkLossAt850.Value Then
                            t.Link.LossPass = False
                            Cells.SpanLoss.style = RedFontCellStyle
                        End If
                    End If
                ElseIf t.WavelengthInPicometers = 1300000 Then
                    If t.TestStandard.maxLinkLossAt1300.Enabled Then
                        If t.Link.Loss > t.TestStandard.maxLinkLossAt1300.Value Then
                            t.Link.LossPass = False
                            Cells.SpanLoss.style = RedFontCellStyle
                        End If
                    End If
                ElseIf t.WavelengthInPicometers = 1310000 Then
                    If t.TestStandard.maxLinkLossAt1310.Enabled Then
                        If t.Link.Loss > t.TestStandard.maxLinkLossAt1310.Value Then
                            t.Link.LossPass = False
                            Cells.SpanLoss.style = RedFontCellStyle
                        End If
                    End If
                ElseIf t.WavelengthInPicometers = 1490000 Then
                    If t.TestStandard.maxLinkLossAt1490.Enabled Then
                        If t.Link.Loss > t.TestStandard.maxLinkLossAt1490.Value Then
                            t.Link.LossPass = False
                            Cells.SpanLoss.style = RedFontCellStyle
                        End If
                    End If
                ElseIf t.WavelengthInPicometers = 1550000 Then
                    If t.TestStandard.maxLinkLossAt1550.Enabled Then
                        If t.Link.Loss > t.TestStandard.maxLinkLossAt1550.Value Then
                            t.Link.LossPass = False
                            Cells.SpanLoss.style = RedFontCellStyle
                        End If
                    End If
                ElseIf t.WavelengthInPicometers = 1625000 Then
                    If t.TestStandard.maxLinkLossAt1625.Enabled Then
                        If t.Link.Loss > t.TestStandard.maxLinkLossAt1625.Value Then
                            t.Link.LossPass = False
                            Cells.SpanLoss.style = RedFontCellStyle
                        End If
                    End If
                End If
            ElseIf t.TrendData.TrendFile Then
                ' A trend file has one link-loss limit that applies at every wavelength.
                If t.TrendData.LinkLossEnabled Then
                    If t.Link.Loss > t.TrendData.LinkLossMax Then
                        t.Link.LossPass = False
                        Cells.SpanLoss.style = RedFontCellStyle
                    End If
                End If
            Else
                ' Both Enabled and Valid must be true before the trace's own threshold is applied.
                If t.Thresholds.LinkLoss.Enabled And t.Thresholds.LinkLoss.Valid Then
                    If t.Link.Loss > t.Thresholds.LinkLoss.Value Then
                        t.Link.LossPass = False
                        Cells.SpanLoss.style = RedFontCellStyle
                    End If
                End If
            End If

            ' Attenuation is derived rather than stored: loss divided by span length in
            ' kilometres. For 6.0 dB over 12.0 km this gives 0.500 dB/Km.
            t.Link.AttPass = True
            Cells.SpanAtt.style = DefaultCellStyle
            SpanAtt = t.Link.Loss / SpanLength
            UpdateCell(Cells.SpanAtt, SpanAtt.ToString("f3") & " dB/Km")
            ' The standard's attenuation limit is looked up per wavelength through the two helper
            ' functions, first to see whether it is enabled and then to get its value.
            If t.TestStandard IsNot Nothing Then
                If GetMaxAttenuationEnabledFromStandardByWavelength(t.TestStandard, t.WavelengthInPicometers) Then
                    If SpanAtt > GetMaxAttenuationFromStandardByWavelength(t.TestStandard, t.WavelengthInPicometers) Then
                        t.Link.AttPass = False
                        Cells.SpanAtt.style = RedFontCellStyle
                    End If
                End If
            ElseIf t.TrendData.TrendFile Then
                If t.TrendData.AttenuationEnabled Then
                    If SpanAtt > t.TrendData.AttenuationMax Then
                        t.Link.AttPass = False
                        Cells.SpanAtt.style = RedFontCellStyle
                    End If
                End If
            End If

            'find max splice loss
            SummationOfLoss = 0.0
            ' Only MaxSpliceLoss and numSplices feed the display below.
            SummationOfSpliceLoss = 0.0
            numFaults = 0
            numSplices = 0
            MaxSpliceLoss = 0.0

            ' Events that mark the end of fibre are passed over, and events with zero loss are
            ' skipped.
            For Each ev As OTDR_Event_Class In t.Events.Collection
                If ev.Flags.EOF Then
                ElseIf ev.Loss = 0 Then
                    Continue For
                Else
                    SummationOfLoss += ev.Loss
                    numFaults += 1
                    ' Non-reflective events with non-zero loss count as splices. Reflective events
                    ' still add to the loss total but never to the splice maximum.
                    If ev.Flags.Reflective = False Then
                        'splice
                        SummationOfSpliceLoss += ev.Loss
                        numSplices += 1
                        ' The maximum starts at 0.0, so negative splice losses never replace it.
                        ' Splice losses of 0.12 and 0.30 (with a reflective 0.45 ignored) give
                        ' "0.300 dB".
                        If ev.Loss > MaxSpliceLoss Then
                            MaxSpliceLoss = ev.Loss
                        End If
                    End If
                End If
            Next

            ' With no qualifying splice the cell reads N/A rather than a misleading 0.000.
            If numSplices = 0 Then
                UpdateCell(Cells.MaxSpliceLoss, "N/A")
            Else
                UpdateCell(Cells.MaxSpliceLoss, MaxSpliceLoss.ToString("f3") & " dB")
            End If

            Cells.SystemORL.style = DefaultCellStyle
            ' An ORL of exactly zero is shown as N/A, and no limit is checked.
            If t.Link.ORL = 0.0 Then
                UpdateCell(Cells.SystemORL, "N/A")
                Cells.SystemORL.style = DefaultCellStyle
            Else
                If t.TestStandard IsNot Nothing Then
                    UpdateCell(Cells.SystemORL, t.Link.ORL.ToString("f3") & " dB")
                ElseIf t.TrendData.TrendFile Then
                    UpdateCell(Cells.SystemORL, t.Link.ORL.ToString("f3") & " dB")
                    If t.TrendData.SystemORLEnabled Then
                        ' Unlike the loss checks, this one turns red when ORL is below the limit.
                        ' Under a TestStandard, ORL is shown but never checked.
                        If t.Link.ORL < t.TrendData.SystemORLMax Then
                            Cells.SystemORL.style = RedFontCellStyle
                        End If
                    End If
                Else
                    UpdateCell(Cells.SystemORL, t.Link.ORL.ToString("f3") & " dB")
                    If t.Thresholds.SystemORL.Valid And t.Thresholds.SystemORL.Enabled Then
                        If t.Link.ORL < t.Thresholds.SystemORL.Value Then
                            Cells.SystemORL.style = RedFontCellStyle
                        End If
                    End If
                End If
            End If

            ' For standard wavelengths the first row is labelled Wavelength. Otherwise the label
            ' becomes Channel and the value shows the DWDM channel with the wavelength in
            ' brackets. All six labels are rewritten each time, so switching between the two kinds
            ' of trace restores the right label.
            If isStandardWavelength(t.WavelengthInPicometers) Then
                UpdateCell(Cells.Wavelength, t.WavelengthString)
                Dim tmp_arr() As String = { _
                    My.Resources.str_Wavelength, _
                    My.Resources.str_Range, _
                    My.Resources.str_Pulse_Width, _
                    My.Resources.str_Averages, _
                    My.Resources.str_Resolution, _
                    My.Resources.str_Data_Points}
                Tables(1).SetColumnTexts(0, tmp_arr)
            Else
                Dim tmp As String = DWDMWavelengthInPicometersToChannelAsString(t.WavelengthInPicometers)
                tmp &= " (" & t.WavelengthString & ")"
                UpdateCell(Cells.Wavelength, tmp)
                Dim tmp_arr() As String = { _
                    My.Resources.str_Channel, _
                    My.Resources.str_Range, _
                    My.Resources.str_Pulse_Width, _
                    My.Resources.str_Averages, _
                    My.Resources.str_Resolution, _
                    My.Resources.str_Data_Points}
                Tables(1).SetColumnTexts(0, tmp_arr)
            End If

            UpdateCell(Cells.Range, t.RangeString)
            UpdateCell(Cells.PulseWidth, t.PulseWidthString)                    'Do not calculate this based on data point header
            ' The Averages row shows the trace's current average count.
            UpdateCell(Cells.Duration, t.CurrentAverage)

            ' Metres per point to two decimals, so 0.5 shows as "0.50m/pt".
            UpdateCell(Cells.Resolution, t.MetersPerPoint.ToString("f2") & "m/pt")
            UpdateCell(Cells.DataPoints, t.ZedGraph.PointList.Count)

            UpdateCell(Cells.IOR, t.IOR)
            
            ' The splice threshold row shows maxSpliceLoss and the reflection threshold row shows
            ' maxConnectorLoss, from the same source chosen by the precedence used above. Under
            ' the trace's own Thresholds only Valid is tested, not Enabled.
            If t.TestStandard IsNot Nothing Then
                If t.TestStandard.maxSpliceLoss.Enabled Then
                    UpdateCell(Cells.SpliceDetThresh, t.TestStandard.maxSpliceLoss.Value.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.SpliceDetThresh, "N/A")
                End If
                If t.TestStandard.maxConnectorLoss.Enabled Then
                    UpdateCell(Cells.ReflectionDetThresh, t.TestStandard.maxConnectorLoss.Value.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.ReflectionDetThresh, "N/A")
                End If
            ElseIf t.TrendData.TrendFile Then
                If t.TrendData.SpliceLossEnabled Then
                    UpdateCell(Cells.SpliceDetThresh, t.TrendData.SpliceLossMax.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.SpliceDetThresh, "N/A")
                End If
                If t.TrendData.ConnectorLossEnabled Then
                    UpdateCell(Cells.ReflectionDetThresh, t.TrendData.ConnectorLossMax.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.ReflectionDetThresh, "N/A")
                End If
            Else
                If t.Thresholds.SpliceLoss.Valid Then
                    UpdateCell(Cells.SpliceDetThresh, t.Thresholds.SpliceLoss.Value.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.SpliceDetThresh, "N/A")
                End If
                If t.Thresholds.ConnectorLoss.Valid Then
                    UpdateCell(Cells.ReflectionDetThresh, t.Thresholds.ConnectorLoss.Value.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.ReflectionDetThresh, "N/A")
                End If
            End If

            ' The end-of-fibre threshold always comes from the trace's own Thresholds, whatever
            ' standard or trend file is active.
            If t.Thresholds.EOF.Valid Then
                UpdateCell(Cells.EOFDetThresh, t.Thresholds.EOF.Value.ToString("f2") & " dB")
            Else
                UpdateCell(Cells.EOFDetThresh, "N/A")
            End If

            ' Pass is read as it stands. This method does not call DeterminePassFail, though it
            ' has already written the Link pass flags. A fail shows red text that invites a click.
            If t.Pass Then
                Cells.PassFail.style = DefaultCellStyle
                UpdateCell(Cells.PassFail, My.Resources.str_Pass)
            Else
                Cells.PassFail.style = RedFontCellStyle
                UpdateCell(Cells.PassFail, My.Resources.str_Fail_click_me)
            End If
            frmMain.Tab_Summary.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing without a primary trace. Otherwise pass/fail is recomputed on every click,
    ''' wherever it lands.
    ''' </summary>
    Public Sub MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then
            Exit Sub
        End If
        frmMain.OTDR.Graph.PrimaryTrace.DeterminePassFail()
        Dim pass As Boolean = frmMain.OTDR.Graph.PrimaryTrace.Pass
        Dim Reasons As String = frmMain.OTDR.Graph.PrimaryTrace.FailReason
        ' The reasons box opens only when the click is inside the results table, the trace failed
        ' and there is at least one reason to show.
        If Tables(0).rect.Contains(e.X, e.Y) Then
            If Not pass And Reasons <> "" Then
                MessageBox.Show(frmMain.OTDR.Graph.PrimaryTrace.FailReason, "Reasons for failure", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

End Class
