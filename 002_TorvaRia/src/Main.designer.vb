Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetPulseWidthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns10ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns30ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns100ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns300ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns1000ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns3000ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns10000ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem
        Me.Ns20000ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.SetRangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.KmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.KmToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.KmToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.KmToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.KmToolStripMenuItem128 = New System.Windows.Forms.ToolStripMenuItem
        Me.KmToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.SetResolutionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HighToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetWavelengthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WL850 = New System.Windows.Forms.ToolStripMenuItem
        Me.WL1300 = New System.Windows.Forms.ToolStripMenuItem
        Me.WL1310 = New System.Windows.Forms.ToolStripMenuItem
        Me.WL1490 = New System.Windows.Forms.ToolStripMenuItem
        Me.WL1550 = New System.Windows.Forms.ToolStripMenuItem
        Me.WL1625 = New System.Windows.Forms.ToolStripMenuItem
        Me.SetAverageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RealTimeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Short10RTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Long1000RTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MinutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MinutesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.MinutesToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.SetLossModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AverageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LSAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.OffsetPoint0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnterOffsetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LSAP0OffsetTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.OffsetPoint1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnterOffsetToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.LSAP1OffsetTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.OffsetPoint2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnterOffsetToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.LSAP2OffsetTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem
        Me.EnterIORForCurrentRangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.IORTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.VFLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DisableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PulseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LTSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetLTSModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetOTDRModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.EnableLaserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DisableLaserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CWToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HzToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.HzToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.SourceWavelengthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem
        Me.PowerMeterWavelengthToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.CalibrateZeroPowerOffsetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HighGainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LowGainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CalibratePowerOffsetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnterOffsetForCurrentPMWLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PMOffsetTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoRangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveStateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FirmwareUpgradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CalibrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoCalAllDocumentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoSaveFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator
        Me.AutocalThisRangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoInterlaceCalThisRangeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutocalAllRangesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AutoInterlaceCalAllRangesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ZeroMeterOffsetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem
        Me.ZeroOffsetTextBox = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.ClearAutoCalOffsetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Km1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Km4LRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Km4HRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Km16LRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Km16HRToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Km64ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Km256ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.ClearAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ClearInterlaceOffsetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.Laser1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Laser1ComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.Laser2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Laser2ComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.Laser3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Laser3ComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.Laser4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Laser4ComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.EventAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnableToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.DisableToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.BaudRateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.KToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.KToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.KToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowInitialSetupScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem
        Me.SPIDebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SPIDebugDisableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.SetContinuousRunModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetSingleBurstModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExecuteSingleSequenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.SPISpeedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MhzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HzToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.PreSelectDelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DelayInMicrosecondsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox
        Me.PostCSDelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DelayInMicrosecondsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox
        Me.PreTXDelayToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.DelayInMicrosecondsToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTextBox5 = New System.Windows.Forms.ToolStripTextBox
        Me.PostTXDelayToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.DelayInMicrosecondsToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTextBox6 = New System.Windows.Forms.ToolStripTextBox
        Me.PreTxDelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DelayInMicrosecondsToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTextBox3 = New System.Windows.Forms.ToolStripTextBox
        Me.PostTxDelayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DelayInMicrosecondsToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripTextBox4 = New System.Windows.Forms.ToolStripTextBox
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.Byte12CSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnableToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.DisableToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.Byte23CSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EnableToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.DisabledToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Graph = New ZedGraph.ZedGraphControl
        Me.EventTable = New System.Windows.Forms.DataGridView
        Me.EventNumber = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EventSymbol = New System.Windows.Forms.DataGridViewImageColumn
        Me.EventLocation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EventLoss = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EventReflection = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EventAttenuation = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.EventTotalLoss = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DateTimeLabel = New System.Windows.Forms.Label
        Me.ClockUpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Wavelength_Label = New System.Windows.Forms.Label
        Me.IOR_Label = New System.Windows.Forms.Label
        Me.Range_Label = New System.Windows.Forms.Label
        Me.Resolution_Label = New System.Windows.Forms.Label
        Me.Pulse_Label = New System.Windows.Forms.Label
        Me.Average_Label = New System.Windows.Forms.Label
        Me.Label_CursorAPosition = New System.Windows.Forms.Label
        Me.Label_CursorBPosition = New System.Windows.Forms.Label
        Me.Label_CursorAToB = New System.Windows.Forms.Label
        Me.Label_ALoss = New System.Windows.Forms.Label
        Me.Label_dBPerKm = New System.Windows.Forms.Label
        Me.Label_BLoss = New System.Windows.Forms.Label
        Me.Label_2Point = New System.Windows.Forms.Label
        Me.Map = New ZedGraph.ZedGraphControl
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.ZoomInButton = New System.Windows.Forms.Button
        Me.ScanButton = New System.Windows.Forms.Button
        Me.CursorButton = New System.Windows.Forms.Button
        Me.ScrollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ZoomOutButton = New System.Windows.Forms.Button
        Me.LossButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label_ALossLbl = New System.Windows.Forms.Label
        Me.LabelBLossLbl = New System.Windows.Forms.Label
        Me.Label_dBPerKmLbl = New System.Windows.Forms.Label
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.KmPerDiv = New System.Windows.Forms.Label
        Me.dBPerDiv = New System.Windows.Forms.Label
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.VFLTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SimVersionLabel = New System.Windows.Forms.Label
        Me.FirmwareVersionLabel = New System.Windows.Forms.Label
        Me.LMBModeChangedToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.LTSPanel = New System.Windows.Forms.Panel
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TextBox_LTS_Offset = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button_LTS_CalLowGain = New System.Windows.Forms.Button
        Me.Button_LTS_CalHighGain = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button_LTS_MOD2000 = New System.Windows.Forms.Button
        Me.Button_LTS_MOD1000 = New System.Windows.Forms.Button
        Me.Button_LTS_MOD270 = New System.Windows.Forms.Button
        Me.Button_LTS_MODCW = New System.Windows.Forms.Button
        Me.Label_LTS_MOD = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LTSMeasurementLabel = New System.Windows.Forms.Label
        Me.Button_LTS_PM1625 = New System.Windows.Forms.Button
        Me.Button_LTS_Source1625 = New System.Windows.Forms.Button
        Me.Button_LTS_PM1550 = New System.Windows.Forms.Button
        Me.Button_LTS_Source1550 = New System.Windows.Forms.Button
        Me.Button_LTS_PM1490 = New System.Windows.Forms.Button
        Me.Button_LTS_Source1490 = New System.Windows.Forms.Button
        Me.Button_LTS_PM1310 = New System.Windows.Forms.Button
        Me.Button_LTS_Source1310 = New System.Windows.Forms.Button
        Me.Button_LTS_PM1300 = New System.Windows.Forms.Button
        Me.Button_LTS_Source1300 = New System.Windows.Forms.Button
        Me.Button_LTS_PM850 = New System.Windows.Forms.Button
        Me.Button_LTS_Source850 = New System.Windows.Forms.Button
        Me.Label_LTS_Source = New System.Windows.Forms.Label
        Me.Button_LTS_DisableSource = New System.Windows.Forms.Button
        Me.Button_LTS_EnableSource = New System.Windows.Forms.Button
        Me.MenuStrip1.SuspendLayout()
        CType(Me.EventTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LTSPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SetPulseWidthToolStripMenuItem, Me.SetRangeToolStripMenuItem, Me.SetResolutionToolStripMenuItem, Me.SetWavelengthToolStripMenuItem, Me.SetAverageToolStripMenuItem, Me.SetLossModeToolStripMenuItem, Me.ToolStripMenuItem22, Me.VFLToolStripMenuItem, Me.LTSToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripMenuItem23})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(800, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'SetPulseWidthToolStripMenuItem
        '
        Me.SetPulseWidthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Ns5ToolStripMenuItem, Me.Ns10ToolStripMenuItem1, Me.Ns30ToolStripMenuItem2, Me.Ns100ToolStripMenuItem3, Me.Ns300ToolStripMenuItem4, Me.Ns1000ToolStripMenuItem5, Me.Ns3000ToolStripMenuItem6, Me.Ns10000ToolStripMenuItem7, Me.Ns20000ToolStripMenuItem8})
        Me.SetPulseWidthToolStripMenuItem.Name = "SetPulseWidthToolStripMenuItem"
        Me.SetPulseWidthToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.SetPulseWidthToolStripMenuItem.Text = "Set PW"
        '
        'Ns5ToolStripMenuItem
        '
        Me.Ns5ToolStripMenuItem.Name = "Ns5ToolStripMenuItem"
        Me.Ns5ToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.Ns5ToolStripMenuItem.Text = "5ns"
        '
        'Ns10ToolStripMenuItem1
        '
        Me.Ns10ToolStripMenuItem1.Name = "Ns10ToolStripMenuItem1"
        Me.Ns10ToolStripMenuItem1.Size = New System.Drawing.Size(116, 22)
        Me.Ns10ToolStripMenuItem1.Text = "10ns"
        '
        'Ns30ToolStripMenuItem2
        '
        Me.Ns30ToolStripMenuItem2.Name = "Ns30ToolStripMenuItem2"
        Me.Ns30ToolStripMenuItem2.Size = New System.Drawing.Size(116, 22)
        Me.Ns30ToolStripMenuItem2.Text = "30ns"
        '
        'Ns100ToolStripMenuItem3
        '
        Me.Ns100ToolStripMenuItem3.Name = "Ns100ToolStripMenuItem3"
        Me.Ns100ToolStripMenuItem3.Size = New System.Drawing.Size(116, 22)
        Me.Ns100ToolStripMenuItem3.Text = "100ns"
        '
        'Ns300ToolStripMenuItem4
        '
        Me.Ns300ToolStripMenuItem4.Name = "Ns300ToolStripMenuItem4"
        Me.Ns300ToolStripMenuItem4.Size = New System.Drawing.Size(116, 22)
        Me.Ns300ToolStripMenuItem4.Text = "300ns"
        '
        'Ns1000ToolStripMenuItem5
        '
        Me.Ns1000ToolStripMenuItem5.Name = "Ns1000ToolStripMenuItem5"
        Me.Ns1000ToolStripMenuItem5.Size = New System.Drawing.Size(116, 22)
        Me.Ns1000ToolStripMenuItem5.Text = "1000ns"
        '
        'Ns3000ToolStripMenuItem6
        '
        Me.Ns3000ToolStripMenuItem6.Name = "Ns3000ToolStripMenuItem6"
        Me.Ns3000ToolStripMenuItem6.Size = New System.Drawing.Size(116, 22)
        Me.Ns3000ToolStripMenuItem6.Text = "3000ns"
        '
        'Ns10000ToolStripMenuItem7
        '
        Me.Ns10000ToolStripMenuItem7.Name = "Ns10000ToolStripMenuItem7"
        Me.Ns10000ToolStripMenuItem7.Size = New System.Drawing.Size(116, 22)
        Me.Ns10000ToolStripMenuItem7.Text = "10000ns"
        '
        'Ns20000ToolStripMenuItem8
        '
        Me.Ns20000ToolStripMenuItem8.Name = "Ns20000ToolStripMenuItem8"
        Me.Ns20000ToolStripMenuItem8.Size = New System.Drawing.Size(116, 22)
        Me.Ns20000ToolStripMenuItem8.Text = "20000ns"
        '
        'SetRangeToolStripMenuItem
        '
        Me.SetRangeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MToolStripMenuItem, Me.KmToolStripMenuItem, Me.KmToolStripMenuItem1, Me.KmToolStripMenuItem2, Me.KmToolStripMenuItem3, Me.KmToolStripMenuItem128, Me.KmToolStripMenuItem4})
        Me.SetRangeToolStripMenuItem.Name = "SetRangeToolStripMenuItem"
        Me.SetRangeToolStripMenuItem.Size = New System.Drawing.Size(71, 20)
        Me.SetRangeToolStripMenuItem.Text = "Set Range"
        '
        'MToolStripMenuItem
        '
        Me.MToolStripMenuItem.Name = "MToolStripMenuItem"
        Me.MToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.MToolStripMenuItem.Text = "500m"
        '
        'KmToolStripMenuItem
        '
        Me.KmToolStripMenuItem.Name = "KmToolStripMenuItem"
        Me.KmToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.KmToolStripMenuItem.Text = "1km"
        '
        'KmToolStripMenuItem1
        '
        Me.KmToolStripMenuItem1.Name = "KmToolStripMenuItem1"
        Me.KmToolStripMenuItem1.Size = New System.Drawing.Size(109, 22)
        Me.KmToolStripMenuItem1.Text = "4km"
        '
        'KmToolStripMenuItem2
        '
        Me.KmToolStripMenuItem2.Name = "KmToolStripMenuItem2"
        Me.KmToolStripMenuItem2.Size = New System.Drawing.Size(109, 22)
        Me.KmToolStripMenuItem2.Text = "16km"
        '
        'KmToolStripMenuItem3
        '
        Me.KmToolStripMenuItem3.Name = "KmToolStripMenuItem3"
        Me.KmToolStripMenuItem3.Size = New System.Drawing.Size(109, 22)
        Me.KmToolStripMenuItem3.Text = "64km"
        '
        'KmToolStripMenuItem128
        '
        Me.KmToolStripMenuItem128.Name = "KmToolStripMenuItem128"
        Me.KmToolStripMenuItem128.Size = New System.Drawing.Size(109, 22)
        Me.KmToolStripMenuItem128.Text = "128km"
        '
        'KmToolStripMenuItem4
        '
        Me.KmToolStripMenuItem4.Name = "KmToolStripMenuItem4"
        Me.KmToolStripMenuItem4.Size = New System.Drawing.Size(109, 22)
        Me.KmToolStripMenuItem4.Text = "256km"
        '
        'SetResolutionToolStripMenuItem
        '
        Me.SetResolutionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LowToolStripMenuItem, Me.HighToolStripMenuItem})
        Me.SetResolutionToolStripMenuItem.Name = "SetResolutionToolStripMenuItem"
        Me.SetResolutionToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.SetResolutionToolStripMenuItem.Text = "Set Res"
        Me.SetResolutionToolStripMenuItem.Visible = False
        '
        'LowToolStripMenuItem
        '
        Me.LowToolStripMenuItem.Name = "LowToolStripMenuItem"
        Me.LowToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.LowToolStripMenuItem.Text = "Low"
        '
        'HighToolStripMenuItem
        '
        Me.HighToolStripMenuItem.Name = "HighToolStripMenuItem"
        Me.HighToolStripMenuItem.Size = New System.Drawing.Size(100, 22)
        Me.HighToolStripMenuItem.Text = "High"
        '
        'SetWavelengthToolStripMenuItem
        '
        Me.SetWavelengthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WL850, Me.WL1300, Me.WL1310, Me.WL1490, Me.WL1550, Me.WL1625})
        Me.SetWavelengthToolStripMenuItem.Name = "SetWavelengthToolStripMenuItem"
        Me.SetWavelengthToolStripMenuItem.Size = New System.Drawing.Size(55, 20)
        Me.SetWavelengthToolStripMenuItem.Text = "Set WL"
        '
        'WL850
        '
        Me.WL850.Name = "WL850"
        Me.WL850.Size = New System.Drawing.Size(98, 22)
        Me.WL850.Text = "850"
        '
        'WL1300
        '
        Me.WL1300.Name = "WL1300"
        Me.WL1300.Size = New System.Drawing.Size(98, 22)
        Me.WL1300.Text = "1300"
        '
        'WL1310
        '
        Me.WL1310.Name = "WL1310"
        Me.WL1310.Size = New System.Drawing.Size(98, 22)
        Me.WL1310.Text = "1310"
        '
        'WL1490
        '
        Me.WL1490.Name = "WL1490"
        Me.WL1490.Size = New System.Drawing.Size(98, 22)
        Me.WL1490.Text = "1490"
        '
        'WL1550
        '
        Me.WL1550.Name = "WL1550"
        Me.WL1550.Size = New System.Drawing.Size(98, 22)
        Me.WL1550.Text = "1550"
        '
        'WL1625
        '
        Me.WL1625.Name = "WL1625"
        Me.WL1625.Size = New System.Drawing.Size(98, 22)
        Me.WL1625.Text = "1625"
        '
        'SetAverageToolStripMenuItem
        '
        Me.SetAverageToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RealTimeToolStripMenuItem, Me.Short10RTToolStripMenuItem, Me.Long1000RTToolStripMenuItem, Me.MinutesToolStripMenuItem, Me.MinutesToolStripMenuItem1, Me.MinutesToolStripMenuItem2})
        Me.SetAverageToolStripMenuItem.Name = "SetAverageToolStripMenuItem"
        Me.SetAverageToolStripMenuItem.Size = New System.Drawing.Size(81, 20)
        Me.SetAverageToolStripMenuItem.Text = "Set Average"
        '
        'RealTimeToolStripMenuItem
        '
        Me.RealTimeToolStripMenuItem.Name = "RealTimeToolStripMenuItem"
        Me.RealTimeToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.RealTimeToolStripMenuItem.Text = "Real Time"
        '
        'Short10RTToolStripMenuItem
        '
        Me.Short10RTToolStripMenuItem.Name = "Short10RTToolStripMenuItem"
        Me.Short10RTToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.Short10RTToolStripMenuItem.Text = "15 Seconds"
        '
        'Long1000RTToolStripMenuItem
        '
        Me.Long1000RTToolStripMenuItem.Name = "Long1000RTToolStripMenuItem"
        Me.Long1000RTToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.Long1000RTToolStripMenuItem.Text = "60 Seconds"
        '
        'MinutesToolStripMenuItem
        '
        Me.MinutesToolStripMenuItem.Name = "MinutesToolStripMenuItem"
        Me.MinutesToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.MinutesToolStripMenuItem.Text = "4 Minutes"
        '
        'MinutesToolStripMenuItem1
        '
        Me.MinutesToolStripMenuItem1.Name = "MinutesToolStripMenuItem1"
        Me.MinutesToolStripMenuItem1.Size = New System.Drawing.Size(133, 22)
        Me.MinutesToolStripMenuItem1.Text = "16 Minutes"
        '
        'MinutesToolStripMenuItem2
        '
        Me.MinutesToolStripMenuItem2.Name = "MinutesToolStripMenuItem2"
        Me.MinutesToolStripMenuItem2.Size = New System.Drawing.Size(133, 22)
        Me.MinutesToolStripMenuItem2.Text = "40 Minutes"
        '
        'SetLossModeToolStripMenuItem
        '
        Me.SetLossModeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OffToolStripMenuItem, Me.AverageToolStripMenuItem, Me.LSAToolStripMenuItem, Me.ToolStripSeparator4, Me.OffsetPoint0ToolStripMenuItem, Me.OffsetPoint1ToolStripMenuItem, Me.OffsetPoint2ToolStripMenuItem})
        Me.SetLossModeToolStripMenuItem.Name = "SetLossModeToolStripMenuItem"
        Me.SetLossModeToolStripMenuItem.Size = New System.Drawing.Size(76, 20)
        Me.SetLossModeToolStripMenuItem.Text = "Loss Mode"
        '
        'OffToolStripMenuItem
        '
        Me.OffToolStripMenuItem.Name = "OffToolStripMenuItem"
        Me.OffToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OffToolStripMenuItem.Text = "Off"
        '
        'AverageToolStripMenuItem
        '
        Me.AverageToolStripMenuItem.Name = "AverageToolStripMenuItem"
        Me.AverageToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AverageToolStripMenuItem.Text = "Average"
        '
        'LSAToolStripMenuItem
        '
        Me.LSAToolStripMenuItem.Name = "LSAToolStripMenuItem"
        Me.LSAToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LSAToolStripMenuItem.Text = "LSA"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(149, 6)
        '
        'OffsetPoint0ToolStripMenuItem
        '
        Me.OffsetPoint0ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnterOffsetToolStripMenuItem, Me.LSAP0OffsetTextBox})
        Me.OffsetPoint0ToolStripMenuItem.Name = "OffsetPoint0ToolStripMenuItem"
        Me.OffsetPoint0ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OffsetPoint0ToolStripMenuItem.Text = "Offset Point 0"
        '
        'EnterOffsetToolStripMenuItem
        '
        Me.EnterOffsetToolStripMenuItem.Enabled = False
        Me.EnterOffsetToolStripMenuItem.Name = "EnterOffsetToolStripMenuItem"
        Me.EnterOffsetToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.EnterOffsetToolStripMenuItem.Text = "Enter +/- offset"
        '
        'LSAP0OffsetTextBox
        '
        Me.LSAP0OffsetTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LSAP0OffsetTextBox.Name = "LSAP0OffsetTextBox"
        Me.LSAP0OffsetTextBox.Size = New System.Drawing.Size(100, 23)
        '
        'OffsetPoint1ToolStripMenuItem
        '
        Me.OffsetPoint1ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnterOffsetToolStripMenuItem1, Me.LSAP1OffsetTextBox})
        Me.OffsetPoint1ToolStripMenuItem.Name = "OffsetPoint1ToolStripMenuItem"
        Me.OffsetPoint1ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OffsetPoint1ToolStripMenuItem.Text = "Offset Point 1"
        '
        'EnterOffsetToolStripMenuItem1
        '
        Me.EnterOffsetToolStripMenuItem1.Enabled = False
        Me.EnterOffsetToolStripMenuItem1.Name = "EnterOffsetToolStripMenuItem1"
        Me.EnterOffsetToolStripMenuItem1.Size = New System.Drawing.Size(160, 22)
        Me.EnterOffsetToolStripMenuItem1.Text = "Enter +/- offset"
        '
        'LSAP1OffsetTextBox
        '
        Me.LSAP1OffsetTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LSAP1OffsetTextBox.Name = "LSAP1OffsetTextBox"
        Me.LSAP1OffsetTextBox.Size = New System.Drawing.Size(100, 23)
        '
        'OffsetPoint2ToolStripMenuItem
        '
        Me.OffsetPoint2ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnterOffsetToolStripMenuItem2, Me.LSAP2OffsetTextBox})
        Me.OffsetPoint2ToolStripMenuItem.Name = "OffsetPoint2ToolStripMenuItem"
        Me.OffsetPoint2ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.OffsetPoint2ToolStripMenuItem.Text = "Offset Point 2"
        '
        'EnterOffsetToolStripMenuItem2
        '
        Me.EnterOffsetToolStripMenuItem2.Enabled = False
        Me.EnterOffsetToolStripMenuItem2.Name = "EnterOffsetToolStripMenuItem2"
        Me.EnterOffsetToolStripMenuItem2.Size = New System.Drawing.Size(160, 22)
        Me.EnterOffsetToolStripMenuItem2.Text = "Enter +/- offset"
        '
        'LSAP2OffsetTextBox
        '
        Me.LSAP2OffsetTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LSAP2OffsetTextBox.Name = "LSAP2OffsetTextBox"
        Me.LSAP2OffsetTextBox.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnterIORForCurrentRangeToolStripMenuItem, Me.IORTextBox})
        Me.ToolStripMenuItem22.Enabled = False
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(38, 20)
        Me.ToolStripMenuItem22.Text = "IOR"
        Me.ToolStripMenuItem22.Visible = False
        '
        'EnterIORForCurrentRangeToolStripMenuItem
        '
        Me.EnterIORForCurrentRangeToolStripMenuItem.Enabled = False
        Me.EnterIORForCurrentRangeToolStripMenuItem.Name = "EnterIORForCurrentRangeToolStripMenuItem"
        Me.EnterIORForCurrentRangeToolStripMenuItem.Size = New System.Drawing.Size(215, 22)
        Me.EnterIORForCurrentRangeToolStripMenuItem.Text = "Enter IOR for current range"
        '
        'IORTextBox
        '
        Me.IORTextBox.AutoSize = False
        Me.IORTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IORTextBox.Name = "IORTextBox"
        Me.IORTextBox.Size = New System.Drawing.Size(145, 23)
        '
        'VFLToolStripMenuItem
        '
        Me.VFLToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableToolStripMenuItem, Me.DisableToolStripMenuItem, Me.PulseToolStripMenuItem})
        Me.VFLToolStripMenuItem.Name = "VFLToolStripMenuItem"
        Me.VFLToolStripMenuItem.Size = New System.Drawing.Size(38, 20)
        Me.VFLToolStripMenuItem.Text = "VFL"
        Me.VFLToolStripMenuItem.Visible = False
        '
        'EnableToolStripMenuItem
        '
        Me.EnableToolStripMenuItem.Name = "EnableToolStripMenuItem"
        Me.EnableToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.EnableToolStripMenuItem.Text = "Enable"
        '
        'DisableToolStripMenuItem
        '
        Me.DisableToolStripMenuItem.Name = "DisableToolStripMenuItem"
        Me.DisableToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.DisableToolStripMenuItem.Text = "Disable"
        '
        'PulseToolStripMenuItem
        '
        Me.PulseToolStripMenuItem.Name = "PulseToolStripMenuItem"
        Me.PulseToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.PulseToolStripMenuItem.Text = "Pulse"
        '
        'LTSToolStripMenuItem
        '
        Me.LTSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetLTSModeToolStripMenuItem, Me.SetOTDRModeToolStripMenuItem, Me.ToolStripSeparator1, Me.EnableLaserToolStripMenuItem, Me.DisableLaserToolStripMenuItem, Me.ModulationToolStripMenuItem, Me.SourceWavelengthToolStripMenuItem, Me.PowerMeterWavelengthToolStripMenuItem, Me.ToolStripSeparator2, Me.CalibrateZeroPowerOffsetToolStripMenuItem, Me.CalibratePowerOffsetsToolStripMenuItem})
        Me.LTSToolStripMenuItem.Name = "LTSToolStripMenuItem"
        Me.LTSToolStripMenuItem.Size = New System.Drawing.Size(38, 20)
        Me.LTSToolStripMenuItem.Text = "LTS"
        Me.LTSToolStripMenuItem.Visible = False
        '
        'SetLTSModeToolStripMenuItem
        '
        Me.SetLTSModeToolStripMenuItem.Name = "SetLTSModeToolStripMenuItem"
        Me.SetLTSModeToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.SetLTSModeToolStripMenuItem.Text = "Set LTS Mode"
        '
        'SetOTDRModeToolStripMenuItem
        '
        Me.SetOTDRModeToolStripMenuItem.Name = "SetOTDRModeToolStripMenuItem"
        Me.SetOTDRModeToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.SetOTDRModeToolStripMenuItem.Text = "Set OTDR Mode"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(216, 6)
        '
        'EnableLaserToolStripMenuItem
        '
        Me.EnableLaserToolStripMenuItem.Name = "EnableLaserToolStripMenuItem"
        Me.EnableLaserToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.EnableLaserToolStripMenuItem.Text = "Enable Laser"
        '
        'DisableLaserToolStripMenuItem
        '
        Me.DisableLaserToolStripMenuItem.Name = "DisableLaserToolStripMenuItem"
        Me.DisableLaserToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.DisableLaserToolStripMenuItem.Text = "Disable Laser"
        '
        'ModulationToolStripMenuItem
        '
        Me.ModulationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CWToolStripMenuItem, Me.HzToolStripMenuItem, Me.HzToolStripMenuItem1, Me.HzToolStripMenuItem2})
        Me.ModulationToolStripMenuItem.Name = "ModulationToolStripMenuItem"
        Me.ModulationToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ModulationToolStripMenuItem.Text = "Modulation"
        '
        'CWToolStripMenuItem
        '
        Me.CWToolStripMenuItem.Name = "CWToolStripMenuItem"
        Me.CWToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.CWToolStripMenuItem.Text = "CW"
        '
        'HzToolStripMenuItem
        '
        Me.HzToolStripMenuItem.Name = "HzToolStripMenuItem"
        Me.HzToolStripMenuItem.Size = New System.Drawing.Size(110, 22)
        Me.HzToolStripMenuItem.Text = "200hz"
        '
        'HzToolStripMenuItem1
        '
        Me.HzToolStripMenuItem1.Name = "HzToolStripMenuItem1"
        Me.HzToolStripMenuItem1.Size = New System.Drawing.Size(110, 22)
        Me.HzToolStripMenuItem1.Text = "1000hz"
        '
        'HzToolStripMenuItem2
        '
        Me.HzToolStripMenuItem2.Name = "HzToolStripMenuItem2"
        Me.HzToolStripMenuItem2.Size = New System.Drawing.Size(110, 22)
        Me.HzToolStripMenuItem2.Text = "2000hz"
        '
        'SourceWavelengthToolStripMenuItem
        '
        Me.SourceWavelengthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14})
        Me.SourceWavelengthToolStripMenuItem.Name = "SourceWavelengthToolStripMenuItem"
        Me.SourceWavelengthToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.SourceWavelengthToolStripMenuItem.Text = "Source Wavelength"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem9.Text = "850"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem10.Text = "1300"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem11.Text = "1310"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem12.Text = "1490"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem13.Text = "1550"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem14.Text = "1625"
        '
        'PowerMeterWavelengthToolStripMenuItem
        '
        Me.PowerMeterWavelengthToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem15, Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19, Me.ToolStripMenuItem20})
        Me.PowerMeterWavelengthToolStripMenuItem.Name = "PowerMeterWavelengthToolStripMenuItem"
        Me.PowerMeterWavelengthToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.PowerMeterWavelengthToolStripMenuItem.Text = "Power Meter Wavelength"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem15.Text = "850"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem16.Text = "1300"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem17.Text = "1310"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem18.Text = "1490"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem19.Text = "1550"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem20.Text = "1625"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(216, 6)
        '
        'CalibrateZeroPowerOffsetToolStripMenuItem
        '
        Me.CalibrateZeroPowerOffsetToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HighGainToolStripMenuItem, Me.LowGainToolStripMenuItem})
        Me.CalibrateZeroPowerOffsetToolStripMenuItem.Name = "CalibrateZeroPowerOffsetToolStripMenuItem"
        Me.CalibrateZeroPowerOffsetToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.CalibrateZeroPowerOffsetToolStripMenuItem.Text = "Calibrate Zero Power Offset"
        '
        'HighGainToolStripMenuItem
        '
        Me.HighGainToolStripMenuItem.Name = "HighGainToolStripMenuItem"
        Me.HighGainToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.HighGainToolStripMenuItem.Text = "High Gain"
        '
        'LowGainToolStripMenuItem
        '
        Me.LowGainToolStripMenuItem.Name = "LowGainToolStripMenuItem"
        Me.LowGainToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.LowGainToolStripMenuItem.Text = "Low Gain"
        '
        'CalibratePowerOffsetsToolStripMenuItem
        '
        Me.CalibratePowerOffsetsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnterOffsetForCurrentPMWLToolStripMenuItem, Me.PMOffsetTextBox})
        Me.CalibratePowerOffsetsToolStripMenuItem.Name = "CalibratePowerOffsetsToolStripMenuItem"
        Me.CalibratePowerOffsetsToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.CalibratePowerOffsetsToolStripMenuItem.Text = "Calibrate Power Offset"
        '
        'EnterOffsetForCurrentPMWLToolStripMenuItem
        '
        Me.EnterOffsetForCurrentPMWLToolStripMenuItem.Enabled = False
        Me.EnterOffsetForCurrentPMWLToolStripMenuItem.Name = "EnterOffsetForCurrentPMWLToolStripMenuItem"
        Me.EnterOffsetForCurrentPMWLToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.EnterOffsetForCurrentPMWLToolStripMenuItem.Text = "Enter offset for current PM WL"
        '
        'PMOffsetTextBox
        '
        Me.PMOffsetTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PMOffsetTextBox.Name = "PMOffsetTextBox"
        Me.PMOffsetTextBox.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoRangeToolStripMenuItem, Me.SaveStateToolStripMenuItem, Me.FirmwareUpgradeToolStripMenuItem, Me.CalibrationToolStripMenuItem, Me.EventAnalysisToolStripMenuItem, Me.BaudRateToolStripMenuItem, Me.ShowInitialSetupScreenToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(49, 20)
        Me.ToolStripMenuItem1.Text = "Other"
        Me.ToolStripMenuItem1.Visible = False
        '
        'AutoRangeToolStripMenuItem
        '
        Me.AutoRangeToolStripMenuItem.Name = "AutoRangeToolStripMenuItem"
        Me.AutoRangeToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.AutoRangeToolStripMenuItem.Text = "Auto Range"
        '
        'SaveStateToolStripMenuItem
        '
        Me.SaveStateToolStripMenuItem.Name = "SaveStateToolStripMenuItem"
        Me.SaveStateToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.SaveStateToolStripMenuItem.Text = "Save State"
        '
        'FirmwareUpgradeToolStripMenuItem
        '
        Me.FirmwareUpgradeToolStripMenuItem.Name = "FirmwareUpgradeToolStripMenuItem"
        Me.FirmwareUpgradeToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.FirmwareUpgradeToolStripMenuItem.Text = "Firmware Upgrade"
        '
        'CalibrationToolStripMenuItem
        '
        Me.CalibrationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoCalAllDocumentToolStripMenuItem, Me.AutoSaveFilesToolStripMenuItem, Me.ToolStripSeparator13, Me.AutocalThisRangeToolStripMenuItem, Me.AutoInterlaceCalThisRangeToolStripMenuItem, Me.AutocalAllRangesToolStripMenuItem, Me.AutoInterlaceCalAllRangesToolStripMenuItem, Me.ZeroMeterOffsetToolStripMenuItem, Me.ToolStripSeparator11, Me.ClearAutoCalOffsetsToolStripMenuItem, Me.ClearInterlaceOffsetsToolStripMenuItem, Me.ToolStripSeparator10, Me.Laser1ToolStripMenuItem, Me.Laser2ToolStripMenuItem, Me.Laser3ToolStripMenuItem, Me.Laser4ToolStripMenuItem})
        Me.CalibrationToolStripMenuItem.Name = "CalibrationToolStripMenuItem"
        Me.CalibrationToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.CalibrationToolStripMenuItem.Text = "Calibration/Setup"
        '
        'AutoCalAllDocumentToolStripMenuItem
        '
        Me.AutoCalAllDocumentToolStripMenuItem.Name = "AutoCalAllDocumentToolStripMenuItem"
        Me.AutoCalAllDocumentToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AutoCalAllDocumentToolStripMenuItem.Text = "Auto Cal All + Save Files"
        '
        'AutoSaveFilesToolStripMenuItem
        '
        Me.AutoSaveFilesToolStripMenuItem.Name = "AutoSaveFilesToolStripMenuItem"
        Me.AutoSaveFilesToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AutoSaveFilesToolStripMenuItem.Text = "Auto Save Files"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(226, 6)
        '
        'AutocalThisRangeToolStripMenuItem
        '
        Me.AutocalThisRangeToolStripMenuItem.Name = "AutocalThisRangeToolStripMenuItem"
        Me.AutocalThisRangeToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AutocalThisRangeToolStripMenuItem.Text = "Autocal This Range"
        '
        'AutoInterlaceCalThisRangeToolStripMenuItem
        '
        Me.AutoInterlaceCalThisRangeToolStripMenuItem.Name = "AutoInterlaceCalThisRangeToolStripMenuItem"
        Me.AutoInterlaceCalThisRangeToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AutoInterlaceCalThisRangeToolStripMenuItem.Text = "Auto Interlace Cal This Range"
        '
        'AutocalAllRangesToolStripMenuItem
        '
        Me.AutocalAllRangesToolStripMenuItem.Name = "AutocalAllRangesToolStripMenuItem"
        Me.AutocalAllRangesToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AutocalAllRangesToolStripMenuItem.Text = "Autocal All Ranges"
        '
        'AutoInterlaceCalAllRangesToolStripMenuItem
        '
        Me.AutoInterlaceCalAllRangesToolStripMenuItem.Name = "AutoInterlaceCalAllRangesToolStripMenuItem"
        Me.AutoInterlaceCalAllRangesToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.AutoInterlaceCalAllRangesToolStripMenuItem.Text = "Auto Interlace Cal All Ranges"
        '
        'ZeroMeterOffsetToolStripMenuItem
        '
        Me.ZeroMeterOffsetToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.ToolStripMenuItem21, Me.ZeroOffsetTextBox})
        Me.ZeroMeterOffsetToolStripMenuItem.Name = "ZeroMeterOffsetToolStripMenuItem"
        Me.ZeroMeterOffsetToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ZeroMeterOffsetToolStripMenuItem.Text = "Set Zero Meter Offset"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Enabled = False
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(211, 22)
        Me.ToolStripMenuItem8.Text = "Enter offset for 1km range"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Enabled = False
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(211, 22)
        Me.ToolStripMenuItem21.Text = "in 1/8 meter steps"
        '
        'ZeroOffsetTextBox
        '
        Me.ZeroOffsetTextBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ZeroOffsetTextBox.Name = "ZeroOffsetTextBox"
        Me.ZeroOffsetTextBox.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(226, 6)
        '
        'ClearAutoCalOffsetsToolStripMenuItem
        '
        Me.ClearAutoCalOffsetsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Km1ToolStripMenuItem, Me.Km4LRToolStripMenuItem, Me.Km4HRToolStripMenuItem, Me.Km16LRToolStripMenuItem, Me.Km16HRToolStripMenuItem, Me.Km64ToolStripMenuItem, Me.Km256ToolStripMenuItem, Me.ToolStripSeparator9, Me.ClearAllToolStripMenuItem})
        Me.ClearAutoCalOffsetsToolStripMenuItem.Name = "ClearAutoCalOffsetsToolStripMenuItem"
        Me.ClearAutoCalOffsetsToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ClearAutoCalOffsetsToolStripMenuItem.Text = "Clear AutoCal Offsets"
        '
        'Km1ToolStripMenuItem
        '
        Me.Km1ToolStripMenuItem.Name = "Km1ToolStripMenuItem"
        Me.Km1ToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.Km1ToolStripMenuItem.Text = "1Km"
        '
        'Km4LRToolStripMenuItem
        '
        Me.Km4LRToolStripMenuItem.Name = "Km4LRToolStripMenuItem"
        Me.Km4LRToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.Km4LRToolStripMenuItem.Text = "4Km LR"
        '
        'Km4HRToolStripMenuItem
        '
        Me.Km4HRToolStripMenuItem.Name = "Km4HRToolStripMenuItem"
        Me.Km4HRToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.Km4HRToolStripMenuItem.Text = "4Km HR"
        '
        'Km16LRToolStripMenuItem
        '
        Me.Km16LRToolStripMenuItem.Name = "Km16LRToolStripMenuItem"
        Me.Km16LRToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.Km16LRToolStripMenuItem.Text = "16Km LR"
        '
        'Km16HRToolStripMenuItem
        '
        Me.Km16HRToolStripMenuItem.Name = "Km16HRToolStripMenuItem"
        Me.Km16HRToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.Km16HRToolStripMenuItem.Text = "16Km HR"
        '
        'Km64ToolStripMenuItem
        '
        Me.Km64ToolStripMenuItem.Name = "Km64ToolStripMenuItem"
        Me.Km64ToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.Km64ToolStripMenuItem.Text = "64Km"
        '
        'Km256ToolStripMenuItem
        '
        Me.Km256ToolStripMenuItem.Name = "Km256ToolStripMenuItem"
        Me.Km256ToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.Km256ToolStripMenuItem.Text = "256Km"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(120, 6)
        '
        'ClearAllToolStripMenuItem
        '
        Me.ClearAllToolStripMenuItem.Name = "ClearAllToolStripMenuItem"
        Me.ClearAllToolStripMenuItem.Size = New System.Drawing.Size(123, 22)
        Me.ClearAllToolStripMenuItem.Text = "Clear All"
        '
        'ClearInterlaceOffsetsToolStripMenuItem
        '
        Me.ClearInterlaceOffsetsToolStripMenuItem.Name = "ClearInterlaceOffsetsToolStripMenuItem"
        Me.ClearInterlaceOffsetsToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ClearInterlaceOffsetsToolStripMenuItem.Text = "Clear Interlace Offsets"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(226, 6)
        '
        'Laser1ToolStripMenuItem
        '
        Me.Laser1ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Laser1ComboBox})
        Me.Laser1ToolStripMenuItem.Name = "Laser1ToolStripMenuItem"
        Me.Laser1ToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.Laser1ToolStripMenuItem.Text = "Laser 1 (0x4000)"
        '
        'Laser1ComboBox
        '
        Me.Laser1ComboBox.Items.AddRange(New Object() {"Disabled", "850", "1300", "1310", "1490", "1550", "1625"})
        Me.Laser1ComboBox.Name = "Laser1ComboBox"
        Me.Laser1ComboBox.Size = New System.Drawing.Size(121, 23)
        '
        'Laser2ToolStripMenuItem
        '
        Me.Laser2ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Laser2ComboBox})
        Me.Laser2ToolStripMenuItem.Name = "Laser2ToolStripMenuItem"
        Me.Laser2ToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.Laser2ToolStripMenuItem.Text = "Laser 2 (0x2000)"
        '
        'Laser2ComboBox
        '
        Me.Laser2ComboBox.Items.AddRange(New Object() {"Disabled", "850", "1300", "1310", "1490", "1550", "1625"})
        Me.Laser2ComboBox.Name = "Laser2ComboBox"
        Me.Laser2ComboBox.Size = New System.Drawing.Size(121, 23)
        '
        'Laser3ToolStripMenuItem
        '
        Me.Laser3ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Laser3ComboBox})
        Me.Laser3ToolStripMenuItem.Name = "Laser3ToolStripMenuItem"
        Me.Laser3ToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.Laser3ToolStripMenuItem.Text = "Laser 3 (0x1000)"
        '
        'Laser3ComboBox
        '
        Me.Laser3ComboBox.Items.AddRange(New Object() {"Disabled", "850", "1300", "1310", "1490", "1550", "1625"})
        Me.Laser3ComboBox.Name = "Laser3ComboBox"
        Me.Laser3ComboBox.Size = New System.Drawing.Size(121, 23)
        '
        'Laser4ToolStripMenuItem
        '
        Me.Laser4ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Laser4ComboBox})
        Me.Laser4ToolStripMenuItem.Name = "Laser4ToolStripMenuItem"
        Me.Laser4ToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.Laser4ToolStripMenuItem.Text = "Laser 4 (0x0800)"
        '
        'Laser4ComboBox
        '
        Me.Laser4ComboBox.Items.AddRange(New Object() {"Disabled", "850", "1300", "1310", "1490", "1550", "1625"})
        Me.Laser4ComboBox.Name = "Laser4ComboBox"
        Me.Laser4ComboBox.Size = New System.Drawing.Size(121, 23)
        '
        'EventAnalysisToolStripMenuItem
        '
        Me.EventAnalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableToolStripMenuItem3, Me.DisableToolStripMenuItem2})
        Me.EventAnalysisToolStripMenuItem.Name = "EventAnalysisToolStripMenuItem"
        Me.EventAnalysisToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.EventAnalysisToolStripMenuItem.Text = "Event Analysis"
        '
        'EnableToolStripMenuItem3
        '
        Me.EnableToolStripMenuItem3.Name = "EnableToolStripMenuItem3"
        Me.EnableToolStripMenuItem3.Size = New System.Drawing.Size(112, 22)
        Me.EnableToolStripMenuItem3.Text = "Enable"
        '
        'DisableToolStripMenuItem2
        '
        Me.DisableToolStripMenuItem2.Name = "DisableToolStripMenuItem2"
        Me.DisableToolStripMenuItem2.Size = New System.Drawing.Size(112, 22)
        Me.DisableToolStripMenuItem2.Text = "Disable"
        '
        'BaudRateToolStripMenuItem
        '
        Me.BaudRateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KToolStripMenuItem, Me.ToolStripMenuItem3, Me.KToolStripMenuItem1, Me.KToolStripMenuItem2})
        Me.BaudRateToolStripMenuItem.Name = "BaudRateToolStripMenuItem"
        Me.BaudRateToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.BaudRateToolStripMenuItem.Text = "Baud Rate"
        '
        'KToolStripMenuItem
        '
        Me.KToolStripMenuItem.Name = "KToolStripMenuItem"
        Me.KToolStripMenuItem.Size = New System.Drawing.Size(98, 22)
        Me.KToolStripMenuItem.Text = "115k"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(98, 22)
        Me.ToolStripMenuItem3.Text = "230k"
        '
        'KToolStripMenuItem1
        '
        Me.KToolStripMenuItem1.Name = "KToolStripMenuItem1"
        Me.KToolStripMenuItem1.Size = New System.Drawing.Size(98, 22)
        Me.KToolStripMenuItem1.Text = "460k"
        '
        'KToolStripMenuItem2
        '
        Me.KToolStripMenuItem2.Name = "KToolStripMenuItem2"
        Me.KToolStripMenuItem2.Size = New System.Drawing.Size(98, 22)
        Me.KToolStripMenuItem2.Text = "920k"
        '
        'ShowInitialSetupScreenToolStripMenuItem
        '
        Me.ShowInitialSetupScreenToolStripMenuItem.Name = "ShowInitialSetupScreenToolStripMenuItem"
        Me.ShowInitialSetupScreenToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.ShowInitialSetupScreenToolStripMenuItem.Text = "Show HW Setup Screen"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SPIDebugToolStripMenuItem, Me.SPIDebugDisableToolStripMenuItem, Me.ToolStripSeparator8, Me.SetContinuousRunModeToolStripMenuItem, Me.SetSingleBurstModeToolStripMenuItem, Me.ExecuteSingleSequenceToolStripMenuItem, Me.ToolStripSeparator5, Me.SPISpeedToolStripMenuItem, Me.ToolStripSeparator7, Me.PreSelectDelayToolStripMenuItem, Me.PostCSDelayToolStripMenuItem, Me.PreTXDelayToolStripMenuItem1, Me.PostTXDelayToolStripMenuItem1, Me.PreTxDelayToolStripMenuItem, Me.PostTxDelayToolStripMenuItem, Me.ToolStripSeparator6, Me.Byte12CSToolStripMenuItem, Me.Byte23CSToolStripMenuItem})
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(73, 20)
        Me.ToolStripMenuItem23.Text = "SPI Debug"
        Me.ToolStripMenuItem23.Visible = False
        '
        'SPIDebugToolStripMenuItem
        '
        Me.SPIDebugToolStripMenuItem.Name = "SPIDebugToolStripMenuItem"
        Me.SPIDebugToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SPIDebugToolStripMenuItem.Text = "SPI Debug Enable"
        '
        'SPIDebugDisableToolStripMenuItem
        '
        Me.SPIDebugDisableToolStripMenuItem.Name = "SPIDebugDisableToolStripMenuItem"
        Me.SPIDebugDisableToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SPIDebugDisableToolStripMenuItem.Text = "SPI Debug Disable"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(210, 6)
        '
        'SetContinuousRunModeToolStripMenuItem
        '
        Me.SetContinuousRunModeToolStripMenuItem.Name = "SetContinuousRunModeToolStripMenuItem"
        Me.SetContinuousRunModeToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SetContinuousRunModeToolStripMenuItem.Text = "Set Continuous Run Mode"
        '
        'SetSingleBurstModeToolStripMenuItem
        '
        Me.SetSingleBurstModeToolStripMenuItem.Name = "SetSingleBurstModeToolStripMenuItem"
        Me.SetSingleBurstModeToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SetSingleBurstModeToolStripMenuItem.Text = "Set Single Sequence Mode"
        '
        'ExecuteSingleSequenceToolStripMenuItem
        '
        Me.ExecuteSingleSequenceToolStripMenuItem.Name = "ExecuteSingleSequenceToolStripMenuItem"
        Me.ExecuteSingleSequenceToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.ExecuteSingleSequenceToolStripMenuItem.Text = "Execute Single Sequence"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(210, 6)
        '
        'SPISpeedToolStripMenuItem
        '
        Me.SPISpeedToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MhzToolStripMenuItem, Me.HzToolStripMenuItem3})
        Me.SPISpeedToolStripMenuItem.Name = "SPISpeedToolStripMenuItem"
        Me.SPISpeedToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.SPISpeedToolStripMenuItem.Text = "SPI Bus Speed"
        '
        'MhzToolStripMenuItem
        '
        Me.MhzToolStripMenuItem.Name = "MhzToolStripMenuItem"
        Me.MhzToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.MhzToolStripMenuItem.Text = "10mhz"
        '
        'HzToolStripMenuItem3
        '
        Me.HzToolStripMenuItem3.Name = "HzToolStripMenuItem3"
        Me.HzToolStripMenuItem3.Size = New System.Drawing.Size(109, 22)
        Me.HzToolStripMenuItem3.Text = "1mhz"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(210, 6)
        '
        'PreSelectDelayToolStripMenuItem
        '
        Me.PreSelectDelayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DelayInMicrosecondsToolStripMenuItem, Me.ToolStripTextBox1})
        Me.PreSelectDelayToolStripMenuItem.Name = "PreSelectDelayToolStripMenuItem"
        Me.PreSelectDelayToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.PreSelectDelayToolStripMenuItem.Text = "Pre CS Delay"
        '
        'DelayInMicrosecondsToolStripMenuItem
        '
        Me.DelayInMicrosecondsToolStripMenuItem.Enabled = False
        Me.DelayInMicrosecondsToolStripMenuItem.Name = "DelayInMicrosecondsToolStripMenuItem"
        Me.DelayInMicrosecondsToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.DelayInMicrosecondsToolStripMenuItem.Text = "Delay in Microseconds"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(100, 23)
        '
        'PostCSDelayToolStripMenuItem
        '
        Me.PostCSDelayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DelayInMicrosecondsToolStripMenuItem1, Me.ToolStripTextBox2})
        Me.PostCSDelayToolStripMenuItem.Name = "PostCSDelayToolStripMenuItem"
        Me.PostCSDelayToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.PostCSDelayToolStripMenuItem.Text = "Post CS Delay"
        '
        'DelayInMicrosecondsToolStripMenuItem1
        '
        Me.DelayInMicrosecondsToolStripMenuItem1.Enabled = False
        Me.DelayInMicrosecondsToolStripMenuItem1.Name = "DelayInMicrosecondsToolStripMenuItem1"
        Me.DelayInMicrosecondsToolStripMenuItem1.Size = New System.Drawing.Size(193, 22)
        Me.DelayInMicrosecondsToolStripMenuItem1.Text = "Delay in Microseconds"
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        Me.ToolStripTextBox2.Size = New System.Drawing.Size(100, 23)
        '
        'PreTXDelayToolStripMenuItem1
        '
        Me.PreTXDelayToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DelayInMicrosecondsToolStripMenuItem4, Me.ToolStripTextBox5})
        Me.PreTXDelayToolStripMenuItem1.Name = "PreTXDelayToolStripMenuItem1"
        Me.PreTXDelayToolStripMenuItem1.Size = New System.Drawing.Size(213, 22)
        Me.PreTXDelayToolStripMenuItem1.Text = "Pre TX Delay"
        '
        'DelayInMicrosecondsToolStripMenuItem4
        '
        Me.DelayInMicrosecondsToolStripMenuItem4.Enabled = False
        Me.DelayInMicrosecondsToolStripMenuItem4.Name = "DelayInMicrosecondsToolStripMenuItem4"
        Me.DelayInMicrosecondsToolStripMenuItem4.Size = New System.Drawing.Size(193, 22)
        Me.DelayInMicrosecondsToolStripMenuItem4.Text = "Delay in Microseconds"
        '
        'ToolStripTextBox5
        '
        Me.ToolStripTextBox5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripTextBox5.Name = "ToolStripTextBox5"
        Me.ToolStripTextBox5.Size = New System.Drawing.Size(100, 23)
        '
        'PostTXDelayToolStripMenuItem1
        '
        Me.PostTXDelayToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DelayInMicrosecondsToolStripMenuItem5, Me.ToolStripTextBox6})
        Me.PostTXDelayToolStripMenuItem1.Name = "PostTXDelayToolStripMenuItem1"
        Me.PostTXDelayToolStripMenuItem1.Size = New System.Drawing.Size(213, 22)
        Me.PostTXDelayToolStripMenuItem1.Text = "Post TX Delay"
        '
        'DelayInMicrosecondsToolStripMenuItem5
        '
        Me.DelayInMicrosecondsToolStripMenuItem5.Enabled = False
        Me.DelayInMicrosecondsToolStripMenuItem5.Name = "DelayInMicrosecondsToolStripMenuItem5"
        Me.DelayInMicrosecondsToolStripMenuItem5.Size = New System.Drawing.Size(193, 22)
        Me.DelayInMicrosecondsToolStripMenuItem5.Text = "Delay in Microseconds"
        '
        'ToolStripTextBox6
        '
        Me.ToolStripTextBox6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripTextBox6.Name = "ToolStripTextBox6"
        Me.ToolStripTextBox6.Size = New System.Drawing.Size(100, 23)
        '
        'PreTxDelayToolStripMenuItem
        '
        Me.PreTxDelayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DelayInMicrosecondsToolStripMenuItem2, Me.ToolStripTextBox3})
        Me.PreTxDelayToolStripMenuItem.Name = "PreTxDelayToolStripMenuItem"
        Me.PreTxDelayToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.PreTxDelayToolStripMenuItem.Text = "Pre CDS Delay"
        '
        'DelayInMicrosecondsToolStripMenuItem2
        '
        Me.DelayInMicrosecondsToolStripMenuItem2.Enabled = False
        Me.DelayInMicrosecondsToolStripMenuItem2.Name = "DelayInMicrosecondsToolStripMenuItem2"
        Me.DelayInMicrosecondsToolStripMenuItem2.Size = New System.Drawing.Size(193, 22)
        Me.DelayInMicrosecondsToolStripMenuItem2.Text = "Delay in Microseconds"
        '
        'ToolStripTextBox3
        '
        Me.ToolStripTextBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripTextBox3.Name = "ToolStripTextBox3"
        Me.ToolStripTextBox3.Size = New System.Drawing.Size(100, 23)
        '
        'PostTxDelayToolStripMenuItem
        '
        Me.PostTxDelayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DelayInMicrosecondsToolStripMenuItem3, Me.ToolStripTextBox4})
        Me.PostTxDelayToolStripMenuItem.Name = "PostTxDelayToolStripMenuItem"
        Me.PostTxDelayToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.PostTxDelayToolStripMenuItem.Text = "Post CDS Delay"
        '
        'DelayInMicrosecondsToolStripMenuItem3
        '
        Me.DelayInMicrosecondsToolStripMenuItem3.Enabled = False
        Me.DelayInMicrosecondsToolStripMenuItem3.Name = "DelayInMicrosecondsToolStripMenuItem3"
        Me.DelayInMicrosecondsToolStripMenuItem3.Size = New System.Drawing.Size(193, 22)
        Me.DelayInMicrosecondsToolStripMenuItem3.Text = "Delay in Microseconds"
        '
        'ToolStripTextBox4
        '
        Me.ToolStripTextBox4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ToolStripTextBox4.Name = "ToolStripTextBox4"
        Me.ToolStripTextBox4.Size = New System.Drawing.Size(100, 23)
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(210, 6)
        '
        'Byte12CSToolStripMenuItem
        '
        Me.Byte12CSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableToolStripMenuItem1, Me.DisableToolStripMenuItem1})
        Me.Byte12CSToolStripMenuItem.Name = "Byte12CSToolStripMenuItem"
        Me.Byte12CSToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.Byte12CSToolStripMenuItem.Text = "Byte 1/2 CS"
        '
        'EnableToolStripMenuItem1
        '
        Me.EnableToolStripMenuItem1.Name = "EnableToolStripMenuItem1"
        Me.EnableToolStripMenuItem1.Size = New System.Drawing.Size(112, 22)
        Me.EnableToolStripMenuItem1.Text = "Enable"
        '
        'DisableToolStripMenuItem1
        '
        Me.DisableToolStripMenuItem1.Name = "DisableToolStripMenuItem1"
        Me.DisableToolStripMenuItem1.Size = New System.Drawing.Size(112, 22)
        Me.DisableToolStripMenuItem1.Text = "Disable"
        '
        'Byte23CSToolStripMenuItem
        '
        Me.Byte23CSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableToolStripMenuItem2, Me.DisabledToolStripMenuItem})
        Me.Byte23CSToolStripMenuItem.Name = "Byte23CSToolStripMenuItem"
        Me.Byte23CSToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.Byte23CSToolStripMenuItem.Text = "Byte 2/3 CS"
        '
        'EnableToolStripMenuItem2
        '
        Me.EnableToolStripMenuItem2.Name = "EnableToolStripMenuItem2"
        Me.EnableToolStripMenuItem2.Size = New System.Drawing.Size(119, 22)
        Me.EnableToolStripMenuItem2.Text = "Enable"
        '
        'DisabledToolStripMenuItem
        '
        Me.DisabledToolStripMenuItem.Name = "DisabledToolStripMenuItem"
        Me.DisabledToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.DisabledToolStripMenuItem.Text = "Disabled"
        '
        'Graph
        '
        Me.Graph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Graph.IsAntiAlias = True
        Me.Graph.Location = New System.Drawing.Point(264, 68)
        Me.Graph.Name = "Graph"
        Me.Graph.ScrollGrace = 0
        Me.Graph.ScrollMaxX = 0
        Me.Graph.ScrollMaxY = 0
        Me.Graph.ScrollMaxY2 = 0
        Me.Graph.ScrollMinX = 0
        Me.Graph.ScrollMinY = 0
        Me.Graph.ScrollMinY2 = 0
        Me.Graph.Size = New System.Drawing.Size(535, 283)
        Me.Graph.TabIndex = 4
        '
        'EventTable
        '
        Me.EventTable.AllowUserToAddRows = False
        Me.EventTable.AllowUserToDeleteRows = False
        Me.EventTable.AllowUserToResizeColumns = False
        Me.EventTable.AllowUserToResizeRows = False
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.EventTable.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle11
        Me.EventTable.BackgroundColor = System.Drawing.Color.White
        Me.EventTable.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.EventTable.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle12.BackColor = System.Drawing.Color.Cyan
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventTable.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.EventTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.EventTable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EventNumber, Me.EventSymbol, Me.EventLocation, Me.EventLoss, Me.EventReflection, Me.EventAttenuation, Me.EventTotalLoss})
        Me.EventTable.EnableHeadersVisualStyles = False
        Me.EventTable.GridColor = System.Drawing.Color.Black
        Me.EventTable.Location = New System.Drawing.Point(70, 347)
        Me.EventTable.Name = "EventTable"
        Me.EventTable.ReadOnly = True
        Me.EventTable.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.EventTable.RowHeadersVisible = False
        Me.EventTable.RowTemplate.Height = 20
        Me.EventTable.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.EventTable.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.EventTable.Size = New System.Drawing.Size(729, 122)
        Me.EventTable.TabIndex = 5
        '
        'EventNumber
        '
        Me.EventNumber.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.EventNumber.DividerWidth = 1
        Me.EventNumber.HeaderText = "#"
        Me.EventNumber.MinimumWidth = 30
        Me.EventNumber.Name = "EventNumber"
        Me.EventNumber.ReadOnly = True
        Me.EventNumber.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventNumber.Width = 30
        '
        'EventSymbol
        '
        Me.EventSymbol.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.EventSymbol.DividerWidth = 1
        Me.EventSymbol.HeaderText = ""
        Me.EventSymbol.MinimumWidth = 35
        Me.EventSymbol.Name = "EventSymbol"
        Me.EventSymbol.ReadOnly = True
        Me.EventSymbol.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventSymbol.Width = 35
        '
        'EventLocation
        '
        Me.EventLocation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EventLocation.DefaultCellStyle = DataGridViewCellStyle13
        Me.EventLocation.DividerWidth = 1
        Me.EventLocation.HeaderText = "Location"
        Me.EventLocation.MinimumWidth = 135
        Me.EventLocation.Name = "EventLocation"
        Me.EventLocation.ReadOnly = True
        Me.EventLocation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventLocation.Width = 135
        '
        'EventLoss
        '
        Me.EventLoss.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EventLoss.DefaultCellStyle = DataGridViewCellStyle14
        Me.EventLoss.DividerWidth = 1
        Me.EventLoss.HeaderText = "Splice Loss"
        Me.EventLoss.MinimumWidth = 135
        Me.EventLoss.Name = "EventLoss"
        Me.EventLoss.ReadOnly = True
        Me.EventLoss.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventLoss.Width = 135
        '
        'EventReflection
        '
        Me.EventReflection.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EventReflection.DefaultCellStyle = DataGridViewCellStyle15
        Me.EventReflection.DividerWidth = 1
        Me.EventReflection.HeaderText = "2-Point Loss"
        Me.EventReflection.MinimumWidth = 135
        Me.EventReflection.Name = "EventReflection"
        Me.EventReflection.ReadOnly = True
        Me.EventReflection.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventReflection.Width = 135
        '
        'EventAttenuation
        '
        Me.EventAttenuation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EventAttenuation.DefaultCellStyle = DataGridViewCellStyle16
        Me.EventAttenuation.DividerWidth = 1
        Me.EventAttenuation.HeaderText = "Attenuation"
        Me.EventAttenuation.MinimumWidth = 135
        Me.EventAttenuation.Name = "EventAttenuation"
        Me.EventAttenuation.ReadOnly = True
        Me.EventAttenuation.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventAttenuation.Width = 135
        '
        'EventTotalLoss
        '
        Me.EventTotalLoss.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.EventTotalLoss.DefaultCellStyle = DataGridViewCellStyle17
        Me.EventTotalLoss.DividerWidth = 1
        Me.EventTotalLoss.HeaderText = "Type"
        Me.EventTotalLoss.MinimumWidth = 135
        Me.EventTotalLoss.Name = "EventTotalLoss"
        Me.EventTotalLoss.ReadOnly = True
        Me.EventTotalLoss.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EventTotalLoss.Width = 135
        '
        'DateTimeLabel
        '
        Me.DateTimeLabel.AutoSize = True
        Me.DateTimeLabel.BackColor = System.Drawing.Color.Black
        Me.DateTimeLabel.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateTimeLabel.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.DateTimeLabel.Location = New System.Drawing.Point(583, 36)
        Me.DateTimeLabel.Name = "DateTimeLabel"
        Me.DateTimeLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DateTimeLabel.Size = New System.Drawing.Size(205, 22)
        Me.DateTimeLabel.TabIndex = 10
        Me.DateTimeLabel.Text = "99/99/99 99:99:99 AM"
        '
        'ClockUpdateTimer
        '
        Me.ClockUpdateTimer.Enabled = True
        Me.ClockUpdateTimer.Interval = 500
        '
        'Wavelength_Label
        '
        Me.Wavelength_Label.BackColor = System.Drawing.Color.Transparent
        Me.Wavelength_Label.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Wavelength_Label.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wavelength_Label.ForeColor = System.Drawing.Color.White
        Me.Wavelength_Label.Location = New System.Drawing.Point(276, 31)
        Me.Wavelength_Label.Name = "Wavelength_Label"
        Me.Wavelength_Label.Size = New System.Drawing.Size(86, 12)
        Me.Wavelength_Label.TabIndex = 12
        Me.Wavelength_Label.Text = "Wavelength: 1550"
        Me.Wavelength_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IOR_Label
        '
        Me.IOR_Label.BackColor = System.Drawing.Color.Transparent
        Me.IOR_Label.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IOR_Label.ForeColor = System.Drawing.Color.White
        Me.IOR_Label.Location = New System.Drawing.Point(276, 50)
        Me.IOR_Label.Name = "IOR_Label"
        Me.IOR_Label.Size = New System.Drawing.Size(86, 12)
        Me.IOR_Label.TabIndex = 13
        Me.IOR_Label.Text = "IOR: 1.46820"
        Me.IOR_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Range_Label
        '
        Me.Range_Label.BackColor = System.Drawing.Color.Transparent
        Me.Range_Label.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Range_Label.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Range_Label.ForeColor = System.Drawing.Color.White
        Me.Range_Label.Location = New System.Drawing.Point(376, 31)
        Me.Range_Label.Name = "Range_Label"
        Me.Range_Label.Size = New System.Drawing.Size(86, 12)
        Me.Range_Label.TabIndex = 14
        Me.Range_Label.Text = "Range: 128km"
        Me.Range_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Resolution_Label
        '
        Me.Resolution_Label.BackColor = System.Drawing.Color.Transparent
        Me.Resolution_Label.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Resolution_Label.ForeColor = System.Drawing.Color.White
        Me.Resolution_Label.Location = New System.Drawing.Point(376, 50)
        Me.Resolution_Label.Name = "Resolution_Label"
        Me.Resolution_Label.Size = New System.Drawing.Size(86, 12)
        Me.Resolution_Label.TabIndex = 15
        Me.Resolution_Label.Text = "Resolution: 12m"
        Me.Resolution_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Pulse_Label
        '
        Me.Pulse_Label.BackColor = System.Drawing.Color.Transparent
        Me.Pulse_Label.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Pulse_Label.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pulse_Label.ForeColor = System.Drawing.Color.White
        Me.Pulse_Label.Location = New System.Drawing.Point(475, 31)
        Me.Pulse_Label.Name = "Pulse_Label"
        Me.Pulse_Label.Size = New System.Drawing.Size(86, 12)
        Me.Pulse_Label.TabIndex = 16
        Me.Pulse_Label.Text = "Pulse: 10us"
        Me.Pulse_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Average_Label
        '
        Me.Average_Label.BackColor = System.Drawing.Color.Transparent
        Me.Average_Label.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Average_Label.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Average_Label.ForeColor = System.Drawing.Color.White
        Me.Average_Label.Location = New System.Drawing.Point(475, 50)
        Me.Average_Label.Name = "Average_Label"
        Me.Average_Label.Size = New System.Drawing.Size(86, 12)
        Me.Average_Label.TabIndex = 17
        Me.Average_Label.Text = "Avg: Short (100%)"
        Me.Average_Label.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_CursorAPosition
        '
        Me.Label_CursorAPosition.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_CursorAPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_CursorAPosition.ForeColor = System.Drawing.Color.Blue
        Me.Label_CursorAPosition.Location = New System.Drawing.Point(144, 94)
        Me.Label_CursorAPosition.Name = "Label_CursorAPosition"
        Me.Label_CursorAPosition.Size = New System.Drawing.Size(114, 23)
        Me.Label_CursorAPosition.TabIndex = 19
        Me.Label_CursorAPosition.Text = "0.0000 Km"
        Me.Label_CursorAPosition.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_CursorBPosition
        '
        Me.Label_CursorBPosition.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_CursorBPosition.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_CursorBPosition.ForeColor = System.Drawing.Color.Red
        Me.Label_CursorBPosition.Location = New System.Drawing.Point(144, 114)
        Me.Label_CursorBPosition.Name = "Label_CursorBPosition"
        Me.Label_CursorBPosition.Size = New System.Drawing.Size(114, 23)
        Me.Label_CursorBPosition.TabIndex = 20
        Me.Label_CursorBPosition.Text = "0.0000 Km"
        Me.Label_CursorBPosition.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_CursorAToB
        '
        Me.Label_CursorAToB.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_CursorAToB.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_CursorAToB.ForeColor = System.Drawing.Color.Black
        Me.Label_CursorAToB.Location = New System.Drawing.Point(144, 134)
        Me.Label_CursorAToB.Name = "Label_CursorAToB"
        Me.Label_CursorAToB.Size = New System.Drawing.Size(114, 23)
        Me.Label_CursorAToB.TabIndex = 21
        Me.Label_CursorAToB.Text = "0.0000 Km"
        Me.Label_CursorAToB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_ALoss
        '
        Me.Label_ALoss.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_ALoss.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_ALoss.ForeColor = System.Drawing.Color.Black
        Me.Label_ALoss.Location = New System.Drawing.Point(144, 153)
        Me.Label_ALoss.Name = "Label_ALoss"
        Me.Label_ALoss.Size = New System.Drawing.Size(114, 23)
        Me.Label_ALoss.TabIndex = 22
        Me.Label_ALoss.Text = "0.0000 dB"
        Me.Label_ALoss.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_dBPerKm
        '
        Me.Label_dBPerKm.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_dBPerKm.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_dBPerKm.ForeColor = System.Drawing.Color.Black
        Me.Label_dBPerKm.Location = New System.Drawing.Point(144, 208)
        Me.Label_dBPerKm.Name = "Label_dBPerKm"
        Me.Label_dBPerKm.Size = New System.Drawing.Size(114, 23)
        Me.Label_dBPerKm.TabIndex = 23
        Me.Label_dBPerKm.Text = "0.000 dB/Km"
        Me.Label_dBPerKm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_BLoss
        '
        Me.Label_BLoss.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_BLoss.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_BLoss.ForeColor = System.Drawing.Color.Black
        Me.Label_BLoss.Location = New System.Drawing.Point(144, 170)
        Me.Label_BLoss.Name = "Label_BLoss"
        Me.Label_BLoss.Size = New System.Drawing.Size(114, 23)
        Me.Label_BLoss.TabIndex = 24
        Me.Label_BLoss.Text = "0.0000 dB"
        Me.Label_BLoss.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_2Point
        '
        Me.Label_2Point.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_2Point.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_2Point.ForeColor = System.Drawing.Color.Black
        Me.Label_2Point.Location = New System.Drawing.Point(144, 189)
        Me.Label_2Point.Name = "Label_2Point"
        Me.Label_2Point.Size = New System.Drawing.Size(114, 23)
        Me.Label_2Point.TabIndex = 25
        Me.Label_2Point.Text = "0.0000 dB"
        Me.Label_2Point.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Map
        '
        Me.Map.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Map.Location = New System.Drawing.Point(772, 420)
        Me.Map.Name = "Map"
        Me.Map.ScrollGrace = 0
        Me.Map.ScrollMaxX = 0
        Me.Map.ScrollMaxY = 0
        Me.Map.ScrollMaxY2 = 0
        Me.Map.ScrollMinX = 0
        Me.Map.ScrollMinY = 0
        Me.Map.ScrollMinY2 = 0
        Me.Map.Size = New System.Drawing.Size(25, 28)
        Me.Map.TabIndex = 26
        Me.Map.Visible = False
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 115200
        Me.SerialPort1.ReadBufferSize = 1048576
        '
        'ZoomInButton
        '
        Me.ZoomInButton.BackgroundImage = CType(resources.GetObject("ZoomInButton.BackgroundImage"), System.Drawing.Image)
        Me.ZoomInButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ZoomInButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ZoomInButton.FlatAppearance.BorderSize = 0
        Me.ZoomInButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ZoomInButton.Location = New System.Drawing.Point(1, 218)
        Me.ZoomInButton.Name = "ZoomInButton"
        Me.ZoomInButton.Size = New System.Drawing.Size(59, 48)
        Me.ZoomInButton.TabIndex = 27
        Me.ZoomInButton.UseVisualStyleBackColor = False
        '
        'ScanButton
        '
        Me.ScanButton.BackgroundImage = CType(resources.GetObject("ScanButton.BackgroundImage"), System.Drawing.Image)
        Me.ScanButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ScanButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ScanButton.FlatAppearance.BorderSize = 0
        Me.ScanButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ScanButton.Location = New System.Drawing.Point(1, 66)
        Me.ScanButton.Name = "ScanButton"
        Me.ScanButton.Size = New System.Drawing.Size(60, 51)
        Me.ScanButton.TabIndex = 28
        Me.ScanButton.UseVisualStyleBackColor = False
        '
        'CursorButton
        '
        Me.CursorButton.BackgroundImage = CType(resources.GetObject("CursorButton.BackgroundImage"), System.Drawing.Image)
        Me.CursorButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.CursorButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CursorButton.FlatAppearance.BorderSize = 0
        Me.CursorButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CursorButton.Location = New System.Drawing.Point(2, 167)
        Me.CursorButton.Name = "CursorButton"
        Me.CursorButton.Size = New System.Drawing.Size(59, 48)
        Me.CursorButton.TabIndex = 29
        Me.CursorButton.UseVisualStyleBackColor = False
        '
        'ScrollTimer
        '
        Me.ScrollTimer.Interval = 10
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.BackgroundImage = CType(resources.GetObject("ZoomOutButton.BackgroundImage"), System.Drawing.Image)
        Me.ZoomOutButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ZoomOutButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ZoomOutButton.FlatAppearance.BorderSize = 0
        Me.ZoomOutButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ZoomOutButton.Location = New System.Drawing.Point(1, 267)
        Me.ZoomOutButton.Name = "ZoomOutButton"
        Me.ZoomOutButton.Size = New System.Drawing.Size(59, 48)
        Me.ZoomOutButton.TabIndex = 30
        Me.ZoomOutButton.UseVisualStyleBackColor = False
        '
        'LossButton
        '
        Me.LossButton.BackgroundImage = CType(resources.GetObject("LossButton.BackgroundImage"), System.Drawing.Image)
        Me.LossButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.LossButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LossButton.FlatAppearance.BorderSize = 0
        Me.LossButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LossButton.Location = New System.Drawing.Point(1, 118)
        Me.LossButton.Name = "LossButton"
        Me.LossButton.Size = New System.Drawing.Size(61, 49)
        Me.LossButton.TabIndex = 31
        Me.LossButton.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(80, 189)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 18)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "2-Point"
        '
        'Label_ALossLbl
        '
        Me.Label_ALossLbl.AutoSize = True
        Me.Label_ALossLbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_ALossLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_ALossLbl.Location = New System.Drawing.Point(80, 153)
        Me.Label_ALossLbl.Name = "Label_ALossLbl"
        Me.Label_ALossLbl.Size = New System.Drawing.Size(54, 18)
        Me.Label_ALossLbl.TabIndex = 33
        Me.Label_ALossLbl.Text = "A Loss"
        '
        'LabelBLossLbl
        '
        Me.LabelBLossLbl.AutoSize = True
        Me.LabelBLossLbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.LabelBLossLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelBLossLbl.Location = New System.Drawing.Point(80, 170)
        Me.LabelBLossLbl.Name = "LabelBLossLbl"
        Me.LabelBLossLbl.Size = New System.Drawing.Size(55, 18)
        Me.LabelBLossLbl.TabIndex = 34
        Me.LabelBLossLbl.Text = "B Loss"
        '
        'Label_dBPerKmLbl
        '
        Me.Label_dBPerKmLbl.AutoSize = True
        Me.Label_dBPerKmLbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Label_dBPerKmLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_dBPerKmLbl.Location = New System.Drawing.Point(80, 208)
        Me.Label_dBPerKmLbl.Name = "Label_dBPerKmLbl"
        Me.Label_dBPerKmLbl.Size = New System.Drawing.Size(53, 18)
        Me.Label_dBPerKmLbl.TabIndex = 35
        Me.Label_dBPerKmLbl.Text = "dB/Km"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(567, 31)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(221, 31)
        Me.ProgressBar1.TabIndex = 36
        Me.ProgressBar1.Visible = False
        '
        'KmPerDiv
        '
        Me.KmPerDiv.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.KmPerDiv.Location = New System.Drawing.Point(177, 325)
        Me.KmPerDiv.Name = "KmPerDiv"
        Me.KmPerDiv.Size = New System.Drawing.Size(81, 13)
        Me.KmPerDiv.TabIndex = 38
        Me.KmPerDiv.Text = "16Km/Div"
        Me.KmPerDiv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dBPerDiv
        '
        Me.dBPerDiv.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.dBPerDiv.Location = New System.Drawing.Point(180, 312)
        Me.dBPerDiv.Name = "dBPerDiv"
        Me.dBPerDiv.Size = New System.Drawing.Size(78, 13)
        Me.dBPerDiv.TabIndex = 39
        Me.dBPerDiv.Text = "4dB/Div"
        Me.dBPerDiv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VFLTimer
        '
        Me.VFLTimer.Interval = 250
        '
        'SimVersionLabel
        '
        Me.SimVersionLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.SimVersionLabel.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SimVersionLabel.Location = New System.Drawing.Point(76, 311)
        Me.SimVersionLabel.Name = "SimVersionLabel"
        Me.SimVersionLabel.Size = New System.Drawing.Size(124, 14)
        Me.SimVersionLabel.TabIndex = 40
        Me.SimVersionLabel.Text = "SW: 1.0"
        Me.SimVersionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FirmwareVersionLabel
        '
        Me.FirmwareVersionLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.FirmwareVersionLabel.Font = New System.Drawing.Font("Consolas", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirmwareVersionLabel.Location = New System.Drawing.Point(76, 324)
        Me.FirmwareVersionLabel.Name = "FirmwareVersionLabel"
        Me.FirmwareVersionLabel.Size = New System.Drawing.Size(124, 14)
        Me.FirmwareVersionLabel.TabIndex = 41
        Me.FirmwareVersionLabel.Text = "FW: ???"
        Me.FirmwareVersionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LMBModeChangedToolTip
        '
        Me.LMBModeChangedToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.LMBModeChangedToolTip.ToolTipTitle = "Notice:"
        '
        'LTSPanel
        '
        Me.LTSPanel.Controls.Add(Me.Label6)
        Me.LTSPanel.Controls.Add(Me.Label5)
        Me.LTSPanel.Controls.Add(Me.TextBox_LTS_Offset)
        Me.LTSPanel.Controls.Add(Me.Label4)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_CalLowGain)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_CalHighGain)
        Me.LTSPanel.Controls.Add(Me.Label3)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_MOD2000)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_MOD1000)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_MOD270)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_MODCW)
        Me.LTSPanel.Controls.Add(Me.Label_LTS_MOD)
        Me.LTSPanel.Controls.Add(Me.Label2)
        Me.LTSPanel.Controls.Add(Me.LTSMeasurementLabel)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_PM1625)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_Source1625)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_PM1550)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_Source1550)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_PM1490)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_Source1490)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_PM1310)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_Source1310)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_PM1300)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_Source1300)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_PM850)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_Source850)
        Me.LTSPanel.Controls.Add(Me.Label_LTS_Source)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_DisableSource)
        Me.LTSPanel.Controls.Add(Me.Button_LTS_EnableSource)
        Me.LTSPanel.Location = New System.Drawing.Point(733, 420)
        Me.LTSPanel.Name = "LTSPanel"
        Me.LTSPanel.Size = New System.Drawing.Size(33, 28)
        Me.LTSPanel.TabIndex = 52
        Me.LTSPanel.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(567, 216)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(148, 13)
        Me.Label6.TabIndex = 49
        Me.Label6.Text = "(For Current Power Meter WL)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(567, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(142, 13)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "(Remember to Cap Detector)"
        '
        'TextBox_LTS_Offset
        '
        Me.TextBox_LTS_Offset.Location = New System.Drawing.Point(570, 239)
        Me.TextBox_LTS_Offset.Name = "TextBox_LTS_Offset"
        Me.TextBox_LTS_Offset.Size = New System.Drawing.Size(100, 20)
        Me.TextBox_LTS_Offset.TabIndex = 47
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(567, 197)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 46
        Me.Label4.Text = "Apply Power Offset:"
        '
        'Button_LTS_CalLowGain
        '
        Me.Button_LTS_CalLowGain.Location = New System.Drawing.Point(570, 133)
        Me.Button_LTS_CalLowGain.Name = "Button_LTS_CalLowGain"
        Me.Button_LTS_CalLowGain.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_CalLowGain.TabIndex = 45
        Me.Button_LTS_CalLowGain.Text = "Low Gain"
        Me.Button_LTS_CalLowGain.UseVisualStyleBackColor = True
        '
        'Button_LTS_CalHighGain
        '
        Me.Button_LTS_CalHighGain.Location = New System.Drawing.Point(570, 104)
        Me.Button_LTS_CalHighGain.Name = "Button_LTS_CalHighGain"
        Me.Button_LTS_CalHighGain.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_CalHighGain.TabIndex = 44
        Me.Button_LTS_CalHighGain.Text = "High Gain"
        Me.Button_LTS_CalHighGain.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(567, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Set Zero Power:"
        '
        'Button_LTS_MOD2000
        '
        Me.Button_LTS_MOD2000.Location = New System.Drawing.Point(199, 168)
        Me.Button_LTS_MOD2000.Name = "Button_LTS_MOD2000"
        Me.Button_LTS_MOD2000.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_MOD2000.TabIndex = 42
        Me.Button_LTS_MOD2000.Text = "2000"
        Me.Button_LTS_MOD2000.UseVisualStyleBackColor = True
        '
        'Button_LTS_MOD1000
        '
        Me.Button_LTS_MOD1000.Location = New System.Drawing.Point(199, 139)
        Me.Button_LTS_MOD1000.Name = "Button_LTS_MOD1000"
        Me.Button_LTS_MOD1000.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_MOD1000.TabIndex = 42
        Me.Button_LTS_MOD1000.Text = "1000"
        Me.Button_LTS_MOD1000.UseVisualStyleBackColor = True
        '
        'Button_LTS_MOD270
        '
        Me.Button_LTS_MOD270.Location = New System.Drawing.Point(199, 110)
        Me.Button_LTS_MOD270.Name = "Button_LTS_MOD270"
        Me.Button_LTS_MOD270.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_MOD270.TabIndex = 42
        Me.Button_LTS_MOD270.Text = "270"
        Me.Button_LTS_MOD270.UseVisualStyleBackColor = True
        '
        'Button_LTS_MODCW
        '
        Me.Button_LTS_MODCW.Location = New System.Drawing.Point(199, 81)
        Me.Button_LTS_MODCW.Name = "Button_LTS_MODCW"
        Me.Button_LTS_MODCW.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_MODCW.TabIndex = 41
        Me.Button_LTS_MODCW.Text = "CW"
        Me.Button_LTS_MODCW.UseVisualStyleBackColor = True
        '
        'Label_LTS_MOD
        '
        Me.Label_LTS_MOD.AutoSize = True
        Me.Label_LTS_MOD.Location = New System.Drawing.Point(196, 62)
        Me.Label_LTS_MOD.Name = "Label_LTS_MOD"
        Me.Label_LTS_MOD.Size = New System.Drawing.Size(52, 13)
        Me.Label_LTS_MOD.TabIndex = 40
        Me.Label_LTS_MOD.Text = "Mod: CW"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(301, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 13)
        Me.Label2.TabIndex = 39
        Me.Label2.Text = "Power Meter:"
        '
        'LTSMeasurementLabel
        '
        Me.LTSMeasurementLabel.BackColor = System.Drawing.SystemColors.Window
        Me.LTSMeasurementLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LTSMeasurementLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LTSMeasurementLabel.Location = New System.Drawing.Point(304, 82)
        Me.LTSMeasurementLabel.Name = "LTSMeasurementLabel"
        Me.LTSMeasurementLabel.Size = New System.Drawing.Size(75, 52)
        Me.LTSMeasurementLabel.TabIndex = 38
        Me.LTSMeasurementLabel.Text = "1310: 0.00"
        Me.LTSMeasurementLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button_LTS_PM1625
        '
        Me.Button_LTS_PM1625.Location = New System.Drawing.Point(304, 243)
        Me.Button_LTS_PM1625.Name = "Button_LTS_PM1625"
        Me.Button_LTS_PM1625.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_PM1625.TabIndex = 6
        Me.Button_LTS_PM1625.Text = "1625"
        Me.Button_LTS_PM1625.UseVisualStyleBackColor = True
        '
        'Button_LTS_Source1625
        '
        Me.Button_LTS_Source1625.Location = New System.Drawing.Point(94, 242)
        Me.Button_LTS_Source1625.Name = "Button_LTS_Source1625"
        Me.Button_LTS_Source1625.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_Source1625.TabIndex = 6
        Me.Button_LTS_Source1625.Text = "1625"
        Me.Button_LTS_Source1625.UseVisualStyleBackColor = True
        '
        'Button_LTS_PM1550
        '
        Me.Button_LTS_PM1550.Location = New System.Drawing.Point(304, 214)
        Me.Button_LTS_PM1550.Name = "Button_LTS_PM1550"
        Me.Button_LTS_PM1550.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_PM1550.TabIndex = 5
        Me.Button_LTS_PM1550.Text = "1550"
        Me.Button_LTS_PM1550.UseVisualStyleBackColor = True
        '
        'Button_LTS_Source1550
        '
        Me.Button_LTS_Source1550.Location = New System.Drawing.Point(94, 213)
        Me.Button_LTS_Source1550.Name = "Button_LTS_Source1550"
        Me.Button_LTS_Source1550.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_Source1550.TabIndex = 5
        Me.Button_LTS_Source1550.Text = "1550"
        Me.Button_LTS_Source1550.UseVisualStyleBackColor = True
        '
        'Button_LTS_PM1490
        '
        Me.Button_LTS_PM1490.Location = New System.Drawing.Point(304, 185)
        Me.Button_LTS_PM1490.Name = "Button_LTS_PM1490"
        Me.Button_LTS_PM1490.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_PM1490.TabIndex = 4
        Me.Button_LTS_PM1490.Text = "1490"
        Me.Button_LTS_PM1490.UseVisualStyleBackColor = True
        '
        'Button_LTS_Source1490
        '
        Me.Button_LTS_Source1490.Location = New System.Drawing.Point(94, 184)
        Me.Button_LTS_Source1490.Name = "Button_LTS_Source1490"
        Me.Button_LTS_Source1490.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_Source1490.TabIndex = 4
        Me.Button_LTS_Source1490.Text = "1490"
        Me.Button_LTS_Source1490.UseVisualStyleBackColor = True
        '
        'Button_LTS_PM1310
        '
        Me.Button_LTS_PM1310.Location = New System.Drawing.Point(304, 156)
        Me.Button_LTS_PM1310.Name = "Button_LTS_PM1310"
        Me.Button_LTS_PM1310.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_PM1310.TabIndex = 3
        Me.Button_LTS_PM1310.Text = "1310"
        Me.Button_LTS_PM1310.UseVisualStyleBackColor = True
        '
        'Button_LTS_Source1310
        '
        Me.Button_LTS_Source1310.Location = New System.Drawing.Point(94, 155)
        Me.Button_LTS_Source1310.Name = "Button_LTS_Source1310"
        Me.Button_LTS_Source1310.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_Source1310.TabIndex = 3
        Me.Button_LTS_Source1310.Text = "1310"
        Me.Button_LTS_Source1310.UseVisualStyleBackColor = True
        '
        'Button_LTS_PM1300
        '
        Me.Button_LTS_PM1300.Location = New System.Drawing.Point(304, 319)
        Me.Button_LTS_PM1300.Name = "Button_LTS_PM1300"
        Me.Button_LTS_PM1300.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_PM1300.TabIndex = 2
        Me.Button_LTS_PM1300.Text = "1300"
        Me.Button_LTS_PM1300.UseVisualStyleBackColor = True
        '
        'Button_LTS_Source1300
        '
        Me.Button_LTS_Source1300.Location = New System.Drawing.Point(94, 318)
        Me.Button_LTS_Source1300.Name = "Button_LTS_Source1300"
        Me.Button_LTS_Source1300.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_Source1300.TabIndex = 2
        Me.Button_LTS_Source1300.Text = "1300"
        Me.Button_LTS_Source1300.UseVisualStyleBackColor = True
        '
        'Button_LTS_PM850
        '
        Me.Button_LTS_PM850.Location = New System.Drawing.Point(304, 290)
        Me.Button_LTS_PM850.Name = "Button_LTS_PM850"
        Me.Button_LTS_PM850.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_PM850.TabIndex = 2
        Me.Button_LTS_PM850.Text = "850"
        Me.Button_LTS_PM850.UseVisualStyleBackColor = True
        '
        'Button_LTS_Source850
        '
        Me.Button_LTS_Source850.Location = New System.Drawing.Point(94, 289)
        Me.Button_LTS_Source850.Name = "Button_LTS_Source850"
        Me.Button_LTS_Source850.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_Source850.TabIndex = 2
        Me.Button_LTS_Source850.Text = "850"
        Me.Button_LTS_Source850.UseVisualStyleBackColor = True
        '
        'Label_LTS_Source
        '
        Me.Label_LTS_Source.Location = New System.Drawing.Point(91, 62)
        Me.Label_LTS_Source.Name = "Label_LTS_Source"
        Me.Label_LTS_Source.Size = New System.Drawing.Size(75, 13)
        Me.Label_LTS_Source.TabIndex = 1
        Me.Label_LTS_Source.Text = "Source: OFF"
        '
        'Button_LTS_DisableSource
        '
        Me.Button_LTS_DisableSource.Location = New System.Drawing.Point(94, 110)
        Me.Button_LTS_DisableSource.Name = "Button_LTS_DisableSource"
        Me.Button_LTS_DisableSource.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_DisableSource.TabIndex = 0
        Me.Button_LTS_DisableSource.Text = "Disable"
        Me.Button_LTS_DisableSource.UseVisualStyleBackColor = True
        '
        'Button_LTS_EnableSource
        '
        Me.Button_LTS_EnableSource.Location = New System.Drawing.Point(94, 81)
        Me.Button_LTS_EnableSource.Name = "Button_LTS_EnableSource"
        Me.Button_LTS_EnableSource.Size = New System.Drawing.Size(75, 23)
        Me.Button_LTS_EnableSource.TabIndex = 0
        Me.Button_LTS_EnableSource.Text = "Enable"
        Me.Button_LTS_EnableSource.UseVisualStyleBackColor = True
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = New System.Drawing.Size(800, 466)
        Me.Controls.Add(Me.LTSPanel)
        Me.Controls.Add(Me.FirmwareVersionLabel)
        Me.Controls.Add(Me.SimVersionLabel)
        Me.Controls.Add(Me.dBPerDiv)
        Me.Controls.Add(Me.KmPerDiv)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.LabelBLossLbl)
        Me.Controls.Add(Me.Label_ALossLbl)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LossButton)
        Me.Controls.Add(Me.ZoomOutButton)
        Me.Controls.Add(Me.CursorButton)
        Me.Controls.Add(Me.ScanButton)
        Me.Controls.Add(Me.ZoomInButton)
        Me.Controls.Add(Me.Map)
        Me.Controls.Add(Me.Label_BLoss)
        Me.Controls.Add(Me.Label_ALoss)
        Me.Controls.Add(Me.Label_CursorAToB)
        Me.Controls.Add(Me.Label_CursorBPosition)
        Me.Controls.Add(Me.Label_CursorAPosition)
        Me.Controls.Add(Me.Average_Label)
        Me.Controls.Add(Me.Pulse_Label)
        Me.Controls.Add(Me.Resolution_Label)
        Me.Controls.Add(Me.IOR_Label)
        Me.Controls.Add(Me.Wavelength_Label)
        Me.Controls.Add(Me.DateTimeLabel)
        Me.Controls.Add(Me.EventTable)
        Me.Controls.Add(Me.Graph)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Range_Label)
        Me.Controls.Add(Me.Label_dBPerKmLbl)
        Me.Controls.Add(Me.Label_2Point)
        Me.Controls.Add(Me.Label_dBPerKm)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(806, 494)
        Me.Name = "Main"
        Me.ShowIcon = False
        Me.Text = "OTDR Simulator"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.EventTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LTSPanel.ResumeLayout(False)
        Me.LTSPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
