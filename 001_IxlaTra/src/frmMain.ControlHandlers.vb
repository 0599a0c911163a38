' Connects the main form's menus, buttons, lists and scrollbars to the OTDR graph, the file
' browser and the loaded trace, LTS and OSA data. Each test-standard menu item passes one standard
' constant to one of three setters: primary trace, selection or folder. Event-table buttons and
' context-menu items call the same event operations, and selecting a table row moves the graph
' cursors onto that event. Double-clicking a file list item loads or unloads a .sor trace (at most
' two at once), an .lts file (one at a time) or an .osa file, with LoadTelcordiaTraceFromPath
' doing the trace registration and tab updates. The zoom button's text picks which axis the
' vertical scrollbar controls, and the horizontal scrollbar moves whichever of Cursors(0) or
' Cursors(1) is active.
Imports ZedGraph
Imports Ionic.Zip
Imports System.Drawing.Drawing2D

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Module Control"

#Region "Menu"
#Region "EDIT"

    'SET TEST STANDARD
    Public Sub Menu_Edit_SetTestStandard_Primary_100G_SR10_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_100G_SR10_OM3.Click

        ' Each "Primary" menu handler passes one standard constant to SetTestStandard_PrimaryTrace
        ' and does nothing else, so all the behaviour lives in that setter.
        SetTestStandard_PrimaryTrace(STANDARD_100G_SR10_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_100G_SR10_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_100G_SR10_OM4.Click

        SetTestStandard_PrimaryTrace(STANDARD_100G_SR10_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_1G_LX_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_1G_LX_SM.Click

        SetTestStandard_PrimaryTrace(STANDARD_1G_LX_SM)
    End Sub
    ''' <summary>
    ''' This handler is wired to the Menu_Edit_SetTestStandard_Primary_10G_LX_SM item and passes
    ''' STANDARD_10G_LX4_SM, so that menu entry selects the LX4 constant.
    ''' </summary>
    Public Sub Menu_Edit_SetTestStandard_Primary_10G_LX4_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_10G_LX_SM.Click

        SetTestStandard_PrimaryTrace(STANDARD_10G_LX4_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_10G_E_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_10G_E_SM.Click

        SetTestStandard_PrimaryTrace(STANDARD_10G_E_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_10G_L_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_10G_L_SM.Click

        SetTestStandard_PrimaryTrace(STANDARD_10G_L_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_40G_LR4_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_40G_LR4_SM.Click

        SetTestStandard_PrimaryTrace(STANDARD_40G_LR4_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_100G_LR4_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_100G_LR4_SM.Click

        SetTestStandard_PrimaryTrace(STANDARD_100G_LR4_SM)
    End Sub

    ''' <summary>
    ''' The "Selection" group offers a larger set of standards than the primary group and routes
    ''' each one to SetTestStandard_Selection.
    ''' </summary>
    Public Sub Menu_Edit_SetTestStandard_Selection_ANSI_TIA_568_3_E_2022_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_ANSI_TIA_568_3_E_2022.Click

        SetTestStandard_Selection(STANDARD_ANSI_TIA_568_3_E_2022)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_ISO_IEC_14763_3_2014_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_ISO_IEC_14763_3_2014.Click

        SetTestStandard_Selection(STANDARD_ISO_IEC_14763_3_2014)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_ISO_IEC_11801_2017_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_ISO_IEC_11801_2017.Click

        SetTestStandard_Selection(STANDARD_ISO_IEC_11801_2017)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_EN_50173_2018_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_EN_50173_2018.Click

        SetTestStandard_Selection(STANDARD_EN_50173_2018)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_1G_SX_OM1_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_1G_SX_OM1.Click

        SetTestStandard_Selection(STANDARD_1G_SX_OM1)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_1G_SX_OM2_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_1G_SX_OM2.Click

        SetTestStandard_Selection(STANDARD_1G_SX_OM2)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_1G_LX_OMX_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_1G_LX_OMX.Click

        SetTestStandard_Selection(STANDARD_1G_LX_OMX)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_10G_S_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_10G_S_OM3.Click

        SetTestStandard_Selection(STANDARD_10G_S_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_10G_S_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_10G_S_OM4.Click

        SetTestStandard_Selection(STANDARD_10G_S_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_10G_LX4_OMX_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_10G_LX4_OMX.Click

        SetTestStandard_Selection(STANDARD_10G_LX4_OMX)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_40G_SR4_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_40G_SR4_OM3.Click

        SetTestStandard_Selection(STANDARD_40G_SR4_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_40G_SR4_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_40G_SR4_OM4.Click

        SetTestStandard_Selection(STANDARD_40G_SR4_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_100G_SR4_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_100G_SR4_OM3.Click

        SetTestStandard_Selection(STANDARD_100G_SR4_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_100G_SR4_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_100G_SR4_OM4.Click

        SetTestStandard_Selection(STANDARD_100G_SR4_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_100G_SR10_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_100G_SR10_OM3.Click

        SetTestStandard_Selection(STANDARD_100G_SR10_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_100G_SR10_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_100G_SR10_OM4.Click

        SetTestStandard_Selection(STANDARD_100G_SR10_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_1G_LX_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_1G_LX_SM.Click

        SetTestStandard_Selection(STANDARD_1G_LX_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_10G_LX_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_10G_LX_SM.Click

        ' The 10G_LX_SM selection item passes STANDARD_10G_LX4_SM, the same constant the matching
        ' primary and folder items use.
        SetTestStandard_Selection(STANDARD_10G_LX4_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_10G_E_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_10G_E_SM.Click

        SetTestStandard_Selection(STANDARD_10G_E_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_10G_L_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_10G_L_SM.Click

        SetTestStandard_Selection(STANDARD_10G_L_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_40G_LR4_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_40G_LR4_SM.Click

        SetTestStandard_Selection(STANDARD_40G_LR4_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Selection_100G_LR4_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Selection_100G_LR4_SM.Click

        SetTestStandard_Selection(STANDARD_100G_LR4_SM)
    End Sub

    ''' <summary>
    ''' The "Folder" group mirrors the selection list item for item but calls
    ''' SetTestStandard_Folder.
    ''' </summary>
    Public Sub Menu_Edit_SetTestStandard_Folder_ANSI_TIA_568_3_E_2022_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_ANSI_TIA_568_3_E_2022.Click

        SetTestStandard_Folder(STANDARD_ANSI_TIA_568_3_E_2022)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_ISO_IEC_14763_3_2014_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_ISO_IEC_14763_3_2014.Click

        SetTestStandard_Folder(STANDARD_ISO_IEC_14763_3_2014)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_ISO_IEC_11801_2017_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_ISO_IEC_11801_2017.Click

        SetTestStandard_Folder(STANDARD_ISO_IEC_11801_2017)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_EN_50173_2018_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_EN_50173_2018.Click

        SetTestStandard_Folder(STANDARD_EN_50173_2018)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_1G_SX_OM1_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_1G_SX_OM1.Click

        SetTestStandard_Folder(STANDARD_1G_SX_OM1)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_1G_SX_OM2_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_1G_SX_OM2.Click

        SetTestStandard_Folder(STANDARD_1G_SX_OM2)
    End Sub

    Public Sub Menu_Edit_SetTestStandard_Folder_1G_LX_OMX_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_1G_LX_OMX.Click

        SetTestStandard_Folder(STANDARD_1G_LX_OMX)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_10G_S_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_10G_S_OM3.Click

        SetTestStandard_Folder(STANDARD_10G_S_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_10G_S_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_10G_S_OM4.Click

        SetTestStandard_Folder(STANDARD_10G_S_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_10G_LX4_OMX_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_10G_LX4_OMX.Click

        SetTestStandard_Folder(STANDARD_10G_LX4_OMX)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_40G_SR4_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_40G_SR4_OM3.Click

        SetTestStandard_Folder(STANDARD_40G_SR4_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_40G_SR4_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_40G_SR4_OM4.Click

        SetTestStandard_Folder(STANDARD_40G_SR4_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_100G_SR4_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_100G_SR4_OM3.Click

        SetTestStandard_Folder(STANDARD_100G_SR4_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_100G_SR4_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_100G_SR4_OM4.Click

        SetTestStandard_Folder(STANDARD_100G_SR4_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_100G_SR10_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_100G_SR10_OM3.Click

        SetTestStandard_Folder(STANDARD_100G_SR10_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_100G_SR10_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_100G_SR10_OM4.Click

        SetTestStandard_Folder(STANDARD_100G_SR10_OM4)
    End Sub

    Public Sub Menu_Edit_SetTestStandard_Folder_1G_LX_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_1G_LX_SM.Click

        SetTestStandard_Folder(STANDARD_1G_LX_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_10G_LX_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_10G_LX_SM.Click

        ' As in the other two groups, the 10G_LX_SM folder item maps to STANDARD_10G_LX4_SM.
        SetTestStandard_Folder(STANDARD_10G_LX4_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_10G_E_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_10G_E_SM.Click

        SetTestStandard_Folder(STANDARD_10G_E_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_10G_L_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_10G_L_SM.Click

        SetTestStandard_Folder(STANDARD_10G_L_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_40G_LR4_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_40G_LR4_SM.Click

        SetTestStandard_Folder(STANDARD_40G_LR4_SM)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Folder_100G_LR4_SM_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Folder_100G_LR4_SM.Click

        SetTestStandard_Folder(STANDARD_100G_LR4_SM)
    End Sub

#End Region
#End Region

#Region "Trace Events"

    ''' <summary>
    ''' The panel buttons and the context-menu items below call the same AddNewEvent, RemoveEvent,
    ''' SetEventAsEOF, SetEventAsLaunch and SetEventAsReceive methods, so both paths behave the
    ''' same.
    ''' </summary>
    Private Sub Button_AddEvent_Click(sender As Object, e As EventArgs) Handles Button_AddEvent.Click
        AddNewEvent()
    End Sub

    Private Sub Button_RemoveEvent_Click(sender As Object, e As EventArgs) Handles Button_RemoveEvent.Click
        RemoveEvent()
    End Sub

    Private Sub Button_SetEventAsEOF_Click(sender As Object, e As EventArgs) Handles Button_SetEventAsEOF.Click
        SetEventAsEOF()
    End Sub

    Private Sub Button_EventSetLaunch_Click(sender As Object, e As EventArgs) Handles Button_EventSetLaunch.Click
        SetEventAsLaunch()
    End Sub

    Private Sub Button_EventSetReceive_Click(sender As Object, e As EventArgs) Handles Button_EventSetReceive.Click
        SetEventAsReceive()
    End Sub

    Private Sub RefreshAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RefreshAnalysis_ToolStripMenuItem.Click
        RefreshEventAnalysis()
    End Sub

    Private Sub RemoveEvent_Click(sender As Object, e As EventArgs) Handles RemoveEvent_ToolStripMenuItem.Click
        RemoveEvent()
    End Sub

    Private Sub SetLaunch_ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetLaunch_ToolStripMenuItem.Click
        SetEventAsLaunch()
    End Sub

    Private Sub SetReceive_ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetReceive_ToolStripMenuItem.Click
        SetEventAsReceive()
    End Sub

    Private Sub SetEndToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetEndEvent_ToolStripMenuItem.Click
        SetEventAsEOF()
    End Sub

    Private Sub RecalculateEventLoss_ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RecalculateEventLoss_ToolStripMenuItem.Click
        ' Returns when no table row is selected, so GetEventFromSelectedTableItem is only reached
        ' with a selection.
        If ListView_EventList.SelectedItems.Count = 0 Then
            Return
        End If
        Dim ev As OTDR_Event_Class = GetEventFromSelectedTableItem()
        ev.RecalculateLoss()
        ' Changing one event's loss can change the trace verdict, so pass/fail is re-evaluated on
        ' the primary trace and the schematic is rebuilt from it afterwards.
        OTDR.Graph.PrimaryTrace.DeterminePassFail()
        OTDR.SchematicTab.CreateFromTrace(OTDR.Graph.PrimaryTrace, 20, 20)

    End Sub

    Private Sub AddEvent_Click(sender As Object, e As EventArgs) Handles AddEvent_ToolStripMenuItem.Click
        AddNewEvent()
    End Sub

    ''' <summary>
    ''' Puts the graph cursors on an event. A point event moves to its single Index. A span event
    ''' puts Cursors(0) on SpanBeginIndex and Cursors(1) on SpanEndIndex. After that, the active
    ''' cursor is drawn solid and the other dashed.
    ''' </summary>
    Public Sub EventList_SelectEvent(ByRef ev As OTDR_Event_Class)

        UpdateEventTableButtonsAndContextMenu(ev)

        If ev.Flags.Span = False Then
            MoveToIndex(ev.Index)
            OTDR.Graph.Refresh()
        Else
            ' Saves which cursor was active before the span handling, so the user's choice
            ' survives the selection.
            Dim containsC1 As Boolean = OTDR.Graph.Cursors(0).Active

            ' Active is set to True before the begin index and False before the end index, so the
            ' two MoveToIndex calls land on different cursors.
            OTDR.Graph.Cursors(0).Active = True
            MoveToIndex(ev.SpanBeginIndex)

            OTDR.Graph.Cursors(0).Active = False
            MoveToIndex(ev.SpanEndIndex)

            OTDR.Graph.Cursors(0).Active = containsC1

            OTDR.Graph.Refresh()
        End If


        ' Styles and colours follow the active cursor: dark blue for Cursors(0) and dark red for
        ' Cursors(1), applied to its two splice-zone curves and to the LSA curves.
        If OTDR.Graph.Cursors(0).Active = True Then
            OTDR.Graph.Cursors(0).Line.Line.Style = DashStyle.Solid
            OTDR.Graph.Cursors(1).Line.Line.Style = DashStyle.Dash
            ' Any exception while colouring Cursors(0) is swallowed, and the scrollbar update
            ' after End Try still runs.
            Try
                OTDR.Graph.Cursors(0).SpliceZones(0).MyCurve.Color = Color.DarkBlue
                OTDR.Graph.Cursors(0).SpliceZones(1).MyCurve.Color = Color.DarkBlue
                ' ZedGraph's CurveList indexer by label returns Nothing when no curve has that
                ' label, hence the checks before recolouring.
                Dim c As CurveItem = OTDR.Graph.GraphControl.GraphPane.CurveList("LSACurve1")
                If c IsNot Nothing Then c.Color = Color.DarkBlue
                c = OTDR.Graph.GraphControl.GraphPane.CurveList("LSACurve2")
                If c IsNot Nothing Then c.Color = Color.DarkBlue
            Catch
            End Try
            ' The horizontal scrollbar tracks the active cursor's index, so a later scroll
            ' continues from where the event put it.
            HScrollBar1.Value = CInt(OTDR.Graph.Cursors(0).Index)
        Else
            OTDR.Graph.Cursors(1).Line.Line.Style = DashStyle.Solid
            OTDR.Graph.Cursors(0).Line.Line.Style = DashStyle.Dash
            ' In this branch Cursors(1) is active, so its index drives the scrollbar. Unlike the
            ' Cursors(0) branch, its recolouring is not wrapped in Try.
            HScrollBar1.Value = CInt(OTDR.Graph.Cursors(1).Index)
            OTDR.Graph.Cursors(1).SpliceZones(0).MyCurve.Color = Color.DarkRed
            OTDR.Graph.Cursors(1).SpliceZones(1).MyCurve.Color = Color.DarkRed
            Dim c As CurveItem = OTDR.Graph.GraphControl.GraphPane.CurveList("LSACurve1")
            If c IsNot Nothing Then
                c.Color = Color.DarkRed
            End If
            c = OTDR.Graph.GraphControl.GraphPane.CurveList("LSACurve2")
            If c IsNot Nothing Then
                c.Color = Color.DarkRed
            End If
        End If

        ' Cursor positions are final at this point, so the cursor-moved handling and both redraws
        ' run once, after all moves and styling.
        OTDR.Graph.Handles_Cursor_Moved()
        OTDR.Map.Refresh()
        OTDR.Graph.Refresh()
    End Sub

    Public Sub EventList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView_EventList.SelectedIndexChanged

        If ListView_EventList.SelectedItems.Count = 0 Then
            Return
        End If
        ' The table is zero-based and Events.Collection is read at row index plus one: selecting
        ' the first row (index 0) loads collection item 1.
        Dim i As Integer = ListView_EventList.SelectedItems(0).Index + 1
        Dim ev As OTDR_Event_Class = OTDR.Graph.PrimaryTrace.Events.Collection(i)

        EventList_SelectEvent(ev)


    End Sub

#End Region

#Region "SplitContainer2 (Map)"

    ''' <summary>
    ''' Redraws the map after the splitter changes the panel size. Errors during that redraw are
    ''' caught and only kept in a local string.
    ''' </summary>
    Private Sub SplitContainer2_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer2.SplitterMoved
        Try
            If OTDR IsNot Nothing Then
                OTDR.Map.Refresh()
            End If

        Catch ex As Exception
            Dim s As String = ex.ToString
        End Try
        SplitContainer2.Refresh()
    End Sub


#End Region

#Region "FileList"

    Private Sub TextBox_FileListDirectory_Click(sender As Object, e As EventArgs) Handles TextBox_FileListDirectory.Click
        FileList_SelectDirectory()
    End Sub

    Private Sub ListView_ProjectList_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView_ProjectList.MouseDoubleClick
        ' Loaded traces are cleared before the directory change is tried, so they are gone even if
        ' navigation fails.
        ClearTraces()

        ' The "[BACK]" row moves to the parent directory. At a root, GetParent gives Nothing and
        ' FullName throws. GetFiles throws if the parent cannot be listed. Either way the method
        ' returns without saving the setting or refreshing the list.
        If ListView_ProjectList.SelectedItems(0).Text = "[BACK]" Then
            Try
                ' The in-memory setting is already changed here, before GetFiles checks the new
                ' directory.
                My.Settings.FileDirectory = IO.Directory.GetParent(My.Settings.FileDirectory).FullName
                Dim filestest() As String = IO.Directory.GetFiles(My.Settings.FileDirectory)
            Catch ex As Exception
                Return
            End Try
        Else
            ' For ordinary project rows, the item's Name holds the directory path to open.
            My.Settings.FileDirectory = ListView_ProjectList.SelectedItems(0).Name
        End If

        ' Saving persists the directory, and FileList_Refresh then lists it.
        My.Settings.Save()

        FileList_Refresh()
    End Sub

    Private Sub ListView_FileList_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView_FileList.MouseDoubleClick

        Dim selectedItem As ListViewItem

        selectedItem = ListView_FileList.SelectedItems(0)

        If selectedItem Is Nothing Then Return

        ' File list items keep the full file path in Name, while Text holds what is shown.
        Dim p As String = selectedItem.Name

        If IO.File.Exists(p) Then
            ' The extension is lowercased, so ".SOR" and ".sor" both match. Files with other
            ' extensions are ignored.
            Dim ext As String = IO.Path.GetExtension(p).ToLower()

            If ext = ".sor" Then ' Is a telcordia trace
                ' A .sor double-click toggles: an already loaded path is unloaded and its row set
                ' back to black; otherwise it is loaded.
                If OTDR.Graph.LoadedTraces.Contains(p) Then
                    ListView_FileList_MouseDoubleClick_UnloadTelcordiaTrace(p)

                    selectedItem.ForeColor = Color.Black
                    ListView_FileList.SelectedItems.Clear()
                    OTDR.Refresh()
                Else

                    ' A third trace is refused without any message while two are loaded; the user
                    ' has to unload one first.
                    If OTDR.Graph.LoadedTraces.Count = 2 Then

                        Return


                    End If
                    If ListView_FileList_MouseDoubleClick_LoadTelcordiaTrace() = False Then Return
                    ' After a successful load, the row takes the colour of the graph curve with
                    ' the same label (red for the first trace, blue for the second).
                    selectedItem.ForeColor = OTDR.Graph.GraphControl.GraphPane.CurveList(p).Color
                    ListView_FileList.SelectedItems.Clear()
                End If
            ElseIf ext = ".lts" Then
                ' Every row is reset to black because only one LTS file is shown at a time and
                ' only the newly loaded one is marked red.
                For Each item As ListViewItem In ListView_FileList.Items
                    item.ForeColor = Color.Black
                Next

                ' With no LTS loaded, a new LTS object is created, loaded from the path and its
                ' controls enabled.
                If LTS_LoadedFile Is Nothing Then
                    LTS_LoadedFile = New LTS(True)
                    LTS_LoadedFile.loadFile(p)
                    LTS_LoadedFile.enableControls()
                    selectedItem.ForeColor = Color.Red
                Else
                    ' Double-clicking the loaded LTS file again unloads it and leaves nothing
                    ' loaded. Any other .lts path replaces the current one.
                    If p = LTS_LoadedFile.LoadedFilePath Then
                        LTS_LoadedFile.unloadFile()
                        LTS_LoadedFile.disableControls()

                        LTS_LoadedFile = Nothing
                    Else
                        ' The old LTS is unloaded and its controls disabled before the new object
                        ' loads, so two files never hold the controls at once.
                        LTS_LoadedFile.unloadFile()
                        LTS_LoadedFile.disableControls()
                        LTS_LoadedFile = Nothing
                        LTS_LoadedFile = New LTS(True)
                        LTS_LoadedFile.loadFile(p)
                        LTS_LoadedFile.enableControls()
                        selectedItem.ForeColor = Color.Red
                    End If
                End If

            ElseIf ext = ".osa" Then
                ' Each OSA double-click builds a new data object. The record is shown (graph, tables,
                ' labels) only when the load succeeds.
                For Each item As ListViewItem In ListView_FileList.Items
                    ' As with LTS, all rows go back to black; the OSA branch does not colour the
                    ' chosen row.
                    item.ForeColor = Color.Black
                Next

                OSAFileData = New OSA_File_Class()
                If OSAFileData.Load(p) = True Then
                    OSA_ShowLoadedFile()
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Loads a .sor file as a trace and adds it to the graph. It returns False, with nothing
    ''' registered, if the file is missing or Load fails. On success the first trace becomes primary
    ''' (red), gets the cursors and is added to the graph and map. A second trace becomes
    ''' SecondaryTrace (blue).
    ''' </summary>
    Public Function LoadTelcordiaTraceFromPath(path As String) As Boolean
        If IO.File.Exists(path) = False Then Return False

        Dim _t As New OTDR_Trace_Class(path)

        If _t.Load = False Then
            Return False
        End If

        ' Pass/fail and the threshold and summary tabs use the newly loaded trace, even when it
        ' becomes the secondary one.
        _t.DeterminePassFail()
        OTDR.ThresholdTab.UpdateFromTrace(_t)
        OTDR.SummaryTab.UpdateFromTrace(_t)

        ' The key here, the curve label and the CurveItem lookups below all use _t.FilePath, so
        ' unloading by path and colouring rows depend on that value.
        OTDR.Graph.LoadedTraces.Add(_t, _t.FilePath)

        Dim traceColor As Color = Color.Red

        ' Count is checked after the Add: loading into an empty graph gives 1 (red, cursors
        ' added); loading while one trace is loaded gives 2 (blue, secondary).
        If OTDR.Graph.LoadedTraces.Count = 2 Then
            traceColor = Color.Blue
            OTDR.Graph.SecondaryTrace = _t
        Else
            ' The two cursors are added to the graph only with the first trace, so a second load
            ' does not add them again.
            OTDR.Graph.Cursors(0).AddToGraph()
            OTDR.Graph.Cursors(1).AddToGraph()
        End If

        OTDR.Graph.GraphControl.GraphPane.AddCurve(_t.FilePath, _t.ZedGraph.PointList, traceColor, SymbolType.Default)
        OTDR.Map.GraphControl.GraphPane.AddCurve(_t.FilePath, _t.ZedGraph.PointList, traceColor, SymbolType.Default)

        ' Each trace keeps the CurveItem for its own graph and map curve, found by the FilePath
        ' label used in the two AddCurve calls.
        _t.ZedGraph.CurveItem = OTDR.Graph.GraphControl.GraphPane.CurveList(_t.FilePath)
        _t.Map.CurveItem = OTDR.Map.GraphControl.GraphPane.CurveList(_t.FilePath)

        ' Only the first loaded trace becomes primary; a second load leaves PrimaryTrace as it
        ' was.
        If OTDR.Graph.LoadedTraces.Count = 1 Then
            ChangePrimaryTrace(_t)
        End If

        ' The measurement and schematic tabs are built from PrimaryTrace, so after a second load
        ' they still show the first trace.
        OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)

        OTDR.Graph.Refresh()
        OTDR.Map.Refresh()


        OTDR.SchematicTab.CreateFromTrace(OTDR.Graph.PrimaryTrace, 20, 20)
        Tab_Schematic.Refresh()

        ' Each scope image is set only when the trace carries one, so a trace without images
        ' leaves the scope tab's current images in place.
        If _t.ScopeImage IsNot Nothing Then
            OTDR.ScopeTab.SetImage(_t.ScopeImage)
        End If
        If _t.ScopeImage2 IsNot Nothing Then
            OTDR.ScopeTab.SetImage2(_t.ScopeImage2)
        End If

        ' Zoom may change as curves are added, so the scrollbar is synced again with the current
        ' zoom value.
        UpdateZoomScrollbar()

        If _t.LTSFile IsNot Nothing Then
            OTDR.LTSTab.Refresh()
        End If

        Return True
    End Function

    ''' <summary>
    ''' Reads the path from the selected row's Name and loads it through LoadTelcordiaTraceFromPath,
    ''' returning its result.
    ''' </summary>
    Private Function ListView_FileList_MouseDoubleClick_LoadTelcordiaTrace() As Boolean
        Dim selectedItem As ListViewItem
        selectedItem = ListView_FileList.SelectedItems(0)
        If selectedItem Is Nothing Then Return False
        Return LoadTelcordiaTraceFromPath(selectedItem.Name)
    End Function

    ''' <summary>
    ''' Finds the trace object by its path key in LoadedTraces and passes it to
    ''' UnloadTraceFromGraph.
    ''' </summary>
    Private Sub ListView_FileList_MouseDoubleClick_UnloadTelcordiaTrace(Path As String)
        UnloadTraceFromGraph(OTDR.Graph.LoadedTraces.Item(Path))
    End Sub

    ''' <summary>
    ''' Clicking the same column again flips the sort direction. A new column starts ascending and
    ''' is remembered for the next click: column 3 clicked twice sorts ascending, then descending.
    ''' </summary>
    Private Sub ListView_FileList_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView_FileList.ColumnClick

        ' Determine whether the column is the same as the last column clicked.
        If e.Column = ListView_FileList_LastColumnClicked Then
            ' Reverse the current sort direction for this column.
            If ListView_FileList.Sorting = SortOrder.Ascending Then
                ListView_FileList.Sorting = SortOrder.Descending
            Else
                ListView_FileList.Sorting = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            ListView_FileList.Sorting = SortOrder.Ascending
            ListView_FileList_LastColumnClicked = e.Column
        End If

        ' Columns 2, 3 and 4 are compared as numbers, column 1 as dates, and the rest as text. A
        ' new comparer is set on every click, and it carries the chosen direction.
        If e.Column = 2 Or e.Column = 3 Or e.Column = 4 Then
            ' Set the ListViewItemSorter property to a new ListViewItemComparer object.
            ListView_FileList.ListViewItemSorter = New ListViewItemComparer_Numeric(e.Column, ListView_FileList.Sorting)
        ElseIf e.Column = 1 Then
            ListView_FileList.ListViewItemSorter = New ListViewItemComparer_Date(e.Column, ListView_FileList.Sorting)
        Else
            ListView_FileList.ListViewItemSorter = New ListViewItemComparer(e.Column, ListView_FileList.Sorting)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same toggle rule as the file list, tracked in its own last-column field.
    ''' </summary>
    Private Sub ListView_ProjectList_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView_ProjectList.ColumnClick

        ' Determine whether the column is the same as the last column clicked.
        If e.Column = ListView_ProjectList_LastColumnClicked Then
            ' Reverse the current sort direction for this column.
            If ListView_ProjectList.Sorting = SortOrder.Ascending Then
                ListView_ProjectList.Sorting = SortOrder.Descending
            Else
                ListView_ProjectList.Sorting = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            ListView_ProjectList.Sorting = SortOrder.Ascending
            ListView_ProjectList_LastColumnClicked = e.Column
        End If

        ' In the project list, column 1 is numeric and column 2 is a date, the reverse of the file
        ' list's date column position.
        If e.Column = 1 Then
            ' Set the ListViewItemSorter property to a new ListViewItemComparer object.
            ListView_ProjectList.ListViewItemSorter = New ListViewItemComparer_Numeric(e.Column, ListView_ProjectList.Sorting)
        ElseIf e.Column = 2 Then
            ListView_ProjectList.ListViewItemSorter = New ListViewItemComparer_Date(e.Column, ListView_ProjectList.Sorting)
        Else
            ListView_ProjectList.ListViewItemSorter = New ListViewItemComparer(e.Column, ListView_ProjectList.Sorting)
        End If
    End Sub

    ''' <summary>
    ''' The hover event is handled but has no body, so hovering a file does nothing.
    ''' </summary>
    Private Sub ListView_FileList_ItemMouseHover(sender As Object, e As ListViewItemMouseHoverEventArgs) Handles ListView_FileList.ItemMouseHover


    End Sub

#End Region

#Region "Graph Controls"

    ''' <summary>
    ''' The zoom mode is read from the button's text. The scrollbar value is divided by 10: a value
    ''' of 25 gives zoom 2.5 on the axes the mode covers.
    ''' </summary>
    Public Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll
        If OTDR.Graph.PrimaryTrace Is Nothing Then Return
        ' "X/Y" sets both Zoom and ZoomY, "X" only Zoom and "Y" only ZoomY; any other text changes
        ' neither zoom and only redraws.
        If Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X/Y" Then
            OTDR.Graph.Zoom = e.NewValue / 10
            OTDR.Graph.ZoomY = e.NewValue / 10
        ElseIf Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X" Then
            OTDR.Graph.Zoom = e.NewValue / 10
        ElseIf Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": Y" Then
            OTDR.Graph.ZoomY = e.NewValue / 10
        End If

        OTDR.Graph.Refresh()
        OTDR.Map.Refresh()
    End Sub

    ''' <summary>
    ''' Does the reverse of VScrollBar1_Scroll: zoom times 10 becomes the scrollbar value, capped at
    ''' Maximum. Zoom 3.2 gives 32, and any product not below Maximum gives Maximum.
    ''' </summary>
    Public Sub UpdateZoomScrollbar()

        ' X/Y and X modes both show Zoom, because in X/Y mode the scroll handler sets Zoom and
        ' ZoomY to the same value.
        If Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X/Y" Or Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X" Then
            If (OTDR.Graph.Zoom * 10) < VScrollBar1.Maximum Then
                VScrollBar1.Value = CInt(OTDR.Graph.Zoom * 10)
            Else
                VScrollBar1.Value = VScrollBar1.Maximum
            End If

        ElseIf Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": Y" Then
            If (OTDR.Graph.ZoomY * 10) < VScrollBar1.Maximum Then
                VScrollBar1.Value = CInt(OTDR.Graph.ZoomY * 10)
            Else
                VScrollBar1.Value = VScrollBar1.Maximum
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cycles the button text X/Y to X to Y and back, and sets the matching MouseWheelControls
    ''' value ("ZoomX", "ZoomY" or "Zoom").
    ''' </summary>
    Private Sub Button_ZoomScrollbarControl_Click(sender As Object, e As EventArgs) Handles Button_ZoomScrollbarControl.Click

        If Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X/Y" Then
            Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X"
            MouseWheelControls = "ZoomX"
        ElseIf Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X" Then
            Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": Y"
            MouseWheelControls = "ZoomY"
        ElseIf Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": Y" Then
            Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom + ": X/Y"
            MouseWheelControls = "Zoom"
        End If
        ' The axis the scrollbar shows has just changed, so its position is reloaded from that
        ' axis's zoom.
        UpdateZoomScrollbar()
    End Sub

    ''' <summary>
    ''' Moves the active cursor to the scrolled sample index. It returns early when there is no
    ''' primary trace, path or curve, or when the new value is greater than the curve's point count.
    ''' </summary>
    Public Sub HScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles HScrollBar1.Scroll

        Dim tf As Boolean = True

        If OTDR.Graph.PrimaryTrace Is Nothing Then Return
        If OTDR.Graph.PrimaryTrace.FilePath Is Nothing Then Return
        If OTDR.Graph.GraphControl.GraphPane.CurveList(OTDR.Graph.PrimaryTrace.FilePath) Is Nothing Then Return
        If e.NewValue > OTDR.Graph.GraphControl.GraphPane.CurveList(OTDR.Graph.PrimaryTrace.FilePath).Points.Count Then Return

        ' Select Case compares Active with tf (True): Cursors(0) moves when it is active, and
        ' Cursors(1) in every other case.
        Select Case (OTDR.Graph.Cursors(0).Active)
            Case tf
                OTDR.Graph.Cursors(0).Index = e.NewValue
            Case Else
                OTDR.Graph.Cursors(1).Index = e.NewValue
        End Select

        ' Refresh_Cursors runs only when both zoom factors are exactly 1. When zoomed, only the
        ' cursor-moved handling below runs.
        If OTDR.Graph.Zoom = 1 And OTDR.Graph.ZoomY = 1 Then

            OTDR.Graph.Refresh_Cursors()
        End If

        OTDR.Graph.Handles_Cursor_Moved()
    End Sub

#End Region

#End Region

End Class
