' Holds one OTDR trace in memory: its measurement settings, scope images, thresholds, events and
' link summary, read from and written to a Telcordia_SR4731_File object. Load and LoadForFileList
' read the file first and then copy its contents into these fields, while Save converts the fields
' back before writing. Once events exist, Calculate_LinkLoss measures link loss from the plotted
' points. DeterminePassFail then judges each event and the link against a test standard,
' trend-file limits or the trace's own thresholds, in that order of preference. Event indexes are
' positions in the ZedGraph point list, and MetersPerPoint turns them into distances.
Imports ObreNiaLibrary
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports PriraZo.OTDR_Functions


Public Class OTDR_Trace_Class
    Public FilePath As String
    Public FileString As String
    Public TelcordiaFile As Telcordia_SR4731_File
    Public ParentGraph As Class_OTDR_Graph
    Public IOR As String
    Public RangeInMeters As Integer
    ''' <summary>
    ''' Range in several units, kept beside RangeInMeters and RangeString; nothing in this class
    ''' fills or reads it.
    ''' </summary>
    Structure OTDR_Trace_Range_Struct
        Dim InMeters As Double
        Dim InKilometers As Double
        Dim InMiles As Double
        Dim InKilofeet As Double
        Dim InFeet As Double
    End Structure
    Public Range As OTDR_Trace_Range_Struct
    Public RangeString As String
    Public PulseWidthString As String
    Public PulseWidthInNanoseconds As Integer
    Public WavelengthString As String
    ''' <summary>
    ''' DeterminePassFail uses this value to look up the test standard's link-loss and attenuation
    ''' limits for the trace's wavelength.
    ''' </summary>
    Public WavelengthInPicometers As Integer
    Public dBOffset As String
    Public BackScatter As String
    Public CurrentAverage As String
    Public AverageMode As String
    Public TimeStamp As DateTime
    Public Resolution As String
    Public ASeries As Boolean
    Public ZeroOffset As Integer
    Public UserOffset As Double
    Public DistanceUnit As String
    ''' <summary>
    ''' Distance covered by one sample point. GetLaunchLocationInKm multiplies a point index by it
    ''' to get meters.
    ''' </summary>
    Public MetersPerPoint As Double
    Public HelixFactor As Double
    Public PON_3_6_9 As Boolean
    Public PON_2_5_8 As Boolean
    ''' <summary>
    ''' One threshold. The trace-threshold branch of DeterminePassFail compares Value only when both
    ''' Enabled and Valid are set.
    ''' </summary>
    Structure OTDR_Trace_Threshold
        Dim Enabled As Boolean
        Dim Valid As Boolean
        Dim Value As Double
    End Structure
    ''' <summary>
    ''' Clear enables splice loss, connector loss, reflectance and EOF and disables the rest, all
    ''' with Value 0.
    ''' </summary>
    Structure OTDR_Trace_Thresholds
        Dim SpliceLoss As OTDR_Trace_Threshold
        Dim ConnectorLoss As OTDR_Trace_Threshold
        Dim Reflectance As OTDR_Trace_Threshold
        Dim SystemORL As OTDR_Trace_Threshold
        Dim IntegratedORL As OTDR_Trace_Threshold
        Dim LinkLoss As OTDR_Trace_Threshold
        Dim EOF As OTDR_Trace_Threshold
        Dim SpliceDetection As OTDR_Trace_Threshold
        Dim ReflectionDetection As OTDR_Trace_Threshold
    End Structure
    Public Thresholds As OTDR_Trace_Thresholds
    Public TestStandard As frmMain.TestStandardClass
    Public Header As HeaderInfo
    ''' <summary>
    ''' The event collection is created with this trace as its owner. Its entries carry Index and
    ''' SpanEndIndex values that point into ZedGraph.PointList.
    ''' </summary>
    Public Events As OTDR_Events_Class
    Public Link As OTDR_Link_Class

    ''' <summary>
    ''' A plotted series, holding the points and the curve drawn from them. Calculate_LinkLoss reads
    ''' Y values from ZedGraph.PointList at event indexes.
    ''' </summary>
    Structure OTDR_Trace_ZedGraph_Struct
        Dim PointList As ZedGraph.PointPairList
        Dim CurveItem As ZedGraph.CurveItem
    End Structure
    Public ZedGraph As OTDR_Trace_ZedGraph_Struct
    Public Map As OTDR_Trace_ZedGraph_Struct
    Public ActiveCursor As Integer
    Public Zoom As Double
    Public ZoomY As Double
    Public CursorAIndex As Integer
    Public CursorBIndex As Integer
    ''' <summary>
    ''' Declared with upper bound 8, so it holds nine entries with indexes 0 to 8.
    ''' </summary>
    Public SpliceOffset(8) As Integer
    Public ScopeImage As Bitmap
    Public ScopeImage2 As Bitmap
    ''' <summary>
    ''' ScopeImage as the bytes it was loaded from, for the printers that read it with
    ''' Image.FromStream; Nothing when the trace has no scope image.
    ''' </summary>
    Public ReadOnly Property ScopeImageStream As MemoryStream
        Get
            If Me.ScopeImage Is Nothing Then Return Nothing
            ' Each read converts the bitmap to bytes again and returns a new stream positioned at
            ' the start, so every caller gets its own stream.
            Return New MemoryStream(MyToolbox.MyBitmap.Convert.FromBitmap.ToByteArray(Me.ScopeImage))
        End Get
    End Property
    Public LTSFile As Class_LTS_File

    ''' <summary>
    ''' Resets the loaded measurement fields, thresholds and trend limits to defaults. Events, Link,
    ''' ParentGraph, TelcordiaFile, the point lists, Pass and FailReason are left as they are, so a
    ''' reused trace keeps them until they are replaced.
    ''' </summary>
    Public Sub Clear()
        Me.FilePath = Nothing
        Me.IOR = Nothing
        Me.RangeString = Nothing
        Me.PulseWidthString = Nothing
        Me.WavelengthString = Nothing
        ' Assigning Nothing to the Integer and Boolean fields here gives their defaults, 0 and
        ' False.
        Me.WavelengthInPicometers = Nothing
        Me.dBOffset = Nothing
        Me.BackScatter = Nothing
        Me.CurrentAverage = Nothing
        Me.AverageMode = Nothing
        Me.ASeries = Nothing
        Me.ZeroOffset = Nothing
        Me.ScopeImage = Nothing
        Me.ScopeImage2 = Nothing
        Me.LTSFile = Nothing
        ' HelixFactor is reset to -99999 rather than to Nothing, which would give 0.
        Me.HelixFactor = -99999
        Me.TestStandard = Nothing
        Me.Thresholds.SpliceLoss.Valid = True
        Me.Thresholds.SpliceLoss.Enabled = True
        Me.Thresholds.SpliceLoss.Value = 0.0
        Me.Thresholds.ConnectorLoss.Valid = True
        Me.Thresholds.ConnectorLoss.Enabled = True
        Me.Thresholds.ConnectorLoss.Value = 0.0
        Me.Thresholds.Reflectance.Valid = True
        Me.Thresholds.Reflectance.Enabled = True
        Me.Thresholds.Reflectance.Value = 0.0
        Me.Thresholds.SystemORL.Valid = False
        Me.Thresholds.SystemORL.Enabled = False
        Me.Thresholds.SystemORL.Value = 0.0
        Me.Thresholds.IntegratedORL.Valid = False
        Me.Thresholds.IntegratedORL.Enabled = False
        Me.Thresholds.IntegratedORL.Value = 0.0
        Me.Thresholds.LinkLoss.Valid = False
        Me.Thresholds.LinkLoss.Enabled = False
        Me.Thresholds.LinkLoss.Value = 0.0
        Me.Thresholds.EOF.Valid = True
        Me.Thresholds.EOF.Enabled = True
        Me.Thresholds.EOF.Value = 0.0
        Me.Thresholds.SpliceDetection.Valid = False
        Me.Thresholds.SpliceDetection.Enabled = False
        Me.Thresholds.SpliceDetection.Value = 0.0
        Me.Thresholds.ReflectionDetection.Valid = False
        Me.Thresholds.ReflectionDetection.Enabled = False
        Me.Thresholds.ReflectionDetection.Value = 0.0

        ' With TrendFile False, DeterminePassFail skips the trend-limit branch and uses the trace
        ' thresholds for fail messages, until a trend file sets the flag again.
        Me.TrendData.TrendFile = False
        Me.TrendData.CalibrationDate = ""
        Me.TrendData.ModelNumber = ""
        Me.TrendData.SerialNumber = ""
        Me.TrendData.TestStandard = ""
        Me.TrendData.VersionNumber = ""
        Me.TrendData.LinkLossEnabled = Nothing
        Me.TrendData.SpliceLossEnabled = Nothing
        Me.TrendData.ConnectorLossEnabled = Nothing
        Me.TrendData.SystemORLEnabled = Nothing
        Me.TrendData.LengthEnabled = Nothing
        Me.TrendData.AttenuationEnabled = Nothing

        Me.TrendData.LinkLossMax = Nothing
        Me.TrendData.SpliceLossMax = Nothing
        Me.TrendData.ConnectorLossMax = Nothing
        Me.TrendData.SystemORLMax = Nothing
        Me.TrendData.LengthMax = Nothing
        Me.TrendData.AttenuationMax = Nothing
    End Sub

    ''' <summary>
    ''' Builds an empty trace with no file. TelcordiaFile stays unset, so Load, LoadForFileList and
    ''' Save need it assigned before they are called.
    ''' </summary>
    Public Sub New()
        Me.Clear()
        Me.ParentGraph = Nothing
        Me.Events = New OTDR_Events_Class(Me)
        Me.Link = New OTDR_Link_Class
    End Sub

    ''' <summary>
    ''' Creates the file object for the path but reads nothing. Load or LoadForFileList must be
    ''' called before the fields hold the file's data.
    ''' </summary>
    Public Sub New(ByVal path As String)
        Me.Clear()
        Me.ParentGraph = Nothing
        Me.FilePath = path
        Me.TelcordiaFile = New Telcordia_SR4731_File(Me.FilePath)
        Me.Events = New OTDR_Events_Class(Me)
        Me.Link = New OTDR_Link_Class
    End Sub

    ''' <summary>
    ''' Traces compare equal by FilePath alone, never by content. Two Nothing references are equal,
    ''' and one Nothing reference is unequal to any trace.
    ''' </summary>
    Public Shared Operator =(ByVal Trace1 As OTDR_Trace_Class, ByVal Trace2 As OTDR_Trace_Class) As Boolean
        If Trace1 Is Nothing And Trace2 Is Nothing Then
            Return True
        ElseIf Trace1 Is Nothing And Trace2 IsNot Nothing Then
            Return False
        ElseIf Trace1 IsNot Nothing And Trace2 Is Nothing Then
            Return False
        Else
            If Trace1.FilePath Is Nothing And Trace2.FilePath Is Nothing Then
                Return True
            Else
                If Trace1.FilePath = Trace2.FilePath Then
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Operator

    ''' <summary>
    ''' Exact negation of the = operator above.
    ''' </summary>
    Public Shared Operator <>(ByVal Trace1 As OTDR_Trace_Class, ByVal Trace2 As OTDR_Trace_Class) As Boolean
        If Trace1 = Trace2 Then
            Return False
        Else
            Return True
        End If
    End Operator

    ''' <summary>
    ''' Copies this trace's fields into TelcordiaFile, then writes it. A conversion failure returns
    ''' False with the reason in err and writes nothing; once conversion succeeds the result is
    ''' True.
    ''' </summary>
    Public Function Save(ByRef err As String) As Boolean

        If Not Me.TelcordiaFile.ConvertFromInternalTraceFormat(Me, err) Then
            Return False
        End If

        TelcordiaFile.Save()
        Return True
    End Function

    ''' <summary>
    ''' Same steps as Save(err), but the conversion error text is dropped.
    ''' </summary>
    Public Function Save() As Boolean
        Dim err As String = ""
        If Not Me.TelcordiaFile.ConvertFromInternalTraceFormat(Me, err) Then
            Return False
        End If
        TelcordiaFile.Save()
        Return True
    End Function
    ''' <summary>
    ''' Reads the file, then copies its contents into this object's fields. The copy runs only after
    ''' a successful read, and either failure returns False.
    ''' </summary>
    Public Function Load() As Boolean
        If Not Me.TelcordiaFile.Load() Then
            Return False
        Else
            If Not Me.TelcordiaFile.ConvertToInternalTraceFormat(Me, "") Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Same two steps as Load, using the file-list variants of reading and copying.
    ''' </summary>
    Public Function LoadForFileList() As Boolean
        If Not Me.TelcordiaFile.LoadForFileList() Then
            Return False
        Else
            If Not Me.TelcordiaFile.ConvertToInternalTraceFormatForFileList(Me, "") Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Limits carried in a trend file. DeterminePassFail checks the link against them only when
    ''' TrendFile is True and no TestStandard is set. It also shows the splice or connector limit
    ''' from here in event fail messages whenever TrendFile is True.
    ''' </summary>
    Public TrendData As OTDR_Trace_TrendData
    Structure OTDR_Trace_TrendData
        Dim TrendFile As Boolean
        Dim ModelNumber As String
        Dim SerialNumber As String
        Dim VersionNumber As String
        Dim TestStandard As String
        Dim CalibrationDate As String
        Dim LinkLossEnabled As Boolean
        Dim LinkLossMax As Single
        Dim SpliceLossEnabled As Boolean
        Dim SpliceLossMax As Single
        Dim ConnectorLossEnabled As Boolean
        Dim ConnectorLossMax As Single
        Dim SystemORLEnabled As Boolean
        Dim SystemORLMax As Single
        Dim LengthEnabled As Boolean
        Dim LengthMax As Single
        Dim AttenuationEnabled As Boolean
        Dim AttenuationMax As Single
    End Structure


    ''' <summary>
    ''' Results of DeterminePassFail. FailReason starts empty on each run and gains one line per
    ''' reported failure, joined with vbNewLine.
    ''' </summary>
    Public Pass As Boolean
    Public FailReason As String

    ''' <summary>
    ''' Judges the events first, then the link. Only events between the end of the launch span and
    ''' the receive event count, and judging stops at the EOF event. The link limits come from
    ''' exactly one source: the test standard if set, else the trend-file limits, else the trace's
    ''' thresholds.
    ''' </summary>
    Public Sub DeterminePassFail()
        ' The defaults 0 and Int32.MaxValue leave the range open when there is no launch or
        ' receive event. If several events carry the flag, the last one in the collection wins.
        Dim StartEventIndex As Integer = 0
        Dim StopEventIndex As Integer = Int32.MaxValue
        Me.FailReason = ""
        For Each evt As OTDR_Event_Class In Me.Events.Collection
            If evt.Flags.Launch Then
                StartEventIndex = evt.SpanEndIndex
            ElseIf evt.Flags.Receive Then
                StopEventIndex = evt.Index
            End If
        Next
        Me.Pass = True
        ' loss, reflectance
        For Each evt As OTDR_Event_Class In Me.Events.Collection
            If evt.Flags.Span Then

            Else
                If evt.Flags.EOF Then
                    Exit For
                Else
                    ' Each event sets its own pass flags first, and the range check below may then
                    ' disable it. For example, with the launch span ending at index 120 and the
                    ' receive event at 900, events at 100 and 900 are disabled and one at 500 is
                    ' judged.
                    evt.DeterminePassStatus()
                    If evt.Index < StartEventIndex Then evt.Flags.Pass.Enabled = False
                    If evt.Index >= StopEventIndex Then evt.Flags.Pass.Enabled = False
                    If evt.Flags.Pass.Enabled = True And evt.Flags.Pass.Overall = False Then
                        ' In certification mode a failing event adds no text and does not clear
                        ' Pass.
                        If evt.Flags.Pass.Loss = False And My.Settings.AnalysisMode_Certification = False Then
                            If Me.FailReason <> "" Then
                                Me.FailReason &= vbNewLine
                            End If
                            Me.FailReason &= My.Resources.str_LossFailExplantion_1_of_3
                            Me.FailReason &= Format(evt.Loss, "f3")
                            Me.FailReason &= My.Resources.str_LossFailExplantion_2_of_3
                            ' Reflective events are reported against the connector limit and other
                            ' events against the splice limit, taken from the trend data when
                            ' TrendFile is set.
                            If evt.Flags.Reflective Then
                                If Me.TrendData.TrendFile Then
                                    Me.FailReason &= Format(Me.TrendData.ConnectorLossMax, "f2")
                                Else
                                    Me.FailReason &= Format(Me.Thresholds.ConnectorLoss.Value, "f2")
                                End If
                            Else
                                If Me.TrendData.TrendFile Then
                                    Me.FailReason &= Format(Me.TrendData.SpliceLossMax, "f2")
                                Else
                                    Me.FailReason &= Format(Me.Thresholds.SpliceLoss.Value, "f2")
                                End If
                            End If
                            Me.FailReason &= My.Resources.str_LossFailExplantion_3_of_3
                            ' The distance is measured from the launch location and shown in the
                            ' current unit with three decimals.
                            Me.FailReason &= Format(UoM.Convert_FromKilometers_ToCurrent(evt.DistanceInKilometers - Me.GetLaunchLocationInKm), "f3") & UoM.Get_Printable_Suffix(UoM.GetCurrent)
                        End If

                        If evt.Flags.Pass.Reflectance = False And My.Settings.AnalysisMode_Certification = False Then
                            If Me.FailReason <> "" Then
                                Me.FailReason &= vbNewLine
                            End If
                            Me.FailReason &= My.Resources.str_ReflFailExplantion_1_of_3
                            Me.FailReason &= Format(evt.Reflectance, "f1")
                            Me.FailReason &= My.Resources.str_ReflFailExplantion_2_of_3
                            ' The reflectance limit always comes from the trace thresholds, even
                            ' for trend files.
                            Me.FailReason &= Format(Me.Thresholds.Reflectance.Value, "f1")
                            Me.FailReason &= My.Resources.str_ReflFailExplantion_3_of_3
                            Me.FailReason &= Format(UoM.Convert_FromKilometers_ToCurrent(evt.DistanceInKilometers - Me.GetLaunchLocationInKm), "f3") & UoM.Get_Printable_Suffix(UoM.GetCurrent)
                        End If
                        If My.Settings.AnalysisMode_Certification = False Then
                            Me.Pass = False
                        End If
                    End If
                End If
            End If

        Next


        ' Length is measured from the launch location. For example, DistanceInKilometers 5.2 with
        ' a launch at 0.2 gives Length 5.0, and a Loss of 2.0 then gives Att 0.4. With Length 0
        ' the Double division yields Infinity, or NaN when Loss is also 0.
        Me.Link.Length = Me.Link.DistanceInKilometers - Me.GetLaunchLocationInKm()
        Me.Link.Att = Me.Link.Loss / Me.Link.Length
        ' All four link flags start True on each run and are cleared only by a failed check below.
        Me.Link.AttPass = True
        Me.Link.ORLPass = True
        Me.Link.LossPass = True
        Me.Link.LengthPass = True
        ' link values from std
        If Not Me.TestStandard Is Nothing Then
            ' The standard's limits are looked up by this trace's wavelength. This branch has no
            ' ORL check.
            Dim LinkLossEnabled As Boolean = Util.GetMaxLinkLossEnabledFromStandardByWavelength(Me.TestStandard, Me.WavelengthInPicometers)
            Dim MaxLinkLoss As Double = Util.GetMaxLinkLossFromStandardByWavelength(Me.TestStandard, Me.WavelengthInPicometers)
            Dim AttEnabled As Boolean = Util.GetMaxAttenuationEnabledFromStandardByWavelength(Me.TestStandard, Me.WavelengthInPicometers)
            Dim MaxAtt As Double = Util.GetMaxAttenuationFromStandardByWavelength(Me.TestStandard, Me.WavelengthInPicometers)
            If LinkLossEnabled Then
                If Me.Link.Loss > MaxLinkLoss Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= My.Resources.str_LinkLossFailExplantion_1_of_2
                    Me.FailReason &= (Format(Me.Link.Loss, "f2"))
                    Me.FailReason &= My.Resources.str_LinkLossFailExplantion_2_of_2
                    Me.FailReason &= (Format(MaxLinkLoss, "f2"))
                    Me.Pass = False
                    Me.Link.LossPass = False
                End If
            End If
            If AttEnabled Then
                If Me.Link.Att > MaxAtt Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= "• Attenuation of "
                    Me.FailReason &= (Format(Me.Link.Att, "f2"))
                    Me.FailReason &= " exceeds threshold of "
                    Me.FailReason &= (Format(MaxAtt, "f2"))
                    Me.Pass = False
                    Me.Link.AttPass = False
                End If
            End If
            If Me.TestStandard.maxLength.Enabled Then
                ' Length is compared directly with maxLength.Value, with no unit conversion.
                If Me.Link.Length > Me.TestStandard.maxLength.Value Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= "• Length of "
                    Me.FailReason &= (Format(Me.Link.Length, "f2"))
                    Me.FailReason &= " exceeds threshold of "
                    Me.FailReason &= (Format(Me.TestStandard.maxLength.Value, "f2"))
                    Me.Pass = False
                    Me.Link.LengthPass = False
                End If
            End If
            '=============================================================
            ' link values from trend file
        ElseIf Me.TrendData.TrendFile Then

            If Me.TrendData.LinkLossEnabled Then
                If Me.Link.Loss > Me.TrendData.LinkLossMax Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= My.Resources.str_LinkLossFailExplantion_1_of_2
                    Me.FailReason &= (Format(Me.Link.Loss, "f2"))
                    Me.FailReason &= My.Resources.str_LinkLossFailExplantion_2_of_2
                    Me.FailReason &= (Format(Me.TrendData.LinkLossMax, "f2"))
                    Me.Pass = False
                    Me.Link.LossPass = False
                End If
            End If
            If Me.TrendData.AttenuationEnabled Then
                If Me.Link.Att > Me.TrendData.AttenuationMax Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= "• Attenuation of "
                    Me.FailReason &= (Format(Me.Link.Att, "f2"))
                    Me.FailReason &= " exceeds threshold of "
                    Me.FailReason &= (Format(Me.TrendData.AttenuationMax, "f2"))
                    Me.Pass = False
                    Me.Link.AttPass = False
                End If
            End If
            If Me.TrendData.LengthEnabled Then
                If Me.Link.Length > Me.TrendData.LengthMax Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= "• Length of "
                    Me.FailReason &= (Format(Me.Link.Length, "f2"))
                    Me.FailReason &= " exceeds threshold of "
                    Me.FailReason &= (Format(Me.TrendData.LengthMax, "f2"))
                    Me.Pass = False
                    Me.Link.LengthPass = False
                End If
            End If
            ' A zero ORL skips this check. ORL fails when it is below the limit, the reverse of
            ' loss, attenuation and length, which fail when they are above.
            If Me.TrendData.SystemORLEnabled And Me.Link.ORL Then
                If Me.Link.ORL < Me.TrendData.SystemORLMax Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= My.Resources.str_ORLFailExplanation_1_of_2
                    Me.FailReason &= (Format(Me.Link.ORL, "f2"))
                    Me.FailReason &= My.Resources.str_ORLFailExplanation_2_of_2
                    Me.FailReason &= (Format(Me.TrendData.SystemORLMax, "f2"))
                    Me.Pass = False
                    Me.Link.ORLPass = False
                End If
            End If
            '================================================================================
            ' link values from trace thresholds
        Else
            ' This fallback branch checks only link loss and ORL, and each threshold needs both
            ' Enabled and Valid.
            If Me.Thresholds.LinkLoss.Enabled And Me.Thresholds.LinkLoss.Valid Then
                If Me.Link.Loss > Me.Thresholds.LinkLoss.Value Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= My.Resources.str_LinkLossFailExplantion_1_of_2
                    Me.FailReason &= (Format(Me.Link.Loss, "f2"))
                    Me.FailReason &= My.Resources.str_LinkLossFailExplantion_2_of_2
                    Me.FailReason &= (Format(Me.Thresholds.LinkLoss.Value, "f2"))
                    Me.Pass = False
                    Me.Link.LossPass = False
                End If
            End If
            If Me.Thresholds.SystemORL.Enabled And Me.Thresholds.SystemORL.Valid And Me.Link.ORL Then
                If Me.Link.ORL < Me.Thresholds.SystemORL.Value Then
                    If Me.FailReason <> "" Then
                        Me.FailReason &= vbNewLine
                    End If
                    Me.FailReason &= My.Resources.str_ORLFailExplanation_1_of_2
                    Me.FailReason &= (Format(Me.Link.ORL, "f2"))
                    Me.FailReason &= My.Resources.str_ORLFailExplanation_2_of_2
                    Me.FailReason &= (Format(Me.Thresholds.SystemORL.Value, "f2"))
                    Me.Pass = False
                    Me.Link.ORLPass = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the first non-span event flagged EOF. Without one, it returns the last non-span
    ''' event, and it returns Nothing when the collection is empty or holds only spans.
    ''' </summary>
    Public ReadOnly Property EOF() As OTDR_Event_Class
        Get
            Dim output As OTDR_Event_Class = Nothing
            For Each evt As OTDR_Event_Class In Me.Events.Collection
                If evt.Flags.Span Then

                Else
                    If evt.Flags.EOF Then
                        Return evt
                    Else
                        output = evt
                    End If
                End If
            Next
            Return output
        End Get

    End Property

    ''' <summary>
    ''' Sets Link.Loss to the drop in Y from the launch level to the end event. The collection is
    ''' indexed from 1 here. The launch level is found through the file passed in t, not through
    ''' TelcordiaFile.
    ''' </summary>
    Public Sub Calculate_LinkLoss(ByRef t As Telcordia_SR4731_File)
        If Me.Events.Collection.Count = 0 Then Exit Sub

        Dim l_index As Integer
        ' Without a launch event, the search window runs from point 0 to the first entry, or to
        ' the second entry when the first is a span.
        Dim IndexA As Integer = 0
        Dim IndexB As OTDR_Event_Class = DirectCast(Me.Events.Collection(1), OTDR_Event_Class)
        If IndexB.Flags.Span = True Then
            IndexB = DirectCast(Me.Events.Collection(2), OTDR_Event_Class)
        End If
        For n = 1 To Me.Events.Collection.Count
            If DirectCast(Me.Events.Collection(n), OTDR_Event_Class).Flags.Launch Then
                IndexA = DirectCast(Me.Events.Collection(n), OTDR_Event_Class).SpanEndIndex
                Try
                    ' The level search window ends three entries after the launch event. If that
                    ' entry is past the end of the collection, the window ends at the last entry.
                    IndexB = Me.Events.Collection.Item(Math.Min(n + 3, Me.Events.Collection.Count))
                Catch ex As Exception
                    IndexB = Nothing
                End Try
                Exit For
            End If
        Next
        ' A failed lookup of the window end leaves no level to search for, so Link.Loss keeps its
        ' previous value.
        If IndexB Is Nothing Then Exit Sub

        ' l_index is a point index inside the window from the end of the launch span to IndexB's
        ' index.
        l_index = t.FindLaunchLevelIndex(IndexA, IndexB.Index, Me)
        Dim EOF As OTDR_Event_Class = Me.EOF
        Dim EOF_index As Integer
        ' When there is no non-span event, the last plotted point serves as the end.
        If EOF Is Nothing Then
            EOF_index = Me.ZedGraph.PointList.Count - 1
        Else
            EOF_index = EOF.Index
        End If
        ' Example: Y 14.6 at the launch level and 6.1 at the end point give Link.Loss 8.5.
        Me.Link.Loss = Me.ZedGraph.PointList(l_index).Y - Me.ZedGraph.PointList(EOF_index).Y

    End Sub

    ''' <summary>
    ''' Uses the first launch event and returns 0 when there is none. Example: a launch span ending
    ''' at point 400 with MetersPerPoint 2.5 gives 1000 m, so 1.0 km.
    ''' </summary>
    Public Function GetLaunchLocationInKm() As Double
        For Each evt As OTDR_Event_Class In Me.Events.Collection
            If evt.Flags.Launch Then
                Return (evt.SpanEndIndex * Me.MetersPerPoint) / 1000
            End If
        Next
        Return 0
    End Function


End Class
