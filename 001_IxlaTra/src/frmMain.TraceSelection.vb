' Keeps the OTDR trace view in step with the selected primary trace. Cursor A (index 0) and cursor
' B (index 1) are held inside the primary curve's points and in order, then drawn as lines and
' labels. Switching the primary trace restores that trace's cursor, splice, zoom and unit state
' and reorders the curves on the graph and map panes. Editing the IOR saves and reloads the
' primary trace, then rebuilds both panes. While the graph control has focus, key messages go to
' the graph instead of the form. All methods share OTDR.Graph (PrimaryTrace, Cursors,
' LoadedTraces), OTDR.Map and the toolbar controls.
Imports System.IO
Imports ionic.zip
Imports MyToolbox_Csharp
Imports ZedGraph

Imports IxlaTra.Units_Of_Measure

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '--------------------MENU-------------------------------------------DONE

    Public Sub ScaleCursors()
        ' Both guards let callers run this before the OTDR object or its graph exists.
        If OTDR Is Nothing Then Exit Sub
        If OTDR.Graph Is Nothing Then Exit Sub

        ' With no traces loaded, both cursor lines and labels are hidden, but the cursor indexes
        ' are kept as they are.
        If OTDR.Graph.LoadedTraces.Count = 0 Then
            'Le graph n'a aucune data
            OTDR.Graph.Cursors(0).Line.IsVisible = False  'Cache les curseurs
            OTDR.Graph.Cursors(1).Line.IsVisible = False
            OTDR.Graph.Cursors(0).Label.IsVisible = False
            OTDR.Graph.Cursors(1).Label.IsVisible = False
        Else
            'Déterminer quel est le curseur Actif / Inactif
            If OTDR.Graph.Cursors(0).Active Then  'Le Left est le curseur Actif
                'Donc, La posizione du curseur Actif prime. On regarde si elle est inférieur à la position du
                'curseur inactif. Si OUI => On déplace aussi le curseur Inactif.
                If OTDR.Graph.Cursors(0).Index >= OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.NPts Then OTDR.Graph.Cursors(0).Index = OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.NPts - 1
                ' The active cursor A is first clamped to the last point (NPts - 1), then B is
                ' pushed right so that A <= B. For example, with NPts 1000, A at 1200 and B at
                ' 500, both end up at 999.
                If OTDR.Graph.Cursors(0).Index > OTDR.Graph.Cursors(1).Index Then OTDR.Graph.Cursors(1).Index = OTDR.Graph.Cursors(0).Index
            Else
                ' This mirrors the branch above for an active B: B is clamped to the last point,
                ' then A is pulled back so that A <= B still holds.
                If OTDR.Graph.Cursors(1).Index >= OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.NPts Then OTDR.Graph.Cursors(1).Index = OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.NPts - 1
                If OTDR.Graph.Cursors(1).Index < OTDR.Graph.Cursors(0).Index Then OTDR.Graph.Cursors(0).Index = OTDR.Graph.Cursors(1).Index
            End If


            '1) METTRE LES CURSEURS À LA BONNE PLACE DU GRAPH
            Dim CursorALocationX As Double = OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points(OTDR.Graph.Cursors(0).Index).X
            ' The cursors store point indexes, so their X positions come from the primary curve.
            ' Each line then spans the whole visible Y range, from Scale.Min up by Max - Min.
            Dim CursorBLocationX As Double = OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points(OTDR.Graph.Cursors(1).Index).X
            OTDR.Graph.Cursors(0).Line.Location.TopLeft = New PointF(CursorALocationX, OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Min)
            OTDR.Graph.Cursors(1).Line.Location.TopLeft = New PointF(CursorBLocationX, OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Min)
            OTDR.Graph.Cursors(0).Line.Location.Height = OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max - OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Min
            OTDR.Graph.Cursors(1).Line.Location.Height = OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max - OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Min

            '2) SI LES CURSEURS ONT UBE POSITION SUPÉRIEUR AU GRAPH, ON FAIT DISPARAITRE LES CURSEUR ET LEUR LABEL
            If CursorALocationX < OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min Then
                ' Only A is tested against the left edge and only B against the right edge. An
                ' off-screen cursor loses its line, and its arrow label is pinned to that edge at
                ' the top of the Y axis.
                OTDR.Graph.Cursors(0).Line.IsVisible = False
                OTDR.Graph.Cursors(0).Label.Text = "< A"
                OTDR.Graph.Cursors(0).Label.Location.TopLeft = New PointF(OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min, OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max)
            Else
                OTDR.Graph.Cursors(0).Line.IsVisible = True
                OTDR.Graph.Cursors(0).Label.Text = "A"
                ' The label is shifted left by 0.01 * ZoomFactor / Zoom axis units. For example,
                ' with ZoomFactor 10 and Zoom 4 the label starts 0.025 units left of the line.
                OTDR.Graph.Cursors(0).Label.Location.TopLeft = New PointF(CursorALocationX - 0.01 * OTDR.Graph.ZoomFactor / OTDR.Graph.Zoom, OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max)
            End If
            ' This mirrors the A case for B, using the right edge. The arrow label is shifted by
            ' the same zoom-based offset so that it stays inside the pane.
            If CursorBLocationX > OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Max Then
                OTDR.Graph.Cursors(1).Line.IsVisible = False
                OTDR.Graph.Cursors(1).Label.Text = "B >"
                OTDR.Graph.Cursors(1).Label.Location.TopLeft = New PointF(OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Max - 0.01 * OTDR.Graph.ZoomFactor / OTDR.Graph.Zoom, OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max)
            Else
                OTDR.Graph.Cursors(1).Line.IsVisible = True
                OTDR.Graph.Cursors(1).Label.Text = "B"
                OTDR.Graph.Cursors(1).Label.Location.TopLeft = New PointF(CursorBLocationX - 0.01 * OTDR.Graph.ZoomFactor / OTDR.Graph.Zoom, OTDR.Graph.GraphControl.GraphPane.YAxis.Scale.Max)
            End If

            ' Only the map is refreshed here. The graph itself is not refreshed in this method.
            OTDR.Map.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' x is in graph X units; y is not used. The cursor currently flagged as hovered is compared
    ''' with the cursor that lies under the mouse, and flags change only when they differ. This
    ''' keeps graph refreshes to actual hover changes.
    ''' </summary>
    Public Sub TestIfCursorOverCursor(x As Double, y As Double)
        Dim CursorHandlingValue As Integer
        If OTDR.Graph.Cursors(0).MouseCursorHover Then
            CursorHandlingValue = 0
        ElseIf OTDR.Graph.Cursors(1).MouseCursorHover Then
            CursorHandlingValue = 1
        Else
            CursorHandlingValue = -1
        End If

        ' These positions come from the last ScaleCursors call, so hover detection follows the
        ' lines as drawn, not the cursor indexes.
        Dim Cur0Pos As Double = OTDR.Graph.Cursors(0).Line.Location.X
        Dim Cur1Pos As Double = OTDR.Graph.Cursors(1).Line.Location.X
        ' The tolerance is 2% of the visible X span. On a 0 to 10 km axis it is 0.2 km, so with A
        ' at 3.0 a mouse at 3.15 gives CurX 0.
        Dim Dist8px As Double = (OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Max - OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min) * 0.02
        Dim CurX As Integer
        CurX = -1
        If x > Cur0Pos - Dist8px And x < Cur0Pos + Dist8px Then CurX = 0
        ' B is tested after A, so when the two cursors overlap, B wins.
        If x > Cur1Pos - Dist8px And x < Cur1Pos + Dist8px Then CurX = 1

        If Not CursorHandlingValue = CurX Then
            If CurX = -1 Then
                OTDR.Graph.Cursors(0).MouseCursorHover = False
                OTDR.Graph.Cursors(1).MouseCursorHover = False
            ElseIf CurX = 0 Then
                OTDR.Graph.Cursors(0).MouseCursorHover = True
                OTDR.Graph.Cursors(1).MouseCursorHover = False
            ElseIf CurX = 1 Then
                OTDR.Graph.Cursors(0).MouseCursorHover = False
                OTDR.Graph.Cursors(1).MouseCursorHover = True
            End If
            OTDR.Graph.Refresh()
        End If
    End Sub

    Public Sub ClearTraces()

        ' Each trace is unloaded from the graph and its data cleared. The collection itself is
        ' emptied only after the loop, because changing it during For Each would throw.
        For Each Item As OTDR_Trace_Class In OTDR.Graph.LoadedTraces
            UnloadTraceFromGraph(Item)
            Item.Clear()
        Next
        OTDR.Graph.LoadedTraces.Clear()
        ClearEventList()
        ' Cursors, zoom and scrollbars go back to their starting values, so the next trace starts
        ' from a clean view.
        OTDR.Graph.Cursors(0).Index = 0
        OTDR.Graph.Cursors(1).Index = 0
        OTDR.Graph.Zoom = 1
        OTDR.Graph.ZoomY = 1
        VScrollBar1.Value = VScrollBar1.Minimum
        HScrollBar1.Value = HScrollBar1.Minimum
        OTDR.Graph.Refresh()
        OTDR.Map.Refresh()
        Tab_Identification.Refresh()

        ' ChangePrimaryTrace marks the primary file in red, so every entry is reset to black here.
        For Each Item As ListViewItem In ListView_FileList.Items
            Item.ForeColor = Color.Black
        Next
    End Sub

    Public Sub ChangePrimaryTrace(NewPrimaryTrace As OTDR_Trace_Class)

        ' A trace without a FilePath is rejected because its curves are found by matching labels
        ' to FilePath further down.
        If NewPrimaryTrace Is Nothing Then Exit Sub
        If NewPrimaryTrace.FilePath Is Nothing Then Exit Sub

        OTDR.Graph.PrimaryTrace = NewPrimaryTrace
        OTDR.Graph.SecondaryTrace = Nothing
        ' Any ActiveCursor value other than 0 makes B the active cursor.
        If NewPrimaryTrace.ActiveCursor = 0 Then
            OTDR.Graph.Cursors(0).Active = True
            OTDR.Graph.Cursors(1).Active = False
        Else
            OTDR.Graph.Cursors(0).Active = False
            OTDR.Graph.Cursors(1).Active = True
        End If
        OTDR.Graph.Cursors(0).Index = NewPrimaryTrace.CursorAIndex
        OTDR.Graph.Cursors(1).Index = NewPrimaryTrace.CursorBIndex
        ' The trace's eight splice offsets map in order. Offsets 0 to 3 go to cursor A (zone 0
        ' endpoints 0 and 1, then zone 1 endpoints 0 and 1), and offsets 4 to 7 go to cursor B in
        ' the same layout.
        OTDR.Graph.Cursors(0).SpliceZones(0).EndPoints(0).CursorOffset = NewPrimaryTrace.SpliceOffset(0)
        OTDR.Graph.Cursors(0).SpliceZones(0).EndPoints(1).CursorOffset = NewPrimaryTrace.SpliceOffset(1)
        OTDR.Graph.Cursors(0).SpliceZones(1).EndPoints(0).CursorOffset = NewPrimaryTrace.SpliceOffset(2)
        OTDR.Graph.Cursors(0).SpliceZones(1).EndPoints(1).CursorOffset = NewPrimaryTrace.SpliceOffset(3)
        OTDR.Graph.Cursors(1).SpliceZones(0).EndPoints(0).CursorOffset = NewPrimaryTrace.SpliceOffset(4)
        OTDR.Graph.Cursors(1).SpliceZones(0).EndPoints(1).CursorOffset = NewPrimaryTrace.SpliceOffset(5)
        OTDR.Graph.Cursors(1).SpliceZones(1).EndPoints(0).CursorOffset = NewPrimaryTrace.SpliceOffset(6)
        OTDR.Graph.Cursors(1).SpliceZones(1).EndPoints(1).CursorOffset = NewPrimaryTrace.SpliceOffset(7)
        OTDR.Graph.Zoom = NewPrimaryTrace.Zoom
        OTDR.Graph.ZoomY = NewPrimaryTrace.ZoomY
        TSB_IOR_Box.Text = OTDR.Graph.PrimaryTrace.IOR


        'Changer l'ordre des Curve Items (Pour bons fichiers affiché par dessus l'autre) 
        Dim SaveList As New CurveList
        ' The curves are copied out, the pane is cleared, and the curve whose label equals the
        ' primary FilePath is re-added first, followed by the rest in their old order. Exit For
        ' after Remove is required, because enumeration cannot continue over a list that has just
        ' changed.
        For Each CurveItem As CurveItem In OTDR.Graph.GraphControl.GraphPane.CurveList
            SaveList.Add(CurveItem)
        Next
        OTDR.Graph.GraphControl.GraphPane.CurveList.Clear()
        For Each CurveItem As CurveItem In SaveList
            If CurveItem.Label.Text = OTDR.Graph.PrimaryTrace.FilePath Then
                OTDR.Graph.GraphControl.GraphPane.CurveList.Add(CurveItem)
                SaveList.Remove(CurveItem)
                Exit For
            End If
        Next
        For Each CurveItem As CurveItem In SaveList
            OTDR.Graph.GraphControl.GraphPane.CurveList.Add(CurveItem)
        Next
        ' SaveList is emptied here so it can be reused for the same reordering on the map pane.
        SaveList.Clear()

        For Each CurveItem As CurveItem In OTDR.Map.GraphControl.GraphPane.CurveList
            SaveList.Add(CurveItem)
        Next
        OTDR_Map.GraphPane.CurveList.Clear()
        For Each CurveItem As CurveItem In SaveList
            If CurveItem.Label.Text = OTDR.Graph.PrimaryTrace.FilePath Then
                OTDR.Map.GraphControl.GraphPane.CurveList.Add(CurveItem)
                SaveList.Remove(CurveItem)
                Exit For
            End If
        Next
        For Each CurveItem As CurveItem In SaveList
            OTDR_Map.GraphPane.CurveList.Add(CurveItem)
        Next


        OTDR.Graph.GraphControl.GraphPane.XAxis.Title.Text = Path.GetFileName(OTDR.Graph.PrimaryTrace.FilePath)
        ' The key is the wavelength in picometers, so 1550000 means 1550 nm and gives 0.0002. Any
        ' wavelength not listed leaves SpliceSlopeAdjust at its previous value.
        Select Case NewPrimaryTrace.WavelengthInPicometers
            Case 850000
                SpliceSlopeAdjust = 0.003
            Case 1300000
                SpliceSlopeAdjust = 0.0007
            Case 1310000
                SpliceSlopeAdjust = 0.00034
            Case 1490000
                SpliceSlopeAdjust = 0.00022
            Case 1550000
                SpliceSlopeAdjust = 0.0002
            Case 1625000
                SpliceSlopeAdjust = 0.00022
            Case 1471000
                SpliceSlopeAdjust = 0.00023
            Case 1491000
                SpliceSlopeAdjust = 0.00022
            Case 1511000
                SpliceSlopeAdjust = 0.00021
            Case 1531000
                SpliceSlopeAdjust = 0.0002
            Case 1551000
                SpliceSlopeAdjust = 0.0002
            Case 1571000
                SpliceSlopeAdjust = 0.0002
            Case 1591000
                SpliceSlopeAdjust = 0.00021
            Case 1611000
                SpliceSlopeAdjust = 0.00021
        End Select
        If Path.GetExtension(OTDR.Graph.PrimaryTrace.FilePath).ToUpper = ".SOR" Then
            Dim TEMP = New OTDR_Trace_Class
            TEMP.FilePath = NewPrimaryTrace.FilePath
        End If

        ' Items are matched by Name against the file path. Items that are already red are not
        ' reset here; ClearTraces does that.
        For Each Item As ListViewItem In ListView_FileList.Items
            If Item.Name = NewPrimaryTrace.FilePath Then
                Item.ForeColor = Color.Red
            End If
        Next

        ' All unit buttons are cleared first and then one is checked. "MT" is treated as
        ' kilometers. An unrecognised unit leaves My.Settings.Units unchanged and no button
        ' checked.
        TSB_Unit_Km.Checked = False
        TSB_Unit_Kf.Checked = False
        TSB_Unit_Mi.Checked = False
        If NewPrimaryTrace.DistanceUnit.ToUpper = "KM" Or NewPrimaryTrace.DistanceUnit.ToUpper = "MT" Then
            My.Settings.Units = UoM.Unit.KILOMETERS
            TSB_Unit_Km.Checked = True
        ElseIf NewPrimaryTrace.DistanceUnit.ToUpper = "KF" Then
            My.Settings.Units = UoM.Unit.KILOFEET
            TSB_Unit_Kf.Checked = True
        ElseIf NewPrimaryTrace.DistanceUnit.ToUpper = "FT" Then
            My.Settings.Units = UoM.Unit.FEET
            TSB_Unit_Kf.Checked = True
        ElseIf NewPrimaryTrace.DistanceUnit.ToUpper = "MI" Then
            My.Settings.Units = UoM.Unit.MILES
            TSB_Unit_Mi.Checked = True
        End If

        ' The scrollbar has one step per data point. The X axis starts at -UserOffset, so an
        ' offset of 0.5 makes it start at -0.5. The map pane is given the same minimum.
        HScrollBar1.Maximum = NewPrimaryTrace.ZedGraph.PointList.Count
        OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min = 0 - NewPrimaryTrace.UserOffset
        OTDR_Map.GraphPane.XAxis.Scale.Min = OTDR.Graph.GraphControl.GraphPane.XAxis.Scale.Min
        OTDR.Graph.Refresh()
        OTDR.Map.Refresh()
        ' The scope image, schematic, identification tab and event table are refreshed because
        ' they all read from the new primary trace.
        UpdateScopeImage()
        OTDR.SchematicTab.Refresh()
        Tab_Identification.Refresh()
        OTDR.EventTable.Refresh()
    End Sub

    Public Sub LoadMacroLinkedFile(LoadTrace As OTDR_Trace_Class)
        ' Each trace is added under its file path as the key.
        OTDR.Graph.LoadedTraces.Add(LoadTrace, LoadTrace.FilePath)
    End Sub

#Region "------TOOLBAR------"
    ''' <summary>
    ''' The IOR dropdown is enabled only while at least one trace is loaded. The Click handler below
    ''' applies the same rule.
    ''' </summary>
    Private Sub TSB_IOR_MouseEnter(sender As Object, e As EventArgs) Handles TSB_IOR.MouseEnter
        If OTDR.Graph.LoadedTraces.Count = 0 Then
            TSB_IOR.DropDown.Enabled = False
            Exit Sub
        Else
            TSB_IOR.DropDown.Enabled = True
        End If
    End Sub
    Private Sub TSB_IOR_Click(sender As Object, e As EventArgs) Handles TSB_IOR.Click
        If OTDR.Graph.LoadedTraces.Count = 0 Then
            TSB_IOR.DropDown.Enabled = False
            Exit Sub
        Else
            TSB_IOR.DropDown.Enabled = True
        End If
    End Sub

    Private Sub IORbox_KeyDown(sender As Object, e As KeyEventArgs) Handles TSB_IOR_Box.KeyDown
        ' Pressing Enter commits the IOR entry at once, without waiting for the dropdown to close.
        If e.KeyCode = Keys.Enter Then ChangeIOR()
    End Sub

    Private Sub IORbox_LostFocus(sender As Object, e As EventArgs) Handles TSB_IOR.DropDownClosed
        ' A disabled dropdown means no trace is loaded, so there is nothing to commit. Any
        ' exception in the comparison or in ChangeIOR restores the box to the trace's IOR.
        If Not TSB_IOR.DropDown.Enabled Then Exit Sub
        Try
            If Not TSB_IOR_Box.Text = OTDR.Graph.PrimaryTrace.IOR Then ChangeIOR()
        Catch ex As Exception
            TSB_IOR_Box.Text = OTDR.Graph.PrimaryTrace.IOR
        End Try
    End Sub

    ''' <summary>
    ''' The text is formatted to three decimals, so "1.4682" becomes "1.468", and non-numeric text
    ''' jumps to WrongString. Valid values are saved, and the trace is reloaded and re-evaluated.
    ''' </summary>
    Private Sub ChangeIOR()
        If OTDR.Graph.LoadedTraces.Count = 0 Then
            TSB_IOR_Box.Text = Nothing
            Exit Sub
        End If
        Try
            TSB_IOR_Box.Text = FormatNumber(TSB_IOR_Box.Text, 3)
        Catch ex As Exception
            GoTo WrongString
        End Try

        ' The range is inclusive, so 1 and 2 are accepted. Values outside it fall through to
        ' WrongString.
        If CDbl(TSB_IOR_Box.Text) >= 1 And CDbl(TSB_IOR_Box.Text) <= 2 Then
            OTDR.Graph.PrimaryTrace.IOR = TSB_IOR_Box.Text
            ' The trace is saved and then loaded again, so that its points and events are rebuilt
            ' with the new IOR before pass/fail and the tabs are updated.
            OTDR.Graph.PrimaryTrace.Save()
            OTDR.Graph.PrimaryTrace.Load()
            Dim Color As Color = Drawing.Color.Red
            OTDR.Graph.PrimaryTrace.DeterminePassFail()

            OTDR.ThresholdTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
            OTDR.SummaryTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)

            ' Both panes are cleared and only the primary curve is added back, in red, so other
            ' loaded traces' curves no longer appear on either pane. The CurveItem references are
            ' then looked up again by label, and the cursors are added back.
            OTDR.Graph.GraphControl.GraphPane.CurveList.Clear()
            OTDR.Map.GraphControl.GraphPane.CurveList.Clear()
            OTDR.Graph.GraphControl.GraphPane.AddCurve(OTDR.Graph.PrimaryTrace.FilePath, OTDR.Graph.PrimaryTrace.ZedGraph.PointList, Color, SymbolType.Default)
            OTDR.Map.GraphControl.GraphPane.AddCurve(OTDR.Graph.PrimaryTrace.FilePath, OTDR.Graph.PrimaryTrace.ZedGraph.PointList, Color, SymbolType.Default)
            OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem = OTDR.Graph.GraphControl.GraphPane.CurveList(OTDR.Graph.PrimaryTrace.FilePath)
            OTDR.Graph.PrimaryTrace.Map.CurveItem = OTDR.Map.GraphControl.GraphPane.CurveList(OTDR.Graph.PrimaryTrace.FilePath)
            OTDR.Graph.Cursors(0).AddToGraph()
            OTDR.Graph.Cursors(1).AddToGraph()
            OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
            OTDR.Graph.Refresh()
            OTDR.Map.Refresh()

            OTDR.EventTable.Refresh()
            OTDR.SchematicTab.CreateFromTrace(OTDR.Graph.PrimaryTrace, 20, 20)
            Tab_Schematic.Refresh()

            GoTo WellDone
        End If
' This branch restores the box to the trace's current IOR and reports the allowed range. The
' WellDone branch only closes the dropdown.
WrongString:
        TSB_IOR_Box.Text = OTDR.Graph.PrimaryTrace.IOR
        MessageBox.Show(My.Resources.str_IOR_must_be_between_1_and_2)
        Exit Sub
WellDone:
        TSB_IOR.DropDown.Close()
    End Sub

    ''' <summary>
    ''' Returns kilometres per data point for a range string and a resolution. "High" is matched
    ''' exactly and case-sensitively. An unlisted range returns 0. For example, "64km" with any
    ''' other resolution gives 0.012 km, which is 12 m per point.
    ''' </summary>
    Public Function MyGetKmPerPointOVXA(Range As String, Resolution As String) As Double
        MyGetKmPerPointOVXA = 0
        Try
            Select Case Range
                Case "1", "1km", "250m", "500m", "250km"
                    MyGetKmPerPointOVXA = 0.000125
                Case "4", "4km"
                    If Resolution = "High" Then
                        MyGetKmPerPointOVXA = 0.000125
                    Else
                        MyGetKmPerPointOVXA = 0.0005
                    End If
                Case "16", "16km"
                    If Resolution = "High" Then
                        MyGetKmPerPointOVXA = 0.000125
                    Else
                        MyGetKmPerPointOVXA = 0.001
                    End If
                Case "64", "64km"
                    If Resolution = "High" Then
                        MyGetKmPerPointOVXA = 0.004
                    Else
                        MyGetKmPerPointOVXA = 0.012
                    End If
                Case "256", "256km"
                    If Resolution = "High" Then
                        MyGetKmPerPointOVXA = 0.008
                    Else
                        MyGetKmPerPointOVXA = 0.032
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show("test", "test", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
#End Region

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean


        ' &H100 to &H103 are the Win32 WM_KEYDOWN, WM_KEYUP, WM_CHAR and WM_DEADCHAR messages.
        ' While the graph has focus, they are forwarded to its KeyDown handler. Returning True
        ' stops the form from also acting on keys such as the arrows.
        If msg.Msg = &H100 Or msg.Msg = &H101 Or msg.Msg = &H102 Or msg.Msg = &H103 Then
            If OTDR.Graph.GraphControl.Focused Then
                OTDR.Graph.OTDR_Graph_KeyDown(New KeyEventArgs(keyData))
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Public Sub ClearEventList()
        ' The early exit also skips clearing LinkList whenever the event list is already empty.
        If ListView_EventList.Items.Count = 0 Then Exit Sub
        ListView_EventList.Items.Clear()
        LinkList.Items.Clear()

    End Sub

End Class
