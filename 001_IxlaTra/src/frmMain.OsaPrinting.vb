' Keeps the OSA graph's scale, span and pass-limit text boxes in step with the graph, and prints a
' one-page OSA report. Any key released in these boxes reruns SpanScaleOrThresholdChange; scale
' and span edits also uncheck AutoSizeButton. BeginPrint resets the form-level print state before
' each print job. OSA_PrintDocument_PrintPage_NoStats draws the whole page in one call. It places
' a header box of job fields, then an image of OSA_Graph passed through the clipboard, then a
' two-column channel table built from OSAFileData.
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.DateTime
Imports System.IO.FileStream
Imports ZedGraph
Imports System.Drawing.Printing
Imports Ionic.Zip
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '=========================================================================
    '
    'Variables used by the printing functions
    '
    '=========================================================================
    '=========================================================================
    '
    'OSA Graph Settings
    '
    '=========================================================================

    Public Sub ScaleMinTextBox_Changed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ScaleMinTextBox.KeyUp
        'Values have changed, turn of auto-range
        AutoSizeButton.Checked = False
        ' The handler runs on KeyUp, so every released key, including arrows and half-typed
        ' entries, reruns SpanScaleOrThresholdChange after auto-size has been turned off.
        SpanScaleOrThresholdChange()
    End Sub
    Public Sub ScaleMaxTextBox_Changed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ScaleMaxTextBox.KeyUp
        'Values have changed, turn of auto-range
        AutoSizeButton.Checked = False
        SpanScaleOrThresholdChange()
    End Sub
    Public Sub SpanBeginTextBox_Changed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpanBeginTextBox.KeyUp
        ' Span edits also clear AutoSizeButton before the shared update, the same as the scale
        ' boxes.
        AutoSizeButton.Checked = False
        SpanScaleOrThresholdChange()
    End Sub
    Public Sub SpanEndTextBox_Changed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SpanEndTextBox.KeyUp
        AutoSizeButton.Checked = False
        SpanScaleOrThresholdChange()
    End Sub
    Public Sub PassMinTextBox_Changed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PassMinTextBox.KeyUp
        ' Pass-limit edits leave AutoSizeButton as it is and only rerun the shared update.
        SpanScaleOrThresholdChange()
    End Sub
    Public Sub PassMaxTextBox_Changed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PassMaxTextBox.KeyUp
        SpanScaleOrThresholdChange()
    End Sub


    '=========================================================================
    '
    'Print Functions
    '
    '=========================================================================
    Public Sub OSA_PrintDocument_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles OSA_PrintDocument.BeginPrint

        ' Builds the form-level StringFormat. The page handler below declares its own local
        ' StringFormat with the same name, so these settings do not reach that handler's text.
        oStringFormat = New StringFormat

        oStringFormat.Alignment = StringAlignment.Center
        oStringFormat.LineAlignment = StringAlignment.Center
        oStringFormat.Trimming = StringTrimming.EllipsisCharacter

        ' The counters are reset at the start of each print job, so a page handler starts again at
        ' page 1, row 0, with a fresh width sum.
        nTotalWidth = 0

        'Define the current page number
        nPageNo = 1
        NewPage = True
        nRowPos = 0

        'Define the total width of all columns in the Data Grid View
        For Each oColumn As DataGridViewColumn In Table.Columns
            If oColumn.Visible = True Then
                ' Each visible column adds its width less 5. For example, visible widths of 100,
                ' 80 and 60 give 95 + 75 + 55 = 225; hidden columns add nothing.
                nTotalWidth += oColumn.Width - 5
            End If
        Next
    End Sub

    Public Sub OSA_PrintDocument_PrintPage_NoStats(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim leftx As Integer
        Dim lefty As Integer
        Dim Vert As Integer
        Dim lefth As Integer
        Dim xmax As Integer

        leftx = e.MarginBounds.Left
        xmax = e.MarginBounds.Right
        lefty = e.MarginBounds.Top
        Vert = e.MarginBounds.Bottom

        ' All positions below come from the printer's margin rectangle. On a page whose margin
        ' height is 900, lefth is 900.
        lefth = Vert - lefty

        ' A pass-limit box that is empty or not numeric gives the limit of the pass band drawn,
        ' which keeps the last valid entry.
        Dim AmpMin As Object = If(IsNumeric(PassMinTextBox.Text), CDbl(PassMinTextBox.Text), PassArea.Location.Y - PassArea.Location.Height)
        Dim AmpMax As Object = If(IsNumeric(PassMaxTextBox.Text), CDbl(PassMaxTextBox.Text), PassArea.Location.Y)

        ' f8 is only disposed, never drawn with. All page text uses fsmall.
        Dim f8 As New Font("Times New Roman", 10, FontStyle.Regular, GraphicsUnit.Point)
        Dim fsmall As New Font("Ariel", 6, FontStyle.Regular, GraphicsUnit.Point)

        'This centers data type in a cell
        Dim oStringFormat As New StringFormat
        oStringFormat.Alignment = StringAlignment.Near
        oStringFormat.LineAlignment = StringAlignment.Center

        Dim Row_Height As Integer = 15
        ' Data_Height is one header row plus half the channels, at 15 units per row. With 40
        ' channels it is (20 + 1) * 15 = 315.
        Dim Data_Height As Integer = (OSAFileData.NumChannels / 2 + 1) * Row_Height

        Dim Cell_Length As Integer = 20
        Dim Cell_Height As Integer = 20
        Dim Avail_Vert As Object = lefth - Data_Height - Cell_Length
        Dim half_width As Integer = (xmax - leftx) / 2 - Cell_Height / 2
        Dim Min_Row_Height As Integer = 15
        Dim Max_Nr_Rows As Integer = 6  'With header and stats
        Dim Size_Row_Height As Integer

        ' The header box gets whatever height is left after the table, a 20-unit gap and six fixed
        ' rows, capped at 120. With lefth 900 and 40 channels, 900 - 315 - 20 = 565, and 565 - 90
        ' = 475 is cut to 120, so Back_Box_Height becomes 210.
        Size_Row_Height = CInt(Avail_Vert - (Min_Row_Height * Max_Nr_Rows))
        If Size_Row_Height > (Min_Row_Height * 8) Then
            Size_Row_Height = (Min_Row_Height * 8)
        End If

        ' half_pos splits the header box into two label columns. With a margin width of 650,
        ' half_width is 315 and the split sits about 158 from the left edge.
        Dim half_pos As Integer = leftx + half_width / 2

        'Back Round box
        Dim Back_Box_Height = Min_Row_Height * Max_Nr_Rows + Size_Row_Height
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(leftx, lefty, half_width, Back_Box_Height))
        ' The divider stops at the sixth row line, so the Notes row below it spans the full box
        ' width.
        e.Graphics.DrawLine(Pens.Black, half_pos, lefty, half_pos, lefty + Max_Nr_Rows * Min_Row_Height)

        'Draw Single Lines
        For c As Integer = 1 To Max_Nr_Rows
            e.Graphics.DrawLine(Pens.Black, leftx, lefty + Min_Row_Height * c, leftx + half_width, lefty + Min_Row_Height * c)
        Next

        ' Each field gets half of half_width. Long values are clipped at the cell edge rather than
        ' wrapping into the next row.
        e.Graphics.DrawString("Job: " + OSAFileData.HeaderData.Description, fsmall, Brushes.Black, New RectangleF(CSng(leftx + 2), CSng(lefty), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Operator: " + OSAFileData.HeaderData.OperatorName, fsmall, Brushes.Black, New RectangleF(CSng(half_pos + 2), CSng(lefty), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)

        e.Graphics.DrawString("Company: " + OSAFileData.HeaderData.Company, fsmall, Brushes.Black, New RectangleF(CSng(leftx + 2), CSng(lefty + Min_Row_Height * 1), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Customer: " + OSAFileData.HeaderData.Customer, fsmall, Brushes.Black, New RectangleF(CSng(half_pos + 2), CSng(lefty + Min_Row_Height * 1), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Model: " + OSAFileData.HeaderData.Model, fsmall, Brushes.Black, New RectangleF(CSng(leftx + 2), CSng(lefty + Min_Row_Height * 2), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Serial: " + OSAFileData.HeaderData.Serial, fsmall, Brushes.Black, New RectangleF(CSng(half_pos + 2), CSng(lefty + Min_Row_Height * 2), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Fiber ID: " + OSAFileData.HeaderData.FiberID, fsmall, Brushes.Black, New RectangleF(CSng(leftx + 2), CSng(lefty + Min_Row_Height * 3), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Cable ID: " + OSAFileData.HeaderData.CableID, fsmall, Brushes.Black, New RectangleF(CSng(half_pos + 2), CSng(lefty + Min_Row_Height * 3), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Fiber Type: " + OSAFileData.HeaderData.FiberType, fsmall, Brushes.Black, New RectangleF(CSng(leftx + 2), CSng(lefty + Min_Row_Height * 4), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("Cable Type: " + OSAFileData.HeaderData.CableType, fsmall, Brushes.Black, New RectangleF(CSng(half_pos + 2), CSng(lefty + Min_Row_Height * 4), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("From: " + OSAFileData.HeaderData.LocationFrom, fsmall, Brushes.Black, New RectangleF(CSng(leftx + 2), CSng(lefty + Min_Row_Height * 5), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        e.Graphics.DrawString("To: " + OSAFileData.HeaderData.LocationTo, fsmall, Brushes.Black, New RectangleF(CSng(half_pos + 2), CSng(lefty + Min_Row_Height * 5), CSng(half_width / 2), CSng(Min_Row_Height)), oStringFormat)
        ' Notes sits in row 6, just under the last ruled line. It is given the full header width
        ' but still only one row's height.
        e.Graphics.DrawString("Notes: " + OSAFileData.HeaderData.Notes, fsmall, Brushes.Black, New RectangleF(CSng(leftx + 2), CSng(lefty + Min_Row_Height * 6), CSng(half_width), CSng(Min_Row_Height)), oStringFormat)

        '===========================================================================================================================================================
        'Put in OSA Graph

        Dim orig_rect As RectangleF = Me.OSA_Graph.MasterPane.Rect

        ' The pane is resized to fit the right half of the page before styling. The original
        ' rectangle is saved first, so the on-screen layout can be put back after the copy.
        Me.OSA_Graph.MasterPane.ReSize(e.Graphics, New RectangleF(Me.OSA_Graph.Location.X, Me.OSA_Graph.Location.Y, half_width - 10, Back_Box_Height - 5))

        Me.OSA_Graph.GraphPane.Chart.Fill.IsVisible = False
        Me.OSA_Graph.GraphPane.Border.Style = Drawing2D.DashStyle.Solid
        Me.OSA_Graph.GraphPane.Border.Width = 1
        Me.OSA_Graph.GraphPane.XAxis.IsVisible = False
        Me.OSA_Graph.GraphPane.YAxis.MajorTic.IsAllTics = False
        Me.OSA_Graph.GraphPane.YAxis.Scale.FontSpec.FontColor = Color.Transparent
        Me.OSA_Graph.GraphPane.YAxis.Scale.FontSpec.Size = 1
        Me.OSA_Graph.GraphPane.YAxis.Scale.MinorStep = 1000
        Me.OSA_Graph.GraphPane.Margin.Top = 0
        Me.OSA_Graph.GraphPane.Margin.Bottom = 0
        Me.OSA_Graph.GraphPane.Margin.Left = -8
        Me.OSA_Graph.GraphPane.Margin.Right = 0

        ' Every GraphObj is hidden, then PassArea alone is shown, so only the pass band appears in
        ' the printed image. Only the pane rectangle and the chart fill are set back afterwards;
        ' the axis, border, margin and object visibility changes stay on the on-screen graph.
        For Each m As GraphObj In Me.OSA_Graph.GraphPane.GraphObjList
            m.IsVisible = False
        Next

        PassArea.IsVisible = True

        ' AxisChange recomputes the scale for the new size and visibility. It has to run before
        ' Copy, or the image would use the old layout.
        Me.OSA_Graph.GraphPane.AxisChange()

        Me.OSA_Graph.Copy(False)

        Me.OSA_Graph.MasterPane.ReSize(e.Graphics, orig_rect)
        Me.OSA_Graph.GraphPane.Chart.Fill.IsVisible = True

        ' The image is drawn at its own pixel size, top-aligned with the header box and
        ' right-aligned to the margin.
        e.Graphics.DrawImage(My.Computer.Clipboard.GetImage, xmax - half_width, lefty)

        '===========================================================================================================================================================
        'Setup Data Table

        Dim dheight = 15
        Dim dwidth As Integer = xmax - leftx - Cell_Length
        ' Two tables share the width, with a Cell_Length gap between them. With a margin width of
        ' 650, each table is 315 wide and the right one starts at leftx + 335.
        Dim dcolw As Integer = CInt(dwidth / 2)

        Dim Chan_LCol_Left As Integer = leftx
        Dim Chan_LCol_Left_Off As Integer = Chan_LCol_Left + dcolw
        Dim Chan_RCol_Left As Integer = leftx + dcolw + Cell_Length
        Dim Chan_RCol_Left_Off As Integer = Chan_RCol_Left + dcolw
        Dim ytop As Integer = lefty + Back_Box_Height + Cell_Length

        Dim ybottom As Integer = ytop + Data_Height
        ' The four columns split a table 16/28/28/28. With dcolw 315, the widths are 50, 88, 88
        ' and 88, so the column lines fall at 50, 138 and 226.
        Dim cw1 As Integer = CInt(dcolw * 0.16)
        Dim cw2 As Integer = CInt(dcolw * 0.28)
        Dim cw3 As Integer = CInt(dcolw * 0.28)
        Dim cw4 As Integer = CInt(dcolw * 0.28)

        Dim col1 = cw1
        Dim col2 = col1 + cw2
        Dim col3 = col2 + cw3

        oStringFormat.Alignment = StringAlignment.Center

        Dim headBrush As New SolidBrush(Color.FromArgb(224, 223, 227))
        e.Graphics.FillRectangle(headBrush, New Rectangle(Chan_LCol_Left, ytop, dcolw, Row_Height))
        e.Graphics.FillRectangle(headBrush, New Rectangle(Chan_RCol_Left, ytop, dcolw, Row_Height))
        headBrush.Dispose()

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(Chan_LCol_Left, ytop, dcolw, Data_Height))
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(Chan_RCol_Left, ytop, dcolw, Data_Height))

        'Horizontal Lines
        For i As Integer = 1 To (CInt(OSAFileData.NumChannels / 2 + 1))
            e.Graphics.DrawLine(Pens.Black, Chan_LCol_Left, ytop + Row_Height * i, Chan_LCol_Left_Off, ytop + Row_Height * i)
            e.Graphics.DrawLine(Pens.Black, Chan_RCol_Left, ytop + Row_Height * i, Chan_RCol_Left_Off, ytop + Row_Height * i)
        Next

        e.Graphics.DrawLine(Pens.Black, Chan_LCol_Left + col1, ytop, Chan_LCol_Left + col1, ybottom)
        e.Graphics.DrawLine(Pens.Black, Chan_RCol_Left + col1, ytop, Chan_RCol_Left + col1, ybottom)

        e.Graphics.DrawLine(Pens.Black, Chan_LCol_Left + col2, ytop, Chan_LCol_Left + col2, ybottom)
        e.Graphics.DrawLine(Pens.Black, Chan_RCol_Left + col2, ytop, Chan_RCol_Left + col2, ybottom)

        e.Graphics.DrawLine(Pens.Black, Chan_LCol_Left + col3, ytop, Chan_LCol_Left + col3, ybottom)
        e.Graphics.DrawLine(Pens.Black, Chan_RCol_Left + col3, ytop, Chan_RCol_Left + col3, ybottom)

        e.Graphics.DrawString("Channel", fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left), CSng(ytop), CSng(cw1), CSng(Row_Height)), oStringFormat)
        e.Graphics.DrawString("Channel", fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left), CSng(ytop), CSng(cw1), CSng(Row_Height)), oStringFormat)

        e.Graphics.DrawString("Wavelength", fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left + col1), CSng(ytop), CSng(cw2), CSng(Row_Height)), oStringFormat)
        e.Graphics.DrawString("Wavelength", fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left + col1), CSng(ytop), CSng(cw2), CSng(Row_Height)), oStringFormat)
        e.Graphics.DrawString("Frequency", fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left + col2), CSng(ytop), CSng(cw3), CSng(Row_Height)), oStringFormat)
        e.Graphics.DrawString("Frequency", fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left + col2), CSng(ytop), CSng(cw3), CSng(Row_Height)), oStringFormat)
        e.Graphics.DrawString("Power", fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left + col3), CSng(ytop), CSng(cw4), CSng(Row_Height)), oStringFormat)
        e.Graphics.DrawString("Power", fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left + col3), CSng(ytop), CSng(cw4), CSng(Row_Height)), oStringFormat)

        ' Each row pairs channel cur on the left with channel cur + Half_Chan on the right, where
        ' Half_Chan is NumChannels/2 rounded up.
        ' With 40 channels, the left column shows 1–20 and the right shows 21–40. Data is read
        ' from index 1 up to NumChannels.
        Dim Half_Chan As Integer = OSAFileData.NumChannels - OSAFileData.NumChannels \ 2
        Dim passPen As New Pen(Color.FromArgb(0, 255, 0))
        For cur As Integer = 1 To Half_Chan
            Dim rcur As Integer = cur + Half_Chan
            ' For an odd count the last right cell has no channel. With 41 channels, Half_Chan is
            ' 21, and row 21 would need channel 42, so its right cells stay blank.
            Dim HasRight As Boolean = rcur <= OSAFileData.NumChannels
            If OSAFileData.ITUChannels Then
                ' With ITU channels on, the label is the ITU number returned by
                ' OSA_ArbitraryToITUChannelNum, shown with one decimal and no grouping. Otherwise
                ' the plain index is printed.
                e.Graphics.DrawString(FormatNumber(OSA_ArbitraryToITUChannelNum(cur), 1, TriState.False, TriState.False, TriState.False), fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left), CSng(ytop + Row_Height * cur), CSng(cw1), CSng(Row_Height)), oStringFormat)
                If HasRight Then e.Graphics.DrawString(FormatNumber(OSA_ArbitraryToITUChannelNum(rcur), 1, TriState.False, TriState.False, TriState.False), fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left), CSng(ytop + Row_Height * cur), CSng(cw1), CSng(Row_Height)), oStringFormat)
            Else
                e.Graphics.DrawString(CStr(cur), fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left), CSng(ytop + Row_Height * cur), CSng(cw1), CSng(Row_Height)), oStringFormat)
                If HasRight Then e.Graphics.DrawString(CStr(rcur), fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left), CSng(ytop + Row_Height * cur), CSng(cw1), CSng(Row_Height)), oStringFormat)
            End If
            ' Wavelength is the speed of light in km/s divided by the stored frequency, which
            ' turns a frequency in THz into nanometres. For example, 193.1 gives 1552.52.
            e.Graphics.DrawString((299792.458 / OSAFileData.Frequency(cur)).ToString("f2"), fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left + col1), CSng(ytop + Row_Height * cur), cw2, CSng(Row_Height)), oStringFormat)
            If HasRight Then e.Graphics.DrawString((299792.458 / OSAFileData.Frequency(rcur)).ToString("f2"), fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left + col1), CSng(ytop + Row_Height * cur), cw2, CSng(Row_Height)), oStringFormat)
            e.Graphics.DrawString(OSAFileData.Frequency(cur).ToString("f2"), fsmall, Brushes.Black, New RectangleF(CSng(Chan_LCol_Left + col2), CSng(ytop + Row_Height * cur), CSng(cw3), CSng(Row_Height)), oStringFormat)
            If HasRight Then e.Graphics.DrawString(OSAFileData.Frequency(rcur).ToString("f2"), fsmall, Brushes.Black, New RectangleF(CSng(Chan_RCol_Left + col2), CSng(ytop + Row_Height * cur), CSng(cw3), CSng(Row_Height)), oStringFormat)

            Dim rect As Rectangle = New Rectangle(Chan_LCol_Left + col3 + 1, ytop + Row_Height * cur + 1, cw4 - 1, Row_Height - 2)
            ' The check against the displayed axis minimum comes first. A reading below the
            ' visible scale prints as grey "< min" and is never boxed, even if it lies inside the
            ' pass limits.
            If OSAFileData.GraphDataY(cur) < OSA_Graph.GraphPane.YAxis.Scale.Min Then
                e.Graphics.DrawString("< " + (OSA_Graph.GraphPane.YAxis.Scale.Min).ToString("f2"), fsmall, Brushes.Gray, rect, oStringFormat)
            ElseIf OSAFileData.GraphDataY(cur) > AmpMin And OSAFileData.GraphDataY(cur) < AmpMax Then
                e.Graphics.DrawString(OSAFileData.GraphDataY(cur).ToString("f2"), fsmall, Brushes.Black, rect, oStringFormat)
                e.Graphics.DrawRectangle(passPen, rect)
            Else
                e.Graphics.DrawString(OSAFileData.GraphDataY(cur).ToString("f2"), fsmall, Brushes.Black, rect, oStringFormat)
            End If

            If HasRight Then
                ' The right-hand cell repeats the same three cases for channel rcur. A pass
                ' reading here gets a second, inner green rectangle one unit inside the first.
                rect = New Rectangle(Chan_RCol_Left + col3 + 1, ytop + Row_Height * cur + 1, cw4 - 1, Row_Height - 2)
                If OSAFileData.GraphDataY(rcur) < OSA_Graph.GraphPane.YAxis.Scale.Min Then
                    e.Graphics.DrawString("< " + (OSA_Graph.GraphPane.YAxis.Scale.Min).ToString("f2"), fsmall, Brushes.Gray, rect, oStringFormat)
                ElseIf OSAFileData.GraphDataY(rcur) > AmpMin And OSAFileData.GraphDataY(rcur) < AmpMax Then
                    e.Graphics.DrawString(OSAFileData.GraphDataY(rcur).ToString("f2"), fsmall, Brushes.Black, rect, oStringFormat)
                    e.Graphics.DrawRectangle(passPen, rect)
                    rect = New Rectangle(Chan_RCol_Left + col3 + 2, ytop + Row_Height * cur + 2, cw4 - 3, Row_Height - 4)
                    e.Graphics.DrawRectangle(passPen, rect)
                Else
                    e.Graphics.DrawString(OSAFileData.GraphDataY(rcur).ToString("f2"), fsmall, Brushes.Black, rect, oStringFormat)
                End If
            End If

        Next
        ' The pen and fonts are created on each page call, so they are disposed here before the
        ' handler returns.
        passPen.Dispose()
        f8.Dispose()
        fsmall.Dispose()

        ' The whole report fits on one page, so printing ends after this single call.
        e.HasMorePages = False
    End Sub
End Class
