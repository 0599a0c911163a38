' Draws a small overview of the trace showing where the main graph's zoom window and two cursors
' lie. Each map uses its own ZedGraph control with axes, legend and title hidden, and holds a
' bordered box for the visible region plus two cursor lines. Refresh resizes and rescales the
' control relative to the main graph reached through frmMain.OTDR.Graph. It then copies that
' graph's axis range into the box and its cursor positions into the lines, so it relies on the
' main graph already being up to date.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZedGraph

Public Class Class_OTDR_Map
    Public GraphControl As ZedGraphControl
    Public ViewWindow As BoxObj
    ''' <summary>
    ''' Only indexes 0 (A, blue) and 1 (B, red) are created and added to the pane.
    ''' </summary>
    Public Cursors(2) As Class_OTDR_Cursor
    Public Sub New(ByRef zg As ZedGraphControl)
        GraphControl = zg
        New_InitializeCommon()
    End Sub
    Public Sub New_InitializeCommon()

        ' The control starts hidden; nothing in this class makes it visible.
        GraphControl.Visible = False

        '--- set up window
        ViewWindow = New BoxObj(0.0R, 40.0R, 4.14, 40.0R, Color.Black, Color.Empty)

        '--- set up cursors
        Cursors(0) = New Class_OTDR_Cursor(GraphControl, Color.Blue, "A")
        Cursors(1) = New Class_OTDR_Cursor(GraphControl, Color.Red, "B")

        '--- set up box
        ViewWindow.Border.IsVisible = True
        ViewWindow.IsVisible = True

        '--- set border style
        GraphControl.BorderStyle = BorderStyle.FixedSingle

        '--- set up pane
        With GraphControl.GraphPane

            ' no scales please
            .XAxis.IsVisible = False
            .YAxis.IsVisible = False
            .Legend.IsVisible = False
            .Margin.Top = 0
            .Margin.Left = 0
            .Margin.Bottom = 2
            .Margin.Right = 2
            .Border.IsVisible = False
            .Title.IsVisible = False

            .Y2Axis.IsVisible = False
            .X2Axis.IsVisible = False


        End With

        '--- object list
        GraphControl.GraphPane.GraphObjList.Clear()
        GraphControl.GraphPane.GraphObjList.Add(ViewWindow)
        GraphControl.GraphPane.GraphObjList.Add(Cursors(0).Line)
        GraphControl.GraphPane.GraphObjList.Add(Cursors(1).Line)

        Scale()

    End Sub
    Public Sub RemoveCurve(ByRef CurveItem As ZedGraph.CurveItem)
        GraphControl.GraphPane.CurveList.Remove(CurveItem)
    End Sub
    Private Sub Scale()

        ' Exits when frmMain.OTDR is not yet set, such as while the owning object is still being
        ' constructed, so sizing and scaling wait for a later Refresh.
        If frmMain.OTDR Is Nothing Then Exit Sub

        '--- position control
        GraphControl.Width = frmMain.OTDR.Graph.GraphControl.Width * 0.283F
        GraphControl.Height = frmMain.OTDR.Graph.GraphControl.Height * 0.275F
        GraphControl.Location = New Point(frmMain.OTDR.Graph.GraphControl.Width - GraphControl.Width, 0)

        '--- determine X-Axis scale
        If frmMain.OTDR Is Nothing Then
            ' no file loaded: set up generic scale
            GraphControl.GraphPane.XAxis.Scale.Min = 0
            GraphControl.GraphPane.XAxis.Scale.Max = 1
        ElseIf frmMain.OTDR.Graph Is Nothing Then
            ' control not assigned: set up generic scale
            GraphControl.GraphPane.XAxis.Scale.Min = 0
            GraphControl.GraphPane.XAxis.Scale.Max = 1
        ElseIf frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then
            ' no trace assigned: set up generic scale
            GraphControl.GraphPane.XAxis.Scale.Min = 0
            GraphControl.GraphPane.XAxis.Scale.Max = 1
        Else
            Dim MainGraphCurve As ZedGraph.CurveItem
            ' The curve is looked up in this map's own curve list, using the primary trace's file
            ' path as its label; if it is absent, the generic 0 to 1 range is used.
            MainGraphCurve = GraphControl.GraphPane.CurveList.Item(frmMain.OTDR.Graph.PrimaryTrace.FilePath)
            If MainGraphCurve Is Nothing Then
                ' no curve item: set up generic scale
                GraphControl.GraphPane.XAxis.Scale.Min = 0
                GraphControl.GraphPane.XAxis.Scale.Max = 1
            Else
                ' ok, go ahead, all necessary information is available
                GraphControl.GraphPane.XAxis.Scale.Min = MainGraphCurve.Points.Item(0).X
                ' The X range runs from the curve's first point to its last, so the whole trace
                ' fits the map's width.
                GraphControl.GraphPane.XAxis.Scale.Max = MainGraphCurve.Points.Item(MainGraphCurve.Points.Count - 1).X
            End If
        End If

        '--- Y-axis scale
        GraphControl.GraphPane.YAxis.Scale.Min = 0
        GraphControl.GraphPane.YAxis.Scale.Max = 40
        GraphControl.GraphPane.YAxis.Scale.Format = "f0"

        GraphControl.GraphPane.AxisChange()

    End Sub
    Public Sub Refresh()
        Scale()
        ' Scale runs first so the cursor lines read the updated Y range.
        RefreshZoomWindow()
        RefreshCursors()
        GraphControl.Refresh()
    End Sub
    Public Sub RefreshCursors()

        ' safety check whether a trace exists
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then Exit Sub

        '--- update properties
        Cursors(0).Index = frmMain.OTDR.Graph.Cursors(0).Index
        Cursors(1).Index = frmMain.OTDR.Graph.Cursors(1).Index
        Cursors(0).Line.Line.Style = frmMain.OTDR.Graph.Cursors(0).Line.Line.Style
        Cursors(1).Line.Line.Style = frmMain.OTDR.Graph.Cursors(1).Line.Line.Style

        '--- assign cursor coordinates

        ' one point is one meter
        Dim Cursor1X As Double = frmMain.OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points.Item(CInt(Cursors(0).Index)).X
        Dim Cursor2X As Double = frmMain.OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points.Item(CInt(Cursors(1).Index)).X

        ' Each line starts at the Y minimum and is given the full Y range as its height, so it
        ' spans the map vertically.
        Cursors(0).Line.Location.TopLeft = New PointF(CSng(Cursor1X), CSng(GraphControl.GraphPane.YAxis.Scale.Min))
        Cursors(1).Line.Location.TopLeft = New PointF(CSng(Cursor2X), CSng(GraphControl.GraphPane.YAxis.Scale.Min))

        Cursors(0).Line.Location.Height = GraphControl.GraphPane.YAxis.Scale.Max - GraphControl.GraphPane.YAxis.Scale.Min
        Cursors(1).Line.Location.Height = GraphControl.GraphPane.YAxis.Scale.Max - GraphControl.GraphPane.YAxis.Scale.Min

    End Sub
    Private Sub RefreshZoomWindow()

        If frmMain.OTDR Is Nothing Then
            ' nothing to show
        ElseIf frmMain.OTDR.Graph Is Nothing Then
            ' no graph assigned
        Else
            '--- set up "normal" zoom window for assigned graph object
            ViewWindow.Location.X = frmMain.OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min
            ViewWindow.Location.Y = frmMain.OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max
            ViewWindow.Location.Width = frmMain.OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Max - frmMain.OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min
            ViewWindow.Location.Height = frmMain.OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max - frmMain.OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Min
        End If

    End Sub
End Class
