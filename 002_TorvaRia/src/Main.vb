' Declares the fields of the Windows Forms window Main: ZedGraph controls named Graph and Map, the
' EventTable grid and its seven columns, status and cursor labels, buttons, timers, a serial port,
' file dialogs and a large set of tool-strip menu items. After these come public values such as
' PacketLength, COMThread, CRC and the offset and interlace numbers. Every control field is
' declared WithEvents, so a Handles clause in Main follows whatever instance the field holds. With
' Option Strict On, narrowing conversions must be written out, as CInt is in Sleep.
Option Explicit On
Option Strict On
Imports System.IO.Ports
Imports System.Threading.Thread
Imports System.Drawing.Drawing2D
Imports ZedGraph
Imports System.Runtime.InteropServices


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Private, so only Main's own code can read or set this flag, and like any Boolean field it
    ''' starts as False.
    ''' </summary>
    Private COMThreadClose2 As Boolean

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes these controls reachable from anywhere in the assembly. WithEvents means that
    ''' assigning a new instance to a field detaches the Handles-clause handlers from the old object
    ''' and attaches them to the new one. Assigning Nothing silences those handlers.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    ''' <summary>
    ''' Graph and Map are both ZedGraphControl instances from the imported ZedGraph library, so each
    ''' keeps its own panes, curves and axes.
    ''' </summary>
    Friend WithEvents Graph As ZedGraph.ZedGraphControl
    Friend WithEvents EventTable As System.Windows.Forms.DataGridView
    Friend WithEvents DateTimeLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' A System.Windows.Forms.Timer raises Tick on the UI thread through the message loop. A Tick
    ''' handler can therefore update labels such as DateTimeLabel directly, without Invoke.
    ''' </summary>
    Friend WithEvents ClockUpdateTimer As System.Windows.Forms.Timer
    Friend WithEvents Wavelength_Label As System.Windows.Forms.Label
    Friend WithEvents IOR_Label As System.Windows.Forms.Label
    Friend WithEvents Range_Label As System.Windows.Forms.Label
    Friend WithEvents Resolution_Label As System.Windows.Forms.Label
    Friend WithEvents Pulse_Label As System.Windows.Forms.Label
    Friend WithEvents Average_Label As System.Windows.Forms.Label
    Friend WithEvents Label_CursorAPosition As System.Windows.Forms.Label
    Friend WithEvents Label_CursorBPosition As System.Windows.Forms.Label
    Friend WithEvents Label_CursorAToB As System.Windows.Forms.Label
    Friend WithEvents Label_ALoss As System.Windows.Forms.Label
    Friend WithEvents Label_dBPerKm As System.Windows.Forms.Label
    Friend WithEvents Label_BLoss As System.Windows.Forms.Label
    Friend WithEvents Label_2Point As System.Windows.Forms.Label
    Friend WithEvents Map As ZedGraph.ZedGraphControl
    ''' <summary>
    ''' SerialPort raises DataReceived on a thread-pool thread, not the UI thread. Any handler for
    ''' it must marshal through Invoke or BeginInvoke before touching the labels, graphs or grid
    ''' declared here.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents ZoomInButton As System.Windows.Forms.Button
    Friend WithEvents ScanButton As System.Windows.Forms.Button
    Friend WithEvents CursorButton As System.Windows.Forms.Button
    Friend WithEvents ScrollTimer As System.Windows.Forms.Timer
    Friend WithEvents ZoomOutButton As System.Windows.Forms.Button
    Friend WithEvents LossButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label_ALossLbl As System.Windows.Forms.Label
    Friend WithEvents LabelBLossLbl As System.Windows.Forms.Label
    Friend WithEvents Label_dBPerKmLbl As System.Windows.Forms.Label
    Friend WithEvents SetPulseWidthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns5ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns10ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns30ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns100ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns300ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns1000ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns3000ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns10000ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ns20000ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetRangeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KmToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KmToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KmToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KmToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KmToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetResolutionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HighToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetWavelengthToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WL850 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WL1300 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WL1310 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WL1490 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetAverageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RealTimeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Short10RTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Long1000RTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WL1550 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WL1625 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetLossModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OffToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AverageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LSAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FirmwareUpgradeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalibrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents SaveStateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LTSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableLaserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisableLaserToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SourceWavelengthToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As ToolStripMenuItem
    Friend WithEvents PowerMeterWavelengthToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As ToolStripMenuItem
    Friend WithEvents ModulationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CWToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HzToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HzToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents HzToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents SetLTSModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetOTDRModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents AutocalThisRangeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents KmPerDiv As System.Windows.Forms.Label
    Friend WithEvents dBPerDiv As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem22 As ToolStripMenuItem
    Friend WithEvents EnterIORForCurrentRangeToolStripMenuItem As ToolStripMenuItem
    ''' <summary>
    ''' A ToolStripTextBox holds free text, so its value must be parsed before use. The same applies
    ''' to PMOffsetTextBox and the three LSAP offset boxes.
    ''' </summary>
    Friend WithEvents IORTextBox As ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents CalibrateZeroPowerOffsetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HighGainToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LowGainToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CalibratePowerOffsetsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PMOffsetTextBox As ToolStripTextBox
    Friend WithEvents EnterOffsetForCurrentPMWLToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents VFLToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnableToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DisableToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PulseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    ''' <summary>
    ''' The type here is written as a bare Timer, unlike the fully qualified ClockUpdateTimer and
    ''' ScrollTimer. Which Timer class it binds to therefore depends on the imports in effect for
    ''' the project.
    ''' </summary>
    Friend WithEvents VFLTimer As Timer
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents OffsetPoint0ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnterOffsetToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LSAP0OffsetTextBox As ToolStripTextBox
    Friend WithEvents OffsetPoint1ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnterOffsetToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents LSAP1OffsetTextBox As ToolStripTextBox
    Friend WithEvents OffsetPoint2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnterOffsetToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents LSAP2OffsetTextBox As ToolStripTextBox
    Friend WithEvents AutoRangeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SimVersionLabel As System.Windows.Forms.Label
    Friend WithEvents FirmwareVersionLabel As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem23 As ToolStripMenuItem
    Friend WithEvents SPIDebugToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SPIDebugDisableToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetContinuousRunModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SetSingleBurstModeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents SPISpeedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MhzToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HzToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents PreSelectDelayToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents KmToolStripMenuItem128 As ToolStripMenuItem
    Friend WithEvents MToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MinutesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MinutesToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents MinutesToolStripMenuItem2 As ToolStripMenuItem
    ''' <summary>
    ''' These seven columns belong to a DataGridView. EventSymbol is an image column, so its cells
    ''' expect Image values, while the other six are text-box columns.
    ''' </summary>
    Friend WithEvents EventNumber As DataGridViewTextBoxColumn
    Friend WithEvents EventSymbol As DataGridViewImageColumn
    Friend WithEvents EventLocation As DataGridViewTextBoxColumn
    Friend WithEvents EventLoss As DataGridViewTextBoxColumn
    Friend WithEvents EventReflection As DataGridViewTextBoxColumn
    Friend WithEvents EventAttenuation As DataGridViewTextBoxColumn
    Friend WithEvents EventTotalLoss As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Public, so any code holding a reference to the form can read or replace this value.
    ''' </summary>
    Public PacketLength As PacketLengthStruct

    ''' <summary>
    ''' A Thread object can be started only once, so running the COM work again needs a new Thread
    ''' assigned here. If the thread is not marked IsBackground, it keeps the process alive after
    ''' the form closes until it returns.
    ''' </summary>
    Public COMThread As Threading.Thread

    ''' <summary>
    ''' As a Byte, CRC holds 0 to 255. VB checks integer overflow by default, so 200 + 100 stored
    ''' here raises OverflowException. A Xor combination stays in range: 200 Xor 100 gives 172.
    ''' </summary>
    Public CRC As Byte

    ''' <summary>
    ''' Declared as a class member, this Sleep hides the Thread.Sleep brought in by Imports
    ''' System.Threading.Thread, so an unqualified Sleep call in this class binds to the
    ''' member instead, which waits through Thread.Sleep. Either way the calling thread is blocked for the whole wait;
    ''' on the UI thread the form stops repainting and no Windows Forms timer ticks until it
    ''' returns.
    ''' </summary>
    Public Sub Sleep(ByVal dwMilliseconds As Long)
        ' CInt narrows the Long to Integer and throws OverflowException above Integer.MaxValue.
        ' Thread.Sleep treats -1 as an infinite wait and throws ArgumentOutOfRangeException for
        ' any other negative value.
        System.Threading.Thread.Sleep(CInt(dwMilliseconds))
    End Sub

    ''' <summary>
    ''' UShort covers 0 to 65535. Under checked arithmetic, a result below zero or above 65535
    ''' assigned back here raises OverflowException.
    ''' </summary>
    Public ZeroOffset As UShort

    Public Interlace As UShort

    ''' <summary>
    ''' Mixing this Short with the UShort Interlace widens both to Integer. For example, Interlace
    ''' 10 plus InterlaceOffset -3 yields the Integer 7, which needs CUShort to be stored back.
    ''' CUShort throws if the sum is negative.
    ''' </summary>
    Public InterlaceOffset As Short

    ''' <summary>
    ''' The four AutoSaveLaser fields are plain Integers and start at 0.
    ''' </summary>
    Public AutoSaveLaser1 As Integer

    Public AutoSaveLaser2 As Integer

    Public AutoSaveLaser3 As Integer

    Public AutoSaveLaser4 As Integer

    ''' <summary>
    ''' This path starts as Nothing until assigned. File methods such as File.WriteAllText throw
    ''' ArgumentNullException when given Nothing as the path.
    ''' </summary>
    Public ExportCSVFilePath As String

End Class
