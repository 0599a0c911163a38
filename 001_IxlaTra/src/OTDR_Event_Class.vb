''' <summary>
''' Holds one event of an OTDR trace, with its measured values and a set of flags, and edits those
''' flags together with the other events in ParentTrace.Events.Collection. DeterminePassStatus
''' grades the event's loss and reflectance against the first limit source available: the trace's
''' TestStandard, else its trend data, else its own thresholds. The Launch and Receive methods act
''' only on spans and clear the flag on every event before setting it on one; the Receive methods
''' also move the EOF mark to a neighbour. Each edit ends with ParentTrace.Save, and RemoveEvent and
''' RecalculateLoss also reload the trace from its file through frmMain.
''' </summary>
Public Class OTDR_Event_Class
    Public ParentTrace As OTDR_Trace_Class

    Public Flags As OTDR_Event_Flags

    Public Index As Integer
    Public SpanBeginIndex As Integer
    Public SpanEndIndex As Integer
    Public DistanceInKilometers As Double
    Public PropagationTime As Integer
    Public Reflectance As Double
    Public TwoPoint As Double
    Public dBPerKilometer As Double
    Public Loss As Double
    Public SplitterCount As Integer
    ''' <summary>
    ''' Value-type flags; because Flags is a field of a class, assignments such as e.Flags.Launch =
    ''' False in the loops below change the event itself.
    ''' </summary>
    Public Structure OTDR_Event_Flags
        Dim Span As Boolean
        Dim Launch As Boolean
        Dim Receive As Boolean
        Dim Pass As OTDR_Event_Flags_PassFail
        Dim Reflective As Boolean
        Dim Saturated As Boolean
        Dim EOF As Boolean
        Dim PON_3_6_9 As Boolean
        Dim PON_2_5_8 As Boolean
        Dim Macro As Boolean
        Dim TTI_Link As Boolean
    End Structure
    Public Structure OTDR_Event_Flags_PassFail
        Dim Overall As Boolean
        Dim Loss As Boolean
        Dim Reflectance As Boolean
        Dim Link As Boolean
        Dim Enabled As Boolean
    End Structure
    Sub New(ByRef p As OTDR_Trace_Class)
        ParentTrace = p
    End Sub
    ''' <summary>
    ''' Starts from all-pass and enabled, then clears Overall and the failing part when a limit is
    ''' exceeded. The limits are strict, so a loss equal to the maximum passes. This method never
    ''' changes Link, which stays True.
    ''' </summary>
    Public Sub DeterminePassStatus()
        Flags.Pass.Overall = True
        Flags.Pass.Loss = True
        Flags.Pass.Reflectance = True
        Flags.Pass.Link = True
        Flags.Pass.Enabled = True

        ' Span and end-of-fiber events are excluded from grading by turning Enabled off.
        If Flags.Span = True Then
            Flags.Pass.Enabled = False
            Exit Sub
        End If

        If Flags.EOF = True Then
            Flags.Pass.Enabled = False
            Exit Sub
        End If


        ' Reflective events are graded as connectors, the others as splices.
        If Flags.Reflective = True Then
            ' With a test standard, only connector loss is checked, not reflectance.
            If ParentTrace.TestStandard IsNot Nothing Then
                If ParentTrace.TestStandard.maxConnectorLoss.Enabled Then
                    If Loss > ParentTrace.TestStandard.maxConnectorLoss.Value Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Loss = False
                    End If
                End If

            ElseIf ParentTrace.TrendData.TrendFile Then
                ' The trend branch takes the connector loss limit from trend data but the
                ' reflectance limit from the trace's thresholds.
                If ParentTrace.TrendData.ConnectorLossEnabled = True Then
                    If Loss > ParentTrace.TrendData.ConnectorLossMax Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Loss = False
                    End If
                End If
                ' Threshold checks need both Enabled and Valid; And evaluates both sides.
                If ParentTrace.Thresholds.Reflectance.Enabled And ParentTrace.Thresholds.Reflectance.Valid Then
                    If Reflectance > ParentTrace.Thresholds.Reflectance.Value Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Reflectance = False
                    End If
                End If

            Else
                If ParentTrace.Thresholds.ConnectorLoss.Enabled And ParentTrace.Thresholds.ConnectorLoss.Valid Then
                    If Loss > ParentTrace.Thresholds.ConnectorLoss.Value Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Loss = False
                    End If
                End If

                If ParentTrace.Thresholds.Reflectance.Enabled And ParentTrace.Thresholds.Reflectance.Valid Then
                    If Reflectance > ParentTrace.Thresholds.Reflectance.Value Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Reflectance = False
                    End If
                End If
            End If

        Else
            If ParentTrace.TestStandard IsNot Nothing Then
                If ParentTrace.TestStandard.maxSpliceLoss.Enabled Then
                    If Loss > ParentTrace.TestStandard.maxSpliceLoss.Value Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Loss = False
                    End If
                End If
            ElseIf ParentTrace.TrendData.TrendFile Then
                If ParentTrace.TrendData.SpliceLossEnabled = True Then
                    If Loss > ParentTrace.TrendData.SpliceLossMax Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Loss = False
                    End If
                End If

            Else
                If ParentTrace.Thresholds.SpliceLoss.Enabled And ParentTrace.Thresholds.SpliceLoss.Valid Then
                    If Loss > ParentTrace.Thresholds.SpliceLoss.Value Then
                        Flags.Pass.Overall = False
                        Flags.Pass.Loss = False
                    End If
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Spans cannot be removed. The collection is keyed by the Index text, and after saving, the
    ''' trace is reloaded from its file so the display reflects the removal.
    ''' </summary>
    Public Sub RemoveEvent()
        If Flags.Span Then
            MessageBox.Show(My.Resources.str_Launch, "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        ParentTrace.Events.Collection.Remove(Index.ToString)
        ParentTrace.Save()

        Dim str As String
        ' The path is read before ClearTraces so the reload uses this trace's file.
        str = ParentTrace.FilePath
        frmMain.ClearTraces()
        frmMain.LoadTelcordiaTraceFromPath(str)
    End Sub
    ''' <summary>
    ''' Only for spans; clears Launch on every event of the trace before setting it here.
    ''' </summary>
    Public Sub SetLaunch()
        If Flags.Span = False Then Exit Sub

        If Flags.Launch = True Then Exit Sub

        ' The flag is cleared on the events of ParentTrace.
        For Each e As OTDR_Event_Class In ParentTrace.Events.Collection
            e.Flags.Launch = False
        Next

        Flags.Launch = True
        ParentTrace.Save()
    End Sub
    ''' <summary>
    ''' Clears only this event's flag; other events are untouched.
    ''' </summary>
    Public Sub ClearLaunch()
        If Flags.Span = False Then Exit Sub

        If Flags.Launch = False Then Exit Sub

        Flags.Launch = False
        ParentTrace.Save()
    End Sub
    Public Sub ToggleLaunch()
        If Flags.Launch Then
            ClearLaunch()
        Else
            SetLaunch()
        End If
    End Sub
    ''' <summary>
    ''' Clears Receive and EOF on every event, then marks this one as receive and the event before
    ''' it as end of fiber. For the first event GetPriorEvent returns Nothing, the access throws,
    ''' and the empty Catch leaves no EOF set.
    ''' </summary>
    Public Sub SetReceive()
        If Flags.Span = False Then Exit Sub

        If Flags.Receive = True Then Exit Sub

        For Each e As OTDR_Event_Class In ParentTrace.Events.Collection
            e.Flags.Receive = False
            e.Flags.EOF = False
        Next

        Flags.Receive = True
        Try
            Me.GetPriorEvent.Flags.EOF = True
        Catch ex As Exception

        End Try
        ParentTrace.Save()
    End Sub
    ''' <summary>
    ''' Clears Receive and EOF everywhere, then marks the following event as end of fiber. For the
    ''' last event GetNextEvent returns Nothing and the exception is swallowed.
    ''' </summary>
    Public Sub ClearReceive()
        If Flags.Span = False Then Exit Sub

        If Flags.Receive = False Then Exit Sub


        For Each e As OTDR_Event_Class In ParentTrace.Events.Collection
            e.Flags.Receive = False
            e.Flags.EOF = False
        Next

        Try
            Me.GetNextEvent().Flags.EOF = True
        Catch ex As Exception

        End Try
        ParentTrace.Save()

    End Sub
    Public Sub ToggleReceive()
        If Flags.Receive = True Then
            ClearReceive()
        Else
            SetReceive()
        End If
    End Sub
    ''' <summary>
    ''' Toggles EOF on a non-span event. Setting it first clears EOF and Receive on every event, so
    ''' only this one ends the fiber.
    ''' </summary>
    Public Sub SetEndOfFiber()
        If Flags.Span = True Then
            MessageBox.Show("Cannot set a span as the end of fiber...", "Error", MessageBoxButtons.OK)
            Exit Sub
        End If

        If Flags.EOF Then
            Flags.EOF = False
        Else
            For Each e As OTDR_Event_Class In ParentTrace.Events.Collection
                e.Flags.EOF = False
                e.Flags.Receive = False
            Next
            Flags.EOF = True
        End If

        ParentTrace.Save()
    End Sub
    ''' <summary>
    ''' Recomputes the loss through frmMain and classifies the event as a splitter under the trace's
    ''' PON scheme, in 3 dB steps. Example: a loss of 6.5 gives 4 under the 2/5/8 scheme (below 8)
    ''' and 4 under 3/6/9 (below 9); a loss of 16 gives 32 under either scheme.
    ''' </summary>
    Public Sub RecalculateLoss()
        Dim local As String = ""
        Loss = frmMain.CalculateSpliceLoss(Index, local)

        ' The 2/5/8 scheme is tried first, so if both trace flags are set it wins whenever the
        ' loss is at least 2.
        If Loss >= 2.0 And ParentTrace.PON_2_5_8 Then
            Flags.PON_2_5_8 = True
            Flags.PON_3_6_9 = False

            If Loss < 5.0 Then
                SplitterCount = 2
            ElseIf Loss < 8.0 Then
                SplitterCount = 4
            ElseIf Loss < 11.0 Then
                SplitterCount = 8
            ElseIf Loss < 14.0 Then
                SplitterCount = 16
            Else
                SplitterCount = 32
            End If

        ElseIf Loss >= 3.0 And ParentTrace.PON_3_6_9 Then
            Flags.PON_2_5_8 = False
            Flags.PON_3_6_9 = True

            If Loss < 6.0 Then
                SplitterCount = 2
            ElseIf Loss < 9.0 Then
                SplitterCount = 4
            ElseIf Loss < 12.0 Then
                SplitterCount = 8
            ElseIf Loss < 15.0 Then
                SplitterCount = 16
            Else
                SplitterCount = 32
            End If
        Else
            ' A loss below the scheme's minimum, or neither scheme enabled, means no splitter.
            Flags.PON_2_5_8 = False
            Flags.PON_3_6_9 = False
            SplitterCount = 0
        End If

        ' Saved and reloaded as in RemoveEvent so the display reflects the new values.
        ParentTrace.Save()

        Dim str As String

        str = Me.ParentTrace.FilePath
        frmMain.ClearTraces()
        frmMain.LoadTelcordiaTraceFromPath(str)
    End Sub
    ''' <summary>
    ''' This walks the parent trace, matching on Index. It returns Nothing when this event is last
    ''' or is not found.
    ''' </summary>
    Public Function GetNextEvent() As OTDR_Event_Class
        Dim e As OTDR_Event_Class = Nothing
        Dim found As Boolean = False

        ' Once found is set on the matching event, the next iteration returns the event that
        ' follows it.
        For Each e In ParentTrace.Events.Collection
            If found Then
                Return e
            Else
                If e.Index = Me.Index Then
                    found = True
                End If
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the event enumerated just before the one with this Index, or Nothing for the first
    ''' event or when no event matches.
    ''' </summary>
    Public Function GetPriorEvent() As OTDR_Event_Class
        Dim pe As OTDR_Event_Class = Nothing

        For Each e As OTDR_Event_Class In ParentTrace.Events.Collection
            If e.Index = Me.Index Then
                Return pe
            Else
                pe = e
            End If
        Next

        Return Nothing
    End Function
End Class
