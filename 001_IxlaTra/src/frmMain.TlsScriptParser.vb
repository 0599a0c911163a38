' Turns text commands into serial exchanges with a laser device, and drives the LTS tab's menus,
' tool strip and result grid. TLS_ParseLine splits "Name(args)", writes a one-byte opcode and any
' argument bytes through SerialPort1, then blocks until the device answers with byte 75 and later
' byte 68. SetupAndFire and the script commands re-enter the same function.
' LTS_ToolBarClickHandler identifies buttons by their position, so it depends on the order
' LTS_DrawToolBar adds them. The grid code keeps a second text for each cell in its Tag and swaps
' it with Value to change the view.
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'This function takes a TLS command and parses it into a command to be sent to the device
    Function TLS_ParseLine(ByVal line As String, ByVal fromScript As Integer) As Boolean
        ' Returns True only for a RunScript1/RunSub command that names the script given by
        ' fromScript. Every other outcome is False, including these early exits on null or empty
        ' input, where Exit Function returns the Boolean default.
        If line Is Nothing Then
            Exit Function
        End If
        If line = "" Then
            Exit Function
        End If
        'Determine Command
        Dim cmd As String
        ' The command name is everything before the first "(". With no "(" IndexOf gives -1,
        ' Substring throws, and the function returns False. Only this step is guarded, so
        ' conversion exceptions in the branches below reach the caller.
        Try
            cmd = line.Substring(0, line.IndexOf("("c))
        Catch ex As Exception
            Exit Function
        End Try


        ' The array has two elements, but every write sends only buff(0), which each step reuses
        ' as a one-byte transmit buffer.
        Dim buff(1) As Byte
        'Which Command?
        Select Case cmd
            Case "SetBeginning"
                'SetBeginning(ch_1)
                Dim para As String = line.Substring(cmd.Length + 1, line.IndexOf(")"c) - (cmd.Length + 1))
                If para.Chars(0) = "c" Then
                    ' Drops the three-character "ch_" prefix, so "ch_12" becomes "12".
                    para = para.Substring(3, para.Length - 3)
                    Dim ch As UInt16 = Convert.ToUInt16(para)
                    ' Opcode 100 goes out first, and the argument byte is sent only after the
                    ' device replies with 75.
                    buff(0) = 100
                    SerialPort1.Write(buff, 0, 1)
                    Dim indx As Byte
                    ' Busy-waits on the calling thread with no timeout and discards any byte other
                    ' than 75. If 75 never arrives, the call never returns.
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            ' ReadByte returns an Integer, which is narrowed into the Byte indx.
                            indx = SerialPort1.ReadByte
                            If indx = 75 Then
                                Exit While
                            End If
                        End If
                    End While
                    ' ch is narrowed from UInt16 to Byte here, so a channel above 255 throws
                    ' OverflowException at this assignment.
                    buff(0) = ch
                    SerialPort1.Write(buff, 0, 1)  'write character
                    Dim indx2 As Byte
                    ' Second handshake: the command counts as finished only when 68 arrives, so
                    ' the next command cannot start while this one is pending.
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            indx2 = SerialPort1.ReadByte
                            If indx2 = 68 Then
                                Exit While
                            End If
                        End If
                    End While
                ElseIf para.Chars(0) = "w" Then
                    para = para.Substring(3, para.Length - 3)
                    ' Wavelength text is scaled by 100, and Convert.ToUInt32 rounds it and rejects
                    ' negatives. CByte then needs a result from 0 to 255: "wl_2.1" gives 210.
                    Dim wl As Double = Convert.ToDouble(para)
                    wl = wl * 100.0
                    Dim wl2 = Convert.ToUInt32(wl)
                    Dim wlByte As Byte = CByte(wl2)
                    ' Same two-stage exchange as the channel branch, with opcode 101 and the
                    ' scaled wavelength byte.
                    buff(0) = 101
                    SerialPort1.Write(buff, 0, 1)
                    Dim indx As Byte
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            indx = SerialPort1.ReadByte
                            If indx = 75 Then
                                Exit While
                            End If
                        End If
                    End While
                    buff(0) = wlByte
                    SerialPort1.Write(buff, 0, 1)  'write character
                    Dim indx2 As Byte
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            indx2 = SerialPort1.ReadByte
                            If indx2 = 68 Then
                                Exit While
                            End If
                        End If
                    End While
                ElseIf para.Chars(0) = "f" Then
                    ' The "frq_" prefix is four characters long, hence Substring(4) where the
                    ' other forms use 3.
                    para = para.Substring(4, para.Length - 4)
                    Dim frq As Double = Convert.ToDouble(para)
                    frq = frq * 100.0
                    Dim frq2 = Convert.ToUInt32(frq)
                End If
            Case "SetEnding"
                'SetEnding(ch_1)
                Dim para As String = line.Substring(cmd.Length + 1, line.IndexOf(")"c) - (cmd.Length + 1))
                ' Follows SetBeginning's channel exchange but with opcode 103.
                If para.Chars(0) = "c" Then
                    para = para.Substring(3, para.Length - 3)
                    Dim ch As UInt16 = Convert.ToUInt16(para)
                    buff(0) = 103
                    SerialPort1.Write(buff, 0, 1)
                    Dim indx As Byte
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            indx = SerialPort1.ReadByte
                            If indx = 75 Then
                                Exit While
                            End If
                        End If
                    End While
                    buff(0) = ch
                    SerialPort1.Write(buff, 0, 1)  'write character
                    Dim indx2 As Byte
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            indx2 = SerialPort1.ReadByte
                            If indx2 = 68 Then
                                Exit While
                            End If
                        End If
                    End While

                ElseIf para.Chars(0) = "w" Then
                    para = para.Substring(3, para.Length - 3)
                    Dim wl As Double = Convert.ToDouble(para)
                    wl = wl * 100.0
                    Dim wl2 = Convert.ToUInt32(wl)

                ElseIf para.Chars(0) = "f" Then
                    para = para.Substring(4, para.Length - 4)
                    Dim frq As Double = Convert.ToDouble(para)
                    frq = frq * 100.0
                    Dim frq2 = Convert.ToUInt32(frq)
                End If
            Case "SetCurrent"
                'SetCurrent(ch_1)
                'SetCurrent(wl_1625)
                'SetCurrent(frq_18500)
                Dim para As String = line.Substring(cmd.Length + 1, line.IndexOf(")"c) - (cmd.Length + 1))
                'should contain ch_###, wl_#### or frq_#####
                If para.Chars(0) = "c" Then
                    ' Same channel exchange with opcode 106. "SetCurrent(ch_7)" sends 106, waits
                    ' for 75, sends 7, then waits for 68.
                    para = para.Substring(3, para.Length - 3)
                    Dim ch As UInt16 = Convert.ToUInt16(para)
                    buff(0) = 106
                    SerialPort1.Write(buff, 0, 1)
                    Dim indx As Byte
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            indx = SerialPort1.ReadByte
                            If indx = 75 Then
                                Exit While
                            End If
                        End If
                    End While
                    buff(0) = ch
                    SerialPort1.Write(buff, 0, 1)  'write character
                    Dim indx2 As Byte
                    While True
                        If SerialPort1.BytesToRead > 0 Then
                            indx2 = SerialPort1.ReadByte
                            If indx2 = 68 Then
                                Exit While
                            End If
                        End If
                    End While
                ElseIf para.Chars(0) = "w" Then
                    para = para.Substring(3, para.Length - 3)
                    Dim wl As Double = Convert.ToDouble(para)
                    wl = wl * 100.0
                    Dim wl2 = Convert.ToUInt32(wl)
                ElseIf para.Chars(0) = "f" Then
                    para = para.Substring(4, para.Length - 4)
                    Dim frq As Double = Convert.ToDouble(para)
                    frq = frq * 100.0
                    Dim frq2 = Convert.ToUInt32(frq)
                End If
            ' Takes no argument: opcode 111 is written, then 75 and 68 are awaited back to back
            ' with nothing sent between them.
            Case "NextChannel"
                'NextChannel()
                buff(0) = 111
                SerialPort1.Write(buff, 0, 1)
                Dim indx As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx = SerialPort1.ReadByte
                        If indx = 75 Then
                            Exit While
                        End If
                    End If
                End While
                Dim indx2 As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx2 = SerialPort1.ReadByte
                        If indx2 = 68 Then
                            Exit While
                        End If
                    End If
                End While
            ' Identical to NextChannel except for opcode 112.
            Case "PreviousChannel" 'PreviousChannel()
                buff(0) = 112
                SerialPort1.Write(buff, 0, 1)
                Dim indx As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx = SerialPort1.ReadByte
                        If indx = 75 Then
                            Exit While
                        End If
                    End If
                End While
                Dim indx2 As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx2 = SerialPort1.ReadByte
                        If indx2 = 68 Then
                            Exit While
                        End If
                    End If
                End While

            Case "SetPower"
                'SetPower(52)
                Dim para As String = line.Substring(cmd.Length + 1, line.IndexOf(")"c) - (cmd.Length + 1))
                ' The argument is plain decimal text that must fit UInt16 (0 to 65535). Negative
                ' or non-numeric text throws from Convert.ToUInt16 before anything is sent.
                Dim val As UInt16 = Convert.ToUInt16(para)
                buff(0) = 109
                SerialPort1.Write(buff, 0, 1)
                Dim indx As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx = SerialPort1.ReadByte
                        If indx = 75 Then
                            Exit While
                        End If
                    End If
                End While

                ' The 16-bit value goes high byte first, then low byte, as two separate writes.
                ' For 1300 (0x0514), bytes 5 then 20 follow the 75 reply.
                buff(0) = CByte(val >> 8)
                SerialPort1.Write(buff, 0, 1)
                buff(0) = CByte(val And 255)
                SerialPort1.Write(buff, 0, 1)
                Dim indx2 As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx2 = SerialPort1.ReadByte
                        If indx2 = 68 Then
                            Exit While
                        End If
                    End If
                End While
            ' Opcode 110 with the same high-then-low encoding as SetPower, so "SetDwell(23)" sends
            ' 0 then 23.
            Case "SetDwell"
                'SetDwell(23)
                Dim para As String = line.Substring(cmd.Length + 1, line.IndexOf(")"c) - (cmd.Length + 1))
                Dim val As UInt16 = Convert.ToUInt16(para)
                buff(0) = 110
                SerialPort1.Write(buff, 0, 1)
                Dim indx As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx = SerialPort1.ReadByte
                        If indx = 75 Then
                            Exit While
                        End If
                    End If
                End While
                buff(0) = CByte(val >> 8)
                SerialPort1.Write(buff, 0, 1)
                buff(0) = CByte(val And 255)
                SerialPort1.Write(buff, 0, 1)
                Dim indx2 As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx2 = SerialPort1.ReadByte
                        If indx2 = 68 Then
                            Exit While
                        End If
                    End If
                End While
            ' EnableLaser (113), DisableLaser (114) and StartAutoScan (115) carry no argument and
            ' only wait for both replies.
            Case "EnableLaser"
                'EnableLaser()
                buff(0) = 113
                SerialPort1.Write(buff, 0, 1)
                Dim indx As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx = SerialPort1.ReadByte
                        If indx = 75 Then
                            Exit While
                        End If
                    End If
                End While
                Dim indx2 As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx2 = SerialPort1.ReadByte
                        If indx2 = 68 Then
                            Exit While
                        End If
                    End If
                End While
            Case "DisableLaser"
                'DisableLaser()
                buff(0) = 114
                SerialPort1.Write(buff, 0, 1)
                Dim indx As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx = SerialPort1.ReadByte
                        If indx = 75 Then
                            Exit While
                        End If
                    End If
                End While
                Dim indx2 As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx2 = SerialPort1.ReadByte
                        If indx2 = 68 Then
                            Exit While
                        End If
                    End If
                End While
            ' Expands into five commands, run through recursive calls that each do their own
            ' handshakes. fromScript is passed down unchanged.
            Case "SetupAndFire"
                'SetupAndFire(ch_1,52,1300)
                Dim para_ As String = line.Substring(cmd.Length + 1, line.IndexOf(",") - (cmd.Length + 1))
                line = line.Substring(line.IndexOf(",") + 1)
                Dim pwr As String = line.Substring(0, line.IndexOf(","))
                line = line.Substring(line.IndexOf(",") + 1)
                Dim dwell As String = line.Substring(0, line.IndexOf(")"c))
                If para_.Chars(0) = "c" Then
                    para_ = para_.Substring(3, para_.Length - 3)
                    ' ch is parsed only so that non-numeric or out-of-range text throws before
                    ' anything is sent. The stripped number is then wrapped back into a SetCurrent
                    ' command with the same prefix.
                    Dim ch As UInt16 = Convert.ToUInt16(para_)
                    TLS_ParseLine("SetCurrent(ch_" + para_ + ")", fromScript)
                    TLS_ParseLine("SetPower(" + pwr + ")", fromScript)
                    TLS_ParseLine("EnableLaser()", fromScript)
                    ' dwell goes to Wait, so it counts tens of milliseconds: 1300 keeps the output
                    ' enabled for about 13 seconds before DisableLaser runs.
                    TLS_ParseLine("Wait(" + dwell + ")", fromScript)
                    TLS_ParseLine("DisableLaser()", fromScript)
                ElseIf para_.Chars(0) = "w" Then
                    para_ = para_.Substring(3, para_.Length - 3)
                    Dim wl As Double = Convert.ToDouble(para_)
                    wl = wl * 100.0
                    Dim wl2 = Convert.ToUInt32(wl)
                    TLS_ParseLine("SetCurrent(wl_" + para_ + ")", fromScript)
                    TLS_ParseLine("SetPower(" + pwr + ")", fromScript)
                    TLS_ParseLine("EnableLaser()", fromScript)
                    TLS_ParseLine("Wait(" + dwell + ")", fromScript)
                    TLS_ParseLine("DisableLaser()", fromScript)
                ElseIf para_.Chars(0) = "f" Then
                    para_ = para_.Substring(4, para_.Length - 4)
                    Dim frq As Double = Convert.ToDouble(para_)
                    frq = frq * 100.0
                    Dim frq2 = Convert.ToUInt32(frq)
                    TLS_ParseLine("SetCurrent(frq_" + para_ + ")", fromScript)
                    TLS_ParseLine("SetPower(" + pwr + ")", fromScript)
                    TLS_ParseLine("EnableLaser()", fromScript)
                    TLS_ParseLine("Wait(" + dwell + ")", fromScript)
                    TLS_ParseLine("DisableLaser()", fromScript)
                End If
            Case "StartAutoScan"
                buff(0) = 115
                SerialPort1.Write(buff, 0, 1)
                Dim indx As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx = SerialPort1.ReadByte
                        If indx = 75 Then
                            Exit While
                        End If
                    End If
                End While
                Dim indx2 As Byte
                While True
                    If SerialPort1.BytesToRead > 0 Then
                        indx2 = SerialPort1.ReadByte
                        If indx2 = 68 Then
                            Exit While
                        End If
                    End If
                End While
            Case "Wait" 'runs a delay condition in tens of milliseconds.
                Dim para As String = line.Substring(cmd.Length + 1, line.IndexOf(")"c) - (cmd.Length + 1))
                Dim time As UInt16 = Convert.ToUInt16(para)
                ' Sleep blocks the calling thread. UInt16 times Integer is computed as Integer, so
                ' the maximum of 65535 gives 655350 ms without overflow. "Wait(23)" sleeps 230 ms.
                System.Threading.Thread.Sleep(time * 10)
            Case "RunScript1"
                ' fromScript tells which text box's script is running: 1 for the main script, 2 to
                ' 4 for Sub1 to Sub3. A script that names itself gets True back instead of being
                ' started again. Any other value, including 0, passes the matching text box to
                ' RunScriptThreadMain.
                If fromScript = 1 Then
                    Return True
                Else
                    RunScriptThreadMain(TLS_Script_TextBox)
                End If
            Case "RunSub1"
                If (fromScript = 2) Then
                    Return True
                Else
                    RunScriptThreadMain(TLS_Sub1_TextBox)
                End If
            Case "RunSub2"
                If (fromScript = 3) Then
                    Return True
                Else
                    RunScriptThreadMain(TLS_Sub2_TextBox)
                End If
            Case "RunSub3"
                If (fromScript = 4) Then
                    Return True
                Else
                    RunScriptThreadMain(TLS_Sub3_TextBox)
                End If
        End Select
        ' Every path except a self-referencing run command ends here with False.
        Return False
    End Function
    ''' <summary>
    ''' Returns "ch_N" when Entry is a number strictly between 0 and 89, and ERR_VAL in every other
    ''' case.
    ''' </summary>
    Function TryParse_ChannelWavelengthFrequency(ByVal Entry As String) As String
        Const ERR_VAL As String = ""
        Dim TestToDouble As Double
        Try
            TestToDouble = Convert.ToDouble(Entry)
        Catch ex As Exception
            Return ERR_VAL
        End Try

        ' The bounds are exclusive and checked before rounding. "88.7" passes and rounds to 89,
        ' while "89" fails. Convert.ToUInt16 rounds halves to even, so "12.5" gives "ch_12" and
        ' "0.3" gives "ch_0".
        If (((TestToDouble > 0.0) And (TestToDouble < 89.0)) = True) Then
            Dim j As UInt16
            j = Convert.ToUInt16(TestToDouble)
            Return "ch_" + (j.ToString)
        Else
            Return ERR_VAL
        End If
    End Function


    ''' <summary>
    ''' Clears MainMenu and the File and Help drop-downs first, so repeated calls do not duplicate
    ''' items. The Add order is the display order.
    ''' </summary>
    Sub LTS_DrawMenuBar()
        MainMenu.Items.Clear()
        '======================================================================================
        '===========================Build The Menu Strip =====================================
        '======================================================================================
        'Add the menu items to the main menu.
        '----------------------------------------------------------------------------------
        'Build the File drop down.
        '----------------------------------------------------------------------------------
        Menu_File.DropDownItems.Clear()
        Menu_File.DropDownItems.Add(Menu_File_Open)
        Menu_File.DropDownItems.Add(New ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_Print)
        Menu_File.DropDownItems.Add(Menu_File_PrintPreview)
        Menu_File.DropDownItems.Add(New ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_ExportCSV)
        Menu_File.DropDownItems.Add(New ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_Exit)
        MainMenu.Items.Add(Menu_File)
        '-----------------------------------------------------------------------------------------------------------
        'Build the features menu: Hide the menu features that are not compatible with the LTS analysis.
        '-----------------------------------------------------------------------------------------------------------
        Menu_Features_Bidirectional.Visible = False
        ' Only the visibility of these two items changes. The Features drop-down is not cleared,
        ' so its other items stay as they were.
        Menu_Features_MacroBend.Visible = False
        MainMenu.Items.Add(Menu_Features)
        '-----------------------------------------------------------------------------------------------------------
        'Build the help menu: Only include the firmware update when a supported instrument is connected.
        '-----------------------------------------------------------------------------------------------------------
        Menu_Help.DropDownItems.Clear()
        ' The two update entries are added only while connected and only for a model string that
        ' exactly equals one in this list. The menu reflects the connection state at the moment of
        ' the call, and Help and About are always added.
        If (Connection.Connected = True) Then
            If (((Connection.InstrumentModel = "FTE 7000-A (OTDR)") Or (Connection.InstrumentModel = "OFT-3 v2 (OTDR)") Or (Connection.InstrumentModel = "OTR-700 (OTDR)") Or (Connection.InstrumentModel = "OVR Bobcat II (OTDR)") Or (Connection.InstrumentModel = "FTE 7000-A") Or (Connection.InstrumentModel = "OFT-3 v2") Or (Connection.InstrumentModel = "OTR-700") Or (Connection.InstrumentModel = "OVR Bobcat II") Or (Connection.InstrumentModel = "FTE-8100 (OSA)") Or (Connection.InstrumentModel = "FIS OSR-80 (OSA)") Or (Connection.InstrumentModel = "OFT DWDM-2 (OSA)") Or (Connection.InstrumentModel = "??? (8100 OSA)") Or (Connection.InstrumentModel = "FTE-5100-A") Or (Connection.InstrumentModel = "FTE 5000-A") Or (Connection.InstrumentModel = "OV4")) = True) Then
                Menu_Help.DropDownItems.Add(Menu_Help_7000AFirmwareUpdate) 'This is the updater that works
                Menu_Help.DropDownItems.Add(Menu_Help_LoadResourceFiles) 'Load Strings from .resx file, slow
            End If
        End If

        Menu_Help.DropDownItems.Add(Menu_Help_Help)
        Menu_Help.DropDownItems.Add(Menu_Help_About)
        MainMenu.Items.Add(Menu_Help)
    End Sub

    '======================================================================================
    '============================Build The Tool Bar========================================
    '======================================================================================
    Sub LTS_DrawToolBar()
        ' Items are appended without clearing, and the click handler matches by index. This order
        ' gives 0 Open, 1 Print, 2 PrintPreview, 4 Connect, with separators at 3 and 5 and the
        ' status item at 6, assuming the strip started empty. A second call appends another full
        ' set.
        MainToolStrip.Items.Add(TSB_Open)
        MainToolStrip.Items.Add(TSB_Print)
        MainToolStrip.Items.Add(TSB_PrintPreview)
        MainToolStrip.Items.Add(New ToolStripSeparator)
        MainToolStrip.Items.Add(TSB_Connect)
        MainToolStrip.Items.Add(New ToolStripSeparator)
        MainToolStrip.Items.Add(TSB_ConnectionStatus)
    End Sub

    Sub LTS_ToolBarClickHandler(e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        ' Compares the clicked item with fixed positions. Index 0 has an empty branch, and clicks
        ' on separators or the status item match no branch, so those clicks do nothing here.
        If (MainToolStrip.Items(0).Equals(e.ClickedItem)) Then
        ElseIf (MainToolStrip.Items(1).Equals(e.ClickedItem)) Then
            LTS_Print(False, Nothing)
        ElseIf (MainToolStrip.Items(2).Equals(e.ClickedItem)) Then
            LTS_PrintPreview()
        ElseIf (MainToolStrip.Items(4).Equals(e.ClickedItem)) Then
            ' The item at index 4 opens frmOTR700VI only while connected; otherwise the click is
            ' ignored.
            If (Connection.Connected = False) Then
                Exit Sub
            End If
            'This button writes the OTR-700 VI data files that need to be processed.
            frmOTR700VI.Show()
        End If
    End Sub


    '=====================================Treeview 1 Events=====================================
    Sub LTS_TreeViewDoubleClick()

    End Sub

    Sub LTS_TreeViewClick()

    End Sub

    '=====================================Cell Click=====================================
    Sub LTS_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        ' A left click toggles one cell's text. A right click selects the whole row and opens the
        ' LTS context menu.
        Select Case e.Button
            Case MouseButtons.Left
                Dim OldText As String
                ' Header clicks report index -1 and are ignored. Columns from 6 on are excluded as
                ' well, so only columns 0 to 5 toggle.
                If (e.RowIndex < 0) Then
                    Exit Sub
                End If
                If (e.ColumnIndex < 0) Then
                    Exit Sub
                End If
                '~Cells range from 0 to 6 = 7 cells.
                If (e.ColumnIndex > 5) Then
                    Exit Sub
                End If
                'Switch Text Fields
                OldText = DataGridView1.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value
                ' Each cell keeps its alternate text in Tag, so swapping Value and Tag means a
                ' second click restores the first display.
                DataGridView1.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Value = DataGridView1.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Tag
                DataGridView1.Rows.Item(e.RowIndex).Cells(e.ColumnIndex).Tag = OldText
            Case MouseButtons.Right

                If (e.RowIndex < 0) Then
                    Exit Sub
                End If
                'Show context menu for collection...
                If (OTDR.Graph.LoadedTraces.Count = 0) Then
                    ' The PrimaryTrace test below overwrites this setting, so in the end the item
                    ' is enabled only when a primary trace exists.
                    LTS_CM_AssociateWithTrace.Enabled = False
                Else
                    LTS_CM_AssociateWithTrace.Enabled = True
                End If
                If (OTDR.Graph.PrimaryTrace Is Nothing) Then
                    LTS_CM_AssociateWithTrace.Enabled = False
                Else
                    LTS_CM_AssociateWithTrace.Enabled = True
                End If

                'Associate With Primary OTDR Trace
                DataGridView1.ClearSelection()
                ' Selecting every cell of the clicked row marks which measurement set the menu
                ' commands act on.
                For Each cell As System.Windows.Forms.DataGridViewCell In DataGridView1.Rows.Item(e.RowIndex).Cells
                    cell.Selected = True
                Next cell
                'Show Context Menu
                LTSContextMenuStrip.Show()
                ' The menu is shown first and then moved to the cursor. With
                ' BoundsSpecified.Location, the 100x100 size arguments are ignored.
                LTSContextMenuStrip.SetBounds(System.Windows.Forms.Cursor.Position.X, System.Windows.Forms.Cursor.Position.Y, 100, 100, BoundsSpecified.Location)
        End Select
    End Sub


    Sub LTSContextMenuStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles LTSContextMenuStrip.Opening
        ' Recomputed every time the menu opens, so the first item's enabled state and caption
        ' follow the current primary trace. The caption also tells the user why the item is
        ' disabled.
        If (OTDR.Graph.PrimaryTrace Is Nothing) Then
            LTSContextMenuStrip.Items(0).Enabled = False
            LTSContextMenuStrip.Items(0).Text = "Associate With Primary Trace (No Trace Loaded)"
        Else
            LTSContextMenuStrip.Items(0).Enabled = True
            LTSContextMenuStrip.Items(0).Text = "Associate With Primary Trace"
        End If
    End Sub

    Sub ViewLinkedLTSDataMenuItem_Click(sender As Object, e As System.EventArgs) Handles ViewLinkedLTSDataMenuItem.Click
    End Sub
    Sub SelectLinkedLTSDataMenuItem_Click(sender As Object, e As System.EventArgs) Handles SelectLinkedLTSDataMenuItem.Click
        ' Does no linking itself; it only tells the user where linking is done.
        MessageBox.Show("To link a previously downloaded loss test set measurement file to this trace file please open the LTS tab, select the file that contains the measurement, right click on the measurement set desired and click the appropriate link to file menu item.", "Notice", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    ''' <summary>
    ''' Swaps Value and Tag, as a left click does, but only in cells whose text contains dBm, nW, uW
    ''' or mW. Because a swap is a toggle, calling this twice brings back the previous texts.
    ''' </summary>
    Sub LTS_SetView_dB()
        For Each Row As DataGridViewRow In DataGridView1.Rows
            For Each Cell As DataGridViewCell In Row.Cells
                If Cell.RowIndex < 0 Then
                    Continue For
                End If
                If Cell.ColumnIndex < 0 Then
                    Continue For
                End If
                ' Empty cells are skipped because the string tests below cannot run on Nothing.
                If Cell.Value Is Nothing Then
                    Continue For
                End If
                ' Value is converted to String here, so non-string cell values go through Visual
                ' Basic's string conversion.
                Dim sVal As String = (Cell.Value)
                ' IndexOf > 0 requires the unit after the first character. "-3.20 dBm" has "dBm"
                ' at index 6 and is swapped, while text that starts with the unit is left alone.
                If (((sVal.IndexOf("dBm") > 0 Or sVal.IndexOf("nW") > 0 Or sVal.IndexOf("uW") > 0) = True) Or (sVal.IndexOf("mW") > 0)) Then
                    'Switch Text Fields
                    Dim Swap_Text As String
                    'We only want to process items that start with a number or a space
                    Swap_Text = DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Value
                    DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Value = DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Tag
                    DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Tag = Swap_Text
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The inverse selection of LTS_SetView_dB: every non-empty cell is swapped except those
    ''' containing "dBm" or "N/A" after the first character. It is also a toggle, not a set.
    ''' </summary>
    Sub LTS_SetView_dBm()
        For Each Row As DataGridViewRow In DataGridView1.Rows
            For Each Cell As DataGridViewCell In Row.Cells
                If Cell.RowIndex < 0 Then
                    Continue For
                End If
                If Cell.ColumnIndex < 0 Then
                    Continue For
                End If
                If Cell.Value Is Nothing Then
                    Continue For
                End If
                Dim sVal As String = (Cell.Value)
                ' Cells with the "N/A" placeholder or a dBm reading keep their text. All other
                ' cells, including labels without units, have their Value and Tag exchanged.
                If (sVal.IndexOf("dBm") > 0) Or (sVal.IndexOf("N/A") > 0) Then
                    Continue For
                End If
                Dim Swap_Text As String
                'We only want to process items that start with a number or a space
                Swap_Text = DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Value
                DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Value = DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Tag
                DataGridView1.Rows.Item(Cell.RowIndex).Cells(Cell.ColumnIndex).Tag = Swap_Text

            Next
        Next
    End Sub
End Class
