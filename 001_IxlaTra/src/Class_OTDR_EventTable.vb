''' <summary>
''' Fills a ListView with one row per event of the owning OTDR object's primary trace, then sizes
''' its columns to fit a tab control on the main form. Refresh rebuilds the rows and then fits the
''' widths. RefreshAllSpliceLossMeasurements recomputes event losses and splitter labels, reruns the
''' trace's pass/fail decision and rebuilds the rows. Each row is built by the Repopulate_* helpers
''' in a fixed order, which sets the column order: ID, pass/fail, distance, event loss, cumulative
''' loss, attenuation, reflectance, type. The loss and reflectance helpers read the pass/fail
''' subitem at index 1, so Repopulate_Pass must run before them.
''' </summary>
Public Class Class_OTDR_EventTable

    ''' <summary>
    ''' The control that this class clears, fills and resizes; it is held by reference, not copied.
    ''' </summary>
    Public ListView As ListView
    ''' <summary>
    ''' Supplies the primary trace and its curve points; every row is read from it.
    ''' </summary>
    Public ParentOTDR As Class_OTDR

#Region "Constructor"
    Public Sub New(ByRef lv As ListView, ByVal p As Class_OTDR)
        ListView = lv
        ParentOTDR = p
    End Sub
#End Region

    ''' <summary>
    ''' Rows are rebuilt first because AutoSize measures the column content that Repopulate writes.
    ''' </summary>
    Public Sub Refresh()
        Repopulate()
        AutoSize()
    End Sub

    ''' <summary>
    ''' Splitter size comes from loss bands. With PON_2_5_8 set, a 6.3 dB event reaches the 2.0 dB
    ''' floor, is not under 5 and is under 8, so it becomes a 1x4. With only PON_3_6_9 set, a 5.5 dB
    ''' event is under 6 and becomes a 1x2. When both modes are set, the 2/5/8 bands are tested
    ''' first for any loss of 2 dB or more.
    ''' </summary>
    Public Sub RefreshAllSpliceLossMeasurements()
        Dim errorMsg As String = ""

        For Each e As OTDR_Event_Class In ParentOTDR.Graph.PrimaryTrace.Events.Collection
            ' Span loss is not recomputed; only events are classified as splitters. The end of fiber
            ' keeps its loss too: its after-zone lies in the noise.
            If e.Flags.Span Or e.Flags.EOF Then
                Continue For
            End If
            ' The stored loss is overwritten here, so the pass/fail and type columns built later
            ' use the new value.
            e.Loss = frmMain.CalculateSpliceLoss(e.Index, errorMsg)
            If e.Loss >= 2.0 And frmMain.OTDR.Graph.PrimaryTrace.PON_2_5_8 Then
                e.Flags.PON_2_5_8 = True
                e.Flags.PON_3_6_9 = False
                If e.Loss < 5.0 Then
                    e.SplitterCount = 2
                ElseIf e.Loss < 8.0 Then
                    e.SplitterCount = 4
                ElseIf e.Loss < 11.0 Then
                    e.SplitterCount = 8
                ElseIf e.Loss < 14.0 Then
                    e.SplitterCount = 16
                Else
                    e.SplitterCount = 32
                End If
            ElseIf e.Loss >= 3.0 And frmMain.OTDR.Graph.PrimaryTrace.PON_3_6_9 Then
                e.Flags.PON_2_5_8 = False
                e.Flags.PON_3_6_9 = True
                If e.Loss < 6.0 Then
                    e.SplitterCount = 2
                ElseIf e.Loss < 9.0 Then
                    e.SplitterCount = 4
                ElseIf e.Loss < 12.0 Then
                    e.SplitterCount = 8
                ElseIf e.Loss < 15.0 Then
                    e.SplitterCount = 16
                Else
                    e.SplitterCount = 32
                End If
            Else
                e.Flags.PON_2_5_8 = False
                e.Flags.PON_3_6_9 = False
                e.SplitterCount = 0
            End If
        Next

        ' Verdicts are recomputed only after every loss is updated, and the rows are rebuilt
        ' afterwards so the table shows the new verdicts.
        ParentOTDR.Graph.PrimaryTrace.DeterminePassFail()

        Repopulate()

    End Sub

