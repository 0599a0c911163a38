''' <summary>
''' Plots OTDR traces in a ZedGraph control with two cursors (A and B), numbered event markers and
''' zooming around the active cursor. The constructor styles the axes, creates the cursors, adds
''' their graph objects and calls Refresh. Refresh shows the map graph only while zoomed, recomputes
''' the axis scale, clamps and redraws the cursors, and rebuilds the event markers when exactly one
''' trace is loaded. Key presses move the active cursor's index, clamp both cursors and raise
''' CursorMoved, whose handler redraws the cursors and updates the form. Which cursor is active is
''' decided only by Cursors(0).Active, and the primary trace's curve is looked up in the pane's
''' CurveList by its FilePath, so that curve must already be in the list under that label.
''' </summary>
Public Class Class_OTDR_Graph

    '---Public Properties---

    Public WithEvents GraphControl As ZedGraph.ZedGraphControl 'User Control hosting graph
    ''' <summary>
    ''' Holds exactly the marker objects this class added to the pane, so that AddEventMarkers can
    ''' remove them before it rebuilds them.
    ''' </summary>
    Public EventMarkers As List(Of ZedGraph.TextObj)
    ''' <summary>
    ''' The array has three slots (indexes 0 to 2), but only slots 0 (A) and 1 (B) are created and
    ''' used.
    ''' </summary>
    Public Cursors(2) As Class_OTDR_Cursor
    ''' <summary>
    ''' A value of 1.0 means the graph is unzoomed. Larger values divide the visible width: with
    ''' Zoom = 4, a quarter of the trace width is shown.
    ''' </summary>
    Public Zoom As Double
    Public ZoomY As Double

    ''' <summary>
    ''' Its Count steers behaviour: a count of 1 triggers marker drawing in Refresh, and a count of
    ''' 0 makes ZoomFactor and the Enter key handling return early.
    ''' </summary>
    Public LoadedTraces As Collection
    Public ParentOTDR As Class_OTDR

