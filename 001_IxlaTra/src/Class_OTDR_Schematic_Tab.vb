' Builds and paints a schematic of an OTDR trace, drawing one box per event from left to right in
' wrapping rows. CreateFromTrace clears the item list and sorts each event into a span,
' end-of-fiber, reflective, splice or gain item. It then gives that item a 50 by 50 rectangle and
' lets it copy its values and work out its label rectangles. Building stops after the first
' end-of-fiber event. Paint rebuilds the layout whenever the visible size changes, then asks each
' item to draw itself in list order. Displayed distances are measured from the primary trace's
' launch location and shown in the current unit.
Imports System.Drawing.Drawing2D
Public Class Class_OTDR_Schematic_Tab

    ''' <summary>
    ''' Holds the SchematicItem objects in layout order; Paint walks this collection in the same
    ''' order, so later boxes draw over earlier ones where they overlap.
    ''' </summary>
    Public items As New Collection
    ''' <summary>
    ''' Starts at 100000 so the first Paint almost certainly sees a different visible size and
    ''' builds the layout; the width is also the wrap limit used by CreateFromTrace.
    ''' </summary>
    Public drawAreaWidth As Integer = 100000
    Public drawAreaHeight As Integer = 100000
    ''' <summary>
    ''' Base item: rect is the box assigned by CreateFromTrace and must be set before
    ''' CreateFromEvent, because subclasses derive their label rectangles from it; the base Draw and
    ''' CreateFromEvent do nothing, and font stays Nothing unless a subclass constructor sets it.
    ''' </summary>
    Public Class SchematicItem
        Public rect As Rectangle
        Public font As Font

        Public _event As OTDR_Event_Class

        Public Overridable Sub Draw(ByRef g As Graphics)

        End Sub
        Public Overridable Sub CreateFromEvent(ByRef e As OTDR_Event_Class)

        End Sub
    End Class
    ''' <summary>
    ''' Span item: a horizontal line across the middle of the box, with the span length just above
    ''' it and the span loss just below it.
    ''' </summary>
    Public Class SchematicItem_Span
        Inherits SchematicItem
        Private SpanLengthInKm As Double
        Private Loss As Double
        Private LengthStringRect As Rectangle
        Private LossStringRect As Rectangle

        Public Sub New()
            font = New System.Drawing.Font("Ariel", 7, FontStyle.Regular)
        End Sub

        Overrides Sub Draw(ByRef g As Graphics)
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            ' Values use three fixed decimals, so a loss of 0.2 is shown as "0.200 dB".
            Dim SpanLossString As String = Loss.ToString("f3") + " dB"
            ' Unlike the other items, the span length is converted directly and is not offset by
            ' the launch location.
            Dim SpanLengthString As String = UoM.Convert_FromKilometers_ToCurrent(SpanLengthInKm).ToString("f3") + " " + UoM.Get_Printable_Suffix(UoM.GetCurrent)
            g.DrawString(SpanLengthString, font, Brushes.Black, LengthStringRect, sf)
            g.DrawString(SpanLossString, font, Brushes.Black, LossStringRect, sf)

            ' The line sits at half height, so a box with top 20 and height 50 gets its line at y
            ' = 45.
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left), Convert.ToInt32(rect.Top + rect.Height / 2), Convert.ToInt32(rect.Right), Convert.ToInt32(rect.Top + rect.Height / 2))
        End Sub

        ''' <summary>
        ''' Loss is taken from the event's two-point value rather than its Loss field; rect must
        ''' already be set, since both label bands are computed from it here rather than in Draw.
        ''' </summary>
        Overrides Sub CreateFromEvent(ByRef e As OTDR_Event_Class)
            _event = e
            SpanLengthInKm = e.DistanceInKilometers
            Loss = e.TwoPoint

            ' The length band is one font height tall and ends 1 px above the middle, and the loss
            ' band starts 1 px below it; with top 20, height 50 and a font height of 11, these are
            ' 34..44 and 46..57.
            LengthStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, CInt(rect.Top + rect.Height / 2 - font.Height - 1), rect.Right, CInt(rect.Top + rect.Height / 2 - 1))
            LossStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, CInt(rect.Top + rect.Height / 2 + 1), rect.Right, CInt(rect.Top + rect.Height / 2 + font.Height + 1))
        End Sub
    End Class
    ''' <summary>
    ''' Splice item: a box colored by overall pass status, with distance at the top, loss at the
    ''' bottom and an icon chosen by splitter count.
    ''' </summary>
    Public Class SchematicItem_Splice
        Inherits SchematicItem
        Private SpliceLoss As Double
        Private DistanceInKilometers As Double
        Private Pass As Boolean
        Private PONSplitterCount As Integer
        Private DistanceStringRect As Rectangle
        Private LossStringRect As Rectangle
        Public Sub New()
            font = New System.Drawing.Font("Ariel", 7, FontStyle.Regular)
        End Sub

        Overrides Sub Draw(ByRef g As Graphics)
            Dim sf As New StringFormat
            ' The distance is measured from the launch point, so an event at 1.25 km with launch
            ' at 0.25 km reads 1.000 in kilometres; this needs a primary trace to exist whenever
            ' Draw runs.
            Dim DistanceString As String = UoM.Convert_FromKilometers_ToCurrent(DistanceInKilometers - frmMain.OTDR.Graph.PrimaryTrace.GetLaunchLocationInKm).ToString("f3") + " " + UoM.Get_Printable_Suffix(UoM.GetCurrent)
            Dim LossString As String = SpliceLoss.ToString("f3") + " dB"

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            ' Light green means pass and light pink means fail; the black outline is drawn
            ' afterwards so it sits on top of the fill.
            If Pass Then
                g.FillRectangle(Brushes.LightGreen, rect)
            Else
                g.FillRectangle(Brushes.LightPink, rect)
            End If
            g.DrawRectangle(Pens.Black, rect)

            g.DrawString(DistanceString, font, Brushes.Black, DistanceStringRect, sf)

            ' Only the loss text turns red on failure; the distance text stays black.
            If Pass Then
                g.DrawString(LossString, font, Brushes.Black, LossStringRect, sf)
            Else
                g.DrawString(LossString, font, Brushes.Red, LossStringRect, sf)
            End If

            ' Each splitter icon has an input stub from 10% to 50% of the width at half height, a
            ' vertical bar at 50% from 35% to 65% height, and branches out to 90% width; for a box
            ' with left 20 and width 50, the stub runs from x = 25 to x = 45.
            If PONSplitterCount = 2 Then
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.1 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height))
            ElseIf PONSplitterCount = 4 Then
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.1 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.45 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.45 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.55 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.55 * rect.Height))
            ElseIf PONSplitterCount > 4 Then
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.1 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.35 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.65 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.425 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.425 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.575 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.575 * rect.Height))

                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.55 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.65 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.7 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.75 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.8 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.85 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))

            Else
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.1 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height), Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height), Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height))
                g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height))
            End If

        End Sub

        ''' <summary>
        ''' Pass falls back to True when pass checking is disabled, so such events show green;
        ''' CreateFromTrace calls DeterminePassStatus before this, so the flags are current.
        ''' </summary>
        Overrides Sub CreateFromEvent(ByRef e As OTDR_Event_Class)
            _event = e
            SpliceLoss = e.Loss
            DistanceInKilometers = e.DistanceInKilometers
            If e.Flags.Pass.Enabled Then
                Pass = e.Flags.Pass.Overall
            Else
                Pass = True
            End If
            PONSplitterCount = e.SplitterCount

            ' Both labels are one font height tall with a 2 px margin inside the box; with top 20,
            ' bottom 70 and a font height of 11, the distance sits at 22..33 and the loss at
            ' 57..68.
            DistanceStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Top + 2, rect.Right, rect.Top + font.Height + 2)
            LossStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Bottom - font.Height - 2, rect.Right, rect.Bottom - 2)
        End Sub
    End Class
    ''' <summary>
    ''' Reflective item: the fill follows overall pass status, while the loss text color follows
    ''' loss pass status on its own, so a box can be pink while its loss text is black.
    ''' </summary>
    Public Class SchematicItem_Reflection
        Inherits SchematicItem
        Private PassReflectance As Boolean
        Private PassLoss As Boolean
        Private PassOverall As Boolean
        Private Loss As Double
        Private Reflectance As Double
        Private DistanceInKilometers As Double
        Private DistanceStringRect As Rectangle
        Private LossStringRect As Rectangle
        Public Sub New()
            font = New System.Drawing.Font("Ariel", 7, FontStyle.Regular)
        End Sub

        Overrides Sub Draw(ByRef g As Graphics)
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            Dim DistanceString As String = UoM.Convert_FromKilometers_ToCurrent(DistanceInKilometers - frmMain.OTDR.Graph.PrimaryTrace.GetLaunchLocationInKm).ToString("f3") + " " + UoM.Get_Printable_Suffix(UoM.GetCurrent)
            Dim LossString As String = Loss.ToString("f3") + " dB"

            If PassOverall Then
                g.FillRectangle(Brushes.LightGreen, rect)
            Else
                g.FillRectangle(Brushes.LightPink, rect)
            End If
            g.DrawRectangle(Pens.Black, rect)

            g.DrawString(DistanceString, font, Brushes.Black, DistanceStringRect, sf)

            If PassLoss Then
                g.DrawString(LossString, font, Brushes.Black, LossStringRect, sf)
            Else
                g.DrawString(LossString, font, Brushes.Red, LossStringRect, sf)
            End If

            ' Draws a raised pulse: a baseline at 60% height that steps up to 40% between 40% and
            ' 60% of the width, then back down.
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.1 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height), Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height))
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height), Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height))
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height), Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height))
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height), Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height))
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height))

        End Sub

        Overrides Sub CreateFromEvent(ByRef e As OTDR_Event_Class)
            _event = e
            Loss = e.Loss
            Reflectance = e.Reflectance
            DistanceInKilometers = e.DistanceInKilometers
            ' With pass checking disabled, all three statuses default to True, so the item draws
            ' green with black text.
            If e.Flags.Pass.Enabled Then
                PassOverall = e.Flags.Pass.Overall
                PassReflectance = e.Flags.Pass.Reflectance
                PassLoss = e.Flags.Pass.Loss
            Else
                PassOverall = True
                PassReflectance = True
                PassLoss = True
            End If

            DistanceStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Top + 2, rect.Right, rect.Top + font.Height + 2)
            LossStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Bottom - font.Height - 2, rect.Right, rect.Bottom - 2)
        End Sub
    End Class
    ''' <summary>
    ''' Gain item: chosen for events that are not span, end-of-fiber or reflective and whose loss is
    ''' zero or negative; it is laid out like a splice, with a rising step instead.
    ''' </summary>
    Public Class SchematicItem_Gain
        Inherits SchematicItem
        Private SpliceLoss As Double
        Private DistanceInKilometers As Double
        Private Pass As Boolean

        Private DistanceStringRect As Rectangle
        Private LossStringRect As Rectangle

        Public Sub New()
            font = New System.Drawing.Font("Ariel", 7, FontStyle.Regular)
        End Sub

        Overrides Sub Draw(ByRef g As Graphics)
            Dim sf As New StringFormat
            Dim DistanceString As String = UoM.Convert_FromKilometers_ToCurrent(DistanceInKilometers - frmMain.OTDR.Graph.PrimaryTrace.GetLaunchLocationInKm).ToString("f3") + " " + UoM.Get_Printable_Suffix(UoM.GetCurrent)
            Dim LossString As String = SpliceLoss.ToString("f3") + " dB"

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            If Pass Then
                g.FillRectangle(Brushes.LightGreen, rect)
            Else
                g.FillRectangle(Brushes.LightPink, rect)
            End If
            g.DrawRectangle(Pens.Black, rect)

            g.DrawString(DistanceString, font, Brushes.Black, DistanceStringRect, sf)

            If Pass Then
                g.DrawString(LossString, font, Brushes.Black, LossStringRect, sf)
            Else
                g.DrawString(LossString, font, Brushes.Red, LossStringRect, sf)
            End If

            ' The diagonal rises from 60% to 40% height, which mirrors the falling step of a
            ' splice.
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.1 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height), Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height))
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.4 * rect.Width), Convert.ToInt32(rect.Top + 0.6 * rect.Height), Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height))
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.6 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height), Convert.ToInt32(rect.Left + 0.9 * rect.Width), Convert.ToInt32(rect.Top + 0.4 * rect.Height))

        End Sub

        Overrides Sub CreateFromEvent(ByRef e As OTDR_Event_Class)
            _event = e
            SpliceLoss = e.Loss
            DistanceInKilometers = e.DistanceInKilometers
            If e.Flags.Pass.Enabled Then
                Pass = e.Flags.Pass.Overall
            Else
                Pass = True
            End If

            DistanceStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Top + 2, rect.Right, rect.Top + font.Height + 2)
            LossStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Bottom - font.Height - 2, rect.Right, rect.Bottom - 2)
        End Sub
    End Class
    ''' <summary>
    ''' Launch item: it draws nothing and keeps no data; CreateFromTrace never creates one.
    ''' </summary>
    Public Class SchematicItem_Launch
        Inherits SchematicItem

        Sub New()
        End Sub

        Overrides Sub Draw(ByRef g As Graphics)

        End Sub

        Overrides Sub CreateFromEvent(ByRef e As OTDR_Event_Class)

        End Sub
    End Class
    ''' <summary>
    ''' End-of-fiber item: Pass is always set to True, so it always draws green and shows only the
    ''' distance.
    ''' </summary>
    Public Class SchematicItem_EndOfFiber
        Inherits SchematicItem
        Private DistanceInKilometers As Double
        Private Pass As Boolean

        Private DistanceStringRect As Rectangle

        Public Sub New()
            font = New System.Drawing.Font("Ariel", 7, FontStyle.Regular)
        End Sub

        Overrides Sub Draw(ByRef g As Graphics)
            Dim sf As New StringFormat
            Dim DistanceString As String = UoM.Convert_FromKilometers_ToCurrent(DistanceInKilometers - frmMain.OTDR.Graph.PrimaryTrace.GetLaunchLocationInKm).ToString("f3") + " " + UoM.Get_Printable_Suffix(UoM.GetCurrent)

            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            If Pass Then
                g.FillRectangle(Brushes.LightGreen, rect)
            Else
                g.FillRectangle(Brushes.LightPink, rect)
            End If
            g.DrawRectangle(Pens.Black, rect)

            g.DrawString(DistanceString, font, Brushes.Black, DistanceStringRect, sf)

            ' A stub ends at a vertical bar from 30% to 70% height, marking the fiber end.
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.1 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.5 * rect.Height))
            g.DrawLine(Pens.Black, Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.3 * rect.Height), Convert.ToInt32(rect.Left + 0.5 * rect.Width), Convert.ToInt32(rect.Top + 0.7 * rect.Height))

        End Sub

        Overrides Sub CreateFromEvent(ByRef e As OTDR_Event_Class)
            _event = e
            DistanceInKilometers = e.DistanceInKilometers
            Pass = True

            DistanceStringRect = System.Drawing.Rectangle.FromLTRB(rect.Left, rect.Top + 2, rect.Right, rect.Top + font.Height + 2)
        End Sub
    End Class

    ''' <summary>
    ''' Compares the stored integer size with the float clip bounds and, on any difference, stores
    ''' the rounded size and rebuilds, so resizing the tab reflows the rows before drawing.
    ''' </summary>
    Public Sub Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        If drawAreaWidth <> e.Graphics.VisibleClipBounds.Width Or drawAreaHeight <> e.Graphics.VisibleClipBounds.Height Then
            drawAreaWidth = CType(e.Graphics.VisibleClipBounds.Width, Integer)
            drawAreaHeight = CType(e.Graphics.VisibleClipBounds.Height, Integer)
            CreateFromTrace(frmMain.OTDR.Graph.PrimaryTrace)
        End If
        For Each a As SchematicItem In items
            a.Draw(e.Graphics)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds unconditionally from the current primary trace and then repaints the tab, for use
    ''' when the trace or its events change without a resize.
    ''' </summary>
    Public Sub Refresh()
        CreateFromTrace(frmMain.OTDR.Graph.PrimaryTrace)
        frmMain.Tab_Schematic.Refresh
    End Sub

    ''' <summary>
    ''' Lays out boxes 50 px wide in steps of 50 px and starts a new row 70 px lower when the next
    ''' box would pass the draw width; with width 300 and left 20, boxes sit at x = 20, 70, 120, 170
    ''' and 220, then wrap back to 20.
    ''' </summary>
    Public Sub CreateFromTrace(ByRef t As OTDR_Trace_Class, Optional ByVal left As Integer = 20, Optional ByVal top As Integer = 20)
        Dim leftStart = left
        Dim topStart = top
        Dim width = 50
        Dim height = 50

        ' The list is cleared before the null check, so a missing trace leaves an empty schematic
        ' rather than the old one.
        items.Clear()
        If t Is Nothing Then Exit Sub
        For Each e As OTDR_Event_Class In t.Events.Collection
            Dim tmp As New SchematicItem

            ' Pass status is worked out before the item is chosen, because the items copy the pass
            ' flags when they are created.
            e.DeterminePassStatus

            ' The order of checks decides the type: span first, then end-of-fiber, then
            ' reflective, so a reflective end event is drawn as end-of-fiber.
            If e.Flags.Span Then
                tmp = New SchematicItem_Span
            ElseIf e.Flags.EOF Then
                tmp = New SchematicItem_EndOfFiber
            ElseIf e.Flags.Reflective Then
                tmp = New SchematicItem_Reflection
            ElseIf e.Loss > 0 Then
                tmp = New SchematicItem_Splice
            Else
                tmp = New SchematicItem_Gain
            End If

            ' The rectangle is assigned before CreateFromEvent, because the items compute their
            ' label rectangles from it.
            tmp.rect = New System.Drawing.Rectangle(leftStart, topStart, width, height)
            tmp.CreateFromEvent(e)
            items.Add(tmp)

            leftStart += width
            ' The wrap test uses a fixed 50 that matches the box width; if the width changes, both
            ' must change together.
            If leftStart + 50 > drawAreaWidth Then
                leftStart = left
                topStart += 70
            End If
            ' Layout stops at the first end-of-fiber event, so any events after it are never
            ' shown.
            If e.Flags.EOF Then Exit For
        Next
    End Sub
End Class
