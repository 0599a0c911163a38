' Handles the main window's toolbar buttons and menu items, mostly by routing each click to trace,
' print, instrument-panel or settings routines elsewhere in the form. Clicks on the shared main
' toolbar go first through MainToolBarClickHandler, which picks a per-tab handler from the
' selected tab. The OTDR handler then picks an action by the clicked item's index. Loss-mode,
' distance-unit and analysis-mode handlers each keep their group of check marks mutually
' exclusive. They then redraw the graph, map and tabs from the primary trace held in OTDR.Graph,
' which most handlers here share.
Imports System.IO
Imports System.IO.Ports
Imports Ionic.Zip
Imports ZedGraph
Imports System.Xml.Serialization

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Makes sure tracePath is the primary trace, loading it only when no primary trace exists or a
    ''' different file is primary. It then marks the trace's final event as the receive end, but
    ''' only when that event is flagged as a span.
    ''' </summary>
    Public Sub SetLastEventAsReceive(ByVal tracePath As String)
        If OTDR.Graph.PrimaryTrace IsNot Nothing Then
            If tracePath <> OTDR.Graph.PrimaryTrace.FilePath Then
                LoadTelcordiaTraceFromPath(tracePath)
            End If
        Else
            LoadTelcordiaTraceFromPath(tracePath)
        End If
        ' Loading can leave no primary trace, and a trace can have no events, so both cases exit
        ' before the last element is indexed.
        If OTDR.Graph.PrimaryTrace Is Nothing Then Exit Sub
        If OTDR.Graph.PrimaryTrace.Events.Collection.Count = 0 Then Exit Sub

        Dim lastEvent As OTDR_Event_Class = OTDR.Graph.PrimaryTrace.Events.Collection(OTDR.Graph.PrimaryTrace.Events.Collection.Count - 1)

        If lastEvent.Flags.Span Then
            lastEvent.SetReceive()
        End If
    End Sub

    ''' <summary>
    ''' Shows the connection tooltip so that its right edge sits at the left edge of the connection
    ''' status button. For example, a button at X = 600 with a widest line of 150 puts the tooltip
    ''' at X = 450. The tooltip closes after 5000 ms.
    ''' </summary>
    Public Sub UpdateConnectionToolTip(ByVal Text As String, ByVal x As Integer, ByVal y As Integer)
        Dim graphics As Graphics
        Dim size, usedsize As SizeF
        Dim measureFont As New Font("Ariel", 8, FontStyle.Regular)
        graphics = CreateGraphics()
        ' Measuring the whole text gives the height used for the tooltip; the width is replaced
        ' below by the widest single line.
        size = graphics.MeasureString(Text, measureFont)
        'Multiple lines?
        Dim lines As String() = Text.Split(vbCrLf)
        If lines.Length > 0 Then
            Dim w As Object = 0
            For I As Integer = 0 To lines.Length - 1
                usedsize = graphics.MeasureString(lines(I), measureFont)
                If usedsize.Width > w Then w = usedsize.Width
            Next
            size.Width = w
        End If
        graphics.Dispose()
        measureFont.Dispose()
        ' The tooltip's X is the button's X minus the measured width, so its right edge lines up
        ' with the button; y is used as given.
        ToolTip_Connection.Show(Text, Me, New Point(TSB_ConnectionStatus.Bounds.X - size.Width, y), 5000)
    End Sub

    ''' <summary>
    ''' Works like UpdateConnectionToolTip, but the display time comes from the caller. Any tooltip
    ''' already active is hidden before the new one is shown.
    ''' </summary>
    Public Sub UpdateConnectionToolTip2(ByVal Text As String, ByVal x As Integer, ByVal y As Integer, ByVal time As Integer)
        Dim graphics As Graphics
        Dim size, usedsize As SizeF
        Dim measureFont As New Font("Ariel", 8, FontStyle.Regular)
        graphics = CreateGraphics()
        size = graphics.MeasureString(Text, measureFont)
        'Multiple lines?
        Dim lines As String() = Text.Split(vbCrLf)
        If lines.Length > 0 Then
            Dim w As Object = 0
            For I As Integer = 0 To lines.Length - 1
                usedsize = graphics.MeasureString(lines(I), measureFont)
                If usedsize.Width > w Then w = usedsize.Width
            Next
            size.Width = w
        End If
        If ToolTip_Connection.Active = True Then
            ToolTip_Connection.Hide(Me)
        End If
        graphics.Dispose()
        measureFont.Dispose()
        ToolTip_Connection.Show(Text, Me, New Point(TSB_ConnectionStatus.Bounds.X - size.Width, y), time)
    End Sub

    Public Sub HideConnectionToolTip()
        ToolTip_Connection.Hide(Me)
    End Sub

    ''' <summary>
    ''' Acts on OTDR-tab toolbar clicks by the clicked item's position in MainToolStrip. Items 0 to
    ''' 3 are open, print, print preview and header. Item 5 opens the panel for the connected
    ''' instrument model. Other positions do nothing here.
    ''' </summary>
    Public Sub OTDR_ToolBarClickHandler(ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If MainToolStrip.Items(0).Equals(e.ClickedItem) Then
            OTDR_ToolBarClick_Open()
        ElseIf MainToolStrip.Items(1).Equals(e.ClickedItem) Then
            OTDR_ToolBarClick_Print()
        ElseIf MainToolStrip.Items(2).Equals(e.ClickedItem) Then
            OTDR_PrintPreview()
        ElseIf MainToolStrip.Items(3).Equals(e.ClickedItem) Then
            OTDR_ToolBarClick_Header()
        ElseIf MainToolStrip.Items(5).Equals(e.ClickedItem) Then
            ' With no instrument connected, the user gets troubleshooting steps and no panel is
            ' created.
            If Connection.Connected = False Then
                Dim message As String = "No instrument connected. Please connect an instrument to the PC via the supplied USB cable to use this feature."
                message &= vbNewLine
                message &= vbNewLine
                message &= "If the instrument is connected follow the steps below:"
                message &= vbNewLine
                message &= "1: Make sure the unit is on and is responding to input. Cycle the power if necessary."
                message &= vbNewLine
                message &= "2: Disconnect and reconnect the USB cable from the instrument. Automatic detection occurs at the moment of physical connection."
                message &= vbNewLine
                message &= "3: Make sure you have installed the FTDI virtual COM port drivers. These can be found online on FTDI's website and are installed with this application."
                message &= vbNewLine
                message &= vbNewLine
                message &= "Also, if the instrument has been disconnect improperly from the PC it may need to be restarted before it will be detected again by this software. Please remember to click on the connection status icon to safely disconnect the instrument from the software before unplugging the cable. Failure to do so may result in an application crash or the inability to connect the instrument again until it is power cycled."

                MessageBox.Show(message, "No Instrument Detected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ' Each model list below is checked on its own, not as an ElseIf. A model that appears
            ' in more than one list therefore opens one panel per matching list.
            If Connection.InstrumentModel = ModelName_0 Or Connection.InstrumentModel = ModelName_0a Or Connection.InstrumentModel = "FIS OVX (OTDR)" Or Connection.InstrumentModel = "FIS OVX-E (OTDR)" Or Connection.InstrumentModel = "PRO-OTDR (OTDR)" Then
                Dim Frm As New frmOTDRVI
                Frm.Show()
            End If

            If Connection.InstrumentModel = ModelName_1 Or Connection.InstrumentModel = ModelName_11 Or Connection.InstrumentModel = "FIS OVP (OTDR)" Or Connection.InstrumentModel = "PRO FBE-300 (OTDR)" Or Connection.InstrumentModel = "ODM OTR-500 (OTDR)" Then
                Dim Frm As New frmOVPVI
                Frm.Show()
            End If

            If Connection.InstrumentModel = ModelName_2 Or Connection.InstrumentModel = "TLS (Tunable Source)" Or Connection.InstrumentModel = "CO-OLS" Then
                Dim Frm As New frmTLSVI
                Frm.Show()
            End If

            If Connection.InstrumentModel = ModelName_3 Or Connection.InstrumentModel = ModelName_10 Then
                Dim Frm As New frmOSAVI
                Frm.Show()
            End If

            If Connection.InstrumentModel = ModelName_12 Or Connection.InstrumentModel = ModelName_14 Or Connection.InstrumentModel = "FIS OVR Bobcat II (OTDR)" Or Connection.InstrumentModel = "PRO OFT-3 v2 (OTDR)" Or Connection.InstrumentModel = "ODM OTR-700 (OTDR)" Or Connection.InstrumentModel = "PPC NT2-210019" Or Connection.InstrumentModel = ModelName_25 Or Connection.InstrumentModel = "FIS OV4" Then
                Dim Frm As New frmOTR700VI
                Frm.Show()
            End If

            If Connection.InstrumentModel = ModelName_13 Or Connection.InstrumentModel = "FIS OSR-80 (OSA)" Or Connection.InstrumentModel = "PRO OFT-DWDM-2" Or Connection.InstrumentModel = "PPC NT2-210018" Then
                Dim Frm As New frm8100VI
                Frm.Show()
            End If

            ' The ElseIf chain matches at most one more name. Its empty branches cover names that
            ' the lists above already handle, so those models do not get a second panel.
            If Connection.InstrumentModel = "OVX (OTDR)" Then
                'OVX VI
                Dim Frm As New frmOTDRVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OVX-E (OTDR)" Then
                'OVX-E VI
                Dim Frm As New frmOTDRVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OTR-500 (OTDR)" Then
                'OTR-500 VI
                Dim Frm As New frmOTDRVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "FTE-7500A (OTDR)" Then
                'FTE-7500A VI
                Dim Frm As New frmOTDRVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OVP (OTDR)" Then
                'OVP
                Dim Frm As New frmOVPVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "FBE-300 (OTDR)" Then
                'FBE-300
                Dim Frm As New frmOVPVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "FTE-7000 (OTDR)" Then
                'FTE-7000
                Dim Frm As New frmOVPVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "CWDM (OSA)" Then
                'CWDM
                Dim Frm As New frmOSAVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OSX (OSA)" Then
                'OSX
                Dim Frm As New frmOSAVI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "TLS (Tunable Source)" Then
                'TLS (Tunable Source): panel is opened by the model list above
            ElseIf Connection.InstrumentModel = "FTE 7000-A (OTDR)" Then
                'FTE 7000-A
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "FTE 7000-A" Then
                'FTE 7000-A
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OTR-700 (OTDR)" Then
                'OTR-700
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OTR-700" Then
                'OTR-700
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OVR Bobcat II (OTDR)" Then
                'Bobcat II
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OVR Bobcat II" Then
                'Bobcat II
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "FTE 5000-A" Then
                'FTE 5000-A
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "OV4" Then
                'OV4
                Dim Frm As New frmOTR700VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "PPC NT2-210019" Then
                'PPC NT2-210019: panel is opened by the model list above
            ElseIf Connection.InstrumentModel = "FTE-8100 (OSA)" Then
                'FTE-8100 (OSA)
                Dim Frm As New frm8100VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "FIS OSR-80 (OSA)" Then
                'FIS OSR-80 (OSA): panel is opened by the model list above
            ElseIf Connection.InstrumentModel = "OFT DWDM-2 (OSA)" Then
                'OFT DWDM-2 (OSA)
                Dim Frm As New frm8100VI
                Frm.Show()
            ElseIf Connection.InstrumentModel = "??? (8100 OSA)" Then
                Dim Frm As New frm8100VI
                Frm.Show()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Opening from the toolbar means choosing a directory for the file list, not a single file.
    ''' </summary>
    Public Sub OTDR_ToolBarClick_Open()
        FileList_SelectDirectory()
    End Sub

    Public Sub OTDR_ToolBarClick_Print()
        OTDR_Print(False, Nothing)
    End Sub

    Public Sub OTDR_ToolBarClick_PrintPreview()

    End Sub

    ''' <summary>
    ''' Opens the header editor only when a primary trace exists and has both a header and a file
    ''' path. A warning is shown only for the missing-trace case; the other two cases exit silently.
    ''' </summary>
    Public Sub OTDR_ToolBarClick_Header()
        If OTDR.Graph.PrimaryTrace Is Nothing Then
            MessageBox.Show(My.Resources.str_No_trace_loaded, My.Resources.str_Warning, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If OTDR.Graph.PrimaryTrace.Header Is Nothing Then Exit Sub
        If OTDR.Graph.PrimaryTrace.FilePath Is Nothing Then Exit Sub
        Form_TelcordiaHeaderEditor.Show()
    End Sub

    Public Sub OTDR_ToolBarClick_VI()

    End Sub

    ''' <summary>
    ''' Each loss-mode handler writes its mode name to My.Settings.LossMode and checks only its own
    ''' button. It then refreshes the cursors, the graph and the measurement tab. The setting is
    ''' written before those calls, so whatever they read from it sees the new mode.
    ''' </summary>
    Public Sub OTDR_ToolBarClick_LossMode_Hide(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_LossMode_Hide.Click
        My.Settings.LossMode = "DbPerKm"
        TSB_LossMode_Hide.CheckState = CheckState.Checked
        TSB_LossMode_Splice.CheckState = CheckState.Unchecked
        TSB_LossMode_LSA.CheckState = CheckState.Unchecked

        'Do Loss Calculations
        OTDR.Graph.Refresh_Cursors()
        OTDR.Graph.GraphControl.Refresh()
        OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
    End Sub

    Public Sub OTDR_ToolBarClick_LossMode_Splice(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_LossMode_Splice.Click
        My.Settings.LossMode = "Splice"
        TSB_LossMode_Hide.CheckState = CheckState.Unchecked
        TSB_LossMode_Splice.CheckState = CheckState.Checked
        TSB_LossMode_LSA.CheckState = CheckState.Unchecked

        'Do Loss Calculations
        OTDR.Graph.Refresh_Cursors()
        OTDR.Graph.GraphControl.Refresh()
        OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
    End Sub

    Public Sub OTDR_ToolBarClick_LossMode_LSA(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_LossMode_LSA.Click
        My.Settings.LossMode = "LSA"
        TSB_LossMode_Hide.CheckState = CheckState.Unchecked
        TSB_LossMode_Splice.CheckState = CheckState.Unchecked
        TSB_LossMode_LSA.CheckState = CheckState.Checked

        'Do Loss Calculations
        OTDR.Graph.Refresh_Cursors()
        OTDR.Graph.GraphControl.Refresh()
        OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
    End Sub

    ''' <summary>
    ''' Applies an entered dB offset to the primary trace by shifting the plotted points by the
    ''' difference from the old offset. Nothing is reloaded. Keys other than Enter do nothing.
    ''' </summary>
    Public Sub OTDR_ToolBarClick_DBOffset(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TSB_DBOffset_Box.KeyDown, TSB_DBOffset_Box.KeyUp
        ' Mono's drop-down takes Enter (it closes) before the box's KeyDown, so Enter applies on its
        ' KeyUp too; where KeyDown came first, the KeyUp finds the offset already set and exits.

        If OTDR.Graph.GraphControl.GraphPane.CurveList.Count = 0 Then
            ' With no curves plotted, every key press is suppressed, so the box accepts no typing
            ' until a trace is on the graph.
            e.SuppressKeyPress = True
            Exit Sub
        End If

        If e.KeyCode = Keys.Enter Then
            Dim NewOffset As Single
            Dim DeltaOffset As Single
            Try
                ' A non-numeric entry shows a message and leaves the current offset and points
                ' unchanged.
                NewOffset = CSng(TSB_DBOffset_Box.Text)
            Catch ex As Exception
                MessageBox.Show(My.Resources.str_Please_enter_only_numbers_in_the_offset_field)
                Exit Sub
            End Try

            ' An entry of 0 matches the empty first case and goes on to reset the offset to zero.
            ' Any other entry equal to the current offset matches the second case and exits,
            ' because there is nothing to shift.
            Select Case NewOffset
                Case 0

                Case 0, CSng(OTDR.Graph.PrimaryTrace.dBOffset)
                    Exit Sub
            End Select

            ' Only the change is added to the points. For example, a current offset of 2.5 and an
            ' entry of 4 add 1.5 to each Y value.
            DeltaOffset = NewOffset - CSng(OTDR.Graph.PrimaryTrace.dBOffset)

            OTDR.Graph.PrimaryTrace.dBOffset = NewOffset
            TSB_DBOffset_Box.Text = NewOffset

            ' The primary trace's curve is looked up in CurveList by its file path, which serves
            ' as the curve label.
            For i As Integer = 0 To OTDR.Graph.GraphControl.GraphPane.CurveList(OTDR.Graph.PrimaryTrace.FilePath).Points.Count - 1
                OTDR.Graph.GraphControl.GraphPane.CurveList(OTDR.Graph.PrimaryTrace.FilePath).Points(i).Y += DeltaOffset
            Next
            For Each Curve As CurveItem In OTDR.Graph.GraphControl.GraphPane.CurveList
                ' Curves whose label, minus its last character, is "EventMarkerType" (for example
                ' "EventMarkerType3") are event markers. They get the same shift so they stay on
                ' the moved trace.
                If Curve.Label.Text.Substring(0, Curve.Label.Text.Length - 1) = "EventMarkerType" Then
                    For i As Integer = 0 To Curve.NPts - 1
                        Curve.Points(i).Y += DeltaOffset
                    Next
                End If
            Next
            OTDR.Graph.Refresh()
            OTDR.Map.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each unit handler ignores a click on the unit already in use. Otherwise it converts from the
    ''' current unit through ChangeDistanceUnit.
    ''' </summary>
    Public Sub OTDR_ToolBarClick_UnitKM(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Unit_Km.Click
        Dim prestate As UoM.Unit = UoM.GetCurrent()
        If prestate = UoM.Unit.KILOMETERS Then
            Exit Sub
        End If
        ChangeDistanceUnit(prestate, UoM.Unit.KILOMETERS)
    End Sub

    Public Sub OTDR_ToolBarClick_UnitKF(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Unit_Kf.Click
        Dim prestate As UoM.Unit = UoM.GetCurrent()
        If prestate = UoM.Unit.KILOFEET Then
            Exit Sub
        End If
        ChangeDistanceUnit(prestate, UoM.Unit.KILOFEET)

    End Sub

    Public Sub OTDR_ToolBarClick_UnitMI(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Unit_Mi.Click
        Dim prestate As UoM.Unit = UoM.GetCurrent()
        If prestate = UoM.Unit.MILES Then
            Exit Sub
        End If
        ChangeDistanceUnit(prestate, UoM.Unit.MILES)
    End Sub

    ''' <summary>
    ''' Trace X values are held in the display unit, so each loaded trace is rescaled from prestate
    ''' to newUnit. Its DistanceUnit stays the file's own, which a save writes back with the file's
    ''' distances. Event distances stay in km; the menus, graph, map and tabs are then redrawn in
    ''' newUnit, and the summary shows the trace's own pass/fail again.
    ''' </summary>
    Public Sub ChangeDistanceUnit(ByVal prestate As UoM.Unit, ByVal newUnit As UoM.Unit)
        ' The factor is taken before UoM.SetTo, while prestate is still the current unit. It is
        ' applied once to every X value, so calling this with prestate equal to newUnit would only
        ' work if the factor for that case is 1.
        Dim Factor As Double = UoM.GetScaleFactor(prestate, newUnit)
        UoM.SetTo(newUnit)
        TSB_Unit_Km.Checked = (newUnit = UoM.Unit.KILOMETERS)
        TSB_Unit_Kf.Checked = (newUnit = UoM.Unit.KILOFEET)
        TSB_Unit_Mi.Checked = (newUnit = UoM.Unit.MILES)
        ' Every loaded trace is rescaled, not only the primary one, so overlaid traces stay
        ' aligned on the shared X axis.
        For Each Trace As OTDR_Trace_Class In OTDR.Graph.LoadedTraces
            For Each Point As PointPair In Trace.ZedGraph.PointList
                Point.X *= Factor
            Next
        Next
        If OTDR.Graph.PrimaryTrace Is Nothing Then Exit Sub
        ' The graph rebuilds its event markers itself only while one trace is loaded.
        OTDR.Graph.AddEventMarkers(OTDR.Graph.PrimaryTrace)
        OTDR.MeasurementTab.UpdateFromTrace(OTDR.Graph.PrimaryTrace)
        OTDR.Refresh()
        ' Pass/fail is recomputed before the summary tab refreshes, so the summary shows the fresh
        ' result.
        OTDR.Graph.PrimaryTrace.DeterminePassFail()
        OTDR.SummaryTab.Refresh()
    End Sub

    ''' <summary>
    ''' Each zoom button passes the same factor as both arguments to ChangeZoom.
    ''' </summary>
    Public Sub OTDR_ToolBarClick_Zoom1x(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Zoom_1x.Click
        ChangeZoom(1, 1)
    End Sub

    Public Sub OTDR_ToolBarClick_Zoom2x(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Zoom_2x.Click
        ChangeZoom(2, 2)
    End Sub

    Public Sub OTDR_ToolBarClick_Zoom4x(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Zoom_4x.Click
        ChangeZoom(4, 4)
    End Sub

    Public Sub OTDR_ToolBarClick_Zoom8x(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Zoom_8x.Click
        ChangeZoom(8, 8)
    End Sub

    Public Sub OTDR_ToolBarClick_Zoom16x(ByVal sender As Object, ByVal e As EventArgs) Handles TSB_Zoom_16x.Click
        ChangeZoom(16, 16)
    End Sub

    ''' <summary>
    ''' Routes a main toolbar click by tab: 0 goes to OTDR, 1 to OSA and 2 to LTS. Clicks made while
    ''' any other tab is selected are ignored.
    ''' </summary>
    Public Sub MainToolBarClickHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles MainToolStrip.ItemClicked
        If Tab_Control.SelectedIndex = 0 Then
            OTDR_ToolBarClickHandler(e)
        ElseIf Tab_Control.SelectedIndex = 1 Then
            OSA_ToolBarClickHandler(e)
        ElseIf Tab_Control.SelectedIndex = 2 Then
            LTS_ToolBarClickHandler(e)
        End If

    End Sub

    Public Sub Menu_Features_FileTransfer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Features_FileTransfer.Click
        File_Selection_Interface.Show()
    End Sub

    ''' <summary>
    ''' Deletes the stored report logo if one exists. The success message appears either way,
    ''' including when there was no logo to remove.
    ''' </summary>
    Public Sub Menu_Features_ClearReportLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Features_ClearReportLogo.Click
        Dim destPath As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo")
        If System.IO.File.Exists(destPath) = True Then
            System.IO.File.Delete(destPath)
        End If
        MessageBox.Show(My.Resources.str_Success, My.Resources.str_Success, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Sub Menu_Features_IDGenerator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Features_IDGenerator.Click
        Dim Frm As New Form_Fiber_ID_Generation
        Frm.Show()
    End Sub

    Public Sub Menu_Features_ReportLogo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Features_ReportLogo.Click
        OpenFileDialog1.InitialDirectory = My.Settings.FileDirectory
        ' The filter lists the image extensions first and then all files, so any file can be
        ' picked; the Bitmap test below rejects files that are not images.
        OpenFileDialog1.Filter = My.Resources.str_Image_Files & "|*.bmp;*.png;*.jpg;*.jpeg;|All Files|*.*"
        OpenFileDialog1.FileName = ""

        Dim Bml As Bitmap
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            'File Opened

            'Test if we have an image
            Try
                ' Loading the file as a Bitmap checks that it is a readable image. It is disposed
                ' at once so the file is not left open before it is copied.
                Bml = New Bitmap(OpenFileDialog1.FileName)
                Bml.Dispose()
            Catch ex As Exception
                MessageBox.Show(ex.Message, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            ' The logo folder under My Documents is created on first use, because File.Copy needs
            ' the destination directory to exist.
            If System.IO.Directory.Exists(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo")) Then

            Else
                System.IO.Directory.CreateDirectory(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo"))
            End If
            Dim destPath As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo")
            ' File.Copy without an overwrite flag fails if the destination exists, so any earlier
            ' logo is deleted first. The copy keeps the fixed name "logo" whatever the source
            ' extension was.
            If System.IO.File.Exists(destPath) = True Then
                System.IO.File.Delete(destPath)
            End If
            System.IO.File.Copy(OpenFileDialog1.FileName, destPath)
        End If
    End Sub

    ''' <summary>
    ''' Starts the simulator executable from the application folder and passes it the current port
    ''' name. It releases the port first and keeps this window minimized until the simulator exits.
    ''' </summary>
    Public Sub Menu_Features_Simulator_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Features_Simulator.Click
        Dim SimulatorProcess As New Process
        Dim SimulatorPath As String = Application.StartupPath
        ' The port name is read before Disconnect runs, and it is then handed to the simulator as
        ' its command-line argument.
        Dim Port As String = Connection.PortName
        SimulatorPath &= "\sim.exe"
        If System.IO.File.Exists(SimulatorPath) = False Then
            MessageBox.Show(My.Resources.str_Could_not_find_the_simulator_files, My.Resources.str_Error, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        'Close the connection if it exists.
        If SerialPort1 IsNot Nothing AndAlso SerialPort1.IsOpen Then
            ' If the port is still open, one byte is written to it before the connection is torn
            ' down.
            SerialPort1.Write(New Byte() {100}, 0, 1)
        End If
        Disconnect(False)


        SimulatorProcess = Process.Start(SimulatorPath, Port)


        ' Waits up to 1000 ms for the simulator to be ready for input before this window is
        ' minimized.
        SimulatorProcess.WaitForInputIdle(1000)
        Me.WindowState = FormWindowState.Minimized
        ' DoEvents lets the minimize take effect before the polling loop below starts.
        My.Application.DoEvents()
        ' The loop polls HasExited until the simulator closes; the window is restored only after
        ' that.
        Do While True
            If SimulatorProcess.HasExited Then
                Exit Do
            End If
        Loop
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Each analysis-mode handler saves its choice at once, refreshes the file list and reloads the
    ''' primary trace, so the displayed analysis matches the new mode.
    ''' </summary>
    Public Sub Menu_Settings_AnalysisMode_Certification_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Settings_AnalysisMode_Certification.Click
        My.Settings.AnalysisMode_Certification = True

        Menu_Settings_AnalysisMode_Certification.CheckState = CheckState.Checked
        Menu_Settings_AnalysisMode_TroubleShooting.CheckState = CheckState.Unchecked

        My.Settings.Save()

        FileList_Refresh()

        OTDR.ReloadPrimaryTrace()
    End Sub

    Public Sub Menu_Settings_AnalysisMode_TroubleShooting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Settings_AnalysisMode_TroubleShooting.Click
        My.Settings.AnalysisMode_Certification = False

        Menu_Settings_AnalysisMode_Certification.CheckState = CheckState.Unchecked
        Menu_Settings_AnalysisMode_TroubleShooting.CheckState = CheckState.Checked

        My.Settings.Save()

        FileList_Refresh()

        OTDR.ReloadPrimaryTrace()
    End Sub

    ''' <summary>
    ''' Both cursor-snap handlers only store the choice and save the settings; the graph's
    ''' left-click behaviour reads the stored value.
    ''' </summary>
    Public Sub Menu_Settings_GraphCursorSnap_ClickOnce_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Settings_GraphCursorSnap_ClickOnce.Click
        My.Settings.GraphLeftClickSnap = True

        Menu_Settings_GraphCursorSnap_ClickOnce.CheckState = CheckState.Checked
        Menu_Settings_GraphCursorSnap_ClickHold.CheckState = CheckState.Unchecked

        My.Settings.Save()
    End Sub

    Public Sub Menu_Settings_GraphCursorSnap_ClickHold_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_Settings_GraphCursorSnap_ClickHold.Click
        My.Settings.GraphLeftClickSnap = False

        Menu_Settings_GraphCursorSnap_ClickOnce.CheckState = CheckState.Unchecked
        Menu_Settings_GraphCursorSnap_ClickHold.CheckState = CheckState.Checked

        My.Settings.Save()
    End Sub

    '"File -> Open"
    Public Sub Menu_File_Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_File_Open.Click
        OTDR_ToolBarClick_Open()
    End Sub

    'Common "Print" menu button.
    Public Sub Menu_File_Print_Click(sender As Object, e As EventArgs) Handles Menu_File_Print.Click
        Print()
    End Sub

    'Common "Print Preview" menu button.
    Public Sub Menu_File_PrintPreview_Click(sender As Object, e As EventArgs) Handles Menu_File_PrintPreview.Click
        PrintPreview()
    End Sub

    '"File -> Print Batch"
    Public Sub Menu_File_PrintBatch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Menu_File_PrintBatch.Click
        OTDR_PrintBatch()
    End Sub

    'General export menu.
    Public Sub Menu_File_Export_CSV(sender As Object, e As EventArgs) Handles Menu_File_ExportCSV.Click
        Select Case Tab_Control.SelectedIndex
            Case 0

            Case 1

            Case 2
                LTS_ExportCSV()
        End Select
    End Sub

    ''' <summary>
    ''' Saving is shared by the menu item and the toolbar button. A cancelled dialog writes nothing.
    ''' </summary>
    Public Sub TLS_SaveAs_Click(sender As Object, e As EventArgs) Handles Menu_File_SaveScript.Click, TSB_TLS_SaveAsButton.Click
        SaveFileDialog1.DefaultExt = ".tls"
        SaveFileDialog1.Filter = "TLS Script File|*.tls"
        SaveFileDialog1.InitialDirectory = My.Settings.FileDirectory

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            SaveScripts(SaveFileDialog1.FileName)
        Else
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Loading is shared by the menu item and the toolbar button, and LoadScripts runs only when
    ''' the dialog returns OK.
    ''' </summary>
    Public Sub TLS_Load_Click(sender As Object, e As EventArgs) Handles Menu_File_LoadScript.Click, TSB_TLS_LoadButton.Click
        OpenFileDialog1.DefaultExt = ".tls"
        OpenFileDialog1.Filter = "TLS Script File|*.tls"
        OpenFileDialog1.InitialDirectory = My.Settings.FileDirectory

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            LoadScripts(OpenFileDialog1.FileName)
        Else
            Exit Sub
        End If

    End Sub

End Class