#Region "-- New --"

    ''' <summary>
    ''' GraphControl and ParentOTDR are assigned before the common initialization runs, because that
    ''' routine configures and refreshes GraphControl.
    ''' </summary>
    Public Sub New(ByRef zg As ZedGraph.ZedGraphControl, ByRef p As Class_OTDR)
        ParentOTDR = p
        Me.GraphControl = zg
        EventMarkers = New Generic.List(Of ZedGraph.TextObj)
        New_InitializeCommon()
    End Sub

    ''' <summary>
    ''' Replaces LoadedTraces and both cursors. Each cursor is built before its line, label and
    ''' splice endpoints are added to GraphObjList, and the closing Refresh applies the default
    ''' scale when no primary trace is set.
    ''' </summary>
    Public Sub New_InitializeCommon()

        LoadedTraces = New Collection

        Cursors(0) = New Class_OTDR_Cursor(Me.GraphControl, Color.Blue, "A")
        Cursors(1) = New Class_OTDR_Cursor(Me.GraphControl, Color.Red, "B")
        ' Gives each of the four splice-zone curves a distinct label that encodes the cursor (A or
        ' B) and the zone index (0 or 1).
        Cursors(0).SpliceZones(0).MyCurve.Label.Text = "SpliceCurveA0"
        Cursors(0).SpliceZones(1).MyCurve.Label.Text = "SpliceCurveA1"
        Cursors(1).SpliceZones(0).MyCurve.Label.Text = "SpliceCurveB0"
        Cursors(1).SpliceZones(1).MyCurve.Label.Text = "SpliceCurveB1"

        Zoom = 1.0R
        ZoomY = 1.0R

        With Me.GraphControl.GraphPane

            With .XAxis   'Horizontal (distance) Axis
                .MajorGrid.IsVisible = True
                .MajorGrid.DashOn = 0
                .MajorGrid.Color = Color.LightGray
                .MajorTic.IsOpposite = False
                .MinorTic.IsAllTics = False
                .Title.IsVisible = False
                .Scale.Format = "f2"
                .Scale.FontSpec.Size = 12
                .Scale.FontSpec.Family = "Courier"
                .Scale.IsSkipLastLabel = True
            End With

            With .YAxis   'Vertical (Amplitude) Axis
                .MajorGrid.IsVisible = True
                .MajorGrid.DashOn = 0
                .MajorGrid.Color = Color.LightGray
                .MajorTic.IsOpposite = False
                .MinorTic.IsAllTics = False
                .Title.IsVisible = False
                .Scale.Format = "f2"
                .Scale.FontSpec.Size = 12
                .Scale.FontSpec.Family = "Courier"
                .Scale.IsSkipFirstLabel = True
                .Scale.IsSkipLastLabel = True
            End With

            .Legend.IsVisible = False
            .Legend.Position = ZedGraph.LegendPos.BottomFlushLeft
            .Legend.IsHStack = False
            .Margin.Top = 0.0F
            .Margin.Bottom = 10.0F
            .Margin.Right = 0.0F
            .Margin.Left = 10.0F
            .Title.IsVisible = False
            .Y2Axis.IsVisible = False

            .Border.IsVisible = False

        End With

        Me.GraphControl.IsShowPointValues = True
        Me.GraphControl.IsShowContextMenu = False

        ' ActiveCursor returns A whenever Cursors(0).Active is true, so only B's flag has to be
        ' cleared here.
        Cursors(1).Active = False    'Cursor A is active to start

        ' Adds both cursor lines and labels, and the four splice endpoints that belong to cursor
        ' A.
        With Me.GraphControl.GraphPane.GraphObjList
            .Add(Cursors(0).Line)
            .Add(Cursors(1).Line)
            .Add(Cursors(0).Label)
            .Add(Cursors(1).Label)
            .Add(Cursors(0).SpliceZones(0).EndPoints(0).ZedGraphObject)
            .Add(Cursors(0).SpliceZones(0).EndPoints(1).ZedGraphObject)
            .Add(Cursors(0).SpliceZones(1).EndPoints(0).ZedGraphObject)
            .Add(Cursors(0).SpliceZones(1).EndPoints(1).ZedGraphObject)
        End With

        Refresh()


    End Sub
#End Region

#Region "-- Refresh... --"

    ''' <summary>
    ''' Looks the curve up by the primary trace's FilePath label. PrimaryTrace must therefore be
    ''' set, or the FilePath access fails.
    ''' </summary>
    Public ReadOnly Property PrimaryTraceCurve As ZedGraph.CurveItem
        Get
            Return Me.GraphControl.GraphPane.CurveList(Me.PrimaryTrace.FilePath)
        End Get
    End Property

#End Region

#Region "-- Cursor Related --"

    ''' <summary>
    ''' The getter returns B whenever A is not active, whatever B's own flag says. The setter
    ''' selects A only for the exact Cursors(0) instance; any other value, including Nothing,
    ''' selects B.
    ''' </summary>
    Public Property ActiveCursor As Class_OTDR_Cursor
        Get
            If Cursors(0).Active = True Then
                Return Cursors(0)
            Else
                Return Cursors(1)
            End If
        End Get
        Set(ByVal value As Class_OTDR_Cursor)
            If value Is Cursors(0) Then
                SetActiveCursor_A()
            Else
                SetActiveCursor_B()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The index is held as a Double. This property does no clamping; Check_Cursors and the key
    ''' handler keep the index within the trace.
    ''' </summary>
    Public Property ActiveCursorIndex As Double
        Get
            If Cursors(0).Active = True Then
                Return Cursors(0).Index
            Else
                Return Cursors(1).Index
            End If
        End Get
        Set(ByVal value As Double)
            If Cursors(0).Active = True Then
                Cursors(0).Index = value
            Else
                Cursors(1).Index = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This property mirrors ActiveCursorIndex and reads or writes whichever cursor is currently
    ''' not active.
    ''' </summary>
    Public Property InactiveCursorIndex As Double
        Get
            If Cursors(0).Active = True Then
                Return Cursors(1).Index
            Else
                Return Cursors(0).Index
            End If
        End Get
        Set(ByVal value As Double)
            If Cursors(0).Active = True Then
                Cursors(1).Index = value
            Else
                Cursors(0).Index = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the primary trace's range to a factor. Ranges up to 1000 m give 1, and longer listed
    ''' ranges give the range divided by 1000: for example, 8000 m gives 8. A range not listed
    ''' returns no value, so the Double default of 0 results.
    ''' </summary>
    Public ReadOnly Property ZoomFactor As Double
        Get
            If Me.PrimaryTrace Is Nothing Then Return 1.0R
            If Me.LoadedTraces.Count = 0 Then Return 1.0R
            Select Case Me.PrimaryTrace.RangeInMeters
                Case 250
                    Return 1
                Case 500
                    Return 1
                Case 1000
                    Return 1
                Case 2000
                    Return 2
                Case 4000
                    Return 4
                Case 8000
                    Return 8
                Case 16000
                    Return 16
                Case 32000
                    Return 32
                Case 64000
                    Return 64
                Case 128000
                    Return 128
                Case 256000
                    Return 256
            End Select
        End Get
    End Property

#End Region

#Region "-- Traces --"

    Private _PrimaryTrace As OTDR_Trace_Class
    ''' <summary>
    ''' Setting a trace also gives it a back reference to this graph. Setting Nothing only clears
    ''' the field and leaves the previous trace's ParentGraph unchanged.
    ''' </summary>
    Public Property PrimaryTrace As OTDR_Trace_Class
        Get
            Return _PrimaryTrace
        End Get
        Set(value As OTDR_Trace_Class)
            _PrimaryTrace = value
            If _PrimaryTrace IsNot Nothing Then _PrimaryTrace.ParentGraph = Me
        End Set
    End Property

    Private _SecondaryTrace As OTDR_Trace_Class
    Public Property SecondaryTrace As OTDR_Trace_Class
        Get
            Return _SecondaryTrace
        End Get
        Set(value As OTDR_Trace_Class)
            _SecondaryTrace = value
            If _SecondaryTrace IsNot Nothing Then _SecondaryTrace.ParentGraph = Me
        End Set
    End Property

#End Region

#Region "-- Refresh --"

    ''' <summary>
    ''' The map graph is shown only while either zoom value differs from 1. The scale is recomputed
    ''' before the cursors are clamped and drawn. Markers are rebuilt only when exactly one trace is
    ''' loaded, so with more than one trace the existing markers stay as they are.
    ''' </summary>
    Public Sub Refresh()
        If frmMain.OTDR IsNot Nothing Then
            If Me.Zoom = 1.0R And Me.ZoomY = 1.0R Then
                frmMain.OTDR.Map.GraphControl.Visible = False
            Else
                frmMain.OTDR.Map.GraphControl.Visible = True
            End If
        End If
        Refresh_Scale()
        Refresh_Cursors()
        Me.GraphControl.Refresh()
        'Test if we have to add event markers
        If Me.LoadedTraces.Count = 1 Then
            AddEventMarkers(Me.PrimaryTrace)
        End If
    End Sub

    ''' <summary>
    ''' Unzoomed, the X axis spans the primary curve's first to last X value and the Y axis spans 0
    ''' to 40 dB. Zoomed, both axes are centred on the active cursor's point. Example: last X = 10
    ''' km, Zoom = 4 and cursor x = 3 give an X axis from 1.75 to 4.25. ZoomY = 2 and y = 15 give a
    ''' Y axis from 5 to 25, and the markers sit at 5 + 20 × 0.05 = 6.
    ''' </summary>
    Public Sub Refresh_Scale()
        Dim TraceWidth As Double 'Length in kilometers
        Dim DefaultScaleY As Double = 40 'Vertical range in dB

        If Me.PrimaryTrace Is Nothing Then    'Use default settings if no active trace
            TraceWidth = 1
            Me.GraphControl.GraphPane.XAxis.Scale.Min = 0
            Me.GraphControl.GraphPane.XAxis.Scale.Max = TraceWidth
            Me.GraphControl.GraphPane.YAxis.Scale.Min = 0
            Me.GraphControl.GraphPane.YAxis.Scale.Max = DefaultScaleY
            Me.GraphControl.GraphPane.YAxis.Scale.Format = "f2"
        Else
            Dim cp As ZedGraph.CurveItem = Me.GraphControl.GraphPane.CurveList(Me.PrimaryTrace.FilePath)
            TraceWidth = cp.Points.Item(cp.Points.Count - 1).X 'Length in kilometers
            If Me.Zoom = 1.0R And Me.ZoomY = 1.0R Then
                Me.GraphControl.GraphPane.XAxis.Scale.Max = TraceWidth
                Me.GraphControl.GraphPane.XAxis.Scale.Min = cp.Points.Item(0).X
                Me.GraphControl.GraphPane.YAxis.Scale.Min = 0
                Me.GraphControl.GraphPane.YAxis.Scale.Max = DefaultScaleY
                Me.GraphControl.GraphPane.YAxis.Scale.Format = "f2"
                'Ajust the height of the Event Markers
                For Each o As ZedGraph.GraphObj In Me.GraphControl.GraphPane.GraphObjList
                    If o.Tag = "EventMarker" Then
                        Dim t As ZedGraph.TextObj = o
                        ' A Y value of 2 matches the height at which AddEventMarkers creates the
                        ' markers, which keeps them near the bottom of the 0–40 dB view.
                        t.Location.Y = 2
                    End If
                Next
            Else
                Dim ZoomedWidth As Double
                Dim ZoomedYMax As Double

                ' The Double index is converted to an integer point index. Refresh calls this
                ' method before Check_Cursors clamps the cursors, so the active index must already
                ' lie within the curve.
                Dim x As Single = cp(ActiveCursorIndex).X
                Dim y As Single = cp(ActiveCursorIndex).Y
                ZoomedWidth = TraceWidth / Me.Zoom / 2 'Get the Width to be visible
                ZoomedYMax = DefaultScaleY / Me.ZoomY / 2 'Get the Top of the displayed Curve
                Me.GraphControl.GraphPane.XAxis.Scale.Min = x - ZoomedWidth
                Me.GraphControl.GraphPane.XAxis.Scale.Max = x + ZoomedWidth
                Me.GraphControl.GraphPane.YAxis.Scale.Min = y - ZoomedYMax
                Me.GraphControl.GraphPane.YAxis.Scale.Max = y + ZoomedYMax
                Me.GraphControl.GraphPane.YAxis.Scale.Format = "f2"
                'Adjust the Height of the Event Markers to be at the 5% from the top of the Graph
                Dim height = Me.GraphControl.GraphPane.YAxis.Scale.Max - Me.GraphControl.GraphPane.YAxis.Scale.Min
                For Each o As ZedGraph.GraphObj In Me.GraphControl.GraphPane.GraphObjList
                    If o.Tag = "EventMarker" Then
                        Dim t As ZedGraph.TextObj = o
                        t.Location.Y = Me.GraphControl.GraphPane.YAxis.Scale.Min + (height * 0.05)
                    End If
                Next
            End If

        End If

        ' Starting the tics at the axis minimum lines the gridlines up with the visible edge. Each
        ' step is one tenth of the span: for example, 10 km at Zoom 1 gives a 1 km step, and 40 dB
        ' at ZoomY 2 gives a 2 dB step.
        Me.GraphControl.GraphPane.XAxis.Scale.BaseTic = Me.GraphControl.GraphPane.XAxis.Scale.Min
        Me.GraphControl.GraphPane.YAxis.Scale.BaseTic = Me.GraphControl.GraphPane.YAxis.Scale.Min
        Me.GraphControl.GraphPane.XAxis.Scale.MajorStep = TraceWidth / Me.Zoom / 10
        Me.GraphControl.GraphPane.YAxis.Scale.MajorStep = DefaultScaleY / Me.ZoomY / 10

    End Sub

    ''' <summary>
    ''' Keeps A at or before B by moving the inactive cursor onto the active one: with A active at
    ''' 120 and B at 100, B becomes 120. Both cursors are then limited to NPts - 1. When A is past
    ''' the end, both cursors move to the last point.
    ''' </summary>
    Public Sub Check_Cursors()
        If Me.PrimaryTrace Is Nothing Then Exit Sub
        If Cursors(0).Index > Cursors(1).Index Then
            If ActiveCursor Is Cursors(0) Then
                Cursors(1).Index = Cursors(0).Index
            Else
                Cursors(0).Index = Cursors(1).Index
            End If
        End If
        If Cursors(0).Index >= Me.PrimaryTrace.ZedGraph.CurveItem.NPts Then
            Cursors(0).Index = Me.PrimaryTrace.ZedGraph.CurveItem.NPts - 1
            Cursors(1).Index = Me.PrimaryTrace.ZedGraph.CurveItem.NPts - 1
        End If
        If Cursors(1).Index >= Me.PrimaryTrace.ZedGraph.CurveItem.NPts Then
            Cursors(1).Index = Me.PrimaryTrace.ZedGraph.CurveItem.NPts - 1
        End If
    End Sub

    ''' <summary>
    ''' Clamps the cursors before each cursor redraws itself against this graph, and then lets the
    ''' form update its cursor labels.
    ''' </summary>
    Public Sub Refresh_Cursors()

        Check_Cursors()
        Cursors(0).Refresh(Me)
        Cursors(1).Refresh(Me)

        frmMain.CursorLabels_Update()

    End Sub

    ''' <summary>
    ''' Does nothing when A is already active; otherwise it toggles the active cursor.
    ''' </summary>
    Public Sub SetActiveCursor_A()
        If Cursors(0).Active Then Exit Sub
        ChangeActiveCursor()
    End Sub

    Public Sub SetActiveCursor_B()
        If Cursors(0).Active = False Then Exit Sub
        ChangeActiveCursor()
    End Sub

    ''' <summary>
    ''' Swaps the two Active flags and recolours the splice-zone curves of the newly active cursor,
    ''' along with the two curves labelled LSACurve1 and LSACurve2. Any exception from this
    ''' recolouring is ignored, so the swap and the refresh still complete. The scroll bar is then
    ''' synchronised to the new active cursor's index.
    ''' </summary>
    Public Sub ChangeActiveCursor()
        If Cursors(0).Active Then
            Cursors(0).Active = False
            Cursors(1).Active = True
            'Cursor A inactive. 'We have to change the line and point to Cursor B
            Try
                Cursors(1).SpliceZones(0).MyCurve.Color = Color.DarkRed
                Cursors(1).SpliceZones(1).MyCurve.Color = Color.DarkRed
            Catch ex As Exception

            End Try
            Try
                GraphControl.GraphPane.CurveList("LSACurve1").Color = Color.DarkRed
                GraphControl.GraphPane.CurveList("LSACurve2").Color = Color.DarkRed
            Catch ex As Exception
            End Try
        Else
            Cursors(0).Active = True
            Cursors(1).Active = False
            'Cursor B inactive. We have to change the line and point to Cursor A
            Try
                Cursors(0).SpliceZones(0).MyCurve.Color = Color.DarkBlue
                Cursors(0).SpliceZones(1).MyCurve.Color = Color.DarkBlue
            Catch ex As Exception

            End Try
            Try
                GraphControl.GraphPane.CurveList("LSACurve1").Color = Color.DarkBlue
                GraphControl.GraphPane.CurveList("LSACurve2").Color = Color.DarkBlue
            Catch ex As Exception
            End Try
        End If
        frmMain.HScrollBar1.Value = ActiveCursor.Index
        Refresh()
        frmMain.OTDR.Map.Refresh()
    End Sub

    Public Sub RemoveCurve(ByRef CurveItem As ZedGraph.CurveItem)
        GraphControl.GraphPane.CurveList.Remove(CurveItem)
    End Sub

