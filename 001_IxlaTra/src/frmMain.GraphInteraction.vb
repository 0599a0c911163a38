' Handles mouse input on the OTDR graph and on several result tabs of the main form, and decides
' which event-table actions are allowed. A middle click cycles the wheel mode kept in
' MouseWheelControls, and MouseWheelZoom then either steps the active cursor or changes Zoom and
' ZoomY. A left press may switch between the two cursors, then starts ScrollTimer_GraphCursorDrag,
' whose ticks move the active cursor or a splice-zone end point until MouseUp stops the timer.
' Between presses, MouseMove keeps CursorOnSplicePoint current, so the press and the ticks know
' which of the two to move. The canThisEvent functions scan the primary trace's 1-based event
' collection and drive UpdateEventTableButtonsAndContextMenu.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Controls"
#End Region

#Region "Zooming Panning Cursor"
    Public Function OTDR_Graph_MouseDownEvent(ByVal zgControl As ZedGraph.ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles OTDR_Graph.MouseDownEvent
        ' With no trace loaded the function exits with its default False result, so ZedGraph runs
        ' its own handling of the press. The True returned at the end tells ZedGraph the press was
        ' fully handled.
        If OTDR.Graph.LoadedTraces.Count = 0 Then Exit Function

        If e.Button = Windows.Forms.MouseButtons.Left Then
            OTDR_Graph_LeftMouseButtonDownEvent(e.X, e.Y)
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            OTDR.Graph.ChangeActiveCursor()
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle Then

            ' The tooltip is shown relative to the form, so the graph-relative mouse point is
            ' shifted by the splitter positions and the tab header height to land near the
            ' pointer.
            Dim p As New Point(e.X, e.Y)
            p.X = p.X + SplitContainer1.Location.X
            p.X = p.X + SplitContainer1.SplitterDistance
            p.Y = p.Y + SplitContainer1.Location.Y
            p.Y = p.Y + SplitContainer3.SplitterDistance
            p.Y = p.Y + Tab_Control.ItemSize.Height


            ' The middle button cycles Zoom, then ZoomX, then ZoomY, then Cursor, and back to
            ' Zoom; any other stored value restarts the cycle at Zoom. Each step shows the new
            ' mode in a tooltip for 1000 ms.
            If MouseWheelControls = "Zoom" Then
                MouseWheelControls = "ZoomX"
                ToolTip_MouseWheelMode.ToolTipTitle = My.Resources.str_Mouse_Wheel_Control
                ToolTip_MouseWheelMode.Show(My.Resources.str_Zoom & " X", Me, p, 1000)
                Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom & ": X"
            ElseIf MouseWheelControls = "ZoomX" Then
                MouseWheelControls = "ZoomY"
                ToolTip_MouseWheelMode.ToolTipTitle = My.Resources.str_Mouse_Wheel_Control
                ToolTip_MouseWheelMode.Show(My.Resources.str_Zoom & " Y", Me, p, 1000)
                Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom & ": Y"
            ElseIf MouseWheelControls = "ZoomY" Then
                MouseWheelControls = "Cursor"
                ToolTip_MouseWheelMode.ToolTipTitle = My.Resources.str_Mouse_Wheel_Control
                ToolTip_MouseWheelMode.Show(My.Resources.str_Cursor, Me, p, 1000)
                Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom & ": X/Y"
            Else
                MouseWheelControls = "Zoom"
                ToolTip_MouseWheelMode.ToolTipTitle = My.Resources.str_Mouse_Wheel_Control
                ToolTip_MouseWheelMode.Show(My.Resources.str_Zoom & " X/Y", Me, p, 1000)
                Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom & ": X/Y"
            End If

            ' The scrollbar is refreshed so it reflects the newly chosen wheel mode.
            UpdateZoomScrollbar()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Runs on a left press with the pixel position of the click. When the pointer is not on a
    ''' splice point, a click near the inactive cursor makes that cursor active instead of moving
    ''' the current one. In every case the drag timer is then started.
    ''' </summary>
    Public Sub OTDR_Graph_LeftMouseButtonDownEvent(ByVal x As Integer, ByVal y As Integer)
        If CursorOnSplicePoint = -1 Then
            Dim xx, yy, deltaX As Double

            ' Converts the click from pixels to graph units so it can be compared with the cursor
            ' line positions.
            OTDR.Graph.GraphControl.GraphPane.ReverseTransform(New PointF(x, y), xx, yy)

            Dim db1 As Double = OTDR.Graph.Cursors(0).Line.Location.X
            Dim db2 As Double = OTDR.Graph.Cursors(1).Line.Location.X
            ' The capture band around a cursor is 2% of the visible X range on each side. For
            ' example, with an axis from 0 to 10 km the band is 0.2 km, so with cursor B at 5 km a
            ' click strictly between 4.8 and 5.2 km switches to B.
            deltaX = (OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Max - OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min) * 0.02

            If OTDR.Graph.Cursors(0).Active Then
                If xx > db2 - deltaX And xx < db2 + deltaX Then
                    OTDR.Graph.SetActiveCursor_B()
                    ' After switching, the mouse pointer is moved onto the newly active cursor's
                    ' line at the same height, so the drag that follows starts from that cursor
                    ' instead of jumping it to the click.
                    Dim p As New Point(OTDR.Graph.GraphControl.GraphPane.GeneralTransform(New PointF(OTDR.Graph.Cursors(1).Line.Location.X, 0), ZedGraph.CoordType.AxisXYScale).X, y)
                    Dim p4 As Point = OTDR.Graph.GraphControl.PointToScreen(p)
                    Cursor.Position = p4
                End If
            ElseIf OTDR.Graph.Cursors(1).Active Then
                If xx > db1 - deltaX And xx < db1 + deltaX Then
                    OTDR.Graph.SetActiveCursor_A()

                    Dim p As New Point(OTDR.Graph.GraphControl.GraphPane.GeneralTransform(New PointF(OTDR.Graph.Cursors(0).Line.Location.X, 0), ZedGraph.CoordType.AxisXYScale).X, y)
                    Dim p4 As Point = OTDR.Graph.GraphControl.PointToScreen(p)
                    Cursor.Position = p4
                End If
            Else

                OTDR.Graph.Refresh()
            End If

        End If

        ' Resets the tick state so the first tick of the new drag moves the cursor straight to the
        ' mouse, and only the later ticks ease toward it. The first tick waits 200 ms, so a short
        ' click does not drag.
        ScrollTimerSecondTick = False
        ScrollTimer_GraphCursorDrag.Interval = 200
        ScrollTimer_GraphCursorDrag.Enabled = True

        ' With GraphLeftClickSnap set, one tick runs at once, so the active cursor snaps to the
        ' clicked point without waiting for the timer.
        If My.Settings.GraphLeftClickSnap Then ScrollTimer_GraphCursorDrag_Tick(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Ends any drag: stops the timer, clears the tick state, and ends splice-zone editing so
    ''' MouseMove resumes hover tests. The function returns its default False, so ZedGraph still
    ''' processes the release.
    ''' </summary>
    Public Function OTDR_Graph_MouseUpEvent(ByVal zgControl As ZedGraph.ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles OTDR_Graph.MouseUpEvent
        ScrollTimerSecondTick = False
        ScrollTimer_GraphCursorDrag.Enabled = False
        ChangingSpliceZones = False

    End Function
    ''' <summary>
    ''' Applies one wheel movement in the current MouseWheelControls mode, then redraws the
    ''' scrollbar, graph and map. It does nothing when no trace is loaded.
    ''' </summary>
    Public Sub MouseWheelZoom(ByVal delta As Integer)
        If OTDR.Graph.LoadedTraces.Count = 0 Then Exit Sub

        If MouseWheelControls = "Cursor" Then

            ' Each 120 units is one wheel notch. The division yields a Double that is rounded back
            ' to Integer, so a partial notch of 60 rounds to 0 and leaves the cursor in place.
            delta = delta / 120

            Dim p As Integer
            ' The cursor moves by the square of the notch count, so fast wheel turns travel
            ' further. For example, one notch moves one sample, two notches in one event move
            ' four, and -1 moves one sample back.
            If delta > 0 Then
                p = OTDR.Graph.ActiveCursorIndex + (delta * delta)
            Else
                p = OTDR.Graph.ActiveCursorIndex - (delta * delta)
            End If
            ' A step that would leave the primary curve's sample range is dropped entirely instead
            ' of being clamped to the end.
            If p < 0 Or p > OTDR.Graph.PrimaryTraceCurve.Points.Count - 1 Then Exit Sub
            OTDR.Graph.ActiveCursorIndex = p
            OTDR.Graph.Handles_Cursor_Moved()
        ElseIf MouseWheelControls = "Zoom" Then
            ' In combined mode both axes scale by 1.2 per event, are kept within 1 to 100, and
            ' then both are set to the larger of the two. For example, Zoom 2 and ZoomY 1 become
            ' 2.4 and 1.2 on a wheel-up, and then both become 2.4.
            If delta > 0 Then
                OTDR.Graph.Zoom *= 1.2
            Else
                OTDR.Graph.Zoom /= 1.2
            End If

            If OTDR.Graph.Zoom < 1 Then OTDR.Graph.Zoom = 1
            If OTDR.Graph.Zoom > 100 Then OTDR.Graph.Zoom = 100
            If delta > 0 Then
                OTDR.Graph.ZoomY *= 1.2
            Else
                OTDR.Graph.ZoomY /= 1.2
            End If

            If OTDR.Graph.ZoomY < 1 Then OTDR.Graph.ZoomY = 1
            If OTDR.Graph.ZoomY > 100 Then OTDR.Graph.ZoomY = 100

            If OTDR.Graph.Zoom > OTDR.Graph.ZoomY Then
                OTDR.Graph.ZoomY = OTDR.Graph.Zoom
            End If
            If OTDR.Graph.Zoom < OTDR.Graph.ZoomY Then
                OTDR.Graph.Zoom = OTDR.Graph.ZoomY
            End If
        ElseIf MouseWheelControls = "ZoomX" Then
            ' Only the X zoom changes here, again by a factor of 1.2 per event and limited to the
            ' range 1 to 100.
            If delta > 0 Then
                OTDR.Graph.Zoom *= 1.2
            Else
                OTDR.Graph.Zoom /= 1.2
            End If

            If OTDR.Graph.Zoom < 1 Then OTDR.Graph.Zoom = 1
            If OTDR.Graph.Zoom > 100 Then OTDR.Graph.Zoom = 100


        ElseIf MouseWheelControls = "ZoomY" Then

            ' Only the Y zoom changes here, with the same factor and the same limits as the X
            ' zoom.
            If delta > 0 Then
                OTDR.Graph.ZoomY *= 1.2
            Else
                OTDR.Graph.ZoomY /= 1.2
            End If

            If OTDR.Graph.ZoomY < 1 Then OTDR.Graph.ZoomY = 1
            If OTDR.Graph.ZoomY > 100 Then OTDR.Graph.ZoomY = 100

        End If

        UpdateZoomScrollbar()
        OTDR.Graph.Refresh()
        OTDR.Map.Refresh()
    End Sub
    Public Sub MouseWheelEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles OTDR_Graph.MouseWheel
        MouseWheelZoom(e.Delta)
    End Sub
    ''' <summary>
    ''' Between presses, keeps the hover state up to date so the next left press knows whether it
    ''' grabs a splice point or a cursor. It is skipped while a drag or a splice-zone edit is
    ''' running, so the grabbed target cannot change during the drag.
    ''' </summary>
    Public Sub OTDR_Graph_MouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles OTDR_Graph.MouseMove
        If OTDR.Graph.LoadedTraces.Count = 0 Then Exit Sub
        If ScrollTimer_GraphCursorDrag.Enabled Then Exit Sub
        If ChangingSpliceZones Then Exit Sub

        Dim xx, yy As Double

        ' The position comes from the live screen cursor rather than from the event arguments,
        ' converted into the graph's client pixels and then into graph units.
        OTDR.Graph.GraphControl.GraphPane.ReverseTransform(OTDR.Graph.GraphControl.PointToClient(Cursor.Position), xx, yy)
        ' Splice points can only be grabbed in the Splice and LSA loss modes. In any other mode
        ' CursorOnSplicePoint is forced to -1, so left presses always act on the cursors.
        If My.Settings.LossMode = "Splice" Or My.Settings.LossMode = "LSA" Then
            OTDR.Graph.TestIfCursorOverSplicePoint()
        Else
            CursorOnSplicePoint = -1
        End If

        ' The cursor hover test runs only when the previous step left CursorOnSplicePoint at -1.
        If CursorOnSplicePoint = -1 Then
            TestIfCursorOverCursor(xx, yy)
        End If
    End Sub
    ''' <summary>
    ''' Each tick converts the current mouse position to graph units and moves either the grabbed
    ''' splice-zone end point or the active cursor toward it. The first tick of a drag leaves the
    ''' interval at 200 ms and sets ScrollTimerSecondTick. Every later tick sets the interval to 1
    ''' ms, so the drag follows the mouse continuously.
    ''' </summary>
    Public Sub ScrollTimer_GraphCursorDrag_Tick(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles ScrollTimer_GraphCursorDrag.Tick

        Dim ptPosition As PointF
        Dim ptValue As New PointF

        ' At full zoom in both axes, the tick behaves as a later tick from the start, so the
        ' interval drops to 1 ms straight away.
        If OTDR.Graph.Zoom = 1 And OTDR.Graph.ZoomY = 1 Then ScrollTimerSecondTick = True

        ptPosition = CType(OTDR.Graph.GraphControl.PointToClient(Cursor.Position), Point)
        OTDR.Graph.GraphControl.GraphPane.ReverseTransform(ptPosition, ptValue.X, ptValue.Y)

        ' Values 1 to 4 select the start or end of splice zone 0, or the start or end of splice
        ' zone 1. Offsets are stored in samples relative to ActiveCursorIndex, and
        ' ChangingSpliceZones blocks hover tests until MouseUp.
        If CursorOnSplicePoint <> -1 Then
            ChangingSpliceZones = True

            Dim i As Integer = SnapIndex(ptValue.X)

            If CursorOnSplicePoint = 1 Then
                ' The two ends of a zone are kept at least 2 samples apart. For example, with the
                ' cursor at index 500 and the mouse snapping to 495, the offset is -5. If the
                ' zone's end sits at -4, the limit is -6, so the start is pulled back to -6.
                OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset = i - OTDR.Graph.ActiveCursorIndex
                If OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset > OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset - 2 Then OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset = OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset - 2
            ElseIf CursorOnSplicePoint = 2 Then
                OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset = i - OTDR.Graph.ActiveCursorIndex
                If OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset < OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset + 2 Then OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset = OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset + 2
                ' The end of zone 0 may not pass the cursor: its offset is capped at 0.
                If OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset > 0 Then OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset = 0
            ElseIf CursorOnSplicePoint = 3 Then
                OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset = i - OTDR.Graph.ActiveCursorIndex
                If OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset > OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset - 2 Then OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset = OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset - 2
                ' The start of zone 1 stays at least 2 samples after the cursor.
                If OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset < 2 Then OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset = 2
            ElseIf CursorOnSplicePoint = 4 Then
                OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset = i - OTDR.Graph.ActiveCursorIndex
                If OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset < OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset + 2 Then OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset = OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset + 2

            End If

            OTDR.Graph.Refresh()
            ' The measurement tab is recalculated on every tick, so the loss values follow the
            ' zone while it is being dragged.
            OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
            If ScrollTimerSecondTick = False Then
                ScrollTimerSecondTick = True
            Else
                ScrollTimer_GraphCursorDrag.Interval = 1
            End If

        Else

            ' When the view is not zoomed, the cursor jumps straight to the mouse. X values left
            ' or right of the axis are first clamped to the axis ends so SnapIndex gets an
            ' in-range position.
            If OTDR.Graph.Zoom = 1 And OTDR.Graph.ZoomY = 1 Then
                If ptValue.X < OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min Then
                    ptValue.X = OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min
                ElseIf ptValue.X > OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Max Then
                    ptValue.X = OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Max
                End If
                OTDR.Graph.ActiveCursorIndex = SnapIndex(ptValue.X)
            Else

                ' When zoomed, the first tick jumps fully to the mouse. Later ticks move only a
                ' quarter of the remaining distance, less a dead zone of one sixteenth of the
                ' major tick step. For example, with a 1 km major step and the mouse 1 km to the
                ' right, one tick moves 0.25 - 0.0625 = 0.1875 km. Within 0.25 km of the mouse the
                ' cursor holds still.
                Dim OldX As Double = OTDR.Graph.ActiveCursor.Line.Location.X
                Dim distance = ptValue.X - OldX
                If ScrollTimerSecondTick Then
                    distance = distance / 4
                    Dim minDist As Double = OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.MajorStep / 16

                    If distance > 0 Then
                        If distance > minDist Then distance = distance - minDist Else distance = 0
                    Else
                        If distance < -minDist Then distance = distance + minDist Else distance = 0
                    End If

                End If

                ptValue.X = OldX + distance

                OTDR.Graph.ActiveCursorIndex = SnapIndex(ptValue.X)
            End If

            OTDR.Map.Refresh()
            OTDR.Graph.Refresh()
            If ScrollTimerSecondTick = False Then
                ScrollTimerSecondTick = True
            Else
                ScrollTimer_GraphCursorDrag.Interval = 1
            End If
            ' Listeners of cursor movement are notified only after the map and graph have been
            ' redrawn for the new index.
            OTDR.Graph.Handles_Cursor_Moved()

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Links an .lts file to the primary trace and saves the trace. Load errors are shown as a
    ''' message. The trace is then saved with whatever file LTSTab holds at that point, including
    ''' after a cancelled dialog or a failed load.
    ''' </summary>
    Private Sub Button_LTS_Measurement_Link_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_Measurement_Link.Click
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Error, MessageBoxButtons.OK)
            Exit Sub
        End If

        OpenFileDialog1.FileName = "*.lts"
        OpenFileDialog1.InitialDirectory = My.Settings.FileDirectory
        OpenFileDialog1.Filter = My.Resources.str_LTS_Files & " (*.lts) | *.lts"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                OTDR.LTSTab.SetFile(OpenFileDialog1.FileName)
            Catch ex As Exception
                MessageBox.Show(ex.Message, My.Resources.str_Error, MessageBoxButtons.OK)
            End Try
        End If

        OTDR.Graph.PrimaryTrace.LTSFile = OTDR.LTSTab.File
        OTDR.Graph.PrimaryTrace.Save()
    End Sub
    Private Sub Tab_Identification_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Tab_Identification.MouseClick
        If OTDR.Graph.PrimaryTrace Is Nothing Then Exit Sub

        ' The editor opens only for a click inside one of the first three identification tables,
        ' and only for traces whose path ends in .SOR in any letter case. IdentificationTab must
        ' therefore hold at least three tables.
        If OTDR.IdentificationTab.Tables(0).rect.Contains(e.X, e.Y) Or OTDR.IdentificationTab.Tables(1).rect.Contains(e.X, e.Y) Or OTDR.IdentificationTab.Tables(2).rect.Contains(e.X, e.Y) Then
            If OTDR.Graph.PrimaryTrace.FilePath.ToUpper.EndsWith(".SOR") Then Form_TelcordiaHeaderEditor.Show()
        End If

    End Sub


    Private Sub Tab_Thresholds_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Tab_Thresholds.MouseClick
        OTDR.ThresholdTab.MouseClick(sender, e)
    End Sub

    Private Sub Tab_Summary_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Tab_Summary.MouseClick
        OTDR.SummaryTab.MouseClick(sender, e)
    End Sub

    Private Sub PictureBox_Schematic_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Schematic.MouseClick
        ' The bounds test uses strict comparisons, so a click exactly on an item's edge selects
        ' nothing. Overlapping items are each selected in list order, and the last one wins.
        For Each item As Class_OTDR_Schematic_Tab.SchematicItem In OTDR.SchematicTab.items
            If e.X > item.rect.Left And e.X < item.rect.Right And e.Y > item.rect.Top And e.Y < item.rect.Bottom Then
                EventList_SelectEvent(item._event)
            End If
        Next
    End Sub
    ''' <summary>
    ''' A left click loads a bitmap as the first scope image of the primary trace. A right click
    ''' removes the image from the tab and from the trace. The image is stored on the trace only
    ''' after SetImage succeeds, since an exception skips that assignment.
    ''' </summary>
    Private Sub PictureBox_Scope_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Scope.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If OTDR.Graph.PrimaryTrace Is Nothing Then
                MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Error, MessageBoxButtons.OK)
                Exit Sub
            End If

            OpenFileDialog1.FileName = "*.bmp"
            OpenFileDialog1.InitialDirectory = My.Settings.FileDirectory
            OpenFileDialog1.Filter = My.Resources.str_Scope_File & " (*.bmp) | *.bmp"
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    OTDR.ScopeTab.SetImage(OpenFileDialog1.FileName)
                    OTDR.Graph.PrimaryTrace.ScopeImage = OTDR.ScopeTab.ScopeImage.Image
                Catch ex As Exception
                    MessageBox.Show(ex.Message, My.Resources.str_Error, MessageBoxButtons.OK)
                End Try
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

            OTDR.ScopeTab.ClearImage()
            OTDR.Graph.PrimaryTrace.ScopeImage = Nothing
            Label_ScopeImage1Filename.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Loads or clears the second scope image in the same way, using the second image slot of
    ''' ScopeTab and of the trace.
    ''' </summary>
    Private Sub PictureBox_Scope2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Scope2.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If OTDR.Graph.PrimaryTrace Is Nothing Then
                MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Error, MessageBoxButtons.OK)
                Exit Sub
            End If

            OpenFileDialog1.FileName = "*.bmp"
            OpenFileDialog1.InitialDirectory = My.Settings.FileDirectory
            OpenFileDialog1.Filter = My.Resources.str_Scope_File & " (*.bmp) | *.bmp"
            If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    OTDR.ScopeTab.SetImage2(OpenFileDialog1.FileName)
                    OTDR.Graph.PrimaryTrace.ScopeImage2 = OTDR.ScopeTab.ScopeImage2.Image
                Catch ex As Exception
                    MessageBox.Show(ex.Message, My.Resources.str_Error, MessageBoxButtons.OK)
                End Try
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

            OTDR.ScopeTab.ClearImage2()
            OTDR.Graph.PrimaryTrace.ScopeImage2 = Nothing
            Label_ScopeImage1Filename.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' An end can be set only on a non-span event that lies after every launch span's end and
    ''' before every receive span's end. For example, with a launch span ending at index 3, any
    ''' event at index 3 or lower is refused. The event collection is indexed from 1.
    ''' </summary>
    Public Function canThisEventBeSetAsEnd(ByVal e As OTDR_Event_Class) As Boolean
        If e.Flags.Span Then Return False

        Dim i As Integer
        For i = 1 To OTDR.Graph.PrimaryTrace.Events.Collection.Count
            Dim eventLoop As OTDR_Event_Class = OTDR.Graph.PrimaryTrace.Events.Collection(i)
            If eventLoop.Flags.Launch And eventLoop.SpanEndIndex >= e.Index Then
                Return False
            End If
        Next

        For i = 1 To OTDR.Graph.PrimaryTrace.Events.Collection.Count
            Dim eventLoop As OTDR_Event_Class = OTDR.Graph.PrimaryTrace.Events.Collection(i)
            If eventLoop.Flags.Receive And eventLoop.SpanEndIndex <= e.Index Then
                Return False
            End If
        Next

        Return True
    End Function
    ''' <summary>
    ''' Span events cannot be removed; every other event can.
    ''' </summary>
    Public Function canThisEventBeRemoved(ByVal e As OTDR_Event_Class) As Boolean
        If e.Flags.Span Then Return False

        Return True
    End Function
    ''' <summary>
    ''' A span may become the launch span only when it begins before the first receive span found,
    ''' and when another span follows it in the collection. As a result, the last span can never be
    ''' the launch span.
    ''' </summary>
    Public Function canThisEventBeSetAsLaunch(ByVal e As OTDR_Event_Class) As Boolean
        If e.Flags.Span = False Then Return False
        Dim i As Integer
        Dim ev As OTDR_Event_Class
        For i = 1 To OTDR.Graph.PrimaryTrace.Events.Collection.Count
            ev = OTDR.Graph.PrimaryTrace.Events.Collection(i)
            If ev.Flags.Receive Then
                ' Only the first event flagged as receive is compared; the loop stops right after
                ' it.
                If Not e.SpanBeginIndex < ev.SpanBeginIndex Then
                    Return False
                End If
                Exit For
            End If
        Next

        Dim beforeCurrent As Boolean = False
        Dim nextSpanEnd As Boolean = False
        For i = 1 To OTDR.Graph.PrimaryTrace.Events.Collection.Count
            ev = OTDR.Graph.PrimaryTrace.Events.Collection(i)
            ' Spans are matched by SpanBeginIndex. Once the candidate's own span has been passed,
            ' any later span satisfies the rule.
            If ev.Flags.Span = True And ev.SpanBeginIndex = e.SpanBeginIndex Then
                beforeCurrent = True
            Else
                If beforeCurrent = True And ev.Flags.Span Then
                    nextSpanEnd = True
                    Exit For
                End If
            End If
        Next

        If nextSpanEnd = False Then Return False

        Return True

    End Function
    ''' <summary>
    ''' A span may become the receive span only when it ends after the start of the first launch
    ''' span found, and when it is not the first span in the collection.
    ''' </summary>
    Public Function canThisEventBeSetAsReceive(ByVal e As OTDR_Event_Class) As Boolean
        If e.Flags.Span = False Then Return False
        Dim i As Integer
        Dim ev As OTDR_Event_Class

        For i = 1 To OTDR.Graph.PrimaryTrace.Events.Collection.Count
            ev = OTDR.Graph.PrimaryTrace.Events.Collection(i)
            If ev.Flags.Launch Then
                If Not e.SpanEndIndex > ev.SpanBeginIndex Then
                    Return False
                End If
                Exit For
            End If
        Next

        ' The loop stops at the first span it meets. If that span is the candidate itself, the
        ' candidate is refused, so the first span can never be the receive span.
        For i = 1 To OTDR.Graph.PrimaryTrace.Events.Collection.Count
            ev = OTDR.Graph.PrimaryTrace.Events.Collection(i)
            If ev.Flags.Span Then
                If ev.SpanBeginIndex = e.SpanBeginIndex Then
                    'reached own span
                    Return False
                Else
                    Exit For
                End If
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Enables each event-table button from the rules above. It sets the button and context-menu
    ''' captions to Set or Clear, depending on whether the event already carries the EOF, launch or
    ''' receive flag.
    ''' </summary>
    Public Sub UpdateEventTableButtonsAndContextMenu(ByVal e As OTDR_Event_Class)
        If canThisEventBeSetAsEnd(e) Then
            Button_SetEventAsEOF.Enabled = True
        Else
            Button_SetEventAsEOF.Enabled = False
        End If
        If canThisEventBeRemoved(e) Then
            Button_RemoveEvent.Enabled = True
        Else
            Button_RemoveEvent.Enabled = False
        End If
        If canThisEventBeSetAsLaunch(e) Then
            Button_EventSetLaunch.Enabled = True
        Else
            Button_EventSetLaunch.Enabled = False
        End If
        If canThisEventBeSetAsReceive(e) Then
            Button_EventSetReceive.Enabled = True
        Else
            Button_EventSetReceive.Enabled = False
        End If

        If e.Flags.EOF Then
            SetEndEvent_ToolStripMenuItem.Text = My.Resources.str_Clear_End
            Button_SetEventAsEOF.Text = My.Resources.str_Clear_End
        Else
            SetEndEvent_ToolStripMenuItem.Text = My.Resources.str_Set_as_End
            Button_SetEventAsEOF.Text = My.Resources.str_Set_as_End
        End If
        If e.Flags.Launch Then
            SetLaunch_ToolStripMenuItem.Text = My.Resources.str_Clear_Launch
            Button_EventSetLaunch.Text = My.Resources.str_Clear_Launch
        Else
            SetLaunch_ToolStripMenuItem.Text = My.Resources.str_Set_as_Launch_Fiber
            Button_EventSetLaunch.Text = My.Resources.str_Set_as_Launch_Fiber
        End If
        If e.Flags.Receive Then
            SetReceive_ToolStripMenuItem.Text = My.Resources.str_Clear_Receive
            Button_EventSetReceive.Text = My.Resources.str_Clear_Receive
        Else
            SetReceive_ToolStripMenuItem.Text = My.Resources.str_Set_as_Receive_Fiber
            Button_EventSetReceive.Text = My.Resources.str_Set_as_Receive_Fiber
        End If
    End Sub
    ''' <summary>
    ''' Loads the trace from the path only when it differs from the current primary trace's path,
    ''' using an exact, case-sensitive comparison. If no trace is available after that, the method
    ''' returns without changes.
    ''' </summary>
    Public Sub SetFirstEventAsLaunchAndLastEventAsReceive(ByVal tracePath As String)
        If Not OTDR.Graph.PrimaryTrace Is Nothing Then
            If Not tracePath = OTDR.Graph.PrimaryTrace.FilePath Then
                LoadTelcordiaTraceFromPath(tracePath)
            End If
        Else
            LoadTelcordiaTraceFromPath(tracePath)
        End If
        If OTDR.Graph.PrimaryTrace Is Nothing Then Exit Sub

        ' The first event, at index 1, becomes the launch only when it is a span. The receive is
        ' set in the same guarded way.
        If Not OTDR.Graph.PrimaryTrace.Events.Collection.Count = 0 Then
            Dim e As OTDR_Event_Class = OTDR.Graph.PrimaryTrace.Events.Collection(1)
            If e.Flags.Span Then e.SetLaunch()

            ' The last span sits before the last event, as SetLastEventAsReceive takes it.
            Dim lastEvent As OTDR_Event_Class = OTDR.Graph.PrimaryTrace.Events.Collection(OTDR.Graph.PrimaryTrace.Events.Collection.Count - 1)
            If lastEvent.Flags.Span Then lastEvent.SetReceive()
        End If
    End Sub
    ''' <summary>
    ''' Uses the same load rule as the method above, but only marks the first event as the launch.
    ''' It returns quietly when no trace or no events are present, or when the first event is not a
    ''' span.
    ''' </summary>
    Public Sub SetFirstEventAsLaunch(ByVal tracePath As String)
        If Not OTDR.Graph.PrimaryTrace Is Nothing Then
            If Not tracePath = OTDR.Graph.PrimaryTrace.FilePath Then
                LoadTelcordiaTraceFromPath(tracePath)
            End If
        Else
            LoadTelcordiaTraceFromPath(tracePath)
        End If
        If OTDR.Graph.PrimaryTrace Is Nothing Then Exit Sub

        If OTDR.Graph.PrimaryTrace.Events.Collection.Count = 0 Then Exit Sub
        Dim e As OTDR_Event_Class = OTDR.Graph.PrimaryTrace.Events.Collection(1)
        If Not e.Flags.Span Then Exit Sub
        e.SetLaunch()
    End Sub

End Class
