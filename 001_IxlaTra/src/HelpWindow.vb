''' <summary>
''' Opens the help form maximized whenever it loads, through its Load handler.
''' </summary>
Public Class HelpWindow


    Private Sub HelpWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowState = FormWindowState.Maximized
    End Sub
End Class
