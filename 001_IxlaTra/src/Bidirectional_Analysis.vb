''' <summary>
''' Builds a bidirectional OTDR result from the primary and secondary traces shown in the main form
''' and saves it as a new .sor file. Analyze runs CheckRequirements, asks for an output path, then
''' loads fresh copies of the secondary trace and of the primary file from disk. Secondary event
''' distances are mirrored about its end of fiber. Each primary event is then paired through
''' MatchEvent with secondary events inside a distance window, and the mean of each pair's losses is
''' written into the primary copy, which is saved to the chosen path.
''' </summary>
Public Class Bidirectional_Analysis

    Public Shared Function Analyze(ByRef err As String) As Boolean
        If Not (CheckRequirements(err)) Then
            Return False
        End If
        frmMain.SaveFileDialog1.Filter = "Telcordia File|*.sor"
        ' The default name joins both source file names, so traces A.sor and B.sor give "BiDi -
        ' [A] + [B].sor". The dialog opens in the primary trace's folder.
        frmMain.SaveFileDialog1.FileName = "BiDi - [" + IO.Path.GetFileNameWithoutExtension(frmMain.OTDR.Graph.PrimaryTrace.FilePath) + "] + [" + IO.Path.GetFileNameWithoutExtension(frmMain.OTDR.Graph.SecondaryTrace.FilePath) + "].sor"
        frmMain.SaveFileDialog1.InitialDirectory = IO.Directory.GetParent(frmMain.OTDR.Graph.PrimaryTrace.FilePath).ToString
        If Not (frmMain.SaveFileDialog1.ShowDialog = DialogResult.OK) Then
            ' Cancelling returns False with err cleared, whereas a failed check returns False with
            ' a message.
            err = Nothing
            Return False
        End If
        Dim primaryTrace As OTDR_Trace_Class = frmMain.OTDR.Graph.PrimaryTrace
        ' Both objects are built and loaded from disk here, so the distance flip and loss
        ' averaging change these copies and not the traces on the graph. bidirectionalTrace starts
        ' from the primary file and is the one that gets saved.
        Dim secondaryTrace As New OTDR_Trace_Class(frmMain.OTDR.Graph.SecondaryTrace.FilePath)
        Dim bidirectionalTrace As New OTDR_Trace_Class(frmMain.OTDR.Graph.PrimaryTrace.FilePath)
        secondaryTrace.Load()
        bidirectionalTrace.Load()
        Dim primTraceBidirectionalLengthInPoints As Integer
        primTraceBidirectionalLengthInPoints = primaryTrace.ZedGraph.CurveItem.NPts - primaryTrace.EOF.Index
        ' First we flip the distances of the secondary trace events.
        For Each E As OTDR_Event_Class In secondaryTrace.Events.Collection
            If Not (E.Flags.Span) Then
                ' Mirrors the event to the other fiber end. With the end of fiber at 10 km, an
                ' event at 3 km moves to 7 km. Results below zero are clamped to 0.
                Dim newDistance As Double = secondaryTrace.EOF.DistanceInKilometers - E.DistanceInKilometers
                If newDistance < 0 Then
                    newDistance = 0
                End If
                E.DistanceInKilometers = newDistance
            End If
        Next
        ' Then we average their losses
        Dim threshold_in_km As Double = primaryTrace.RangeInMeters * 0.02 / 1000 ' 2% threshold
        For Each E1 As OTDR_Event_Class In primaryTrace.Events.Collection
            ' Events at the fiber start, at the end-of-fiber distance and span events are left out
            ' of the averaging. The same filters are applied to the secondary events below.
            If E1.DistanceInKilometers < 0.0001 Then
                Continue For
            End If
            If E1.DistanceInKilometers = primaryTrace.EOF.DistanceInKilometers Then
                Continue For
            End If
            If E1.Flags.Span Then
                Continue For
            End If
            For Each E2 As OTDR_Event_Class In secondaryTrace.Events.Collection
                If E2.DistanceInKilometers < 0.0001 Then
                    Continue For
                End If
                If E2.DistanceInKilometers = secondaryTrace.EOF.DistanceInKilometers Then
                    Continue For
                End If
                If E2.Flags.Span Then
                    Continue For
                End If
                If Not (MatchEvent(E1, E2, threshold_in_km)) Then
                    Continue For
                End If
                ' Losses of 0.30 dB and 0.10 dB give 0.20 dB. If several secondary events fall in
                ' the window, each match overwrites the value again, so the last one wins.
                Dim meanLoss As Double = (E1.Loss + E2.Loss) / 2
                For Each E3 As OTDR_Event_Class In bidirectionalTrace.Events.Collection
                    If E3.Flags.Span Then
                        Continue For
                    End If
                    ' Events are paired by Index because bidirectionalTrace was loaded from the
                    ' same file as the primary trace, so their indexes line up.
                    If E1.Index = E3.Index Then
                        E3.Loss = meanLoss
                    End If
                Next
            Next
        Next

        ' Save file
        bidirectionalTrace.FilePath = frmMain.SaveFileDialog1.FileName
        ' FilePath was redirected to the dialog's choice just before this, so the result goes to
        ' the new file rather than over the primary trace's source.
        bidirectionalTrace.Save()
        Return True
    End Function

    Private Shared Function MatchEvent(ByRef e1 As OTDR_Event_Class, ByRef e2 As OTDR_Event_Class, ByVal threshold As Double) As Boolean
        ' The bounds are exclusive. With a 0.4 km threshold, 5.0 km against 5.4 km does not match.
        If e1.DistanceInKilometers > e2.DistanceInKilometers - threshold And e1.DistanceInKilometers < e2.DistanceInKilometers + threshold Then
            Return True
        End If
        Return False
    End Function

    Private Shared Function CheckRequirements(ByRef err As String) As Boolean
        Dim primaryTrace As OTDR_Trace_Class = frmMain.OTDR.Graph.PrimaryTrace
        Dim secondaryTrace As OTDR_Trace_Class = frmMain.OTDR.Graph.SecondaryTrace
        If frmMain.OTDR.Graph.PrimaryTrace Is Nothing Then
            err = My.Resources.str_No_traces_are_loaded_Please_load_the_two_traces_to_compare
            Return False
        End If
        If frmMain.OTDR.Graph.LoadedTraces.Count = 1 Then
            err = My.Resources.str_Only_one_trace_is_loaded_Please_load_the_two_traces_to_compare
            Return False
        End If
        ' Range, pulse width and wavelength are compared on the first two loaded traces. The
        ' end-of-fiber and point-count checks use the primary and secondary traces.
        Dim tr1 As OTDR_Trace_Class = frmMain.OTDR.Graph.LoadedTraces.Item(1)
        Dim tr2 As OTDR_Trace_Class = frmMain.OTDR.Graph.LoadedTraces.Item(2)
        If Not (tr1.RangeInMeters = tr2.RangeInMeters) Then
            err = My.Resources.str_The_loaded_traces_do_not_have_the_same_range
            Return False
        End If
        If Not (tr1.PulseWidthInNanoseconds = tr2.PulseWidthInNanoseconds) Then
            err = My.Resources.str_The_loaded_traces_do_not_have_the_same_pulse_width
            Return False
        End If
        If Not (tr1.WavelengthInPicometers = tr2.WavelengthInPicometers) Then
            err = My.Resources.str_The_loaded_traces_do_not_have_the_same_wavelength
            Return False
        End If
        If primaryTrace.EOF Is Nothing Then
            err = My.Resources.str_The_primary_trace_has_no_end_of_fiber_event
            Return False
        End If
        If secondaryTrace.EOF Is Nothing Then
            err = My.Resources.str_The_secondary_trace_has_no_end_of_fiber_event
            Return False
        End If
        ' The ends of fiber must agree within 0.02 km (20 m). 5.000 km against 5.015 km passes,
        ' and 5.000 km against 5.030 km fails.
        If (primaryTrace.EOF.DistanceInKilometers < secondaryTrace.EOF.DistanceInKilometers - 0.02 Or primaryTrace.EOF.DistanceInKilometers > secondaryTrace.EOF.DistanceInKilometers + 0.02) Then
            err = My.Resources.str_The_selected_traces_have_two_different_lengths
            Return False
        End If
        ' Equal point counts keep the two traces' data indexes comparable.
        If Not (primaryTrace.ZedGraph.CurveItem.NPts = secondaryTrace.ZedGraph.CurveItem.NPts) Then
            err = My.Resources.str_The_loaded_traces_do_not_have_the_same_number_of_data_points
            Return False
        End If
        Return True
    End Function
End Class
