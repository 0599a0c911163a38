' Prints one or more OTDR traces, each across as many pages as its sections need. BeginPrint
' copies the stored path list into printVars and clears the page counter and the section flags.
' Each PrintPage event draws the page on a bitmap and calls frmMain's section routines for
' whichever sections are not yet flagged as printed. Once a trace's graph is flagged, its path is
' dropped from the working list and the next trace is loaded on the following page, with printVars
' carrying all this state from page to page.
Imports System.Drawing.Printing

Public Class clsPrintOTDRNew
    'Function to print the OTDR info...
    Public printVars As frmMain.Struct_PrintVars

    'Printing vars...

    Public WithEvents PrintDocument As New Printing.PrintDocument

    ''' <summary>
    ''' Source paths. They are kept intact so that every print job starts again from the full list
    ''' in BeginPrint.
    ''' </summary>
    Public traceCollection As New List(Of String)
    ''' <summary>
    ''' Holds the trace already loaded when the single-path constructor ran. It stays Nothing after
    ''' the list constructor, so PrintPage loads the first path itself.
    ''' </summary>
    Public trace As OTDR_Trace_Class

    Sub New(ByRef tracePath As String)
        traceCollection.Add(tracePath)
        ' Takes the trace frmMain is showing now, so the first page draws it without loading
        ' tracePath again.
        trace = frmMain.OTDR.Graph.PrimaryTrace

        printVars.printed.header = False
        printVars.printed.overview = False
        printVars.printed.LTS = False
        printVars.printed.eventTable = False
        printVars.printed.linkEvent = False
        printVars.printed.graph = False

        printVars.titleFont = New Font("Microsoft Sans Serif", 30, FontStyle.Regular, GraphicsUnit.Point)
        printVars.printFont = New Font("Microsoft Sans Serif", 8, FontStyle.Regular, GraphicsUnit.Point)
        printVars.subtitleFont = New Font("Microsoft Sans Serif", 16, FontStyle.Regular, GraphicsUnit.Point)

        printVars.boldFont = New Font("Microsoft Sans Serif", 8, FontStyle.Bold, GraphicsUnit.Point)

        printVars.spaceBetweenSubtitleAndHorizontalRule = 20

        printVars.xCoordinateOfSchematicImage = 10

        printVars.pageNumber = 1
        printVars.eventRowPosition = 0

    End Sub

    ''' <summary>
    ''' The list form leaves trace as Nothing, so PrintPage loads traceCollection(0) before drawing
    ''' the first page.
    ''' </summary>
    Sub New(ByRef tracePathList As List(Of String))
        traceCollection.AddRange(tracePathList)

        printVars.printed.header = False
        printVars.printed.overview = False
        printVars.printed.LTS = False
        printVars.printed.eventTable = False
        printVars.printed.linkEvent = False
        printVars.printed.graph = False

        printVars.titleFont = New Font("Microsoft Sans Serif", 30, FontStyle.Regular, GraphicsUnit.Point)
        printVars.printFont = New Font("Microsoft Sans Serif", 8, FontStyle.Regular, GraphicsUnit.Point)
        printVars.subtitleFont = New Font("Microsoft Sans Serif", 16, FontStyle.Regular, GraphicsUnit.Point)

        printVars.boldFont = New Font("Microsoft Sans Serif", 8, FontStyle.Bold, GraphicsUnit.Point)

        printVars.spaceBetweenSubtitleAndHorizontalRule = 20

        printVars.xCoordinateOfSchematicImage = 10

        printVars.pageNumber = 1
        printVars.eventRowPosition = 0

    End Sub

    ''' <summary>
    ''' Runs once per job, before its first page, so a document printed more than once starts over
    ''' with the full list, page 1 and cleared flags.
    ''' </summary>
    Public Sub PrintDocument_BeginPrint(sender As Object, e As PrintEventArgs) Handles PrintDocument.BeginPrint
        'Remake the list of traces to print each time
        printVars.traceCollection = New List(Of String)
        ' A copy is needed because PrintPage removes entries with RemoveAt(0), which would
        ' otherwise empty traceCollection for the next job.
        printVars.traceCollection.AddRange(traceCollection)

        'Load the first trace!
        printVars.trace = trace

        printVars.pageNumber = 1
        printVars.eventRowPosition = 0

        printVars.printed.header = False
        printVars.printed.overview = False
        printVars.printed.LTS = False
        printVars.printed.eventTable = False
        printVars.printed.linkEvent = False
        printVars.printed.graph = False
        printVars.printed.schematic = False

    End Sub

    Private Sub PrintDocument_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument.PrintPage
        ' The real drawing goes through PrintPageAsBitmap, which hands PrintPage an args object
        ' whose Graphics draws on the bitmap.
        PrintPageAsBitmap(e, Sub(pageArgs) PrintPage(sender, pageArgs))
    End Sub

    ''' <summary>
    ''' Mono's printer graphics place text in points but lines in page units, so a page is drawn on
    ''' a bitmap of 300 dots per inch (3 dots to the hundredth of an inch) and the bitmap is printed.
    ''' </summary>
    Public Shared Sub PrintPageAsBitmap(e As PrintPageEventArgs, printPage As Action(Of PrintPageEventArgs))
        ' PageBounds are in hundredths of an inch, so an 850 x 1100 Letter page gives a 2550 x
        ' 3300 bitmap.
        Using page As New Bitmap(e.PageBounds.Width * 3, e.PageBounds.Height * 3)
            ' At 100 dpi, one unscaled pixel equals one hundredth of an inch, the unit of the
            ' bounds, so point-sized text and lines agree after the 3x scale.
            page.SetResolution(100, 100)
            Using g As Graphics = Graphics.FromImage(page)
                ' Margin and page rectangles are passed unchanged and only the Graphics differs,
                ' so the section routines keep working in hundredths of an inch.
                Dim pageArgs As New PrintPageEventArgs(g, e.MarginBounds, e.PageBounds, e.PageSettings)
                ' A new bitmap starts transparent, and clearing it to white keeps undrawn areas
                ' blank on paper.
                g.Clear(Color.White)
                g.ScaleTransform(3, 3)
                printPage(pageArgs)
                ' PrintPage sets HasMorePages on pageArgs, so the value must be copied back for
                ' the job to go on to another page.
                e.HasMorePages = pageArgs.HasMorePages
            End Using
            ' Runs after the bitmap Graphics is disposed, and DrawImage shrinks the bitmap back
            ' into the page bounds.
            e.Graphics.DrawImage(page, e.PageBounds)
        End Using
    End Sub

    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        ' An empty list ends the job at once, for example when the list constructor got no paths.
        If printVars.traceCollection.Count = 0 Then
            e.HasMorePages = False
            Exit Sub
        End If

        ' Nothing means either that the list constructor was used or that the previous trace
        ' finished on the last page. The head path is then loaded into frmMain and its primary
        ' trace is used.
        If printVars.trace Is Nothing Then
            frmMain.ClearTraces()
            Call frmMain.LoadTelcordiaTraceFromPath(printVars.traceCollection(0))
            printVars.trace = frmMain.OTDR.Graph.PrimaryTrace
        End If

        printVars.pageWidth = e.MarginBounds.Right - e.MarginBounds.Left
        ' Drawing starts 20 units, a fifth of an inch, above the top margin.
        printVars.cursor.Y = e.MarginBounds.Top - 20

        ' Sections run in this order, each only while its printed flag is False, so a later page
        ' picks up whatever is still unflagged.
        If printVars.printed.header = False Then Call frmMain.OTDR_PrintHeader(e, printVars)
        If printVars.printed.overview = False Then Call frmMain.OTDR_PrintOverview(e, printVars)
        If printVars.printed.LTS = False Then Call frmMain.OTDR_PrintLTS(e, printVars)
        If printVars.printed.eventTable = False Then Call frmMain.OTDR_PrintEventTable(e, printVars)
        If printVars.printed.graph = False Then Call frmMain.OTDR_PrintGraph(e, printVars)
        ' The schematic only follows a graph already flagged as printed, whether on this page or
        ' an earlier one.
        If printVars.printed.schematic = False And printVars.printed.graph = True Then Call frmMain.OTDR_PrintSchematic(e, printVars)
        Call frmMain.OTDR_PrintFooter(e, printVars)

        ' A trace counts as finished once its graph is flagged, whatever the schematic flag says.
        If printVars.printed.graph = True Then
            'IF DONE WITH THE TRACE, THEN REMOVE IT FROM THE LIST...
            printVars.trace = Nothing
            ' The head of the list is always the trace being printed.
            printVars.traceCollection.RemoveAt(0)

            'And reset most of the printVars...

            If printVars.traceCollection.Count = 0 Then
                e.HasMorePages = False

            Else
                ' Flags and the event row start over, and the next path is loaded at the top of
                ' the next call because trace is now Nothing.
                e.HasMorePages = True
                printVars.pageNumber += 1

                printVars.printed.header = False
                printVars.printed.overview = False
                printVars.printed.LTS = False
                printVars.printed.eventTable = False
                printVars.printed.linkEvent = False
                printVars.printed.graph = False
                printVars.printed.schematic = False

                printVars.eventRowPosition = 0

            End If

        Else
            ' With the graph not yet printed, the same trace continues on another page.
            e.HasMorePages = True
            printVars.pageNumber += 1
        End If

    End Sub

End Class
