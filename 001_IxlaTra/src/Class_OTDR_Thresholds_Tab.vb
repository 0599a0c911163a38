''' <summary>
''' Builds three two-column tables that show the pass/fail and detection thresholds of the primary
''' OTDR trace, and paints them on the thresholds tab. The constructor lays out the tables, runs
''' AutoSize, and then stores references to the data-column cells in Cells, so later code writes
''' values without indexing. UpdateFromTrace blanks every linked cell and then fills cells from one
''' source, chosen in this order: the test standard, then the trend data, then the trace's own
''' thresholds. Every write goes through UpdateCell, which invalidates that cell's area and re-runs
''' AutoSize. MouseClick opens the threshold editor only when a primary trace exists, the click
''' falls inside one of the tables, and the trace file ends in .SOR.
''' </summary>
Public Class Class_OTDR_Thresholds_Tab
    ''' <summary>
    ''' Only indices 0 to 2 are created in New, and only those are drawn in Paint and placed in
    ''' AutoSize.
    ''' </summary>
    Public Tables(3) As My_Table_Class
    Private TableLeft As Integer
    Private TableTop As Integer
    Private Margin As Integer

    ''' <summary>
    ''' Each field is set at the end of New from column 1 of a table, so the row order of the name
    ''' strings decides which cell each field points to.
    ''' </summary>
    Public Structure CellQuickLinks
        Dim ConnectorLoss As My_Table_Cell_Class
        Dim SpliceLoss As My_Table_Cell_Class
        Dim Reflectance As My_Table_Cell_Class

        Dim LinkLoss As My_Table_Cell_Class
        Dim LinkLength As My_Table_Cell_Class
        Dim Attenuation As My_Table_Cell_Class
        Dim SystemORL As My_Table_Cell_Class
        Dim IntegratedORL As My_Table_Cell_Class

        Dim EOF As My_Table_Cell_Class
    End Structure

    Public Cells As CellQuickLinks

    Public Sub New()
        Dim Font_Header As New Font("Segoe UI", 10, FontStyle.Bold, GraphicsUnit.Point)
        Dim Font_Regular As New Font("Segoe UI", 10, FontStyle.Regular, GraphicsUnit.Point)

        Dim Alignment_Left As New StringFormat
        Alignment_Left.Alignment = StringAlignment.Near
        Alignment_Left.LineAlignment = StringAlignment.Center

        Dim Alignment_Center As New StringFormat
        Alignment_Center.Alignment = StringAlignment.Center
        Alignment_Center.LineAlignment = StringAlignment.Center

        Dim Brush_Header As New SolidBrush(Color.FromArgb(255, 220, 220, 220))
        Dim Brush_Border As New SolidBrush(Color.FromArgb(255, 200, 200, 200))
        Dim Brush_BG1 As New SolidBrush(Color.White)

        Dim Style_Header As New My_Table_Cell_Style_Class(Brush_Header, Font_Header, Alignment_Center)
        Dim Style_Col_Names As New My_Table_Cell_Style_Class(Brush_Border, Font_Regular, Alignment_Left)
        Dim Style_Col_Data As New My_Table_Cell_Style_Class(Brush_BG1, Font_Regular, Alignment_Left)
        Dim ts As My_Table_Setup_Class

        ' Every row uses this height, and New also uses it as the first gap between tables, before
        ' AutoSize places them with Margin instead.
        Dim CellHeight As Integer = 19


        TableLeft = 15
        TableTop = 15
        Margin = 15

        Dim Widths() As Integer = New Integer() {90, 130}
        ' Heights has one more entry than the row count passed to the setup (4 against 3), which
        ' matches a header row plus the three rows named at 56.
        Dim Heights() As Integer = New Integer() {CellHeight, CellHeight, CellHeight, CellHeight}
        ts = New My_Table_Setup_Class(Style_Header, Style_Col_Names, Style_Col_Data, TableLeft, TableTop, 2, 3, Widths, Heights)
        Tables(0) = New My_Table_Class(ts)
        Dim str() As String = {My.Resources.str_Splice_loss_must_be_less_than, My.Resources.str_Connector_loss_must_be_less_than, My.Resources.str_Reflectance_must_be_less_than}
        Tables(0).SetHeaderText(My.Resources.str_Event_Pass_Fail_Thresholds)
        Tables(0).SetColumnTexts(0, str)

        Widths = New Integer() {90, 130}
        Heights = New Integer() {CellHeight, CellHeight, CellHeight, CellHeight, CellHeight}
        ' This placement to the right of table 0 holds only until AutoSize recomputes the
        ' positions.
        ts = New My_Table_Setup_Class(Style_Header, Style_Col_Names, Style_Col_Data, Tables(0).settings.Right + CellHeight, TableTop, 2, 4, Widths, Heights)
        Tables(1) = New My_Table_Class(ts)
        str = {My.Resources.str_Link_length_must_be_less_than, My.Resources.str_Link_loss_must_be_less_than, My.Resources.str_Sys_ORL_must_be_greater_than, My.Resources.str_Link_attenuation_must_be_less_than}
        Tables(1).SetHeaderText(My.Resources.str_Link_Pass_Fail_Thresholds)
        Tables(1).SetColumnTexts(0, str)

        Widths = New Integer() {90, 130}
        Heights = New Integer() {CellHeight, CellHeight}
        ts = New My_Table_Setup_Class(Style_Header, Style_Col_Names, Style_Col_Data, TableLeft, Tables(1).settings.Bottom + CellHeight, 2, 1, Widths, Heights)
        Tables(2) = New My_Table_Class(ts)
        str = {My.Resources.str_End_of_fiber_if_loss_greater_than}
        Tables(2).SetHeaderText(My.Resources.str_Detection_Thresholds)
        Tables(2).SetColumnTexts(0, str)


        ' This replaces the provisional positions from 62 and 70 with Margin-spaced ones.
        AutoSize()

        ' Indexing is column first, then row, so cells(1)(0) is the data cell in the first row.
        Cells.SpliceLoss = Tables(0).cells(1)(0)
        Cells.ConnectorLoss = Tables(0).cells(1)(1)
        Cells.Reflectance = Tables(0).cells(1)(2)

        Cells.LinkLength = Tables(1).cells(1)(0)
        Cells.LinkLoss = Tables(1).cells(1)(1)
        Cells.SystemORL = Tables(1).cells(1)(2)
        Cells.Attenuation = Tables(1).cells(1)(3)

        Cells.EOF = Tables(2).cells(1)(0)
    End Sub

    Public Sub Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Tables(0).Draw(e)
        Tables(1).Draw(e)
        Tables(2).Draw(e)
    End Sub

    ''' <summary>
    ''' Invalidates only this cell's print rectangle on Tab_Measurements and then reflows all
    ''' tables, so one UpdateFromTrace can run AutoSize up to sixteen times.
    ''' </summary>
    Public Sub UpdateCell(ByRef cell As My_Table_Cell_Class, ByVal t As String)
        cell.text = t
        frmMain.Tab_Measurements.Invalidate(cell.rect_Print)
        AutoSize()
    End Sub

    ''' <summary>
    ''' Order matters. Table 2 is placed from table 1's bottom as it stands before table 1 is sized
    ''' in this call. Table 0 is widened to match table 2 before table 1 is placed Margin to its
    ''' right; for example, a table 0 right edge of 235 puts table 1 at left 250.
    ''' </summary>
    Public Sub AutoSize()
        Tables(0).AutoSize(TableLeft, TableTop)
        Tables(2).AutoSize(TableLeft, Tables(1).settings.Bottom + Margin)
        Tables(0).MatchWidth(Tables(2))
        Tables(1).AutoSize(Tables(0).settings.Right + Margin, TableTop)
    End Sub

    ''' <summary>
    ''' Uses whatever trace is primary at the moment of the call.
    ''' </summary>
    Public Sub Refresh()
        UpdateFromTrace(frmMain.OTDR.Graph.PrimaryTrace)
    End Sub

    Public Sub UpdateFromTrace(ByRef t As OTDR_Trace_Class)
        ' Blanking first means that any cell the chosen source does not set stays empty instead of
        ' keeping a value from an earlier trace.
        UpdateCell(Cells.SpliceLoss, "")
        UpdateCell(Cells.ConnectorLoss, "")
        UpdateCell(Cells.Reflectance, "")
        UpdateCell(Cells.LinkLength, "")
        UpdateCell(Cells.LinkLoss, "")
        UpdateCell(Cells.SystemORL, "")
        UpdateCell(Cells.Attenuation, "")
        UpdateCell(Cells.EOF, "")

        ' With no trace, the tables are repainted empty.
        If t Is Nothing Then
            frmMain.Tab_Thresholds.Refresh()
        Else
            ' A test standard takes priority. In this branch, reflectance, system ORL and EOF are
            ' never written, so they stay blank.
            If t.TestStandard IsNot Nothing Then

                ' "f2" fixes two decimals, so a limit of 0.3 shows as "0.30 dB".
                If t.TestStandard.maxSpliceLoss.Enabled = True Then UpdateCell(Cells.SpliceLoss, t.TestStandard.maxSpliceLoss.Value.ToString("f2") & " dB")
                If t.TestStandard.maxConnectorLoss.Enabled = True Then UpdateCell(Cells.ConnectorLoss, t.TestStandard.maxConnectorLoss.Value.ToString("f2") & " dB")
                If t.TestStandard.maxLength.Enabled = True Then UpdateCell(Cells.LinkLength, t.TestStandard.maxLength.Value.ToString("f2") & " Km")

                ' Wavelength is matched exactly in picometres, so 1550000 selects the 1550 limits.
                ' Any other value leaves attenuation and link loss blank.
                If t.WavelengthInPicometers = 850000 Then
                    If t.TestStandard.maxAttenuationAt850.Enabled = True Then UpdateCell(Cells.Attenuation, t.TestStandard.maxAttenuationAt850.Value.ToString("f2") & " dB/Km")
                    If t.TestStandard.maxLinkLossAt850.Enabled = True Then UpdateCell(Cells.LinkLoss, t.TestStandard.maxLinkLossAt850.Value.ToString("f2") & " dB")
                ElseIf t.WavelengthInPicometers = 1300000 Then
                    If t.TestStandard.maxAttenuationAt1300.Enabled = True Then UpdateCell(Cells.Attenuation, t.TestStandard.maxAttenuationAt1300.Value.ToString("f2") & " dB/Km")
                    If t.TestStandard.maxLinkLossAt1300.Enabled = True Then UpdateCell(Cells.LinkLoss, t.TestStandard.maxLinkLossAt1300.Value.ToString("f2") & " dB")
                ElseIf t.WavelengthInPicometers = 1310000 Then
                    If t.TestStandard.maxAttenuationAt1310.Enabled = True Then UpdateCell(Cells.Attenuation, t.TestStandard.maxAttenuationAt1310.Value.ToString("f2") & " dB/Km")
                    If t.TestStandard.maxLinkLossAt1310.Enabled = True Then UpdateCell(Cells.LinkLoss, t.TestStandard.maxLinkLossAt1310.Value.ToString("f2") & " dB")
                ElseIf t.WavelengthInPicometers = 1490000 Then
                    If t.TestStandard.maxAttenuationAt1490.Enabled = True Then UpdateCell(Cells.Attenuation, t.TestStandard.maxAttenuationAt1490.Value.ToString("f2") & " dB/Km")
                    If t.TestStandard.maxLinkLossAt1490.Enabled = True Then UpdateCell(Cells.LinkLoss, t.TestStandard.maxLinkLossAt1490.Value.ToString("f2") & " dB")
                ElseIf t.WavelengthInPicometers = 1550000 Then
                    If t.TestStandard.maxAttenuationAt1550.Enabled = True Then UpdateCell(Cells.Attenuation, t.TestStandard.maxAttenuationAt1550.Value.ToString("f2") & " dB/Km")
                    If t.TestStandard.maxLinkLossAt1550.Enabled = True Then UpdateCell(Cells.LinkLoss, t.TestStandard.maxLinkLossAt1550.Value.ToString("f2") & " dB")
                ElseIf t.WavelengthInPicometers = 1625000 Then
                    If t.TestStandard.maxAttenuationAt1625.Enabled = True Then UpdateCell(Cells.Attenuation, t.TestStandard.maxAttenuationAt1625.Value.ToString("f2") & " dB/Km")
                    If t.TestStandard.maxLinkLossAt1625.Enabled = True Then UpdateCell(Cells.LinkLoss, t.TestStandard.maxLinkLossAt1625.Value.ToString("f2") & " dB")
                End If

            ElseIf t.TrendData.TrendFile = True Then
                ' Trend data supplies the loss, length, attenuation and ORL limits. Reflectance
                ' and EOF are still read from the trace's Thresholds.
                If t.TrendData.SpliceLossEnabled = True Then UpdateCell(Cells.SpliceLoss, t.TrendData.SpliceLossMax.ToString("f2") & " dB")
                If t.TrendData.ConnectorLossEnabled = True Then UpdateCell(Cells.ConnectorLoss, t.TrendData.ConnectorLossMax.ToString("f2") & " dB")
                If t.TrendData.LinkLossEnabled = True Then UpdateCell(Cells.LinkLoss, t.TrendData.LinkLossMax.ToString("f2") & " dB")
                If t.TrendData.LengthEnabled = True Then UpdateCell(Cells.LinkLength, t.TrendData.LengthMax.ToString("f2") & " Km")
                If t.TrendData.AttenuationEnabled = True Then UpdateCell(Cells.Attenuation, t.TrendData.AttenuationMax.ToString("f2") & " dB/Km")
                If t.TrendData.SystemORLEnabled = True Then UpdateCell(Cells.SystemORL, t.TrendData.SystemORLMax.ToString("f2") & " dB")
                ' VB's And evaluates both Enabled and Valid, and the cell is written only when
                ' both are True.
                If t.Thresholds.Reflectance.Enabled = True And t.Thresholds.Reflectance.Valid = True Then UpdateCell(Cells.Reflectance, t.Thresholds.Reflectance.Value.ToString("f2") & " dBm")
                ' EOF is written without any Enabled or Valid check.
                UpdateCell(Cells.EOF, t.Thresholds.EOF.Value.ToString("f2") & " dB")


            Else
                ' Trace thresholds are used last. Here, a disabled or invalid splice, connector or
                ' reflectance limit leaves its cell blank.
                If t.Thresholds.SpliceLoss.Enabled = True And t.Thresholds.SpliceLoss.Valid = True Then UpdateCell(Cells.SpliceLoss, t.Thresholds.SpliceLoss.Value.ToString("f2") & " dB")
                If t.Thresholds.ConnectorLoss.Enabled = True And t.Thresholds.ConnectorLoss.Valid = True Then UpdateCell(Cells.ConnectorLoss, t.Thresholds.ConnectorLoss.Value.ToString("f2") & " dB")
                If t.Thresholds.Reflectance.Enabled = True And t.Thresholds.Reflectance.Valid = True Then UpdateCell(Cells.Reflectance, t.Thresholds.Reflectance.Value.ToString("f2") & " dBm")

                ' Unlike the event limits above, link loss shows "N/A" when it is disabled or
                ' invalid.
                If t.Thresholds.LinkLoss.Enabled = True And t.Thresholds.LinkLoss.Valid = True Then
                    UpdateCell(Cells.LinkLoss, t.Thresholds.LinkLoss.Value.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.LinkLoss, "N/A")
                End If

                If t.Thresholds.SystemORL.Enabled = True And t.Thresholds.SystemORL.Valid = True Then
                    UpdateCell(Cells.SystemORL, t.Thresholds.SystemORL.Value.ToString("f2") & " dB")
                Else
                    UpdateCell(Cells.SystemORL, "N/A")
                End If

                ' As in the trend branch, EOF is shown unconditionally.
                UpdateCell(Cells.EOF, t.Thresholds.EOF.Value.ToString("f2") & " dB")

            End If
            ' Repaints once after all the cell writes for this trace.
            frmMain.Tab_Thresholds.Refresh()
        End If
    End Sub

    Public Sub MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        ' Without a primary trace there is nothing to edit, so clicks are ignored.
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then Return
        ' Or evaluates all three hit tests, and a hit in any one of them qualifies.
        If Me.Tables(0).rect.Contains(e.X, e.Y) Or Me.Tables(1).rect.Contains(e.X, e.Y) Or Me.Tables(2).rect.Contains(e.X, e.Y) Then
            ' ToUpper makes the extension check case-insensitive, so "trace.sor" also opens the
            ' editor.
            If frmMain.OTDR.Graph.PrimaryTrace.FilePath.ToUpper.EndsWith(".SOR") Then
                Form_Threshold_Editor.Show()
            End If
        End If
    End Sub
End Class
