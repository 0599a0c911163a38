Public Class OTDR_Events_Class

    Public Collection As New Collection()
    Public ParentTrace As OTDR_Trace_Class

    Public Sub New(ByRef p As OTDR_Trace_Class)
        ParentTrace = p
    End Sub

    Public Sub AddEvent(EventType As Integer, LocationIndex As Integer)
        Dim e As New OTDR_Event_Class(ParentTrace)
        If EventType = 0 Then    'Reflective Event

            AddEvent_Reflection(e, LocationIndex)

        End If
        If EventType = 1 Then    'Splice
            AddEvent_Splice(e, LocationIndex)
        End If

        'Try and add it to the collection
        Try
            ParentTrace.Events.Collection.Add(e, e.Index.ToString)
        Catch ex As Exception
            'we failed to add it to the collection
            If ex.Message = "Add failed. Duplicate key value supplied." Then
                MessageBox.Show(My.Resources.str_Failed_adding_event_an_event_already_exists_at_this_location, "Error", MessageBoxButtons.OK)
            Else
                MessageBox.Show(My.Resources.str_Failed_adding_event_system_message_follows & vbCrLf & vbCrLf & ex.Message, "Error", MessageBoxButtons.OK)
            End If
            Exit Sub ' we don't want to proceed
        End Try
        'we have successfully added the event to the collection... 

        'save the trace file
        ParentTrace.Save()

        'let's capture the filepath
        Dim f As String = ParentTrace.FilePath

        'let's reload our trace data
        frmMain.ClearTraces()
        frmMain.LoadTelcordiaTraceFromPath(f)

    End Sub 'AddEvent


    Private Sub AddEvent_Splice(ByRef e As OTDR_Event_Class, LocationIndex As Integer) 'splice event add
        e.dBPerKilometer = 0
        e.DistanceInKilometers = UoM.Convert_FromCurrent_ToKilometers(ParentTrace.ZedGraph.PointList(LocationIndex).X)
        e.Flags.EOF = False
        e.Flags.Pass.Overall = False
        e.Flags.Reflective = False
        e.Flags.Saturated = False
        e.Flags.Span = False
        e.Flags.TTI_Link = False
        e.Index = LocationIndex
        e.Loss = frmMain.CalculateSpliceLoss(e.Index, "")
        e.PropagationTime = frmMain._7000A_GetEventPropagationTime(e.Index)
        e.Reflectance = 0
        e.SpanBeginIndex = 0
        e.SpanEndIndex = 0
        e.TwoPoint = 0

        If e.Loss >= 2 And frmMain.OTDR.Graph.PrimaryTrace.PON_2_5_8 Then 'Begin PON Calculation
            'POSSIBLE PON EVENT
            e.Flags.PON_2_5_8 = True
            e.Flags.PON_3_6_9 = False
            If e.Loss < 5 Then 'insurance
                e.SplitterCount = 2
            ElseIf e.Loss < 8 Then 'insurance
                e.SplitterCount = 4
            ElseIf e.Loss < 11 Then 'insurance
                e.SplitterCount = 8
            ElseIf e.Loss < 14 Then 'insurance
                e.SplitterCount = 16
            Else
                e.SplitterCount = 32
            End If
        ElseIf e.Loss >= 3 And frmMain.OTDR.Graph.PrimaryTrace.PON_3_6_9 Then 'Begin PON Calculation
            e.Flags.PON_2_5_8 = False
            e.Flags.PON_3_6_9 = True
            If e.Loss < 6 Then 'insurance
                e.SplitterCount = 2
            ElseIf e.Loss < 9 Then 'insurance
                e.SplitterCount = 4
            ElseIf e.Loss < 12 Then 'insurance
                e.SplitterCount = 8
            ElseIf e.Loss < 15 Then 'insurance
                e.SplitterCount = 16
            Else
                e.SplitterCount = 32
            End If
        Else
            e.Flags.PON_2_5_8 = False
            e.Flags.PON_3_6_9 = False
            e.SplitterCount = 0
        End If

    End Sub

    Private Sub AddEvent_Reflection(ByRef e As OTDR_Event_Class, LocationIndex As Integer)
        e.dBPerKilometer = 0
        If frmMain.OTDR.Graph.Cursors(0).Active = True Then
            e.DistanceInKilometers = UoM.Convert_FromCurrent_ToKilometers( _
            frmMain.OTDR.Graph.Cursors(0).Distance)
        Else
            e.DistanceInKilometers = UoM.Convert_FromCurrent_ToKilometers( _
            frmMain.OTDR.Graph.Cursors(1).Distance)
        End If

        e.Flags.EOF = False
        e.Flags.PON_3_6_9 = False
        e.Flags.PON_2_5_8 = False
        e.Flags.Pass.Overall = False
        e.Flags.Reflective = True
        e.Flags.Saturated = False
        e.Flags.Span = False
        e.Flags.TTI_Link = False
        e.Index = LocationIndex
        e.Loss = frmMain.CalculateSpliceLoss(e.Index, "")
        e.PropagationTime = frmMain._7000A_GetEventPropagationTime(e.Index)
        e.Reflectance = 0
        e.SpanBeginIndex = 0
        e.SpanEndIndex = 0
        e.TwoPoint = 0

        'Before we can do a splice for the 7000A, we need to figure out how many splitters we're dealing with
        If e.Loss >= 2 And frmMain.OTDR.Graph.PrimaryTrace.PON_2_5_8 Then 'Begin PON Calculation
            'POSSIBLE PON EVENT
            e.Flags.PON_2_5_8 = True
            e.Flags.PON_3_6_9 = False
            If e.Loss < 5 Then 'insurance
                e.SplitterCount = 2
            ElseIf e.Loss < 8 Then 'insurance
                e.SplitterCount = 4
            ElseIf e.Loss < 11 Then 'insurance
                e.SplitterCount = 8
            ElseIf e.Loss < 14 Then 'insurance
                e.SplitterCount = 16
            Else
                e.SplitterCount = 32
            End If
        ElseIf e.Loss >= 3 And frmMain.OTDR.Graph.PrimaryTrace.PON_3_6_9 Then 'Begin PON Calculation
            e.Flags.PON_2_5_8 = False
            e.Flags.PON_3_6_9 = True
            If e.Loss < 6 Then 'insurance
                e.SplitterCount = 2
            ElseIf e.Loss < 9 Then 'insurance
                e.SplitterCount = 4
            ElseIf e.Loss < 12 Then 'insurance
                e.SplitterCount = 8
            ElseIf e.Loss < 15 Then 'insurance
                e.SplitterCount = 16
            Else
                e.SplitterCount = 32
            End If
        Else
            e.Flags.PON_2_5_8 = False
            e.Flags.PON_3_6_9 = False
            e.SplitterCount = 0
        End If 'end PON Calculation

    End Sub

    Public Sub UpdateDistancesFromGraph()
        For Each e As OTDR_Event_Class In Collection
            If e.Flags.Span = True Then 'this event has both an X&Y position

            Else 'the event is a single point event with no span
                Dim h As Double = ParentTrace.ZedGraph.CurveItem.Points(e.Index).X
                e.DistanceInKilometers = UoM.Convert_FromCurrent_ToKilometers(h)
            End If

        Next
    End Sub
End Class
