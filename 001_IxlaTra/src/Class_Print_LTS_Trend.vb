' Prints one page per LTS file queued in printVars.fileCollection, which the caller fills before
' calling Document.Print. Each PrintPage event takes files off the front of the queue, skipping
' any that LTS.isLTSFile rejects, and loads the first one it accepts. It then hands the page and
' the shared printVars to frmMain's header, image, measurement and footer routines in that order.
' The shrinking queue is what ends the job, since HasMorePages stays True while files remain.
Imports System.Drawing.Printing

Public Class Class_Print_LTS_Trend
    ''' <summary>
    ''' Shared drawing state (queue, fonts, cursor, page width and page number), passed by reference
    ''' to every frmMain print routine.
    ''' </summary>
    Public printVars As frmMain.Struct_PrintVars_LTS

    Public WithEvents Document As New PrintDocument() ' The document to be printed.

    Public Sub New()
        printVars.fileCollection = New List(Of String)
        printVars.printed.header = False
        printVars.printed.LTS = False
        printVars.printed.images = False

        printVars.titleFont = New Font("Microsoft Sans Serif", 30, FontStyle.Regular, GraphicsUnit.Point)
        printVars.printFont = New Font("Microsoft Sans Serif", 8, FontStyle.Regular, GraphicsUnit.Point)
        printVars.subtitleFont = New Font("Microsoft Sans Serif", 16, FontStyle.Regular, GraphicsUnit.Point)
        printVars.boldFont = New Font("Microsoft Sans Serif", 8, FontStyle.Bold, GraphicsUnit.Point)

        printVars.spaceBetweenSubtitleAndHorizontalRule = 20
        printVars.pageNumber = 1
    End Sub

    ''' <summary>
    ''' Margins are in hundredths of an inch, so 50 gives half an inch on each side; the page
    ''' routine lays out inside e.MarginBounds.
    ''' </summary>
    Private Sub PrintDocument_QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs) Handles Document.QueryPageSettings
        ' Set margins.
        e.PageSettings.Margins = New Margins(50, 50, 50, 50)
    End Sub

    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles Document.BeginPrint

    End Sub

    ''' <summary>
    ''' Draws the page on a bitmap that is then printed (Mono's printer graphics misplace text).
    ''' </summary>
    Private Sub Document_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles Document.PrintPage
        clsPrintOTDRNew.PrintPageAsBitmap(e, Sub(pageArgs) PrintDocument1_PrintPage(sender, pageArgs))
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)

        Dim filetmp As String = ""
        ' Files are removed even when rejected, so a queue holding only non-LTS files empties and
        ' ends the job without drawing a trace.
        Do
            If printVars.fileCollection.Count = 0 Then
                e.HasMorePages = False
                Exit Sub
            End If
            filetmp = printVars.fileCollection(0)
            printVars.fileCollection.RemoveAt(0)
        Loop While Not (LTS.isLTSFile(filetmp))

        printVars.file = New LTS(False)
        printVars.file.loadFile(filetmp)

        ' With a page 850 wide and margins of 50, MarginBounds runs from 50 to 800, giving a width
        ' of 750. The cursor starts at the top margin for the header routine.
        printVars.pageWidth = e.MarginBounds.Right - e.MarginBounds.Left
        printVars.cursor.Y = e.MarginBounds.Top

        frmMain.LTS_PrintHeader_Trend(e, printVars)
        frmMain.LTS_PrintImages_Trend(e, printVars)
        frmMain.LTS_PrintMeasurements_Trend(e, printVars)
        frmMain.LTS_PrintFooter_Trend(e, printVars)

        If printVars.fileCollection.Count = 0 Then
            e.HasMorePages = False
        Else
            e.HasMorePages = True
        End If
    End Sub
End Class
