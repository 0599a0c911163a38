Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.SaveMySettingsOnExit = True
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.IxlaTra.frmMain
        End Sub

        Protected Overrides Sub OnCreateSplashScreen()
            Me.SplashScreen = Global.IxlaTra.SplashScreen
        End Sub

        ''' <summary>
        ''' The connection thread calls DoEvents while it waits for bytes. On Windows that pumps only
        ''' its own empty queue; Mono's X11 driver would handle the windows' events on that thread,
        ''' racing the windows' thread. So only a thread with an open window (or any before there is
        ''' one) handles events here.
        ''' </summary>
        Public Shadows Sub DoEvents()
            For Each f As Global.System.Windows.Forms.Form In Me.OpenForms
                If Not f.InvokeRequired Then MyBase.DoEvents() : Return
            Next
            If Me.OpenForms.Count = 0 Then MyBase.DoEvents()
        End Sub

    End Class

End Namespace
