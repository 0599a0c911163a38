''' <summary>
''' Draws a vertical marker on a ZedGraph trace plot and measures loss and distance at it. The
''' marker is placed by a point index into the primary trace, and it has a left and a right splice
''' zone whose endpoints sit at fixed point offsets from that index. Construct it with the graph
''' control, then call AddToGraph so the line, the endpoint objects and the zone curves are
''' registered on the pane. After that, each call to Refresh moves the line, places the endpoints
''' for the current loss mode setting, and finishes by calling RefreshLossMeasurement, which sets
''' Loss, Distance and their strings. Active and Visible both show or hide the zones, so either one
''' can undo the other.
''' </summary>
Public Class Class_OTDR_Cursor
    Public Line As ZedGraph.LineObj
    Public Label As ZedGraph.TextObj
    ''' <summary>
    ''' A point index into the primary trace, not an X value; Refresh and RefreshLossMeasurement
    ''' read trace points at this position.
    ''' </summary>
    Public Index As Double
    ''' <summary>
    ''' Slot 0 is the zone left of the cursor and slot 1 the zone right of it.
    ''' </summary>
    Public SpliceZones(2) As Class_OTDR_Splice_Zone
    Public Loss As Double
    Public LossString As String
    Public Distance As Double
    Public DistanceString As String
    Public MouseCursorHover As Boolean

    Private _Active As Boolean

    Public MyGraph As ZedGraph.ZedGraphControl

    Public Sub New(ByRef p As ZedGraph.ZedGraphControl, ByVal color As System.Drawing.Color, ByVal _label As String)
        MyGraph = p
        ' These starting coordinates are replaced on each Refresh, which sets the top-left corner
        ' and the height from the axes.
        Line = New ZedGraph.LineObj(color, 0.44, 0, 0.44, 24)
        Line.Line.Width = 2

        Line.ZOrder = ZedGraph.ZOrder.B_BehindLegend

        Label = New ZedGraph.TextObj(_label, 0, 0, ZedGraph.CoordType.AxisXYScale, ZedGraph.AlignH.Left, ZedGraph.AlignV.Bottom)
        Label.FontSpec.IsBold = True
        Label.FontSpec.Border.IsVisible = False
        Label.FontSpec.FontColor = color

        Label.ZOrder = ZedGraph.ZOrder.C_BehindChartBorder

        'Create left and right zones
        SpliceZones(0) = New Class_OTDR_Splice_Zone(Me)
        SpliceZones(1) = New Class_OTDR_Splice_Zone(Me)

        SpliceZones(0).MyCurve.Color = color
        SpliceZones(1).MyCurve.Color = color


        ' Offsets are counted in points from Index. At Index 100, the left zone covers points 68
        ' to 100 and the right zone covers 132 to 164, leaving a 32-point gap after the cursor.
        SpliceZones(0).EndPoints(0).CursorOffset = -32
        SpliceZones(0).EndPoints(1).CursorOffset = 0
        SpliceZones(1).EndPoints(0).CursorOffset = 32
        SpliceZones(1).EndPoints(1).CursorOffset = 64

        ' Setting the property rather than the field also applies the solid style and shows the
        ' zones, so this must come after the zones are created.
        Active = True

        Index = 0

        MouseCursorHover = False
    End Sub


    Public Shared Operator =(ByVal a As Class_OTDR_Cursor, ByVal b As Class_OTDR_Cursor) As Boolean
        ' Equality compares label text, Index and Active only, so two separate cursors with the
        ' same values count as equal.
        If a.Label.Text = b.Label.Text And a.Index = b.Index And a.Active = b.Active Then
            Return True
        Else
            Return False
        End If
    End Operator
    ''' <summary>
    ''' Exact negation of the = operator, using the same three fields.
    ''' </summary>
    Public Shared Operator <>(ByVal a As Class_OTDR_Cursor, ByVal b As Class_OTDR_Cursor) As Boolean
        If a.Label.Text = b.Label.Text And a.Index = b.Index And a.Active = b.Active Then
            Return False
        Else
            Return True
        End If
    End Operator

    ''' <summary>
    ''' Refresh shows the zones only while _Active is set, so an inactive cursor keeps its zones
    ''' hidden across refreshes.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal value As Boolean)
            _Active = value
            If _Active Then
                Line.Line.Style = Drawing2D.DashStyle.Solid
                ShowSpliceZones()
            Else
                Line.Line.Style = Drawing2D.DashStyle.Dash
                HideSpliceZones()
            End If
        End Set
    End Property

    Public Property Visible() As Boolean
        Get
            ' This reads the pen's visibility flag, while Refresh toggles the LineObj's own
            ' IsVisible, so the two can differ.
            Return Line.Line.IsVisible
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Line.Line.IsVisible = True
                ShowSpliceZones()
            Else
                Line.Line.IsVisible = False
                HideSpliceZones()
            End If
        End Set
    End Property

    Public Sub HideSpliceZones()
        SpliceZones(0).Hide()
        SpliceZones(1).Hide()
    End Sub

    Public Sub ShowSpliceZones()
        SpliceZones(0).Show()
        SpliceZones(1).Show()
    End Sub

    ''' <summary>
    ''' Call once before Refresh. AddCurve returns new curves built from each zone's label and
    ''' points, and these replace MyCurve so that the zones draw on this pane.
    ''' </summary>
    Public Sub AddToGraph()
        'Add cursor to graph
        MyGraph.GraphPane.GraphObjList.Add(Line)
        MyGraph.GraphPane.GraphObjList.Add(SpliceZones(0).EndPoints(0).ZedGraphObject)
        MyGraph.GraphPane.GraphObjList.Add(SpliceZones(0).EndPoints(1).ZedGraphObject)
        MyGraph.GraphPane.GraphObjList.Add(SpliceZones(1).EndPoints(0).ZedGraphObject)
        MyGraph.GraphPane.GraphObjList.Add(SpliceZones(1).EndPoints(1).ZedGraphObject)
        ' The new curves are green, so the cursor colour set in the constructor no longer applies
        ' to them.
        SpliceZones(0).MyCurve = MyGraph.GraphPane.AddCurve(SpliceZones(0).MyCurve.Label.Text, SpliceZones(0).MyCurve.Points, Drawing.Color.FromArgb(0, 200, 0), ZedGraph.SymbolType.Default)
        SpliceZones(1).MyCurve = MyGraph.GraphPane.AddCurve(SpliceZones(1).MyCurve.Label.Text, SpliceZones(1).MyCurve.Points, Drawing.Color.FromArgb(0, 200, 0), ZedGraph.SymbolType.Default)
        ' AddCurve returns a LineItem, so the cast gives access to the line width.
        DirectCast(SpliceZones(0).MyCurve, ZedGraph.LineItem).Line.Width = 4
        DirectCast(SpliceZones(1).MyCurve, ZedGraph.LineItem).Line.Width = 4
    End Sub

    Public Sub Refresh(ByRef Graph As Class_OTDR_Graph)
        ' With no traces loaded, it hides the marker and returns, leaving Loss and Distance at
        ' their last values.
        If Graph.LoadedTraces.Count = 0 Then
            Line.IsVisible = False
            Label.IsVisible = False
            Exit Sub
        End If
        'Set line location
        Dim x As Double
        x = Graph.PrimaryTrace.ZedGraph.CurveItem.Points(Index).X
        Line.Location.TopLeft = New PointF(x, Graph.GraphControl.GraphPane.YAxis.Scale.Min)
        ' The line spans the whole current Y scale, so it reaches from the bottom to the top of
        ' the plot at x.
        Line.Location.Height = Graph.GraphControl.GraphPane.YAxis.Scale.Max - Graph.GraphControl.GraphPane.YAxis.Scale.Min

        'set cursor visibility based on X axis scale
        If x < Graph.GraphControl.GraphPane.XAxis.Scale.Min Or x > Graph.GraphControl.GraphPane.XAxis.Scale.Max Then
            Line.IsVisible = False
            HideSpliceZones()
        Else
            Line.IsVisible = True
            ShowSpliceZones()
        End If

        SpliceZones(0).Refresh(Graph)
        SpliceZones(1).Refresh(Graph)

        ' In Splice mode, each endpoint is a primary trace point at Index plus its offset. At
        ' Index 10, the left offset -32 gives -22, so the point is clamped to point 0. Right
        ' endpoints past the end are clamped to the last point.
        If My.Settings.LossMode = "Splice" Then
            'Left zone
            Dim tmp(4) As ZedGraph.PointPair
            If Index + SpliceZones(0).EndPoints(0).CursorOffset < 0 Then
                tmp(0) = frmMain.OTDR.Graph.PrimaryTraceCurve(0)
            Else
                tmp(0) = frmMain.OTDR.Graph.PrimaryTraceCurve(Index + SpliceZones(0).EndPoints(0).CursorOffset)
            End If
            If Index + SpliceZones(0).EndPoints(1).CursorOffset < 0 Then
                tmp(1) = frmMain.OTDR.Graph.PrimaryTraceCurve(0)
            Else
                tmp(1) = frmMain.OTDR.Graph.PrimaryTraceCurve(Index + SpliceZones(0).EndPoints(1).CursorOffset)
            End If

            If Index + SpliceZones(1).EndPoints(0).CursorOffset >= frmMain.OTDR.Graph.PrimaryTraceCurve.NPts Then
                tmp(2) = frmMain.OTDR.Graph.PrimaryTraceCurve(frmMain.OTDR.Graph.PrimaryTraceCurve.NPts - 1)
            Else
                tmp(2) = frmMain.OTDR.Graph.PrimaryTraceCurve(Index + SpliceZones(1).EndPoints(0).CursorOffset)
            End If
            If Index + SpliceZones(1).EndPoints(1).CursorOffset >= frmMain.OTDR.Graph.PrimaryTraceCurve.NPts Then
                tmp(3) = frmMain.OTDR.Graph.PrimaryTraceCurve(frmMain.OTDR.Graph.PrimaryTraceCurve.NPts - 1)
            Else
                tmp(3) = frmMain.OTDR.Graph.PrimaryTraceCurve(Index + SpliceZones(1).EndPoints(1).CursorOffset)
            End If

            SpliceZones(0).EndPoints(0).Refresh(tmp(0))
            SpliceZones(0).EndPoints(1).Refresh(tmp(1))
            SpliceZones(1).EndPoints(0).Refresh(tmp(2))
            SpliceZones(1).EndPoints(1).Refresh(tmp(3))

            ' Zones appear only when the cursor is active and its line lies within the X range.
            If _Active AndAlso Line.IsVisible Then ShowSpliceZones() Else HideSpliceZones()
        ElseIf My.Settings.LossMode = "LSA" Then
            ' In LSA mode, endpoints come from the zone curves' own points. With the default
            ' offsets, the left zone ends at its last point and the right zone begins at point 32
            ' of its curve.
            SpliceZones(0).EndPoints(0).Refresh(SpliceZones(0).MyCurve(0))
            SpliceZones(0).EndPoints(1).Refresh(SpliceZones(0).MyCurve(SpliceZones(0).MyCurve.NPts - 1 + SpliceZones(0).EndPoints(1).CursorOffset))
            SpliceZones(1).EndPoints(0).Refresh(SpliceZones(1).MyCurve(SpliceZones(1).EndPoints(0).CursorOffset))
            SpliceZones(1).EndPoints(1).Refresh(SpliceZones(1).MyCurve(SpliceZones(1).MyCurve.NPts - 1))

            If _Active AndAlso Line.IsVisible Then ShowSpliceZones() Else HideSpliceZones()
        Else
            HideSpliceZones()
        End If

        ' A hovered cursor is drawn one unit thicker, 3 instead of 2.
        If MouseCursorHover Then
            Line.Line.Width = 3
        Else
            Line.Line.Width = 2
        End If

        RefreshLossMeasurement()
    End Sub

    Public Sub RefreshLossMeasurement()

        If My.Settings.LossMode = "LSA" Then
            ' If either zone curve is empty, it returns before Loss or the strings are updated.
            If SpliceZones(0).MyCurve.NPts = 0 Then Exit Sub
            If SpliceZones(1).MyCurve.NPts = 0 Then Exit Sub

            Dim y1, y2 As Double

            y1 = SpliceZones(0).MyCurve.Points(SpliceZones(0).MyCurve.NPts - 1).Y
            y2 = SpliceZones(1).MyCurve.Points(0).Y
            ' Loss is the step from the end of the left zone curve to the start of the right zone
            ' curve.
            Loss = y1 - y2
        Else
            Dim LeftAverage, RightAverage As Double
            LeftAverage = 0
            RightAverage = 0

            Dim m As Double
            m = frmMain.GetTraceResolutionInMetersPerPoint(frmMain.OTDR.Graph.PrimaryTrace)

            Dim tmp(4) As Object
            tmp(0) = SpliceZones(0).EndPoints(0).CursorOffset
            tmp(1) = SpliceZones(0).EndPoints(1).CursorOffset
            tmp(2) = SpliceZones(1).EndPoints(0).CursorOffset
            tmp(3) = SpliceZones(1).EndPoints(1).CursorOffset

            Dim zoneA_order As Integer = Math.Abs(tmp(0) - tmp(1))
            Dim zoneB_order As Integer = tmp(3) - tmp(2)

            Dim interpolated_index As Single = (Math.Abs(tmp(0)) + zoneA_order * 0.5) + (tmp(2) + zoneB_order * 0.5)
            interpolated_index *= m

            'apply slope
            interpolated_index *= frmMain.SpliceSlopeAdjust

            ' The widths are reset here and reused to count the points actually summed, since
            ' points outside the trace are skipped.
            zoneA_order = 0

            'get average of zone A
            For i As Integer = (Index + tmp(0)) To (Index + tmp(1))
                If i < 0 Then Continue For
                If i >= frmMain.OTDR.Graph.PrimaryTraceCurve.NPts Then Continue For
                LeftAverage += frmMain.OTDR.Graph.PrimaryTrace.ZedGraph.PointList(i).Y
                zoneA_order += 1
            Next
            zoneB_order = 0
            For i As Integer = (Index + tmp(2)) To (Index + tmp(3))
                If i < 0 Then Continue For
                If i >= frmMain.OTDR.Graph.PrimaryTraceCurve.NPts Then Continue For
                RightAverage += frmMain.OTDR.Graph.PrimaryTrace.ZedGraph.PointList(i).Y
                zoneB_order += 1
            Next

            LeftAverage /= zoneA_order
            RightAverage /= zoneB_order

            ' The result is positive when the trace level after the cursor is lower than before
            ' it.
            Loss = LeftAverage - RightAverage
        End If


        ' Shown with three decimals and a leading zero, so -0.1234 becomes "-0.123 dB".
        LossString = FormatNumber(Loss, 3, TriState.True, TriState.False, TriState.UseDefault) & " dB"

        ' The distance is the X of the primary trace at Index, shown with four decimals and the
        ' suffix of the current unit of measure.
        Distance = frmMain.OTDR.Graph.PrimaryTraceCurve(Index).X
        DistanceString = FormatNumber(Distance, 4, TriState.True, TriState.False, TriState.UseDefault) & " " & UoM.Get_Printable_Suffix(UoM.GetCurrent())

    End Sub

End Class
