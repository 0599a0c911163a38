' Holds the main form's trace measurement helpers and its OSA-mode menu and toolbar setup. Splice
' loss at an event index comes from one of two paths. LSA mode reads the active cursor's two
' splice-zone curves. Otherwise Y values are averaged over the two zones, and a correction is
' subtracted that is built from the zone offsets, the trace resolution and SpliceSlopeAdjust.
' Resolution is the X of the primary trace's second point, converted to meters. Cursor helpers
' move the graph cursors and keep HScrollBar1 in step. The toolbar click handler identifies
' buttons by position, so it depends on the order OSA_DrawToolBar adds them.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports ZedGraph
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

'--------------------------------------------------------------------------------------------------------

    Sub RefreshEventAnalysis()
        ' Loss values are recomputed first so that the repaint that follows shows current numbers.
        OTDR.EventTable.RefreshAllSpliceLossMeasurements()
        OTDR.Graph.GraphControl.Refresh()
    End Sub
'--------------------------------------------------------------------------------------------------------
    Function _7000A_GetEventPropagationTime(EventIndex As Integer) As Integer
        ' Distance is the index times meters per point, divided by 0.0299792458 and rounded by
        ' Convert.ToInt32 (banker's rounding). For example, index 100 at 0.5 m per point gives 50
        ' m, then 1667.8, returned as 1668.
        Dim epoch As Double
        epoch = GetPrimaryTraceResolutionInMetersPerPoint()
        Dim distance As Double
        distance = EventIndex * epoch
        Dim timeInNano As Double
        timeInNano = distance / 0.0299792458
        Return Convert.ToInt32(timeInNano)
    End Function

    ''' <summary>
    ''' Gives the Y drop per unit X between two primary-trace points. For example, (1.0, 10.0) and
    ''' (3.0, 9.4) give 0.6 / 2 = "0.300dB". An index outside the curve returns "N/A".
    ''' </summary>
    Function dBperKmLoss(FirstIndex As Integer, SecondIndex As Integer) As String
        If FirstIndex < 0 OrElse FirstIndex > OTDR.Graph.PrimaryTraceCurve.Points.Count - 1 Then Return "N/A"
        If SecondIndex < 0 OrElse SecondIndex > OTDR.Graph.PrimaryTraceCurve.Points.Count - 1 Then Return "N/A"
        Dim firstPoint As ZedGraph.PointPair = OTDR.Graph.PrimaryTraceCurve.Points(FirstIndex)
        Dim secondPoint As ZedGraph.PointPair = OTDR.Graph.PrimaryTraceCurve.Points(SecondIndex)
        ' A gap under 0.05 returns "N/A", which avoids dividing by zero or a tiny span. Because
        ' the gap is signed, it also rejects a second point that lies before the first.
        If secondPoint.X - firstPoint.X < 0.05 Then Return "N/A"
        Dim loss As Double = (firstPoint.Y - secondPoint.Y) / (secondPoint.X - firstPoint.X)
        ' Three decimals with a leading zero, a plain minus sign rather than parentheses, and no
        ' digit grouping, so a rise prints as "-0.250dB".
        Return VB.FormatNumber(loss, 3, TriState.True, TriState.False, TriState.False) & "dB"
    End Function
'--------------------------------------------------------------------------------------------------------
    Function GetLSALossAt(Index As Integer) As Double
        Dim OldIndex As Object
        ' Cursor 0 is moved to Index and refreshed so that its splice zones refit there. The old
        ' index is restored after the two levels are read, leaving the user's cursor where it was.
        OldIndex = OTDR.Graph.Cursors(0).Index
        OTDR.Graph.Cursors(0).Index = Index
        OTDR.Graph.Cursors(0).Refresh(OTDR.Graph)
        Dim LSAPower1 As Double
        Dim LSAPower2 As Double
        Dim LSAPowerLoss As Double

        ' The loss is the last Y of zone 0's curve minus the first Y of zone 1's curve, for
        ' example 12.40 - 12.15 = 0.25.
        LSAPower1 = CType(OTDR.Graph.Cursors(0).SpliceZones(0).MyCurve.Points(OTDR.Graph.Cursors(0).SpliceZones(0).MyCurve.NPts - 1), ZedGraph.PointPairBase).Y
        LSAPower2 = CType(OTDR.Graph.Cursors(0).SpliceZones(1).MyCurve.Points(0), ZedGraph.PointPairBase).Y

        ' Assigning the Object back to an Integer property relies on Option Strict Off.
        OTDR.Graph.Cursors(0).Index = OldIndex
        OTDR.Graph.Cursors(0).Refresh(OTDR.Graph)

        LSAPowerLoss = LSAPower1 - LSAPower2

        Return LSAPowerLoss
    End Function
