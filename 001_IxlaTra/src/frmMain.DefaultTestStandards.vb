' Sets up the main form when it loads and builds the built-in test standards. The load handler
' creates the OTDR wrapper before anything that reaches through it (OTDR.Graph, OTDR.EventTable).
' It then sets the connection status, menus and graphs, makes sure the download folder exists,
' fills the file list, trims the tab pages and starts a timer last. WndProc lets the base form
' handle each window message and then passes the same message to DialogExtender.
' InitializeDefaultTestStandards fills the shared STANDARD_ fields with named limit sets, and each
' set calls SetAndEnable only on the limits it lists.
Imports System.ComponentModel
Imports System.IO
Imports IxlaTra.Class_OpticalSpectrumAnalyzer
Imports IxlaTra.Class_OTDR
Imports Ionic.Zip

Partial Public Class frmMain
    Inherits Form

#Region "Visual"
    Public Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Branding of the program
        Text = BrandedTitle
        ' Form.Icon needs an Icon, so the branded bitmap is turned into a native icon handle and
        ' wrapped as an Icon.
        Icon = Icon.FromHandle(BrandedIcon.GetHicon())

        'Initialize OTDR object
        OTDR = New Class_OTDR(OTDR_Graph, OTDR_Map, OTDR_Preview)

        'Debugging Variable
        DebugPasswordCounter = 0

        'Save Settings
        My.Application.SaveMySettingsOnExit = True
        ' Turns off the runtime check that throws when a control is used from a thread other than
        ' the one that created it.
        CheckForIllegalCrossThreadCalls = False


        'Configure the connection Status in the menu  
        TSB_ConnectionStatus.Text = My.Resources.str_Disconnected
        ' The button text and its tooltip both start as the disconnected resource string.
        TSB_ConnectionStatus.ToolTipText = My.Resources.str_Disconnected

        'Check connection with the OTDR
        ScopeConnectionCheckTimer.Enabled = True

        'Fill out the test standard and length dropdown menus and the options menu
        InitializeMenus()

        'Refresh the graph
        OTDR.Graph.Refresh_Cursors()
        InitializeOSAGraph()

        'Sets up default user settings
        If My.Settings.FirstRun Then
            ' On first run the download folder defaults to a fixed subfolder under My Documents,
            ' and the folder is created if it is not there.
            My.Settings.FileDirectory = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Downloads")
            If Not Directory.Exists(My.Settings.FileDirectory) Then Directory.CreateDirectory(My.Settings.FileDirectory)
            My.Settings.FirstRun = False
        End If

        ' A saved folder that was deleted or is missing gets reset to the same default, so
        ' FileList_Refresh below always has a folder that exists.
        If Not Directory.Exists(My.Settings.FileDirectory) Then
            My.Settings.FileDirectory = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Downloads")
            If Not Directory.Exists(My.Settings.FileDirectory) Then Directory.CreateDirectory(My.Settings.FileDirectory)
        End If

        'Configure file list
        FileList_Refresh()

        OTDR.EventTable.Refresh()

        ' Double buffering paints into an off-screen buffer first, which cuts flicker when the
        ' form redraws.
        SetStyle(ControlStyles.OptimizedDoubleBuffer, True)

        ' The page is removed by index, so this depends on the designer's page order. Removing
        ' index 2 or index 0 shifts the pages after it, and running these lines a second time
        ' would remove different pages.
        Tab_Control.TabPages.RemoveAt(2)
        TabControl1.TabPages.RemoveAt(0)

        CursorLabels_Update()

        Refresh()

        ' The timer starts only after all of the setup above has finished.
        MainLoadTimer.Start()
    End Sub

    ''' <summary>
    ''' The base handler runs first, so DialogExtender sees each message after the form has
    ''' processed it.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        Call DialogExtender.WndProc(m)
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Each call creates new objects and assigns them to the fields. Anything that still holds an
    ''' earlier instance keeps the old limits.
    ''' </summary>
    Public Sub InitializeDefaultTestStandards()
        STANDARD_ANSI_TIA_568_3_E_2022 = New TestStandardClass
        With STANDARD_ANSI_TIA_568_3_E_2022
            .Name = "ANSI/TIA 568.3-E: 2022"
            ' The general cabling standards set limits for each connector and splice, plus an
            ' attenuation limit at each of the four wavelengths.
            .maxConnectorLoss.SetAndEnable(0.75)
            .maxSpliceLoss.SetAndEnable(0.3)
            .maxAttenuationAt850.SetAndEnable(3.0)
            .maxAttenuationAt1300.SetAndEnable(1.5)
            .maxAttenuationAt1310.SetAndEnable(0.4)
            .maxAttenuationAt1550.SetAndEnable(0.4)
        End With

        STANDARD_ISO_IEC_14763_3_2014 = New TestStandardClass
        With STANDARD_ISO_IEC_14763_3_2014
            ' The ISO/IEC 14763-3 set differs from the TIA set only at 850 (3.5 against 3.0) and
            ' at 1310 and 1550 (1.0 against 0.4).
            .Name = "ISO/IEC 14763-3: 2014"
            .maxConnectorLoss.SetAndEnable(0.75)
            .maxSpliceLoss.SetAndEnable(0.3)
            .maxAttenuationAt850.SetAndEnable(3.5)
            .maxAttenuationAt1300.SetAndEnable(1.5)
            .maxAttenuationAt1310.SetAndEnable(1.0)
            .maxAttenuationAt1550.SetAndEnable(1.0)
        End With

        STANDARD_ISO_IEC_11801_2017 = New TestStandardClass
        With STANDARD_ISO_IEC_11801_2017
            ' The ISO/IEC 11801 and EN 50173 sets use exactly the same numbers as the ISO/IEC
            ' 14763-3 set, and only the Name tells them apart.
            .Name = "ISO/IEC 11801-2017"
            .maxConnectorLoss.SetAndEnable(0.75)
            .maxSpliceLoss.SetAndEnable(0.3)
            .maxAttenuationAt850.SetAndEnable(3.5)
            .maxAttenuationAt1300.SetAndEnable(1.5)
            .maxAttenuationAt1310.SetAndEnable(1.0)
            .maxAttenuationAt1550.SetAndEnable(1.0)
        End With

        STANDARD_EN_50173_2018 = New TestStandardClass
        With STANDARD_EN_50173_2018
            .Name = "EN 50173: 2018"
            .maxConnectorLoss.SetAndEnable(0.75)
            .maxSpliceLoss.SetAndEnable(0.3)
            .maxAttenuationAt850.SetAndEnable(3.5)
            .maxAttenuationAt1300.SetAndEnable(1.5)
            .maxAttenuationAt1310.SetAndEnable(1.0)
            .maxAttenuationAt1550.SetAndEnable(1.0)
        End With

        STANDARD_1G_SX_OM1 = New TestStandardClass
        With STANDARD_1G_SX_OM1
            .Name = "1G-SX OM1"
            ' The application sets fill in only maxLength and one link-loss limit at a single
            ' wavelength. Connector, splice and attenuation limits are not set here.
            .maxLength.SetAndEnable(0.275)
            .maxLinkLossAt850.SetAndEnable(2.6)
        End With

        STANDARD_1G_SX_OM2 = New TestStandardClass
        With STANDARD_1G_SX_OM2
            .Name = "1G-SX OM2"
            .maxLength.SetAndEnable(0.55)
            .maxLinkLossAt850.SetAndEnable(3.6)
        End With

        STANDARD_1G_LX_OMX = New TestStandardClass
        With STANDARD_1G_LX_OMX
            .Name = "1G-LX OMx"
            .maxLength.SetAndEnable(0.55)
            ' The 1G-LX multimode set checks loss at 1300 instead of 850, like the 10G-LX4 OMx set
            ' below.
            .maxLinkLossAt1300.SetAndEnable(2.3)
        End With

        STANDARD_10G_S_OM3 = New TestStandardClass
        With STANDARD_10G_S_OM3
            .Name = "10G-S OM3"
            .maxLength.SetAndEnable(0.3)
            .maxLinkLossAt850.SetAndEnable(2.6)
        End With

        STANDARD_10G_S_OM4 = New TestStandardClass
        With STANDARD_10G_S_OM4
            .Name = "10G-S OM4"
            .maxLength.SetAndEnable(0.4)
            .maxLinkLossAt850.SetAndEnable(2.9)
        End With

        STANDARD_10G_LX4_OMX = New TestStandardClass
        With STANDARD_10G_LX4_OMX
            .Name = "10G-LX4 OMx"
            .maxLength.SetAndEnable(0.3)
            .maxLinkLossAt1300.SetAndEnable(2.0)
        End With

        STANDARD_40G_SR4_OM3 = New TestStandardClass
        With STANDARD_40G_SR4_OM3
            .Name = "40G-SR4 OM3"
            ' The 40G-SR4 OM3, 100G-SR4 OM4 and 100G-SR10 OM3 sets all use 0.1 and 1.9, so their
            ' results can only be told apart by Name.
            .maxLength.SetAndEnable(0.1)
            .maxLinkLossAt850.SetAndEnable(1.9)
        End With

        STANDARD_40G_SR4_OM4 = New TestStandardClass
        With STANDARD_40G_SR4_OM4
            .Name = "40G-SR4 OM4"
            .maxLength.SetAndEnable(0.15)
            .maxLinkLossAt850.SetAndEnable(1.5)
        End With

        STANDARD_100G_SR4_OM3 = New TestStandardClass
        With STANDARD_100G_SR4_OM3
            .Name = "100G-SR4 OM3"
            .maxLength.SetAndEnable(0.07)
            .maxLinkLossAt850.SetAndEnable(1.9)
        End With

        STANDARD_100G_SR4_OM4 = New TestStandardClass
        With STANDARD_100G_SR4_OM4
            .Name = "100G-SR4 OM4"
            .maxLength.SetAndEnable(0.1)
            .maxLinkLossAt850.SetAndEnable(1.9)
        End With

        STANDARD_100G_SR10_OM3 = New TestStandardClass
        With STANDARD_100G_SR10_OM3
            .Name = "100G-SR10 OM3"
            .maxLength.SetAndEnable(0.1)
            .maxLinkLossAt850.SetAndEnable(1.9)
        End With

        STANDARD_100G_SR10_OM4 = New TestStandardClass
        With STANDARD_100G_SR10_OM4
            .Name = "100G-SR10 OM4"
            .maxLength.SetAndEnable(0.15)
            .maxLinkLossAt850.SetAndEnable(1.5)
        End With

        STANDARD_1G_LX_SM = New TestStandardClass
        With STANDARD_1G_LX_SM
            .Name = "1G-LX SM"
            ' The single-mode sets check link loss at 1310, except 10G-E SM, which checks at 1550
            ' and allows the largest values here (40.0 and 11.0).
            .maxLength.SetAndEnable(5.0)
            .maxLinkLossAt1310.SetAndEnable(4.5)
        End With

        STANDARD_10G_LX4_SM = New TestStandardClass
        With STANDARD_10G_LX4_SM
            .Name = "10G-LX4 SM"
            .maxLength.SetAndEnable(10.0)
            .maxLinkLossAt1310.SetAndEnable(6.3)
        End With

        STANDARD_10G_E_SM = New TestStandardClass
        With STANDARD_10G_E_SM
            .Name = "10G-E SM"
            .maxLength.SetAndEnable(40.0)
            .maxLinkLossAt1550.SetAndEnable(11.0)
        End With

        STANDARD_10G_L_SM = New TestStandardClass
        With STANDARD_10G_L_SM
            .Name = "10G-L SM"
            .maxLength.SetAndEnable(10.0)
            .maxLinkLossAt1310.SetAndEnable(6.2)
        End With

        STANDARD_40G_LR4_SM = New TestStandardClass
        With STANDARD_40G_LR4_SM
            .Name = "40G-LR4 SM"
            .maxLength.SetAndEnable(10.0)
            .maxLinkLossAt1310.SetAndEnable(6.7)
        End With

        STANDARD_100G_LR4_SM = New TestStandardClass
        With STANDARD_100G_LR4_SM
            .Name = "100G-LR4 SM"
            .maxLength.SetAndEnable(10.0)
            .maxLinkLossAt1310.SetAndEnable(6.3)
        End With
    End Sub
#End Region

End Class
