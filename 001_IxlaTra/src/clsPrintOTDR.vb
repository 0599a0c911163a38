Imports System.Drawing.Printing

''' <summary>
''' Prints the trace report from the state of frmMain's default instance. Fields carry the paging
''' state between PrintPage calls, so BeginPrint must run before the first page of each print run.
''' </summary>
Public Class clsPrintOTDR

    ''' <summary>
    ''' Index of the next event row to print. It survives between PrintPage calls so a long event
    ''' list continues on the next page.
    ''' </summary>
    Dim EventRowPosition As Int16
    Dim NewPage As Boolean
    ''' <summary>
    ''' One-based page number shown in the footer; page 1 is the only one with the header and graph.
    ''' </summary>
    Dim PageNumber As Int16
    ''' <summary>
    ''' Raised only in BeginPrint, and only when there are more than 12 events. Example: 20 events
    ''' give 1 + Ceiling(9 / 36) = 2.
    ''' </summary>
    Dim NumPages As Int16 = 1
    Private cursor As Point
    ''' <summary>
    ''' Row height for every table. It is set only while the header is drawn on page 1 and is reused
    ''' unchanged on all later pages.
    ''' </summary>
    Dim BoxHeight As Integer
    Dim EventWidth As Int16
    Dim EventWidthDiff As UInt16
    Dim EventImageList As ImageList
    ''' <summary>
    ''' The P/F column is narrowed by this many pixels, and the other columns share the difference
    ''' through EventWidthDiff.
    ''' </summary>
    Private PassFailWidthMod As UInt16 = 40
    Public TraceData As String
    ''' <summary>
    ''' Set in BeginPrint from whether the trace text holds an [LTS] tag.
    ''' </summary>
    Private HasLTSData As Boolean = False
    Private LinkEventAlreadyDrawn As Boolean = False
    ''' <summary>
    ''' Untyped, so it holds whatever CropWidth adds to it.
    ''' </summary>
    Private xCoordinateOfSchematicImage = 10
    ''' <summary>
    ''' Raw text between the LTS tags, filled by GetLTSData.
    ''' </summary>
    Public Abs850 As String
    Public Abs1300 As String
    Public Abs1310 As String
    Public Abs1490 As String
    Public Abs1550 As String
    Public Abs1625 As String
    Public Rel850 As String
    Public Rel1300 As String
    Public Rel1310 As String
    Public Rel1490 As String
    Public Rel1550 As String
    Public Rel1625 As String

    ''' <summary>
    ''' Reference values computed in GetLTSData as Rel minus Abs.
    ''' </summary>
    Public Ref850 As String
    Public Ref1300 As String
    Public Ref1310 As String
    Public Ref1490 As String
    Public Ref1550 As String
    Public Ref1625 As String


    Private PrintFont As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular, GraphicsUnit.Point)
    Private BoldFont As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold, GraphicsUnit.Point)

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach BeginPrint and PrintPage to this document.
    ''' </summary>
    Public WithEvents PrintDocument As PrintDocument = New PrintDocument

    ''' <summary>
    ''' Runs once per print run before the first page. Resetting the page, row, schematic and link
    ''' state here lets the same instance print or preview more than once.
    ''' </summary>
    Public Sub PrintDocument_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles PrintDocument.BeginPrint

        'Reset our page number to 1. This is only need if we print more than one time
        PageNumber = 1
        'We want to start by printing a new page, therefore we set it to true
        NewPage = True

        'If there is more than 12 events in our list then calculate how many pages we
        'will need in order to print them all
        If frmMain.ListView_EventList.Items.Count > 12 Then NumPages = 1 + Math.Ceiling((frmMain.ListView_EventList.Items.Count - 11) / 36)

        'When we are printing a trace we need to get the data that is stored in that trace.
        'The only way we can get the distance to the Launch Fiber is thru that data.
        'What we are going to do is read the entire trace file in a string
        Dim SR As IO.StreamReader = New IO.StreamReader(IxlaTra.frmMain.OTDR.Graph.PrimaryTrace.FilePath)
        ' The whole trace file is kept as text, because the LTS readings are pulled out of it by
        ' tag.
        TraceData = SR.ReadToEnd()
        SR.Close()
        ' The tag counts only when it is found after the first character; an index of 0 does not
        ' set the flag.
        HasLTSData = TraceData.IndexOf("[LTS]") > 0
        'Since we are going to be printing the events in the event list set
        'our EventRowPosition to 0
        EventRowPosition = 0
        'Set the X Coordinate of the Schematic image to 10 so that it will
        'print from the far left of the page
        xCoordinateOfSchematicImage = 10

        ' Cleared so the link summary row prints again on a repeated print.
        LinkEventAlreadyDrawn = False
    End Sub

    ''' <summary>
    ''' Draws one page per call. Page 1 carries the header, graph and LTS table. The event table
    ''' continues on as many pages as needed, then the schematic strips follow. HasMorePages decides
    ''' whether another call comes.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles PrintDocument.PrintPage

        ' Every page starts its drawing 20 px above the top margin.
        cursor.Y = e.MarginBounds.Top - 20

        'If the PageNumber = 1 then draw the header since we are printing
        'page 1
        If PageNumber = 1 Then
            'Draw the header information
            DrawHeader(e)

            'Save the current size of the graph
            Dim GraphWidth As Short = CType(frmMain.OTDR.Graph.GraphControl.Width, Short)
            Dim GraphHeight As Short = CType(frmMain.OTDR.Graph.GraphControl.Height, Short)

            Dim PageWidth As Short = CType(e.MarginBounds.Right - e.MarginBounds.Left, Short)
            ' 0.54022988 equals 470 / 870, so the printed graph keeps nearly the shape of the 867
            ' x 470 render below. Example: a 650 px wide page gives a graph about 351 px high.
            Dim PageWToH As Single = 0.54022988
            Dim PageHeight As Single = CType(PageWToH * PageWidth, Single)
            'Draw the image of the trace/graph
            EventWidth = CType(PageWidth / frmMain.ListView_EventList.Columns.Count, Short)
            ' EventWidthDiff spreads the 40 px taken from the P/F column over the other columns.
            ' Example: a 650 px margin width and 7 list columns give EventWidth = 650 / 7 = 92.86,
            ' which rounds to 93; EventWidthDiff = 40 / 6 = 6.67, which rounds to 7; so EventWidth
            ' becomes 100. The list needs at least two columns, because with one column the
            ' division gives Infinity and the UInt16 conversion throws.
            EventWidthDiff = CType(PassFailWidthMod / (frmMain.ListView_EventList.Columns.Count - 1), UInt16)
            EventWidth += EventWidthDiff

            'Copy the graph from the control to the clipboard. The only way to print it is 
            'thru a Graphics object which contains an Drawimage() method
            frmMain.OTDR.Graph.GraphControl.GraphPane.Legend.IsVisible = True

            'Resize the graph to the size it is printed at
            frmMain.OTDR.Graph.GraphControl.Width = 867
            ' The control is rendered at this fixed size for the copy, so the printed image does
            ' not depend on the on-screen window size.
            frmMain.OTDR.Graph.GraphControl.Height = 470

            ' Clearing first means GetImage cannot pick up an older clipboard image.
            Clipboard.Clear()
            ' The copied image reflects the legend visibility and size set just above, so those
            ' must stay before this call.
            frmMain.OTDR.Graph.GraphControl.Copy(False)
            'Now we need to turn the legend off so that it won't print below the graph
            'on page 1
            frmMain.OTDR.Graph.GraphControl.GraphPane.Legend.IsVisible = False
            ' The on-screen size is restored right after the copy; the clipboard image keeps the
            ' print size.
            frmMain.OTDR.Graph.GraphControl.Width = GraphWidth
            frmMain.OTDR.Graph.GraphControl.Height = GraphHeight
            ' Windows Forms clipboard calls need an STA thread, so this handler must run on one.
            Dim CB_Image As Image = Clipboard.GetImage
            ' The image is stretched to PageWidth x PageHeight whatever its pixel size.
            e.Graphics.DrawImage(CB_Image, e.MarginBounds.Left, cursor.Y, PageWidth, PageHeight)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, cursor.Y, PageWidth, PageHeight)
            ' BoxHeight here is the row height DrawHeader just set, so the gap below the graph is
            ' one header row.
            cursor.Y += PageHeight + BoxHeight

          

            ' Light-source readings are printed only on page 1, between the graph and the event
            ' table.
            If HasLTSData Then
                GetLTSData()
                DrawLTSData(e)
            End If
        End If

        'Check to see if the events have been printed yet. If not
        'then we need to print them.
        If frmMain.ListView_EventList.Items.Count > 0 And (EventRowPosition < frmMain.ListView_EventList.Items.Count Or (frmMain.LinkList.Items.Count > 0 And LinkEventAlreadyDrawn = False)) Then

            'Draw the Header row of the event table
            e.Graphics.DrawString(frmMain.ListView_EventList.Columns(0).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (0 * EventWidth), Single), cursor.Y + 2)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (0 * EventWidth), cursor.Y, EventWidth, BoxHeight)

            'Print the P/F column header
            e.Graphics.DrawString("P/F", PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (1 * EventWidth) + 4, Single), cursor.Y + 2)
            ' The P/F box is EventWidth - 40 - EventWidthDiff wide (53 px in the 7-column
            ' example). Every later column is shifted 40 + EventWidthDiff px to the left, so
            ' column 2 starts at 2 * 100 - 47 = 153, right where P/F ends.
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (1 * EventWidth), cursor.Y, EventWidth - PassFailWidthMod - EventWidthDiff, BoxHeight)

            'Print the Loss(dB) column header
            e.Graphics.DrawString(frmMain.ListView_EventList.Columns(1).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (2 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            ' Column text is placed at -PassFailWidthMod while its box starts at -PassFailWidthMod
            ' - EventWidthDiff, so each label sits EventWidthDiff px inside its box. Keep these
            ' offsets matched with the data rows in PrintEventRow and the link row.
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (2 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

            'Print the Spice(dB) column header
            e.Graphics.DrawString("Splice (< " + frmMain.OTDR.Graph.PrimaryTrace.Thresholds.SpliceLoss.ToString + "dB)", PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

            'Print the 2 Point column header
            e.Graphics.DrawString("2 Point", PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (4 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (4 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

            'Print the dB/Km column header
            e.Graphics.DrawString("dB/Km", PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (5 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (5 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

            'Print the Type(ORL) column header
            e.Graphics.DrawString("Type (ORL < " + frmMain.OTDR.Graph.PrimaryTrace.Thresholds.SystemORL.ToString + ")", PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (6 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (6 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

            'Increment the cursor using the height of the header
            cursor.Y += BoxHeight

            ' Set once the table header has been drawn on this page.
            NewPage = False

            'Print the events starting from the first row not yet printed
            For i As Int16 = EventRowPosition To frmMain.ListView_EventList.Items.Count - 1
                'Print a single Event
                PrintEventRow(i, e)
                'Indicate that we are not done with the printing so we need to print another page
                e.HasMorePages = True
                'If we are past the end of the page then
                If cursor.Y + BoxHeight > e.MarginBounds.Bottom And i < frmMain.ListView_EventList.Items.Count - 1 Then
                    ' The footer is drawn before PageNumber is raised, so it shows this page's
                    ' number.
                    DrawFooter(e)
                    ' The next PrintPage call resumes the table at this row. The table header row
                    ' is redrawn there, but the page header and graph are not, because PageNumber
                    ' is no longer 1.
                    EventRowPosition = CType(i + 1, Int16)
                    NewPage = True
                    PageNumber += 1
                    e.HasMorePages = True
                    ' Leaving here skips the link row and the schematic until the event rows are
                    ' finished.
                    Exit Sub
                End If
            Next
            ' Marks every event as printed, so pages that only carry schematic overflow skip the
            ' event table.
            EventRowPosition = CType(frmMain.ListView_EventList.Items.Count, Int16)
            ' LinkEventAlreadyDrawn is cleared in BeginPrint, so the link row prints once per
            ' print run.
            If frmMain.LinkList.Items.Count > 0 And LinkEventAlreadyDrawn = False Then
                If cursor.Y + BoxHeight > e.MarginBounds.Bottom Then
                    DrawFooter(e)
                    NewPage = True
                    PageNumber += 1
                    e.HasMorePages = True
                    Exit Sub
                End If
                ' Only the first LinkList item is printed, and it needs subitems 1 to 6.
                Dim LinkItem As ListViewItem = frmMain.LinkList.Items(0)
                ' Image index 3 is the same icon PrintEventRow uses for "End" events.
                e.Graphics.DrawImage(frmMain.ImageListRed.Images(3), e.MarginBounds.Left + 5, cursor.Y + 2)
                e.Graphics.DrawString(LinkItem.Text, BoldFont, Brushes.Black, e.MarginBounds.Left + 28, cursor.Y + 2)
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, cursor.Y, EventWidth, BoxHeight)
                '*****************************************
                'If the Link Event passed then show the P/F as pass in black font.
                'Conversely, if the Link Event failed then show the P/F as fail in red font.
                If LinkItem.SubItems(1).Text = "Pass" Then
                    ' Only the exact text "Pass" prints in black; any other value prints in red.
                    ' The same rule colours the 2 Point cell below.
                    e.Graphics.DrawString(LinkItem.SubItems(1).Text, BoldFont, Brushes.Black, CType(e.MarginBounds.Left + (1 * EventWidth) + 4, Single), cursor.Y + 2)
                Else
                    e.Graphics.DrawString(LinkItem.SubItems(1).Text, BoldFont, Brushes.Red, CType(e.MarginBounds.Left + (1 * EventWidth) + 4, Single), cursor.Y + 2)
                End If
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (1 * EventWidth), cursor.Y, EventWidth - PassFailWidthMod - EventWidthDiff, BoxHeight)
                e.Graphics.DrawString(LinkItem.SubItems(2).Text, BoldFont, Brushes.Black, CType(e.MarginBounds.Left + (2 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (2 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
                e.Graphics.DrawString(LinkItem.SubItems(3).Text, BoldFont, Brushes.Black, CType(e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
                If LinkItem.SubItems(1).Text = "Pass" Then
                    e.Graphics.DrawString(LinkItem.SubItems(4).Text, BoldFont, Brushes.Black, CType(e.MarginBounds.Left + (4 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
                Else
                    e.Graphics.DrawString(LinkItem.SubItems(4).Text, BoldFont, Brushes.Red, CType(e.MarginBounds.Left + (4 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
                End If
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (4 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
                e.Graphics.DrawString(LinkItem.SubItems(5).Text, BoldFont, Brushes.Black, CType(e.MarginBounds.Left + (5 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (5 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
                e.Graphics.DrawString(LinkItem.SubItems(6).Text, BoldFont, Brushes.Black, CType(e.MarginBounds.Left + (6 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (6 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
                LinkEventAlreadyDrawn = True
                cursor.Y += BoxHeight
                ' The second increment leaves a blank row between the link row and the schematic.
                cursor.Y += BoxHeight
            End If
        End If


        'If no schematic image has been created then draw the footer
        'because we no longer print capability data on the 1st page
        'The footer contains the date and page number
        'Check to see if a schematic image has been created
        If frmMain.PictureBox_Schematic.Image Is Nothing Then
            DrawFooter(e)
            ' Without a schematic this is the last page.
            e.HasMorePages = False
            Exit Sub
        End If

        'Since we are printing the schematic image on pages other than
        'page 1 then we need to create a loop that will loop until the
        'entire schematic image is drawn.
        Dim SchematicImage As Image = frmMain.PictureBox_Schematic.Image
        ' xCoordinateOfSchematicImage is a field, so it carries the horizontal progress across
        ' PrintPage calls. Example: with a 495 px strip and a 1500 px wide schematic, strips start
        ' at 10, 505, 1000 and 1495, which makes four strips. Starting at 10 means the left 10
        ' pixels are never printed.
        Do While xCoordinateOfSchematicImage < SchematicImage.Width
            'If the current Y cursor location is less than 130 pixels
            'from the bottom of the page then print a new page so that
            'the schematic is not cut off at the bottom of the page
            If cursor.Y + 130 > e.MarginBounds.Bottom Then
                ' The 130 px test is one 120 px strip plus its 10 px padding. If that will not fit
                ' above the bottom margin, the page ends and the next call continues with the next
                ' strip.
                DrawFooter(e)
                NewPage = True
                PageNumber += 1
                e.HasMorePages = True
                Exit Sub
            End If

            'We need to make sure that we only crop the schematic image
            'in a whole number of images.
            Dim SchematicImageCount = Math.Floor(CType(CType(e.MarginBounds.Right - e.MarginBounds.Left, Double) / 165, Double))
            Dim CropWidth = SchematicImageCount * 165

            'We only want to crop a short section of the entire schematic image
            'starting from the last X coordinate thru to the end of the section
            Dim CropRectangle As New Rectangle(xCoordinateOfSchematicImage, 0, CropWidth, 120)

            'crop the image
            Dim cropImage = New Bitmap(CropRectangle.Width, CropRectangle.Height)
            Dim g As Graphics = Graphics.FromImage(cropImage)

            ' Only the top 120 rows of the schematic are copied. A last strip that runs past the
            ' image's right edge leaves the extra bitmap area empty.
            g.DrawImage(SchematicImage, New Rectangle(0, 0, CropRectangle.Width, CropRectangle.Height), CropRectangle, GraphicsUnit.Pixel)
            e.Graphics.DrawImage(cropImage, e.MarginBounds.Left, cursor.Y)

            'Increment the X coordinate of the schematic image
            xCoordinateOfSchematicImage += CropWidth

            'Increment the Y cursor location by the height of the schematic image
            '+ 10 more pixels for padding
            cursor.Y += cropImage.Height + 10
            g.Dispose()
            cropImage.Dispose()
        Loop
        cursor.Y += frmMain.PictureBox_Schematic.Height
        'After we are done printing the schematic image then we need to print the footer
        'which have the date and the page number on it
        DrawFooter(e)
        e.HasMorePages = False
    End Sub

    Private Sub PrintEventRow(ByVal EventRow As Int16, ByVal e As PrintPageEventArgs)
        Dim EventItem As ListViewItem = frmMain.ListView_EventList.Items(EventRow)
        ' The event list order differs from the printed order: SubItems(6) is printed as P/F, and
        ' SubItems(1) to (5) follow in the later columns. Each row must have at least seven
        ' subitems.
        Dim IsFail As Boolean = False
        'We start in the description column
        e.Graphics.DrawString(EventItem.Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + 28, Single), cursor.Y + 2)
        ' Description text starts at +28, leaving room for the type icon drawn at +5.
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, cursor.Y, EventWidth, BoxHeight)

        'Print the P/F column
        If EventItem.SubItems(6).Text = "Fail" Then
            IsFail = True
            e.Graphics.DrawString(EventItem.SubItems(6).Text, PrintFont, Brushes.Red, CType(e.MarginBounds.Left + (1 * EventWidth) + 4, Single), cursor.Y + 2)
        Else
            e.Graphics.DrawString(EventItem.SubItems(6).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (1 * EventWidth) + 4, Single), cursor.Y + 2)
        End If
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (1 * EventWidth), cursor.Y, EventWidth - PassFailWidthMod - EventWidthDiff, BoxHeight)

        'Print the Location column
        e.Graphics.DrawString(EventItem.SubItems(1).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (2 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (2 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

        'Print the Splice loss column. If the splice loss is greater than the threshold
        'then draw the font in red
        If EventItem.SubItems(2).Text = "N/A" Then
            e.Graphics.DrawString(EventItem.SubItems(2).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
        Else
            ' Any text other than "N/A" must be a number followed by exactly three trailing
            ' characters, which are cut off before conversion. Otherwise the conversion throws;
            ' there is no Try here.
            Dim dSpliceLoss As Double = CType(EventItem.SubItems(2).Text.Substring(0, EventItem.SubItems(2).Text.Length - 3), Double)
            ' The cell turns red only when the loss is over the My.Settings threshold and the row
            ' is also marked Fail. The column header shows PrimaryTrace.Thresholds.SpliceLoss
            ' instead, which is a separate value.
            If dSpliceLoss > My.Settings.PassFailThreshSplice And IsFail Then
                e.Graphics.DrawString(EventItem.SubItems(2).Text, PrintFont, Brushes.Red, CType(e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            Else
                e.Graphics.DrawString(EventItem.SubItems(2).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
            End If
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (3 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
        End If
        'Print the 2 Point column
        e.Graphics.DrawString(EventItem.SubItems(3).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (4 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (4 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

        'Print the dB/Km column
        e.Graphics.DrawString(EventItem.SubItems(4).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (5 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (5 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)

        'Print the Type(ORL) column.If the ORL is less than the threshold
        'then draw the font in red
        Dim dORL As Double = -9999
        ' dORL stays at -9999 except for "Sat" and "Refl.", so only those two types can be printed
        ' in red below. "???" gets no icon, and any unrecognised type gets the same icon as
        ' Sat/Refl.
        If EventItem.SubItems(5).Text = "Splice" Then
            e.Graphics.DrawImage(frmMain.ImageListRed.Images(1), e.MarginBounds.Left + 5, cursor.Y + 2)
        ElseIf EventItem.SubItems(5).Text = "Gain" Then
            e.Graphics.DrawImage(frmMain.ImageListRed.Images(2), e.MarginBounds.Left + 5, cursor.Y + 2)
        ElseIf EventItem.SubItems(5).Text = "End" Then
            e.Graphics.DrawImage(frmMain.ImageListRed.Images(3), e.MarginBounds.Left + 5, cursor.Y + 2)
        ElseIf EventItem.SubItems(5).Text = "Ghost" Then
            e.Graphics.DrawImage(frmMain.ImageListRed.Images(4), e.MarginBounds.Left + 5, cursor.Y + 2)
        ElseIf EventItem.SubItems(5).Text = "???" Then
        ElseIf EventItem.SubItems(5).Text = "Sat" Or EventItem.SubItems(5).Text = "Refl." Then
            e.Graphics.DrawImage(frmMain.ImageListRed.Images(0), e.MarginBounds.Left + 5, cursor.Y + 2)
            dORL = 9999
        ElseIf EventItem.SubItems(5).Text = "Macro" Then
            e.Graphics.DrawImage(frmMain.ImageListRed.Images(5), e.MarginBounds.Left + 5, cursor.Y + 2)
        Else
            e.Graphics.DrawImage(frmMain.ImageListRed.Images(0), e.MarginBounds.Left + 5, cursor.Y + 2)
        End If
        ' Red needs both the 9999 marker and a Fail row, assuming the ORL threshold lies between
        ' the two sentinels.
        If dORL > My.Settings.PassFailThreshORL And IsFail Then
            e.Graphics.DrawString(EventItem.SubItems(5).Text, PrintFont, Brushes.Red, CType(e.MarginBounds.Left + (6 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
        Else
            e.Graphics.DrawString(EventItem.SubItems(5).Text, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (6 * EventWidth) - PassFailWidthMod, Single), cursor.Y + 2)
        End If
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (6 * EventWidth) - PassFailWidthMod - EventWidthDiff, cursor.Y, EventWidth, BoxHeight)
        cursor.Y += BoxHeight
    End Sub

    ''' <summary>
    ''' Same layout as DrawHeader but without the bold "Job:" line and the two-row gap after it.
    ''' </summary>
    Private Sub DrawHeader_Telcordia(ByVal e As PrintPageEventArgs)
        Dim sText(11) As String
        sText(0) = "Company Name: " + frmMain.OTDR.Graph.PrimaryTrace.Header.Company
        sText(1) = "Customer: " + frmMain.OTDR.Graph.PrimaryTrace.Header.Customer
        sText(2) = "Test Date: " + frmMain.OTDR.Graph.PrimaryTrace.Header.TestDate
        sText(3) = "Operator: " + frmMain.OTDR.Graph.PrimaryTrace.Header.OperatorName
        sText(4) = "Model Number: " + frmMain.OTDR.Graph.PrimaryTrace.Header.ModelNumber
        sText(5) = "Fiber Type: " + frmMain.OTDR.Graph.PrimaryTrace.Header.FiberType
        sText(6) = "Serial Number: " + frmMain.OTDR.Graph.PrimaryTrace.Header.SerialNumber
        sText(7) = "Cable Type: " + frmMain.OTDR.Graph.PrimaryTrace.Header.CableType
        sText(8) = "Cable ID: " + frmMain.OTDR.Graph.PrimaryTrace.Header.CableID
        sText(9) = "Location From: " + frmMain.OTDR.Graph.PrimaryTrace.Header.LocationFrom
        sText(10) = "Fiber ID: " + frmMain.OTDR.Graph.PrimaryTrace.Header.FiberID
        sText(11) = "Location To: " + frmMain.OTDR.Graph.PrimaryTrace.Header.LocationTo

        'Since we print the header infomation on the top half of the page
        'we need to have two columns in 10 rows. PageCenterWidth defines the center
        'X coordinate
        Dim PageCursorX As Integer = e.MarginBounds.Left
        Dim PageCenterWidth As Double = (e.MarginBounds.Right - e.MarginBounds.Left) / 2

        'Since we are going to be using a word wrap now we need to check to see
        'how tall of a text box we are going to need. We will assume that the 
        'box for the Company name will have the most lines in it. Therefore we will
        'use it as our base box.
        BoxHeight = CType(e.Graphics.MeasureString(sText(0), PrintFont, e.MarginBounds.Width).Height + 7, Integer)
        ' All header rows use the height measured for the company line wrapped to the full margin
        ' width. Text in the narrower cells that needs more lines than that is clipped by its
        ' RectangleF.
        Dim PageCursorY As Integer = cursor.Y - BoxHeight

        'Before we start drawing the header check to see if there is a valid Scope Image
        If frmMain.OTDR.Graph.PrimaryTrace.ScopeImageStream IsNot Nothing AndAlso frmMain.OTDR.Graph.PrimaryTrace.ScopeImageStream.Length <> 0 Then
            ' GDI+ requires the stream to stay open for as long as the Image is used.
            Dim ScopeImage As Image = Image.FromStream(frmMain.OTDR.Graph.PrimaryTrace.ScopeImageStream)

            'Trace files contain Scope Images of different sizes. They have to fit
            'in the header box that contains the job, customer, company, etc...
            'information.
            'First, we need to get the size of the image
            Dim Original_ImageWidth As Integer = ScopeImage.Width
            Dim Original_ImageHeight As Integer = ScopeImage.Height

            'Then, if the image is 296x220 draw it as it is.
            'Otherwise resize the image before drawing it
            If Original_ImageWidth = 296 And Original_ImageHeight = 220 Then
                ' A 296 x 220 image is drawn without resizing and starts 4 px inside the 300 px
                ' frame.
                e.Graphics.DrawImage(ScopeImage, e.MarginBounds.Right - 300, PageCursorY)
                '******************************************
                'After we draw the the scope image we need to create a white box that is 10 pixels wide to the right of the scope image. We need to draw
                'this box because our scope image has a transparent background. Thus, when we write the DrawImage() method for the scope image
                'we need to create a white background for the image so that the Boxes drawn by our Print document will show thru it
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, PageCursorY, 10, 250))

                'Draw a rectangle around the image
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, PageCursorY, 300, 228))

            ElseIf Original_ImageWidth = 240 And Original_ImageHeight = 228 Then
                ' A 240 x 228 image is squeezed to 240 x 220, the height of the 300 x 228 frame's
                ' standard image.
                Dim ResizedImage As New Bitmap(240, 220)
                Dim g As Graphics = Graphics.FromImage(ResizedImage)

                g.DrawImage(ScopeImage, 0, 0, ResizedImage.Width, ResizedImage.Height)
                g.Dispose()

                ' Right - 274 puts the 240 px image 26 px from the frame's left edge and 34 px
                ' from its right.
                e.Graphics.DrawImage(ResizedImage, e.MarginBounds.Right - 274, PageCursorY)
                ResizedImage.Dispose()
                '******************************************
                'After we draw the the scope image we need to create a white box that is 10 pixels wide to the right of the scope image. We need to draw
                'this box because our scope image has a transparent background. Thus, when we write the DrawImage() method for the scope image
                'we need to create a white background for the image so that the Boxes drawn by our Print document will show thru it
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, PageCursorY, 10, 250))

                'Draw a rectangle around the image
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, PageCursorY, 300, 228))
            Else
                Dim ResizedImage As New Bitmap(296, 220)
                Dim g As Graphics = Graphics.FromImage(ResizedImage)

                g.DrawImage(ScopeImage, 0, 0, ResizedImage.Width, ResizedImage.Height)
                g.Dispose()

                e.Graphics.DrawImage(ResizedImage, e.MarginBounds.Right - 300, PageCursorY)
                ResizedImage.Dispose()
                '******************************************
                'After we draw the the scope image we need to create a white box that is 10 pixels wide to the right of the scope image. We need to draw
                'this box because our scope image has a transparent background. Thus, when we write the DrawImage() method for the scope image
                'we need to create a white background for the image so that the Boxes drawn by our Print document will show thru it
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, PageCursorY, 10, 250))

                'Draw a rectangle around the image
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, PageCursorY, 300, 228))
            End If

            'Draw the first 4 rows on the left side of page
            For i As Int16 = 0 To 3
                ' The first four rows give up 300 px on the right to the scope image frame.
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight))
                e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight))
                PageCursorY += BoxHeight
            Next
            'Draw the remaining rows in two columns
            For i As Int16 = 4 To 10
                ' i is also advanced inside the loop, so each pass prints a pair: (4,5), (6,7),
                ' (8,9), (10,11). That gives 4 two-column rows, and together the two cells span
                ' the margin width minus the 300 px kept for the scope image.
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, PageCenterWidth - 150, BoxHeight))
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + PageCenterWidth - 150, PageCursorY, PageCenterWidth - 150, BoxHeight))

                e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, PageCenterWidth - 150, BoxHeight))
                PageCursorX = PageCursorX + PageCenterWidth - 150
                e.Graphics.DrawString(sText(i + 1), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + PageCenterWidth - 150, PageCursorY + 3, PageCenterWidth - 150, BoxHeight))

                PageCursorX = e.MarginBounds.Left
                PageCursorY += BoxHeight
                ' Together with Next this makes a step of 2. Removing it would print each field
                ' twice and read past sText(11).
                i += 1
            Next

            ' The notes box is three rows tall, minus 3 px so it ends above the next element.
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight * 3 - 3))
            e.Graphics.DrawString(frmMain.OTDR.Graph.PrimaryTrace.Header.Notes, PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight * 3 - 3))
            PageCursorY += (BoxHeight * 3 - 5)


            'Indent the Cursor
            cursor.Y = PageCursorY + 23
        Else
            'Draw 2 rows on the left side of page
            For i As Int16 = 0 To 1
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, (e.MarginBounds.Right - e.MarginBounds.Left), BoxHeight))
                e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, (e.MarginBounds.Right - e.MarginBounds.Left), BoxHeight))
                PageCursorY += BoxHeight
            Next
            'Draw the remaining rows in two columns
            For i As Int16 = 2 To 10
                ' Here the pairs are (2,3) through (10,11), giving 5 full-width two-column rows,
                ' because no scope image takes space.
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, PageCenterWidth, BoxHeight))
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + PageCenterWidth, PageCursorY, PageCenterWidth, BoxHeight))

                e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, PageCenterWidth, BoxHeight))
                PageCursorX += PageCenterWidth
                e.Graphics.DrawString(sText(i + 1), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + PageCenterWidth, PageCursorY + 3, PageCenterWidth, BoxHeight))

                PageCursorX = e.MarginBounds.Left
                PageCursorY += BoxHeight
                ' Together with Next this makes a step of 2, so sText(i + 1) never goes past index
                ' 11.
                i += 1
            Next
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, e.MarginBounds.Right - e.MarginBounds.Left, BoxHeight * 3))
            e.Graphics.DrawString(frmMain.OTDR.Graph.PrimaryTrace.Header.Notes, PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, e.MarginBounds.Right - e.MarginBounds.Left, BoxHeight * 3))
            PageCursorY += (BoxHeight * 3 - 5)

            'Indent the Cursor
            cursor.Y = PageCursorY + 23
        End If
    End Sub

    Private Sub DrawHeader(ByVal e As PrintPageEventArgs)
        'Lets see if the Trace file is a SOR file.
        '*******************************************
        If frmMain.OTDR.Graph.PrimaryTrace.FilePath.ToUpper.EndsWith(".SOR") Then
            ' The extension test ignores case, so ".sor" and ".SOR" both use this layout.
            DrawHeader_Telcordia(e)
        Else
            Dim sText(11) As String
            sText(0) = "Company Name: " + frmMain.OTDR.Graph.PrimaryTrace.Header.Company
            sText(1) = "Customer: " + frmMain.OTDR.Graph.PrimaryTrace.Header.Customer
            sText(2) = "Test Date: " + frmMain.OTDR.Graph.PrimaryTrace.Header.TestDate
            sText(3) = "Operator: " + frmMain.OTDR.Graph.PrimaryTrace.Header.OperatorName
            sText(4) = "Model Number: " + frmMain.OTDR.Graph.PrimaryTrace.Header.ModelNumber
            sText(5) = "Fiber Type: " + frmMain.OTDR.Graph.PrimaryTrace.Header.FiberType
            sText(6) = "Serial Number: " + frmMain.OTDR.Graph.PrimaryTrace.Header.SerialNumber
            sText(7) = "Cable Type: " + frmMain.OTDR.Graph.PrimaryTrace.Header.CableType
            sText(8) = "Cable ID: " + frmMain.OTDR.Graph.PrimaryTrace.Header.CableID
            sText(9) = "Location From: " + frmMain.OTDR.Graph.PrimaryTrace.Header.LocationFrom
            sText(10) = "Fiber ID: " + frmMain.OTDR.Graph.PrimaryTrace.Header.FiberID
            sText(11) = "Location To: " + frmMain.OTDR.Graph.PrimaryTrace.Header.LocationTo

            'Since we print the header infomation on the top half of the page
            'we need to have two columns in 10 rows. PageCenterWidth defines the center
            'X coordinate
            Dim PageCursorX As Integer = e.MarginBounds.Left
            Dim PageCenterWidth As Double = (e.MarginBounds.Right - e.MarginBounds.Left) / 2

            'Since we are going to be using a word wrap now we need to check to see
            'how tall of a text box we are going to need. We will assume that the 
            'box for the Company name will have the most lines in it. Therefore we will
            'use it as our base box.
            BoxHeight = CType(e.Graphics.MeasureString(sText(0), PrintFont, e.MarginBounds.Width).Height + 7, Integer)
            ' The header boxes start one row above the cursor.
            Dim PageCursorY As Integer = cursor.Y - BoxHeight

            'Print just the headers under the Job Name.
            e.Graphics.DrawString("Job: " + frmMain.OTDR.Graph.PrimaryTrace.Header.JobNumber, BoldFont, Brushes.Black, CType(PageCursorX, Single), CType(PageCursorY, Single))
            ' Skips two row heights below the job line before the boxed fields start.
            PageCursorY += BoxHeight * 2

            'Before we start drawing the header check to see if there is a valid Scope Image
            If frmMain.OTDR.Graph.PrimaryTrace.ScopeImageStream IsNot Nothing AndAlso frmMain.OTDR.Graph.PrimaryTrace.ScopeImageStream.Length <> 0 Then
                Dim ScopeImage As Image = Image.FromStream(frmMain.OTDR.Graph.PrimaryTrace.ScopeImageStream)

                'Trace files contain Scope Images of different sizes. They have to fit
                'in the header box that contains the job, customer, company, etc...
                'information.
                'First, we need to get the size of the image
                Dim Original_ImageWidth As Integer = ScopeImage.Width
                Dim Original_ImageHeight As Integer = ScopeImage.Height

                'Then, if the image is 296x220 draw it as it is.
                'Otherwise resize the image before drawing it
                If Original_ImageWidth = 296 And Original_ImageHeight = 220 Then
                    e.Graphics.DrawImage(ScopeImage, e.MarginBounds.Right - 300, PageCursorY)
                    '******************************************
                    'After we draw the the scope image we need to create a white box that is 10 pixels wide to the right of the scope image. We need to draw
                    'this box because our scope image has a transparent background. Thus, when we write the DrawImage() method for the scope image
                    'we need to create a white background for the image so that the Boxes drawn by our Print document will show thru it
                    e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, PageCursorY, 10, 250))

                    'Draw a rectangle around the image
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, PageCursorY, 300, 228))

                ElseIf Original_ImageWidth = 240 And Original_ImageHeight = 228 Then
                    Dim ResizedImage As New Bitmap(240, 220)
                    Dim g As Graphics = Graphics.FromImage(ResizedImage)

                    g.DrawImage(ScopeImage, 0, 0, ResizedImage.Width, ResizedImage.Height)
                    g.Dispose()

                    e.Graphics.DrawImage(ResizedImage, e.MarginBounds.Right - 274, PageCursorY)
                    ResizedImage.Dispose()
                    '******************************************
                    'After we draw the the scope image we need to create a white box that is 10 pixels wide to the right of the scope image. We need to draw
                    'this box because our scope image has a transparent background. Thus, when we write the DrawImage() method for the scope image
                    'we need to create a white background for the image so that the Boxes drawn by our Print document will show thru it
                    e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, PageCursorY, 10, 250))

                    'Draw a rectangle around the image
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, PageCursorY, 300, 228))
                Else
                    Dim ResizedImage As New Bitmap(296, 220)
                    Dim g As Graphics = Graphics.FromImage(ResizedImage)

                    g.DrawImage(ScopeImage, 0, 0, ResizedImage.Width, ResizedImage.Height)
                    g.Dispose()

                    e.Graphics.DrawImage(ResizedImage, e.MarginBounds.Right - 300, PageCursorY)
                    ResizedImage.Dispose()
                    '******************************************
                    'After we draw the the scope image we need to create a white box that is 10 pixels wide to the right of the scope image. We need to draw
                    'this box because our scope image has a transparent background. Thus, when we write the DrawImage() method for the scope image
                    'we need to create a white background for the image so that the Boxes drawn by our Print document will show thru it
                    e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.MarginBounds.Right, PageCursorY, 10, 250))

                    'Draw a rectangle around the image
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Right - 300, PageCursorY, 300, 228))
                End If

                'Draw the first 4 rows on the left side of page
                For i As Int16 = 0 To 3
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight))
                    e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight))
                    PageCursorY += BoxHeight
                Next
                'Draw the remaining rows in two columns
                For i As Int16 = 4 To 10
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, PageCenterWidth - 150, BoxHeight))
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + PageCenterWidth - 150, PageCursorY, PageCenterWidth - 150, BoxHeight))

                    e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, PageCenterWidth - 150, BoxHeight))
                    PageCursorX = PageCursorX + PageCenterWidth - 150
                    e.Graphics.DrawString(sText(i + 1), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + PageCenterWidth - 150, PageCursorY + 3, PageCenterWidth - 150, BoxHeight))

                    PageCursorX = e.MarginBounds.Left
                    PageCursorY += BoxHeight
                    i += 1
                Next

                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight * 3 - 3))
                e.Graphics.DrawString(frmMain.OTDR.Graph.PrimaryTrace.Header.Notes, PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, (e.MarginBounds.Right - e.MarginBounds.Left) - 300, BoxHeight * 3 - 3))
                PageCursorY += (BoxHeight * 3 - 5)


                'Indent the Cursor
                cursor.Y = PageCursorY + 23
            Else
                'Draw 2 rows on the left side of page
                For i As Int16 = 0 To 1
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, (e.MarginBounds.Right - e.MarginBounds.Left), BoxHeight))
                    e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, (e.MarginBounds.Right - e.MarginBounds.Left), BoxHeight))
                    PageCursorY += BoxHeight
                Next
                'Draw the remaining rows in two columns
                For i As Int16 = 2 To 10
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, PageCenterWidth, BoxHeight))
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + PageCenterWidth, PageCursorY, PageCenterWidth, BoxHeight))

                    e.Graphics.DrawString(sText(i), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, PageCenterWidth, BoxHeight))
                    PageCursorX += PageCenterWidth
                    e.Graphics.DrawString(sText(i + 1), PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + PageCenterWidth, PageCursorY + 3, PageCenterWidth, BoxHeight))

                    PageCursorX = e.MarginBounds.Left
                    PageCursorY += BoxHeight
                    i += 1
                Next
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, PageCursorY, e.MarginBounds.Right - e.MarginBounds.Left, BoxHeight * 3))

                e.Graphics.DrawString(frmMain.OTDR.Graph.PrimaryTrace.Header.Notes, PrintFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, PageCursorY + 3, e.MarginBounds.Right - e.MarginBounds.Left, BoxHeight * 3))
                PageCursorY += (BoxHeight * 3 - 5)

                'Indent the Cursor
                cursor.Y = PageCursorY + 23
            End If
        End If   'IF SOR
    End Sub

    Private Sub DrawFooter(ByVal e As PrintPageEventArgs)
        'Draw the Page number and indicate what page of how many pages are printed
        Dim sPageText As String = "Page: " & PageNumber.ToString
        Dim sPages As String = ""
        'Draw the page text right justified at the bottom of the page
        e.Graphics.DrawString(sPageText, PrintFont, Brushes.Black, CType(e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(sPageText, PrintFont, e.MarginBounds.Width).Width), Single), e.MarginBounds.Top + e.MarginBounds.Height + 20)
        ' Date.Today has a zero time, so VB's string conversion prints only the date.
        e.Graphics.DrawString("Printed: " & Date.Today, PrintFont, Brushes.Black, CType(e.MarginBounds.Left, Single), e.MarginBounds.Top + e.MarginBounds.Height + 20)
    End Sub

    Public Sub DrawLTSData(ByVal e As PrintPageEventArgs)

        ' The LTS table uses fixed page coordinates (x 100 to 753), not the margins, so its
        ' placement does not follow margin changes.
        e.Graphics.DrawRectangle(Pens.Black, 100, cursor.Y, 653, (BoxHeight * 4))
        e.Graphics.DrawLine(Pens.Black, 100, cursor.Y + BoxHeight, 753, cursor.Y + BoxHeight)
        e.Graphics.DrawLine(Pens.Black, 100, cursor.Y + (BoxHeight * 2), 753, cursor.Y + (BoxHeight * 2))
        e.Graphics.DrawLine(Pens.Black, 100, cursor.Y + (BoxHeight * 3), 753, cursor.Y + (BoxHeight * 3))
        'vertical lines 
        e.Graphics.DrawLine(Pens.Black, 175, cursor.Y, 175, cursor.Y + (BoxHeight * 4))
        ' The vertical lines split the table into two groups of four columns: wavelength,
        ' Absolute, Relative, Reference.
        e.Graphics.DrawLine(Pens.Black, 258, cursor.Y, 258, cursor.Y + (BoxHeight * 4))
        e.Graphics.DrawLine(Pens.Black, 341, cursor.Y, 341, cursor.Y + (BoxHeight * 4))
        e.Graphics.DrawLine(Pens.Black, 426, cursor.Y, 426, cursor.Y + (BoxHeight * 4))
        e.Graphics.DrawLine(Pens.Black, 501, cursor.Y, 501, cursor.Y + (BoxHeight * 4))
        e.Graphics.DrawLine(Pens.Black, 584, cursor.Y, 584, cursor.Y + (BoxHeight * 4))
        e.Graphics.DrawLine(Pens.Black, 667, cursor.Y, 667, cursor.Y + (BoxHeight * 4))
        'Add text
        e.Graphics.DrawString("Wavelength", PrintFont, Brushes.Black, 105, cursor.Y + 3)
        e.Graphics.DrawString("850", PrintFont, Brushes.Black, 105, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString("1300", PrintFont, Brushes.Black, 105, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString("1310", PrintFont, Brushes.Black, 105, cursor.Y + (BoxHeight * 3) + 3)

        'AbsoluteColoumn

        e.Graphics.DrawString("Absolute", PrintFont, Brushes.Black, 190, cursor.Y + 3)
        e.Graphics.DrawString(Abs850, PrintFont, Brushes.Black, 190, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString(Abs1300, PrintFont, Brushes.Black, 190, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString(Abs1310, PrintFont, Brushes.Black, 190, cursor.Y + (BoxHeight * 3) + 3)

        'Relative
        e.Graphics.DrawString("Relative", PrintFont, Brushes.Black, 273, cursor.Y + 3)
        e.Graphics.DrawString(Rel850, PrintFont, Brushes.Black, 273, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString(Rel1300, PrintFont, Brushes.Black, 273, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString(Rel1310, PrintFont, Brushes.Black, 273, cursor.Y + (BoxHeight * 3) + 3)

        'Reference 

        e.Graphics.DrawString("Reference", PrintFont, Brushes.Black, 352, cursor.Y + 3)
        e.Graphics.DrawString(Ref850, PrintFont, Brushes.Black, 352, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString(Ref1300, PrintFont, Brushes.Black, 352, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString(Ref1310, PrintFont, Brushes.Black, 352, cursor.Y + (BoxHeight * 3) + 3)

        '2 nd section 
        'Wavelength from 1490 1550 1625
        e.Graphics.DrawString("Wavelength", PrintFont, Brushes.Black, 431, cursor.Y + 3)
        e.Graphics.DrawString("1490", PrintFont, Brushes.Black, 431, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString("1550", PrintFont, Brushes.Black, 431, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString("1625", PrintFont, Brushes.Black, 431, cursor.Y + (BoxHeight * 3) + 3)

        'Absolute
        e.Graphics.DrawString("Absolute", PrintFont, Brushes.Black, 516, cursor.Y + 3)
        e.Graphics.DrawString(Abs1490, PrintFont, Brushes.Black, 516, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString(Abs1550, PrintFont, Brushes.Black, 516, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString(Abs1625, PrintFont, Brushes.Black, 516, cursor.Y + (BoxHeight * 3) + 3)

        'Relative
        e.Graphics.DrawString("Relative", PrintFont, Brushes.Black, 599, cursor.Y + 3)
        e.Graphics.DrawString(Rel1490, PrintFont, Brushes.Black, 599, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString(Rel1550, PrintFont, Brushes.Black, 599, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString(Rel1625, PrintFont, Brushes.Black, 599, cursor.Y + (BoxHeight * 3) + 3)

        'Reference 
        e.Graphics.DrawString("Reference", PrintFont, Brushes.Black, 678, cursor.Y + 3)
        e.Graphics.DrawString(Ref1490, PrintFont, Brushes.Black, 678, cursor.Y + BoxHeight + 3)
        e.Graphics.DrawString(Ref1550, PrintFont, Brushes.Black, 678, cursor.Y + (BoxHeight * 2) + 3)
        e.Graphics.DrawString(Ref1625, PrintFont, Brushes.Black, 678, cursor.Y + (BoxHeight * 3) + 3)
        ' Moves past the four table rows plus one blank row.
        cursor.Y += BoxHeight * 5
    End Sub

    Public Sub GetLTSData()
        Dim lastindex As Integer = 0
        ' Returns early without touching the public fields, so they keep values from any earlier
        ' call.
        lastindex = TraceData.IndexOf("[LTS]")
        If lastindex = -1 Then Exit Sub
        Abs850 = GetParam(TraceData, "[LTS:850:ABS]", "[/LTS:850:ABS]")
        Abs1300 = GetParam(TraceData, "[LTS:1300:ABS]", "[/LTS:1300:ABS]")
        Abs1310 = GetParam(TraceData, "[LTS:1310:ABS]", "[/LTS:1310:ABS]")
        Abs1490 = GetParam(TraceData, "[LTS:1490:ABS]", "[/LTS:1490:ABS]")
        Abs1550 = GetParam(TraceData, "[LTS:1550:ABS]", "[/LTS:1550:ABS]")
        Abs1625 = GetParam(TraceData, "[LTS:1625:ABS]", "[/LTS:1625:ABS]")
        'reltive 
        Rel850 = GetParam(TraceData, "[LTS:850:REL]", "[/LTS:850:REL]")
        Rel1300 = GetParam(TraceData, "[LTS:1300:REL]", "[/LTS:1300:REL]")
        Rel1310 = GetParam(TraceData, "[LTS:1310:REL]", "[/LTS:1310:REL]")
        Rel1490 = GetParam(TraceData, "[LTS:1490:REL]", "[/LTS:1490:REL]")
        Rel1550 = GetParam(TraceData, "[LTS:1550:REL]", "[/LTS:1550:REL]")
        Rel1625 = GetParam(TraceData, "[LTS:1625:REL]", "[/LTS:1625:REL]")
        'reference 
        Dim dAbs850 As Double = 9999
        Dim dAbs1300 As Double = 9999
        Dim dAbs1310 As Double = 9999
        Dim dAbs1490 As Double = 9999
        Dim dAbs1550 As Double = 9999
        Dim dAbs1625 As Double = 9999

        Dim dRel850 As Double = 9999
        Dim dRel1300 As Double = 9999
        Dim dRel1310 As Double = 9999
        Dim dRel1490 As Double = 9999
        Dim dRel1550 As Double = 9999
        Dim dRel1625 As Double = 9999

        Try
            ' The last three characters are cut off before conversion. Text shorter than three
            ' characters, or text that is not numeric, is caught and leaves the 9999 sentinel.
            If Abs850.Length > 0 Then dAbs850 = CType(Abs850.Substring(0, Abs850.Length - 3), Double)
        Catch
            dAbs850 = 9999
        End Try
        Try
            If Abs1300.Length > 0 Then dAbs1300 = CType(Abs1300.Substring(0, Abs1300.Length - 3), Double)
        Catch
            dAbs1300 = 9999
        End Try
        Try
            If Abs1310.Length > 0 Then dAbs1310 = CType(Abs1310.Substring(0, Abs1310.Length - 3), Double)
        Catch
            dAbs1310 = 9999
        End Try
        Try
            If Abs1490.Length > 0 Then dAbs1490 = CType(Abs1490.Substring(0, Abs1490.Length - 3), Double)
        Catch
            dAbs1490 = 9999
        End Try
        Try
            If Abs1550.Length > 0 Then dAbs1550 = CType(Abs1550.Substring(0, Abs1550.Length - 3), Double)
        Catch
            dAbs1550 = 9999
        End Try
        Try
            If Abs1625.Length > 0 Then dAbs1625 = CType(Abs1625.Substring(0, Abs1625.Length - 3), Double)
        Catch
            dAbs1625 = 9999
        End Try
        'Relataive 
        Try
            If Rel850.Length > 0 Then dRel850 = CType(Rel850.Substring(0, Rel850.Length - 3), Double)
        Catch
            dAbs850 = 9999
        End Try
        Try
            If Rel1300.Length > 0 Then dRel1300 = CType(Rel1300.Substring(0, Rel1300.Length - 3), Double)
        Catch
            dAbs1300 = 9999
        End Try
        Try
            If Rel1310.Length > 0 Then dRel1310 = CType(Rel1310.Substring(0, Rel1310.Length - 3), Double)
        Catch
            dAbs1310 = 9999
        End Try
        Try
            If Rel1490.Length > 0 Then dRel1490 = CType(Rel1490.Substring(0, Rel1490.Length - 3), Double)
        Catch
            dAbs1490 = 9999
        End Try
        Try
            If Rel1550.Length > 0 Then dRel1550 = CType(Rel1550.Substring(0, Rel1550.Length - 3), Double)
        Catch
            dAbs1550 = 9999
        End Try
        Try
            If Rel1625.Length > 0 Then dRel1625 = CType(Rel1625.Substring(0, Rel1625.Length - 3), Double)
        Catch
            dAbs1625 = 9999
        End Try
        ' Ref is computed only when Abs and Rel parsed. Example: Rel -3.5 and Abs -20 give "16.5 dBm".
        If dAbs850 <> 9999 And dRel850 <> 9999 Then
            Ref850 = (dRel850 - dAbs850).ToString + " dBm"
        End If
        If dAbs1300 <> 9999 And dRel1300 <> 9999 Then
            Ref1300 = (dRel1300 - dAbs1300).ToString + " dBm"
        End If
        If dAbs1310 <> 9999 And dRel1310 <> 9999 Then
            Ref1310 = (dRel1310 - dAbs1310).ToString + " dBm"
        End If
        If dAbs1490 <> 9999 And dRel1490 <> 9999 Then
            Ref1490 = (dRel1490 - dAbs1490).ToString + " dBm"
        End If
        If dAbs1550 <> 9999 And dRel1550 <> 9999 Then
            Ref1550 = (dRel1550 - dAbs1550).ToString + " dBm"
        End If
        If dAbs1625 <> 9999 And dRel1625 <> 9999 Then
            Ref1625 = (dRel1625 - dAbs1625).ToString + " dBm"
        End If
    End Sub
    Public Function GetParam(text As String, StartKey As String, EndKey As String) As String
        ' Returns the text between the first StartKey and the first EndKey. Example: in
        ' "[A]5[/A]", start = 0 + 3 = 3 and end = 4, giving "5".
        Dim start = text.IndexOf(StartKey) + StartKey.Length
        Dim [end] = text.IndexOf(EndKey)
        ' Returns an empty string when EndKey is absent or comes before the start position.
        If [end] = -1 Then
            Return ""
        ElseIf [end] - start < 0 Then
            Return ""
        End If
        Return text.Substring(start, [end] - start)
    End Function
End Class