'--------------------------------------------------------------------------------------------------------
    Function GetPrimaryTraceResolutionInMetersPerPoint() As Double
        ' The X of point 1 is taken as the spacing between points, which holds only if the first
        ' point sits at X = 0 and spacing is even. For example, 0.0005 km becomes 0.5 m.
        Return UoM.Convert_FromCurrent_ToKilometers(CType((OTDR.Graph.PrimaryTrace.ZedGraph.PointList.Item(1)), PointPairBase).X) * 1000
    End Function

    Function GetTraceResolutionInMetersPerPoint(ByRef Trace As OTDR_Trace_Class) As Double
        Return UoM.Convert_FromCurrent_ToKilometers(CType((Trace.ZedGraph.PointList.Item(1)), PointPairBase).X) * 1000
    End Function

    ''' <summary>
    ''' Returns the loss in dB with err left empty. Returns 0 with err set to "N/A" when the zones
    ''' would reach outside the trace, or to "err" when the LSA read throws.
    ''' </summary>
    Function CalculateSpliceLoss(Index As Integer, ByRef err As String) As Double
        Dim res As Double
        Dim resolution As Double
        Dim ptsbefore As Single, ptsafter As Int32
        Dim before As Double, after As Double, loss As Double
        err = ""

        ' Both conditions are always evaluated because Or does not short-circuit. The averaging
        ' loops below still skip any index outside the curve.
        If Index - OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset < 0 Or
            Index + OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset > OTDR.Graph.PrimaryTrace.ZedGraph.PointList.Count - 1 Then

            err = "N/A"
            Return 0
        End If

        ' In LSA mode any exception from the cursor fit is caught and reported through err, not
        ' thrown.
        If My.Settings.LossMode = "LSA" Then
            Try
                res = GetLSALossAt(Index)
                Return res
            Catch ex As Exception
                err = "err"
                Return 0
            End Try
        End If

        resolution = GetTraceResolutionInMetersPerPoint(OTDR.Graph.PrimaryTrace)
        ' ptsbefore holds the correction term, not a point count. It is the midpoint offset of
        ' zone 0 plus the midpoint offset of zone 1, kept as a Single. For example, offsets 2..10
        ' and 12..20 give 6 + 16 = 22 points; at 0.5 m per point that is 11, and it is then scaled
        ' by SpliceSlopeAdjust.
        ptsbefore = CSng((OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset - OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset) * 0.5 + OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset + ((OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset - OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset) * 0.5 + OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset))
        ptsbefore *= resolution
        ptsbefore *= Me.SpliceSlopeAdjust


        ' ptsafter serves as the sample counter for both averaging loops and is reset before the
        ' second one.
        ptsafter = 0
        before = 0.0

        ' Sums the Y values inside zone 0 that fall on real points; skipped indices are not
        ' counted, so the average uses only existing samples.
        For i As Integer = Index + OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset To Index + OTDR.Graph.ActiveCursor.SpliceZones(0).EndPoints(1).CursorOffset
            If i < 0 Or i > OTDR.Graph.PrimaryTraceCurve.NPts - 1 Then Continue For
            before += CType(OTDR.Graph.PrimaryTrace.ZedGraph.PointList.Item(i), PointPairBase).Y
            ptsafter += 1
        Next

        ' If no index was in range, both operands are zero and the Double division yields NaN,
        ' which then carries into the result.
        before /= ptsafter

        after = 0.0
        ptsafter = 0
        For i As Integer = Index + OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(0).CursorOffset To Index + OTDR.Graph.ActiveCursor.SpliceZones(1).EndPoints(1).CursorOffset
            If i < 0 Or i > OTDR.Graph.PrimaryTraceCurve.NPts - 1 Then Continue For
            after += CType(OTDR.Graph.PrimaryTrace.ZedGraph.PointList.Item(i), PointPairBase).Y
            ptsafter += 1
        Next

        after /= ptsafter


        ' For example, before 20.30, after 20.05 and a correction of 0.05 give a loss of 0.20.
        loss = before - after - ptsbefore
        Return loss
    End Function
    ''' <summary>
    ''' Any non-empty err, whether "N/A" or "err", becomes "N/A". Otherwise the value is shown to
    ''' three decimals with " dB" appended and default grouping.
    ''' </summary>
    Function CalculateSpliceLoss_String(ByRef Trace As OTDR_Trace_Class, Index As Integer) As String
        Dim err As String = ""
        Dim val As Double
        val = CalculateSpliceLoss(Index, err)
        If err = "" Then
            Return VB.FormatNumber(val, 3, VB.TriState.True, VB.TriState.False, VB.TriState.UseDefault) & " dB"
        End If
        Return "N/A"
    End Function

    Sub UpdateScopeImage()
        ' With no primary trace, both scope images are cleared so that no image from an earlier
        ' trace stays visible.
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            OTDR.ScopeTab.ClearImage()
            OTDR.ScopeTab.ClearImage2()
        Else
            OTDR.ScopeTab.SetImage(OTDR.Graph.PrimaryTrace.ScopeImage)
            OTDR.ScopeTab.SetImage2(OTDR.Graph.PrimaryTrace.ScopeImage2)
        End If
    End Sub

    Private Sub PictureBox_Schematic_SizeChanged(sender As Object, e As EventArgs)
        OTDR.SchematicTab.Refresh()
    End Sub

    ''' <summary>
    ''' Moves cursor 0 if it is active, otherwise cursor 1. The scroll bar is then synced to the
    ''' active cursor index, and nothing happens while no traces are loaded.
    ''' </summary>
    Sub MoveToIndex(IndexOfEvent As Integer)
        Dim active As Boolean
        If OTDR.Graph.LoadedTraces.Count = 0 Then Return
        active = OTDR.Graph.Cursors(0).Active
        If active = False Then
            OTDR.Graph.Cursors(1).Index = IndexOfEvent
        ElseIf active = True Then
            OTDR.Graph.Cursors(0).Index = IndexOfEvent
        End If
        Me.HScrollBar1.Value = CInt((OTDR.Graph.ActiveCursorIndex))
    End Sub
