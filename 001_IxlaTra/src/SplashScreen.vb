''' <summary>
''' Sizes the splash form to exactly match frmMain's branded splash image on load, then paints that
''' image as the main layout panel's background.
''' </summary>
Public NotInheritable Class SplashScreen

    Private Sub SplashScreen_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        'Setup the loading dimensions
        Dim w = IxlaTra.frmMain.BrandedSplashImage.Size.Width
        Dim h = IxlaTra.frmMain.BrandedSplashImage.Size.Height
        Me.Size = New Size(w, h)
        Me.MainLayoutPanel.BackgroundImage = IxlaTra.frmMain.BrandedSplashImage
    End Sub

End Class
