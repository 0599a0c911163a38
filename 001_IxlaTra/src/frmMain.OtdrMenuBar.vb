' Part of the main form: converts a raw instrument byte image into a bracketed-tag text trace
' file, builds the menu bar and toolbar, converts a BRR value to a baud rate, and applies a new
' graph zoom. The trace conversion reads fixed byte offsets from the array it is given and writes
' the output file in one pass. The menu and toolbar builders reuse item fields held by the form
' and add them to their parent collections. Menu state comes from My.Settings and from
' Connection.Connected at the moment of drawing. ChangeZoom writes into OTDR.Graph and then
' refreshes the graph, the map and the vertical scrollbar.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports MyToolbox
Imports System.IO.Ports
Imports ZedGraph
Imports Ionic.Zip
Imports IxlaTra.BatchTestDB

Partial Public Class frmMain
	Inherits Form

	''' <summary>
	''' Saves the file supplied to the path selected in Save-As format.
	''' </summary>
	Public Sub SaveOTDRFileFromOVXInstrumentFile(NewFilePath As String, FileData() As Byte)
		' FileData is laid out as 4064 big-endian 16-bit samples in bytes 0 to 8127, then 16 name
		' bytes at 8128 to 8143, then header fields at 8144 to 8160. It must hold at least 8161
		' bytes; a shorter array throws IndexOutOfRangeException partway through, after the output
		' file has already been created.
		Dim Trace As New NXGNTrace8k
		Dim OutputStream As New StreamWriter(NewFilePath, False) With {.NewLine = vbCrLf} ' the reader (MyGetParam) skips CR LF after each key
		Dim Counter_1 As UInt16
		Dim Counter_2 As UInt16
		Dim NameBuffer(18) As Byte ' the 16 name bytes and 3 zeros, for a full stop in the last places
		Dim Name As String
		Dim PulseWidth As String
		Dim Converter As New System.Text.ASCIIEncoding
		Dim FiberName As String = "Error"
		' Each sample is read high byte first into the UInt16. For example, bytes 18 and 52 give
		' 18 × 256 + 52 = 4660. The shift cannot overflow because the value starts as a single
		' byte.
		For Counter_1 = 0 To 4063
			Counter_2 = FileData(Counter_1 * 2)
			Counter_2 = Counter_2 << 8
			Counter_2 = Counter_2 Or FileData(Counter_1 * 2 + 1)
			Trace.Data(Counter_1) = Counter_2
		Next
		For Counter_1 = 0 To 15
			NameBuffer(Counter_1) = FileData(Counter_1 + 8128)
		Next
		' The name is decoded from exactly 16 bytes. ASCIIEncoding turns bytes above 127 into "?"
		' and keeps zero bytes as NUL characters, so the written name can carry trailing NULs.
		Name = Converter.GetString(NameBuffer, 0, 16)
		' FiberName takes the three bytes after the first byte 46, the ASCII full stop, zeros past
		' the name's end. With no full stop in the name it stays "Error".
		For Counter_1 = 0 To 15
			' For example, the name bytes "FIBER.A12" give FiberName "A12". If the full stop is at
			' index 14, the third character comes from NameBuffer(17), which is 0, so FiberName
			' ends in a NUL character.
			If NameBuffer(Counter_1) = 46 Then FiberName = ChrW(NameBuffer(Counter_1 + 1)) & ChrW(NameBuffer(Counter_1 + 2)) & ChrW(NameBuffer(Counter_1 + 3)) : Exit For
		Next
		Rem Transfer data
		Trace.Laser = FileData(8144)
		' Laser, IOR, Averages, CurrentAverage and ZeroOffset are each built from two adjacent
		' bytes, high byte first, using the same pairing as the samples.
		Trace.Laser = Trace.Laser << 8
		Trace.Laser += FileData(8145)
		Trace.IOR = FileData(8146)
		Trace.IOR = Trace.IOR << 8
		Trace.IOR += FileData(8147)
		' PulseWidth and Range are single-byte codes. The zeroing rules and the text labels below
		' read PulseWidth as 0 to 3 and Range as 0 or 1.
		Trace.PulseWidth = FileData(8148)
		Trace.Range = FileData(8149)
		Trace.Averages = FileData(8150)
		Trace.Averages = Trace.Averages << 8
		Trace.Averages += FileData(8151)
		Trace.CurrentAverage = FileData(8152)
		Trace.CurrentAverage = Trace.CurrentAverage << 8
		Trace.CurrentAverage += FileData(8153)
		Trace.ZeroOffset = FileData(8154)
		Trace.ZeroOffset = Trace.ZeroOffset << 8
		Trace.ZeroOffset += FileData(8155)
		' Five single bytes, from 8156 to 8160, hold hour, minute, month, day and year. They are
		' used only to build the timestamp below.
		Trace.Hour = FileData(8156)
		Trace.Minute = FileData(8157)
		Trace.Month = FileData(8158)
		Trace.Day = FileData(8159)
		Trace.Year = FileData(8160)
		Dim TimeDate As DateTime
		Try
			' The text is built in month/day/year order and parsed in that order (the invariant
			' culture's) whatever the machine's culture. Year is a single byte, 0 to 255. Any
			' failure stamps the file with the current time instead.
			TimeDate = DateTime.Parse(Trace.Month.ToString & "/" & Trace.Day.ToString & "/" & Trace.Year.ToString & " " & Trace.Hour.ToString & ":" & Trace.Minute.ToString, Globalization.CultureInfo.InvariantCulture)
		Catch ex As Exception
			' Now is the machine's local time at the moment of conversion, not the time of the
			' measurement.
			TimeDate = Now
		End Try
		' Depending on the pulse width and range, a run of trailing samples is zeroed. With pulse
		' 0 and range 0, the last 32 samples (4032 to 4063) are cleared.
		If Trace.PulseWidth = 0 And Trace.Range = 0 Then
			For Counter_1 = 4032 To 4063
				Trace.Data(Counter_1) = 0
			Next
		End If
		' And binds tighter than Or in VB, so this reads (pulse 0 and range 1) or (pulse 1 and
		' range 0). It clears the last 8 samples, 4056 to 4063.
		If Trace.PulseWidth = 0 And Trace.Range = 1 Or Trace.PulseWidth = 1 And Trace.Range = 0 Then
			For Counter_1 = 4056 To 4063
				Trace.Data(Counter_1) = 0
			Next
		End If
		' Pulse 1 with range 1, or pulse 2 with range 0, clears only the last 2 samples. The four
		' conditions cannot both hold for one pair of codes, so at most one block runs.
		If Trace.PulseWidth = 1 And Trace.Range = 1 Or Trace.PulseWidth = 2 And Trace.Range = 0 Then
			For Counter_1 = 4062 To 4063
				Trace.Data(Counter_1) = 0
			Next
		End If
		' Pulse 3 with any range, or pulse 2 with range 1, clears 386 samples from 3678 onward.
		' Other code pairs, such as a range of 2 or a pulse of 4, clear nothing.
		If Trace.PulseWidth = 3 Or Trace.PulseWidth = 2 And Trace.Range = 1 Then
			For Counter_1 = 3678 To 4063
				Trace.Data(Counter_1) = 0
			Next
		End If
		'Write headers of file
		OutputStream.WriteLine("[TTI Trace File]")
		' After the "[TTI Trace File]" line, each value sits on its own line between an opening
		' tag and the matching closing tag, in the order written here.
		OutputStream.WriteLine("[Name]")
		OutputStream.WriteLine(Name)
		OutputStream.WriteLine("[/Name]")
		OutputStream.WriteLine("[Wavelength]")
		OutputStream.WriteLine(Trace.Laser)
		OutputStream.WriteLine("[/Wavelength]")
		OutputStream.WriteLine("[IOR]")
		OutputStream.WriteLine(Trace.IOR)
		OutputStream.WriteLine("[/IOR]")
		PulseWidth = "Unknown"
		' A PulseWidth code above 3 leaves the text "Unknown".
		Select Case Trace.PulseWidth
			Case 0 : PulseWidth = "Short"
			Case 1 : PulseWidth = "Medium"
			Case 2 : PulseWidth = "Long"
			Case 3 : PulseWidth = "Extended"
		End Select
		OutputStream.WriteLine("[PulseWidth]")
		OutputStream.WriteLine(PulseWidth)
		OutputStream.WriteLine("[/PulseWidth]")
		OutputStream.WriteLine("[Range]")
		' Every Range other than 0 is written as "Long", including codes the zeroing rules above
		' do not handle.
		If Trace.Range = 0 Then OutputStream.WriteLine("Short") Else OutputStream.WriteLine("Long")
		OutputStream.WriteLine("[/Range]")
		OutputStream.WriteLine("[Averages]")
		OutputStream.WriteLine(Trace.Averages)
		OutputStream.WriteLine("[/Averages]")
		OutputStream.WriteLine("[CurrentAverage]")
		OutputStream.WriteLine(Trace.CurrentAverage)
		OutputStream.WriteLine("[/CurrentAverage]")
		OutputStream.WriteLine("[ZeroOffset]")
		OutputStream.WriteLine(Trace.ZeroOffset)
		OutputStream.WriteLine("[/ZeroOffset]")
		OutputStream.WriteLine("[TimeStamp]")
		' The DateTime goes through WriteLine(Object), so it is formatted in the current culture's
		' default format. This differs from the invariant culture used to parse it.
		OutputStream.WriteLine(TimeDate)
		OutputStream.WriteLine("[/TimeStamp]")
		OutputStream.WriteLine("[TraceData]")
		' All 4064 samples are written one per line, zeroed ones included, so the reader always
		' sees the same count.
		For Counter_1 = 0 To 4063
			OutputStream.WriteLine(Trace.Data(Counter_1))
		Next
		OutputStream.WriteLine("[/TraceData]")
		OutputStream.WriteLine("[Header_FiberID]")
		' The FiberName section comes after the trace data, so it is the last section in the file.
		OutputStream.WriteLine(FiberName)
		OutputStream.WriteLine("[/Header_FiberID]")
		' Close flushes the buffered text and releases the file. Nothing reaches disk reliably
		' before this call.
		OutputStream.Close()
	End Sub
	''' <summary>
	''' The division is floating point and CInt rounds the result. For example, BRR 107 gives
	''' 100000000 / 864 = 115740.74, which becomes 115741. BRR 0 gives 12500000, and BRR -1 divides
	''' by zero, so CInt throws an OverflowException on the resulting Infinity.
	''' </summary>
	Public Function BRRToBaudRate(BRR As Integer) As Integer
		Return CInt(100000000 / ((BRR + 1) * 8))
	End Function

	''' <summary>
	''' Draws the MainMenu strip
	''' </summary>
	Public Sub OTDR_DrawMenuBar()
		' The top-level items and each drop-down are cleared before the same item objects are
		' added back, so the menu can be rebuilt repeatedly without duplicate entries.
		MainMenu.Items.Clear()
		'FILE MENU
		Menu_File.DropDownItems.Clear()
		Menu_File.DropDownItems.Add(Menu_File_Open)
		Menu_File.DropDownItems.Add(New ToolStripSeparator)
		Menu_File.DropDownItems.Add(Menu_File_Print)
		Menu_File.DropDownItems.Add(Menu_File_PrintPreview)
		Menu_File.DropDownItems.Add(Menu_File_PrintBatch)
		Menu_File.DropDownItems.Add(New ToolStripSeparator)
		Menu_File.DropDownItems.Add(Menu_File_Exit)
		MainMenu.Items.Add(Menu_File)
		'EDIT MENU
		Menu_Edit.DropDownItems.Clear()
		' The nested submenus are cleared as well because their children are re-added below.
		Menu_Edit_SetLaunch.DropDownItems.Clear()
		Menu_Edit_SetReceive.DropDownItems.Clear()
		Menu_Edit_SetLaunchReceive.DropDownItems.Clear()
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Clear()
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Clear()
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Clear()
		Menu_Edit_SetLaunch.DropDownItems.Add(Menu_Edit_SetLaunch_Primary)
		Menu_Edit_SetLaunch.DropDownItems.Add(Menu_Edit_SetLaunch_Selected)
		Menu_Edit_SetLaunch.DropDownItems.Add(Menu_Edit_SetLaunch_Folder)
		Menu_Edit.DropDownItems.Add(Menu_Edit_SetLaunch)
		Menu_Edit_SetReceive.DropDownItems.Add(Menu_Edit_SetReceive_Primary)
		Menu_Edit_SetReceive.DropDownItems.Add(Menu_Edit_SetReceive_Selected)
		Menu_Edit_SetReceive.DropDownItems.Add(Menu_Edit_SetReceive_Folder)
		Menu_Edit.DropDownItems.Add(Menu_Edit_SetReceive)
		Menu_Edit_SetLaunchReceive.DropDownItems.Add(Menu_Edit_SetLaunchReceive_Primary)
		Menu_Edit_SetLaunchReceive.DropDownItems.Add(Menu_Edit_SetLaunchReceive_Selection)
		Menu_Edit_SetLaunchReceive.DropDownItems.Add(Menu_Edit_SetLaunchReceive_Folder)
		Menu_Edit.DropDownItems.Add(Menu_Edit_SetLaunchReceive)
		Menu_Edit.DropDownItems.Add(New ToolStripSeparator)
		'Primary Submenu
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_ANSI_TIA_568_3_E_2022)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_ISO_IEC_14763_3_2014)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_ISO_IEC_11801_2017)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_EN_50173_2018)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(New ToolStripSeparator)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_1G_SX_OM1)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_1G_SX_OM2)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_1G_LX_OMX)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_10G_S_OM3)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_10G_S_OM4)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_10G_LX4_OMX)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_40G_SR4_OM3)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_40G_SR4_OM4)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_100G_SR4_OM3)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_100G_SR4_OM4)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_100G_SR10_OM3)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_100G_SR10_OM4)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(New ToolStripSeparator)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_1G_LX_SM)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_10G_LX_SM)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_10G_E_SM)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_10G_L_SM)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_40G_LR4_SM)
		Menu_Edit_SetTestStandard_Primary.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary_100G_LR4_SM)
		'Selection Submenu
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_ANSI_TIA_568_3_E_2022)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_ISO_IEC_14763_3_2014)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_ISO_IEC_11801_2017)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_EN_50173_2018)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(New ToolStripSeparator)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_1G_SX_OM1)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_1G_SX_OM2)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_1G_LX_OMX)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_10G_S_OM3)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_10G_S_OM4)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_10G_LX4_OMX)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_40G_SR4_OM3)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_40G_SR4_OM4)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_100G_SR4_OM3)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_100G_SR4_OM4)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_100G_SR10_OM3)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_100G_SR10_OM4)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(New ToolStripSeparator)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_1G_LX_SM)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_10G_LX_SM)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_10G_E_SM)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_10G_L_SM)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_40G_LR4_SM)
		Menu_Edit_SetTestStandard_Selection.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection_100G_LR4_SM)
		'Folder Submenu
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_ANSI_TIA_568_3_E_2022)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_ISO_IEC_14763_3_2014)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_ISO_IEC_11801_2017)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_EN_50173_2018)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(New ToolStripSeparator)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_1G_SX_OM1)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_1G_SX_OM2)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_1G_LX_OMX)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_10G_S_OM3)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_10G_S_OM4)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_10G_LX4_OMX)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_40G_SR4_OM3)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_40G_SR4_OM4)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_100G_SR4_OM3)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_100G_SR4_OM4)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_100G_SR10_OM3)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_100G_SR10_OM4)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(New ToolStripSeparator)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_1G_LX_SM)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_10G_LX_SM)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_10G_E_SM)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_10G_L_SM)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_40G_LR4_SM)
		Menu_Edit_SetTestStandard_Folder.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder_100G_LR4_SM)
		' The three test-standard submenus each receive the same list in the same order: 4
		' standards, a separator, 12 multimode entries, a separator and 6 single-mode entries.
		' They are attached to Edit after the launch/receive submenus and the separator.
		Menu_Edit.DropDownItems.Add(Menu_Edit_SetTestStandard_Primary)
		Menu_Edit.DropDownItems.Add(Menu_Edit_SetTestStandard_Selection)
		Menu_Edit.DropDownItems.Add(Menu_Edit_SetTestStandard_Folder)
		MainMenu.Items.Add(Menu_Edit)
		'SETTINGS MENU
		Menu_Settings.DropDownItems.Clear()
		Menu_Settings_GraphCursorSnap.DropDownItems.Clear()
		' The check marks for both items come from one Boolean setting, so exactly one of the pair
		' is checked after each redraw.
		If My.Settings.GraphLeftClickSnap Then
			Menu_Settings_GraphCursorSnap_ClickOnce.CheckState = CheckState.Checked
			Menu_Settings_GraphCursorSnap_ClickHold.CheckState = CheckState.Unchecked
		Else
			Menu_Settings_GraphCursorSnap_ClickOnce.CheckState = CheckState.Unchecked
			Menu_Settings_GraphCursorSnap_ClickHold.CheckState = CheckState.Checked
		End If
		Menu_Settings_GraphCursorSnap.DropDownItems.Add(Menu_Settings_GraphCursorSnap_ClickOnce)
		Menu_Settings_GraphCursorSnap.DropDownItems.Add(Menu_Settings_GraphCursorSnap_ClickHold)
		Menu_Settings.DropDownItems.Add(Menu_Settings_GraphCursorSnap)
		Menu_Settings_AnalysisMode.DropDownItems.Clear()
		' The analysis-mode pair follows the same rule: Certification is checked when the setting
		' is True and TroubleShooting otherwise.
		If My.Settings.AnalysisMode_Certification Then
			Menu_Settings_AnalysisMode_Certification.CheckState = CheckState.Checked
			Menu_Settings_AnalysisMode_TroubleShooting.CheckState = CheckState.Unchecked
		Else
			Menu_Settings_AnalysisMode_Certification.CheckState = CheckState.Unchecked
			Menu_Settings_AnalysisMode_TroubleShooting.CheckState = CheckState.Checked
		End If
		Menu_Settings_AnalysisMode.DropDownItems.Add(Menu_Settings_AnalysisMode_Certification)
		Menu_Settings_AnalysisMode.DropDownItems.Add(Menu_Settings_AnalysisMode_TroubleShooting)
		Menu_Settings.DropDownItems.Add(Menu_Settings_AnalysisMode)
		MainMenu.Items.Add(Menu_Settings)
		'FEATURES MENU
		Menu_Features.DropDownItems.Clear()
		Menu_Features_MacroBend.Enabled = True
		Menu_Features_MacroBend.Visible = True
		Menu_Features_Bidirectional.Enabled = True
		Menu_Features_Bidirectional.Visible = True
		' The enabled state is captured only when the menu is drawn. A connect or disconnect takes
		' effect in this menu only after OTDR_DrawMenuBar runs again.
		If Connection.Connected Then
			Menu_Features_FileTransfer.Enabled = True
			Menu_Features_Simulator.Enabled = True
		Else
			Menu_Features_FileTransfer.Enabled = False
			Menu_Features_Simulator.Enabled = False
		End If
		Menu_Features.DropDownItems.Add(Menu_Features_MacroBend)
		Menu_Features.DropDownItems.Add(Menu_Features_Bidirectional)
		Menu_Features.DropDownItems.Add(New ToolStripSeparator)
		Menu_Features.DropDownItems.Add(Menu_Features_FileTransfer)
		Menu_Features.DropDownItems.Add(New ToolStripSeparator)
		Menu_Features.DropDownItems.Add(Menu_Features_ReportLogo)
		Menu_Features.DropDownItems.Add(Menu_Features_ClearReportLogo)
		MainMenu.Items.Add(Menu_Features)
		'HELP MENU
		Menu_Help.DropDownItems.Clear()
		Menu_Help.DropDownItems.Add(Menu_Help_7000AFirmwareUpdate)
		Menu_Help.DropDownItems.Add(Menu_Help_LoadResourceFiles)
		Menu_Help.DropDownItems.Add(New ToolStripSeparator)
		Menu_Help.DropDownItems.Add(Menu_Help_Help)
		Menu_Help.DropDownItems.Add(Menu_Help_About)
		MainMenu.Items.Add(Menu_Help)
		' The form and the OTDR tab page are given the same colour, 220, 220, 255.
		Me.BackColor = System.Drawing.Color.FromArgb(220, 220, 255)
		OTDR_Tab_Page.BackColor = System.Drawing.Color.FromArgb(220, 220, 255)
	End Sub
	''' <summary>
	''' Draws the toolbar
	''' </summary>
	Public Sub OTDR_DrawToolBar()
		' Unlike the menu bar, the toolbar is not cleared first. Each call adds two new separators
		' alongside the items.
		MainToolStrip.Items.Add(TSB_Open)
		MainToolStrip.Items.Add(TSB_Print)
		MainToolStrip.Items.Add(TSB_PrintPreview)
		MainToolStrip.Items.Add(TSB_Header)
		MainToolStrip.Items.Add(New ToolStripSeparator)
		MainToolStrip.Items.Add(TSB_Connect)
		MainToolStrip.Items.Add(New ToolStripSeparator)
		MainToolStrip.Items.Add(TSB_IOR)
		MainToolStrip.Items.Add(TSB_LossMode)
		MainToolStrip.Items.Add(TSB_DBOffset)
		MainToolStrip.Items.Add(TSB_Unit)
		MainToolStrip.Items.Add(TSB_Zoom)
		MainToolStrip.Items.Add(TSB_ConnectionStatus)
	End Sub
	Public Sub ChangeZoom(NewZoom As Short, NewZoomY As Short)
		' The method returns without changes when no trace is loaded or when both zoom values
		' already match. Or evaluates both sides, but both are plain comparisons.
		If OTDR.Graph.LoadedTraces.Count = 0 Or (OTDR.Graph.Zoom = NewZoom And OTDR.Graph.ZoomY = NewZoomY) Then Exit Sub
		' Both zoom values are stored on the graph before the scrollbar update and the three
		' refreshes that follow.
		OTDR.Graph.Zoom = NewZoom
		OTDR.Graph.ZoomY = NewZoomY
		Button_ZoomScrollbarControl.Text = My.Resources.str_Zoom & ": X/Y"
		UpdateZoomScrollbar()
		OTDR.Graph.Refresh()
		OTDR.Map.Refresh()
		VScrollBar1.Refresh()
	End Sub
End Class
