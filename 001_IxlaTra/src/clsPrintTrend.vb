' Prints trend reports for one or more OTDR traces with half-inch margins, paging like
' clsPrintOTDRNew and reusing its bitmap rendering. BeginPrint copies the stored paths into
' printVars and clears the page counter and every section flag, including the scope-image flag.
' Each page works out pass/fail before the trend header, then runs scope images, overview, LTS,
' event table, graph and schematic. From the overview on, each section waits for the one before it
' to be flagged. When the graph is flagged, the path is removed and the next trace starts on a new
' page.
Imports System.Drawing.Printing

Public Class clsPrintTrend
    'Function to print the OTDR info...
    Public printVars As frmMain.Struct_PrintVars

    'Printing vars...

    Public WithEvents PrintDocument As New Printing.PrintDocument

    ''' <summary>
    ''' Source paths, copied afresh at every BeginPrint so that repeated jobs print the full list.
    ''' </summary>
    Public traceCollection As New List(Of String)
    ''' <summary>
    ''' Set only by the single-path constructor. Nothing makes PrintPage load the head path itself.
    ''' </summary>
    Public trace As OTDR_Trace_Class

    'Constructor to create a new object correctly...
    Sub New(ByRef tracePath As String)

        traceCollection.Add(tracePath)
        ' The trace frmMain shows now is used for the first page without loading tracePath again.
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
    ''' Leaves trace as Nothing, so the first page loads traceCollection(0).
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

    Public Sub PrintDocument_BeginPrint(sender As Object, e As PrintEventArgs) Handles PrintDocument.BeginPrint
        'Remake the list of traces to print each time
        printVars.traceCollection = New List(Of String)
        ' A copy, since PrintPage removes printed paths from printVars.traceCollection.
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
        ' The scope-image flag must be cleared here too, or a second job would skip the scope
        ' images.
        printVars.printed.scopeImages = False

    End Sub

    Private Sub PrintDocument_QueryPageSettings(sender As Object, e As Printing.QueryPageSettingsEventArgs) Handles PrintDocument.QueryPageSettings
        ' Margins are in hundredths of an inch, so 50 gives half an inch on every side, applied as
        ' each page is queried.
        e.PageSettings.Margins = New Printing.Margins(50, 50, 50, 50)

    End Sub

    Private Sub PrintDocument_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument.PrintPage
        ' Shares the OTDR printer's bitmap rendering, drawing at 3x scale and copying HasMorePages
        ' back.
        clsPrintOTDRNew.PrintPageAsBitmap(e, Sub(pageArgs) PrintPage(sender, pageArgs))
    End Sub

    Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
        'Do the header
        If printVars.traceCollection.Count = 0 Then
            ' An empty list ends the job without drawing.
            e.HasMorePages = False
            Exit Sub
        End If

        ' A finished or never-loaded trace is replaced by loading the head path into frmMain.
        If printVars.trace Is Nothing Then
            frmMain.ClearTraces()
            Call frmMain.LoadTelcordiaTraceFromPath(printVars.traceCollection(0))
            printVars.trace = frmMain.OTDR.Graph.PrimaryTrace
        End If
        printVars.pageWidth = e.MarginBounds.Right - e.MarginBounds.Left
        ' Unlike the OTDR printout, drawing starts right at the top margin.
        printVars.cursor.Y = e.MarginBounds.Top

        If printVars.printed.header = False Then
            ' Pass/fail is evaluated on the trace before its header is drawn.
            printVars.trace.DeterminePassFail()
            Call frmMain.OTDR_PrintHeader_Trend(e, printVars)
        End If

        If printVars.printed.scopeImages = False Then Call frmMain.OTDR_PrintScopeImages_Trend(e, printVars)

        If printVars.printed.overview = False Then Call frmMain.OTDR_PrintOverview_Trend(e, printVars)

        ' Each section from here on requires the previous flag to be True. If a routine sets its
        ' flag during this call, the next test on the same page already sees it.
        If printVars.printed.overview = True And printVars.printed.LTS = False Then Call frmMain.OTDR_PrintLTS(e, printVars)
        If printVars.printed.LTS = True And printVars.printed.eventTable = False Then Call frmMain.OTDR_PrintEventTable(e, printVars)
        If printVars.printed.eventTable = True And printVars.printed.graph = False Then Call frmMain.OTDR_PrintGraph(e, printVars)
        If printVars.printed.graph = True And printVars.printed.schematic = False Then Call frmMain.OTDR_PrintSchematic(e, printVars)
        ' The trend footer is drawn on every page.
        Call frmMain.OTDR_PrintFooter_Trend(e, printVars)

        ' A flagged graph marks the trace as finished, even if the schematic is not yet flagged.
        If printVars.printed.graph = True Then
            'IF DONE WITH THE TRACE, THEN REMOVE IT FROM THE LIST...
            printVars.trace = Nothing
            ' The trace being printed is always the head of the list.
            printVars.traceCollection.RemoveAt(0)

            'And reset most of the printVars...

            If printVars.traceCollection.Count = 0 Then
                e.HasMorePages = False

            Else
                ' Flags, including scopeImages, and the event row are reset for the next trace,
                ' which loads on the next call.
                e.HasMorePages = True
                printVars.pageNumber += 1

                printVars.printed.header = False
                printVars.printed.overview = False
                printVars.printed.LTS = False
                printVars.printed.eventTable = False
                printVars.printed.linkEvent = False
                printVars.printed.graph = False
                printVars.printed.schematic = False
                printVars.printed.scopeImages = False

                printVars.eventRowPosition = 0

            End If

        Else
            ' The same trace continues on another page until its graph is flagged.
            e.HasMorePages = True
            printVars.pageNumber += 1
        End If
    End Sub

End Class
