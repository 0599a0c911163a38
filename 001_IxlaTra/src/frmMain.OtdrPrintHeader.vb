' Draws sections of an OTDR trace report onto a print page: a general-information table with a
' pass/fail badge and an optional connector image, a parameters and results overview, and an event
' schematic. Each method takes the shared Struct_PrintVars by reference and starts drawing at
' printVars.cursor.Y. It then moves the cursor below what it drew and sets its own flag in
' printVars.printed, so the next section continues underneath. Fonts and the trace to report come
' from printVars. Header fields, notes, launch location, link loss and ORL are read from
' OTDR.Graph.PrimaryTrace.
Imports System.Runtime.InteropServices
Imports ZedGraph
Imports System.IO.Ports
Imports System.Drawing.Printing
Imports Ionic.Zip

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the general-information block: the pass/fail badge in the top margin, a bordered table
    ''' of twelve header fields and a notes box three rows tall. When the scope tab holds an image,
    ''' that image is framed at the right edge and the table is narrowed by 300 pixels to make room.
    ''' It sets printVars.cellHeight, leaves printVars.cursor.Y 30 pixels below the notes box and
    ''' sets printed.header.
    ''' </summary>
    Public Sub OTDR_PrintHeader(ByVal e As PrintPageEventArgs, ByRef printVars As Struct_PrintVars)

        ' Order matters: after the first full-width rows the loops print the rest in pairs, so
        ' each even index fills a left cell and the following index fills the right cell of the
        ' same row.
        Dim fields As String() = New String(11) {"Company Name: " & OTDR.Graph.PrimaryTrace.Header.Company,
                                                 "Customer: " & OTDR.Graph.PrimaryTrace.Header.Customer,
                                                 "Test Date: " & OTDR.Graph.PrimaryTrace.Header.TestDate,
                                                 "Operator: " & OTDR.Graph.PrimaryTrace.Header.OperatorName,
                                                 "Model Number: " & OTDR.Graph.PrimaryTrace.Header.ModelNumber,
                                                 "Fiber Type: " & OTDR.Graph.PrimaryTrace.Header.FiberType,
                                                 "Serial Number: " & OTDR.Graph.PrimaryTrace.Header.SerialNumber,
                                                 "Cable Type: " & OTDR.Graph.PrimaryTrace.Header.CableType,
                                                 "Cable ID: " & OTDR.Graph.PrimaryTrace.Header.CableID,
                                                 "Location From: " & OTDR.Graph.PrimaryTrace.Header.LocationFrom,
                                                 "Fiber ID: " & OTDR.Graph.PrimaryTrace.Header.FiberID,
                                                 "Location To: " & OTDR.Graph.PrimaryTrace.Header.LocationTo}

        Dim startX As Integer = e.MarginBounds.Left
        Dim startY As Integer = printVars.cursor.Y - 30
        ' offset is half the margin width; without an image it is the width of each paired column,
        ' and with an image each column is offset - 150, half of what is left beside the 300-pixel
        ' image strip. For example, a 650-pixel margin width gives 325-pixel columns, or 175 with
        ' an image.
        Dim offset As Double = (e.MarginBounds.Right - e.MarginBounds.Left) / 2

        ' Together with the 30 subtracted at the start, the subtitle sits 40 pixels below the
        ' incoming cursor, and after the next step the first table row starts 70 below it.
        startY = startY + 70

        'subtitle attributes table
        e.Graphics.DrawString("General Information", printVars.subtitleFont, Brushes.Black, startX, startY)
        startY = startY + 30

        'show pass or fail
        If printVars.trace.Pass Then
            ' The badge sits in the top margin, outside MarginBounds, and is drawn twice: first in
            ' black, shifted one pixel right and down, then in colour over it, which gives a drop
            ' shadow. "Fail" starts 30 pixels further right than "Pass".
            e.Graphics.DrawString("Pass", printVars.titleFont, Brushes.Black, e.MarginBounds.Right - 99, e.MarginBounds.Top - 49)
            e.Graphics.DrawString("Pass", printVars.titleFont, Brushes.Green, e.MarginBounds.Right - 100, e.MarginBounds.Top - 50)
        Else
            e.Graphics.DrawString("Fail", printVars.titleFont, Brushes.Black, e.MarginBounds.Right - 69, e.MarginBounds.Top - 49)
            e.Graphics.DrawString("Fail", printVars.titleFont, Brushes.Red, e.MarginBounds.Right - 70, e.MarginBounds.Top - 50)
        End If

        'attributes table
        printVars.cellHeight = e.Graphics.MeasureString(fields(0), printVars.printFont, e.MarginBounds.Width).Height + 7
        ' cellHeight is the measured height of the first field plus 7 pixels, so a 14-pixel text
        ' height gives 21-pixel rows; every row below uses it. The cell font is a regular-style
        ' copy of the print font and is disposed at the end.
        Dim cellFont As New Font(printVars.printFont, FontStyle.Regular)

        ' The image branch puts the "Connector Image" subtitle right-aligned at the right margin,
        ' on the same line as "General Information" (cursor.Y + 40). Its 300 x 228 frame has its
        ' top level with the first table row.
        If OTDR.ScopeTab.ScopeImage.Image IsNot Nothing Then
            Dim img As Image = OTDR.ScopeTab.ScopeImage.Image
            Dim w As Integer = img.Width
            Dim h As Integer = img.Height

            Dim format As New StringFormat()
            format.Alignment = StringAlignment.Far
            e.Graphics.DrawString("Connector Image", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Right, printVars.cursor.Y + 40, format)

            ' Three size cases: a 296 x 220 image is drawn unscaled; a 240 x 228 image is squeezed
            ' to 240 x 220 and placed at Right - 274, 26 pixels further right than the others; any
            ' other size is stretched to 296 x 220. All three get the same 300 x 228 frame.
            If w = 296 And h = 220 Then
                e.Graphics.DrawImage(img, e.MarginBounds.Right - 300, startY)
                ' The white 10 x 250 strip starts exactly at the right margin and paints over the
                ' band just outside it beside the frame.
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, startY, 10, 250))
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, startY, 300, 228))

            ElseIf w = 240 And h = 228 Then

                ' Scaling goes through a temporary bitmap; its Graphics is disposed after the
                ' copy, and the bitmap is disposed once it has been drawn to the page.
                Dim resized As New Bitmap(240, 220)
                Dim g As Graphics = Graphics.FromImage(resized)
                g.DrawImage(img, 0, 0, resized.Width, resized.Height)
                g.Dispose()

                e.Graphics.DrawImage(resized, e.MarginBounds.Right - 274, startY)
                resized.Dispose()
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, startY, 10, 250))
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, startY, 300, 228))
            Else
                Dim resized As New Bitmap(296, 220)
                Dim g As Graphics = Graphics.FromImage(resized)
                g.DrawImage(img, 0, 0, resized.Width, resized.Height)
                g.Dispose()

                e.Graphics.DrawImage(resized, e.MarginBounds.Right - 300, startY)
                resized.Dispose()
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, startY, 10, 250))
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, startY, 300, 228))
            End If

            ' With an image, rows span the margin width minus the 300-pixel image strip, and
            ' fields 0 to 3 each get a full-width row.
            For i As Short = 0 To 3
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, startY, e.MarginBounds.Right - e.MarginBounds.Left - 300, printVars.cellHeight))
                e.Graphics.DrawString(fields(i), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, startY + 3, (e.MarginBounds.Right - e.MarginBounds.Left - 300), printVars.cellHeight))
                startY = startY + printVars.cellHeight
            Next
            ' j is also incremented inside the body, so together with the loop's own step it
            ' advances by 2. It takes the values 4, 6, 8 and 10, printing pairs (4,5), (6,7),
            ' (8,9) and (10,11) on four rows. Any change to the bound or to the field count must
            ' keep j + 1 within index 11.
            For j As Short = 4 To 10
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, startY, CInt(offset - 150), printVars.cellHeight))
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + offset - 150, startY, CInt(offset - 150), printVars.cellHeight))
                e.Graphics.DrawString(fields(j), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, startY + 3, offset - 150, printVars.cellHeight))
                startX = startX + offset - 150
                e.Graphics.DrawString(fields(j + 1), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + offset - 150 + 2, startY + 3, offset - 150, printVars.cellHeight))
                startX = e.MarginBounds.Left
                startY = startY + printVars.cellHeight
                j = j + 1
            Next
            ' Make another for notes
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, startY, e.MarginBounds.Right - e.MarginBounds.Left - 300, printVars.cellHeight * 3 - 3))
            ' The notes are wrapped inside a box three rows tall minus 3 pixels, in the same
            ' narrowed width as the table.
            e.Graphics.DrawString(OTDR.Graph.PrimaryTrace.Header.Notes, cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, startY + 3, e.MarginBounds.Right - e.MarginBounds.Left - 300, printVars.cellHeight * 3 - 3))

            ' startY stops 5 pixels short of the notes box bottom; the stored cursor is finally
            ' set after the branches, as startY + 30.
            startY = startY + (printVars.cellHeight * 3 - 5)
            printVars.cursor.Y = startY + 23

        Else

            ' Without an image, rows use the full margin width: fields 0 and 1 get their own rows
            ' and the remaining ten are paired.
            For i As Short = 0 To 1
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, startY, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight))
                e.Graphics.DrawString(fields(i), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, startY + 3, (e.MarginBounds.Right - e.MarginBounds.Left), printVars.cellHeight))
                startY = startY + printVars.cellHeight
            Next
            ' As in the image branch, the extra j = j + 1 makes j run 2, 4, 6, 8, 10, which gives
            ' five paired rows ending with fields 10 and 11.
            For j As Short = 2 To 10
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, startY, CInt(offset), printVars.cellHeight))
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + offset, startY, CInt(offset), printVars.cellHeight))
                e.Graphics.DrawString(fields(j), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, startY + 3, offset, printVars.cellHeight))
                startX = startX + offset
                e.Graphics.DrawString(fields(j + 1), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + offset + 2, startY + 3, offset, printVars.cellHeight))
                startX = e.MarginBounds.Left
                startY = startY + printVars.cellHeight
                j = j + 1
            Next
            ' Make another for notes
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, startY, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight * 3))
            ' Full-width notes box, three rows tall, without the 3-pixel trim used in the image
            ' branch.
            e.Graphics.DrawString(OTDR.Graph.PrimaryTrace.Header.Notes, cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, startY + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight * 3))
            startY = startY + (printVars.cellHeight * 3 - 5)
        End If


        ' Adds a 30-pixel gap between the notes box and the next section, which starts at the
        ' stored cursor.
        startY = startY + 30
        printVars.cursor.Y = startY


        ' Only cellFont was created here, so it is the only font disposed; the fonts held in
        ' printVars are left alone.
        cellFont.Dispose()
        printVars.printed.header = True
    End Sub
    ''' <summary>
    ''' Draws two side-by-side tables of four 20-pixel rows, trace parameters on the left and
    ''' pass/fail thresholds on the right, then a three-row results table. The cursor moves down 30
    ''' + 100 + 30 + 80 = 240 pixels in all, and printed.overview is set.
    ''' </summary>
    Public Sub OTDR_PrintOverview(ByVal e As PrintPageEventArgs, ByRef printVars As Struct_PrintVars)

        Dim midX As Integer = e.MarginBounds.Left + Convert.ToInt32((e.MarginBounds.Right - e.MarginBounds.Left) / 2)
        ' The printable width is cut into five columns. Each table spans two of them (label and
        ' value) and the middle one stays empty as a gap. x6 is the right margin itself, so
        ' rounding in colWidth only changes the last column. For example, a width of 650 gives
        ' colWidth 130 and edges at Left + 0, 130, 260, 390, 520 and 650.
        Dim colWidth As Integer = Convert.ToInt32((e.MarginBounds.Right - e.MarginBounds.Left) / 5)
        Dim x1 As Integer = e.MarginBounds.Left
        Dim x2 As Integer = x1 + colWidth
        Dim x3 As Integer = x2 + colWidth
        Dim x4 As Integer = x3 + colWidth
        Dim x5 As Integer = x4 + colWidth
        Dim x6 As Integer = e.MarginBounds.Right
        Dim format As StringFormat

        format = New StringFormat()
        ' Far alignment, with the right margin as the x position, right-aligns the "Pass/Fail
        ' Parameters" subtitle against the margin.
        format.Alignment = StringAlignment.Far

        'parameters overview
        e.Graphics.DrawString("Trace Parameters", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
        e.Graphics.DrawString("Pass/Fail Parameters", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Right, printVars.cursor.Y, format)
        printVars.cursor.Y += 30
        'draw cells
        'draw row side
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(x1, printVars.cursor.Y, x3 - x1, 80))
        ' The frame is 80 high, and lines at +20, +40 and +60 split it into four 20-pixel rows.
        ' Text is drawn 3 pixels below each row top and 5 pixels in from the column edge.
        e.Graphics.DrawLine(Pens.Black, x1, printVars.cursor.Y + 20, x3, printVars.cursor.Y + 20)
        e.Graphics.DrawLine(Pens.Black, x1, printVars.cursor.Y + 40, x3, printVars.cursor.Y + 40)
        e.Graphics.DrawLine(Pens.Black, x1, printVars.cursor.Y + 60, x3, printVars.cursor.Y + 60)
        ' draw col line
        e.Graphics.DrawLine(Pens.Black, x2, printVars.cursor.Y, x2, printVars.cursor.Y + 80)
        ' draw row side
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(x4, printVars.cursor.Y, x6 - x4, 80))
        e.Graphics.DrawLine(Pens.Black, x4, printVars.cursor.Y + 20, x6, printVars.cursor.Y + 20)
        e.Graphics.DrawLine(Pens.Black, x4, printVars.cursor.Y + 40, x6, printVars.cursor.Y + 40)
        e.Graphics.DrawLine(Pens.Black, x4, printVars.cursor.Y + 60, x6, printVars.cursor.Y + 60)
        ' draw col line
        e.Graphics.DrawLine(Pens.Black, x5, printVars.cursor.Y, x5, printVars.cursor.Y + 80)
        ' fill in cell text
        If Util.isStandardWavelength(printVars.trace.WavelengthInPicometers) Then
            e.Graphics.DrawString("Wavelength", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 3)
        Else
            e.Graphics.DrawString("Channel", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 3)
        End If
        e.Graphics.DrawString("Pulse Width", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 23)
        e.Graphics.DrawString("Range", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 43)
        e.Graphics.DrawString("Averages", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 63)
        e.Graphics.DrawString("Link Loss Threshold", printVars.printFont, Brushes.Black, x4 + 5, printVars.cursor.Y + 3)
        e.Graphics.DrawString("System ORL Threshold", printVars.printFont, Brushes.Black, x4 + 5, printVars.cursor.Y + 23)
        e.Graphics.DrawString("Loss Threshold", printVars.printFont, Brushes.Black, x4 + 5, printVars.cursor.Y + 43)
        e.Graphics.DrawString("Reflectance Threshold", printVars.printFont, Brushes.Black, x4 + 5, printVars.cursor.Y + 63)

        ' Fill in actual values
        If Util.isStandardWavelength(printVars.trace.WavelengthInPicometers) Then
            e.Graphics.DrawString(printVars.trace.WavelengthString, printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 3)
        Else

            ' For a non-standard wavelength the value is the channel string from Util, followed by
            ' the wavelength string in parentheses.
            Dim temp As String
            temp = Util.DWDMWavelengthInPicometersToChannelAsString(printVars.trace.WavelengthInPicometers)

            temp = temp & " (" & printVars.trace.WavelengthString & ")"

            e.Graphics.DrawString(temp, printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 3)
        End If
        e.Graphics.DrawString(printVars.trace.PulseWidthString, printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 23)
        e.Graphics.DrawString(printVars.trace.RangeString, printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 43)
        e.Graphics.DrawString(printVars.trace.CurrentAverage, printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 63)
        ' Each threshold is printed with a comparison sign and " dB": "<" for link loss, splice
        ' loss (shown as "Loss Threshold") and reflectance, and ">" for system ORL.
        e.Graphics.DrawString("< " + printVars.trace.Thresholds.LinkLoss.Value.ToString + " dB", printVars.printFont, Brushes.Black, x5 + 5, printVars.cursor.Y + 3)
        e.Graphics.DrawString("> " + printVars.trace.Thresholds.SystemORL.Value.ToString + " dB", printVars.printFont, Brushes.Black, x5 + 5, printVars.cursor.Y + 23)
        e.Graphics.DrawString("< " + printVars.trace.Thresholds.SpliceLoss.Value.ToString + " dB", printVars.printFont, Brushes.Black, x5 + 5, printVars.cursor.Y + 43)
        e.Graphics.DrawString("< " + printVars.trace.Thresholds.Reflectance.Value.ToString + " dB", printVars.printFont, Brushes.Black, x5 + 5, printVars.cursor.Y + 63)

        ' Covers the 80-pixel tables plus a 20-pixel gap.
        printVars.cursor.Y += 100

        'section overview
        e.Graphics.DrawString("Results Overview", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
        printVars.cursor.Y += 30
        ' draw cells
        ' draw row side
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(x1, printVars.cursor.Y, x3 - x1, 60))
        ' Uses the same 20-pixel row grid, with three rows in the left two columns only.
        e.Graphics.DrawLine(Pens.Black, x1, printVars.cursor.Y + 20, x3, printVars.cursor.Y + 20)
        e.Graphics.DrawLine(Pens.Black, x1, printVars.cursor.Y + 40, x3, printVars.cursor.Y + 40)
        ' draw col line
        e.Graphics.DrawLine(Pens.Black, x2, printVars.cursor.Y, x2, printVars.cursor.Y + 60)
        ' fill in cell text
        e.Graphics.DrawString("Total Length", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 3)
        e.Graphics.DrawString("Link Loss", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 23)
        e.Graphics.DrawString("System ORL", printVars.printFont, Brushes.Black, x1 + 5, printVars.cursor.Y + 43)


        ' Length is printVars.trace's link distance minus the primary trace's launch location,
        ' converted from kilometres to the current unit. It is printed with three decimals and
        ' that unit's suffix; for example, 5.250 km minus a 0.150 km launch gives 5.100 km before
        ' conversion.
        e.Graphics.DrawString(UoM.Convert_FromKilometers_ToCurrent(printVars.trace.Link.DistanceInKilometers - OTDR.Graph.PrimaryTrace.GetLaunchLocationInKm).ToString("f3") + UoM.Get_Printable_Suffix(UoM.GetCurrent()), printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 3)
        ' Loss (three decimals) and ORL (two decimals) are read from the primary trace's link, and
        ' "dB" is appended with no space.
        e.Graphics.DrawString(OTDR.Graph.PrimaryTrace.Link.Loss.ToString("f3") + "dB", printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 23)
        e.Graphics.DrawString(OTDR.Graph.PrimaryTrace.Link.ORL.ToString("f2") + "dB", printVars.printFont, Brushes.Black, x2 + 5, printVars.cursor.Y + 43)

        ' Covers the 60-pixel table plus a 20-pixel gap before the next section.
        printVars.cursor.Y += 80

        printVars.printed.overview = True
    End Sub
    ''' <summary>
    ''' Draws the event schematic under a subtitle, using a Class_OTDR_Schematic_Tab built from
    ''' printVars.trace and positioned at the left margin and the current cursor.
    ''' </summary>
    Public Sub OTDR_PrintSchematic(ByVal e As PrintPageEventArgs, ByRef printVars As Struct_PrintVars)

        Dim bottom As Integer

        ' With an empty event list nothing is drawn, not even the subtitle. The section is still
        ' flagged as printed and the cursor is left unchanged.
        If ListView_EventList.Items.Count = 0 Then
            printVars.printed.schematic = True
            Exit Sub
        End If

        Dim graphic As New Class_OTDR_Schematic_Tab

        e.Graphics.DrawString("Schematic", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
        printVars.cursor.Y += 30

        ' The draw area is the margin width, and the height left between the cursor (already below
        ' the subtitle) and the bottom margin.
        graphic.drawAreaWidth = e.MarginBounds.Right - e.MarginBounds.Left
        graphic.drawAreaHeight = e.MarginBounds.Bottom - printVars.cursor.Y

        graphic.CreateFromTrace(printVars.trace, e.MarginBounds.Left, printVars.cursor.Y)

        ' bottom ends as the Bottom of the last item enumerated, not necessarily the lowest one.
        ' If items is empty, bottom stays 0 and the cursor becomes 20.
        For Each item As Class_OTDR_Schematic_Tab.SchematicItem In graphic.items
            item.Draw(e.Graphics)
            bottom = item.rect.Bottom
        Next

        ' Leaves a 20-pixel gap after the schematic before flagging the section as printed.
        printVars.cursor.Y = bottom + 20
        printVars.printed.schematic = True
    End Sub

End Class