#Region "AutoSize"
    ''' <summary>
    ''' Sets each column to the larger of its header width and its content width and returns the
    ''' summed width. For example, a header of 80 with content of 50 gives 80, and a header of 60
    ''' with content of 120 gives 120. The last column keeps its content width and is only added to
    ''' the total. Exceptions from the resize calls are swallowed, which leaves the widths as they
    ''' were.
    ''' </summary>
    Public Function AutoSize_Inner() As Integer

        Try
            ListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        Catch ex As Exception
        End Try

        Dim width() As Integer
        ReDim width(ListView.Columns.Count)
        For i As Integer = 0 To ListView.Columns.Count - 1
            width(i) = ListView.Columns(i).Width
        Next

        Try
            ListView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        Catch ex As Exception
        End Try

        Dim totalwidth As Integer = 0
        For i As Integer = 0 To ListView.Columns.Count - 2 'Don't do the last column
            If width(i) > ListView.Columns(i).Width Then
                ListView.Columns(i).Width = width(i)
            End If
            totalwidth += ListView.Columns(i).Width
        Next
        ' Needs at least one column, which AutoSize checks before calling this.
        totalwidth += ListView.Columns(ListView.Columns.Count - 1).Width
        Return totalwidth
    End Function
    ''' <summary>
    ''' Exits quietly when there are no columns or no trace. The header writes below expect columns
    ''' 1, 3 and 4 to exist.
    ''' </summary>
    Public Sub AutoSize()
        If ListView.Columns.Count = 0 Then
            Exit Sub
        End If

        If ParentOTDR Is Nothing Then
            Exit Sub
        End If

        If ParentOTDR.Graph.PrimaryTrace Is Nothing Then
            Exit Sub
        End If

        ' Suppresses repainting during the repeated resizes; the matching EndUpdate is at the end
        ' of this method.
        ListView.BeginUpdate()

        'Always complete the Columns Headers, regardless of column width -- this is display only, not viewport limited.
        ListView.Columns(1).Text = My.Resources.str_Pass__slash__Fail
        ListView.Columns(3).Text = My.Resources.str_Event_Loss
        ListView.Columns(4).Text = My.Resources.str_Cumulative_Loss
        ' Going back to 10 points and the full headers makes every call start from the widest
        ' layout, so shrinking from an earlier call does not carry over.
        ListView.Font = New Font(ListView.Font.FontFamily.Name, 10)

        ' Up to eight attempts are made. The first three shorten headers, then the font steps down
        ' from 9 to 6 points, stopping at the first layout that fits.
        For i As Integer = 0 To 7 ' shorten the headers, then the font, until the columns fit

            ' Get the total width of the listview header
            Dim total_header_width As Integer = AutoSize_Inner()

            ' The target is the tab control's width minus 8.
            If total_header_width < (frmMain.TabControl2.Width - 8) Then
                'Spread the remaining width over the columns
                Dim slack As Integer = frmMain.TabControl2.Width - 8 - total_header_width - 3
                slack = slack / ListView.Columns.Count
                For j As Integer = 0 To ListView.Columns.Count - 1
                    ListView.Columns(j).Width += slack
                Next
                Exit For
            End If

            ' After a failed fit, each pass applies one more reduction. The last pass, i = 7,
            ' changes nothing, so if nothing fits the table ends with short headers, a 6-point
            ' font and no slack added.
            If i = 0 Then
                ListView.Columns(1).Text = My.Resources.str_P__slash__F
            ElseIf i = 1 Then
                ListView.Columns(3).Text = My.Resources.str_Loss
            ElseIf i = 2 Then
                ListView.Columns(4).Text = My.Resources.str_2__Point
            ElseIf i = 3 Then
                ListView.Font = New Font(ListView.Font.FontFamily.Name, 9)
            ElseIf i = 4 Then
                ListView.Font = New Font(ListView.Font.FontFamily.Name, 8)
            ElseIf i = 5 Then
                ListView.Font = New Font(ListView.Font.FontFamily.Name, 7)
            ElseIf i = 6 Then
                ListView.Font = New Font(ListView.Font.FontFamily.Name, 6)
            End If

        Next
        ListView.EndUpdate()

    End Sub
#End Region

#Region "Repopulate"
    ''' <summary>
    ''' The items are cleared before the trace check, so a missing trace leaves an empty table. If
    ''' any event has the Receive flag, rows continue past the end-of-fiber event; otherwise the
    ''' listing stops at that event.
    ''' </summary>
    Public Sub Repopulate()

        ListView.Items.Clear()

        'Don't Redraw If We Don't Have Something To Draw
        If ParentOTDR.Graph.PrimaryTrace Is Nothing Then
            Exit Sub
        End If

        'Check for Receive Flag
        Dim receive As Boolean = False
        For Each e As OTDR_Event_Class In ParentOTDR.Graph.PrimaryTrace.Events.Collection
            If e.Flags.Receive Then
                receive = True
                Exit For
            End If
        Next

        'Reinitialize initial event_ID, since it could change based on a receive flag
        Dim eventCounter As Integer = 1

        ' The trace starts as passing, and Repopulate_Pass sets it to False for any failing row.
        ' The result reflects only the rows actually built.
        ParentOTDR.Graph.PrimaryTrace.Pass = True

        For Each e As OTDR_Event_Class In ParentOTDR.Graph.PrimaryTrace.Events.Collection

            ' TTI link events get no row and do not advance the event numbering.
            If e.Flags.TTI_Link Then
                Continue For
            End If

            'Initialize permanent variables
            Dim n As New ListViewItem
            Dim item As New ListViewItem.ListViewSubItem
            n.UseItemStyleForSubItems = False
            ' The event index is kept on the row so that a selected row can be mapped back to its
            ' event.
            n.Tag = e.Index

            Repopulate_ID(e, n, eventCounter)
            Repopulate_Pass(e, n)
            Repopulate_Distance(e, n)
            Repopulate_EventLoss(e, n)
            Repopulate_CumulativeLoss(e, n)
            Repopulate_Attenuation(e, n)
            Repopulate_Reflectance(e, n)
            Repopulate_Type(e, n)

            ListView.Items.Add(n)
            ' Only event rows advance the counter. After event 1 the counter is 2, so the next
            ' span is labelled "Span 1 - 2" and is followed by event 2.
            If Not e.Flags.Span Then
                eventCounter += 1
            End If

            If e.Flags.EOF And Not receive Then
                Exit For
            End If

        Next
    End Sub

    ''' <summary>
    ''' A span takes its number range from the counter: a counter of 3 gives "Span 2 - 3". Span rows
    ''' also get the AntiqueWhite background used in every span column.
    ''' </summary>
    Public Sub Repopulate_ID(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem, ByVal eventCounter As Integer)
        If e.Flags.Span Then
            n.Text = My.Resources.str_Span & " " & (eventCounter - 1).ToString & " - " & (eventCounter).ToString
        Else
            n.Text = My.Resources.str_Event & " " & eventCounter.ToString
        End If
        If e.Flags.Span Then n.BackColor = Color.AntiqueWhite
    End Sub
    ''' <summary>
    ''' Scans the whole event list for every row. The last launch event found supplies SpanEndIndex,
    ''' and the last receive event supplies Index. For example, with a launch end of 120 and a
    ''' receive index of 5000, an event at 100 and one at 5000 show blank, while one at 3000 is
    ''' judged.
    ''' </summary>
    Public Sub Repopulate_Pass(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem)

        Dim item As New ListViewItem.ListViewSubItem
        Dim passString As String
        Dim launchIndex As Object = 0
        Dim receiveIndex As Object = Integer.MaxValue
        For Each x As OTDR_Event_Class In ParentOTDR.Graph.PrimaryTrace.Events.Collection
            If x.Flags.Launch Then
                launchIndex = x.SpanEndIndex
            ElseIf x.Flags.Receive Then
                receiveIndex = x.Index
            End If
        Next

        If e.Flags.EOF Then
            passString = ""
        ElseIf e.Index < launchIndex Then
            passString = ""
        ElseIf e.Index >= receiveIndex Then
            passString = ""
        ElseIf Not e.Flags.Pass.Enabled Then
            passString = ""
        ElseIf e.Flags.Span Then
            passString = My.Resources.str_Pass
        ElseIf e.Flags.Pass.Overall Then
            passString = My.Resources.str_Pass
        Else
            ' This literal, not a resource string, is what the loss and reflectance helpers
            ' compare against to choose red text.
            passString = "Fail"
            ParentOTDR.Graph.PrimaryTrace.Pass = False
        End If

        item = n.SubItems.Add(passString)
        If e.Flags.Span Then item.BackColor = Color.AntiqueWhite
    End Sub
    ''' <summary>
    ''' Event rows are measured from the launch point. An event at 1.5 km with the launch at 0.5 km
    ''' shows 1.0 km, converted to the current unit. Span rows use their stored distance with no
    ''' offset.
    ''' </summary>
    Public Sub Repopulate_Distance(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem)

        Dim item As New ListViewItem.ListViewSubItem

        Dim distanceInCurrentUnits As Double 'This is distance from launch -- not distance from zero.
        If e.Flags.Span Then
            distanceInCurrentUnits = UoM.Convert_FromKilometers_ToCurrent(e.DistanceInKilometers)
        Else
            'Distance in kilometers is defined as the distance from zero.
            'For the event table, we want the distance to be referenced to the launch point.
            'So subtract the distance of zero from the launch event from this event
            distanceInCurrentUnits = UoM.Convert_FromKilometers_ToCurrent(e.DistanceInKilometers - frmMain.OTDR.Graph.PrimaryTrace.GetLaunchLocationInKm)
        End If

        ' Four decimals, with a leading zero, no parentheses for negatives and no digit grouping.
        item = n.SubItems.Add(FormatNumber(distanceInCurrentUnits, 4, TriState.True, TriState.False, TriState.False) & " " & UoM.Get_Printable_Suffix(UoM.GetCurrent))
        If e.Flags.Span Then item.BackColor = Color.AntiqueWhite

    End Sub
    ''' <summary>
    ''' For spans, a two-point value of -99999 means none and shows blank. Red text needs the row to
    ''' have failed and the loss check in particular to have failed.
    ''' </summary>
    Public Sub Repopulate_EventLoss(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem)

        Dim item As New ListViewItem.ListViewSubItem
        Dim lossString As String
        Dim pass_fail As ListViewItem.ListViewSubItem = n.SubItems(1) 'Pass come from item(1); event loss comes from item(3); color of event loss depends on pass string in item(1)

        If e.Flags.Span Then
            If e.TwoPoint = -99999 Then
                lossString = ""
            Else
                lossString = FormatNumber(e.TwoPoint, 3, TriState.True, TriState.False, TriState.False) & " dB"
            End If
        Else
            If e.Flags.EOF Then
                lossString = ""
            Else
                lossString = FormatNumber(e.Loss, 3, TriState.True, TriState.False, TriState.False) & " dB"
            End If
        End If

        item = n.SubItems.Add(lossString)
        If Not e.Flags.Span And Not e.Flags.Pass.Loss And (pass_fail.Text = "Fail") Then 'if necessary, color the loss heading red
            item.ForeColor = Color.Red
        End If
        If e.Flags.Span Then item.BackColor = Color.AntiqueWhite

    End Sub
    ''' <summary>
    ''' The stored dB per kilometre is divided by the kilometre-to-current scale factor to express
    ''' it per current unit. Only spans show it, and the -99999 test is made on the raw stored
    ''' value.
    ''' </summary>
    Public Sub Repopulate_Attenuation(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem)

        Dim item As New ListViewItem.ListViewSubItem
        Dim attenString As String
        Dim dbPerKM = (e.dBPerKilometer / UoM.GetScaleFactor(UoM.Unit.KILOMETERS, UoM.GetCurrent()))

        If e.Flags.Span Then
            If e.dBPerKilometer = -99999 Then
                attenString = ""
            Else
                attenString = FormatNumber(dbPerKM, 3, TriState.True, TriState.False, TriState.False) & " dB/" & UoM.Get_Printable_Suffix(UoM.GetCurrent)
            End If
        Else
            attenString = ""
        End If

        item = n.SubItems.Add(attenString)
        If e.Flags.Span Then item.BackColor = Color.AntiqueWhite

    End Sub
    ''' <summary>
    ''' A reflectance of exactly 0 is shown blank even when the event is marked reflective. Span
    ''' rows never show "Fail", so their cell is never red.
    ''' </summary>
    Public Sub Repopulate_Reflectance(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem)

        Dim item As New ListViewItem.ListViewSubItem
        Dim reflectanceString As String
        Dim pass_fail As ListViewItem.ListViewSubItem = n.SubItems(1) 'Pass come from item(1); color of reflectance depends on pass string in item(1)

        If e.Flags.Span Then
            reflectanceString = "" 'Reflectance of a span is not defined
        ElseIf e.Flags.Reflective And e.Reflectance <> 0 Then
            reflectanceString = e.Reflectance.ToString & " dB"
        Else
            reflectanceString = ""
        End If

        item = n.SubItems.Add(reflectanceString)
        If (pass_fail.Text = "Fail") And (Not e.Flags.Pass.Reflectance) Then 'if necessary, color the reflectance heading red
            item.ForeColor = Color.Red
        End If
        If e.Flags.Span Then item.BackColor = Color.AntiqueWhite

    End Sub
    ''' <summary>
    ''' Cumulative loss is the difference in curve Y between a reference start point and the end of
    ''' this row. For example, 20.0 dB at the start and 17.5 dB at the end show "2.500 dB". If
    ''' anything throws, for example when there is no next event, the cell is blank, but Finally
    ''' still adds the subitem so later columns stay aligned.
    ''' </summary>
    Public Sub Repopulate_CumulativeLoss(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem)

        Dim item As New ListViewItem.ListViewSubItem
        Dim cumulativeLossString As String = ""

        Try 'if anything goes wrong, just don't print a value...catch the error and move on.
            Dim spanBeginIndex As Integer
            Dim spanEndIndex As Integer
            Dim launchEvent As OTDR_Event_Class = Nothing
            For Each x As OTDR_Event_Class In ParentOTDR.Graph.PrimaryTrace.Events.Collection
                If Not x.Flags.Span Then
                    Continue For
                End If
                If x.Flags.Launch Then
                    launchEvent = x
                    Exit For
                End If
            Next
            If Not launchEvent Is Nothing Then
                ' The reference start is the span begin of the event two steps after the first
                ' span flagged as launch.
                spanBeginIndex = launchEvent.GetNextEvent.GetNextEvent.SpanBeginIndex
            Else
                spanBeginIndex = CType(ParentOTDR.Graph.PrimaryTrace.Events.Collection(1), OTDR_Event_Class).SpanBeginIndex
            End If

            If e.Index > spanBeginIndex Then 'don't calculate cumulative loss for the launch event.
                If e.Flags.Span Then
                    spanEndIndex = e.SpanEndIndex
                Else
                    ' An event row ends where the span after it begins.
                    spanEndIndex = e.GetNextEvent.SpanBeginIndex
                End If
                cumulativeLossString = (ParentOTDR.Graph.PrimaryTraceCurve(spanBeginIndex).Y - ParentOTDR.Graph.PrimaryTraceCurve(spanEndIndex).Y).ToString("F3") & " dB"
            End If
        Catch ex As Exception
        Finally
            item = n.SubItems.Add(cumulativeLossString)
            If e.Flags.Span Then item.BackColor = Color.AntiqueWhite
        End Try

    End Sub
    ''' <summary>
    ''' The flags are checked in a fixed order, and the first match sets the label: on event rows
    ''' Receive wins over Launch, Launch over end-of-fiber, and so on. A splitter count other than
    ''' 2, 4, 8, 16, 32 or 64 leaves the cell blank. A loss of zero or less is labelled as gain.
    ''' </summary>
    Public Sub Repopulate_Type(ByRef e As OTDR_Event_Class, ByRef n As ListViewItem)

        Dim item As New ListViewItem.ListViewSubItem
        Dim typeString As String = ""

        If e.Flags.Span Then
            If e.Flags.Launch Then
                typeString = My.Resources.str_Launch
            ElseIf e.Flags.Receive Then
                typeString = My.Resources.str_Receive
            Else
                typeString = My.Resources.str_Span
            End If
        Else
            If e.Flags.Receive Then
                typeString = My.Resources.str_Receive
            ElseIf e.Flags.Launch Then
                typeString = My.Resources.str_Launch
            ElseIf e.Flags.EOF Then
                If e.Flags.Reflective And e.Flags.Saturated Then
                    typeString = My.Resources.str_End__Sat__Refl__
                ElseIf e.Flags.Reflective Then
                    typeString = My.Resources.str_End__Reflection_
                ElseIf e.Loss > 0 Then
                    typeString = My.Resources.str_End__Splice_
                Else
                    typeString = My.Resources.str_End__Gain_
                End If
            ElseIf e.Flags.PON_3_6_9 Or e.Flags.PON_2_5_8 Then
                If e.SplitterCount = 2 Then
                    typeString = My.Resources.str_1x2_Splitter
                ElseIf e.SplitterCount = 4 Then
                    typeString = My.Resources.str_1x4_Splitter
                ElseIf e.SplitterCount = 8 Then
                    typeString = My.Resources.str_1x8_Splitter
                ElseIf e.SplitterCount = 16 Then
                    typeString = My.Resources.str_1x16_Splitter
                ElseIf e.SplitterCount = 32 Then
                    typeString = My.Resources.str_1x32_Splitter
                ElseIf e.SplitterCount = 64 Then
                    typeString = My.Resources.str_1x64_Splitter
                End If
            ElseIf e.Flags.Reflective And e.Flags.Saturated Then
                typeString = My.Resources.str_Saturated_Reflection
            ElseIf e.Flags.Reflective Then
                typeString = My.Resources.str_Connector
            ElseIf e.Flags.Macro Then
                typeString = My.Resources.str_Macrobend
            ElseIf e.Loss > 0 Then
                typeString = My.Resources.str_Splice
            Else
                typeString = "Gain"
            End If
        End If

        item = n.SubItems.Add(typeString)
        If e.Flags.Span Then item.BackColor = Color.AntiqueWhite

    End Sub
#End Region

End Class
