''' <summary>
''' The 7000A firmware update window, with only what its caller reads so far: ClosingMessage is
''' shown once the window closes, and an empty message shows nothing.
''' </summary>
Public Class _7000A_FirmwareUpgradeUI
    Inherits System.Windows.Forms.Form
    Public ClosingMessage As String = ""
End Class