'--------------------------------------------------------------------------------------------------------
    Function SnapIndex(position As Single) As Integer
        Dim ok As Boolean
        Dim i As Integer
        Dim res As Integer

        ' res is still its default of 0 here, so the result with no traces is index 0.
        If OTDR.Graph.LoadedTraces.Count = 0 Then Return res

        ' A position past the last point's X snaps to the last index.
        If position > CType(OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points.Item(OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points.Count - 1), PointPairBase).X Then
            Return OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points.Count - 1
        End If

        ok = False
        Try
            ' Finds the first point whose X is strictly greater than position. With Xs 0, 0.5, 1.0
            ' a position of 0.5 gives index 2, and a position before the first point gives 0.
            For i = 0 To OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points.Count - 1
                If CType(OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.Points.Item(i), PointPairBase).X > position Then
                    res = i
                    Exit For
                End If
            Next i
        Catch ex As Exception
            ' On an exception the index found so far is returned, which is 0 if no match had been
            ' made.
            Return res
        End Try
        Return res
    End Function
'--------------------------------------------------------------------------------------------------------
    Function SwitchEndian(ByVal data As UShort) As UShort
        Dim front As Byte
        ' Swaps the two bytes, so 0x1234 becomes 0x3412.
        front = CByte(data >> 8)
        ' Shifting a UShort left discards the old high byte, which was already saved in front.
        data = data << 8
        data = data Or front
        Return data
    End Function

    Sub OSA_DrawMenuBar()
        ' The menu is rebuilt from scratch on each call. The firmware-update and resource items
        ' are added only when connected and the model string exactly equals one listed name. Help
        ' and About are always added.
        MainMenu.Items.Clear()

        Menu_File.DropDownItems.Clear()
        Menu_File.DropDownItems.Add(Menu_File_Open)
        Menu_File.DropDownItems.Add(New System.Windows.Forms.ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_Print)
        Menu_File.DropDownItems.Add(Menu_File_PrintPreview)
        Menu_File.DropDownItems.Add(Menu_File_Exit)
        MainMenu.Items.Add(Menu_File)

        Menu_Help.DropDownItems.Clear()
        If Connection.Connected And (Connection.InstrumentModel = "FTE 7000-A (OTDR)" Or
                Connection.InstrumentModel = "OFT-3 v2 (OTDR)" Or
                Connection.InstrumentModel = "OTR-700 (OTDR)" Or
                Connection.InstrumentModel = "OVR Bobcat II (OTDR)" Or
                Connection.InstrumentModel = "FTE 7000-A" Or
                Connection.InstrumentModel = "OFT-3 v2" Or
                Connection.InstrumentModel = "OTR-700" Or
                Connection.InstrumentModel = "OVR Bobcat II" Or
                Connection.InstrumentModel = "FTE-8100 (OSA)" Or
                Connection.InstrumentModel = "FIS OSR-80 (OSA)" Or
                Connection.InstrumentModel = "OFT DWDM-2 (OSA)" Or
                Connection.InstrumentModel = "??? (8100 OSA)" Or
                Connection.InstrumentModel = "FTE-5100-A" Or
                Connection.InstrumentModel = "FTE 5000-A" Or
                Connection.InstrumentModel = "OV4"
            ) Then
            Menu_Help.DropDownItems.Add(Menu_Help_7000AFirmwareUpdate)
            Menu_Help.DropDownItems.Add(Menu_Help_LoadResourceFiles)
        End If
        Menu_Help.DropDownItems.Add(Menu_Help_Help)
        Menu_Help.DropDownItems.Add(Menu_Help_About)
        MainMenu.Items.Add(Menu_Help)


        ' The form and the OSA tab both get the same green background in this mode.
        BackColor = Color.FromArgb(180, 225, 180)
        OSA_Tab_Page.BackColor = Color.FromArgb(180, 225, 180)
    End Sub
