' The instrument panels the connection menus open, one name per instrument family. Each is the
' program's one remote front panel, TorvaRia's Main, on the port this program hands over to it.
Public Class frmOTDRVI
    Inherits frmInstrumentVI
End Class
Public Class frmOVPVI
    Inherits frmInstrumentVI
End Class
Public Class frmTLSVI
    Inherits frmInstrumentVI
End Class
Public Class frmOSAVI
    Inherits frmInstrumentVI
End Class
Public Class frmOTR700VI
    Inherits frmInstrumentVI
End Class
Public Class frm8100VI
    Inherits frmInstrumentVI
End Class

''' <summary>
''' The port is handed over as for the simulator (Menu_Features_Simulator_Click): 100 tells the
''' instrument to leave this program's protocol for the panel's, and the port is closed for the
''' panel to open. The connection manager is paused meanwhile so it does not consume the panel's
''' bytes from the shared port; it is resumed once the panel has closed (the instrument is back in
''' this program's protocol then) and connects again as after a replug.
''' </summary>
Public Class frmInstrumentVI
    Inherits TorvaRia.Main

    Protected Overrides Sub OnLoad(e As EventArgs)
        frmMain.ConnectionManagerThread.Suspend()
        PortName = frmMain.SerialPort1.PortName
        frmMain.SerialPort1.Write(New Byte() {100}, 0, 1)
        frmMain.Disconnect(False)
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        MyBase.OnFormClosed(e)
        frmMain.ConnectionManagerThread.Resume()
    End Sub
End Class
