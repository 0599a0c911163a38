Imports System.Security.Cryptography
Imports System.IO
Partial Public Class frmMain
    Inherits Form

#Region "OTDR"
    ''' <summary>
    ''' The trace's view state is written into it and saved before its curve is removed, so the next
    ''' time the file is opened it keeps its cursors, splice offsets and zoom.
    ''' </summary>
    Public Sub UnloadTraceFromGraph(Trace As OTDR_Trace_Class)
        Dim dFileName As String = ""

        If Trace Is Nothing Then Return
        ' ActiveCursor records which cursor was active: 0 for cursor A, 1 for cursor B.
        If OTDR.Graph.Cursors(0).Active Then
            Trace.ActiveCursor = 0
        Else
            Trace.ActiveCursor = 1
        End If
        Trace.CursorAIndex = CInt(OTDR.Graph.Cursors(0).Index)
        Trace.CursorBIndex = CInt(OTDR.Graph.Cursors(1).Index)

        ' SpliceOffset is a flat array of eight values, laid out as cursor*4 + zone*2 + endpoint.
        ' For example, cursor B (1), zone 1, endpoint 0 goes to 4 + 2 + 0 = 6.
        Trace.SpliceOffset(0) = OTDR.Graph.Cursors(0).SpliceZones(0).EndPoints(0).CursorOffset
        Trace.SpliceOffset(1) = OTDR.Graph.Cursors(0).SpliceZones(0).EndPoints(1).CursorOffset
        Trace.SpliceOffset(2) = OTDR.Graph.Cursors(0).SpliceZones(1).EndPoints(0).CursorOffset
        Trace.SpliceOffset(3) = OTDR.Graph.Cursors(0).SpliceZones(1).EndPoints(1).CursorOffset

        Trace.SpliceOffset(4) = OTDR.Graph.Cursors(1).SpliceZones(0).EndPoints(0).CursorOffset
        Trace.SpliceOffset(5) = OTDR.Graph.Cursors(1).SpliceZones(0).EndPoints(1).CursorOffset
        Trace.SpliceOffset(6) = OTDR.Graph.Cursors(1).SpliceZones(1).EndPoints(0).CursorOffset
        Trace.SpliceOffset(7) = OTDR.Graph.Cursors(1).SpliceZones(1).EndPoints(1).CursorOffset

        Trace.Zoom = OTDR.Graph.Zoom
        Trace.ZoomY = OTDR.Graph.ZoomY

        Trace.Save()

        ' The trace is dropped from LoadedTraces by its file path, so the replacement search below
        ' cannot pick the trace being unloaded.
        OTDR.Graph.RemoveCurve(Trace.ZedGraph.CurveItem)
        OTDR.Graph.LoadedTraces.Remove(Trace.FilePath)

        'If we're the active trace then make the next in the list active
        If OTDR.Graph.PrimaryTrace Is Trace Then

            ' The map curve is reached through PrimaryTrace, so it has to be removed before
            ' PrimaryTrace is set to Nothing.
            OTDR.Map.RemoveCurve(OTDR.Graph.PrimaryTrace.Map.CurveItem)
            OTDR.Graph.PrimaryTrace = Nothing

            ' The tabs are handed the now empty primary before a replacement is looked for, so
            ' they hold no reference to the unloaded trace.
            OTDR.ThresholdTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
            OTDR.SummaryTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
            OTDR.IdentificationTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
            OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)

            ' The first non-Nothing entry becomes the new primary and the loop stops there. If
            ' none is found, PrimaryTrace stays Nothing.
            For Each t As OTDR_Trace_Class In OTDR.Graph.LoadedTraces
                If t Is Nothing Then Continue For
                ChangePrimaryTrace(t)
                Exit For
            Next

        ElseIf OTDR.Graph.SecondaryTrace Is Trace Then
            OTDR.Graph.SecondaryTrace = Nothing
            OTDR.Map.Refresh()
        End If

        ' With no primary left, every curve and graph object is wiped from the main pane,
        ' including any secondary curve.
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            OTDR.Graph.GraphControl.GraphPane.CurveList.Clear()
            OTDR.Graph.GraphControl.GraphPane.GraphObjList.Clear()
        End If

        ' Both x axes restart at zero, so a view scrolled for the old trace does not carry over.
        OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min = 0
        OTDR.Map.GraphControl.GraphPane.XAxis.Scale.Min = 0

        ' With nothing left to show, everything is cleared. Otherwise the primary is recoloured
        ' red on both the graph and the map.
        If OTDR.Graph.LoadedTraces.Count = 0 Or OTDR.Graph.PrimaryTrace Is Nothing Then
            ClearTraces()

        Else
            OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Color = Color.Red
            OTDR.Graph.PrimaryTrace.Map.CurveItem.Color = Color.Red
        End If

        UpdateScopeImage()

        OTDR.SchematicTab.Refresh()

        OTDR.Graph.GraphControl.Refresh()
        OTDR.Map.GraphControl.Refresh()
        UpdateZoomScrollbar()

        ' The map's curve list is rebuilt from scratch after reinitialising. It holds only the
        ' primary's ZedGraph curve, or nothing when no primary is left.
        OTDR.Map.GraphControl.GraphPane.CurveList.Clear()
        OTDR.Map.New_InitializeCommon()
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then OTDR.Map.GraphControl.GraphPane.CurveList.Add(OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem)

    End Sub
    ''' <summary>
    ''' Pass/fail is recomputed on the primary trace first, because every view refreshed after it
    ''' displays those results.
    ''' </summary>
    Public Sub ThresholdsChanged()
        EventAnalysis.RefreshPassFail(OTDR.Graph.PrimaryTrace)
        OTDR.ThresholdTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
        OTDR.SummaryTab.Refresh()
        OTDR.EventTable.Refresh()
        OTDR.SchematicTab.Refresh()
        FileList_Refresh()
    End Sub
    'Returns the event corresponding to the selected item in the table
    Private Function GetEventFromSelectedTableItem() As OTDR_Event_Class

        ' List rows are zero-based, while Events.Collection is read here from 1. For example, the
        ' first row (index 0) maps to event 1. Callers must make sure a row is selected and a
        ' primary trace exists.
        Dim EventNum As Integer = ListView_EventList.SelectedItems(0).Index + 1
        Return OTDR.Graph.PrimaryTrace.Events.Collection(EventNum)

    End Function
    ''' <summary>
    ''' Marks the selected event as end of fiber, then reopens the same file so the display is
    ''' rebuilt from it.
    ''' </summary>
    Private Sub SetEventAsEOF()

        If ListView_EventList.SelectedItems.Count = 0 Then Return

        GetEventFromSelectedTableItem.SetEndOfFiber()

        'Force the headers to be regenerated
        Dim Path As String = OTDR.Graph.PrimaryTrace.FilePath
        ClearTraces()
        LoadTelcordiaTraceFromPath(Path)

    End Sub
    ''' <summary>
    ''' Toggles the launch flag on the selected event, then reopens the primary file in the same way
    ''' as SetEventAsEOF.
    ''' </summary>
    Private Sub SetEventAsLaunch()

        If ListView_EventList.SelectedItems.Count = 0 Then Return

        GetEventFromSelectedTableItem.ToggleLaunch()

        'Force the headers to be regenerated
        Dim Path As String = OTDR.Graph.PrimaryTrace.FilePath
        ClearTraces()
        LoadTelcordiaTraceFromPath(Path)

    End Sub
    ''' <summary>
    ''' Toggles the receive flag on the selected event, then reopens the primary file.
    ''' </summary>
    Private Sub SetEventAsReceive()

        If ListView_EventList.SelectedItems.Count = 0 Then Return

        GetEventFromSelectedTableItem.ToggleReceive()

        'Force the headers to be regenerated

        Dim Path As String = OTDR.Graph.PrimaryTrace.FilePath
        ClearTraces()
        LoadTelcordiaTraceFromPath(Path)

    End Sub
    ''' <summary>
    ''' Unlike the other event edits in this group, no ClearTraces and reload follow the removal.
    ''' </summary>
    Private Sub RemoveEvent()

        If ListView_EventList.SelectedItems.Count = 0 Then Return

        GetEventFromSelectedTableItem.RemoveEvent()

    End Sub
    ''' <summary>
    ''' Fills the add-event form with the active cursor's distance, split into a number and a unit
    ''' label.
    ''' </summary>
    Private Sub AddNewEvent()

        frmAddEvent.Text = My.Resources.str_Add_Event
        Dim locString As String
        If OTDR.Graph.Cursors(0).Active Then
            locString = OTDR.Graph.Cursors(0).DistanceString
        Else
            locString = OTDR.Graph.Cursors(1).DistanceString
        End If
        ' Units are tried in the order Km, Kf, Mi. For example, "1.234Km" gives an index of 5, so
        ' the location becomes "1.234" and the label "Km". If no unit is found, the whole string
        ' is kept and the label is left unchanged.
        Dim kmIndex As Object = locString.IndexOf("Km")
        Dim kfIndex As Object = locString.IndexOf("Kf")
        Dim miIndex As Object = locString.IndexOf("Mi")
        If kmIndex > 0 Then
            locString = locString.Substring(0, CInt(kmIndex))
            frmAddEvent.lblUnit.Text = "Km"
        ElseIf kfIndex > 0 Then
            locString = locString.Substring(0, CInt(kfIndex))
            frmAddEvent.lblUnit.Text = "Kf"
        ElseIf miIndex > 0 Then
            locString = locString.Substring(0, CInt(miIndex))
            frmAddEvent.lblUnit.Text = "Mi"
        End If

        frmAddEvent.Location.Text = locString
        frmAddEvent.Show()

    End Sub
    ''' <summary>
    ''' Rebuilds the two cursor labels, shows the active cursor in bold, and centres each label
    ''' under its share of the panel.
    ''' </summary>
    Public Sub CursorLabels_Update()

        Dim CursorAdist As String = ""
        Dim CursorAloss As String = ""
        Dim CursorBdist As String = ""
        Dim CursorBloss As String = ""

        If OTDR Is Nothing Then Return
        If OTDR.Graph Is Nothing Then Return

        ' Without a primary trace, both labels read "N/A" instead of querying the cursors.
        If OTDR.Graph.PrimaryTrace Is Nothing Then

            CursorAdist = "N/A"
            CursorAloss = "N/A"
            CursorBdist = "N/A"
            CursorBloss = "N/A"

        Else

            CursorAdist = OTDR.Graph.Cursors(0).DistanceString
            CursorAloss = OTDR.Graph.Cursors(0).LossString
            CursorBdist = OTDR.Graph.Cursors(1).DistanceString
            CursorBloss = OTDR.Graph.Cursors(1).LossString

        End If

        Label_CursorA.Text = "Cursor A = " & CursorAloss & " at " & CursorAdist
        Label_CursorB.Text = "Cursor B = " & CursorBloss & " at " & CursorBdist

        ' The cursor that is active gets the bold font, so the user can tell which one the next
        ' action will move.
        If OTDR.Graph.Cursors(0).Active Then
            Label_CursorA.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold, GraphicsUnit.Point)
            Label_CursorB.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Regular, GraphicsUnit.Point)
        Else
            Label_CursorA.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Regular, GraphicsUnit.Point)
            Label_CursorB.Font = New Font("Microsoft Sans Serif", 9, FontStyle.Bold, GraphicsUnit.Point)
        End If

        ' Label centres sit at 30% and 70% of Panel1's width. For example, with a width of 1000
        ' and a label 200 wide, x1 = 300 and d1 = 100, so label A's left edge is at 200.
        Dim x1 As Object = SplitContainer3.Panel1.Width * 0.3
        Dim x2 As Object = SplitContainer3.Panel1.Width * 0.7

        Dim d1 As Object = Label_CursorA.Width * 0.5
        Dim d2 As Object = Label_CursorB.Width * 0.5

        Label_CursorA.Location = New Point(CInt(x1 - d1), Label_CursorA.Location.Y)
        Label_CursorB.Location = New Point(CInt(x2 - d2), Label_CursorB.Location.Y)

    End Sub