#End Region

#Region "-- SplicePoint Cursor --"

    ''' <summary>
    ''' Codes 1 to 4 stand for zone 0 endpoints 0 and 1, then zone 1 endpoints 0 and 1, and -1 means
    ''' none. The checks run in that order, so when several endpoints match, the highest code wins.
    ''' The graph redraws only when the code changes.
    ''' </summary>
    Public Sub TestIfCursorOverSplicePoint()
        Dim OldIndex As Integer
        OldIndex = frmMain.CursorOnSplicePoint
        frmMain.CursorOnSplicePoint = -1
        If Me.ActiveCursor.SpliceZones(0).EndPoints(0).IsCursorOn() Then
            frmMain.CursorOnSplicePoint = 1
        End If
        If Me.ActiveCursor.SpliceZones(0).EndPoints(1).IsCursorOn() Then
            frmMain.CursorOnSplicePoint = 2
        End If
        If Me.ActiveCursor.SpliceZones(1).EndPoints(0).IsCursorOn() Then
            frmMain.CursorOnSplicePoint = 3
        End If
        If Me.ActiveCursor.SpliceZones(1).EndPoints(1).IsCursorOn() Then
            frmMain.CursorOnSplicePoint = 4
        End If
        If OldIndex = frmMain.CursorOnSplicePoint Then Exit Sub 'No change
        Me.Refresh()
    End Sub

#End Region

#Region "-- Handles Keydown --"

    Public Sub OTDR_Graph_KeyDownEvent(sender As Object, e As KeyEventArgs) Handles GraphControl.KeyDown
        OTDR_Graph_KeyDown(e)
    End Sub

    ''' <summary>
    ''' MaxPoints is the point count minus 2, so with 1000 points a cursor stops at index 998. Both
    ''' branches of each arrow test do the same thing. Both cursors are clamped to 0..MaxPoints
    ''' after any key, including Enter, and CursorMoved is raised for every key.
    ''' </summary>
    Public Sub OTDR_Graph_KeyDown(e As KeyEventArgs)
        If Me.PrimaryTrace Is Nothing Then Exit Sub
        Dim MaxPoints As Integer
        MaxPoints = Me.GraphControl.GraphPane.CurveList(Me.PrimaryTrace.FilePath).Points.Count - 2

        If e.KeyCode = Keys.Enter Then
            OTDR_Graph_EnterKeyPress()
        ElseIf e.KeyCode = Keys.Right Or e.KeyCode = Keys.Up Then
            If Cursors(0).Active = True Then
                ActiveCursorIndex = ActiveCursorIndex + 1
            Else
                ActiveCursorIndex = ActiveCursorIndex + 1
            End If
        ElseIf e.KeyCode = Keys.Left Or e.KeyCode = Keys.Down Then
            If Cursors(0).Active = True Then
                ActiveCursorIndex = ActiveCursorIndex - 1
                If Cursors(0).Index < 0 Then Cursors(0).Index = 0
            Else
                ActiveCursorIndex = ActiveCursorIndex - 1
                If Cursors(1).Index < 0 Then Cursors(1).Index = 0
            End If
        End If
        If Cursors(0).Index < 0 Then Cursors(0).Index = 0
        If Cursors(1).Index < 0 Then Cursors(1).Index = 0
        If Cursors(0).Index > MaxPoints Then Cursors(0).Index = MaxPoints
        If Cursors(1).Index > MaxPoints Then Cursors(1).Index = MaxPoints

        frmMain.HScrollBar1.Value = ActiveCursorIndex

        RaiseEvent CursorMoved()

    End Sub

    ''' <summary>
    ''' Moves to the first event, in collection order, whose index is greater than the active
    ''' cursor's index. If no such event exists, it wraps to the first event in the collection, and
    ''' any exception raised by that step is ignored.
    ''' </summary>
    Public Sub OTDR_Graph_EnterKeyPress()

        If Me.LoadedTraces.Count = 0 Then Exit Sub

        Dim EventFound As Boolean = False

        For Each OTDR_Event As OTDR_Event_Class In Me.PrimaryTrace.Events.Collection
            If OTDR_Event.Index <= Me.ActiveCursorIndex Then Continue For
            frmMain.MoveToIndex(OTDR_Event.Index)
            Me.Refresh()
            EventFound = True
            Exit For
        Next
        If Not EventFound Then
            Try
                frmMain.MoveToIndex(Me.PrimaryTrace.Events.Collection(0).Index)
                Me.Refresh()
            Catch ex As Exception
            End Try
        End If


    End Sub

#End Region

#Region "-- Primary event handlers --"

    ''' <summary>
    ''' The scale and the map are refreshed only for zoom values above 1, while Refresh treats any
    ''' value other than 1 as zoomed. The measurement tab reads the primary trace of the form's own
    ''' graph.
    ''' </summary>
    Public Sub Handles_Cursor_Moved() Handles Me.CursorMoved
        Refresh_Cursors()
        If Me.Zoom > 1.0R Or Me.ZoomY > 1.0R Then
            Refresh_Scale()
            frmMain.OTDR.Map.Refresh()
        End If
        frmMain.OTDR.MeasurementTab.UpdateFromTrace(frmMain.OTDR.Graph.PrimaryTrace)

        frmMain.HScrollBar1.Value = ActiveCursorIndex

        GraphControl.Invalidate()
        GraphControl.Refresh()
    End Sub

    Public Event CursorMoved()

