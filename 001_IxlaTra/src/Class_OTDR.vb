''' <summary>
''' Owns the trace view of the application. It builds a main graph, an overview map and a preview
''' map over three ZedGraph controls, plus the identification, measurement, threshold, summary,
''' schematic, event, scope and LTS panels, and exposes all of them as public fields. Refresh pushes
''' the current primary trace into the graph, the map and the listed panels. ReloadPrimaryTrace
''' re-reads the primary trace's file from disk through the main form.
''' </summary>
Public Class Class_OTDR
    Public WithEvents Graph As Class_OTDR_Graph
    Public Map As Class_OTDR_Map
    Public Preview As Class_OTDR_Map

    Public IdentificationTab As Class_OTDR_Identification_Tab
    Public MeasurementTab As Class_OTDR_Measurement_Tab
    Public ThresholdTab As Class_OTDR_Thresholds_Tab
    Public SummaryTab As Class_OTDR_Summary_Tab
    Public SchematicTab As Class_OTDR_Schematic_Tab
    Public EventTable As Class_OTDR_EventTable
    Public ScopeTab As Class_OTDR_Scope_Tab
    Public LTSTab As Class_OTDR_LTS_Tab

    Public Sub New(ByRef zgGraph As ZedGraph.ZedGraphControl, ByRef zgMap As ZedGraph.ZedGraphControl, ByRef zgPreview As ZedGraph.ZedGraphControl)
        Graph = New Class_OTDR_Graph(zgGraph, Me)
        Map = New Class_OTDR_Map(zgMap)
        Preview = New Class_OTDR_Map(zgPreview)

        '--- create table
        IdentificationTab = New Class_OTDR_Identification_Tab
        MeasurementTab = New Class_OTDR_Measurement_Tab
        ThresholdTab = New Class_OTDR_Thresholds_Tab
        SummaryTab = New Class_OTDR_Summary_Tab
        SchematicTab = New Class_OTDR_Schematic_Tab
        ' Like the graph, the event table receives this object so it can reach sibling parts, and
        ' it fills the main form's event list view.
        EventTable = New Class_OTDR_EventTable(frmMain.ListView_EventList, Me)
        ScopeTab = New Class_OTDR_Scope_Tab
        LTSTab = New Class_OTDR_LTS_Tab

        '--- "Cursors" are, in fact, only used in the Preview-Map
        Preview.Cursors(0).Visible = False
        Preview.Cursors(1).Visible = False

        '--- the window must actually never be visible in the Preview-Map
        Preview.ViewWindow.IsVisible = False

        '--- hide x and y axis as they are not needed
        Preview.GraphControl.GraphPane.XAxis.IsVisible = False
        Preview.GraphControl.GraphPane.YAxis.IsVisible = False

    End Sub
    Public Sub Refresh()

        ' The graph is refreshed first because Map.Refresh reads the main graph's axis ranges and
        ' cursor positions.
        Graph.Refresh()
        Map.Refresh()
        IdentificationTab.Refresh()
        ThresholdTab.Refresh()
        SummaryTab.Refresh()
        SchematicTab.Refresh()
        EventTable.Refresh()
        LTSTab.Refresh()

    End Sub
    Public Sub ReloadPrimaryTrace()
        If Graph.PrimaryTrace Is Nothing Then Exit Sub
        ' Tracks whether the trace was already removed: an exception before removal is ignored
        ' silently, while one after it is reported because the trace is then gone from view.
        Dim unloaded As Boolean = False
        Try
            ' The path is saved before unloading so it stays available for the reload after the
            ' trace is removed.
            Dim filePath As String = Graph.PrimaryTrace.FilePath
            frmMain.UnloadTraceFromGraph(Graph.PrimaryTrace)
            unloaded = True
            If Not frmMain.LoadTelcordiaTraceFromPath(filePath) Then MsgBox("The trace could not be reloaded: " & filePath, MsgBoxStyle.Exclamation)
        Catch ex As Exception
            ' can easily be that only one is loaded yet, so exiting here
            If unloaded Then
                MsgBox("The trace could not be reloaded: " & ex.Message, MsgBoxStyle.Exclamation)
            End If
        End Try
    End Sub
End Class