#End Region

#Region "Panels"
    ''' <summary>
    ''' Each tab's Paint event is passed to the matching tab object, which draws the tab's contents.
    ''' </summary>
    Private Sub Tab_Identification_Paint(sender As Object, e As PaintEventArgs) Handles Tab_Identification.Paint

        OTDR.IdentificationTab.Paint(sender, e)

    End Sub
    Private Sub Tab_Measurements_Paint(sender As Object, e As PaintEventArgs) Handles Tab_Measurements.Paint

        OTDR.MeasurementTab.Paint(sender, e)

    End Sub
    Private Sub Tab_Thresholds_Paint(sender As Object, e As PaintEventArgs) Handles Tab_Thresholds.Paint

        OTDR.ThresholdTab.Paint(sender, e)

    End Sub
    Private Sub Tab_Summary_Paint(sender As Object, e As PaintEventArgs) Handles Tab_Summary.Paint

        OTDR.SummaryTab.Paint(sender, e)

    End Sub
    Private Sub Tab_Schematic_Paint(sender As Object, e As PaintEventArgs) Handles Tab_Schematic.Paint

        OTDR.SchematicTab.Paint(sender, e)

    End Sub

#End Region

#Region "FileList"
    Private Sub FileList_ContextMenuStrip_Refresh_Click(sender As Object, e As EventArgs) Handles FileList_ContextMenuStrip_Refresh.Click

        FileList_Refresh()

    End Sub
    ''' <summary>
    ''' Opens Explorer with the selected file highlighted. Exactly one selected file is required.
    ''' </summary>
    Private Sub FileList_ContextMenuStrip_LocateOnDisk_Click(sender As Object, e As EventArgs) Handles FileList_ContextMenuStrip_LocateOnDisk.Click

        If ListView_FileList.SelectedItems.Count = 0 Then

            MessageBox.Show(My.Resources.str_No_file_selected___, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return

        ElseIf ListView_FileList.SelectedItems.Count > 1 Then

            MessageBox.Show(My.Resources.str_More_than_one_file_selected___, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return

        End If

        ' The list item's Name holds the full file path, not the text shown to the user.
        Dim Path As String = ListView_FileList.SelectedItems(0).Name

        ' A file that no longer exists on disk is ignored without a message.
        If Not File.Exists(Path) Then Return

        ' The path is wrapped in quotes so paths with spaces reach Explorer's /select switch as
        ' one argument.
        Shell("explorer /select,""" & Path & """", AppWinStyle.NormalFocus)

    End Sub
    Private Sub SelectColumnsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectColumnsToolStripMenuItem.Click
        File_List_Column_Select.Show()
    End Sub
    Private Sub SelectDirectoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectDirectoryToolStripMenuItem.Click

        FileList_SelectDirectory()

    End Sub
    Private Sub OpenDirectoryInExplorerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenDirectoryInExplorerToolStripMenuItem.Click
        ' Opens the configured file directory in Explorer, but only if that directory exists.
        If Directory.Exists(My.Settings.FileDirectory) Then Shell("explorer """ & My.Settings.FileDirectory & """", AppWinStyle.NormalFocus)
    End Sub

#End Region

#Region "edit lts file"
    ''' <summary>
    ''' Resets the dialog every time it is used: start in the current file directory, clear the
    ''' previous name, and show only .bmp files.
    ''' </summary>
    Private Sub LTS_Init_OpenFileDialogBox()
        OpenFileDialog_LTS.InitialDirectory = My.Settings.FileDirectory
        OpenFileDialog_LTS.FileName = ""
        OpenFileDialog_LTS.Filter = My.Resources.str_Scope_File & "|*.bmp"
    End Sub
    ''' <summary>
    ''' One button both attaches and removes. Whether the picture box already shows an image decides
    ''' which action runs.
    ''' </summary>
    Private Sub Button_LTS_Image1_SelectClear_Click(sender As Object, e As EventArgs) Handles Button_LTS_Image1_SelectClear.Click

        If (PictureBox_LTS_Image1.Image Is Nothing) Then
            LTS_Init_OpenFileDialogBox()
            If (OpenFileDialog_LTS.ShowDialog = DialogResult.OK) Then LTS_LoadedFile.attachImage1(OpenFileDialog_LTS.FileName)
        Else
            LTS_LoadedFile.removeImage1()
        End If

    End Sub
    ''' <summary>
    ''' Same attach-or-remove toggle as image 1, applied to the second image slot.
    ''' </summary>
    Private Sub Button_LTS_Image2_SelectClear_Click(sender As Object, e As EventArgs) Handles Button_LTS_Image2_SelectClear.Click

        If (PictureBox_LTS_Image2.Image Is Nothing) Then
            LTS_Init_OpenFileDialogBox()
            If (OpenFileDialog_LTS.ShowDialog = DialogResult.OK) Then LTS_LoadedFile.attachImage2(OpenFileDialog_LTS.FileName)
        Else
            LTS_LoadedFile.removeImage2()
        End If

    End Sub

    Private Sub Button_LTS_ApplyHeaderToFile_Click(sender As Object, e As EventArgs) Handles Button_LTS_ApplyHeaderToFile.Click
        LTS_LoadedFile.saveHeader()
    End Sub
    ''' <summary>
    ''' Copies the loaded file's header into every other .LTS file in the top level of the file
    ''' directory. Subfolders are not searched.
    ''' </summary>
    Private Sub Button_LTS_ApplyHeaderToAllFiles_Click(sender As Object, e As EventArgs) Handles Button_LTS_ApplyHeaderToAllFiles.Click

        'first save the changes to disk
        LTS_LoadedFile.saveHeader()

        'then apply those changes to each file
        Dim filePaths() As String = Directory.GetFiles(My.Settings.FileDirectory)
        For Each filePath In filePaths
            ' The loaded file matches by exact path and is skipped, since its header was written
            ' just above.
            If filePath = LTS_LoadedFile.LoadedFilePath Then
                'already saved above
            ElseIf Path.GetExtension(filePath).ToUpper = ".LTS" Then
                Dim lts As New LTS(False)
                ' A file that fails to load is skipped and the loop moves on to the rest.
                If Not lts.loadFile(filePath) Then Continue For
                lts.updateHeader_FromOtherFile(LTS_LoadedFile)
                lts.saveFile()
            End If
        Next

    End Sub


#End Region

    ''' <summary>
    ''' The error text comes back through dErrorMessage. On success, only the file list is refreshed
    ''' so new output files appear.
    ''' </summary>
    Public Sub Menu_Features_Bidirectional_Click(sender As Object, e As EventArgs) Handles Menu_Features_Bidirectional.Click

        Dim dErrorMessage As String = ""
        If Bidirectional_Analysis.Analyze(dErrorMessage) Then
            FileList_Refresh()
        Else
            If dErrorMessage IsNot Nothing Then MessageBox.Show(dErrorMessage, "Error", MessageBoxButtons.OK)
        End If

    End Sub
    ''' <summary>
    ''' The message is shown on both success and failure, with a caption that matches the outcome. A
    ''' successful run also refreshes the file list.
    ''' </summary>
    Public Sub Menu_Features_MacroBend_Click(sender As Object, e As EventArgs) Handles Menu_Features_MacroBend.Click

        Dim dErrorMessage As String = ""
        If Macrobend_Analysis.Analyze(dErrorMessage) Then

            If dErrorMessage IsNot Nothing Then MessageBox.Show(dErrorMessage, My.Resources.str_Success, MessageBoxButtons.OK)
            FileList_Refresh()

        Else

            If dErrorMessage IsNot Nothing Then MessageBox.Show(dErrorMessage, My.Resources.str_Error, MessageBoxButtons.OK)

        End If

    End Sub
#Region "Edit Standards"
    ''' <summary>
    ''' Each file is edited by path, and ClearTraces runs after every file so the next one starts
    ''' from an empty display.
    ''' </summary>
    Private Sub SetFirstEventAsLaunch_Batch(ByRef traces As List(Of String))
        For Each tr In traces
            SetFirstEventAsLaunch(tr)
            ClearTraces()
        Next
    End Sub

    ''' <summary>
    ''' Applies the launch edit to the primary trace only: it is cleared, edited from its path, then
    ''' reloaded.
    ''' </summary>
    Public Sub Menu_Edit_SetLaunch_Primary_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetLaunch_Primary.Click

        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Error)
            Return
        Else
            traces.Add(OTDR.Graph.PrimaryTrace.FilePath)
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
            SetFirstEventAsLaunch_Batch(traces)
            LoadTelcordiaTraceFromPath(primaryTracePath)
        End If

    End Sub
    ''' <summary>
    ''' Edits the selected .sor files. The primary path, if there is one, is remembered and reloaded
    ''' at the end. The completion message appears even if nothing was selected.
    ''' </summary>
    Public Sub Menu_Edit_SetLaunch_Selected_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetLaunch_Selected.Click
        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetSelectedItemPaths(traces, ".sor")
        SetFirstEventAsLaunch_Batch(traces)
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)

    End Sub
    ''' <summary>
    ''' Same as the selection variant, but every .sor file in the file list is collected.
    ''' </summary>
    Public Sub Menu_Edit_SetLaunch_Folder_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetLaunch_Folder.Click
        'All traces in folder
        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetAllItemPaths(traces, ".sor")
        SetFirstEventAsLaunch_Batch(traces)
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)

    End Sub
    ''' <summary>
    ''' Same per-file loop as SetFirstEventAsLaunch_Batch, using the last-event receive edit.
    ''' </summary>
    Private Sub SetLastEventAsReceive_Batch(ByRef traces As List(Of String))
        For Each tr In traces
            SetLastEventAsReceive(tr)
            ClearTraces()
        Next
    End Sub
    ''' <summary>
    ''' Receive edit for the primary trace alone, with the same clear, edit and reload order.
    ''' </summary>
    Public Sub Menu_Edit_SetReceive_Primary_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetReceive_Primary.Click

        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Error)
            Return
        Else
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            traces.Add(OTDR.Graph.PrimaryTrace.FilePath)
            ClearTraces()
            SetLastEventAsReceive_Batch(traces)
            LoadTelcordiaTraceFromPath(primaryTracePath)
        End If

    End Sub
    ''' <summary>
    ''' Receive edit for the selected .sor files, restoring the primary trace afterwards.
    ''' </summary>
    Public Sub Menu_Edit_SetReceive_Selected_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetReceive_Selected.Click
        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetSelectedItemPaths(traces, ".sor")
        SetLastEventAsReceive_Batch(traces)
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)

    End Sub
    ''' <summary>
    ''' Receive edit for every .sor file in the list, restoring the primary trace afterwards.
    ''' </summary>
    Public Sub Menu_Edit_SetReceive_Folder_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetReceive_Folder.Click
        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetAllItemPaths(traces, ".sor")
        SetLastEventAsReceive_Batch(traces)
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)

    End Sub
    ''' <summary>
    ''' Applies both the launch and the receive edits to each file, clearing the display between
    ''' files.
    ''' </summary>
    Private Sub SetFirstEventAsLaunchAndLastEventAsReceive_Batch(ByRef traces As List(Of String))
        For Each tr In traces
            SetFirstEventAsLaunchAndLastEventAsReceive(tr)
            ClearTraces()
        Next
    End Sub
    ''' <summary>
    ''' Combined launch and receive edit for the primary trace alone.
    ''' </summary>
    Public Sub Menu_Edit_SetLaunchReceive_Primary_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetLaunchReceive_Primary.Click

        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Error)
            Return
        Else
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            traces.Add(OTDR.Graph.PrimaryTrace.FilePath)
            ClearTraces()
            SetFirstEventAsLaunchAndLastEventAsReceive_Batch(traces)
            LoadTelcordiaTraceFromPath(primaryTracePath)
        End If

    End Sub
    ''' <summary>
    ''' Combined edit for the selected .sor files.
    ''' </summary>
    Public Sub Menu_Edit_SetLaunchReceive_Selected_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetLaunchReceive_Selection.Click
        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetSelectedItemPaths(traces, ".sor")
        SetFirstEventAsLaunchAndLastEventAsReceive_Batch(traces)
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)

    End Sub
    ''' <summary>
    ''' Combined edit for every .sor file in the list.
    ''' </summary>
    Public Sub Menu_Edit_SetLaunchReceive_Folder_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetLaunchReceive_Folder.Click
        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetAllItemPaths(traces, ".sor")
        SetFirstEventAsLaunchAndLastEventAsReceive_Batch(traces)
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)
    End Sub

    ''' <summary>
    ''' The trace gets a new TestStandardClass built from st, not st itself, so the shared standard
    ''' object is never attached to the trace. The trace is saved, then reopened from its path.
    ''' </summary>
    Public Sub SetTestStandard_PrimaryTrace(st As TestStandardClass)
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Error)
            Return
        Else
            OTDR.Graph.PrimaryTrace.TestStandard = New TestStandardClass(st)
            OTDR.Graph.PrimaryTrace.Save()
            Dim primaryFilePath As String = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
            LoadTelcordiaTraceFromPath(primaryFilePath)
        End If
    End Sub
    Public Sub SetTestStandard_Selection(st As TestStandardClass)
        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetSelectedItemPaths(traces, ".sor")
        ' Each file is loaded, its standard set and saved, then cleared. The loop expects each
        ' load to make that file the primary trace.
        For Each tr In traces
            LoadTelcordiaTraceFromPath(tr)
            OTDR.Graph.PrimaryTrace.TestStandard = New TestStandardClass(st)
            OTDR.Graph.PrimaryTrace.Save()
            ClearTraces()
        Next
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)

    End Sub
    Public Sub SetTestStandard_Folder(st As TestStandardClass)

        Dim primaryTracePath As String = Nothing
        Dim traces As New List(Of String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            primaryTracePath = OTDR.Graph.PrimaryTrace.FilePath
            ClearTraces()
        End If
        FileList_GetAllItemPaths(traces, ".sor")
        ' Same load, set, save and clear cycle as the selection variant, run over every .sor file
        ' in the list.
        For Each tr In traces
            LoadTelcordiaTraceFromPath(tr)
            OTDR.Graph.PrimaryTrace.TestStandard = New TestStandardClass(st)
            OTDR.Graph.PrimaryTrace.Save()
            ClearTraces()
        Next
        If primaryTracePath IsNot Nothing Then LoadTelcordiaTraceFromPath(primaryTracePath)
        MessageBox.Show(My.Resources.str_Complete, My.Resources.str_Success)

    End Sub

    ''' <summary>
    ''' Each menu item below passes one predefined standard to SetTestStandard_PrimaryTrace. They
    ''' differ only in the standard they pass.
    ''' </summary>
    Public Sub Menu_Edit_SetTestStandard_Primary_ANSI_TIA_568_3_E_2022_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_ANSI_TIA_568_3_E_2022.Click
        SetTestStandard_PrimaryTrace(STANDARD_ANSI_TIA_568_3_E_2022)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_ISO_IEC_14763_3_2014_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_ISO_IEC_14763_3_2014.Click
        SetTestStandard_PrimaryTrace(STANDARD_ISO_IEC_14763_3_2014)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_ISO_IEC_11801_2017_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_ISO_IEC_11801_2017.Click
        SetTestStandard_PrimaryTrace(STANDARD_ISO_IEC_11801_2017)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_EN_50173_2018_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_EN_50173_2018.Click
        SetTestStandard_PrimaryTrace(STANDARD_EN_50173_2018)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_1G_SX_OM1_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_1G_SX_OM1.Click
        SetTestStandard_PrimaryTrace(STANDARD_1G_SX_OM1)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_1G_SX_OM2_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_1G_SX_OM2.Click
        SetTestStandard_PrimaryTrace(STANDARD_1G_SX_OM2)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_1G_LX_OMX_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_1G_LX_OMX.Click
        SetTestStandard_PrimaryTrace(STANDARD_1G_LX_OMX)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_10G_S_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_10G_S_OM3.Click
        SetTestStandard_PrimaryTrace(STANDARD_10G_S_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_10G_S_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_10G_S_OM4.Click
        SetTestStandard_PrimaryTrace(STANDARD_10G_S_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_10G_LX4_OMX_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_10G_LX4_OMX.Click
        SetTestStandard_PrimaryTrace(STANDARD_10G_LX4_OMX)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_40G_SR4_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_40G_SR4_OM3.Click
        SetTestStandard_PrimaryTrace(STANDARD_40G_SR4_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_40G_SR4_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_40G_SR4_OM4.Click
        SetTestStandard_PrimaryTrace(STANDARD_40G_SR4_OM4)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_100G_SR4_OM3_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_100G_SR4_OM3.Click
        SetTestStandard_PrimaryTrace(STANDARD_100G_SR4_OM3)
    End Sub
    Public Sub Menu_Edit_SetTestStandard_Primary_100G_SR4_OM4_Click(sender As Object, e As EventArgs) Handles Menu_Edit_SetTestStandard_Primary_100G_SR4_OM4.Click
        SetTestStandard_PrimaryTrace(STANDARD_100G_SR4_OM4)
    End Sub
#End Region


End Class
