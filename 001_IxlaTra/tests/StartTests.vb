''' <summary>
''' Runs against the main window shared by the "frmMain" collection, injected into the constructor,
''' with every check made on its UI thread through app.Run. One test switches tabs and compares each
''' tab's menu titles and toolbar item count. The other writes a scripts file, loads it, then saves
''' and reloads it twice to check the text boxes come back unchanged.
''' </summary>
<Collection("frmMain")>
Public Class StartTests

    Private ReadOnly app As ProgramHarness

    Public Sub New(app As ProgramHarness)
        Me.app = app
    End Sub

    ''' <summary>
    ''' Gives the menu titles joined by commas, then "|" and the toolbar's item count, as in
    ''' "File,Help|7".
    ''' </summary>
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
        ' The window is shared by later tests, so the first tab is selected again before checking.
        app.Run(Sub() app.Form.Tab_Control.SelectedIndex = 0)

        Assert.StartsWith("File,Edit,Settings,Features,Help|", otdr)
        Assert.StartsWith("File,Help|", osa)
        Assert.StartsWith("File,Features,Help|", lts)
        ' Index 1 after the split is the toolbar count; the OTDR tab must have items, and a count
        ' unlike the OSA tab's.
        Assert.NotEqual("0", otdr.Split("|"c)(1))
        Assert.NotEqual(otdr.Split("|"c)(1), osa.Split("|"c)(1))
        ' Selecting tab 0 again must rebuild the same bars.
        Assert.Equal(otdr, Bars())
    End Sub

    <Fact>
    Public Sub TheScriptsFileIsReadEvenCutShortAndSavedBackUnchanged()
        ' The start reads the saved scripts (last_script.txt); one cut short after sub1 ends the read.
        Dim scripts As String = Path.Combine(Path.GetTempPath(), "scripts-" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllText(scripts, "[script]" & vbCrLf & "SetWavelength(1550)" & vbCrLf & vbCrLf & "[sub1]" & vbCrLf & "Wait(5)" & vbCrLf)
        ' Task.Run with a 10-second Wait makes a read that never ends fail the test instead of
        ' hanging it.
        Assert.True(Threading.Tasks.Task.Run(Sub() app.Run(Sub() app.Form.LoadScripts(scripts))).Wait(10000))
        ' Each box gets its section's lines with their trailing vbCrLf, without the blank line
        ' before the next section.
        Assert.Equal("SetWavelength(1550)" & vbCrLf & "|Wait(5)" & vbCrLf, app.Run(Function() app.Form.TLS_Script_TextBox.Text & "|" & app.Form.TLS_Sub1_TextBox.Text))
        ' Saved and read back twice, the last section comes back as it was.
        app.Run(Sub() app.Form.TLS_Sub3_TextBox.Text = "Loop(3)" & vbCrLf & "End")
        For i As Integer = 1 To 2
            app.Run(Sub()
                        app.Form.SaveScripts(scripts)
                        app.Form.LoadScripts(scripts)
                    End Sub)
        Next
        Assert.Equal("Loop(3)" & vbCrLf & "End", app.Run(Function() app.Form.TLS_Sub3_TextBox.Text))
        File.Delete(scripts)
    End Sub

End Class