'--------------------------------------------------------------------------------------------------------
    Sub OSA_DrawToolBar()
        ' The click handler relies on this order: Open 0, Print 1, Preview 2, Header 3, separator
        ' 4, Connect 5, status 6. Items are appended here without clearing the strip first.
        MainToolStrip.Items.Add(TSB_Open)
        MainToolStrip.Items.Add(TSB_Print)
        MainToolStrip.Items.Add(TSB_PrintPreview)
        MainToolStrip.Items.Add(TSB_Header)
        MainToolStrip.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        MainToolStrip.Items.Add(TSB_Connect)
        MainToolStrip.Items.Add(TSB_ConnectionStatus)
    End Sub
'--------------------------------------------------------------------------------------------------------
    Sub OSA_ToolBarClickHandler(e As ToolStripItemClickedEventArgs)

        ' Buttons are matched by their position in MainToolStrip, so reordering the toolbar means
        ' updating these indices. Index 6, the status item, has no branch.
        If MainToolStrip.Items.Item(0).Equals(e.ClickedItem) Then
            OTDR_ToolBarClick_Open()
        ElseIf MainToolStrip.Items.Item(1).Equals(e.ClickedItem) Then
            OSA_Print()
        ElseIf MainToolStrip.Items.Item(2).Equals(e.ClickedItem) Then
            OSA_PrintPreview()
        ElseIf MainToolStrip.Items.Item(3).Equals(e.ClickedItem) Then
            frmOSAHeader.Show()

        ElseIf MainToolStrip.Items.Item(5).Equals(e.ClickedItem) Then

            ' When no instrument is connected, the Connect button shows setup guidance and stops
            ' before any instrument window opens.
            If Connection.Connected = False Then
                MessageBox.Show("No instrument connected. Please connect an instrument to the PC via the supplied USB cable to use this feature." & vbCrLf & vbCrLf &
                "If the instrument is connected follow the steps below:" & vbCrLf &
                "1: Make sure the unit is on and is responding to input. Cycle the power if necessary." & vbCrLf &
                "2: Disconnect and reconnect the USB cable from the instrument. Automatic detection occurs at the moment of physical connection." & vbCrLf &
                "3: Make sure you have installed the FTDI virtual COM port drivers. These can be found online on FTDI's website and are installed with this application." & vbCrLf & vbCrLf &
                "Also, if the instrument has been disconnect improperly from the PC it may need to be restarted before it will be detected again by this software. Please remember to click on the connection status icon to safely disconnect the instrument from the software before unplugging the cable. Failure to do so may result in an application crash or the inability to connect the instrument again until it is power cycled.", "No Instrument Detected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If


            ' Opens the instrument window by exact model string; any model not listed here does
            ' nothing.
            If Connection.InstrumentModel = "OVX (OTDR)" Then
                frmOTDRVI.Show()
            ElseIf Connection.InstrumentModel = "OVP (OTDR)" Then
                frmOVPVI.Show()
            ElseIf Connection.InstrumentModel = "CWDM (OSA)" Then
                frmOSAVI.Show()
            ElseIf Connection.InstrumentModel = "OSX (OSA)" Then
                frmOSAVI.Show()
            ElseIf Connection.InstrumentModel = "TLS (Tunable Source)" Then
                frmTLSVI.Show()
            ElseIf Connection.InstrumentModel = "FTE-8100 (OSA)" Then
                Call frm8100VI.Show()
            ElseIf Connection.InstrumentModel = "FIS OSR-80 (OSA)" Then
                Call frm8100VI.Show()
            ElseIf Connection.InstrumentModel = "OFT DWDM-2 (OSA)" Then
                Call frm8100VI.Show()
            ElseIf Connection.InstrumentModel = "??? (8100 OSA)" Then
                Call frm8100VI.Show()
            End If


        End If
    End Sub
'--------------------------------------------------------------------------------------------------------
    Function OSA_ArbitraryToITUChannelNum(channel As Integer) As Double
        Dim itu As Double
        ' Multiplies by 10 and subtracts 1900; for example, a Frequency of 193.1 gives 31.
        itu = OSAFileData.Frequency(channel) * 10 - 1900
        Return itu
    End Function
'--------------------------------------------------------------------------------------------------------
End Class
