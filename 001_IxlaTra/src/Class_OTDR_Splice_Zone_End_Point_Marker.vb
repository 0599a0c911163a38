' Draws a small yellow ellipse marking one end of a splice zone and reports whether the mouse is
' over it. CursorOffset gives this end's position as a point offset from the owning zone's cursor
' index, and the splice zone reads it when collecting points. Refresh sizes the ellipse to a fixed
' pixel size converted into graph units and centres it on a given point, doubling it while
' hovered.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZedGraph
Public Class Class_OTDR_Splice_Zone_End_Point_Marker
    Public ZedGraphObject As EllipseObj
    Private MySpliceZone As Class_OTDR_Splice_Zone
    Public CursorOffset As Integer

    Public Sub New(ByRef p As Class_OTDR_Splice_Zone)

        ' save pointer
        MySpliceZone = p

        ZedGraphObject = New EllipseObj(0, 0, 0.1, 0.1, Color.Black, Color.Yellow)

        ' The marker starts hidden in the 2Point and DbPerKm loss modes; SetVisible can change
        ' that later.
        If My.Settings.LossMode = "2Point" Or My.Settings.LossMode = "DbPerKm" Then
            ZedGraphObject.IsVisible = False
        End If

        ZedGraphObject.IsClippedToChartRect = True

    End Sub
    Public Function IsCursorOn() As Boolean

        Dim MouseCursorXAbsolut As Double
        Dim MouseCursorYAbsolut As Double

        With MySpliceZone.MyCursor.MyGraph
            ' The screen mouse position is turned into client pixels and then into axis values, so
            ' it can be compared with the ellipse's location.
            .GraphPane.ReverseTransform(.PointToClient(Cursor.Position), MouseCursorXAbsolut, MouseCursorYAbsolut)
        End With

        With ZedGraphObject.Location
            If MouseCursorXAbsolut > .X AndAlso MouseCursorXAbsolut < .X + .Width Then
                ' Location Y is the ellipse's top, so the hit box runs downward from Y to Y minus
                ' Height.
                If MouseCursorYAbsolut > .Y - .Height AndAlso MouseCursorYAbsolut < .Y Then
                    ' inside ellipse
                    Return True
                End If
            End If
        End With

        Return False

    End Function
    Public Sub SetVisible(ByVal Visible As Boolean)

        ZedGraphObject.IsVisible = False
        If Visible Then
            ZedGraphObject.IsVisible = True
        End If

    End Sub
    Public Sub Refresh(ByVal Location As ZedGraph.PointPair)

        Dim tmp1 As PointF
        Dim tmp2 As PointF
        ' The size of seven pixels in axis units is found by converting the first point of the
        ' pane's first curve to pixels, offsetting a copy by 7 in each direction and converting
        ' both back.
        tmp1 = MySpliceZone.MyCursor.MyGraph.GraphPane.GeneralTransform(CType(MySpliceZone.MyCursor.MyGraph.GraphPane.CurveList.Item(0), CurveItem).Points(0).X, CType(MySpliceZone.MyCursor.MyGraph.GraphPane.CurveList.Item(0), CurveItem).Points(0).Y, ZedGraph.CoordType.AxisXYScale)
        tmp2.X = tmp1.X + 7
        tmp2.Y = tmp1.Y + 7
        MySpliceZone.MyCursor.MyGraph.GraphPane.ReverseTransform(tmp1, tmp1.X, tmp1.Y)
        MySpliceZone.MyCursor.MyGraph.GraphPane.ReverseTransform(tmp2, tmp2.X, tmp2.Y)
        Dim HalfXSizeInGraph As Double = tmp2.X - tmp1.X
        ' Pixel Y grows downward, so the first point's Y minus the second's is positive.
        Dim HalfYSizeInGraph As Double = tmp1.Y - tmp2.Y

        If Me.IsCursorOn = True Then
            HalfXSizeInGraph *= 2
            HalfYSizeInGraph *= 2
        End If

        ' The ellipse is centred on Location: its left edge sits half a width to the left and its
        ' top half a height above.
        ZedGraphObject.Location.X = CType(Location, ZedGraph.PointPair).X - HalfXSizeInGraph / 2.0
        ZedGraphObject.Location.Y = CType(Location, ZedGraph.PointPair).Y + HalfYSizeInGraph / 2.0
        ZedGraphObject.Location.Width = HalfXSizeInGraph
        ZedGraphObject.Location.Height = HalfYSizeInGraph

    End Sub
End Class
