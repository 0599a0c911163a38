''' <summary>
''' Save only hides the setup form, so it stays available to show again, while Cancel closes it.
''' </summary>
Public Class Form_Setup

  Private Sub Button_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Save.Click
    Me.Hide()
  End Sub

  Private Sub Button_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Cancel.Click
    Me.Close()
  End Sub

 End Class