#End Region

    ''' <summary>
    ''' A first pass records whether any span event is flagged as launch. If one exists, non-span
    ''' events before the first launch span are skipped. Each span event sets a flag that affects
    ''' only the next marker, and both flags reset after every marker. Example: events [launch span,
    ''' a, b, receive span, c] give a = "L", b = "2" and c = "R" with a white fill, because the
    ''' counter i also advances for lettered markers.
    ''' </summary>
    Friend Sub AddEventMarkers(ByRef t As OTDR_Trace_Class)
        Dim FoundALaunchEvent As Boolean = False
        Dim FoundAnEventAfterLaunch As Boolean = False
        Dim FoundALaunchSpan As Boolean = False
        Dim FoundAReceiveSpan As Boolean = False

        For Each marker As ZedGraph.TextObj In EventMarkers
            GraphControl.GraphPane.GraphObjList.Remove(marker)
        Next
        EventMarkers.Clear()

        'Find out if we have to show the Launch Event or not
        For Each oe As OTDR_Event_Class In t.Events.Collection
            If oe.Flags.Span = True Then
                If oe.Flags.Launch = True Then
                    FoundALaunchEvent = True
                    Exit For
                End If
            End If
        Next

        Dim i As Integer = 1
        For Each oe As OTDR_Event_Class In t.Events.Collection

            If oe.Flags.Span = True Then  'This is the Span between the Launch and the Receive
                If oe.Flags.Launch = True Then FoundALaunchSpan = True
                If oe.Flags.Receive = True Then FoundAReceiveSpan = True
            Else
                If FoundALaunchEvent = True And FoundALaunchSpan = False And FoundAnEventAfterLaunch = False Then
                    'We have to skip events before the Launch Span if exists
                    Continue For
                End If
                If FoundALaunchEvent = True Then FoundAnEventAfterLaunch = True
                Dim x As Double
                ' The offset is taken from the launch location of the form's graph's primary
                ' trace, not from t, and the result is then converted to the current unit.
                x = UoM.Convert_FromKilometers_ToCurrent(oe.DistanceInKilometers - frmMain.OTDR.Graph.PrimaryTrace.GetLaunchLocationInKm)
                ' Markers are created at Y = 2 in axis units; Refresh_Scale moves them when the
                ' graph is zoomed.
                Dim o As New ZedGraph.TextObj(i.ToString, x, 2, ZedGraph.CoordType.AxisXYScale, ZedGraph.AlignH.Center, ZedGraph.AlignV.Center)
                If oe.Flags.EOF Or FoundAReceiveSpan Then
                    o.FontSpec.Fill.Color = Color.White
                ElseIf oe.Flags.Pass.Overall = True Then
                    o.FontSpec.Fill.Color = Color.LightGreen
                Else
                    o.FontSpec.Fill.Color = Color.Pink
                End If
                If oe.Flags.EOF Then
                    o.Text = "E"
                ElseIf FoundALaunchSpan Then
                    o.Text = "L"
                ElseIf FoundAReceiveSpan Then
                    o.Text = "R"
                End If
                o.ZOrder = ZedGraph.ZOrder.A_InFront
                o.IsClippedToChartRect = True
                o.FontSpec.Size = 14
                o.FontSpec.IsBold = True
                o.FontSpec.IsItalic = False
                o.FontSpec.Border.IsVisible = True
                o.FontSpec.Border.IsAntiAlias = False
                o.FontSpec.Border.InflateFactor = 1
                o.FontSpec.Border.Width = 1
                o.FontSpec.Fill.IsVisible = True
                o.FontSpec.Fill.IsScaled = True
                ' Refresh_Scale finds these markers through this tag when it adjusts their height.
                o.Tag = "EventMarker"
                EventMarkers.Add(o)
                i += 1
                FoundALaunchSpan = False : FoundAReceiveSpan = False
            End If

        Next

        ' Markers are added to the pane only after all of them have been built.
        For Each marker As ZedGraph.TextObj In EventMarkers
            GraphControl.GraphPane.GraphObjList.Add(marker)
        Next

    End Sub


End Class
