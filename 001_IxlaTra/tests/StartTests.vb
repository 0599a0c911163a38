<Collection("frmMain")>
Public Class StartTests

    Private ReadOnly app As ProgramHarness

    Public Sub New(app As ProgramHarness)
        Me.app = app
    End Sub

    Private Function Bars() As String
        Return app.Run(Function() String.Join(",", app.Form.MainMenu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text)) & "|" & app.Form.MainToolStrip.Items.Count)
    End Function

    <Fact>
    Public Sub EachTabBuildsItsOwnMenuAndToolbar()
        app.Run(Sub() app.Form.Tab_Control.SelectedIndex = 0)
        Dim otdr As String = Bars()
        app.Run(Sub() app.Form.Tab_Control.SelectedIndex = 1)
        Dim osa As String = Bars()
        app.Run(Sub() app.Form.Tab_Control.SelectedIndex = 2)
        Dim lts As String = Bars()
        app.Run(Sub() app.Form.Tab_Control.SelectedIndex = 0)

        Assert.StartsWith("File,Edit,Settings,Features,Help|", otdr)
        Assert.StartsWith("File,Help|", osa)
        Assert.StartsWith("File,Features,Help|", lts)
        Assert.NotEqual("0", otdr.Split("|"c)(1))
        Assert.NotEqual(otdr.Split("|"c)(1), osa.Split("|"c)(1))
        Assert.Equal(otdr, Bars())
    End Sub

End Class
