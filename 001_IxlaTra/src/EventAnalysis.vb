''' <summary>
''' Recomputes the per-event pass/fail flags of a trace against its limits. RefreshPassFail resets
''' every event to passing, then routes it by its flags in a fixed priority: span, end of fiber,
''' reflective, link, otherwise non-reflective. Span, end and link events stay passing. Reflective
''' events are tested for loss and reflectance, and non-reflective ones for loss only. Limits come
''' from the test standard if one is set, otherwise from trend data when the trace is a trend file,
''' otherwise from the trace's thresholds.
''' </summary>
Public Class EventAnalysis
    '*******************
    Public Shared Sub RefreshPassFail(ByRef t As OTDR_Trace_Class)
        ' This sub refreshes the traces pass / fail status according to the traces current thresholds.
        For Each e As OTDR_Event_Class In t.Events.Collection
            SetDefaultPass(e) ' This sets all the current pass flags for the current event to true regardless of the current event parameters and current thresholds.
            ' The order of these tests matters. An event flagged both span and reflective is
            ' handled as a span, so it always passes.
            If e.Flags.Span Then
                RefreshPassFail_SpanEvent(e, t)
            ElseIf e.Flags.EOF Then
                RefreshPassFail_EndEvent(e, t)
            ElseIf e.Flags.Reflective Then
                RefreshPassFail_ReflectiveEvent(e, t)
            Else
                If e.Flags.TTI_Link Then
                    RefreshPassFail_LinkEvent(e, t)
                Else
                    RefreshPassFail_NonReflectiveEvent(e, t)
                End If
            End If
        Next
    End Sub
    Private Shared Sub RefreshPassFail_SpanEvent(ByRef e As OTDR_Event_Class, ByVal t As OTDR_Trace_Class)
        e.Flags.Pass.Overall = True
    End Sub
    Private Shared Sub RefreshPassFail_EndEvent(ByRef e As OTDR_Event_Class, ByVal t As OTDR_Trace_Class)
        e.Flags.Pass.Overall = True
    End Sub
    Private Shared Sub RefreshPassFail_LinkEvent(ByRef e As OTDR_Event_Class, ByVal t As OTDR_Trace_Class)
        e.Flags.Pass.Overall = True
    End Sub
    Private Shared Sub RefreshPassFail_ReflectiveEvent(ByRef e As OTDR_Event_Class, ByVal t As OTDR_Trace_Class)
        Dim LossEnabled As Boolean = False
        Dim ReflectanceEnabled As Boolean = False
        Dim LossValue As Double = 0
        Dim ReflectanceValue As Double = 0
        ' First we get the info out of the thresholds object
        If Not (t.TestStandard Is Nothing) Then
            If t.TestStandard.maxConnectorLoss.Enabled Then
                LossEnabled = True
                LossValue = t.TestStandard.maxConnectorLoss.Value
            End If
        ElseIf t.TrendData.TrendFile Then
            If t.TrendData.ConnectorLossEnabled Then
                LossEnabled = True
                LossValue = t.TrendData.ConnectorLossMax
            End If
            ' A threshold applies only when both Enabled and Valid are set.
            If t.Thresholds.Reflectance.Enabled And t.Thresholds.Reflectance.Valid Then
                ReflectanceEnabled = True
                ReflectanceValue = t.Thresholds.Reflectance.Value
            End If
        Else
            If t.Thresholds.ConnectorLoss.Enabled And t.Thresholds.ConnectorLoss.Valid Then
                LossEnabled = True
                LossValue = t.Thresholds.ConnectorLoss.Value
            End If
            If t.Thresholds.Reflectance.Enabled And t.Thresholds.Reflectance.Valid Then
                ReflectanceEnabled = True
                ReflectanceValue = t.Thresholds.Reflectance.Value
            End If
        End If
        If LossEnabled Then
            ' The test is strictly greater than. With a 0.50 dB limit, a loss of 0.50 passes,
            ' while 0.60 clears both Overall and Loss.
            If e.Loss > LossValue Then
                e.Flags.Pass.Overall = False
                e.Flags.Pass.Loss = False
            End If
        End If
        If ReflectanceEnabled Then
            ' Reflectance is compared the same way. With a -40 dB limit, -35 dB fails and -45 dB
            ' passes.
            If e.Reflectance > ReflectanceValue Then
                e.Flags.Pass.Overall = False
                e.Flags.Pass.Reflectance = False
            End If
        End If
    End Sub
    Private Shared Sub RefreshPassFail_NonReflectiveEvent(ByRef e As OTDR_Event_Class, ByVal t As OTDR_Trace_Class)
        Dim LossEnabled As Boolean = False
        Dim LossValue As Double = 0

        If Not (t.TestStandard Is Nothing) Then
            If t.TestStandard.maxSpliceLoss.Enabled Then
                LossEnabled = True
                LossValue = t.TestStandard.maxSpliceLoss.Value
            End If
        ElseIf t.TrendData.TrendFile Then
            If t.TrendData.ConnectorLossEnabled Then
                LossEnabled = True
                LossValue = t.TrendData.SpliceLossMax
            End If
        Else
            If t.Thresholds.SpliceLoss.Enabled Then
                LossEnabled = True
                LossValue = t.Thresholds.SpliceLoss.Value
            End If
        End If
        If LossEnabled Then
            If e.Loss > LossValue Then
                e.Flags.Pass.Overall = False
                e.Flags.Pass.Loss = False
            End If
        End If
    End Sub
    Private Shared Sub SetDefaultPass(ByRef e As OTDR_Event_Class)
        ' Every flag starts true, so a flag is false afterwards only if a limit check in this
        ' refresh fails.
        e.Flags.Pass.Overall = True
        e.Flags.Pass.Link = True
        e.Flags.Pass.Loss = True
        e.Flags.Pass.Reflectance = True
    End Sub
    '*******************
End Class
