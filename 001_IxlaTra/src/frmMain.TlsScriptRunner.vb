' Builds laser-control script lines from the command combo box and the parameter text boxes,
' appends them to the main script or to one of three sub text boxes, and keeps a list of distinct
' lines already built. Running the main script locks all four boxes and starts a background
' thread. That thread walks the text line by line, highlights each line on the UI thread through
' Invoke, and hands the line to TLS_ParseLine. Stop sets ScriptInterruptFlag and aborts the
' thread. Keypresses in any box save all four boxes to LastScriptPath as a bracket-sectioned text
' file, which LoadScripts reads back in the same order.
Imports System.IO

Imports System.Data.SqlTypes
Imports System.Data.SqlClient

Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Threading.Thread

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "TLS FUNCTIONS"

    ''' <summary>
    ''' AddToTextBox is untyped, so its Text is reached late-bound and any control with a Text
    ''' property can be passed. If SelectedIndex is -1 or above 15, no case matches and CommandLine
    ''' stays empty, so an empty line is still appended.
    ''' </summary>
    Sub AddToScriptOrSub(ByVal AddToTextBox)
        Dim CommandLine As String = ""

        Select Case TLS_Command_ComboBox.SelectedIndex
            Case 0 ' set beginning
                ' Channel, wavelength or frequency arguments go through
                ' TryParse_ChannelWavelengthFrequency first, while the power, dwell and wait
                ' values are copied as typed.
                CommandLine = "SetBeginning(" & TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) & ")"
            Case 1 ' set ending
                CommandLine = "SetEnding(" & TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) & ")"
            Case 2 ' set current
                CommandLine = "SetCurrent(" & TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) & ")"
            Case 3 ' set power
                CommandLine = "SetPower(" & TLS_Parameter1_TextBox.Text & ")"
            Case 4 ' set dwell
                CommandLine = "SetDwell(" & TLS_Parameter1_TextBox.Text & ")"
            Case 5 ' next channel
                CommandLine = "NextChannel()"
            Case 6 ' prev channel
                CommandLine = "PreviousChannel()"
            Case 7 ' enable laser
                CommandLine = "EnableLaser()"
            Case 8 ' disable laser
                CommandLine = "DisableLaser()"
            Case 9 ' start autoscan
                CommandLine = "StartAutoScan()"
            Case 10 ' setup and fire
                ' For example, with parameter boxes holding X, 5 and 10, this yields
                ' "SetupAndFire(" plus the parsed X plus ", 5, 10)".
                CommandLine = "SetupAndFire(" & TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) & ", " & TLS_Parameter2_TextBox.Text & ", " & TLS_Parameter3_TextBox.Text & ")"
            Case 11 ' wait
                CommandLine = "Wait(" & TLS_Parameter1_TextBox.Text & ")"
            Case 12 ' run script1
                CommandLine = "RunScript1()"
            Case 13 ' run sub1
                CommandLine = "RunSub1()"
            Case 14 ' run sub2
                CommandLine = "RunSub2()"
            Case 15
                CommandLine = "RunSub3()" ' run sub3
        End Select

        ' Keeps the history list free of duplicates by exact string comparison, so lines that
        ' differ only in spacing are both kept.
        Dim match As Boolean = False

        For Each s As String In TLS_CommandHistory_ListBox.Items
            If s = CommandLine Then
                match = True
                Exit For
            End If
        Next

        If match = False Then TLS_CommandHistory_ListBox.Items.Add(CommandLine)
        ' Inserting at Text.Length appends at the end whatever the caret position is.
        AddToTextBox.Text = AddToTextBox.Text.Insert(AddToTextBox.Text.Length, CommandLine & vbCrLf) 'Gets the current number of characters queued and adds commandline with newlines to the end of the string.
    End Sub

    Sub TLS_AddToScript_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLS_AddToScript_Button.Click
        AddToScriptOrSub(TLS_Script_TextBox)
    End Sub

    Sub TLS_AddToSub1_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLS_AddToSub1_Button.Click
        AddToScriptOrSub(TLS_Sub1_TextBox)
    End Sub

    Sub TLS_AddToSub2_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLS_AddToSub2_Button.Click
        AddToScriptOrSub(TLS_Sub2_TextBox)
    End Sub

    Sub TLS_AddToSub3_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLS_AddToSub3_Button.Click
        AddToScriptOrSub(TLS_Sub3_TextBox)
    End Sub

    ''' <summary>
    ''' A chosen history entry is appended only to the main script box, never to a sub box.
    ''' </summary>
    Sub TLS_CommandHistory_ListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLS_CommandHistory_ListBox.SelectedIndexChanged
        Dim possiblecommand As String

        possiblecommand = CType(TLS_CommandHistory_ListBox.Items(TLS_CommandHistory_ListBox.SelectedIndex), String) 'possiblecommand is selected item from list (casted as string)
        TLS_Script_TextBox.Text = TLS_Script_TextBox.Text.Insert(TLS_Script_TextBox.Text.Length, possiblecommand & vbCrLf) 'Gets the current number of characters queued and adds the contents of possiblecommand

    End Sub


    ''' <summary>
    ''' The button caption doubles as the run state. The flag is cleared before the thread starts so
    ''' that a flag left over from the previous Stop does not end the new run after its first line.
    ''' </summary>
    Sub TLS_RunScript_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLS_RunScript_Button.Click
        If TLS_RunScript_Button.Text = "Run Script" Then
            TLS_Script_TextBox.ReadOnly = True
            TLS_Sub1_TextBox.ReadOnly = True
            TLS_Sub2_TextBox.ReadOnly = True
            TLS_Sub3_TextBox.ReadOnly = True
            ScriptInterruptFlag = False
            TLS_RunScript_Button.Text = "Stop"
            RunScript(TLS_Script_TextBox)
        ElseIf TLS_RunScript_Button.Text = "Stop" Then
            ' The aborted thread never reaches UnlockScriptControls, so Stop restores the editable
            ' boxes and the caption here itself.
            TLS_Script_TextBox.ReadOnly = False
            TLS_Sub1_TextBox.ReadOnly = False
            TLS_Sub2_TextBox.ReadOnly = False
            TLS_Sub3_TextBox.ReadOnly = False
            ScriptInterruptFlag = True
            RunScriptThread.Abort()
            TLS_RunScript_Button.Text = "Run Script"
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread through Invoke, and the worker waits until it returns. The selection
    ''' length is End minus Beginning; a line "Wait(5)" starting at 0 ends at 7 and selects 7
    ''' characters. DoEvents lets the selection repaint before the line executes.
    ''' </summary>
    Sub UpdateScriptTextHighlight(ByVal TextBoxToUpdate As Object, ByVal EndOfLineIndex As Integer, ByVal BeginningOfLineIndex As Integer)

        TextBoxToUpdate.DeselectAll()

        TextBoxToUpdate.Select(BeginningOfLineIndex, EndOfLineIndex - BeginningOfLineIndex) 'selects currently running script line

        TextBoxToUpdate.Focus() 'not sure if focus/dev are necessary, I thought they'd be necessary to update 
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Text is read once at thread start, so the script that runs is the snapshot taken then. The
    ''' inner loop walks the lines; when TLS_ParseLine returns True, the outer loop starts the
    ''' script again from its top.
    ''' </summary>
    Sub RunScriptThreadMain(ByVal TextBoxToRun)
        Dim ScriptLine As String
        Dim beginning As Integer
        Dim updateloop As Boolean
        Dim ScriptText As String = TextBoxToRun.Text
        Dim i As Integer

        i = 0
        beginning = 0

        Do

            i = 0
            beginning = 0

            ' Trace for "A\r\nB": the first pass has beginning 0 and finds CRLF at 1, giving "A",
            ' then i becomes 3. The next pass finds no CRLF from 3, so i is 5, giving "B", and i
            ' equals the length, which ends the loop.
            Do
                ' i = instance of \r\n after a match is found in ScriptText

                beginning = i ' beginning is electively reset to 0 when it flips within never ending \r\n search
                i = ScriptText.IndexOf(vbCrLf, beginning) ' starts finding matches at begining, then incrementally as it gets found in do/loop

                ' The last line has no CRLF after it, so it ends at the text's end. If the text
                ' ends with CRLF, an empty final line is still parsed.
                If i = -1 Then
                    i = ScriptText.Length ' Another story, need to create buffer when the address is negative or zero.
                End If

                ScriptLine = ScriptText.Substring(beginning, i - beginning)
                Invoke(New UpdateScriptTextHighlight_Delegate(AddressOf UpdateScriptTextHighlight), TextBoxToRun, i, beginning)

                If TLS_ParseLine(ScriptLine, 1) Then ' if updateloop returns to true
                    updateloop = True
                    Exit Do
                End If

                If i = ScriptText.Length Then 'if the script runner finishes the final line of the text box
                    Exit Do
                End If

                ' Skips the two CRLF characters so the next search starts at the first character
                ' of the following line.
                i = i + 2 'rolls over to next line.

                ' The flag is checked only between lines, so a line whose parse is still running
                ' finishes first.
                If ScriptInterruptFlag = True Then 'overrides tls runscript button text since it can't be accessed from the RunScriptThread
                    Exit Sub
                End If
            Loop


        Loop Until updateloop = False

        ' Controls are touched only through Invoke, because this runs on the worker thread. Only a
        ' run of the main script box unlocks them; when another box was run, they are left as they
        ' are.
        If CType(TextBoxToRun, Object).Equals(TLS_Script_TextBox) Then
            Invoke(New MethodInvoker(AddressOf UnlockScriptControls))
        End If

    End Sub

    Private Sub UnlockScriptControls()
        TLS_Script_TextBox.ReadOnly = False
        TLS_Sub1_TextBox.ReadOnly = False
        TLS_Sub2_TextBox.ReadOnly = False
        TLS_Sub3_TextBox.ReadOnly = False
        TLS_RunScript_Button.Text = "Run Script"
    End Sub

    ''' <summary>
    ''' The thread is kept in RunScriptThread so Stop can abort it. As a background thread it does
    ''' not keep the process alive when the form closes.
    ''' </summary>
    Sub RunScript(ByVal TextBoxToRun As System.Windows.Forms.TextBox)
        RunScriptThread = New Thread(AddressOf RunScriptThreadMain)
        RunScriptThread.Priority = System.Threading.ThreadPriority.Normal
        RunScriptThread.IsBackground = True
        RunScriptThread.Start(TextBoxToRun)
    End Sub

    ''' <summary>
    ''' Wired to KeyPress despite its name. KeyPress is raised before the typed character reaches
    ''' the text, so each save holds the text as it was before that key.
    ''' </summary>
    Sub TLS_Script_TextBox_TextChanged(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) Handles TLS_Script_TextBox.KeyPress
        SaveScripts(LastScriptPath)
    End Sub

    Sub TLS_Sub1_TextBox_TextChanged(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) Handles TLS_Sub1_TextBox.KeyPress
        SaveScripts(LastScriptPath)
    End Sub

    Sub TLS_Sub2_TextBox_TextChanged(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) Handles TLS_Sub2_TextBox.KeyPress
        SaveScripts(LastScriptPath)
    End Sub

    Sub TLS_Sub3_TextBox_TextChanged(ByVal sender As System.Object, ByVal e As KeyPressEventArgs) Handles TLS_Sub3_TextBox.KeyPress
        SaveScripts(LastScriptPath)
    End Sub

    ''' <summary>
    ''' If the old file cannot be deleted, nothing is saved. After deletion, the append-mode writer
    ''' starts from an empty file, so the file holds only this snapshot.
    ''' </summary>
    Sub SaveScripts(ByVal filepath As String)

        Try
            If File.Exists(filepath) Then
                File.Delete(filepath)
            End If

        Catch
            Exit Sub
        End Try


        ' Layout: each header line, then that box's lines each ending in CRLF, then a blank line.
        ' [sub3] is last and gets no blank line after it.
        Dim linestring As String = ""
        Dim csvfile As System.IO.StreamWriter

        linestring = linestring.Insert(linestring.Length, "[script]" & vbCrLf)
        For Each oneline In TLS_Script_TextBox.Lines
            linestring = linestring.Insert(linestring.Length, oneline & vbCrLf)
        Next
        linestring = linestring.Insert(linestring.Length, vbCrLf)

        linestring = linestring.Insert(linestring.Length, "[sub1]" & vbCrLf)
        For Each oneline In TLS_Sub1_TextBox.Lines
            linestring = linestring.Insert(linestring.Length, oneline & vbCrLf)
        Next
        linestring = linestring.Insert(linestring.Length, vbCrLf)

        linestring = linestring.Insert(linestring.Length, "[sub2]" & vbCrLf)
        For Each oneline In TLS_Sub2_TextBox.Lines
            linestring = linestring.Insert(linestring.Length, oneline & vbCrLf)
        Next
        linestring = linestring.Insert(linestring.Length, vbCrLf)

        linestring = linestring.Insert(linestring.Length, "[sub3]" & vbCrLf)
        For Each oneline In TLS_Sub3_TextBox.Lines
            linestring = linestring.Insert(linestring.Length, oneline & vbCrLf)
        Next


        csvfile = New System.IO.StreamWriter(filepath, True)
        csvfile.Write(linestring)
        csvfile.Close()

    End Sub

    ''' <summary>
    ''' Sections are read in fixed order: [script], [sub1], [sub2], then [sub3] to the end. A
    ''' missing header makes ReadLine return Nothing, which ends each remaining loop, so later boxes
    ''' get empty text.
    ''' </summary>
    Sub LoadScripts(ByVal filepath As String)
        Dim reader As New StreamReader(filepath)
        Dim oneline As String = ""
        Dim TLS_Script_String As String = ""
        Dim TLS_Sub1_String As String = ""
        Dim TLS_Sub2_String As String = ""
        Dim TLS_Sub3_String As String = ""

        ' Skips any lines before the [script] header.
        While oneline <> "[script]" AndAlso oneline IsNot Nothing
            oneline = reader.ReadLine
        End While

        oneline = ""
        While oneline <> "[sub1]" AndAlso oneline IsNot Nothing
            ' Blank lines are dropped in the first three sections, which removes the separators
            ' SaveScripts writes and any blank lines inside those scripts.
            If oneline <> "" Then
                TLS_Script_String = TLS_Script_String & oneline
                TLS_Script_String = TLS_Script_String & vbCrLf
            End If
            oneline = reader.ReadLine
        End While

        TLS_Script_TextBox.Text = TLS_Script_String

        oneline = ""
        While oneline <> "[sub2]" AndAlso oneline IsNot Nothing
            If oneline <> "" Then
                TLS_Sub1_String = TLS_Sub1_String & oneline
                TLS_Sub1_String = TLS_Sub1_String & vbCrLf
            End If
            oneline = reader.ReadLine
        End While

        TLS_Sub1_TextBox.Text = TLS_Sub1_String

        oneline = ""
        While oneline <> "[sub3]" AndAlso oneline IsNot Nothing
            If oneline <> "" Then
                TLS_Sub2_String = TLS_Sub2_String & oneline
                TLS_Sub2_String = TLS_Sub2_String & vbCrLf
            End If
            oneline = reader.ReadLine
        End While

        TLS_Sub2_TextBox.Text = TLS_Sub2_String

        ' The sub3 section is taken verbatim, so its blank lines are kept.
        TLS_Sub3_String = reader.ReadToEnd
        ' SaveScripts ends every sub3 line with CRLF, so one trailing CRLF is removed. Otherwise
        ' each save-and-load cycle would add a line; for example, "A\r\nB" is saved as
        ' "A\r\nB\r\n" and loads back as "A\r\nB".
        If TLS_Sub3_String.EndsWith(vbCrLf) Then TLS_Sub3_String = TLS_Sub3_String.Substring(0, TLS_Sub3_String.Length - 2)
        TLS_Sub3_TextBox.Text = TLS_Sub3_String

        reader.Close()

    End Sub
#End Region


End Class
