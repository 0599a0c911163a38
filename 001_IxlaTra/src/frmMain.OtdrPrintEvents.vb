' Draws the sections of a printed OTDR trace report onto a page: a table of LTS measurements, the
' trace graph image, the event table taken from ListView_EventList, and a footer with page number
' and file name. Each method gets the PrintPageEventArgs and a Struct_PrintVars passed ByRef. Each
' draws at printVars.cursor.Y, moves that cursor down by what it drew, and sets its flag in
' printVars.printed once its section is complete. The graph and event table return without setting
' their flag when the page lacks room, which leaves that section unfinished. The event table also
' keeps its place across pages in printVars.eventRowPosition: OTDR_PrintEvent draws the row at
' that index and OTDR_PrintEventTable advances it.
Imports System.Drawing.Imaging
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a two-half table of LTS readings, with three wavelengths per half, then advances the
    ''' cursor and marks the section printed. Unlike the graph and event table, it does not check
    ''' the remaining page room before drawing.
    ''' </summary>
    Public Sub OTDR_PrintLTS(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)

        'CHECK IF ANY LTS DATA IS PRESENT IF ANY PRESENT RETURN THE DATA THAT IS
        Dim ref850_ABS As String
        Dim ref850_REL As String
        Dim ref850_REF As String
        Dim ref1300_ABS As String
        Dim ref1300_REL As String
        Dim ref1300_REF As String
        Dim ref1310_ABS As String
        Dim ref1310_REL As String
        Dim ref1310_REF As String
        Dim ref1490_ABS As String
        Dim ref1490_REL As String
        Dim ref1490_REF As String
        Dim ref1550_ABS As String
        Dim ref1550_REL As String
        Dim ref1550_REF As String
        Dim ref1625_ABS As String
        Dim ref1625_REL As String
        Dim ref1625_REF As String

        ' With no LTS file the section counts as done, but nothing is drawn and the cursor stays
        ' where it was.
        If printVars.trace.LTSFile Is Nothing Then
            printVars.printed.LTS = True
            Return
        End If

        ' Only indices 0 to 3 are read, so the array must hold at least four entries and at most
        ' four of the six wavelengths can be filled. If two entries share a wavelength, the later
        ' index wins. Example: entries for 1310, 1550, 850 and 1625 fill those rows, while the
        ' 1300 and 1490 strings stay unassigned.
        For i As Integer = 0 To 3
            If printVars.trace.LTSFile.measurements(i).wavelength = 850 Then
                ' Values use the current culture's number format. Absolute and reference get "
                ' dBm" and relative gets " dB".
                ref850_ABS = printVars.trace.LTSFile.measurements(i).absolute.ToString & " dBm"
                ref850_REL = printVars.trace.LTSFile.measurements(i).relative.ToString & " dB"
                ref850_REF = printVars.trace.LTSFile.measurements(i).reference.ToString & " dBm"
            ElseIf printVars.trace.LTSFile.measurements(i).wavelength = 1300 Then
                ref1300_ABS = printVars.trace.LTSFile.measurements(i).absolute.ToString & " dBm"
                ref1300_REL = printVars.trace.LTSFile.measurements(i).relative.ToString & " dB"
                ref1300_REF = printVars.trace.LTSFile.measurements(i).reference.ToString & " dBm"
            ElseIf printVars.trace.LTSFile.measurements(i).wavelength = 1310 Then
                ref1310_ABS = printVars.trace.LTSFile.measurements(i).absolute.ToString & " dBm"
                ref1310_REL = printVars.trace.LTSFile.measurements(i).relative.ToString & " dB"
                ref1310_REF = printVars.trace.LTSFile.measurements(i).reference.ToString & " dBm"
            ElseIf printVars.trace.LTSFile.measurements(i).wavelength = 1490 Then
                ref1490_ABS = printVars.trace.LTSFile.measurements(i).absolute.ToString & " dBm"
                ref1490_REL = printVars.trace.LTSFile.measurements(i).relative.ToString & " dB"
                ref1490_REF = printVars.trace.LTSFile.measurements(i).reference.ToString & " dBm"
            ElseIf printVars.trace.LTSFile.measurements(i).wavelength = 1550 Then
                ref1550_ABS = printVars.trace.LTSFile.measurements(i).absolute.ToString & " dBm"
                ref1550_REL = printVars.trace.LTSFile.measurements(i).relative.ToString & " dB"
                ref1550_REF = printVars.trace.LTSFile.measurements(i).reference.ToString & " dBm"
            ElseIf printVars.trace.LTSFile.measurements(i).wavelength = 1625 Then
                ref1625_ABS = printVars.trace.LTSFile.measurements(i).absolute.ToString & " dBm"
                ref1625_REL = printVars.trace.LTSFile.measurements(i).relative.ToString & " dB"
                ref1625_REF = printVars.trace.LTSFile.measurements(i).reference.ToString & " dBm"
            End If
        Next

        ' The title sits at the cursor and the table starts 30 units below it.
        e.Graphics.DrawString("LTS Measurements", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
        printVars.cursor.Y += 30
        ' The width is a fixed 653 units, not derived from printVars.pageWidth as the event table
        ' and graph widths are.
        Dim tableWidth As Integer = 653
        ' The outer box is four cell heights tall: one header row plus three wavelength rows,
        ' split by the three horizontal lines that follow.
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y, tableWidth, printVars.cellHeight * 4)
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y + printVars.cellHeight, e.MarginBounds.Left + tableWidth, printVars.cursor.Y + printVars.cellHeight)
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y + printVars.cellHeight * 2, e.MarginBounds.Left + tableWidth, printVars.cursor.Y + printVars.cellHeight * 2)
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y + printVars.cellHeight * 3, e.MarginBounds.Left + tableWidth, printVars.cursor.Y + printVars.cellHeight * 3)

        ' The seven vertical lines at offsets 75, 158, 241, 326, 401, 484 and 567 make eight
        ' columns. Each half has Wavelength, Absolute, Relative and Reference columns, and the
        ' left half ends at 326.
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + 75, printVars.cursor.Y, e.MarginBounds.Left + 75, printVars.cursor.Y + printVars.cellHeight * 4) 'VERT    ^
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + 158, printVars.cursor.Y, e.MarginBounds.Left + 158, printVars.cursor.Y + printVars.cellHeight * 4) 'VERT
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + 241, printVars.cursor.Y, e.MarginBounds.Left + 241, printVars.cursor.Y + printVars.cellHeight * 4) 'VERT
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + 326, printVars.cursor.Y, e.MarginBounds.Left + 326, printVars.cursor.Y + printVars.cellHeight * 4) 'VERT
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + 401, printVars.cursor.Y, e.MarginBounds.Left + 401, printVars.cursor.Y + printVars.cellHeight * 4) 'VERT
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + 484, printVars.cursor.Y, e.MarginBounds.Left + 484, printVars.cursor.Y + printVars.cellHeight * 4) 'VERT
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left + 567, printVars.cursor.Y, e.MarginBounds.Left + 567, printVars.cursor.Y + printVars.cellHeight * 4) 'VERT

        ' Text in each cell starts a few units right of its column line and 3 units below its row
        ' line. The left half holds 850, 1300 and 1310 in rows 1 to 3.
        e.Graphics.DrawString("Wavelength", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 5, printVars.cursor.Y + 3)
        e.Graphics.DrawString("850", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 5, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString("1300", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 5, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString("1310", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 5, printVars.cursor.Y + printVars.cellHeight * 3 + 3)

        e.Graphics.DrawString("Absolute", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 90, printVars.cursor.Y + 3)
        e.Graphics.DrawString(ref850_ABS, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 90, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString(ref1300_ABS, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 90, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString(ref1310_ABS, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 90, printVars.cursor.Y + printVars.cellHeight * 3 + 3)

        e.Graphics.DrawString("Relative", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 173, printVars.cursor.Y + 3)
        e.Graphics.DrawString(ref850_REL, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 173, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString(ref1300_REL, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 173, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString(ref1310_REL, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 173, printVars.cursor.Y + printVars.cellHeight * 3 + 3)

        e.Graphics.DrawString("Reference", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 252, printVars.cursor.Y + 3)
        e.Graphics.DrawString(ref850_REF, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 252, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString(ref1300_REF, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 252, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString(ref1310_REF, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 252, printVars.cursor.Y + printVars.cellHeight * 3 + 3)


        ' The right half starts at 331, just past the divider at 326, and holds 1490, 1550 and
        ' 1625 in the same three rows.
        e.Graphics.DrawString("Wavelength", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 331, printVars.cursor.Y + 3)
        e.Graphics.DrawString("1490", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 331, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString("1550", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 331, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString("1625", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 331, printVars.cursor.Y + printVars.cellHeight * 3 + 3)

        e.Graphics.DrawString("Absolute", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 416, printVars.cursor.Y + 3)
        e.Graphics.DrawString(ref1490_ABS, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 416, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString(ref1550_ABS, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 416, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString(ref1625_ABS, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 416, printVars.cursor.Y + printVars.cellHeight * 3 + 3)

        e.Graphics.DrawString("Relative", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 499, printVars.cursor.Y + 3)
        e.Graphics.DrawString(ref1490_REL, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 499, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString(ref1550_REL, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 499, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString(ref1625_REL, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 499, printVars.cursor.Y + printVars.cellHeight * 3 + 3)

        e.Graphics.DrawString("Reference", printVars.printFont, Brushes.Black, e.MarginBounds.Left + 578, printVars.cursor.Y + 3)
        e.Graphics.DrawString(ref1490_REF, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 578, printVars.cursor.Y + printVars.cellHeight + 3)
        e.Graphics.DrawString(ref1550_REF, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 578, printVars.cursor.Y + printVars.cellHeight * 2 + 3)
        e.Graphics.DrawString(ref1625_REF, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 578, printVars.cursor.Y + printVars.cellHeight * 3 + 3)

        ' Five cell heights are added: four for the table and one as a gap before the next
        ' section.
        printVars.cursor.Y += printVars.cellHeight * 5
        printVars.printed.LTS = True
    End Sub
    ''' <summary>
    ''' Draws the single ListView_EventList row at printVars.eventRowPosition and moves the cursor
    ''' down one row. It reads sub-items 1 to 7, so each row needs eight entries. It does not
    ''' advance eventRowPosition; OTDR_PrintEventTable does that after each call.
    ''' </summary>
    Public Sub OTDR_PrintEvent(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)
        Dim eventRow As ListViewItem = ListView_EventList.Items(printVars.eventRowPosition)
        Dim passFlag As Boolean = False

        ' The page width is split evenly over the columns, and 40 units spread over the gaps are
        ' added to each. Example: pageWidth 650 and 8 columns give 81.25, rounded to 81, plus 40/7
        ' = 5.71, rounded to 6, so cellWidth is 87. Convert.ToInt32 rounds halves to even, and a
        ' list with a single column would make the second division infinite.
        Dim cellWidth As Integer = Convert.ToInt32(printVars.pageWidth / ListView_EventList.Columns.Count)
        Dim extraSpace As Integer = Convert.ToInt32(40 / (ListView_EventList.Columns.Count - 1))
        cellWidth += extraSpace
        'Draw the row entries----------------------------------------------------------------------------

        e.Graphics.DrawString(eventRow.Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + 4, printVars.cursor.Y + 2)
        ' A "Fail" result is drawn in red and sets passFlag, which decides below whether the loss
        ' is also drawn in red.
        If eventRow.SubItems(1).Text = "Fail" Then
            passFlag = True
            e.Graphics.DrawString(eventRow.SubItems(1).Text, printVars.printFont, Brushes.Red, e.MarginBounds.Left + cellWidth * 1 + 4, printVars.cursor.Y + 2)
        Else
            e.Graphics.DrawString(eventRow.SubItems(1).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 1 + 4, printVars.cursor.Y + 2)
        End If

        ' Text in columns 2 onward sits 40 units left of cellWidth times its index. The borders
        ' sit a further extraSpace to the left, which leaves extraSpace units of padding before
        ' the text. Example: with cellWidth 87 and extraSpace 6, the Distance box starts at 128
        ' and its text at 134.
        e.Graphics.DrawString(eventRow.SubItems(2).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 2 - 40, printVars.cursor.Y + 2)
        ' "N/A" and empty loss cells are drawn as they are, since they carry no number to compare
        ' against the threshold.
        If eventRow.SubItems(3).Text = "N/A" Or eventRow.SubItems(3).Text = "" Then
            e.Graphics.DrawString(eventRow.SubItems(3).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 3 - 40, printVars.cursor.Y + 2)
        Else
            Dim cellLoss As Double
            ' The last three characters are cut off before parsing: "0.52 dB" becomes "0.52". CDbl
            ' uses the current culture, and text shorter than three characters or not numeric
            ' would throw here.
            cellLoss = CDbl(eventRow.SubItems(3).Text.Substring(0, eventRow.SubItems(3).Text.Length - 3))  'Remove the unit suffix from the string
            'Check to see if value exceeds pass/fail threshold
            If cellLoss > My.Settings.PassFailThreshSplice And passFlag Then
                ' Red needs both a loss above My.Settings.PassFailThreshSplice and a row marked
                ' Fail. Example: with a threshold of 0.3, a loss of 0.52 on a "Pass" row stays
                ' black.
                e.Graphics.DrawString(eventRow.SubItems(3).Text, printVars.printFont, Brushes.Red, e.MarginBounds.Left + cellWidth * 3 - 40, printVars.cursor.Y + 2)
            Else
                e.Graphics.DrawString(eventRow.SubItems(3).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 3 - 40, printVars.cursor.Y + 2)
            End If

        End If
        ' The remaining four columns are drawn in black with the same 40-unit shift as Distance
        ' and Loss.
        e.Graphics.DrawString(eventRow.SubItems(4).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 4 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString(eventRow.SubItems(5).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 5 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString(eventRow.SubItems(6).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 6 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString(eventRow.SubItems(7).Text, printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 7 - 40, printVars.cursor.Y + 2)

        'Draw row borders------------------------------------------------------------------------------------
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        ' The P/F box is narrowed by 40 plus extraSpace, and every later box is moved left by the
        ' same amount. With cellWidth 87 and extraSpace 6, P/F spans 87 to 128 and Distance starts
        ' at 128, so the boxes meet without gaps.
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (cellWidth * 1), printVars.cursor.Y, cellWidth - 40 - extraSpace, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (cellWidth * 2) - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (cellWidth * 3) - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (cellWidth * 4) - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (cellWidth * 5) - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (cellWidth * 6) - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (cellWidth * 7) - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)

        ' One row is added to the cursor. This is what OTDR_PrintEventTable tests to decide
        ' whether another row fits.
        printVars.cursor.Y += printVars.cellHeight

    End Sub
    ''' <summary>
    ''' Prints as many event rows as fit on this page, starting at printVars.eventRowPosition, under
    ''' a title and a header row that are repeated on every page. It returns with
    ''' printVars.printed.eventTable still False when rows remain, and the next call resumes from
    ''' the saved position.
    ''' </summary>
    Public Sub OTDR_PrintEventTable(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)

        ' The title, header and a row must fit. The cursor may be at most Bottom minus 45 minus
        ' two cell heights. Example: Bottom 1050 and cellHeight 20 allow a cursor up to 965; past
        ' that, nothing is drawn and the flag stays False.
        If printVars.cursor.Y > e.MarginBounds.Bottom - 45 - (printVars.cellHeight * 1) - printVars.cellHeight Then
            Return
        End If

        ' An empty list marks the table done without drawing its title.
        If ListView_EventList.Items.Count = 0 Then
            printVars.printed.eventTable = True
            Return
        End If
        ' A position at or past the end also marks the table done. This covers a call after the
        ' last row was already printed.
        If printVars.eventRowPosition >= ListView_EventList.Items.Count Then
            printVars.printed.eventTable = True
            Return
        End If

        'Event Table-------------------------------------------------------------------------------------------
        Dim cellWidth As Integer = Convert.ToInt32(printVars.pageWidth / ListView_EventList.Columns.Count)
        Dim extraSpace As Integer = Convert.ToInt32(40 / (ListView_EventList.Columns.Count - 1))
        cellWidth += extraSpace

        ' The plain title appears only when printing starts from the first row. Any resumed page
        ' gets "(cont'd)".
        If printVars.eventRowPosition = 0 Then
            e.Graphics.DrawString("Event Table", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
        Else
            e.Graphics.DrawString("Event Table (cont'd)", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
        End If

        printVars.cursor.Y += 30

        'Draw the header entries----------------------------------------------------------------------------
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 0, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        ' The header boxes use the same narrowed P/F column and left shift as the row borders.
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 1, printVars.cursor.Y, cellWidth - 40 - extraSpace, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 2 - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 3 - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 4 - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 5 - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 6 - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + cellWidth * 7 - 40 - extraSpace, printVars.cursor.Y, cellWidth, printVars.cellHeight)

        ' The header labels use the same x offsets as the row text, except "Event #", which has no
        ' 4-unit indent.
        e.Graphics.DrawString("Event #", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 0, printVars.cursor.Y + 2)
        e.Graphics.DrawString("P/F", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 1 + 4, printVars.cursor.Y + 2)
        e.Graphics.DrawString("Distance", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 2 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString("Loss", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 3 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString("Cumulative", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 4 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString("dB/Km", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 5 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString("Reflectance", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 6 - 40, printVars.cursor.Y + 2)
        e.Graphics.DrawString("Type", printVars.printFont, Brushes.Black, e.MarginBounds.Left + cellWidth * 7 - 40, printVars.cursor.Y + 2)

        printVars.cursor.Y += printVars.cellHeight
        ' eventRowPosition is advanced after each draw because OTDR_PrintEvent reads it to choose
        ' its row.
        For i As Integer = printVars.eventRowPosition To ListView_EventList.Items.Count - 1
            OTDR_PrintEvent(e, printVars)
            printVars.eventRowPosition += 1
            ' The loop stops when another row would pass one cell height above the bottom margin.
            ' Example: Bottom 1050 and cellHeight 20 stop it once the cursor passes 1010. The i
            ' test means the last row never returns early, so the flag is set in the same call
            ' even if that row ends near the margin.
            If printVars.cursor.Y + printVars.cellHeight > e.MarginBounds.Bottom - printVars.cellHeight And i < (ListView_EventList.Items.Count - 1) Then
                Return
            End If

        Next
        ' All rows are done, so the flag is set and 20 units of space are left before the next
        ' section.
        printVars.printed.eventTable = True
        printVars.cursor.Y += 20

    End Sub
    ''' <summary>
    ''' Draws the graph control's image at a height of 0.4 times the page width, with a border and a
    ''' title. If it does not fit, it returns and leaves printVars.printed.graph False.
    ''' </summary>
    Public Sub OTDR_PrintGraph(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)

        Dim graphHeight_Adjust As Single = 0.4
        ' Example: pageWidth 650 gives a graph height of 260.
        Dim graphHeight As Integer = Convert.ToInt32(graphHeight_Adjust * printVars.pageWidth)

        'Determine if enough room exists to fit the graph, else return
        If printVars.cursor.Y + graphHeight + 50 > e.MarginBounds.Bottom Then
            Return
        End If

        'Display Graphs------------------------------------------------------------------------
        e.Graphics.DrawString("Trace Graph", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
        printVars.cursor.Y += 30

        Dim graph_image As Image 'Stores the graph image to be printed
        ' The rendered graph, the image the control's Copy would put on the clipboard; Mono's
        ' clipboard gives no image back.
        graph_image = OTDR.Graph.GraphControl.GetImage()

        ' The image is stretched to pageWidth by graphHeight whatever its own aspect ratio.
        e.Graphics.DrawImage(graph_image, e.MarginBounds.Left, printVars.cursor.Y, printVars.pageWidth, graphHeight)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y, printVars.pageWidth, graphHeight) 'Draw a rectangle around the graph image
        ' One cell height of space follows the graph.
        printVars.cursor.Y += (graphHeight + printVars.cellHeight)

        printVars.printed.graph = True

    End Sub
    Public Sub OTDR_PrintFooter(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)

        Dim pageNumS As String
        Dim fileNameS As String

        pageNumS = "Page: " & printVars.pageNumber.ToString
        fileNameS = ""

        ' The page number is right-aligned: its measured width is subtracted from the margin
        ' width. It shares a line with the file text, which starts at the left margin.
        e.Graphics.DrawString(pageNumS, printVars.printFont, Brushes.Black, e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(pageNumS, printVars.printFont, e.MarginBounds.Width).Width), e.MarginBounds.Top + e.MarginBounds.Height + 20)
        ' Path.GetFileName drops the directory, and ChrW(34) puts double quotes around the name.
        ' Date.Today.ToString prints today's date with a midnight time in the current culture's
        ' format.
        e.Graphics.DrawString("File: " & ChrW(34) & Path.GetFileName(printVars.trace.FilePath) & ChrW(34) & " printed on " & Date.Today.ToString, printVars.printFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top + e.MarginBounds.Height + 20)

    End Sub

End Class
