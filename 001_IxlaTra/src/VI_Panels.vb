' The instrument panels the connection menus open, one name per instrument family. Each is the
' program's one remote front panel, TorvaRia's Main; handing the serial port over to it is a
' later task.
Public Class frmOTDRVI
    Inherits TorvaRia.Main
End Class
Public Class frmOVPVI
    Inherits TorvaRia.Main
End Class
Public Class frmTLSVI
    Inherits TorvaRia.Main
End Class
Public Class frmOSAVI
    Inherits TorvaRia.Main
End Class
Public Class frmOTR700VI
    Inherits TorvaRia.Main
End Class
Public Class frm8100VI
    Inherits TorvaRia.Main
End Class
