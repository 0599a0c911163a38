' Declares the main window's long-lived state and wires a few panels to trace and project files.
' Menu items, toolbar controls, test-standard objects, graph annotations, print components and
' serial-link fields are all created by field initializers, so they exist before the constructor
' runs InitializeComponent. ProjectProperties_Refresh loads the project chosen in the project
' list, copies its parameters, thresholds and notes into labels, and then resizes the three tables
' to the panel. FileList_AddNewEntry loads a trace file, works out pass or fail, and adds a row
' whose sub-items must be appended in column order. FileList_Refresh_PassStatus later reloads each
' listed trace by its stored path and rewrites only the cells that already read Pass or Fail.
Imports System.IO
Imports System.IO.Ports
Imports IxlaTra.File_Selection_Interface
Imports ZedGraph

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------------
    '
    '   Formatting variables
    '
    '-------------------------------------------------------------------------------------
    Public Shared Global_IOR_Adjustment As Double = 0.0001
#Region " GLOBALS "

#Region " FILE_SELECTION variables "

    ''' <summary>
    ''' Both trace paths start as empty strings, so nothing is treated as loaded until other form
    ''' code assigns a real path.
    ''' </summary>
    Private PathOfPrimaryLoadedFile As String = ""
    Private PathOfSecondaryLoadedFile As String = ""

    ''' <summary>
    ''' Each list view keeps its own last clicked column index, and both start at 0, the first
    ''' column.
    ''' </summary>
    Private ListView_FileList_LastColumnClicked As Integer = 0
    Private ListView_ProjectList_LastColumnClicked As Integer = 0

    ''' <summary>
    ''' This boolean starts False before any scroll timer tick has been counted.
    ''' </summary>
    Private ScrollTimerSecondTick As Boolean = False
#End Region

#Region " VERSION Variables "
    ''' <summary>
    ''' Both version markers start at their neutral values, so nothing is flagged as beta or test
    ''' until code changes them.
    ''' </summary>
    Public BetaVersion As Integer = 0
    Public TestVersion As Boolean = False
#End Region

#Region " FILE DIALOG_EXTENDER Variables "
    ''' <summary>
    ''' One dialog extender is created with the form and kept for the form's whole life rather than
    ''' built per dialog.
    ''' </summary>
    Dim DialogExtender As New FileDialogExtender.FileDialogExtender

#End Region

#Region " MENUBAR Variables "
    ''' <summary>
    ''' The File menu items are WithEvents so Handles clauses can bind their Click events. Their
    ''' captions are not set here, unlike the Edit and Features items, which take theirs from the
    ''' resource file.
    ''' </summary>
    Private WithEvents Menu_File As New ToolStripMenuItem
    Private WithEvents Menu_File_Open As New ToolStripMenuItem
    Private WithEvents Menu_File_ExportCSV As New ToolStripMenuItem
    Private WithEvents Menu_File_Print As New ToolStripMenuItem
    Private WithEvents Menu_File_PrintPreview As New ToolStripMenuItem
    Private WithEvents Menu_File_PrintBatch As New ToolStripMenuItem
    Private WithEvents Menu_File_Exit As New ToolStripMenuItem

    ''' <summary>
    ''' The script items get literal English captions, so they do not follow the resource language
    ''' the way the resource-based items below do.
    ''' </summary>
    Private WithEvents Menu_File_SaveScript As New ToolStripMenuItem("Save Script")
    Private WithEvents Menu_File_LoadScript As New ToolStripMenuItem("Load Script")
    Private WithEvents Menu_File_ClearScript As New ToolStripMenuItem("Clear Script")


    ''' <summary>
    ''' Edit captions come from My.Resources, so they change with the resource culture the
    ''' application loads.
    ''' </summary>
    Private WithEvents Menu_Edit As New ToolStripMenuItem(My.Resources.str_Edit)
    ''' <summary>
    ''' Each launch or receive action has three targets: the primary trace, the selected traces and
    ''' every trace in the folder. The same three resource strings are reused for every action's
    ''' submenu.
    ''' </summary>
    Private WithEvents Menu_Edit_SetLaunch As New ToolStripMenuItem(My.Resources.str_Set_first_event_as_launch)
    Private WithEvents Menu_Edit_SetLaunch_Primary As New ToolStripMenuItem(My.Resources.str_Primary_trace)
    Private WithEvents Menu_Edit_SetLaunch_Selected As New ToolStripMenuItem(My.Resources.str_Selected_traces)
    Private WithEvents Menu_Edit_SetLaunch_Folder As New ToolStripMenuItem(My.Resources.str_All_traces_in_folder)
    Private WithEvents Menu_Edit_SetReceive As New ToolStripMenuItem(My.Resources.str_Set_last_event_as_receive)
    Private WithEvents Menu_Edit_SetReceive_Primary As New ToolStripMenuItem(My.Resources.str_Primary_trace)
    Private WithEvents Menu_Edit_SetReceive_Selected As New ToolStripMenuItem(My.Resources.str_Selected_traces)
    Private WithEvents Menu_Edit_SetReceive_Folder As New ToolStripMenuItem(My.Resources.str_All_traces_in_folder)
    ''' <summary>
    ''' The combined action uses the same three targets, but its selection item is named _Selection
    ''' where the launch and receive items use _Selected.
    ''' </summary>
    Private WithEvents Menu_Edit_SetLaunchReceive As New ToolStripMenuItem(My.Resources.str_Set_first_and_last_event_as_launch_slash_receive)
    Private WithEvents Menu_Edit_SetLaunchReceive_Primary As New ToolStripMenuItem(My.Resources.str_Primary_trace)
    Private WithEvents Menu_Edit_SetLaunchReceive_Selection As New ToolStripMenuItem(My.Resources.str_Selected_traces)
    Private WithEvents Menu_Edit_SetLaunchReceive_Folder As New ToolStripMenuItem(My.Resources.str_All_traces_in_folder)


    ''' <summary>
    ''' Each of these three parent items holds one full copy of the standard captions below, so
    ''' every standard appears once per target.
    ''' </summary>
    Private WithEvents Menu_Edit_SetTestStandard_Primary As New ToolStripMenuItem(My.Resources.str_Set_test_standard_dash_Primary_trace)
    Private WithEvents Menu_Edit_SetTestStandard_Selection As New ToolStripMenuItem(My.Resources.str_Set_test_standard_dash_Selected_traces)
    Private WithEvents Menu_Edit_SetTestStandard_Folder As New ToolStripMenuItem(My.Resources.str_Set_test_standard_dash_All_traces_in_folder)

    ''' <summary>
    ''' This primary set has 22 items with literal captions, matched one to one by the Selection and
    ''' Folder sets and by the STANDARD_ objects further down.
    ''' </summary>
    Private WithEvents Menu_Edit_SetTestStandard_Primary_ANSI_TIA_568_3_E_2022 As New ToolStripMenuItem("ANSI/TIA 568.3-E: 2022")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_ISO_IEC_14763_3_2014 As New ToolStripMenuItem("ISO/IEC 14763-3: 2014")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_ISO_IEC_11801_2017 As New ToolStripMenuItem("ISO/IEC 11801: 2017")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_EN_50173_2018 As New ToolStripMenuItem("EN 50173: 2018")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_1G_SX_OM1 As New ToolStripMenuItem("1G-SX OM1")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_1G_SX_OM2 As New ToolStripMenuItem("1G-SX OM2")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_1G_LX_OMX As New ToolStripMenuItem("1G-LX OMx")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_10G_S_OM3 As New ToolStripMenuItem("10G-S OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_10G_S_OM4 As New ToolStripMenuItem("10G-S OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_10G_LX4_OMX As New ToolStripMenuItem("10G-LX4 OMx")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_40G_SR4_OM3 As New ToolStripMenuItem("40G-SR4 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_40G_SR4_OM4 As New ToolStripMenuItem("40G-SR4 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_100G_SR4_OM3 As New ToolStripMenuItem("100G-SR4 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_100G_SR4_OM4 As New ToolStripMenuItem("100G-SR4 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_100G_SR10_OM3 As New ToolStripMenuItem("100G-SR10 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_100G_SR10_OM4 As New ToolStripMenuItem("100G-SR10 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_1G_LX_SM As New ToolStripMenuItem("1G-LX SM")
    ''' <summary>
    ''' The field named _10G_LX_SM shows the caption "10G-LX4 SM", which matches the
    ''' STANDARD_10G_LX4_SM object. The Selection and Folder sets repeat this pairing.
    ''' </summary>
    Private WithEvents Menu_Edit_SetTestStandard_Primary_10G_LX_SM As New ToolStripMenuItem("10G-LX4 SM")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_10G_E_SM As New ToolStripMenuItem("10G-E SM")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_10G_L_SM As New ToolStripMenuItem("10G-L SM")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_40G_LR4_SM As New ToolStripMenuItem("40G-LR4 SM")
    Private WithEvents Menu_Edit_SetTestStandard_Primary_100G_LR4_SM As New ToolStripMenuItem("100G-LR4 SM")

    ''' <summary>
    ''' Same 22 captions in the same order as the primary set, this time for the selected traces.
    ''' </summary>
    Private WithEvents Menu_Edit_SetTestStandard_Selection_ANSI_TIA_568_3_E_2022 As New ToolStripMenuItem("ANSI/TIA 568.3-E: 2022")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_ISO_IEC_14763_3_2014 As New ToolStripMenuItem("ISO/IEC 14763-3: 2014")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_ISO_IEC_11801_2017 As New ToolStripMenuItem("ISO/IEC 11801: 2017")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_EN_50173_2018 As New ToolStripMenuItem("EN 50173: 2018")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_1G_SX_OM1 As New ToolStripMenuItem("1G-SX OM1")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_1G_SX_OM2 As New ToolStripMenuItem("1G-SX OM2")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_1G_LX_OMX As New ToolStripMenuItem("1G-LX OMx")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_10G_S_OM3 As New ToolStripMenuItem("10G-S OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_10G_S_OM4 As New ToolStripMenuItem("10G-S OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_10G_LX4_OMX As New ToolStripMenuItem("10G-LX4 OMx")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_40G_SR4_OM3 As New ToolStripMenuItem("40G-SR4 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_40G_SR4_OM4 As New ToolStripMenuItem("40G-SR4 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_100G_SR4_OM3 As New ToolStripMenuItem("100G-SR4 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_100G_SR4_OM4 As New ToolStripMenuItem("100G-SR4 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_100G_SR10_OM3 As New ToolStripMenuItem("100G-SR10 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_100G_SR10_OM4 As New ToolStripMenuItem("100G-SR10 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_1G_LX_SM As New ToolStripMenuItem("1G-LX SM")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_10G_LX_SM As New ToolStripMenuItem("10G-LX4 SM")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_10G_E_SM As New ToolStripMenuItem("10G-E SM")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_10G_L_SM As New ToolStripMenuItem("10G-L SM")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_40G_LR4_SM As New ToolStripMenuItem("40G-LR4 SM")
    Private WithEvents Menu_Edit_SetTestStandard_Selection_100G_LR4_SM As New ToolStripMenuItem("100G-LR4 SM")

    ''' <summary>
    ''' Same 22 captions again, this time for every trace in the folder.
    ''' </summary>
    Private WithEvents Menu_Edit_SetTestStandard_Folder_ANSI_TIA_568_3_E_2022 As New ToolStripMenuItem("ANSI/TIA 568.3-E: 2022")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_ISO_IEC_14763_3_2014 As New ToolStripMenuItem("ISO/IEC 14763-3: 2014")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_ISO_IEC_11801_2017 As New ToolStripMenuItem("ISO/IEC 11801: 2017")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_EN_50173_2018 As New ToolStripMenuItem("EN 50173: 2018")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_1G_SX_OM1 As New ToolStripMenuItem("1G-SX OM1")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_1G_SX_OM2 As New ToolStripMenuItem("1G-SX OM2")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_1G_LX_OMX As New ToolStripMenuItem("1G-LX OMx")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_10G_S_OM3 As New ToolStripMenuItem("10G-S OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_10G_S_OM4 As New ToolStripMenuItem("10G-S OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_10G_LX4_OMX As New ToolStripMenuItem("10G-LX4 OMx")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_40G_SR4_OM3 As New ToolStripMenuItem("40G-SR4 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_40G_SR4_OM4 As New ToolStripMenuItem("40G-SR4 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_100G_SR4_OM3 As New ToolStripMenuItem("100G-SR4 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_100G_SR4_OM4 As New ToolStripMenuItem("100G-SR4 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_100G_SR10_OM3 As New ToolStripMenuItem("100G-SR10 OM3")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_100G_SR10_OM4 As New ToolStripMenuItem("100G-SR10 OM4")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_1G_LX_SM As New ToolStripMenuItem("1G-LX SM")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_10G_LX_SM As New ToolStripMenuItem("10G-LX4 SM")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_10G_E_SM As New ToolStripMenuItem("10G-E SM")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_10G_L_SM As New ToolStripMenuItem("10G-L SM")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_40G_LR4_SM As New ToolStripMenuItem("40G-LR4 SM")
    Private WithEvents Menu_Edit_SetTestStandard_Folder_100G_LR4_SM As New ToolStripMenuItem("100G-LR4 SM")

    ''' <summary>
    ''' Most Features captions come from resources. ID Generator is the only one given a literal
    ''' string.
    ''' </summary>
    Private WithEvents Menu_Features As New ToolStripMenuItem(My.Resources.str_Features)
    Private WithEvents Menu_Features_MacroBend As New ToolStripMenuItem(My.Resources.str_Macro_Bend_Analysis)
    Private WithEvents Menu_Features_Bidirectional As New ToolStripMenuItem(My.Resources.str_Bi__directional_Analysis)
    Private WithEvents Menu_Features_FileTransfer As New ToolStripMenuItem(My.Resources.str_File_Transfer)
    Private WithEvents Menu_Features_Simulator As New ToolStripMenuItem(My.Resources.str_OTDR_Simulator)
    Private WithEvents Menu_Features_ReportLogo As New ToolStripMenuItem(My.Resources.str_Set_Report_Logo)
    Private WithEvents Menu_Features_ClearReportLogo As New ToolStripMenuItem(My.Resources.str_Clear_Report_Logo)
    Private WithEvents Menu_Features_IDGenerator As New ToolStripMenuItem("ID Generator")

    Private WithEvents Menu_Settings As New ToolStripMenuItem(My.Resources.str_Settings)
    ''' <summary>
    ''' Analysis mode offers exactly two choices, Certification and Troubleshooting, as child items.
    ''' </summary>
    Private WithEvents Menu_Settings_AnalysisMode As New ToolStripMenuItem(My.Resources.str_AnalysisMode)
    Private WithEvents Menu_Settings_AnalysisMode_Certification As New ToolStripMenuItem(My.Resources.str_Certification)
    Private WithEvents Menu_Settings_AnalysisMode_TroubleShooting As New ToolStripMenuItem(My.Resources.str_Troubleshooting)

    ''' <summary>
    ''' Cursor snap likewise has two child choices, click once or click and hold.
    ''' </summary>
    Private WithEvents Menu_Settings_GraphCursorSnap As New ToolStripMenuItem(My.Resources.str_Graph_Cursor_Snap)
    Private WithEvents Menu_Settings_GraphCursorSnap_ClickOnce As New ToolStripMenuItem(My.Resources.str_Click_Once)
    Private WithEvents Menu_Settings_GraphCursorSnap_ClickHold As New ToolStripMenuItem(My.Resources.str_Click_and_Hold)

    ''' <summary>
    ''' The Tools and Help items are created without captions here, so their text has to be set
    ''' before they are shown.
    ''' </summary>
    Private WithEvents Menu_Tools As New ToolStripMenuItem
    Private WithEvents Menu_Tools_Download As New ToolStripMenuItem
    Private WithEvents Menu_Tools_SetDirectory As New ToolStripMenuItem
    Private WithEvents Menu_Tools_Connect As New ToolStripMenuItem

    Private WithEvents Menu_Help As New ToolStripMenuItem
    Private WithEvents Menu_Help_7000AFirmwareUpdate As New ToolStripMenuItem
    Private WithEvents Menu_Help_LoadResourceFiles As New ToolStripMenuItem
    Private WithEvents Menu_Help_About As New ToolStripMenuItem
    Private WithEvents Menu_Help_Help As New ToolStripMenuItem
    ''' <summary>
    ''' Of all the menu items, only the tutorial item is Public, so code outside this class can
    ''' reach it.
    ''' </summary>
    Public WithEvents Menu_Help_Tutorial As New ToolStripMenuItem

#End Region

#Region " Menu TEST STANDARDS Variables "
    ''' <summary>
    ''' One TestStandardClass instance exists per standard caption in the submenus above, 22 in all.
    ''' Each is constructed with the form and shared by the primary, selection and folder menu
    ''' paths.
    ''' </summary>
    Public STANDARD_ANSI_TIA_568_3_E_2022 As New TestStandardClass
    Public STANDARD_ISO_IEC_14763_3_2014 As New TestStandardClass
    Public STANDARD_ISO_IEC_11801_2017 As New TestStandardClass
    Public STANDARD_EN_50173_2018 As New TestStandardClass
    Public STANDARD_1G_SX_OM1 As New TestStandardClass
    Public STANDARD_1G_SX_OM2 As New TestStandardClass
    Public STANDARD_1G_LX_OMX As New TestStandardClass
    Public STANDARD_10G_S_OM3 As New TestStandardClass
    Public STANDARD_10G_S_OM4 As New TestStandardClass
    Public STANDARD_10G_LX4_OMX As New TestStandardClass
    Public STANDARD_40G_SR4_OM3 As New TestStandardClass
    Public STANDARD_40G_SR4_OM4 As New TestStandardClass
    Public STANDARD_100G_SR4_OM3 As New TestStandardClass
    Public STANDARD_100G_SR4_OM4 As New TestStandardClass
    Public STANDARD_100G_SR10_OM3 As New TestStandardClass
    Public STANDARD_100G_SR10_OM4 As New TestStandardClass
    Public STANDARD_1G_LX_SM As New TestStandardClass
    Public STANDARD_10G_LX4_SM As New TestStandardClass
    Public STANDARD_10G_E_SM As New TestStandardClass
    Public STANDARD_10G_L_SM As New TestStandardClass
    Public STANDARD_40G_LR4_SM As New TestStandardClass
    Public STANDARD_100G_LR4_SM As New TestStandardClass

#End Region

#Region " TOOLSTRIP Buttons "
    ''' <summary>
    ''' Only buttons declared WithEvents here can use Handles clauses. Open, Header, Connect and the
    ''' download buttons have to be wired another way if they need handlers.
    ''' </summary>
    Public TSB_Open As New ToolStripButton
    Public WithEvents TSB_Print As New ToolStripButton
    Public WithEvents TSB_PrintPreview As New ToolStripButton
    Public TSB_Header As New ToolStripButton
    Public TSB_Connect As New ToolStripButton
    Private TSB_Download As New ToolStripButton
    Public TSB_DownloadLTS As New ToolStripButton

    Private TSB_Upload As New ToolStripButton
    ''' <summary>
    ''' The IOR drop-down holds a text box, so the index of refraction is typed in rather than
    ''' picked from a list.
    ''' </summary>
    Public WithEvents TSB_IOR As New ToolStripDropDownButton
    Public WithEvents TSB_IOR_Box As New ToolStripTextBox
    ''' <summary>
    ''' Loss mode has three menu choices: hide, splice and LSA.
    ''' </summary>
    Public TSB_LossMode As New ToolStripDropDownButton
    Private WithEvents TSB_LossMode_Hide As New ToolStripMenuItem
    Private WithEvents TSB_LossMode_Splice As New ToolStripMenuItem
    Private WithEvents TSB_LossMode_LSA As New ToolStripMenuItem


    ''' <summary>
    ''' The dB offset is also entered through a text box inside a drop-down.
    ''' </summary>
    Public WithEvents TSB_DBOffset As New ToolStripDropDownButton
    Public WithEvents TSB_DBOffset_Box As New ToolStripTextBox
    ''' <summary>
    ''' Distance units offer three choices: kilometres, kilofeet and miles.
    ''' </summary>
    Public TSB_Unit As New ToolStripDropDownButton
    Public WithEvents TSB_Unit_Km As New ToolStripMenuItem
    Public WithEvents TSB_Unit_Kf As New ToolStripMenuItem
    Public WithEvents TSB_Unit_Mi As New ToolStripMenuItem
    ''' <summary>
    ''' Zoom steps double each time, from 1x through 16x, giving five choices.
    ''' </summary>
    Public TSB_Zoom As New ToolStripDropDownButton
    Public WithEvents TSB_Zoom_1x As New ToolStripMenuItem
    Public WithEvents TSB_Zoom_2x As New ToolStripMenuItem
    Public WithEvents TSB_Zoom_4x As New ToolStripMenuItem
    Public WithEvents TSB_Zoom_8x As New ToolStripMenuItem
    Public WithEvents TSB_Zoom_16x As New ToolStripMenuItem
    ''' <summary>
    ''' This label is WithEvents and Public, so both its events and its text are available outside
    ''' the setup code.
    ''' </summary>
    Public WithEvents TSB_ConnectionStatus As New ToolStripLabel
#End Region

#Region " CONNECTION Variables "
    ''' <summary>
    ''' Connection is Friend, so other code in the same assembly can read and change the link
    ''' settings.
    ''' </summary>
    Friend Connection As New ConnectionStruct()

    ''' <summary>
    ''' The saved port index starts at 0, the first entry of whatever port list uses it.
    ''' </summary>
    Private PortNameIndexSave As Integer = 0

    ''' <summary>
    ''' In VB, (0) gives an upper bound of 0, so this buffer starts with exactly one byte.
    ''' </summary>
    Private DataReceived(0) As Byte

    ''' <summary>
    ''' The serial wrapper is created once with the form and kept for its lifetime.
    ''' </summary>
    Private SerialPortData As New MySerialPortWrapper

#End Region

#Region " DOWNLOAD Variables "

    ''' <summary>
    ''' This flag starts False, meaning no splice-zone change is in progress.
    ''' </summary>
    Private ChangingSpliceZones As Boolean = False
    ''' <summary>
    ''' Starts at -1, a value below any zero-based index, while the cursor rests on no splice point.
    ''' </summary>
    Public CursorOnSplicePoint As Integer = -1
#End Region

#Region " GRAPH Variables "
    ''' <summary>
    ''' The mouse wheel mode is kept as text and starts as "Zoom".
    ''' </summary>
    Private MouseWheelControls As String = "Zoom"

    ''' <summary>
    ''' This in-memory stream is created empty with the form and lives as long as the form does.
    ''' </summary>
    Private ScopeImageStream As New IO.MemoryStream

    Public OSAFileData As New OSA_File_Class 'user is able to store data as it is shown on screen

    ''' <summary>
    ''' Each range below is a label followed by two text boxes for its two ends, and the boxes are
    ''' WithEvents so edits can be handled.
    ''' </summary>
    Public ScaleLabel As New ToolStripLabel("Scale =")
    Public WithEvents ScaleMinTextBox As New ToolStripTextBox
    Private DashLabel As New ToolStripLabel("-")
    Public WithEvents ScaleMaxTextBox As New ToolStripTextBox

    Public PassLabel As New ToolStripLabel("Pass Area =")
    Public WithEvents PassMinTextBox As New ToolStripTextBox
    Public WithEvents PassMaxTextBox As New ToolStripTextBox

    Public SpanLabel As New ToolStripLabel("Span =")
    Public WithEvents SpanBeginTextBox As New ToolStripTextBox
    Public WithEvents SpanEndTextBox As New ToolStripTextBox

    ''' <summary>
    ''' Auto Scale and Power Tilt are plain toolbar buttons with literal captions.
    ''' </summary>
    Public WithEvents AutoSizeButton As New ToolStripButton("Auto Scale")
    Public WithEvents PowerTilt As New ToolStripButton("Power Tilt")
    Private Seperator As New ToolStripSeparator

    ''' <summary>
    ''' ZedGraph's BoxObj takes x, y, width, height, a border colour and a fill colour. The border
    ''' here is opaque pale green (alpha 255), and the fill is green at alpha 100 of 255, so the
    ''' plotted curve stays visible through it.
    ''' </summary>
    Private PassArea As New BoxObj(0, -25, 88, -10, Color.FromArgb(255, 240, 255, 240), Color.FromArgb(100, 0, 255, 0))
    ''' <summary>
    ''' These text objects are created empty and reused as graph labels, so their text and position
    ''' must be set before they are drawn.
    ''' </summary>
    Private FileNameText As New TextObj
    Private FileDateText As New TextObj
    Private NumChannelsText As New TextObj
    Private TotalPowerText As New TextObj
    Private MaxChannelText As New TextObj
    Private MinChannelText As New TextObj
    Private RngText As New TextObj
    Private AvgText As New TextObj


#End Region

#Region " PRINTING Variables "

    ''' <summary>
    ''' The print document, print dialog and preview components are created once and kept, and they
    ''' are WithEvents so their events can be handled here.
    ''' </summary>
    Public WithEvents OSA_PrintDocument As New System.Drawing.Printing.PrintDocument
    Public WithEvents OSA_PrintDialog As New PrintDialog
    Public WithEvents OSA_PrintPreviewControl As New PrintPreviewControl
    Public WithEvents OSA_PrintPreviewDialog As New PrintPreviewDialog

#End Region

#Region " SCRIPTING Variables "
    ''' <summary>
    ''' The flag starts True.
    ''' </summary>
    Public ScriptInterruptFlag As Boolean = True 'Used to stop the download from continuing in the case of a script
#End Region

#End Region

#Region " TOOLSTRIP Buttons "
    ''' <summary>
    ''' This second TOOLSTRIP Buttons region sits outside GLOBALS. The TSB_TLS_ and TSB_LTS_
    ''' prefixes are both used and should be kept exactly as they are.
    ''' </summary>
    Public WithEvents TSB_TLS_SaveAsButton As New ToolStripButton
    Public WithEvents TSB_TLS_LoadButton As New ToolStripButton
    Public WithEvents TSB_TLS_ClearButton As New ToolStripButton

    Private TSB_LTS_JumpToLabel As New ToolStripLabel("Jump To File:")
    Public WithEvents TSB_LTS_JumpToTextBox As New ToolStripTextBox
    Private TSB_LTS_ShowWavelengthsLabel As New ToolStripLabel("Show Wavelengths:")
    ''' <summary>
    ''' There is one toggle button for each wavelength shown: 850, 1300, 1310, 1490, 1550 and 1625,
    ''' six in all.
    ''' </summary>
    Public WithEvents TSB_LTS_chk850 As New ToolStripButton
    Public WithEvents TSB_LTS_chk1300 As New ToolStripButton
    Public WithEvents TSB_LTS_chk1310 As New ToolStripButton
    Public WithEvents TSB_LTS_chk1490 As New ToolStripButton
    Public WithEvents TSB_LTS_chk1550 As New ToolStripButton
    Public WithEvents TSB_LTS_chk1625 As New ToolStripButton
    Private TSB_LTS_ViewLabel As New ToolStripLabel("View:")
    Public WithEvents TSB_LTS_ViewButton As New ToolStripButton

#End Region

#Region " SERIAL Variables"
    ''' <summary>
    ''' SerialFailed starts False before any serial activity happens.
    ''' </summary>
    Private SerialFailed As Boolean = False
#End Region

#Region " Branded Variables "
    ''' <summary>
    ''' The branded folder path is built once, when the form is created, by joining the current
    ''' user's Documents folder with three fixed folder names. A later change to the Documents
    ''' location is not picked up until the form is created again.
    ''' </summary>
    Public BrandedIcon As Bitmap = My.Resources.TREND_Icon
    Public BrandedSplashImage As Bitmap = My.Resources.TrendSplash1
    Public BrandedDownloadFolder As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToString, "Northwind", "Fibermaster", "Download")
#End Region

    ''' <summary>
    ''' VB runs all the field initializers above before this constructor body, so every menu,
    ''' toolbar and graph object already exists when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region " PROJECT_PROPERTIES "

    ''' <summary>
    ''' This method reads whichever project entry the project list reports and copies its
    ''' Parameters, Thresholds and Notes straight into the label texts. It has no error handling
    ''' here, so a failure from the getter or from Load reaches the caller and leaves the labels
    ''' unchanged.
    ''' </summary>
    Public Sub ProjectProperties_Refresh()

        'object is the name of an element in the listview control
        Dim path As Object = ProjectList_GetProjectFile()
        'string is the filepathway to that file

        Dim ProjectFile As New InstrumentProject
        ' The path is held as Object and handed to Load unchanged, so any conversion to a file
        ' path happens when Load is called.
        ProjectFile.Load(path)

        Label_ProjectName.Text = ProjectFile.Name
        Label_ProjectWavelength.Text = ProjectFile.Parameters.Wavelength
        Label_ProjectRange.Text = ProjectFile.Parameters.Range
        Label_ProjectPulsewidth.Text = ProjectFile.Parameters.PulseWidth
        Label_ProjectAverages.Text = ProjectFile.Parameters.Averages

        Label_ProjectEventLossThresh.Text = ProjectFile.Thresholds.LossThreshold
        Label_ProjectEventLossReflectivity.Text = ProjectFile.Thresholds.ReflectivityThreshold
        Label_ProjectLinkLossThresh.Text = ProjectFile.Thresholds.LinkLossThreshold
        ' The label is named ...SystemOLRThresh, but it shows the SystemORLThreshold value.
        Label_ProjectSystemOLRThresh.Text = ProjectFile.Thresholds.SystemORLThreshold

        Label_ProjectCustomer.Text = ProjectFile.Notes.CustomerName
        Label_ProjectOperator.Text = ProjectFile.Notes.OperatorName
        Label_ProjectDate.Text = ProjectFile.Notes.DateString
        Label_ProjectFrom.Text = ProjectFile.Notes.LocationFrom
        Label_ProjectTo.Text = ProjectFile.Notes.LocationTo

        ' Resizing runs last so the three tables match the panel's current width after the new
        ' text is in place.
        ProjectProperties_AutoSize()
    End Sub
    ''' <summary>
    ''' Each of the three tables is set to the panel width minus 38 pixels. For example, a 400-pixel
    ''' panel gives tables 362 pixels wide. The same method can be called again whenever the panel
    ''' is resized.
    ''' </summary>
    Public Sub ProjectProperties_AutoSize()
        TableLayoutPanel_ProjectParameters.Width = Panel_ProjectProperties.Width - 38
        TableLayoutPanel_ProjectThresholds.Width = Panel_ProjectProperties.Width - 38
        TableLayoutPanel_ProjectNotes.Width = Panel_ProjectProperties.Width - 38
    End Sub
#End Region

#Region " FILE_PROPERTIES "
    ''' <summary>
    ''' These helpers append a sub-item rather than setting one by index, so each cell's column
    ''' depends on the order of the calls. Calling a helper twice for the same row adds an extra
    ''' cell.
    ''' </summary>
    Public Sub FileList_Item_SetDate(ByRef item As ListViewItem, _date As String)
        item.SubItems.Add(_date)
    End Sub
    Public Sub FileList_Item_SetRange(ByRef item As ListViewItem, range As String)
        item.SubItems.Add(range)
    End Sub
    Public Sub FileList_Item_SetWavelength(ByRef item As ListViewItem, wl As String)
        item.SubItems.Add(wl)
    End Sub
    Public Sub FileList_Item_SetPulseWidth(ByRef item As ListViewItem, pw As String)
        item.SubItems.Add(pw)
    End Sub
    Public Sub FileList_Item_SetPass(ByRef item As ListViewItem, pass As String)
        item.SubItems.Add(pass)
    End Sub
    ''' <summary>
    ''' This overload builds a row straight from a trace file. If Load returns False, the file is
    ''' skipped with no message and no row is added.
    ''' </summary>
    Public Sub FileList_AddNewEntry(path As String)
        Dim NewTrace As OTDR_Trace_Class = New OTDR_Trace_Class(path)
        If Not NewTrace.Load Then
            Return
        End If

        ' Pass is read below, so the pass/fail decision must run first.
        NewTrace.DeterminePassFail()

        Dim name As String = System.IO.Path.GetFileName(path)
        ' Only the text before the first space of TestDate is kept. For a value of the form "A B"
        ' the cell shows "A". If there is no space the whole string is kept, and an empty TestDate
        ' gives an empty cell because Split returns one empty element.
        Dim _date As String = NewTrace.Header.TestDate.Split(" "c)(0)
        Dim range As String = NewTrace.RangeString

        FileList_AddNewEntry(path, name, _date, range, NewTrace.WavelengthString, NewTrace.PulseWidthString, NewTrace.Pass)

    End Sub
    ''' <summary>
    ''' The full path goes into Name and the bare file name into Text. FileList_Refresh_PassStatus
    ''' later reloads each trace from Name, so Name must always hold the path.
    ''' </summary>
    Public Sub FileList_AddNewEntry(path As String, name As String, _date As String, range As String, wl As String, pw As String, pass As Boolean)
        Dim item As New ListViewItem


        item.Name = path
        item.Text = name
        FileList_Item_SetDate(item, _date)
        FileList_Item_SetRange(item, range)
        FileList_Item_SetWavelength(item, wl)
        FileList_Item_SetPulseWidth(item, pw)
        ' The Boolean becomes the localized Pass or Fail resource string, which is the exact text
        ' the refresh routine searches for later.
        If pass = True Then
            FileList_Item_SetPass(item, My.Resources.str_Pass)
        Else
            FileList_Item_SetPass(item, My.Resources.str_Fail)
        End If

        ' Items.Add does not check for an existing row with the same Name, so adding the same file
        ' twice gives two rows.
        ListView_FileList.Items.Add(item)

    End Sub

    ''' <summary>
    ''' This subroutine is called to update the "Pass" status of all the traces
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub FileList_Refresh_PassStatus()
        'Loop through all items in the FileList.  If that item = PASS. (and was saved by PriteNor) find the PASS/FAIL and
        'update it.
        For Each item As ListViewItem In ListView_FileList.Items
            ' Each row's trace is reloaded from the path stored in its Name. Rows whose file no
            ' longer loads are skipped and keep whatever Pass or Fail text they had.
            Dim NewTrace As OTDR_Trace_Class = New OTDR_Trace_Class(item.Name)
            If Not NewTrace.Load Then
                Continue For
            Else
                NewTrace.DeterminePassFail()
            End If

            'Go through the subItems of an item and look for "Pass"
            For Each subitem As ListViewItem.ListViewSubItem In item.SubItems

                ' Both sides are upper-cased, so the match ignores case. For example, "pass"
                ' matches the resource "Pass". Every cell in the row is checked, and any cell
                ' whose text equals either word is overwritten with the new result.
                If subitem.Text.ToUpper = My.Resources.str_Pass.ToUpper Or subitem.Text.ToUpper = My.Resources.str_Fail.ToUpper Then
                    'update the Pass/Fail
                    If NewTrace.Pass = True Then
                        subitem.Text = My.Resources.str_Pass
                    Else
                        subitem.Text = My.Resources.str_Fail
                    End If

                End If
            Next

        Next

    End Sub
#End Region

End Class
