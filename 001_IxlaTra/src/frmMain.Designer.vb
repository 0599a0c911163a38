Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ListView_FileList = New System.Windows.Forms.ListView()
        Me.FileListColumn_Name = New System.Windows.Forms.ColumnHeader()
        Me.FileListColumn_Date = New System.Windows.Forms.ColumnHeader()
        Me.FileListColumn_Range = New System.Windows.Forms.ColumnHeader()
        Me.FileListColumn_Wavelength = New System.Windows.Forms.ColumnHeader()
        Me.FileListColumn_PulseWidth = New System.Windows.Forms.ColumnHeader()
        Me.FileListColumn_Pass = New System.Windows.Forms.ColumnHeader()
        Me.FileList_ContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FileList_ContextMenuStrip_Refresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileList_ContextMenuStrip_LocateOnDisk = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectColumnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OTDR_Preview = New ZedGraph.ZedGraphControl()
        Me.Panel_ProjectProperties = New System.Windows.Forms.Panel()
        Me.Label_ProjectName = New System.Windows.Forms.Label()
        Me.TableLayoutPanel_ProjectParameters = New System.Windows.Forms.TableLayoutPanel()
        Me.Label_ProjectParameters = New System.Windows.Forms.Label()
        Me.Label_ProjectWavelengthStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectWavelength = New System.Windows.Forms.Label()
        Me.Label_ProjectRangeStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectRange = New System.Windows.Forms.Label()
        Me.Label_ProjectPulsewidthStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectPulsewidth = New System.Windows.Forms.Label()
        Me.Label_ProjectAveragesStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectAverages = New System.Windows.Forms.Label()
        Me.TableLayoutPanel_ProjectThresholds = New System.Windows.Forms.TableLayoutPanel()
        Me.Label_ProjectThresholds = New System.Windows.Forms.Label()
        Me.Label_ProjectLossThreshStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectEventLossThresh = New System.Windows.Forms.Label()
        Me.Label_ProjectEventLossReflectivityStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectEventLossReflectivity = New System.Windows.Forms.Label()
        Me.Label_ProjectLinkLossThreshStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectLinkLossThresh = New System.Windows.Forms.Label()
        Me.Label_ProjectSystemORLThreshStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectSystemOLRThresh = New System.Windows.Forms.Label()
        Me.TableLayoutPanel_ProjectNotes = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label_ProjectOperatorStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectOperator = New System.Windows.Forms.Label()
        Me.Label_ProjectCustomerStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectCustomer = New System.Windows.Forms.Label()
        Me.Label_ProjectDateStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectDate = New System.Windows.Forms.Label()
        Me.Label_ProjectFromStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectFrom = New System.Windows.Forms.Label()
        Me.Label_ProjectToStatic = New System.Windows.Forms.Label()
        Me.Label_ProjectTo = New System.Windows.Forms.Label()
        Me.ListView_ProjectList = New System.Windows.Forms.ListView()
        Me.Column_ProjectName = New System.Windows.Forms.ColumnHeader()
        Me.Column_NumFiles = New System.Windows.Forms.ColumnHeader()
        Me.Column_Date = New System.Windows.Forms.ColumnHeader()
        Me.TextBox_FileListDirectory = New System.Windows.Forms.TextBox()
        Me.ContextMenuStrip_FileListDirectoryTextBox = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelectDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDirectoryInExplorerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tab_Control = New System.Windows.Forms.TabControl()
        Me.OTDR_Tab_Page = New System.Windows.Forms.TabPage()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.Tab_Summary = New System.Windows.Forms.TabPage()
        Me.Tab_Identification = New System.Windows.Forms.TabPage()
        Me.Tab_Thresholds = New System.Windows.Forms.TabPage()
        Me.Tab_EventTable = New System.Windows.Forms.TabPage()
        Me.ListView_EventList = New System.Windows.Forms.ListView()
        Me.ColumnHeader_EventID = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader_PassFaill = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader_Distance = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader_EventLoss = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader_CumulativeLoss = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader_dBPerDist = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader_Reflectance = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader_Type = New System.Windows.Forms.ColumnHeader()
        Me.EventContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddEvent_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Event_ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ThisEvent_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModifyEvent_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveEvent_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetEndEvent_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecalculateEventLoss_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThisSpan_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetLaunch_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetReceive_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Event_ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshAnalysis_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScopeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewScopeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewLinkedLTSDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectLinkedLTSDataMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinkList = New System.Windows.Forms.ListView()
        Me.ColumnNumber = New System.Windows.Forms.ColumnHeader()
        Me.ColumnPF = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDistance = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSplice = New System.Windows.Forms.ColumnHeader()
        Me.Column2pt = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDBperKM = New System.Windows.Forms.ColumnHeader()
        Me.ColumnType = New System.Windows.Forms.ColumnHeader()
        Me.Button_AddEvent = New System.Windows.Forms.Button()
        Me.Button_RemoveEvent = New System.Windows.Forms.Button()
        Me.Button_SetEventAsEOF = New System.Windows.Forms.Button()
        Me.Button_EventSetLaunch = New System.Windows.Forms.Button()
        Me.Button_EventSetReceive = New System.Windows.Forms.Button()
        Me.Tab_Schematic = New System.Windows.Forms.TabPage()
        Me.PictureBox_Schematic = New System.Windows.Forms.PictureBox()
        Me.Tab_Measurements = New System.Windows.Forms.TabPage()
        Me.Tab_Scope = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox_Scope = New System.Windows.Forms.PictureBox()
        Me.PictureBox_Scope2 = New System.Windows.Forms.PictureBox()
        Me.Label_ScopeImage1Filename = New System.Windows.Forms.Label()
        Me.Label_ScopeImage2Filename = New System.Windows.Forms.Label()
        Me.Tab_LTS = New System.Windows.Forms.TabPage()
        Me.DataGridView_LTS = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Button_LTS_Measurement_Link = New System.Windows.Forms.Button()
        Me.OTDR_Map = New ZedGraph.ZedGraphControl()
        Me.Panel_OTDRGraph = New System.Windows.Forms.Panel()
        Me.OTDR_Graph = New ZedGraph.ZedGraphControl()
        Me.VScrollBar1 = New System.Windows.Forms.VScrollBar()
        Me.HScrollBar1 = New System.Windows.Forms.HScrollBar()
        Me.Label_CursorA = New System.Windows.Forms.Label()
        Me.Label_CursorB = New System.Windows.Forms.Label()
        Me.Button_ZoomScrollbarControl = New System.Windows.Forms.Button()
        Me.OSA_Tab_Page = New System.Windows.Forms.TabPage()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.OSA_Graph = New ZedGraph.ZedGraphControl()
        Me.StatsExpanded = New System.Windows.Forms.DataGridView()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.StatsExpandButton = New System.Windows.Forms.PictureBox()
        Me.Stats = New System.Windows.Forms.DataGridView()
        Me.Table = New System.Windows.Forms.DataGridView()
        Me.TLS_Tab_Page = New System.Windows.Forms.TabPage()
        Me.SplitContainer10 = New System.Windows.Forms.SplitContainer()
        Me.TLS_SelectCommand_Label = New System.Windows.Forms.Label()
        Me.TLS_Command_ComboBox = New System.Windows.Forms.ComboBox()
        Me.TLS_Parameter1_Label = New System.Windows.Forms.Label()
        Me.TLS_Parameter1_TextBox = New System.Windows.Forms.TextBox()
        Me.TLS_Parameter2_Label = New System.Windows.Forms.Label()
        Me.TLS_Parameter2_TextBox = New System.Windows.Forms.TextBox()
        Me.TLS_Parameter3_Label = New System.Windows.Forms.Label()
        Me.TLS_Parameter3_TextBox = New System.Windows.Forms.TextBox()
        Me.TLS_Parameter4_Label = New System.Windows.Forms.Label()
        Me.TLS_Parameter4_TextBox = New System.Windows.Forms.TextBox()
        Me.TLS_AddToScript_Button = New System.Windows.Forms.Button()
        Me.TLS_AddToSub1_Button = New System.Windows.Forms.Button()
        Me.TLS_AddToSub2_Button = New System.Windows.Forms.Button()
        Me.TLS_AddToSub3_Button = New System.Windows.Forms.Button()
        Me.TLS_History_Label = New System.Windows.Forms.Label()
        Me.TLS_CommandHistory_ListBox = New System.Windows.Forms.ListBox()
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer()
        Me.TLS_Script_TextBox = New System.Windows.Forms.TextBox()
        Me.TLS_Script_Label = New System.Windows.Forms.Label()
        Me.TLS_RunScript_Button = New System.Windows.Forms.Button()
        Me.SplitContainer8 = New System.Windows.Forms.SplitContainer()
        Me.TLS_Sub1_TextBox = New System.Windows.Forms.TextBox()
        Me.SplitContainer9 = New System.Windows.Forms.SplitContainer()
        Me.TLS_Sub2_TextBox = New System.Windows.Forms.TextBox()
        Me.TLS_Sub3_TextBox = New System.Windows.Forms.TextBox()
        Me.LTS_Tab_Page = New System.Windows.Forms.TabPage()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.c850 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.c1300 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.c1310 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.c1490 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.c1550 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.c1625 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cComments = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox_LTS_File = New System.Windows.Forms.GroupBox()
        Me.GroupBox_LTS_Images = New System.Windows.Forms.GroupBox()
        Me.PictureBox_LTS_Image1 = New System.Windows.Forms.PictureBox()
        Me.TextBox_LTS_Image1_Label = New System.Windows.Forms.TextBox()
        Me.Button_LTS_Image1_SelectClear = New System.Windows.Forms.Button()
        Me.PictureBox_LTS_Image2 = New System.Windows.Forms.PictureBox()
        Me.TextBox_LTS_Image2_Label = New System.Windows.Forms.TextBox()
        Me.Button_LTS_Image2_SelectClear = New System.Windows.Forms.Button()
        Me.GroupBox_LTS_Header = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_Customer = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_Operator = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_Company = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_Date = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_CableID = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_FiberID = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_CableType = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_FiberType = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_LocationFrom = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_LocationTo = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox_LTS_Notes = New System.Windows.Forms.TextBox()
        Me.Button_LTS_ApplyHeaderToFile = New System.Windows.Forms.Button()
        Me.Button_LTS_ApplyHeaderToAllFiles = New System.Windows.Forms.Button()
        Me.LTS_DataGridView = New System.Windows.Forms.DataGridView()
        Me.Column_Wavelength = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Absolute = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Relative = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Reference = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LTSContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LTS_CM_AssociateWithTrace = New System.Windows.Forms.ToolStripMenuItem()
        Me.LTS_CM_AssociateWithFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.LTS_CM_Cancel = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileListContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.NewFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.LocateOnDiskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatsCollapseButton = New System.Windows.Forms.PictureBox()
        Me.ScreenshotPictureBox = New System.Windows.Forms.PictureBox()
        Me.MainLoadTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ConnectionManagerTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ScopeConnectionCheckTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ScrollTimer_GraphCursorDrag = New System.Windows.Forms.Timer(Me.components)
        Me.ScrollTimer_MapCursorDrag = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip_Connection = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolTip_MouseWheelMode = New System.Windows.Forms.ToolTip(Me.components)
        Me.ImageListRed = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListGreen = New System.Windows.Forms.ImageList(Me.components)
        Me.SerialPort2 = New System.IO.Ports.SerialPort(Me.components)
        Me.BackgroundWorker_UpdateFileList = New System.ComponentModel.BackgroundWorker()
        Me.FileSystemWatcher = New System.IO.FileSystemWatcher()
        Me.Process1 = New System.Diagnostics.Process()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog_LTS = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.FolderBrowserDialog_ScopeSave = New System.Windows.Forms.FolderBrowserDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.FileList_ContextMenuStrip.SuspendLayout()
        Me.Panel_ProjectProperties.SuspendLayout()
        Me.TableLayoutPanel_ProjectParameters.SuspendLayout()
        Me.TableLayoutPanel_ProjectThresholds.SuspendLayout()
        Me.TableLayoutPanel_ProjectNotes.SuspendLayout()
        Me.ContextMenuStrip_FileListDirectoryTextBox.SuspendLayout()
        Me.Tab_Control.SuspendLayout()
        Me.OTDR_Tab_Page.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.Tab_EventTable.SuspendLayout()
        Me.EventContextMenu.SuspendLayout()
        Me.Tab_Schematic.SuspendLayout()
        Me.Tab_Scope.SuspendLayout()
        Me.Tab_LTS.SuspendLayout()
        CType(Me.DataGridView_LTS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_OTDRGraph.SuspendLayout()
        Me.OSA_Tab_Page.SuspendLayout()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.StatsExpanded, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        CType(Me.Stats, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Table, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TLS_Tab_Page.SuspendLayout()
        Me.SplitContainer10.Panel1.SuspendLayout()
        Me.SplitContainer10.Panel2.SuspendLayout()
        Me.SplitContainer10.SuspendLayout()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        Me.SplitContainer8.Panel1.SuspendLayout()
        Me.SplitContainer8.Panel2.SuspendLayout()
        Me.SplitContainer8.SuspendLayout()
        Me.SplitContainer9.Panel1.SuspendLayout()
        Me.SplitContainer9.Panel2.SuspendLayout()
        Me.SplitContainer9.SuspendLayout()
        Me.LTS_Tab_Page.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox_LTS_File.SuspendLayout()
        Me.GroupBox_LTS_Images.SuspendLayout()
        Me.GroupBox_LTS_Header.SuspendLayout()
        CType(Me.LTS_DataGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LTSContextMenuStrip.SuspendLayout()
        Me.FileListContextMenu.SuspendLayout()
        CType(Me.FileSystemWatcher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(1100, 24)
        Me.MainMenu.TabIndex = 0
        '
        'MainToolStrip
        '
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(1100, 25)
        Me.MainToolStrip.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 49)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView_FileList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.OTDR_Preview)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel_ProjectProperties)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ListView_ProjectList)
        Me.SplitContainer1.Panel1.Controls.Add(Me.TextBox_FileListDirectory)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Tab_Control)
        Me.SplitContainer1.Size = New System.Drawing.Size(1100, 701)
        Me.SplitContainer1.SplitterDistance = 230
        Me.SplitContainer1.TabIndex = 2
        '
        'ListView_FileList
        '
        Me.ListView_FileList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.FileListColumn_Name, Me.FileListColumn_Date, Me.FileListColumn_Range, Me.FileListColumn_Wavelength, Me.FileListColumn_PulseWidth, Me.FileListColumn_Pass})
        Me.ListView_FileList.ContextMenuStrip = Me.FileList_ContextMenuStrip
        Me.ListView_FileList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_FileList.FullRowSelect = True
        Me.ListView_FileList.HideSelection = False
        Me.ListView_FileList.Location = New System.Drawing.Point(0, 200)
        Me.ListView_FileList.Name = "ListView_FileList"
        Me.ListView_FileList.Size = New System.Drawing.Size(230, 501)
        Me.ListView_FileList.TabIndex = 2
        Me.ListView_FileList.UseCompatibleStateImageBehavior = False
        Me.ListView_FileList.View = System.Windows.Forms.View.Details
        '
        'FileListColumn_Name
        '
        Me.FileListColumn_Name.Text = "Name"
        '
        'FileListColumn_Date
        '
        Me.FileListColumn_Date.Text = "Date"
        '
        'FileListColumn_Range
        '
        Me.FileListColumn_Range.Text = "Range"
        '
        'FileListColumn_Wavelength
        '
        Me.FileListColumn_Wavelength.Text = "Wavelength"
        '
        'FileListColumn_PulseWidth
        '
        Me.FileListColumn_PulseWidth.Text = "Pulse Width"
        '
        'FileListColumn_Pass
        '
        Me.FileListColumn_Pass.Text = "Pass"
        '
        'FileList_ContextMenuStrip
        '
        Me.FileList_ContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileList_ContextMenuStrip_Refresh, Me.FileList_ContextMenuStrip_LocateOnDisk, Me.ToolStripSeparator5, Me.SelectColumnsToolStripMenuItem})
        Me.FileList_ContextMenuStrip.Name = "FileList_ContextMenuStrip"
        Me.FileList_ContextMenuStrip.Size = New System.Drawing.Size(160, 76)
        '
        'FileList_ContextMenuStrip_Refresh
        '
        Me.FileList_ContextMenuStrip_Refresh.Name = "FileList_ContextMenuStrip_Refresh"
        Me.FileList_ContextMenuStrip_Refresh.Size = New System.Drawing.Size(159, 22)
        Me.FileList_ContextMenuStrip_Refresh.Text = "Refresh"
        '
        'FileList_ContextMenuStrip_LocateOnDisk
        '
        Me.FileList_ContextMenuStrip_LocateOnDisk.Name = "FileList_ContextMenuStrip_LocateOnDisk"
        Me.FileList_ContextMenuStrip_LocateOnDisk.Size = New System.Drawing.Size(159, 22)
        Me.FileList_ContextMenuStrip_LocateOnDisk.Text = "Locate on Disk"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(156, 6)
        '
        'SelectColumnsToolStripMenuItem
        '
        Me.SelectColumnsToolStripMenuItem.Name = "SelectColumnsToolStripMenuItem"
        Me.SelectColumnsToolStripMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SelectColumnsToolStripMenuItem.Text = "Select Columns..."
        '
        'OTDR_Preview
        '
        Me.OTDR_Preview.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OTDR_Preview.Location = New System.Drawing.Point(0, 271)
        Me.OTDR_Preview.Name = "OTDR_Preview"
        Me.OTDR_Preview.Size = New System.Drawing.Size(230, 100)
        Me.OTDR_Preview.TabIndex = 3
        Me.OTDR_Preview.Visible = False
        '
        'Panel_ProjectProperties
        '
        Me.Panel_ProjectProperties.AutoScroll = True
        Me.Panel_ProjectProperties.Controls.Add(Me.Label_ProjectName)
        Me.Panel_ProjectProperties.Controls.Add(Me.TableLayoutPanel_ProjectParameters)
        Me.Panel_ProjectProperties.Controls.Add(Me.TableLayoutPanel_ProjectThresholds)
        Me.Panel_ProjectProperties.Controls.Add(Me.TableLayoutPanel_ProjectNotes)
        Me.Panel_ProjectProperties.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_ProjectProperties.Location = New System.Drawing.Point(0, 371)
        Me.Panel_ProjectProperties.Name = "Panel_ProjectProperties"
        Me.Panel_ProjectProperties.Size = New System.Drawing.Size(230, 330)
        Me.Panel_ProjectProperties.TabIndex = 4
        Me.Panel_ProjectProperties.Visible = False
        '
        'Label_ProjectName
        '
        Me.Label_ProjectName.AutoSize = True
        Me.Label_ProjectName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label_ProjectName.Location = New System.Drawing.Point(10, 5)
        Me.Label_ProjectName.Name = "Label_ProjectName"
        Me.Label_ProjectName.Size = New System.Drawing.Size(48, 15)
        Me.Label_ProjectName.TabIndex = 0
        Me.Label_ProjectName.Text = "Project"
        '
        'TableLayoutPanel_ProjectParameters
        '
        Me.TableLayoutPanel_ProjectParameters.ColumnCount = 2
        Me.TableLayoutPanel_ProjectParameters.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_ProjectParameters.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectParameters, 0, 0)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectWavelengthStatic, 0, 1)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectWavelength, 1, 1)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectRangeStatic, 0, 2)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectRange, 1, 2)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectPulsewidthStatic, 0, 3)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectPulsewidth, 1, 3)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectAveragesStatic, 0, 4)
        Me.TableLayoutPanel_ProjectParameters.Controls.Add(Me.Label_ProjectAverages, 1, 4)
        Me.TableLayoutPanel_ProjectParameters.Location = New System.Drawing.Point(19, 25)
        Me.TableLayoutPanel_ProjectParameters.Name = "TableLayoutPanel_ProjectParameters"
        Me.TableLayoutPanel_ProjectParameters.RowCount = 5
        Me.TableLayoutPanel_ProjectParameters.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectParameters.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectParameters.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectParameters.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectParameters.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectParameters.Size = New System.Drawing.Size(192, 90)
        Me.TableLayoutPanel_ProjectParameters.TabIndex = 1
        '
        'Label_ProjectParameters
        '
        Me.Label_ProjectParameters.AutoSize = True
        Me.TableLayoutPanel_ProjectParameters.SetColumnSpan(Me.Label_ProjectParameters, 2)
        Me.Label_ProjectParameters.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label_ProjectParameters.Name = "Label_ProjectParameters"
        Me.Label_ProjectParameters.Text = "Parameters"
        '
        'Label_ProjectWavelengthStatic
        '
        Me.Label_ProjectWavelengthStatic.AutoSize = True
        Me.Label_ProjectWavelengthStatic.Name = "Label_ProjectWavelengthStatic"
        Me.Label_ProjectWavelengthStatic.Text = "Wavelength"
        '
        'Label_ProjectWavelength
        '
        Me.Label_ProjectWavelength.AutoSize = True
        Me.Label_ProjectWavelength.Name = "Label_ProjectWavelength"
        '
        'Label_ProjectRangeStatic
        '
        Me.Label_ProjectRangeStatic.AutoSize = True
        Me.Label_ProjectRangeStatic.Name = "Label_ProjectRangeStatic"
        Me.Label_ProjectRangeStatic.Text = "Range"
        '
        'Label_ProjectRange
        '
        Me.Label_ProjectRange.AutoSize = True
        Me.Label_ProjectRange.Name = "Label_ProjectRange"
        '
        'Label_ProjectPulsewidthStatic
        '
        Me.Label_ProjectPulsewidthStatic.AutoSize = True
        Me.Label_ProjectPulsewidthStatic.Name = "Label_ProjectPulsewidthStatic"
        Me.Label_ProjectPulsewidthStatic.Text = "Pulse Width"
        '
        'Label_ProjectPulsewidth
        '
        Me.Label_ProjectPulsewidth.AutoSize = True
        Me.Label_ProjectPulsewidth.Name = "Label_ProjectPulsewidth"
        '
        'Label_ProjectAveragesStatic
        '
        Me.Label_ProjectAveragesStatic.AutoSize = True
        Me.Label_ProjectAveragesStatic.Name = "Label_ProjectAveragesStatic"
        Me.Label_ProjectAveragesStatic.Text = "Averages"
        '
        'Label_ProjectAverages
        '
        Me.Label_ProjectAverages.AutoSize = True
        Me.Label_ProjectAverages.Name = "Label_ProjectAverages"
        '
        'TableLayoutPanel_ProjectThresholds
        '
        Me.TableLayoutPanel_ProjectThresholds.ColumnCount = 2
        Me.TableLayoutPanel_ProjectThresholds.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_ProjectThresholds.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectThresholds, 0, 0)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectLossThreshStatic, 0, 1)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectEventLossThresh, 1, 1)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectEventLossReflectivityStatic, 0, 2)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectEventLossReflectivity, 1, 2)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectLinkLossThreshStatic, 0, 3)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectLinkLossThresh, 1, 3)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectSystemORLThreshStatic, 0, 4)
        Me.TableLayoutPanel_ProjectThresholds.Controls.Add(Me.Label_ProjectSystemOLRThresh, 1, 4)
        Me.TableLayoutPanel_ProjectThresholds.Location = New System.Drawing.Point(19, 120)
        Me.TableLayoutPanel_ProjectThresholds.Name = "TableLayoutPanel_ProjectThresholds"
        Me.TableLayoutPanel_ProjectThresholds.RowCount = 5
        Me.TableLayoutPanel_ProjectThresholds.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectThresholds.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectThresholds.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectThresholds.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectThresholds.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectThresholds.Size = New System.Drawing.Size(192, 90)
        Me.TableLayoutPanel_ProjectThresholds.TabIndex = 2
        '
        'Label_ProjectThresholds
        '
        Me.Label_ProjectThresholds.AutoSize = True
        Me.TableLayoutPanel_ProjectThresholds.SetColumnSpan(Me.Label_ProjectThresholds, 2)
        Me.Label_ProjectThresholds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label_ProjectThresholds.Name = "Label_ProjectThresholds"
        Me.Label_ProjectThresholds.Text = "Thresholds"
        '
        'Label_ProjectLossThreshStatic
        '
        Me.Label_ProjectLossThreshStatic.AutoSize = True
        Me.Label_ProjectLossThreshStatic.Name = "Label_ProjectLossThreshStatic"
        Me.Label_ProjectLossThreshStatic.Text = "Event Loss"
        '
        'Label_ProjectEventLossThresh
        '
        Me.Label_ProjectEventLossThresh.AutoSize = True
        Me.Label_ProjectEventLossThresh.Name = "Label_ProjectEventLossThresh"
        '
        'Label_ProjectEventLossReflectivityStatic
        '
        Me.Label_ProjectEventLossReflectivityStatic.AutoSize = True
        Me.Label_ProjectEventLossReflectivityStatic.Name = "Label_ProjectEventLossReflectivityStatic"
        Me.Label_ProjectEventLossReflectivityStatic.Text = "Reflectance"
        '
        'Label_ProjectEventLossReflectivity
        '
        Me.Label_ProjectEventLossReflectivity.AutoSize = True
        Me.Label_ProjectEventLossReflectivity.Name = "Label_ProjectEventLossReflectivity"
        '
        'Label_ProjectLinkLossThreshStatic
        '
        Me.Label_ProjectLinkLossThreshStatic.AutoSize = True
        Me.Label_ProjectLinkLossThreshStatic.Name = "Label_ProjectLinkLossThreshStatic"
        Me.Label_ProjectLinkLossThreshStatic.Text = "Link Loss"
        '
        'Label_ProjectLinkLossThresh
        '
        Me.Label_ProjectLinkLossThresh.AutoSize = True
        Me.Label_ProjectLinkLossThresh.Name = "Label_ProjectLinkLossThresh"
        '
        'Label_ProjectSystemORLThreshStatic
        '
        Me.Label_ProjectSystemORLThreshStatic.AutoSize = True
        Me.Label_ProjectSystemORLThreshStatic.Name = "Label_ProjectSystemORLThreshStatic"
        Me.Label_ProjectSystemORLThreshStatic.Text = "System ORL"
        '
        'Label_ProjectSystemOLRThresh
        '
        Me.Label_ProjectSystemOLRThresh.AutoSize = True
        Me.Label_ProjectSystemOLRThresh.Name = "Label_ProjectSystemOLRThresh"
        '
        'TableLayoutPanel_ProjectNotes
        '
        Me.TableLayoutPanel_ProjectNotes.ColumnCount = 2
        Me.TableLayoutPanel_ProjectNotes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_ProjectNotes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectOperatorStatic, 0, 1)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectOperator, 1, 1)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectCustomerStatic, 0, 2)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectCustomer, 1, 2)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectDateStatic, 0, 3)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectDate, 1, 3)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectFromStatic, 0, 4)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectFrom, 1, 4)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectToStatic, 0, 5)
        Me.TableLayoutPanel_ProjectNotes.Controls.Add(Me.Label_ProjectTo, 1, 5)
        Me.TableLayoutPanel_ProjectNotes.Location = New System.Drawing.Point(19, 215)
        Me.TableLayoutPanel_ProjectNotes.Name = "TableLayoutPanel_ProjectNotes"
        Me.TableLayoutPanel_ProjectNotes.RowCount = 6
        Me.TableLayoutPanel_ProjectNotes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectNotes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectNotes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectNotes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectNotes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectNotes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel_ProjectNotes.Size = New System.Drawing.Size(192, 108)
        Me.TableLayoutPanel_ProjectNotes.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.TableLayoutPanel_ProjectNotes.SetColumnSpan(Me.Label1, 2)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Notes"
        '
        'Label_ProjectOperatorStatic
        '
        Me.Label_ProjectOperatorStatic.AutoSize = True
        Me.Label_ProjectOperatorStatic.Name = "Label_ProjectOperatorStatic"
        Me.Label_ProjectOperatorStatic.Text = "Operator"
        '
        'Label_ProjectOperator
        '
        Me.Label_ProjectOperator.AutoSize = True
        Me.Label_ProjectOperator.Name = "Label_ProjectOperator"
        '
        'Label_ProjectCustomerStatic
        '
        Me.Label_ProjectCustomerStatic.AutoSize = True
        Me.Label_ProjectCustomerStatic.Name = "Label_ProjectCustomerStatic"
        Me.Label_ProjectCustomerStatic.Text = "Customer"
        '
        'Label_ProjectCustomer
        '
        Me.Label_ProjectCustomer.AutoSize = True
        Me.Label_ProjectCustomer.Name = "Label_ProjectCustomer"
        '
        'Label_ProjectDateStatic
        '
        Me.Label_ProjectDateStatic.AutoSize = True
        Me.Label_ProjectDateStatic.Name = "Label_ProjectDateStatic"
        Me.Label_ProjectDateStatic.Text = "Date"
        '
        'Label_ProjectDate
        '
        Me.Label_ProjectDate.AutoSize = True
        Me.Label_ProjectDate.Name = "Label_ProjectDate"
        '
        'Label_ProjectFromStatic
        '
        Me.Label_ProjectFromStatic.AutoSize = True
        Me.Label_ProjectFromStatic.Name = "Label_ProjectFromStatic"
        Me.Label_ProjectFromStatic.Text = "From"
        '
        'Label_ProjectFrom
        '
        Me.Label_ProjectFrom.AutoSize = True
        Me.Label_ProjectFrom.Name = "Label_ProjectFrom"
        '
        'Label_ProjectToStatic
        '
        Me.Label_ProjectToStatic.AutoSize = True
        Me.Label_ProjectToStatic.Name = "Label_ProjectToStatic"
        Me.Label_ProjectToStatic.Text = "To"
        '
        'Label_ProjectTo
        '
        Me.Label_ProjectTo.AutoSize = True
        Me.Label_ProjectTo.Name = "Label_ProjectTo"
        '
        'ListView_ProjectList
        '
        Me.ListView_ProjectList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Column_ProjectName, Me.Column_NumFiles, Me.Column_Date})
        Me.ListView_ProjectList.Dock = System.Windows.Forms.DockStyle.Top
        Me.ListView_ProjectList.FullRowSelect = True
        Me.ListView_ProjectList.HideSelection = False
        Me.ListView_ProjectList.Location = New System.Drawing.Point(0, 20)
        Me.ListView_ProjectList.MultiSelect = False
        Me.ListView_ProjectList.Name = "ListView_ProjectList"
        Me.ListView_ProjectList.Size = New System.Drawing.Size(230, 180)
        Me.ListView_ProjectList.TabIndex = 1
        Me.ListView_ProjectList.UseCompatibleStateImageBehavior = False
        Me.ListView_ProjectList.View = System.Windows.Forms.View.Details
        '
        'Column_ProjectName
        '
        Me.Column_ProjectName.Text = "Folder Name"
        '
        'Column_NumFiles
        '
        Me.Column_NumFiles.Text = "Files"
        '
        'Column_Date
        '
        Me.Column_Date.Text = "Date"
        '
        'TextBox_FileListDirectory
        '
        Me.TextBox_FileListDirectory.ContextMenuStrip = Me.ContextMenuStrip_FileListDirectoryTextBox
        Me.TextBox_FileListDirectory.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBox_FileListDirectory.Location = New System.Drawing.Point(0, 0)
        Me.TextBox_FileListDirectory.Name = "TextBox_FileListDirectory"
        Me.TextBox_FileListDirectory.ReadOnly = True
        Me.TextBox_FileListDirectory.Size = New System.Drawing.Size(230, 20)
        Me.TextBox_FileListDirectory.TabIndex = 0
        '
        'ContextMenuStrip_FileListDirectoryTextBox
        '
        Me.ContextMenuStrip_FileListDirectoryTextBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectDirectoryToolStripMenuItem, Me.OpenDirectoryInExplorerToolStripMenuItem})
        Me.ContextMenuStrip_FileListDirectoryTextBox.Name = "ContextMenuStrip_FileListDirectoryTextBox"
        Me.ContextMenuStrip_FileListDirectoryTextBox.Size = New System.Drawing.Size(210, 48)
        '
        'SelectDirectoryToolStripMenuItem
        '
        Me.SelectDirectoryToolStripMenuItem.Name = "SelectDirectoryToolStripMenuItem"
        Me.SelectDirectoryToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.SelectDirectoryToolStripMenuItem.Text = "Select Directory..."
        '
        'OpenDirectoryInExplorerToolStripMenuItem
        '
        Me.OpenDirectoryInExplorerToolStripMenuItem.Name = "OpenDirectoryInExplorerToolStripMenuItem"
        Me.OpenDirectoryInExplorerToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.OpenDirectoryInExplorerToolStripMenuItem.Text = "Open Directory in Explorer"
        '
        'Tab_Control
        '
        Me.Tab_Control.Controls.Add(Me.OTDR_Tab_Page)
        Me.Tab_Control.Controls.Add(Me.OSA_Tab_Page)
        Me.Tab_Control.Controls.Add(Me.TLS_Tab_Page)
        Me.Tab_Control.Controls.Add(Me.LTS_Tab_Page)
        Me.Tab_Control.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tab_Control.Location = New System.Drawing.Point(0, 0)
        Me.Tab_Control.Name = "Tab_Control"
        Me.Tab_Control.SelectedIndex = 0
        Me.Tab_Control.Size = New System.Drawing.Size(866, 701)
        Me.Tab_Control.TabIndex = 0
        '
        'OTDR_Tab_Page
        '
        Me.OTDR_Tab_Page.Controls.Add(Me.SplitContainer3)
        Me.OTDR_Tab_Page.Location = New System.Drawing.Point(4, 22)
        Me.OTDR_Tab_Page.Name = "OTDR_Tab_Page"
        Me.OTDR_Tab_Page.Size = New System.Drawing.Size(858, 675)
        Me.OTDR_Tab_Page.TabIndex = 0
        Me.OTDR_Tab_Page.Text = "OTDR"
        Me.OTDR_Tab_Page.UseVisualStyleBackColor = True
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.Panel_OTDRGraph)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Label_CursorA)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Label_CursorB)
        Me.SplitContainer3.Panel2.Controls.Add(Me.Button_ZoomScrollbarControl)
        Me.SplitContainer3.Panel2.Padding = New System.Windows.Forms.Padding(0, 24, 0, 0)
        Me.SplitContainer3.Size = New System.Drawing.Size(858, 675)
        Me.SplitContainer3.SplitterDistance = 300
        Me.SplitContainer3.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TabControl2)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.OTDR_Map)
        Me.SplitContainer2.Size = New System.Drawing.Size(858, 300)
        Me.SplitContainer2.SplitterDistance = 600
        Me.SplitContainer2.TabIndex = 0
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.Tab_Summary)
        Me.TabControl2.Controls.Add(Me.Tab_Identification)
        Me.TabControl2.Controls.Add(Me.Tab_Thresholds)
        Me.TabControl2.Controls.Add(Me.Tab_EventTable)
        Me.TabControl2.Controls.Add(Me.Tab_Schematic)
        Me.TabControl2.Controls.Add(Me.Tab_Measurements)
        Me.TabControl2.Controls.Add(Me.Tab_Scope)
        Me.TabControl2.Controls.Add(Me.Tab_LTS)
        Me.TabControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl2.Location = New System.Drawing.Point(0, 0)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(600, 300)
        Me.TabControl2.TabIndex = 0
        '
        'Tab_Summary
        '
        Me.Tab_Summary.BackColor = System.Drawing.Color.White
        Me.Tab_Summary.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Summary.Name = "Tab_Summary"
        Me.Tab_Summary.Size = New System.Drawing.Size(592, 274)
        Me.Tab_Summary.TabIndex = 0
        Me.Tab_Summary.Text = "Summary"
        '
        'Tab_Identification
        '
        Me.Tab_Identification.BackColor = System.Drawing.Color.White
        Me.Tab_Identification.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Identification.Name = "Tab_Identification"
        Me.Tab_Identification.Size = New System.Drawing.Size(592, 274)
        Me.Tab_Identification.TabIndex = 1
        Me.Tab_Identification.Text = "Identification"
        '
        'Tab_Thresholds
        '
        Me.Tab_Thresholds.BackColor = System.Drawing.Color.White
        Me.Tab_Thresholds.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Thresholds.Name = "Tab_Thresholds"
        Me.Tab_Thresholds.Size = New System.Drawing.Size(592, 274)
        Me.Tab_Thresholds.TabIndex = 2
        Me.Tab_Thresholds.Text = "Thresholds"
        '
        'Tab_EventTable
        '
        Me.Tab_EventTable.Controls.Add(Me.ListView_EventList)
        Me.Tab_EventTable.Controls.Add(Me.LinkList)
        Me.Tab_EventTable.Controls.Add(Me.Button_AddEvent)
        Me.Tab_EventTable.Controls.Add(Me.Button_RemoveEvent)
        Me.Tab_EventTable.Controls.Add(Me.Button_SetEventAsEOF)
        Me.Tab_EventTable.Controls.Add(Me.Button_EventSetLaunch)
        Me.Tab_EventTable.Controls.Add(Me.Button_EventSetReceive)
        Me.Tab_EventTable.Location = New System.Drawing.Point(4, 22)
        Me.Tab_EventTable.Name = "Tab_EventTable"
        Me.Tab_EventTable.Padding = New System.Windows.Forms.Padding(0, 30, 0, 0)
        Me.Tab_EventTable.Size = New System.Drawing.Size(592, 274)
        Me.Tab_EventTable.TabIndex = 3
        Me.Tab_EventTable.Text = "Event Table"
        Me.Tab_EventTable.UseVisualStyleBackColor = True
        '
        'ListView_EventList
        '
        Me.ListView_EventList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader_EventID, Me.ColumnHeader_PassFaill, Me.ColumnHeader_Distance, Me.ColumnHeader_EventLoss, Me.ColumnHeader_CumulativeLoss, Me.ColumnHeader_dBPerDist, Me.ColumnHeader_Reflectance, Me.ColumnHeader_Type})
        Me.ListView_EventList.ContextMenuStrip = Me.EventContextMenu
        Me.ListView_EventList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView_EventList.FullRowSelect = True
        Me.ListView_EventList.HideSelection = False
        Me.ListView_EventList.Location = New System.Drawing.Point(0, 30)
        Me.ListView_EventList.MultiSelect = False
        Me.ListView_EventList.Name = "ListView_EventList"
        Me.ListView_EventList.Size = New System.Drawing.Size(592, 244)
        Me.ListView_EventList.TabIndex = 0
        Me.ListView_EventList.UseCompatibleStateImageBehavior = False
        Me.ListView_EventList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader_EventID
        '
        Me.ColumnHeader_EventID.Text = "Event"
        '
        'ColumnHeader_PassFaill
        '
        Me.ColumnHeader_PassFaill.Text = "Pass/Fail"
        '
        'ColumnHeader_Distance
        '
        Me.ColumnHeader_Distance.Text = "Distance"
        '
        'ColumnHeader_EventLoss
        '
        Me.ColumnHeader_EventLoss.Text = "Event Loss"
        '
        'ColumnHeader_CumulativeLoss
        '
        Me.ColumnHeader_CumulativeLoss.Text = "Cumulative Loss"
        '
        'ColumnHeader_dBPerDist
        '
        Me.ColumnHeader_dBPerDist.Text = "dB/Dist"
        '
        'ColumnHeader_Reflectance
        '
        Me.ColumnHeader_Reflectance.Text = "Reflectance"
        '
        'ColumnHeader_Type
        '
        Me.ColumnHeader_Type.Text = "Type"
        '
        'EventContextMenu
        '
        Me.EventContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddEvent_ToolStripMenuItem, Me.Event_ToolStripSeparator1, Me.ThisEvent_ToolStripMenuItem, Me.ThisSpan_ToolStripMenuItem, Me.Event_ToolStripSeparator2, Me.RefreshAnalysis_ToolStripMenuItem, Me.ScopeToolStripMenuItem, Me.ViewLinkedLTSDataMenuItem, Me.SelectLinkedLTSDataMenuItem})
        Me.EventContextMenu.Name = "EventContextMenu"
        Me.EventContextMenu.Size = New System.Drawing.Size(200, 170)
        '
        'AddEvent_ToolStripMenuItem
        '
        Me.AddEvent_ToolStripMenuItem.Name = "AddEvent_ToolStripMenuItem"
        Me.AddEvent_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.AddEvent_ToolStripMenuItem.Text = "Add Event"
        '
        'Event_ToolStripSeparator1
        '
        Me.Event_ToolStripSeparator1.Name = "Event_ToolStripSeparator1"
        Me.Event_ToolStripSeparator1.Size = New System.Drawing.Size(196, 6)
        '
        'ThisEvent_ToolStripMenuItem
        '
        Me.ThisEvent_ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModifyEvent_ToolStripMenuItem, Me.RemoveEvent_ToolStripMenuItem, Me.SetEndEvent_ToolStripMenuItem, Me.RecalculateEventLoss_ToolStripMenuItem})
        Me.ThisEvent_ToolStripMenuItem.Name = "ThisEvent_ToolStripMenuItem"
        Me.ThisEvent_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ThisEvent_ToolStripMenuItem.Text = "This Event"
        '
        'ModifyEvent_ToolStripMenuItem
        '
        Me.ModifyEvent_ToolStripMenuItem.Name = "ModifyEvent_ToolStripMenuItem"
        Me.ModifyEvent_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ModifyEvent_ToolStripMenuItem.Text = "Modify Event"
        Me.ModifyEvent_ToolStripMenuItem.Visible = False
        '
        'RemoveEvent_ToolStripMenuItem
        '
        Me.RemoveEvent_ToolStripMenuItem.Name = "RemoveEvent_ToolStripMenuItem"
        Me.RemoveEvent_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.RemoveEvent_ToolStripMenuItem.Text = "Remove Event"
        '
        'SetEndEvent_ToolStripMenuItem
        '
        Me.SetEndEvent_ToolStripMenuItem.Name = "SetEndEvent_ToolStripMenuItem"
        Me.SetEndEvent_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SetEndEvent_ToolStripMenuItem.Text = "Set as End"
        '
        'RecalculateEventLoss_ToolStripMenuItem
        '
        Me.RecalculateEventLoss_ToolStripMenuItem.Name = "RecalculateEventLoss_ToolStripMenuItem"
        Me.RecalculateEventLoss_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.RecalculateEventLoss_ToolStripMenuItem.Text = "Recalculate Event Loss"
        '
        'ThisSpan_ToolStripMenuItem
        '
        Me.ThisSpan_ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetLaunch_ToolStripMenuItem, Me.SetReceive_ToolStripMenuItem})
        Me.ThisSpan_ToolStripMenuItem.Name = "ThisSpan_ToolStripMenuItem"
        Me.ThisSpan_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ThisSpan_ToolStripMenuItem.Text = "This Span"
        '
        'SetLaunch_ToolStripMenuItem
        '
        Me.SetLaunch_ToolStripMenuItem.Name = "SetLaunch_ToolStripMenuItem"
        Me.SetLaunch_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SetLaunch_ToolStripMenuItem.Text = "Set as Launch Fiber"
        '
        'SetReceive_ToolStripMenuItem
        '
        Me.SetReceive_ToolStripMenuItem.Name = "SetReceive_ToolStripMenuItem"
        Me.SetReceive_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SetReceive_ToolStripMenuItem.Text = "Set as Receive Fiber"
        '
        'Event_ToolStripSeparator2
        '
        Me.Event_ToolStripSeparator2.Name = "Event_ToolStripSeparator2"
        Me.Event_ToolStripSeparator2.Size = New System.Drawing.Size(196, 6)
        '
        'RefreshAnalysis_ToolStripMenuItem
        '
        Me.RefreshAnalysis_ToolStripMenuItem.Name = "RefreshAnalysis_ToolStripMenuItem"
        Me.RefreshAnalysis_ToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.RefreshAnalysis_ToolStripMenuItem.Text = "Refresh Analysis"
        '
        'ScopeToolStripMenuItem
        '
        Me.ScopeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ViewScopeToolStripMenuItem})
        Me.ScopeToolStripMenuItem.Name = "ScopeToolStripMenuItem"
        Me.ScopeToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ScopeToolStripMenuItem.Text = "Scope"
        Me.ScopeToolStripMenuItem.Visible = False
        '
        'ViewScopeToolStripMenuItem
        '
        Me.ViewScopeToolStripMenuItem.Name = "ViewScopeToolStripMenuItem"
        Me.ViewScopeToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ViewScopeToolStripMenuItem.Text = "View Scope Image"
        '
        'ViewLinkedLTSDataMenuItem
        '
        Me.ViewLinkedLTSDataMenuItem.Name = "ViewLinkedLTSDataMenuItem"
        Me.ViewLinkedLTSDataMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.ViewLinkedLTSDataMenuItem.Text = "View Linked LTS Data"
        Me.ViewLinkedLTSDataMenuItem.Visible = False
        '
        'SelectLinkedLTSDataMenuItem
        '
        Me.SelectLinkedLTSDataMenuItem.Name = "SelectLinkedLTSDataMenuItem"
        Me.SelectLinkedLTSDataMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.SelectLinkedLTSDataMenuItem.Text = "Link LTS Data..."
        '
        'LinkList
        '
        Me.LinkList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnNumber, Me.ColumnPF, Me.ColumnDistance, Me.ColumnSplice, Me.Column2pt, Me.ColumnDBperKM, Me.ColumnType})
        Me.LinkList.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LinkList.FullRowSelect = True
        Me.LinkList.Location = New System.Drawing.Point(0, 224)
        Me.LinkList.Name = "LinkList"
        Me.LinkList.Size = New System.Drawing.Size(592, 50)
        Me.LinkList.TabIndex = 1
        Me.LinkList.UseCompatibleStateImageBehavior = False
        Me.LinkList.View = System.Windows.Forms.View.Details
        Me.LinkList.Visible = False
        '
        'ColumnNumber
        '
        Me.ColumnNumber.Text = "Link"
        '
        'ColumnPF
        '
        Me.ColumnPF.Text = "P/F"
        '
        'ColumnDistance
        '
        Me.ColumnDistance.Text = "Distance"
        '
        'ColumnSplice
        '
        Me.ColumnSplice.Text = "Splice"
        '
        'Column2pt
        '
        Me.Column2pt.Text = "2 Point"
        '
        'ColumnDBperKM
        '
        Me.ColumnDBperKM.Text = "dB/Km"
        '
        'ColumnType
        '
        Me.ColumnType.Text = "Type"
        '
        'Button_AddEvent
        '
        Me.Button_AddEvent.Location = New System.Drawing.Point(3, 3)
        Me.Button_AddEvent.Name = "Button_AddEvent"
        Me.Button_AddEvent.Size = New System.Drawing.Size(110, 24)
        Me.Button_AddEvent.TabIndex = 2
        Me.Button_AddEvent.Text = "Add Event"
        Me.Button_AddEvent.UseVisualStyleBackColor = True
        '
        'Button_RemoveEvent
        '
        Me.Button_RemoveEvent.Location = New System.Drawing.Point(117, 3)
        Me.Button_RemoveEvent.Name = "Button_RemoveEvent"
        Me.Button_RemoveEvent.Size = New System.Drawing.Size(110, 24)
        Me.Button_RemoveEvent.TabIndex = 3
        Me.Button_RemoveEvent.Text = "Remove Event"
        Me.Button_RemoveEvent.UseVisualStyleBackColor = True
        '
        'Button_SetEventAsEOF
        '
        Me.Button_SetEventAsEOF.Location = New System.Drawing.Point(231, 3)
        Me.Button_SetEventAsEOF.Name = "Button_SetEventAsEOF"
        Me.Button_SetEventAsEOF.Size = New System.Drawing.Size(110, 24)
        Me.Button_SetEventAsEOF.TabIndex = 4
        Me.Button_SetEventAsEOF.Text = "Set as End"
        Me.Button_SetEventAsEOF.UseVisualStyleBackColor = True
        '
        'Button_EventSetLaunch
        '
        Me.Button_EventSetLaunch.Location = New System.Drawing.Point(345, 3)
        Me.Button_EventSetLaunch.Name = "Button_EventSetLaunch"
        Me.Button_EventSetLaunch.Size = New System.Drawing.Size(120, 24)
        Me.Button_EventSetLaunch.TabIndex = 5
        Me.Button_EventSetLaunch.Text = "Set as Launch Fiber"
        Me.Button_EventSetLaunch.UseVisualStyleBackColor = True
        '
        'Button_EventSetReceive
        '
        Me.Button_EventSetReceive.Location = New System.Drawing.Point(469, 3)
        Me.Button_EventSetReceive.Name = "Button_EventSetReceive"
        Me.Button_EventSetReceive.Size = New System.Drawing.Size(120, 24)
        Me.Button_EventSetReceive.TabIndex = 6
        Me.Button_EventSetReceive.Text = "Set as Receive Fiber"
        Me.Button_EventSetReceive.UseVisualStyleBackColor = True
        '
        'Tab_Schematic
        '
        Me.Tab_Schematic.BackColor = System.Drawing.Color.White
        Me.Tab_Schematic.Controls.Add(Me.PictureBox_Schematic)
        Me.Tab_Schematic.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Schematic.Name = "Tab_Schematic"
        Me.Tab_Schematic.Size = New System.Drawing.Size(592, 274)
        Me.Tab_Schematic.TabIndex = 4
        Me.Tab_Schematic.Text = "Schematic"
        '
        'PictureBox_Schematic
        '
        Me.PictureBox_Schematic.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox_Schematic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox_Schematic.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Schematic.Name = "PictureBox_Schematic"
        Me.PictureBox_Schematic.Size = New System.Drawing.Size(592, 274)
        Me.PictureBox_Schematic.TabIndex = 0
        Me.PictureBox_Schematic.TabStop = False
        '
        'Tab_Measurements
        '
        Me.Tab_Measurements.BackColor = System.Drawing.Color.White
        Me.Tab_Measurements.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Measurements.Name = "Tab_Measurements"
        Me.Tab_Measurements.Size = New System.Drawing.Size(592, 274)
        Me.Tab_Measurements.TabIndex = 5
        Me.Tab_Measurements.Text = "Measurements"
        '
        'Tab_Scope
        '
        Me.Tab_Scope.AutoScroll = True
        Me.Tab_Scope.BackColor = System.Drawing.Color.White
        Me.Tab_Scope.Controls.Add(Me.Label2)
        Me.Tab_Scope.Controls.Add(Me.Label3)
        Me.Tab_Scope.Controls.Add(Me.PictureBox_Scope)
        Me.Tab_Scope.Controls.Add(Me.PictureBox_Scope2)
        Me.Tab_Scope.Controls.Add(Me.Label_ScopeImage1Filename)
        Me.Tab_Scope.Controls.Add(Me.Label_ScopeImage2Filename)
        Me.Tab_Scope.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Scope.Name = "Tab_Scope"
        Me.Tab_Scope.Size = New System.Drawing.Size(592, 274)
        Me.Tab_Scope.TabIndex = 6
        Me.Tab_Scope.Text = "Scope"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Scope Image 1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(235, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Scope Image 2"
        '
        'PictureBox_Scope
        '
        Me.PictureBox_Scope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_Scope.Location = New System.Drawing.Point(10, 26)
        Me.PictureBox_Scope.Name = "PictureBox_Scope"
        Me.PictureBox_Scope.Size = New System.Drawing.Size(200, 180)
        Me.PictureBox_Scope.TabIndex = 2
        Me.PictureBox_Scope.TabStop = False
        '
        'PictureBox_Scope2
        '
        Me.PictureBox_Scope2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_Scope2.Location = New System.Drawing.Point(235, 26)
        Me.PictureBox_Scope2.Name = "PictureBox_Scope2"
        Me.PictureBox_Scope2.Size = New System.Drawing.Size(200, 180)
        Me.PictureBox_Scope2.TabIndex = 3
        Me.PictureBox_Scope2.TabStop = False
        '
        'Label_ScopeImage1Filename
        '
        Me.Label_ScopeImage1Filename.AutoSize = True
        Me.Label_ScopeImage1Filename.Location = New System.Drawing.Point(10, 212)
        Me.Label_ScopeImage1Filename.Name = "Label_ScopeImage1Filename"
        Me.Label_ScopeImage1Filename.Size = New System.Drawing.Size(0, 13)
        Me.Label_ScopeImage1Filename.TabIndex = 4
        '
        'Label_ScopeImage2Filename
        '
        Me.Label_ScopeImage2Filename.AutoSize = True
        Me.Label_ScopeImage2Filename.Location = New System.Drawing.Point(235, 212)
        Me.Label_ScopeImage2Filename.Name = "Label_ScopeImage2Filename"
        Me.Label_ScopeImage2Filename.Size = New System.Drawing.Size(0, 13)
        Me.Label_ScopeImage2Filename.TabIndex = 5
        '
        'Tab_LTS
        '
        Me.Tab_LTS.Controls.Add(Me.DataGridView_LTS)
        Me.Tab_LTS.Controls.Add(Me.Button_LTS_Measurement_Link)
        Me.Tab_LTS.Location = New System.Drawing.Point(4, 22)
        Me.Tab_LTS.Name = "Tab_LTS"
        Me.Tab_LTS.Padding = New System.Windows.Forms.Padding(0, 30, 0, 0)
        Me.Tab_LTS.Size = New System.Drawing.Size(592, 274)
        Me.Tab_LTS.TabIndex = 7
        Me.Tab_LTS.Text = "LTS"
        Me.Tab_LTS.UseVisualStyleBackColor = True
        '
        'DataGridView_LTS
        '
        Me.DataGridView_LTS.AllowUserToAddRows = False
        Me.DataGridView_LTS.AllowUserToDeleteRows = False
        Me.DataGridView_LTS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView_LTS.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4})
        Me.DataGridView_LTS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView_LTS.Location = New System.Drawing.Point(0, 30)
        Me.DataGridView_LTS.Name = "DataGridView_LTS"
        Me.DataGridView_LTS.ReadOnly = True
        Me.DataGridView_LTS.RowHeadersVisible = False
        Me.DataGridView_LTS.Size = New System.Drawing.Size(592, 244)
        Me.DataGridView_LTS.TabIndex = 0
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Wavelength"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Absolute"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Relative"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Reference"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'Button_LTS_Measurement_Link
        '
        Me.Button_LTS_Measurement_Link.Location = New System.Drawing.Point(3, 3)
        Me.Button_LTS_Measurement_Link.Name = "Button_LTS_Measurement_Link"
        Me.Button_LTS_Measurement_Link.Size = New System.Drawing.Size(150, 24)
        Me.Button_LTS_Measurement_Link.TabIndex = 1
        Me.Button_LTS_Measurement_Link.Text = "Link LTS File..."
        Me.Button_LTS_Measurement_Link.UseVisualStyleBackColor = True
        '
        'OTDR_Map
        '
        Me.OTDR_Map.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OTDR_Map.Location = New System.Drawing.Point(0, 0)
        Me.OTDR_Map.Name = "OTDR_Map"
        Me.OTDR_Map.Size = New System.Drawing.Size(254, 300)
        Me.OTDR_Map.TabIndex = 0
        '
        'Panel_OTDRGraph
        '
        Me.Panel_OTDRGraph.Controls.Add(Me.OTDR_Graph)
        Me.Panel_OTDRGraph.Controls.Add(Me.VScrollBar1)
        Me.Panel_OTDRGraph.Controls.Add(Me.HScrollBar1)
        Me.Panel_OTDRGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_OTDRGraph.Location = New System.Drawing.Point(0, 24)
        Me.Panel_OTDRGraph.Name = "Panel_OTDRGraph"
        Me.Panel_OTDRGraph.Size = New System.Drawing.Size(858, 347)
        Me.Panel_OTDRGraph.TabIndex = 0
        '
        'OTDR_Graph
        '
        Me.OTDR_Graph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OTDR_Graph.Location = New System.Drawing.Point(0, 0)
        Me.OTDR_Graph.Name = "OTDR_Graph"
        Me.OTDR_Graph.Size = New System.Drawing.Size(841, 330)
        Me.OTDR_Graph.TabIndex = 0
        '
        'VScrollBar1
        '
        Me.VScrollBar1.Dock = System.Windows.Forms.DockStyle.Right
        Me.VScrollBar1.Location = New System.Drawing.Point(841, 0)
        Me.VScrollBar1.Maximum = 1000
        Me.VScrollBar1.Minimum = 10
        Me.VScrollBar1.Name = "VScrollBar1"
        Me.VScrollBar1.Size = New System.Drawing.Size(17, 330)
        Me.VScrollBar1.TabIndex = 1
        Me.VScrollBar1.Value = 10
        '
        'HScrollBar1
        '
        Me.HScrollBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HScrollBar1.Location = New System.Drawing.Point(0, 330)
        Me.HScrollBar1.Name = "HScrollBar1"
        Me.HScrollBar1.Size = New System.Drawing.Size(858, 17)
        Me.HScrollBar1.TabIndex = 2
        '
        'Label_CursorA
        '
        Me.Label_CursorA.AutoSize = True
        Me.Label_CursorA.Location = New System.Drawing.Point(200, 5)
        Me.Label_CursorA.Name = "Label_CursorA"
        Me.Label_CursorA.Size = New System.Drawing.Size(60, 13)
        Me.Label_CursorA.TabIndex = 1
        Me.Label_CursorA.Text = "Cursor A = "
        '
        'Label_CursorB
        '
        Me.Label_CursorB.AutoSize = True
        Me.Label_CursorB.Location = New System.Drawing.Point(560, 5)
        Me.Label_CursorB.Name = "Label_CursorB"
        Me.Label_CursorB.Size = New System.Drawing.Size(60, 13)
        Me.Label_CursorB.TabIndex = 2
        Me.Label_CursorB.Text = "Cursor B = "
        '
        'Button_ZoomScrollbarControl
        '
        Me.Button_ZoomScrollbarControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_ZoomScrollbarControl.Location = New System.Drawing.Point(768, 1)
        Me.Button_ZoomScrollbarControl.Name = "Button_ZoomScrollbarControl"
        Me.Button_ZoomScrollbarControl.Size = New System.Drawing.Size(90, 22)
        Me.Button_ZoomScrollbarControl.TabIndex = 3
        Me.Button_ZoomScrollbarControl.Text = "Zoom: X/Y"
        Me.Button_ZoomScrollbarControl.UseVisualStyleBackColor = True
        '
        'OSA_Tab_Page
        '
        Me.OSA_Tab_Page.Controls.Add(Me.SplitContainer5)
        Me.OSA_Tab_Page.Location = New System.Drawing.Point(4, 22)
        Me.OSA_Tab_Page.Name = "OSA_Tab_Page"
        Me.OSA_Tab_Page.Size = New System.Drawing.Size(858, 675)
        Me.OSA_Tab_Page.TabIndex = 1
        Me.OSA_Tab_Page.Text = "OSA"
        Me.OSA_Tab_Page.UseVisualStyleBackColor = True
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        Me.SplitContainer5.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.OSA_Graph)
        Me.SplitContainer5.Panel1.Controls.Add(Me.StatsExpanded)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.SplitContainer6)
        Me.SplitContainer5.Size = New System.Drawing.Size(858, 675)
        Me.SplitContainer5.SplitterDistance = 505
        Me.SplitContainer5.TabIndex = 0
        '
        'OSA_Graph
        '
        Me.OSA_Graph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OSA_Graph.Location = New System.Drawing.Point(0, 0)
        Me.OSA_Graph.Name = "OSA_Graph"
        Me.OSA_Graph.Size = New System.Drawing.Size(858, 505)
        Me.OSA_Graph.TabIndex = 0
        '
        'StatsExpanded
        '
        Me.StatsExpanded.AllowUserToAddRows = False
        Me.StatsExpanded.AllowUserToDeleteRows = False
        Me.StatsExpanded.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.StatsExpanded.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatsExpanded.Location = New System.Drawing.Point(0, 0)
        Me.StatsExpanded.Name = "StatsExpanded"
        Me.StatsExpanded.ReadOnly = True
        Me.StatsExpanded.RowHeadersVisible = False
        Me.StatsExpanded.Size = New System.Drawing.Size(858, 505)
        Me.StatsExpanded.TabIndex = 1
        Me.StatsExpanded.Visible = False
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.StatsExpandButton)
        Me.SplitContainer6.Panel1.Controls.Add(Me.Stats)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.Table)
        Me.SplitContainer6.Size = New System.Drawing.Size(858, 166)
        Me.SplitContainer6.SplitterDistance = 200
        Me.SplitContainer6.TabIndex = 0
        '
        'StatsExpandButton
        '
        Me.StatsExpandButton.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StatsExpandButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.StatsExpandButton.Location = New System.Drawing.Point(183, 1)
        Me.StatsExpandButton.Name = "StatsExpandButton"
        Me.StatsExpandButton.Size = New System.Drawing.Size(16, 16)
        Me.StatsExpandButton.TabIndex = 1
        Me.StatsExpandButton.TabStop = False
        '
        'Stats
        '
        Me.Stats.AllowUserToAddRows = False
        Me.Stats.AllowUserToDeleteRows = False
        Me.Stats.ColumnHeadersVisible = False
        Me.Stats.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Stats.Location = New System.Drawing.Point(0, 0)
        Me.Stats.Name = "Stats"
        Me.Stats.ReadOnly = True
        Me.Stats.RowHeadersVisible = False
        Me.Stats.Size = New System.Drawing.Size(200, 166)
        Me.Stats.TabIndex = 0
        '
        'Table
        '
        Me.Table.AllowUserToAddRows = False
        Me.Table.AllowUserToDeleteRows = False
        Me.Table.ColumnHeadersVisible = False
        Me.Table.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Table.Location = New System.Drawing.Point(0, 0)
        Me.Table.MultiSelect = False
        Me.Table.Name = "Table"
        Me.Table.ReadOnly = True
        Me.Table.RowHeadersVisible = False
        Me.Table.Size = New System.Drawing.Size(654, 166)
        Me.Table.TabIndex = 0
        '
        'TLS_Tab_Page
        '
        Me.TLS_Tab_Page.Controls.Add(Me.SplitContainer10)
        Me.TLS_Tab_Page.Location = New System.Drawing.Point(4, 22)
        Me.TLS_Tab_Page.Name = "TLS_Tab_Page"
        Me.TLS_Tab_Page.Size = New System.Drawing.Size(858, 675)
        Me.TLS_Tab_Page.TabIndex = 2
        Me.TLS_Tab_Page.Text = "TLS"
        Me.TLS_Tab_Page.UseVisualStyleBackColor = True
        '
        'SplitContainer10
        '
        Me.SplitContainer10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer10.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer10.Name = "SplitContainer10"
        '
        'SplitContainer10.Panel1
        '
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_SelectCommand_Label)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Command_ComboBox)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter1_Label)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter1_TextBox)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter2_Label)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter2_TextBox)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter3_Label)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter3_TextBox)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter4_Label)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_Parameter4_TextBox)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_AddToScript_Button)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_AddToSub1_Button)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_AddToSub2_Button)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_AddToSub3_Button)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_History_Label)
        Me.SplitContainer10.Panel1.Controls.Add(Me.TLS_CommandHistory_ListBox)
        '
        'SplitContainer10.Panel2
        '
        Me.SplitContainer10.Panel2.Controls.Add(Me.SplitContainer7)
        Me.SplitContainer10.Size = New System.Drawing.Size(858, 675)
        Me.SplitContainer10.SplitterDistance = 420
        Me.SplitContainer10.TabIndex = 0
        '
        'TLS_SelectCommand_Label
        '
        Me.TLS_SelectCommand_Label.AutoSize = True
        Me.TLS_SelectCommand_Label.Location = New System.Drawing.Point(17, 10)
        Me.TLS_SelectCommand_Label.Name = "TLS_SelectCommand_Label"
        Me.TLS_SelectCommand_Label.Size = New System.Drawing.Size(90, 13)
        Me.TLS_SelectCommand_Label.TabIndex = 0
        Me.TLS_SelectCommand_Label.Text = "Select Command:"
        '
        'TLS_Command_ComboBox
        '
        Me.TLS_Command_ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TLS_Command_ComboBox.Items.AddRange(New Object() {"Set Beginning Channel", "Set Ending Channel", "Set Current Channel", "Set Power", "Set Dwell Time", "Next Channel", "Previous Channel", "Enable Laser", "Disable Laser", "Start AutoScan", "Setup And Fire", "Wait", "Run Script", "Run Sub 1", "Run Sub 2", "Run Sub 3"})
        Me.TLS_Command_ComboBox.Location = New System.Drawing.Point(17, 28)
        Me.TLS_Command_ComboBox.Name = "TLS_Command_ComboBox"
        Me.TLS_Command_ComboBox.Size = New System.Drawing.Size(386, 21)
        Me.TLS_Command_ComboBox.TabIndex = 1
        '
        'TLS_Parameter1_Label
        '
        Me.TLS_Parameter1_Label.AutoSize = True
        Me.TLS_Parameter1_Label.Location = New System.Drawing.Point(17, 60)
        Me.TLS_Parameter1_Label.Name = "TLS_Parameter1_Label"
        Me.TLS_Parameter1_Label.Size = New System.Drawing.Size(85, 13)
        Me.TLS_Parameter1_Label.TabIndex = 2
        Me.TLS_Parameter1_Label.Text = "Parameter 1: N/A"
        '
        'TLS_Parameter1_TextBox
        '
        Me.TLS_Parameter1_TextBox.Location = New System.Drawing.Point(17, 78)
        Me.TLS_Parameter1_TextBox.Name = "TLS_Parameter1_TextBox"
        Me.TLS_Parameter1_TextBox.Size = New System.Drawing.Size(386, 20)
        Me.TLS_Parameter1_TextBox.TabIndex = 3
        '
        'TLS_Parameter2_Label
        '
        Me.TLS_Parameter2_Label.AutoSize = True
        Me.TLS_Parameter2_Label.Location = New System.Drawing.Point(17, 108)
        Me.TLS_Parameter2_Label.Name = "TLS_Parameter2_Label"
        Me.TLS_Parameter2_Label.Size = New System.Drawing.Size(85, 13)
        Me.TLS_Parameter2_Label.TabIndex = 4
        Me.TLS_Parameter2_Label.Text = "Parameter 2: N/A"
        '
        'TLS_Parameter2_TextBox
        '
        Me.TLS_Parameter2_TextBox.Location = New System.Drawing.Point(17, 126)
        Me.TLS_Parameter2_TextBox.Name = "TLS_Parameter2_TextBox"
        Me.TLS_Parameter2_TextBox.Size = New System.Drawing.Size(386, 20)
        Me.TLS_Parameter2_TextBox.TabIndex = 5
        '
        'TLS_Parameter3_Label
        '
        Me.TLS_Parameter3_Label.AutoSize = True
        Me.TLS_Parameter3_Label.Location = New System.Drawing.Point(17, 156)
        Me.TLS_Parameter3_Label.Name = "TLS_Parameter3_Label"
        Me.TLS_Parameter3_Label.Size = New System.Drawing.Size(85, 13)
        Me.TLS_Parameter3_Label.TabIndex = 6
        Me.TLS_Parameter3_Label.Text = "Parameter 3: N/A"
        '
        'TLS_Parameter3_TextBox
        '
        Me.TLS_Parameter3_TextBox.Location = New System.Drawing.Point(17, 174)
        Me.TLS_Parameter3_TextBox.Name = "TLS_Parameter3_TextBox"
        Me.TLS_Parameter3_TextBox.Size = New System.Drawing.Size(386, 20)
        Me.TLS_Parameter3_TextBox.TabIndex = 7
        '
        'TLS_Parameter4_Label
        '
        Me.TLS_Parameter4_Label.AutoSize = True
        Me.TLS_Parameter4_Label.Location = New System.Drawing.Point(17, 204)
        Me.TLS_Parameter4_Label.Name = "TLS_Parameter4_Label"
        Me.TLS_Parameter4_Label.Size = New System.Drawing.Size(85, 13)
        Me.TLS_Parameter4_Label.TabIndex = 8
        Me.TLS_Parameter4_Label.Text = "Parameter 4: N/A"
        '
        'TLS_Parameter4_TextBox
        '
        Me.TLS_Parameter4_TextBox.Location = New System.Drawing.Point(17, 222)
        Me.TLS_Parameter4_TextBox.Name = "TLS_Parameter4_TextBox"
        Me.TLS_Parameter4_TextBox.Size = New System.Drawing.Size(386, 20)
        Me.TLS_Parameter4_TextBox.TabIndex = 9
        '
        'TLS_AddToScript_Button
        '
        Me.TLS_AddToScript_Button.Location = New System.Drawing.Point(17, 256)
        Me.TLS_AddToScript_Button.Name = "TLS_AddToScript_Button"
        Me.TLS_AddToScript_Button.Size = New System.Drawing.Size(386, 24)
        Me.TLS_AddToScript_Button.TabIndex = 10
        Me.TLS_AddToScript_Button.Text = "Add to Script"
        Me.TLS_AddToScript_Button.UseVisualStyleBackColor = True
        '
        'TLS_AddToSub1_Button
        '
        Me.TLS_AddToSub1_Button.Location = New System.Drawing.Point(17, 286)
        Me.TLS_AddToSub1_Button.Name = "TLS_AddToSub1_Button"
        Me.TLS_AddToSub1_Button.Size = New System.Drawing.Size(124, 24)
        Me.TLS_AddToSub1_Button.TabIndex = 11
        Me.TLS_AddToSub1_Button.Text = "Add to Sub 1"
        Me.TLS_AddToSub1_Button.UseVisualStyleBackColor = True
        '
        'TLS_AddToSub2_Button
        '
        Me.TLS_AddToSub2_Button.Location = New System.Drawing.Point(148, 286)
        Me.TLS_AddToSub2_Button.Name = "TLS_AddToSub2_Button"
        Me.TLS_AddToSub2_Button.Size = New System.Drawing.Size(124, 24)
        Me.TLS_AddToSub2_Button.TabIndex = 12
        Me.TLS_AddToSub2_Button.Text = "Add to Sub 2"
        Me.TLS_AddToSub2_Button.UseVisualStyleBackColor = True
        '
        'TLS_AddToSub3_Button
        '
        Me.TLS_AddToSub3_Button.Location = New System.Drawing.Point(279, 286)
        Me.TLS_AddToSub3_Button.Name = "TLS_AddToSub3_Button"
        Me.TLS_AddToSub3_Button.Size = New System.Drawing.Size(124, 24)
        Me.TLS_AddToSub3_Button.TabIndex = 13
        Me.TLS_AddToSub3_Button.Text = "Add to Sub 3"
        Me.TLS_AddToSub3_Button.UseVisualStyleBackColor = True
        '
        'TLS_History_Label
        '
        Me.TLS_History_Label.AutoSize = True
        Me.TLS_History_Label.Location = New System.Drawing.Point(17, 322)
        Me.TLS_History_Label.Name = "TLS_History_Label"
        Me.TLS_History_Label.Size = New System.Drawing.Size(90, 13)
        Me.TLS_History_Label.TabIndex = 14
        Me.TLS_History_Label.Text = "Command History:"
        '
        'TLS_CommandHistory_ListBox
        '
        Me.TLS_CommandHistory_ListBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TLS_CommandHistory_ListBox.Location = New System.Drawing.Point(17, 340)
        Me.TLS_CommandHistory_ListBox.Name = "TLS_CommandHistory_ListBox"
        Me.TLS_CommandHistory_ListBox.Size = New System.Drawing.Size(386, 316)
        Me.TLS_CommandHistory_ListBox.TabIndex = 15
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer7.Name = "SplitContainer7"
        Me.SplitContainer7.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.Controls.Add(Me.TLS_Script_TextBox)
        Me.SplitContainer7.Panel1.Controls.Add(Me.TLS_Script_Label)
        Me.SplitContainer7.Panel1.Controls.Add(Me.TLS_RunScript_Button)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.SplitContainer8)
        Me.SplitContainer7.Size = New System.Drawing.Size(434, 675)
        Me.SplitContainer7.SplitterDistance = 300
        Me.SplitContainer7.TabIndex = 0
        '
        'TLS_Script_TextBox
        '
        Me.TLS_Script_TextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLS_Script_TextBox.Location = New System.Drawing.Point(0, 13)
        Me.TLS_Script_TextBox.Multiline = True
        Me.TLS_Script_TextBox.Name = "TLS_Script_TextBox"
        Me.TLS_Script_TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TLS_Script_TextBox.Size = New System.Drawing.Size(434, 263)
        Me.TLS_Script_TextBox.TabIndex = 1
        '
        'TLS_Script_Label
        '
        Me.TLS_Script_Label.Dock = System.Windows.Forms.DockStyle.Top
        Me.TLS_Script_Label.Location = New System.Drawing.Point(0, 0)
        Me.TLS_Script_Label.Name = "TLS_Script_Label"
        Me.TLS_Script_Label.Size = New System.Drawing.Size(434, 13)
        Me.TLS_Script_Label.TabIndex = 0
        Me.TLS_Script_Label.Text = "Script:"
        '
        'TLS_RunScript_Button
        '
        Me.TLS_RunScript_Button.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TLS_RunScript_Button.Location = New System.Drawing.Point(0, 276)
        Me.TLS_RunScript_Button.Name = "TLS_RunScript_Button"
        Me.TLS_RunScript_Button.Size = New System.Drawing.Size(434, 24)
        Me.TLS_RunScript_Button.TabIndex = 2
        Me.TLS_RunScript_Button.Text = "Run Script"
        Me.TLS_RunScript_Button.UseVisualStyleBackColor = True
        '
        'SplitContainer8
        '
        Me.SplitContainer8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer8.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer8.Name = "SplitContainer8"
        Me.SplitContainer8.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer8.Panel1
        '
        Me.SplitContainer8.Panel1.Controls.Add(Me.TLS_Sub1_TextBox)
        '
        'SplitContainer8.Panel2
        '
        Me.SplitContainer8.Panel2.Controls.Add(Me.SplitContainer9)
        Me.SplitContainer8.Size = New System.Drawing.Size(434, 371)
        Me.SplitContainer8.SplitterDistance = 120
        Me.SplitContainer8.TabIndex = 0
        '
        'TLS_Sub1_TextBox
        '
        Me.TLS_Sub1_TextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLS_Sub1_TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TLS_Sub1_TextBox.Multiline = True
        Me.TLS_Sub1_TextBox.Name = "TLS_Sub1_TextBox"
        Me.TLS_Sub1_TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TLS_Sub1_TextBox.Size = New System.Drawing.Size(434, 120)
        Me.TLS_Sub1_TextBox.TabIndex = 0
        '
        'SplitContainer9
        '
        Me.SplitContainer9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer9.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer9.Name = "SplitContainer9"
        Me.SplitContainer9.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer9.Panel1
        '
        Me.SplitContainer9.Panel1.Controls.Add(Me.TLS_Sub2_TextBox)
        '
        'SplitContainer9.Panel2
        '
        Me.SplitContainer9.Panel2.Controls.Add(Me.TLS_Sub3_TextBox)
        Me.SplitContainer9.Size = New System.Drawing.Size(434, 247)
        Me.SplitContainer9.SplitterDistance = 120
        Me.SplitContainer9.TabIndex = 0
        '
        'TLS_Sub2_TextBox
        '
        Me.TLS_Sub2_TextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLS_Sub2_TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TLS_Sub2_TextBox.Multiline = True
        Me.TLS_Sub2_TextBox.Name = "TLS_Sub2_TextBox"
        Me.TLS_Sub2_TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TLS_Sub2_TextBox.Size = New System.Drawing.Size(434, 120)
        Me.TLS_Sub2_TextBox.TabIndex = 0
        '
        'TLS_Sub3_TextBox
        '
        Me.TLS_Sub3_TextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLS_Sub3_TextBox.Location = New System.Drawing.Point(0, 0)
        Me.TLS_Sub3_TextBox.Multiline = True
        Me.TLS_Sub3_TextBox.Name = "TLS_Sub3_TextBox"
        Me.TLS_Sub3_TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TLS_Sub3_TextBox.Size = New System.Drawing.Size(434, 123)
        Me.TLS_Sub3_TextBox.TabIndex = 0
        '
        'LTS_Tab_Page
        '
        Me.LTS_Tab_Page.Controls.Add(Me.TabControl1)
        Me.LTS_Tab_Page.Location = New System.Drawing.Point(4, 22)
        Me.LTS_Tab_Page.Name = "LTS_Tab_Page"
        Me.LTS_Tab_Page.Size = New System.Drawing.Size(858, 675)
        Me.LTS_Tab_Page.TabIndex = 3
        Me.LTS_Tab_Page.Text = "LTS"
        Me.LTS_Tab_Page.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(858, 675)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DataGridView1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(850, 649)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Measurements"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.c850, Me.c1300, Me.c1310, Me.c1490, Me.c1550, Me.c1625, Me.cComments})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(850, 649)
        Me.DataGridView1.TabIndex = 0
        '
        'c850
        '
        Me.c850.HeaderText = "850nm"
        Me.c850.Name = "c850"
        Me.c850.ReadOnly = True
        '
        'c1300
        '
        Me.c1300.HeaderText = "1300nm"
        Me.c1300.Name = "c1300"
        Me.c1300.ReadOnly = True
        '
        'c1310
        '
        Me.c1310.HeaderText = "1310nm"
        Me.c1310.Name = "c1310"
        Me.c1310.ReadOnly = True
        '
        'c1490
        '
        Me.c1490.HeaderText = "1490nm"
        Me.c1490.Name = "c1490"
        Me.c1490.ReadOnly = True
        '
        'c1550
        '
        Me.c1550.HeaderText = "1550nm"
        Me.c1550.Name = "c1550"
        Me.c1550.ReadOnly = True
        '
        'c1625
        '
        Me.c1625.HeaderText = "1625nm"
        Me.c1625.Name = "c1625"
        Me.c1625.ReadOnly = True
        '
        'cComments
        '
        Me.cComments.HeaderText = "Comments"
        Me.cComments.Name = "cComments"
        Me.cComments.ReadOnly = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox_LTS_File)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(850, 649)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "LTS File"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox_LTS_File
        '
        Me.GroupBox_LTS_File.Controls.Add(Me.GroupBox_LTS_Images)
        Me.GroupBox_LTS_File.Controls.Add(Me.GroupBox_LTS_Header)
        Me.GroupBox_LTS_File.Controls.Add(Me.LTS_DataGridView)
        Me.GroupBox_LTS_File.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_LTS_File.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_LTS_File.Name = "GroupBox_LTS_File"
        Me.GroupBox_LTS_File.Size = New System.Drawing.Size(850, 649)
        Me.GroupBox_LTS_File.TabIndex = 0
        Me.GroupBox_LTS_File.TabStop = False
        Me.GroupBox_LTS_File.Text = "File - [None]:"
        '
        'GroupBox_LTS_Images
        '
        Me.GroupBox_LTS_Images.Controls.Add(Me.PictureBox_LTS_Image1)
        Me.GroupBox_LTS_Images.Controls.Add(Me.TextBox_LTS_Image1_Label)
        Me.GroupBox_LTS_Images.Controls.Add(Me.Button_LTS_Image1_SelectClear)
        Me.GroupBox_LTS_Images.Controls.Add(Me.PictureBox_LTS_Image2)
        Me.GroupBox_LTS_Images.Controls.Add(Me.TextBox_LTS_Image2_Label)
        Me.GroupBox_LTS_Images.Controls.Add(Me.Button_LTS_Image2_SelectClear)
        Me.GroupBox_LTS_Images.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_LTS_Images.Location = New System.Drawing.Point(413, 166)
        Me.GroupBox_LTS_Images.Name = "GroupBox_LTS_Images"
        Me.GroupBox_LTS_Images.Size = New System.Drawing.Size(434, 480)
        Me.GroupBox_LTS_Images.TabIndex = 2
        Me.GroupBox_LTS_Images.TabStop = False
        Me.GroupBox_LTS_Images.Text = "Images"
        '
        'PictureBox_LTS_Image1
        '
        Me.PictureBox_LTS_Image1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_LTS_Image1.Location = New System.Drawing.Point(12, 20)
        Me.PictureBox_LTS_Image1.Name = "PictureBox_LTS_Image1"
        Me.PictureBox_LTS_Image1.Size = New System.Drawing.Size(200, 180)
        Me.PictureBox_LTS_Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox_LTS_Image1.TabIndex = 0
        Me.PictureBox_LTS_Image1.TabStop = False
        '
        'TextBox_LTS_Image1_Label
        '
        Me.TextBox_LTS_Image1_Label.Enabled = False
        Me.TextBox_LTS_Image1_Label.Location = New System.Drawing.Point(12, 206)
        Me.TextBox_LTS_Image1_Label.Name = "TextBox_LTS_Image1_Label"
        Me.TextBox_LTS_Image1_Label.Size = New System.Drawing.Size(200, 20)
        Me.TextBox_LTS_Image1_Label.TabIndex = 1
        '
        'Button_LTS_Image1_SelectClear
        '
        Me.Button_LTS_Image1_SelectClear.Enabled = False
        Me.Button_LTS_Image1_SelectClear.Location = New System.Drawing.Point(12, 232)
        Me.Button_LTS_Image1_SelectClear.Name = "Button_LTS_Image1_SelectClear"
        Me.Button_LTS_Image1_SelectClear.Size = New System.Drawing.Size(200, 24)
        Me.Button_LTS_Image1_SelectClear.TabIndex = 2
        Me.Button_LTS_Image1_SelectClear.Text = "Set Image 1"
        Me.Button_LTS_Image1_SelectClear.UseVisualStyleBackColor = True
        '
        'PictureBox_LTS_Image2
        '
        Me.PictureBox_LTS_Image2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox_LTS_Image2.Location = New System.Drawing.Point(222, 20)
        Me.PictureBox_LTS_Image2.Name = "PictureBox_LTS_Image2"
        Me.PictureBox_LTS_Image2.Size = New System.Drawing.Size(200, 180)
        Me.PictureBox_LTS_Image2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox_LTS_Image2.TabIndex = 3
        Me.PictureBox_LTS_Image2.TabStop = False
        '
        'TextBox_LTS_Image2_Label
        '
        Me.TextBox_LTS_Image2_Label.Enabled = False
        Me.TextBox_LTS_Image2_Label.Location = New System.Drawing.Point(222, 206)
        Me.TextBox_LTS_Image2_Label.Name = "TextBox_LTS_Image2_Label"
        Me.TextBox_LTS_Image2_Label.Size = New System.Drawing.Size(200, 20)
        Me.TextBox_LTS_Image2_Label.TabIndex = 4
        '
        'Button_LTS_Image2_SelectClear
        '
        Me.Button_LTS_Image2_SelectClear.Enabled = False
        Me.Button_LTS_Image2_SelectClear.Location = New System.Drawing.Point(222, 232)
        Me.Button_LTS_Image2_SelectClear.Name = "Button_LTS_Image2_SelectClear"
        Me.Button_LTS_Image2_SelectClear.Size = New System.Drawing.Size(200, 24)
        Me.Button_LTS_Image2_SelectClear.TabIndex = 5
        Me.Button_LTS_Image2_SelectClear.Text = "Set Image 2"
        Me.Button_LTS_Image2_SelectClear.UseVisualStyleBackColor = True
        '
        'GroupBox_LTS_Header
        '
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label4)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_Customer)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label5)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_Operator)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label6)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_Company)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label7)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_Date)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label8)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_CableID)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label9)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_FiberID)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label10)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_CableType)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label11)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_FiberType)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label12)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_LocationFrom)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label13)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_LocationTo)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Label14)
        Me.GroupBox_LTS_Header.Controls.Add(Me.TextBox_LTS_Notes)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Button_LTS_ApplyHeaderToFile)
        Me.GroupBox_LTS_Header.Controls.Add(Me.Button_LTS_ApplyHeaderToAllFiles)
        Me.GroupBox_LTS_Header.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox_LTS_Header.Location = New System.Drawing.Point(3, 166)
        Me.GroupBox_LTS_Header.Name = "GroupBox_LTS_Header"
        Me.GroupBox_LTS_Header.Size = New System.Drawing.Size(410, 480)
        Me.GroupBox_LTS_Header.TabIndex = 1
        Me.GroupBox_LTS_Header.TabStop = False
        Me.GroupBox_LTS_Header.Text = "Header"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(51, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Customer"
        '
        'TextBox_LTS_Customer
        '
        Me.TextBox_LTS_Customer.Enabled = False
        Me.TextBox_LTS_Customer.Location = New System.Drawing.Point(110, 20)
        Me.TextBox_LTS_Customer.Name = "TextBox_LTS_Customer"
        Me.TextBox_LTS_Customer.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_Customer.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(48, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Operator"
        '
        'TextBox_LTS_Operator
        '
        Me.TextBox_LTS_Operator.Enabled = False
        Me.TextBox_LTS_Operator.Location = New System.Drawing.Point(110, 46)
        Me.TextBox_LTS_Operator.Name = "TextBox_LTS_Operator"
        Me.TextBox_LTS_Operator.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_Operator.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 75)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(51, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Company"
        '
        'TextBox_LTS_Company
        '
        Me.TextBox_LTS_Company.Enabled = False
        Me.TextBox_LTS_Company.Location = New System.Drawing.Point(110, 72)
        Me.TextBox_LTS_Company.Name = "TextBox_LTS_Company"
        Me.TextBox_LTS_Company.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_Company.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 101)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Date"
        '
        'TextBox_LTS_Date
        '
        Me.TextBox_LTS_Date.Enabled = False
        Me.TextBox_LTS_Date.Location = New System.Drawing.Point(110, 98)
        Me.TextBox_LTS_Date.Name = "TextBox_LTS_Date"
        Me.TextBox_LTS_Date.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_Date.TabIndex = 7
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 127)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 13)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Cable ID"
        '
        'TextBox_LTS_CableID
        '
        Me.TextBox_LTS_CableID.Enabled = False
        Me.TextBox_LTS_CableID.Location = New System.Drawing.Point(110, 124)
        Me.TextBox_LTS_CableID.Name = "TextBox_LTS_CableID"
        Me.TextBox_LTS_CableID.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_CableID.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 153)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Fiber ID"
        '
        'TextBox_LTS_FiberID
        '
        Me.TextBox_LTS_FiberID.Enabled = False
        Me.TextBox_LTS_FiberID.Location = New System.Drawing.Point(110, 150)
        Me.TextBox_LTS_FiberID.Name = "TextBox_LTS_FiberID"
        Me.TextBox_LTS_FiberID.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_FiberID.TabIndex = 11
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 179)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(61, 13)
        Me.Label10.TabIndex = 12
        Me.Label10.Text = "Cable Type"
        '
        'TextBox_LTS_CableType
        '
        Me.TextBox_LTS_CableType.Enabled = False
        Me.TextBox_LTS_CableType.Location = New System.Drawing.Point(110, 176)
        Me.TextBox_LTS_CableType.Name = "TextBox_LTS_CableType"
        Me.TextBox_LTS_CableType.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_CableType.TabIndex = 13
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 205)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(60, 13)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Fiber Type"
        '
        'TextBox_LTS_FiberType
        '
        Me.TextBox_LTS_FiberType.Enabled = False
        Me.TextBox_LTS_FiberType.Location = New System.Drawing.Point(110, 202)
        Me.TextBox_LTS_FiberType.Name = "TextBox_LTS_FiberType"
        Me.TextBox_LTS_FiberType.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_FiberType.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(10, 231)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(74, 13)
        Me.Label12.TabIndex = 16
        Me.Label12.Text = "Location From"
        '
        'TextBox_LTS_LocationFrom
        '
        Me.TextBox_LTS_LocationFrom.Enabled = False
        Me.TextBox_LTS_LocationFrom.Location = New System.Drawing.Point(110, 228)
        Me.TextBox_LTS_LocationFrom.Name = "TextBox_LTS_LocationFrom"
        Me.TextBox_LTS_LocationFrom.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_LocationFrom.TabIndex = 17
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(10, 257)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(64, 13)
        Me.Label13.TabIndex = 18
        Me.Label13.Text = "Location To"
        '
        'TextBox_LTS_LocationTo
        '
        Me.TextBox_LTS_LocationTo.Enabled = False
        Me.TextBox_LTS_LocationTo.Location = New System.Drawing.Point(110, 254)
        Me.TextBox_LTS_LocationTo.Name = "TextBox_LTS_LocationTo"
        Me.TextBox_LTS_LocationTo.Size = New System.Drawing.Size(285, 20)
        Me.TextBox_LTS_LocationTo.TabIndex = 19
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(10, 283)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(35, 13)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "Notes"
        '
        'TextBox_LTS_Notes
        '
        Me.TextBox_LTS_Notes.Enabled = False
        Me.TextBox_LTS_Notes.Location = New System.Drawing.Point(110, 280)
        Me.TextBox_LTS_Notes.Multiline = True
        Me.TextBox_LTS_Notes.Name = "TextBox_LTS_Notes"
        Me.TextBox_LTS_Notes.Size = New System.Drawing.Size(285, 70)
        Me.TextBox_LTS_Notes.TabIndex = 21
        '
        'Button_LTS_ApplyHeaderToFile
        '
        Me.Button_LTS_ApplyHeaderToFile.Enabled = False
        Me.Button_LTS_ApplyHeaderToFile.Location = New System.Drawing.Point(110, 360)
        Me.Button_LTS_ApplyHeaderToFile.Name = "Button_LTS_ApplyHeaderToFile"
        Me.Button_LTS_ApplyHeaderToFile.Size = New System.Drawing.Size(285, 24)
        Me.Button_LTS_ApplyHeaderToFile.TabIndex = 22
        Me.Button_LTS_ApplyHeaderToFile.Text = "Apply Header to File"
        Me.Button_LTS_ApplyHeaderToFile.UseVisualStyleBackColor = True
        '
        'Button_LTS_ApplyHeaderToAllFiles
        '
        Me.Button_LTS_ApplyHeaderToAllFiles.Enabled = False
        Me.Button_LTS_ApplyHeaderToAllFiles.Location = New System.Drawing.Point(110, 390)
        Me.Button_LTS_ApplyHeaderToAllFiles.Name = "Button_LTS_ApplyHeaderToAllFiles"
        Me.Button_LTS_ApplyHeaderToAllFiles.Size = New System.Drawing.Size(285, 24)
        Me.Button_LTS_ApplyHeaderToAllFiles.TabIndex = 23
        Me.Button_LTS_ApplyHeaderToAllFiles.Text = "Apply Header to All Files in Folder"
        Me.Button_LTS_ApplyHeaderToAllFiles.UseVisualStyleBackColor = True
        '
        'LTS_DataGridView
        '
        Me.LTS_DataGridView.AllowUserToAddRows = False
        Me.LTS_DataGridView.AllowUserToDeleteRows = False
        Me.LTS_DataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LTS_DataGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_Wavelength, Me.Column_Absolute, Me.Column_Relative, Me.Column_Reference})
        Me.LTS_DataGridView.Dock = System.Windows.Forms.DockStyle.Top
        Me.LTS_DataGridView.Enabled = False
        Me.LTS_DataGridView.Location = New System.Drawing.Point(3, 16)
        Me.LTS_DataGridView.Name = "LTS_DataGridView"
        Me.LTS_DataGridView.ReadOnly = True
        Me.LTS_DataGridView.RowHeadersVisible = False
        Me.LTS_DataGridView.Size = New System.Drawing.Size(844, 150)
        Me.LTS_DataGridView.TabIndex = 0
        '
        'Column_Wavelength
        '
        Me.Column_Wavelength.HeaderText = "Wavelength"
        Me.Column_Wavelength.Name = "Column_Wavelength"
        Me.Column_Wavelength.ReadOnly = True
        '
        'Column_Absolute
        '
        Me.Column_Absolute.HeaderText = "Absolute"
        Me.Column_Absolute.Name = "Column_Absolute"
        Me.Column_Absolute.ReadOnly = True
        '
        'Column_Relative
        '
        Me.Column_Relative.HeaderText = "Relative"
        Me.Column_Relative.Name = "Column_Relative"
        Me.Column_Relative.ReadOnly = True
        '
        'Column_Reference
        '
        Me.Column_Reference.HeaderText = "Reference"
        Me.Column_Reference.Name = "Column_Reference"
        Me.Column_Reference.ReadOnly = True
        '
        'LTSContextMenuStrip
        '
        Me.LTSContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LTS_CM_AssociateWithTrace, Me.LTS_CM_AssociateWithFile, Me.LTS_CM_Cancel})
        Me.LTSContextMenuStrip.Name = "LTSContextMenuStrip"
        Me.LTSContextMenuStrip.Size = New System.Drawing.Size(290, 70)
        '
        'LTS_CM_AssociateWithTrace
        '
        Me.LTS_CM_AssociateWithTrace.Name = "LTS_CM_AssociateWithTrace"
        Me.LTS_CM_AssociateWithTrace.Size = New System.Drawing.Size(289, 22)
        Me.LTS_CM_AssociateWithTrace.Text = "Associate With Primary Trace"
        '
        'LTS_CM_AssociateWithFile
        '
        Me.LTS_CM_AssociateWithFile.Name = "LTS_CM_AssociateWithFile"
        Me.LTS_CM_AssociateWithFile.Size = New System.Drawing.Size(289, 22)
        Me.LTS_CM_AssociateWithFile.Text = "Associate With File..."
        '
        'LTS_CM_Cancel
        '
        Me.LTS_CM_Cancel.Name = "LTS_CM_Cancel"
        Me.LTS_CM_Cancel.Size = New System.Drawing.Size(289, 22)
        Me.LTS_CM_Cancel.Text = "Cancel"
        '
        'FileListContextMenu
        '
        Me.FileListContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RefreshToolStripMenuItem, Me.ToolStripSeparator1, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.RenameToolStripMenuItem, Me.DeleteToolStripMenuItem1, Me.ToolStripSeparator2, Me.NewFolderToolStripMenuItem, Me.ToolStripSeparator3, Me.LocateOnDiskToolStripMenuItem})
        Me.FileListContextMenu.Name = "FileListContextMenu"
        Me.FileListContextMenu.Size = New System.Drawing.Size(150, 198)
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(146, 6)
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.CutToolStripMenuItem.Text = "Cut"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.RenameToolStripMenuItem.Text = "Rename"
        '
        'DeleteToolStripMenuItem1
        '
        Me.DeleteToolStripMenuItem1.Name = "DeleteToolStripMenuItem1"
        Me.DeleteToolStripMenuItem1.Size = New System.Drawing.Size(149, 22)
        Me.DeleteToolStripMenuItem1.Text = "Delete"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(146, 6)
        '
        'NewFolderToolStripMenuItem
        '
        Me.NewFolderToolStripMenuItem.Name = "NewFolderToolStripMenuItem"
        Me.NewFolderToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.NewFolderToolStripMenuItem.Text = "New Folder"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(146, 6)
        '
        'LocateOnDiskToolStripMenuItem
        '
        Me.LocateOnDiskToolStripMenuItem.Name = "LocateOnDiskToolStripMenuItem"
        Me.LocateOnDiskToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.LocateOnDiskToolStripMenuItem.Text = "Locate on Disk"
        '
        'StatsCollapseButton
        '
        Me.StatsCollapseButton.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StatsCollapseButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.StatsCollapseButton.Location = New System.Drawing.Point(1074, 76)
        Me.StatsCollapseButton.Name = "StatsCollapseButton"
        Me.StatsCollapseButton.Size = New System.Drawing.Size(16, 16)
        Me.StatsCollapseButton.TabIndex = 3
        Me.StatsCollapseButton.TabStop = False
        Me.StatsCollapseButton.Visible = False
        '
        'ScreenshotPictureBox
        '
        Me.ScreenshotPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.ScreenshotPictureBox.Name = "ScreenshotPictureBox"
        Me.ScreenshotPictureBox.Size = New System.Drawing.Size(100, 50)
        Me.ScreenshotPictureBox.TabIndex = 4
        Me.ScreenshotPictureBox.TabStop = False
        Me.ScreenshotPictureBox.Visible = False
        '
        'MainLoadTimer
        '
        Me.MainLoadTimer.Interval = 100
        '
        'ConnectionManagerTimer
        '
        Me.ConnectionManagerTimer.Interval = 10
        '
        'ScopeConnectionCheckTimer
        '
        Me.ScopeConnectionCheckTimer.Interval = 1000
        '
        'ScrollTimer_GraphCursorDrag
        '
        Me.ScrollTimer_GraphCursorDrag.Interval = 200
        '
        'ScrollTimer_MapCursorDrag
        '
        Me.ScrollTimer_MapCursorDrag.Interval = 50
        '
        'ImageListRed
        '
        Me.ImageListRed.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListRed.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageListRed.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageListGreen
        '
        Me.ImageListGreen.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageListGreen.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageListGreen.TransparentColor = System.Drawing.Color.Transparent
        '
        'BackgroundWorker_UpdateFileList
        '
        Me.BackgroundWorker_UpdateFileList.WorkerReportsProgress = True
        Me.BackgroundWorker_UpdateFileList.WorkerSupportsCancellation = True
        '
        'FileSystemWatcher
        '
        Me.FileSystemWatcher.SynchronizingObject = Me
        '
        'Process1
        '
        Me.Process1.SynchronizingObject = Me
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1084, 711)
        Me.Controls.Add(Me.StatsCollapseButton)
        Me.Controls.Add(Me.ScreenshotPictureBox)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Controls.Add(Me.MainMenu)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmMain"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.FileList_ContextMenuStrip.ResumeLayout(False)
        Me.Panel_ProjectProperties.ResumeLayout(False)
        Me.Panel_ProjectProperties.PerformLayout()
        Me.TableLayoutPanel_ProjectParameters.ResumeLayout(False)
        Me.TableLayoutPanel_ProjectParameters.PerformLayout()
        Me.TableLayoutPanel_ProjectThresholds.ResumeLayout(False)
        Me.TableLayoutPanel_ProjectThresholds.PerformLayout()
        Me.TableLayoutPanel_ProjectNotes.ResumeLayout(False)
        Me.TableLayoutPanel_ProjectNotes.PerformLayout()
        Me.ContextMenuStrip_FileListDirectoryTextBox.ResumeLayout(False)
        Me.Tab_Control.ResumeLayout(False)
        Me.OTDR_Tab_Page.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.Tab_EventTable.ResumeLayout(False)
        Me.EventContextMenu.ResumeLayout(False)
        Me.Tab_Schematic.ResumeLayout(False)
        Me.Tab_Scope.ResumeLayout(False)
        Me.Tab_Scope.PerformLayout()
        Me.Tab_LTS.ResumeLayout(False)
        CType(Me.DataGridView_LTS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_OTDRGraph.ResumeLayout(False)
        Me.OSA_Tab_Page.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.StatsExpanded, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
        CType(Me.Stats, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Table, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TLS_Tab_Page.ResumeLayout(False)
        Me.SplitContainer10.Panel1.ResumeLayout(False)
        Me.SplitContainer10.Panel1.PerformLayout()
        Me.SplitContainer10.Panel2.ResumeLayout(False)
        Me.SplitContainer10.ResumeLayout(False)
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel1.PerformLayout()
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.ResumeLayout(False)
        Me.SplitContainer8.Panel1.ResumeLayout(False)
        Me.SplitContainer8.Panel1.PerformLayout()
        Me.SplitContainer8.Panel2.ResumeLayout(False)
        Me.SplitContainer8.ResumeLayout(False)
        Me.SplitContainer9.Panel1.ResumeLayout(False)
        Me.SplitContainer9.Panel1.PerformLayout()
        Me.SplitContainer9.Panel2.ResumeLayout(False)
        Me.SplitContainer9.Panel2.PerformLayout()
        Me.SplitContainer9.ResumeLayout(False)
        Me.LTS_Tab_Page.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox_LTS_File.ResumeLayout(False)
        Me.GroupBox_LTS_Images.ResumeLayout(False)
        Me.GroupBox_LTS_Images.PerformLayout()
        Me.GroupBox_LTS_Header.ResumeLayout(False)
        Me.GroupBox_LTS_Header.PerformLayout()
        CType(Me.LTS_DataGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LTSContextMenuStrip.ResumeLayout(False)
        Me.FileListContextMenu.ResumeLayout(False)
        CType(Me.FileSystemWatcher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Public WithEvents ScrollTimer_GraphCursorDrag As System.Windows.Forms.Timer
    Public WithEvents ScrollTimer_MapCursorDrag As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LocateOnDiskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents EventContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddEvent_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Process1 As System.Diagnostics.Process
    Friend WithEvents LTSContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LTS_CM_AssociateWithTrace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LTS_CM_Cancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tab_Control As System.Windows.Forms.TabControl
    Friend WithEvents OTDR_Tab_Page As System.Windows.Forms.TabPage
    Friend WithEvents OSA_Tab_Page As System.Windows.Forms.TabPage
    Friend WithEvents StatsExpandButton As System.Windows.Forms.PictureBox
    Friend WithEvents StatsExpanded As System.Windows.Forms.DataGridView
    Friend WithEvents TLS_Tab_Page As System.Windows.Forms.TabPage
    Friend WithEvents TLS_AddToSub3_Button As System.Windows.Forms.Button
    Friend WithEvents TLS_AddToSub2_Button As System.Windows.Forms.Button
    Friend WithEvents TLS_AddToSub1_Button As System.Windows.Forms.Button
    Friend WithEvents TLS_Sub3_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Sub2_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Sub1_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Script_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter4_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter3_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter2_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_Parameter1_TextBox As System.Windows.Forms.TextBox
    Friend WithEvents TLS_CommandHistory_ListBox As System.Windows.Forms.ListBox
    Friend WithEvents TLS_RunScript_Button As System.Windows.Forms.Button
End Class
