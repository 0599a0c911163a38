''' <summary>
''' Flags macrobends on the primary trace by comparing its splice-type events with those of the
''' secondary trace, which has the shorter wavelength. Analyze validates the pair first. If the
''' primary already has macrobend flags, it only offers to clear them and stops. Otherwise each
''' primary splice event is paired with secondary events at a nearby data-point index. It is flagged
''' when its loss exceeds a matched secondary loss by more than 0.25 dB, or when no secondary event
''' matches. The primary trace is then saved, reloaded and the event table refreshed, and msg
''' reports the count.
''' </summary>
Public Class Macrobend_Analysis

    Public Shared Function Analyze(ByRef msg As String) As Boolean
        Dim macrobendEventCount As Integer = 0
        msg = Nothing
        If Not (CheckRequirements(msg)) Then
            Return False
        End If
        ' Returns True whether or not the user clears the flags. A fresh analysis only runs on a
        ' later call, once no event is flagged.
        If CheckExistingData() Then
            If MessageBox.Show(My.Resources.str_The_primary_trace_already_has_macro_bend_data, My.Resources.str_Warning, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                RemoveExistingData()
            End If
            Return True
        End If
        ' The index window is 0.5% of the data points, so 16000 points gives 80 points on either
        ' side.
        Dim thr As Integer = CInt(0.005 * frmMain.OTDR.Graph.PrimaryTrace.ZedGraph.CurveItem.NPts)
        For Each e1 As OTDR_Event_Class In frmMain.OTDR.Graph.PrimaryTrace.Events.Collection
            Dim matchFound As Boolean = False
            If Not (ValidSpliceEvent(e1)) Then
                Continue For
            End If
            For Each e2 As OTDR_Event_Class In frmMain.OTDR.Graph.SecondaryTrace.Events.Collection
                If Not (ValidSpliceEvent(e2)) Then
                    Continue For
                End If
                If Not (EventsAtSameDistance(e1, e2, thr)) Then
                    Continue For
                End If
                matchFound = True
                ' A matched secondary event with equal or higher loss does not flag the primary
                ' event, and the loop moves on to the remaining matches.
                If e1.Loss <= e2.Loss Then
                    Continue For
                End If
                ' For example, 0.40 dB at the longer wavelength against 0.10 dB at the shorter
                ' gives 0.30 dB. That is above 0.25, so the event is flagged and counted once
                ' before the loop exits.
                If e1.Loss - e2.Loss > 0.25 Then
                    e1.Flags.Macro = True
                    macrobendEventCount = macrobendEventCount + 1
                    Exit For
                End If
            Next
            If matchFound Then
                Continue For
            End If
            ' Reached only when no secondary splice event lies within the window, so an event seen
            ' only on the primary trace counts as a macrobend.
            e1.Flags.Macro = True
            macrobendEventCount = macrobendEventCount + 1
        Next
        ' Save followed by Load writes the Macro flags to the file and rereads it before the event
        ' table is redrawn.
        frmMain.OTDR.Graph.PrimaryTrace.Save()
        frmMain.OTDR.Graph.PrimaryTrace.Load()
        frmMain.OTDR.EventTable.Refresh()
        If macrobendEventCount = 0 Then
            msg = My.Resources.str_No_macro_bends_found
        ElseIf macrobendEventCount = 1 Then
            msg = My.Resources.str_One_macro_bend_found
        Else
            msg = macrobendEventCount.ToString + " " + My.Resources.str_Macro_bends_found
        End If
        Return True
    End Function
    Private Shared Sub RemoveExistingData()
        For Each e As OTDR_Event_Class In frmMain.OTDR.Graph.PrimaryTrace.Events.Collection
            If e.Flags.Macro Then
                e.Flags.Macro = False
            End If
        Next
        frmMain.OTDR.Graph.PrimaryTrace.Save()
        frmMain.OTDR.Graph.PrimaryTrace.Load()
        frmMain.OTDR.EventTable.Refresh()
    End Sub
    Private Shared Function CheckExistingData() As Boolean
        For Each e As OTDR_Event_Class In frmMain.OTDR.Graph.PrimaryTrace.Events.Collection
            If e.Flags.Macro Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Shared Function CheckRequirements(ByRef msg As String) As Boolean
        Dim primaryTrace As OTDR_Trace_Class = frmMain.OTDR.Graph.PrimaryTrace
        Dim secondaryTrace As OTDR_Trace_Class = frmMain.OTDR.Graph.SecondaryTrace
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then
            msg = My.Resources.str_No_traces_are_loaded_Please_load_the_two_traces_to_compare__macro
            Return False
        End If
        If frmMain.OTDR.Graph.LoadedTraces.Count = 1 Then
            msg = My.Resources.str_Only_one_trace_is_loaded_Please_load_the_two_traces_to_compare__macro
            Return False
        End If
        Dim tr1 As OTDR_Trace_Class = frmMain.OTDR.Graph.LoadedTraces.Item(1)
        Dim tr2 As OTDR_Trace_Class = frmMain.OTDR.Graph.LoadedTraces.Item(2)
        If Not (tr1.RangeInMeters = tr2.RangeInMeters) Then
            msg = My.Resources.str_The_loaded_traces_do_not_have_the_same_range__macro
            Return False
        End If
        If Not (tr1.PulseWidthInNanoseconds = tr2.PulseWidthInNanoseconds) Then
            msg = My.Resources.str_The_loaded_traces_do_not_have_the_same_pulse_width__macro
            Return False
        End If
        If tr1.WavelengthInPicometers = tr2.WavelengthInPicometers Then
            msg = My.Resources.str_The_loaded_traces_do_not_have_the_same_wavelength__macro
            Return False
        End If
        ' The primary trace must carry the longer wavelength, because the loss comparison treats
        ' the primary loss as the one that grows.
        If tr2.WavelengthInPicometers > tr1.WavelengthInPicometers Then
            msg = My.Resources.str_The_primary_trace_must_have_a_longer_wavelength_than_the_secondary_trace
            Return False
        End If
        Return True
    End Function
    Private Shared Function ValidSpliceEvent(ByRef e As OTDR_Event_Class) As Boolean
        ' Only events with none of these flags are treated as splices, on both traces.
        If (e.Flags.Span Or e.Flags.Launch Or e.Flags.EOF Or e.Flags.Receive Or e.Flags.Reflective Or e.Flags.Saturated Or e.Flags.TTI_Link) Then
            Return False
        End If
        Return True
    End Function
    Private Shared Function EventsAtSameDistance(ByRef e1 As OTDR_Event_Class, ByRef e2 As OTDR_Event_Class, ByVal thr As Integer) As Boolean
        ' Distance is compared in data points rather than kilometres, which relies on the range
        ' check in CheckRequirements. The bounds are exclusive.
        If (e1.Index > e2.Index - thr And e1.Index < e2.Index + thr) Then
            Return True
        End If
        Return False
    End Function
End Class
