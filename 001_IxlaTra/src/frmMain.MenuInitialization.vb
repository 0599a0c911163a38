' Sets up and tears down the main form, rebuilds the menu and toolbar for the selected tab, and
' runs a macrobend comparison between two loaded OTDR traces. AfterMainLoad_Handle runs once from
' a timer tick after the form loads; it restores connection defaults, the last script, the units
' and the download folder, then starts the connection timer. frmMain_Closing saves settings, waits
' for the file-list worker, stops the connection thread and releases the serial port. Tab changes
' call MenuBar_Update and ToolBar_Update, which clear both strips and let the OTDR, OSA or LTS
' routine refill them from items prepared by InitializeMenus. MacroBendAnalysis_Telcordia pairs
' events of two SOR files by data point index and writes losses above the macrobend threshold into
' a copy of the longer-wavelength file.
Imports System.Math
Imports System.IO
Imports System.IO.Ports
Imports System.ComponentModel.ComponentResourceManager
Imports System.Threading

Imports Microsoft.VisualBasic.FileIO
Imports IxlaTra.Telcordia_SR4731_File
Imports IxlaTra.Telcordia_SR4731_File.TelcordiaKeyEventsBlock

Imports ZedGraph

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Startup"
	'This subroutine handles everything that must occur after the main form is loaded.
	Public Sub AfterMainLoad_Handle(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainLoadTimer.Tick
		' Stopping and disposing the timer on its first tick makes this handler run exactly once
		' per application start.
		MainLoadTimer.Stop()
		MainLoadTimer.Dispose()
		SplashScreen.Close()
		Me.BringToFront()

		' The connection always starts out marked as disconnected with fixed port and baud values,
		' whatever was used in the previous session.
		Connection.Connected = False
		Connection.PortName = "COM1" 'temp testing value
		Connection.BaudRate = 115200 'temp testing value

		' Takes a snapshot of the serial port names present at startup and keeps it in the form's
		' shared state.
		PortNamesListSave = IO.Ports.SerialPort.GetPortNames()

		' The script file is looked for next to the executable; when it is absent, startup goes on
		' with no script loaded.
		LastScriptPath = Application.StartupPath & "\last_script.txt"
		If (File.Exists(LastScriptPath)) Then
			LoadScripts(LastScriptPath)
		End If

		' The default test standards are set up before the unit handlers and the connection timer
		' start.
		InitializeDefaultTestStandards()

		'Assign Events if flag is set
		If My.Settings.Units = UoM.Unit.KILOFEET Then OTDR_ToolBarClick_UnitKF(0, New System.EventArgs)
		' Calling the toolbar click handlers directly reuses their code for switching units. When
		' the saved unit is neither kilofeet nor miles, neither handler runs and the existing unit
		' selection is kept.
		If My.Settings.Units = UoM.Unit.MILES Then OTDR_ToolBarClick_UnitMI(0, New System.EventArgs)

		'Downloads folder initialization.
		If My.Settings.FirstRun = False Then
			' The folder check runs only when FirstRun is False. Any exception while checking or
			' creating the folder, such as a bad path or a denied permission, switches to
			' BrandedDownloadFolder and sets FirstRun back to True.
			Try
				' The empty branch means an existing folder is used as it is.
				If Directory.Exists(My.Settings.FileDirectory) Then

				Else
					' CreateDirectory also creates any missing parent folders of the configured
					' path.
					Directory.CreateDirectory(My.Settings.FileDirectory)
				End If
			Catch ex As Exception
				' Only the setting changes here; the fallback folder itself is not created in this
				' handler.
				My.Settings.FileDirectory = BrandedDownloadFolder
				My.Settings.FirstRun = True
			End Try
		End If

		'This timer is used after resume to reset the master borland status if needed.
		'This timer does not terminate, ever.
		ConnectionManagerTimer.Start()

		'This little hack allows us to control the dock setting of panels, which is inaccessible during form load due to limitations of .NET and winforms
		ResizeApplication()

		'If this is a test version of the software, display message
		Try
			' Any exception raised while reading the flag or showing the warning is caught and
			' ignored, so startup finishes either way.
			If TestVersion = True Then
				MessageBox.Show(My.Resources.str_TestVersionWarning, My.Resources.str_Warning)
			End If
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' This Event Handler Runs after the form is closing. 
	''' It is mainly used for graceful closing of some timers and file streams.
	''' </summary>
	Public Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Settings are saved first, so they are written even if a later shutdown step throws.
		My.Settings.Save()

		' CancelAsync only requests cancellation, so the worker stays busy until its DoWork
		' returns.
		If BackgroundWorker_UpdateFileList.IsBusy = True Then
			BackgroundWorker_UpdateFileList.CancelAsync()
			' DoEvents keeps processing window messages while the worker finishes, because the
			' worker's completion is delivered on this UI thread. A plain blocking wait here would
			' keep IsBusy True forever.
			While BackgroundWorker_UpdateFileList.IsBusy = True
				My.Application.DoEvents()
			End While
		End If

		' The connection thread is created elsewhere, so it may still be Nothing if no connection
		' was ever started.
		If ConnectionManagerThread IsNot Nothing Then
			If Connection.Connected = True Then
				' While connected, a single byte with value 4 is sent to the instrument before the
				' manager thread is stopped.
				SerialPort1.Write(New Byte() {4}, 0, 1)
			End If

			If ConnectionManagerThread.IsAlive = True Then
				' Abort stops the connection manager thread at whatever point it has reached.
				ConnectionManagerThread.Abort()
			End If
		End If

		' "And" evaluates both operands, and the block runs only when both the port and
		' SafeBaseStream are set.
		If (SerialPort1 IsNot Nothing) And (SafeBaseStream IsNot Nothing) Then
			' An open port is closed normally. When the port is not open, the finalizer of the
			' stored base stream is suppressed instead.
			If SerialPort1.IsOpen = True Then
				SerialPort1.Close()
			ElseIf SafeBaseStream IsNot Nothing Then
				GC.SuppressFinalize(SafeBaseStream)
			End If
			' Both references are cleared together so no later code on this form reuses the
			' released port or stream.
			SerialPort1 = Nothing
			SafeBaseStream = Nothing
		End If
	End Sub

#End Region

#Region "Menu"

''' <summary>
''' Whenever user changes panel, menubar and toolbar should be refreshed.
''' </summary>
Public Sub Tab_Control_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles Tab_Control.Selected
		' Layout stays frozen while both strips are emptied and refilled, so the form redraws once
		' in ResumeLayout rather than after each item.
		Me.SuspendLayout()
		'This pair of subs attempts to facilitate flicker free scaling by freezing the form while the menu items and toolbar items are rearranged by adding/removing connection status
		MenuBar_Update()
		ToolBar_Update()
		' After the menus are rebuilt, the file list is refreshed for the newly selected tab.
		FileList_Refresh()
		Me.ResumeLayout()
	End Sub
	''' <summary>
	''' Tab index 0 draws the OTDR menu, 1 the OSA menu and 2 the LTS menu. Any other index leaves
	''' the menu bar empty after the Clear.
	''' </summary>
	Public Sub MenuBar_Update()
		' Clearing first lets each Draw routine add its full set of items without leaving items
		' from the previous tab behind.
		MainMenu.Items.Clear()
		If Tab_Control.SelectedIndex = 0 Then
			OTDR_DrawMenuBar()
		ElseIf Tab_Control.SelectedIndex = 1 Then
			OSA_DrawMenuBar()
		ElseIf Tab_Control.SelectedIndex = 2 Then
			LTS_DrawMenuBar()
		End If
	End Sub

	''' <summary>
	''' Uses the same tab-index mapping as MenuBar_Update, so the toolbar and the menu bar always
	''' describe the same panel.
	''' </summary>
	Public Sub ToolBar_Update()
		MainToolStrip.Items.Clear()

		If Tab_Control.SelectedIndex = 0 Then
			OTDR_DrawToolBar()
		ElseIf Tab_Control.SelectedIndex = 1 Then
			OSA_DrawToolBar()
		ElseIf Tab_Control.SelectedIndex = 2 Then
			LTS_DrawToolBar()
		End If
	End Sub

	''' <summary>
	''' Prepares the text, images, margins and defaults of every menu and toolbar item once. The
	''' per-tab Draw routines then only add these prepared items to the strips.
	''' </summary>
	Public Sub InitializeMenus()
		'This sub names all the objects and sets primary colors.
		Dim TransparentColor As Color = Color.FromArgb(255, 0, 255)
		' Shared paddings give the setup toolbar items an even spacing. The first file button gets
		' a wider left margin.
		Dim IconToolstripMargin As Padding = New Padding(5, 0, 5, 2)
		Dim IconToolstripStartMargin As Padding = New Padding(10, 0, 0, 2)
		Dim ConnectorToolstripMargin As Padding = New Padding(5, 0, 5, 2)

		'Update the names
		Button_AddEvent.Text = My.Resources.str_Add_Event
		Button_SetEventAsEOF.Text = My.Resources.str_Set_as_End
		Button_EventSetReceive.Text = My.Resources.str_Set_as_Receive_Fiber

		Menu_File.Text = My.Resources.str_File
		Menu_File_Open.Text = My.Resources.str_Open_Folder
		Menu_File_Print.Text = My.Resources.str_Print
		Menu_File_PrintPreview.Text = My.Resources.str_Print_Preview
		Menu_File_PrintBatch.Text = My.Resources.str_Print_Batch
		Menu_File_ExportCSV.Text = My.Resources.str_Export_CSV
		Menu_File_Exit.Text = My.Resources.str_Exit

		Menu_Features_Bidirectional.Text = My.Resources.str_Bi__directional_Analysis
		Menu_Features_MacroBend.Text = My.Resources.str_Macrobend
		Menu_Features_FileTransfer.Text = My.Resources.str_File_Transfer
		Menu_Features_ReportLogo.Text = My.Resources.str_Set_Report_Logo
		Menu_Features_ClearReportLogo.Text = My.Resources.str_Clear_Report_Logo

		Menu_Tools.Text = My.Resources.str_Tools
		Menu_Tools_Download.Text = My.Resources.str_Download_Files
		Menu_Tools_SetDirectory.Text = My.Resources.str_Set_OTDR_File_Directory
		Menu_Tools_Connect.Text = My.Resources.str_Connect_to_Instrument

		Menu_Help.Text = My.Resources.str_Help
		Menu_Help_7000AFirmwareUpdate.Text = My.Resources.str_Firmware_Upgrade
		Menu_Help_LoadResourceFiles.Text = My.Resources.str_Upload_Resource_Files
		Menu_Help_About.Text = My.Resources.str_About
		' These two captions are fixed English text, unlike the resource strings used for the
		' other menu items.
		Menu_Help_Tutorial.Text = "Show Dynamic Help Window"
		Menu_Help_Help.Text = "Manual"

		'File Toolbar
		TSB_Open.Margin = IconToolstripStartMargin
		TSB_Open.Image = My.Resources.FolderOpen
		' Pixels in the icons that have this magenta colour are drawn as transparent.
		TSB_Open.ImageTransparentColor = TransparentColor
		TSB_Open.ToolTipText = My.Resources.str_Select_File_Directory

		TSB_Print.Image = My.Resources.Printer
		TSB_Print.ImageTransparentColor = TransparentColor
		TSB_Print.ToolTipText = My.Resources.str_Print_Report

		TSB_PrintPreview.Image = My.Resources.PrintPreviewIcon
		TSB_PrintPreview.ImageTransparentColor = TransparentColor
		' Print preview gets an empty tooltip.
		TSB_PrintPreview.ToolTipText = ""

		TSB_Header.Image = My.Resources.HeaderIcon
		TSB_Header.ImageTransparentColor = TransparentColor
		TSB_Header.ToolTipText = My.Resources.str_View_slash_Edit_Primary_Trace_Header


		'Connection Toolbar
		TSB_Connect.Image = My.Resources.ConnectIcon
		TSB_Connect.ImageTransparentColor = TransparentColor
		TSB_Connect.ToolTipText = My.Resources.str_Start_VI__Instrument_not_connected


		TSB_Download.Image = My.Resources.DownloadIcon
		TSB_Download.ImageTransparentColor = TransparentColor


		'LTS Specific

		TSB_DownloadLTS.Image = My.Resources.LTSMemDump
		' This colour has the same RGB value as TransparentColor, written here with an explicit
		' alpha of 255.
		TSB_DownloadLTS.ImageTransparentColor = Color.FromArgb(255, 255, 0, 255)
		TSB_DownloadLTS.ToolTipText = "Download LTS-1500 Files"


		TSB_Upload.Image = My.Resources.UploadIcon
		TSB_Upload.ImageTransparentColor = TransparentColor

		'These toolbars are for OTDR and OSA setup

		TSB_IOR.Margin = IconToolstripMargin
		TSB_IOR.Text = "IOR"
		' This second margin assignment replaces the IconToolstripMargin set just above, so the
		' IOR button uses Padding(2, 1, 0, 2).
		TSB_IOR.Margin = New Padding(2, 1, 0, 2)
		' The IOR box is filled with the last saved refractive index. The dropdown shows a prompt
		' line above the box.
		TSB_IOR_Box.Text = My.Settings.IORSave
		TSB_IOR.DropDownItems.Add(My.Resources.str_Enter_New_Index_of_Refraction_)
		TSB_IOR.DropDownItems.Add(TSB_IOR_Box)
		TSB_IOR.ToolTipText = My.Resources.str_Set_Index_of_Refraction

		TSB_LossMode.Margin = IconToolstripMargin
		TSB_LossMode.Text = My.Resources.str_Loss_Mode
		TSB_LossMode.ToolTipText = My.Resources.str_Select_which_loss_measurement_mode_to_use
		TSB_LossMode_Hide.Text = My.Resources.str_2_Point
		TSB_LossMode_Splice.Text = My.Resources.str_Avg_Splice
		TSB_LossMode_LSA.Text = My.Resources.str_LSA_Splice
		TSB_LossMode.DropDownItems.Add(TSB_LossMode_Hide)
		TSB_LossMode.DropDownItems.Add(TSB_LossMode_Splice)
		TSB_LossMode.DropDownItems.Add(TSB_LossMode_LSA)

		' LossMode must be exactly "DbPerKm", "Splice" or "LSA". Any other value leaves no mode
		' checked.
		If My.Settings.LossMode = "DbPerKm" Then
			TSB_LossMode_Hide.CheckState = CheckState.Checked
		ElseIf My.Settings.LossMode = "Splice" Then
			TSB_LossMode_Splice.CheckState = CheckState.Checked
		ElseIf My.Settings.LossMode = "LSA" Then
			TSB_LossMode_LSA.CheckState = CheckState.Checked
		End If

		TSB_DBOffset.Margin = IconToolstripMargin
		TSB_DBOffset.Text = My.Resources.str_dB_Offset
		' The dB offset always starts at 0 and is not restored from settings.
		TSB_DBOffset_Box.Text = "0"
		TSB_DBOffset.DropDownItems.Add(My.Resources.str_Enter_dB_Offset_Applied_to_Primary_Trace)
		TSB_DBOffset.DropDownItems.Add(TSB_DBOffset_Box)
		TSB_DBOffset.ToolTipText = My.Resources.str_Enter_a_vertical_offset_to_apply_to_the_primary_trace

		TSB_Unit.Margin = IconToolstripMargin
		TSB_Unit.Text = My.Resources.str_Units
		TSB_Unit_Km.Text = My.Resources.str_Kilometers
		TSB_Unit_Kf.Text = My.Resources.str_Kilofeet
		TSB_Unit_Mi.Text = My.Resources.str_Miles
		TSB_Unit.DropDownItems.Add(TSB_Unit_Km)
		TSB_Unit.DropDownItems.Add(TSB_Unit_Kf)
		TSB_Unit.DropDownItems.Add(TSB_Unit_Mi)
		' Kilometers is checked here by default. AfterMainLoad_Handle switches to kilofeet or
		' miles when the saved unit asks for it.
		TSB_Unit_Km.CheckState = CheckState.Checked
		TSB_Unit.ToolTipText = My.Resources.str_Select_whether_to_display_measurements_in_kilometers_or_kilofeet

		TSB_Zoom.Margin = IconToolstripMargin
		TSB_Zoom.Text = My.Resources.str_Zoom
		TSB_Zoom.ToolTipText = My.Resources.str_Select_an_instrument_matched_zoom_level
		' The zoom levels are fixed powers of two from 1x to 16x.
		TSB_Zoom_1x.Text = "1x"
		TSB_Zoom_2x.Text = "2x"
		TSB_Zoom_4x.Text = "4x"
		TSB_Zoom_8x.Text = "8x"
		TSB_Zoom_16x.Text = "16x"
		TSB_Zoom.DropDownItems.Add(TSB_Zoom_1x)
		TSB_Zoom.DropDownItems.Add(TSB_Zoom_2x)
		TSB_Zoom.DropDownItems.Add(TSB_Zoom_4x)
		TSB_Zoom.DropDownItems.Add(TSB_Zoom_8x)
		TSB_Zoom.DropDownItems.Add(TSB_Zoom_16x)

		TSB_ConnectionStatus.DisplayStyle = ToolStripItemDisplayStyle.Image
		TSB_ConnectionStatus.Image = My.Resources.Disconnected
		TSB_ConnectionStatus.ImageTransparentColor = TransparentColor
		' Right alignment keeps the connection indicator at the far end of the toolbar, after the
		' items of whichever tab is drawn.
		TSB_ConnectionStatus.Alignment = ToolStripItemAlignment.Right

		TSB_ConnectionStatus.Margin = ConnectorToolstripMargin
		TSB_ConnectionStatus.ToolTipText = My.Resources.str_Disconnected

		ScaleLabel.TextAlign = ContentAlignment.MiddleRight
		ScaleLabel.Padding = New Padding(20, 1, 0, 2)
		ScaleLabel.Size = New System.Drawing.Size(108, 22)

		' The scale, pass and span boxes all accept at most 5 characters and share the same 35 by
		' 25 size.
		ScaleMinTextBox.MaxLength = 5
		ScaleMinTextBox.TextBoxTextAlign = HorizontalAlignment.Center
		ScaleMinTextBox.BorderStyle = BorderStyle.FixedSingle
		ScaleMinTextBox.Size = New Drawing.Size(35, 25)

		ScaleMaxTextBox.MaxLength = 5
		ScaleMaxTextBox.TextBoxTextAlign = HorizontalAlignment.Center
		ScaleMaxTextBox.BorderStyle = BorderStyle.FixedSingle
		ScaleMaxTextBox.Size = New Drawing.Size(35, 25)

		PassLabel.TextAlign = ContentAlignment.MiddleRight
		PassLabel.Padding = New Padding(20, 0, 0, 0)
		PassLabel.Size = New System.Drawing.Size(86, 22)

		PassMinTextBox.Size = New Drawing.Size(35, 25)
		PassMinTextBox.TextBoxTextAlign = HorizontalAlignment.Center
		PassMinTextBox.BorderStyle = BorderStyle.FixedSingle
		PassMinTextBox.MaxLength = 5

		PassMaxTextBox.Size = New Drawing.Size(35, 25)
		PassMaxTextBox.TextBoxTextAlign = HorizontalAlignment.Center
		PassMaxTextBox.BorderStyle = BorderStyle.FixedSingle
		PassMaxTextBox.MaxLength = 5

		SpanLabel.Size = New System.Drawing.Size(62, 22)
		SpanLabel.Padding = New Padding(20, 0, 0, 0)
		SpanLabel.TextAlign = ContentAlignment.MiddleRight

		SpanBeginTextBox.Size = New Drawing.Size(35, 25)
		SpanBeginTextBox.BorderStyle = BorderStyle.FixedSingle
		SpanBeginTextBox.TextBoxTextAlign = HorizontalAlignment.Center
		SpanBeginTextBox.MaxLength = 5

		SpanEndTextBox.Size = New Drawing.Size(35, 25)
		SpanEndTextBox.BorderStyle = BorderStyle.FixedSingle
		SpanEndTextBox.TextBoxTextAlign = HorizontalAlignment.Center
		SpanEndTextBox.MaxLength = 5

		Seperator.Margin = New Padding(20, 1, 0, 2)

		AutoSizeButton.Size = New System.Drawing.Size(62, 22)
		AutoSizeButton.DisplayStyle = ToolStripItemDisplayStyle.Text
		' CheckOnClick makes AutoSize and PowerTilt toggle buttons that keep their checked state
		' between clicks.
		AutoSizeButton.CheckOnClick = True

		PowerTilt.Size = New System.Drawing.Size(58, 22)
		PowerTilt.Margin = New Padding(2, 1, 0, 2)
		PowerTilt.DisplayStyle = ToolStripItemDisplayStyle.Text
		PowerTilt.CheckOnClick = True

		TSB_TLS_SaveAsButton.Text = "Save Script As"
		TSB_TLS_SaveAsButton.Margin = New Padding(20, 1, 0, 2)

		TSB_TLS_LoadButton.Text = "Load Script"
		TSB_TLS_LoadButton.Margin = New Padding(20, 1, 0, 2)

		TSB_TLS_ClearButton.Text = "Clear Script"
		TSB_TLS_ClearButton.Margin = New Padding(20, 1, 0, 2)

		'
		' Toolbar Strip Items for VOA Default Menubar
		'

		'Jump To Toolbar Strip Label
		TSB_LTS_JumpToLabel.Margin = New Padding(15, 1, 0, 2)

		'Jump To Toolbar Strip TextBox
		TSB_LTS_JumpToTextBox.BorderStyle = BorderStyle.FixedSingle
		TSB_LTS_JumpToTextBox.Width = 40
		' The jump-to box accepts up to 4 characters and starts at file 0.
		TSB_LTS_JumpToTextBox.MaxLength = 4
		TSB_LTS_JumpToTextBox.ToolTipText = "Enter a file number to jump to."
		TSB_LTS_JumpToTextBox.TextBoxTextAlign = HorizontalAlignment.Center
		TSB_LTS_JumpToTextBox.Text = "0"

		'Show Wavelengths
		TSB_LTS_ShowWavelengthsLabel.Margin = New Padding(15, 1, 0, 2)

		'Show Wavelengths Checkboxes
		TSB_LTS_chk850.Text = "850nm"
		TSB_LTS_chk850.CheckOnClick = True
		' All six wavelength toggles start checked, so every wavelength is shown until the user
		' clears one.
		TSB_LTS_chk850.Checked = True
		TSB_LTS_chk850.DisplayStyle = ToolStripItemDisplayStyle.Text
		TSB_LTS_chk850.Margin = New Padding(5, 1, 0, 2)

		TSB_LTS_chk1300.Text = "1300nm"
		TSB_LTS_chk1300.CheckOnClick = True
		TSB_LTS_chk1300.Checked = True
		TSB_LTS_chk1300.DisplayStyle = ToolStripItemDisplayStyle.Text
		TSB_LTS_chk1300.Margin = New Padding(5, 1, 0, 2)

		TSB_LTS_chk1310.Text = "1310nm"
		TSB_LTS_chk1310.CheckOnClick = True
		TSB_LTS_chk1310.Checked = True
		TSB_LTS_chk1310.DisplayStyle = ToolStripItemDisplayStyle.Text
		TSB_LTS_chk1310.Margin = New Padding(5, 1, 0, 2)

		TSB_LTS_chk1490.Text = "1490nm"
		TSB_LTS_chk1490.CheckOnClick = True
		TSB_LTS_chk1490.Checked = True
		TSB_LTS_chk1490.DisplayStyle = ToolStripItemDisplayStyle.Text
		TSB_LTS_chk1490.Margin = New Padding(5, 1, 0, 2)

		TSB_LTS_chk1550.Text = "1550nm"
		TSB_LTS_chk1550.CheckOnClick = True
		TSB_LTS_chk1550.Checked = True
		TSB_LTS_chk1550.DisplayStyle = ToolStripItemDisplayStyle.Text
		TSB_LTS_chk1550.Margin = New Padding(5, 1, 0, 2)

		TSB_LTS_chk1625.Text = "1625nm"
		TSB_LTS_chk1625.CheckOnClick = True
		TSB_LTS_chk1625.Checked = True
		TSB_LTS_chk1625.DisplayStyle = ToolStripItemDisplayStyle.Text
		TSB_LTS_chk1625.Margin = New Padding(5, 1, 0, 2)

		TSB_LTS_ViewLabel.Margin = New Padding(15, 1, 0, 2)

		' The view button starts out labelled with the absolute dBm view.
		TSB_LTS_ViewButton.Text = "Absolute (dBm)"

		' The OTDR menu and toolbar are drawn at the end, after all items are prepared, which
		' matches tab index 0.
		OTDR_DrawMenuBar()
		OTDR_DrawToolBar()

		Me.BackColor = Color.LightBlue
	End Sub

#End Region

#Region "Macro Bend"

	''' <summary>
	''' Takes LoadedTraces(1) and LoadedTraces(2) and compares their key events by data point index.
	''' It collects macrobend faults and inserts each one after the matching event in a copy of the
	''' longer-wavelength file, then saves the copy to a path the user picks.
	''' </summary>
	Public Sub MacroBendAnalysis_Telcordia()
		'Used to check macrobend events against this threshold
		Dim lPassFailThreshMacro = My.Settings.PassFailThreshMacro

		'New fault list for the bidirectional faults.
		Dim Faults As New Collection

		'Two SOR files will be required.
		Dim OTDR1 As OTDR_Trace_Class
		' The two graph traces supply the file paths and wavelengths. The event data itself comes
		' from the SOR files loaded below.
		Dim OTDR2 As OTDR_Trace_Class

		Dim SOR_Primary As Telcordia_SR4731_File
		Dim SOR_Secondary As Telcordia_SR4731_File
		Dim SOR_Result As Telcordia_SR4731_File

		OTDR1 = OTDR.Graph.LoadedTraces(1)
		OTDR2 = OTDR.Graph.LoadedTraces(2)

		'Make the trace with the longer wavelength the primary, the result file is based on it
		If OTDR1.WavelengthInPicometers < OTDR2.WavelengthInPicometers Then
			' Swap example: traces at 1310000 pm and 1550000 pm end up with the 1550 nm trace as
			' OTDR1, so it becomes both the primary trace and the base of the result file.
			Dim tmpOTDR As OTDR_Trace_Class = OTDR2
			OTDR2 = OTDR1
			OTDR1 = tmpOTDR
		End If

		SOR_Primary = New Telcordia_SR4731_File(OTDR1.FilePath)
		SOR_Secondary = New Telcordia_SR4731_File(OTDR2.FilePath)
		' SOR_Result is loaded from the same path as SOR_Primary, so its events start out
		' identical to the primary events. This is what lets each fault find its anchor event by
		' data point index later.
		SOR_Result = New Telcordia_SR4731_File(OTDR1.FilePath)
		SOR_Primary.Load()
		SOR_Secondary.Load()
		SOR_Result.Load()

		'Use SaveFileDialog1 to save the final file
		SaveFileDialog1.Filter = "Telcordia File|*.sor"
		' The dialog opens in the folder of the graph's primary trace.
		SaveFileDialog1.InitialDirectory = Directory.GetParent(OTDR.Graph.PrimaryTrace.FilePath).ToString

		' Cancelling the dialog returns before any analysis runs, so no file is written.
		If SaveFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
			Exit Sub
		End If

		' Changing FilePath here makes the later Save write to the chosen file and not over the
		' primary SOR file.
		SOR_Result.FilePath = SaveFileDialog1.FileName

		'Analyze faults in the primary trace
		Dim FlagFirstEventPair As Boolean = False
		'If there are no events between the primary trace and the back trace, everything will call as a macro


		For n As Integer = 0 To SOR_Primary.KeyEventsBlock.Events.Length - 1

			' Both flags are reset for each primary event. FirstEventPairFlag records whether any
			' secondary event fell within the index window.
			Dim FirstEventPairFlag As Boolean = False
			Dim MacroEventFlag As Boolean = False

			'Checking for a HIGH RISES:
			If SOR_Primary.KeyEventsBlock.Events(n).EventCode(1) = "E" Then
				MacroEventFlag = True
			End If

			'Checking for LOW RISES:
			If SOR_Primary.KeyEventsBlock.Events(n).EventCode(0) = "1" And SOR_Primary.KeyEventsBlock.Events(n).EventCode(1) = "A" Then
				MacroEventFlag = True
			End If

			'Checking for Reflective Events:
			If (SOR_Primary.KeyEventsBlock.Events(n).EventCode(0) = "1" Or SOR_Primary.KeyEventsBlock.Events(n).EventCode(0) = "2") And SOR_Primary.KeyEventsBlock.Events(n).EventReflectance = 0.0 Then
				' With a first code character of "1" or "2", the event is skipped whenever its
				' reflectance is exactly 0.0.
				MacroEventFlag = True
			End If

			'If any of these checks matched, the event is skipped
			If MacroEventFlag = True Then
				Continue For
			End If


			'Otherwise, analyze to see if it is a macro loss event
			For j As Integer = 0 To SOR_Secondary.KeyEventsBlock.Events.Length - 1

				' Events are paired by sample position and not by distance. Because both
				' comparisons are strict, the secondary index must lie within 7 points of the
				' primary index; for a primary index of 100, the window is 93 to 107.
				Dim IndexPrimary As Integer = SOR_Primary.KeyEventsBlock.Events(n).DataPointIndex
				Dim IndexSecondary As Integer = SOR_Secondary.KeyEventsBlock.Events(j).DataPointIndex

				' Only the first secondary event inside the window is used, because each branch
				' below ends the inner loop.
				If IndexSecondary > IndexPrimary - 8 And IndexSecondary < IndexPrimary + 8 Then
					'When a macro event is noticed write down the loss
					FirstEventPairFlag = True

					' EventLoss is divided by 1000 before it is compared with the threshold. The
					' fault loss is multiplied by 1000 again when it is stored.
					Dim MacroLoss1 As Double = SOR_Primary.KeyEventsBlock.Events(n).EventLoss / 1000
					Dim MacroLoss2 As Double = SOR_Secondary.KeyEventsBlock.Events(j).EventLoss / 1000
					Dim MacroLoss3 As Double = MacroLoss1 - MacroLoss2

					' Worked example: a primary loss of 1200 and a secondary loss of 400 give 1.2
					' minus 0.4, which is 0.8. With a threshold of 0.5, a fault is added with
					' EventLoss 800. If the secondary loss is equal or larger, no fault is added
					' for this event.
					If MacroLoss1 > MacroLoss2 Then
						If MacroLoss3 > lPassFailThreshMacro Then
							' Exit For follows once a fault is added, so each primary event gives
							' at most one fault.
							Dim TelcordiaTmpEvent = New TelcordiaKeyEventsBlock.TelcordiaKeyEvent
							' The fault copies the primary event's position, timing, reflectance
							' and markers, so it lands at the same place on the trace.
							TelcordiaTmpEvent.AttenuationCoefficientLeadInFiber = SOR_Primary.KeyEventsBlock.Events(n).AttenuationCoefficientLeadInFiber
							TelcordiaTmpEvent.DataPointIndex = SOR_Primary.KeyEventsBlock.Events(n).DataPointIndex
							TelcordiaTmpEvent.dBPerKm = 0
							TelcordiaTmpEvent.DistanceInKmX1000 = SOR_Primary.KeyEventsBlock.Events(n).DistanceInKmX1000
							' Every macrobend fault gets the event code "0M9999", whichever branch
							' creates it.
							TelcordiaTmpEvent.EventCode(0) = "0"
							TelcordiaTmpEvent.EventCode(1) = "M"
							TelcordiaTmpEvent.EventCode(2) = "9"
							TelcordiaTmpEvent.EventCode(3) = "9"
							TelcordiaTmpEvent.EventCode(4) = "9"
							TelcordiaTmpEvent.EventCode(5) = "9"
							TelcordiaTmpEvent.EventLoss = MacroLoss3 * 1000
							TelcordiaTmpEvent.EventNumber = SOR_Primary.KeyEventsBlock.Events(n).EventNumber
							TelcordiaTmpEvent.EventPropagationTime = SOR_Primary.KeyEventsBlock.Events(n).EventPropagationTime
							TelcordiaTmpEvent.EventReflectance = SOR_Primary.KeyEventsBlock.Events(n).EventReflectance
							TelcordiaTmpEvent.LossMeasurementTechnique(0) = SOR_Primary.KeyEventsBlock.Events(n).LossMeasurementTechnique(0)
							TelcordiaTmpEvent.LossMeasurementTechnique(1) = SOR_Primary.KeyEventsBlock.Events(n).LossMeasurementTechnique(1)
							TelcordiaTmpEvent.MarkerLocations = SOR_Primary.KeyEventsBlock.Events(n).MarkerLocations
							TelcordiaTmpEvent.PassFail = SOR_Primary.KeyEventsBlock.Events(n).PassFail
							TelcordiaTmpEvent.TwoPointLoss = 0
							Faults.Add(TelcordiaTmpEvent)
							Exit For
						Else
							'Get out because a macro compare was made
							Exit For
						End If
					Else
						'Get out because a macro compare was made
						Exit For
					End If

				End If
			Next j

			'The event did not have a corresponding event in back trace.
			If FirstEventPairFlag = False Then

				' A primary event with no partner within the window is judged on its own loss
				' alone.
				Dim tmpEventLoss = SOR_Primary.KeyEventsBlock.Events(n).EventLoss / 1000

				' This branch uses >= while the paired branch uses a strict >, so a loss exactly
				' equal to the threshold counts only here.
				If tmpEventLoss >= lPassFailThreshMacro Then

					Dim TelcordiaTmpEvent = New TelcordiaKeyEventsBlock.TelcordiaKeyEvent
					TelcordiaTmpEvent.AttenuationCoefficientLeadInFiber = SOR_Primary.KeyEventsBlock.Events(n).AttenuationCoefficientLeadInFiber
					TelcordiaTmpEvent.DataPointIndex = SOR_Primary.KeyEventsBlock.Events(n).DataPointIndex
					TelcordiaTmpEvent.dBPerKm = 0
					TelcordiaTmpEvent.DistanceInKmX1000 = SOR_Primary.KeyEventsBlock.Events(n).DistanceInKmX1000
					TelcordiaTmpEvent.EventCode(0) = "0"
					TelcordiaTmpEvent.EventCode(1) = "M"
					TelcordiaTmpEvent.EventCode(2) = "9"
					TelcordiaTmpEvent.EventCode(3) = "9"
					TelcordiaTmpEvent.EventCode(4) = "9"
					TelcordiaTmpEvent.EventCode(5) = "9"
					' Here the stored loss is the primary event's raw EventLoss, not a difference
					' between the two traces.
					TelcordiaTmpEvent.EventLoss = SOR_Primary.KeyEventsBlock.Events(n).EventLoss
					TelcordiaTmpEvent.EventNumber = SOR_Primary.KeyEventsBlock.Events(n).EventNumber
					TelcordiaTmpEvent.EventPropagationTime = SOR_Primary.KeyEventsBlock.Events(n).EventPropagationTime
					TelcordiaTmpEvent.EventReflectance = SOR_Primary.KeyEventsBlock.Events(n).EventReflectance
					TelcordiaTmpEvent.LossMeasurementTechnique(0) = SOR_Primary.KeyEventsBlock.Events(n).LossMeasurementTechnique(0)
					TelcordiaTmpEvent.LossMeasurementTechnique(1) = SOR_Primary.KeyEventsBlock.Events(n).LossMeasurementTechnique(1)
					TelcordiaTmpEvent.MarkerLocations = SOR_Primary.KeyEventsBlock.Events(n).MarkerLocations
					TelcordiaTmpEvent.PassFail = SOR_Primary.KeyEventsBlock.Events(n).PassFail
					TelcordiaTmpEvent.TwoPointLoss = 0
					Faults.Add(TelcordiaTmpEvent)
				End If


			End If

		Next n

		' Insert each macro bend event after the matching event of the result file.

		For o As Integer = 1 To Faults.Count

			' VB Collection indices start at 1, which is why o runs from 1 to Count.
			Dim CurrentItem As TelcordiaKeyEventsBlock.TelcordiaKeyEvent = Faults(o)
			Dim CurrentIndexValue = CurrentItem.DataPointIndex

			For p As Integer = 0 To SOR_Result.KeyEventsBlock.Events.Length - 1

				' The anchor is the first result event with the same data point index. A fault
				' whose index matches no result event is never inserted.
				If CurrentIndexValue = SOR_Result.KeyEventsBlock.Events(p).DataPointIndex Then
					' The fault goes directly after its anchor event. Stopping the search right
					' after the insert means each fault is inserted once.
					SOR_Result.KeyEventsBlock.Insert(p + 1, CurrentItem)
					Exit For
				End If

			Next p

		Next o

		' The result file is written to the path chosen in the save dialog. The primary and
		' secondary files are only read.
		SOR_Result.Save()

	End Sub

#End Region


End Class
