' Declares the main window's controls, shared state and Windows API hooks as fields of the partial
' frmMain form. Controls are WithEvents fields, so any Handles clause on them is wired up whenever
' the field is assigned. Grids, list views, labels and text boxes cover the file list, event
' table, project details, LTS header fields and scope images, and a ZedGraph control does the
' plotting. Two WinForms timers and two Thread fields give separate UI-thread and background paths
' of control. Any work on those threads that touches controls must be marshalled back to the UI
' thread. The constants at the end hold the model display names.
Imports IxlaTra.FileDialogExtender
Imports MyToolbox.DeviceIntermediateMyToolbox
Imports System.IO
Imports System.IO.Ports
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports ZedGraph
Imports Ionic.Zip
Imports System.Environment

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private FileList_FileData As Byte()
    ''' <summary>
    ''' Container for non-control components such as the timers and tool tips, following the pattern
    ''' the designer attribute marks this class as using.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents, assigning a new object to a field detaches handlers from the
    ''' old object and attaches them to the new one. Setting a field to Nothing silently stops its
    ''' events.
    ''' </summary>
    Public WithEvents MainMenu As MenuStrip
    Public WithEvents MainToolStrip As ToolStrip
    Public WithEvents FolderBrowserDialog As FolderBrowserDialog
    ''' <summary>
    ''' Fully qualified because System.Threading is also imported and has its own Timer; this type
    ''' raises Tick on the UI thread, so its handler may touch controls directly.
    ''' </summary>
    Public WithEvents MainLoadTimer As System.Windows.Forms.Timer
    Public WithEvents FileListContextMenu As ContextMenuStrip
    Public WithEvents ConnectionManagerTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' Unless its SynchronizingObject is set, a FileSystemWatcher raises its events on thread-pool
    ''' threads, so handlers that update the file list must marshal to the UI thread.
    ''' </summary>
    Private WithEvents FileSystemWatcher As FileSystemWatcher
    Public WithEvents StatsCollapseButton As PictureBox
    Public WithEvents ToolTip_Connection As ToolTip
    Public WithEvents ScreenshotPictureBox As PictureBox
    Public WithEvents Stats As DataGridView
    Public WithEvents Table As DataGridView
    Public WithEvents OSA_Graph As ZedGraphControl
    Public WithEvents DataGridView1 As DataGridView
    Public WithEvents ImageListRed As ImageList
    Public WithEvents ListView_FileList As ListView
    Public WithEvents FileList_ContextMenuStrip As ContextMenuStrip
    Public WithEvents FileList_ContextMenuStrip_Refresh As ToolStripMenuItem
    Public WithEvents FileList_ContextMenuStrip_LocateOnDisk As ToolStripMenuItem
    Public WithEvents TextBox_FileListDirectory As TextBox
    Public WithEvents ContextMenuStrip_FileListDirectoryTextBox As ContextMenuStrip
    Public WithEvents SelectDirectoryToolStripMenuItem As ToolStripMenuItem
    Public WithEvents OpenDirectoryInExplorerToolStripMenuItem As ToolStripMenuItem
    Public WithEvents ToolStripSeparator5 As ToolStripSeparator
    Public WithEvents SelectColumnsToolStripMenuItem As ToolStripMenuItem
    Public WithEvents LinkList As ListView
    Public WithEvents ListView_EventList As ListView
    Public WithEvents ColumnHeader_EventID As ColumnHeader
    Public WithEvents ColumnHeader_Distance As ColumnHeader
    Public WithEvents ColumnHeader_EventLoss As ColumnHeader
    Public WithEvents ColumnHeader_dBPerDist As ColumnHeader
    Public WithEvents ColumnHeader_Type As ColumnHeader
    Public WithEvents ColumnHeader_PassFaill As ColumnHeader
    Public WithEvents ColumnHeader_Reflectance As ColumnHeader
    Public WithEvents ListView_ProjectList As ListView
    ''' <summary>
    ''' The full System.Windows.Forms name keeps Label bound to the WinForms type whatever other
    ''' imported namespaces also define that name.
    ''' </summary>
    Public WithEvents Label_ProjectWavelength As System.Windows.Forms.Label
    Public WithEvents Label_ProjectRange As System.Windows.Forms.Label
    Public WithEvents Label_ProjectPulsewidth As System.Windows.Forms.Label
    Public WithEvents Label_ProjectAverages As System.Windows.Forms.Label
    Public WithEvents Label_ProjectThresholds As System.Windows.Forms.Label
    Public WithEvents Label_ProjectSystemOLRThresh As System.Windows.Forms.Label
    Public WithEvents Label_ProjectLinkLossThresh As System.Windows.Forms.Label
    Public WithEvents Label_ProjectEventLossThresh As System.Windows.Forms.Label
    Public WithEvents Label_ProjectEventLossReflectivity As System.Windows.Forms.Label
    Public WithEvents Label_ProjectFrom As System.Windows.Forms.Label
    Public WithEvents Label_ProjectDate As System.Windows.Forms.Label
    Public WithEvents Label_ProjectOperator As System.Windows.Forms.Label
    Public WithEvents Label_ProjectCustomer As System.Windows.Forms.Label
    Public WithEvents Label_ProjectTo As System.Windows.Forms.Label
    Public WithEvents Button_LTS_Measurement_Link As Button
    Public WithEvents Label_CursorB As System.Windows.Forms.Label
    Public WithEvents Label_CursorA As System.Windows.Forms.Label
    Public WithEvents SetReceive_ToolStripMenuItem As ToolStripMenuItem
    Public WithEvents Button_ZoomScrollbarControl As Button
    Public WithEvents LTS_DataGridView As DataGridView
    Public WithEvents TextBox_LTS_Company As TextBox
    Public WithEvents TextBox_LTS_Operator As TextBox
    Public WithEvents TextBox_LTS_Date As TextBox
    Public WithEvents Button_LTS_ApplyHeaderToFile As Button
    Public WithEvents Button_LTS_ApplyHeaderToAllFiles As Button
    Public WithEvents TextBox_LTS_FiberID As TextBox
    Public WithEvents TextBox_LTS_CableID As TextBox
    Public WithEvents TextBox_LTS_Notes As TextBox
    Public WithEvents TextBox_LTS_LocationFrom As TextBox
    Public WithEvents TextBox_LTS_LocationTo As TextBox
    Public WithEvents TextBox_LTS_FiberType As TextBox
    Public WithEvents TextBox_LTS_CableType As TextBox
    Public WithEvents OpenFileDialog_LTS As OpenFileDialog
    Public WithEvents Column_Wavelength As DataGridViewTextBoxColumn
    Public WithEvents Column_Absolute As DataGridViewTextBoxColumn
    Public WithEvents Column_Relative As DataGridViewTextBoxColumn
    Public WithEvents Column_Reference As DataGridViewTextBoxColumn
    Public WithEvents ColumnHeader_CumulativeLoss As ColumnHeader
    Public WithEvents Button_EventSetReceive As Button
    Public WithEvents Button_EventSetLaunch As Button
    Public WithEvents Label_ScopeImage1Filename As System.Windows.Forms.Label

    ''' <summary>
    ''' Code running on this thread must not touch the WithEvents controls directly; it needs Invoke
    ''' or BeginInvoke on the form.
    ''' </summary>
    Public ConnectionManagerThread As Thread

    'Add new Standards here
    'If a new standard sets new rules for documentation (a new parameter) these must be added in a new function, and called in the Standard Comments function.

    Public PortNamesListSave() As String

    Public SafeBaseStream As IO.Stream

    'ONLY FOR TESTING THIS IS A DEBUG BACKDOOR PASSWORD ONLY
    Public DebugPasswordCounter As Integer

    Public SpliceSlopeAdjust As Single
    Public ScopeImageFromBitmap As Drawing.Bitmap
    Public OTDR As Class_OTDR 'The class that contains the OTDR data and associated classes
    Public oStringFormat As StringFormat
    ''' <summary>
    ''' Short holds at most 32767, so a width, row position or page number past that overflows and
    ''' throws under checked arithmetic. These are form fields, so they keep their values between
    ''' calls and must be reset before reuse.
    ''' </summary>
    Public nTotalWidth As Short
    Public nRowPos As Short
    Public NewPage As Boolean
    Public nPageNo As Short

    ''' <summary>
    ''' Windows virtual-key code for the Print Screen key; sending it through keybd_event simulates
    ''' that key, which makes Windows place a screen image on the clipboard.
    ''' </summary>
    Private Const VK_SNAPSHOT As Integer = &H2C
    ''' <summary>
    ''' Blocks the calling thread for the given milliseconds; called on the UI thread it freezes the
    ''' form and stops timer ticks for that time.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)
    ''' <summary>
    ''' With dwFlags 0 this sends a key-down; the key stays logically pressed until a second call
    ''' with the key-up flag releases it, so calls must come in pairs.
    ''' </summary>
    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

    ''' <summary>
    ''' Like ConnectionManagerThread, this one must not touch controls directly.
    ''' </summary>
    Public RunScriptThread As Thread
    Public LastScriptPath As String
    Public LTSDumpFileName As String

    Public LTS_LoadedFile As LTS

    ''' <summary>
    ''' Declared without bounds, so the array is Nothing until it is created or ReDim'd, and
    ''' indexing it before then throws.
    ''' </summary>
    Public ScopeImages() As PictureBox

    '===REBRANDING========WARNING========REBRANDING========WARNING========REBRANDING========WARNING========REBRANDING========WARNING========REBRANDING
    '===================================================================================================================================================
    '===================================================================================================================================================

    Private Const BrandedTitle As String = "Northwind PriteNor v2"

    '===================================================================================================================================================
    '===================================================================================================================================================
    '===REBRANDING========WARNING========REBRANDING========WARNING========REBRANDING========WARNING========REBRANDING========WARNING========REBRANDING

    Private Const ModelName_0 As String = "Contoso FTE-7500 (OTDR)"
    ''' <summary>
    ''' Private Const strings are substituted at each use, so editing one here changes every place
    ''' in this class that shows that model name. The suffixes are not contiguous, so no number can
    ''' be inferred from its neighbours.
    ''' </summary>
    Private Const ModelName_0a As String = "Contoso FTE-7500-A (OTDR)"
    Private Const ModelName_1 As String = "Contoso FTE-7000 (OTDR)"
    Private Const ModelName_2 As String = "Contoso FTE-6000 (TLS)"
    Private Const ModelName_3 As String = "Contoso FTE-8000 (OSA)"
    Private Const ModelName_4 As String = "Video Scope"
    Private Const ModelName_10 As String = "Contoso FTE-8000-CWDM (OSA)"
    Private Const ModelName_11 As String = "Contoso FTE-1700 (OTDR)"
    Private Const ModelName_12 As String = "Contoso FTE-7000-A (OTDR)"
    Private Const ModelName_13 As String = "Contoso FTE-8100 (OSA)"
    Private Const ModelName_14 As String = "FiberMASTER (OTDR)"
    Private Const ModelName_20 As String = "Contoso FTE-5100-A (Scope)"
    Private Const ModelName_25 As String = "Contoso FTE-5000-A (LTS)"

End Class
