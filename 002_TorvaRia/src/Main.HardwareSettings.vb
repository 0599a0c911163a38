' Event handlers on the Main form turn menu clicks, combo-box selections and Enter presses in text
' boxes into Command objects, each built from a numeric code and up to three integer arguments and
' assigned to NextCommand. Typed values are parsed and scaled into 16-bit integers first; a parse
' or range failure is caught, and most boxes are cleared in a Finally block whether or not a
' command was set. A few handlers also keep form state alongside the command: the LTS source
' label, the VFLTimer that alternates two codes through VFLEnabled, pulse-width menu visibility
' driven by OTDR.Range, and paths picked in file or folder dialogs. Where a dialog or warning
' comes first, NextCommand is assigned only after it closes, and a Cancel leaves NextCommand
' untouched.
Imports System.IO
Imports System.Net.Sockets

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The source text is stored in LTS_SourceWL even when LTS_SourceEnabled is False, so the field
    ''' can hold a wavelength that the label does not show.
    ''' </summary>
    Private Sub ToolStripMenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_Source1625.Click
        Me.NextCommand = New Command(144, 1625)
        Me.LTS_SourceWL = "Source: 1625"
        If Me.LTS_SourceEnabled = True Then Me.Label_LTS_Source.Text = Me.LTS_SourceWL
    End Sub

    Private Sub AutocalThisRangeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(165)
    End Sub

    ''' <summary>
    ''' Maps the selected text to command 176 with the wavelength as its argument, and "Disabled" to
    ''' 0. Text matching none of the seven strings sets no command. The other three laser boxes
    ''' below follow the same table with codes 177, 178 and 179.
    ''' </summary>
    Private Sub ToolStripComboBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Laser1ComboBox.SelectedIndexChanged

        If Laser1ComboBox.Text = "Disabled" Then
            Me.NextCommand = New Command(176, 0)
        ElseIf Laser1ComboBox.Text = "850" Then
            Me.NextCommand = New Command(176, 850)
        ElseIf Laser1ComboBox.Text = "1300" Then
            Me.NextCommand = New Command(176, 1300)
        ElseIf Laser1ComboBox.Text = "1310" Then
            Me.NextCommand = New Command(176, 1310)
        ElseIf Laser1ComboBox.Text = "1490" Then
            Me.NextCommand = New Command(176, 1490)
        ElseIf Laser1ComboBox.Text = "1550" Then
            Me.NextCommand = New Command(176, 1550)
        ElseIf Laser1ComboBox.Text = "1625" Then
            Me.NextCommand = New Command(176, 1625)
        End If

    End Sub

    Private Sub ToolStripComboBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Laser2ComboBox.SelectedIndexChanged

        If Laser2ComboBox.Text = "Disabled" Then
            Me.NextCommand = New Command(177, 0)
        ElseIf Laser2ComboBox.Text = "850" Then
            Me.NextCommand = New Command(177, 850)
        ElseIf Laser2ComboBox.Text = "1300" Then
            Me.NextCommand = New Command(177, 1300)
        ElseIf Laser2ComboBox.Text = "1310" Then
            Me.NextCommand = New Command(177, 1310)
        ElseIf Laser2ComboBox.Text = "1490" Then
            Me.NextCommand = New Command(177, 1490)
        ElseIf Laser2ComboBox.Text = "1550" Then
            Me.NextCommand = New Command(177, 1550)
        ElseIf Laser2ComboBox.Text = "1625" Then
            Me.NextCommand = New Command(177, 1625)
        End If

    End Sub

    Private Sub ToolStripComboBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Laser3ComboBox.SelectedIndexChanged

        If Laser3ComboBox.Text = "Disabled" Then
            Me.NextCommand = New Command(178, 0)
        ElseIf Laser3ComboBox.Text = "850" Then
            Me.NextCommand = New Command(178, 850)
        ElseIf Laser3ComboBox.Text = "1300" Then
            Me.NextCommand = New Command(178, 1300)
        ElseIf Laser3ComboBox.Text = "1310" Then
            Me.NextCommand = New Command(178, 1310)
        ElseIf Laser3ComboBox.Text = "1490" Then
            Me.NextCommand = New Command(178, 1490)
        ElseIf Laser3ComboBox.Text = "1550" Then
            Me.NextCommand = New Command(178, 1550)
        ElseIf Laser3ComboBox.Text = "1625" Then
            Me.NextCommand = New Command(178, 1625)
        End If

    End Sub

    Private Sub ToolStripComboBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Laser4ComboBox.SelectedIndexChanged

        If Laser4ComboBox.Text = "Disabled" Then
            Me.NextCommand = New Command(179, 0)
        ElseIf Laser4ComboBox.Text = "850" Then
            Me.NextCommand = New Command(179, 850)
        ElseIf Laser4ComboBox.Text = "1300" Then
            Me.NextCommand = New Command(179, 1300)
        ElseIf Laser4ComboBox.Text = "1310" Then
            Me.NextCommand = New Command(179, 1310)
        ElseIf Laser4ComboBox.Text = "1490" Then
            Me.NextCommand = New Command(179, 1490)
        ElseIf Laser4ComboBox.Text = "1550" Then
            Me.NextCommand = New Command(179, 1550)
        ElseIf Laser4ComboBox.Text = "1625" Then
            Me.NextCommand = New Command(179, 1625)
        End If

    End Sub

    ''' <summary>
    ''' Converts an IOR typed with three decimals into an unsigned integer in thousandths. Only
    ''' Enter does anything; other keys leave the box alone.
    ''' </summary>
    Private Sub ToolStripTextBox2_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Enter Then
            Try
                Dim iorSelect As Double = Convert.ToDouble(Me.IORTextBox.Text)
                Dim ior32 As UInt16

                ' Example: "1.4682" gives 1468.2, which Convert.ToUInt16 rounds to 1468. A
                ' negative IOR, or one above 65.535, throws OverflowException and no command is
                ' set.
                ior32 = Convert.ToUInt16(iorSelect * 1000.0)


                Me.NextCommand = New Command(112, CInt(ior32))
            Catch ex As Exception
                MessageBox.Show("Selected IOR is invalid, no change was made", _
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Runs on success and failure alike, so the box is always emptied after Enter.
                Me.IORTextBox.Text = ""
            End Try
        End If

    End Sub

    ''' <summary>
    ''' The warning is modal with only an OK button, so command 181 is assigned only after the user
    ''' dismisses it. The low-gain handler below does the same with code 182.
    ''' </summary>
    Private Sub HighGainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_CalHighGain.Click
        MessageBox.Show("Please cap the detector.", "Warning", MessageBoxButtons.OK, _
                                    MessageBoxIcon.Warning)
        Me.NextCommand = New Command(181)
    End Sub

    Private Sub LowGainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_CalLowGain.Click
        MessageBox.Show("Please cap the detector.", "Warning", MessageBoxButtons.OK, _
                            MessageBoxIcon.Warning)
        Me.NextCommand = New Command(182)
    End Sub


    ''' <summary>
    ''' The six PM buttons all use command 145 and differ only in the wavelength argument.
    ''' </summary>
    Private Sub ToolStripMenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_PM850.Click
        Me.NextCommand = New Command(145, 850)
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_PM1300.Click
        Me.NextCommand = New Command(145, 1300)
    End Sub

    Private Sub ToolStripMenuItem17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_PM1310.Click
        Me.NextCommand = New Command(145, 1310)
    End Sub

    Private Sub ToolStripMenuItem18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_PM1490.Click
        Me.NextCommand = New Command(145, 1490)
    End Sub

    Private Sub ToolStripMenuItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_PM1550.Click
        Me.NextCommand = New Command(145, 1550)
    End Sub

    Private Sub ToolStripMenuItem20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LTS_PM1625.Click
        Me.NextCommand = New Command(145, 1625)
    End Sub

    ''' <summary>
    ''' Same conversion and wavelength dispatch as LTSOffset_Click below, but reading
    ''' PMOffsetTextBox.
    ''' </summary>
    Private Sub ToolStripTextBox6_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Enter Then
            Try

                Dim pmoff As Double = Convert.ToDouble(Me.PMOffsetTextBox.Text)
                Dim pmoff16 As Int16
                Dim pmoff16u As UInt16
                ' Offsets are sent in hundredths. Convert.ToInt16 rounds and throws
                ' OverflowException above 327.67 or below -327.68, which shows the error message.
                pmoff16 = Convert.ToInt16(pmoff * 100)
                ' 32000 is an Integer, so the sum is computed in Integer before the UInt16
                ' conversion. Example: -1.25 gives -125 and 31875. 0 gives 32000. An offset below
                ' -320.00 makes the sum negative, the conversion throws, and the error message
                ' appears.
                pmoff16u = CType((32000 + pmoff16), UInt16)

                'The +32000 was added to offset for sign-bit.  In the cmd code need to -32000 and type cast to int16.
                'The value sent will range + - 327.00

                If OTDR.LTSPMWL = 850 Then
                    ' Each branch passes the wavelength it just matched. If OTDR.LTSPMWL holds any
                    ' other value, no command is set, yet the Finally block still clears the box.
                    Me.NextCommand = New Command(183, 850, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1300 Then
                    Me.NextCommand = New Command(183, 1300, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1310 Then
                    Me.NextCommand = New Command(183, 1310, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1490 Then
                    Me.NextCommand = New Command(183, 1490, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1550 Then
                    Me.NextCommand = New Command(183, 1550, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1625 Then
                    Me.NextCommand = New Command(183, 1625, pmoff16u)
                End If

            Catch ex As Exception
                MessageBox.Show("Value entered is not a valid power offset.", _
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.PMOffsetTextBox.Text = ""
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Duplicates the PMOffsetTextBox handler for TextBox_LTS_Offset, including the offset-by-32000
    ''' encoding and the six-wavelength check on OTDR.LTSPMWL.
    ''' </summary>
    Private Sub LTSOffset_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox_LTS_Offset.KeyDown

        If e.KeyCode = Keys.Enter Then
            Try

                Dim pmoff As Double = Convert.ToDouble(Me.TextBox_LTS_Offset.Text)
                Dim pmoff16 As Int16
                Dim pmoff16u As UInt16
                pmoff16 = Convert.ToInt16(pmoff * 100)
                pmoff16u = CType((32000 + pmoff16), UInt16)

                'The +32000 was added to offset for sign-bit.  In the cmd code need to -32000 and type cast to int16.
                'The value sent will range + - 327.00

                If OTDR.LTSPMWL = 850 Then
                    Me.NextCommand = New Command(183, 850, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1300 Then
                    Me.NextCommand = New Command(183, 1300, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1310 Then
                    Me.NextCommand = New Command(183, 1310, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1490 Then
                    Me.NextCommand = New Command(183, 1490, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1550 Then
                    Me.NextCommand = New Command(183, 1550, pmoff16u)
                ElseIf OTDR.LTSPMWL = 1625 Then
                    Me.NextCommand = New Command(183, 1625, pmoff16u)
                End If

            Catch ex As Exception
                MessageBox.Show("Value entered is not a valid power offset.", _
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.TextBox_LTS_Offset.Text = ""
            End Try
        End If
    End Sub


    Private Sub EnableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The timer is stopped so that a later tick cannot replace this steady on or off command
        ' with the alternating one.
        Me.NextCommand = New Command(128)
        Me.VFLTimer.Enabled = False
    End Sub

    Private Sub DisableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(129)
        Me.VFLTimer.Enabled = False
    End Sub

    Private Sub PulseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Starting the timer hands control to VFLTimer_Tick, which alternates commands 128 and 129
        ' on every tick until Enable or Disable stops it.
        Me.VFLTimer.Enabled = True
    End Sub


    ''' <summary>
    ''' Command 80 is set only when the user confirms the dialog. The chosen name stays in
    ''' SaveFileDialog1.FileName, and this handler copies it nowhere else.
    ''' </summary>
    Private Sub SaveFileToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.SaveFileDialog1.Filter = "RxT Trace Files|*.rxt"
        Me.SaveFileDialog1.InitialDirectory = Application.StartupPath()
        ' show the dialog
        If Me.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.NextCommand = New Command(80)
        End If
    End Sub


    Private Sub LoadFileToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.OpenFileDialog1.Filter = "RxT Trace Files|*.rxt"
        Me.OpenFileDialog1.InitialDirectory = Application.StartupPath()
        ' Clearing FileName keeps the previous selection from being pre-filled. The dual-load
        ' handler below shares OpenFileDialog1 and differs only in setting command 82 instead of
        ' 81.
        Me.OpenFileDialog1.FileName = ""
        ' show the dialog
        If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.NextCommand = New Command(81)
        End If

    End Sub

    Private Sub LoadDualToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.OpenFileDialog1.Filter = "RxT Trace Files|*.rxt"
        Me.OpenFileDialog1.InitialDirectory = Application.StartupPath()
        Me.OpenFileDialog1.FileName = ""
        ' show the dialog
        If Me.OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.NextCommand = New Command(82)
        End If
    End Sub

    ''' <summary>
    ''' Toggles on VFLEnabled. If it is True, the tick sends 129 and sets it False; the next tick
    ''' sends 128 and sets it True. VFLEnabled is not reset when pulsing starts, so the first tick
    ''' depends on its last value.
    ''' </summary>
    Private Sub VFLTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.VFLEnabled = True Then
            Me.NextCommand = New Command(129)
            Me.VFLEnabled = False
        Else
            Me.NextCommand = New Command(128)
            Me.VFLEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' One handler serves three boxes. Only the box that raised the event is parsed, and the other
    ''' two offsets go out as 0. Example: "-15" entered in LSAP1OffsetTextBox gives command 113 with
    ''' 0, -15, 0.
    ''' </summary>
    Private Sub LSAOffsetTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LSAP0OffsetTextBox.KeyDown, LSAP1OffsetTextBox.KeyDown, LSAP2OffsetTextBox.KeyDown

        If e.KeyCode = Keys.Enter Then
            Try
                Dim lsao0, lsao1, lsao2 As Int16
                lsao0 = 0 : lsao1 = 0 : lsao2 = 0
                If Me.LSAP0OffsetTextBox.Equals(sender) Then
                    ' Convert.ToInt16 accepts whole numbers from -32768 to 32767. Empty text,
                    ' decimals or out-of-range values throw, and the empty Catch then sets no
                    ' command and shows no message.
                    lsao0 = Convert.ToInt16(Me.LSAP0OffsetTextBox.Text)
                ElseIf Me.LSAP1OffsetTextBox.Equals(sender) Then
                    lsao1 = Convert.ToInt16(Me.LSAP1OffsetTextBox.Text)
                ElseIf Me.LSAP2OffsetTextBox.Equals(sender) Then
                    lsao2 = Convert.ToInt16(Me.LSAP2OffsetTextBox.Text)
                End If
                Me.NextCommand = New Command(113, CInt(lsao0), CInt(lsao1), CInt(lsao2))
            Catch ex As Exception
            Finally
                ' All three boxes are cleared, not just the sender, so a value typed into another
                ' box is also discarded.
                Me.LSAP0OffsetTextBox.Text = ""
                Me.LSAP1OffsetTextBox.Text = ""
                Me.LSAP2OffsetTextBox.Text = ""
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The synthetic Enter goes through the full KeyDown path, so a click parses and sends the
    ''' sender's text and then empties all three boxes.
    ''' </summary>
    Private Sub LSAOffsetTextBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LSAP0OffsetTextBox.Click, LSAP1OffsetTextBox.Click, LSAP2OffsetTextBox.Click
        ' Under Mono, Enter in a box the pointer has selected clicks the box and closes the menu
        ' before KeyDown runs, so the click stands for that Enter.
        LSAOffsetTextBox_KeyDown(sender, New KeyEventArgs(Keys.Enter))
    End Sub

    Private Sub AutoRangeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(116)
    End Sub

    Private Sub SPIDebugToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(192)
    End Sub

    Private Sub SPIDebugDisableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(193)
    End Sub

    Private Sub SetContinuousRunModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(206)
    End Sub

    Private Sub SetSingleBurstModeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(207)
    End Sub

    Private Sub ExecuteSingleSequenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExecuteSingleSequenceToolStripMenuItem.Click
        Me.NextCommand = New Command(208)
    End Sub

    Private Sub MhzToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(194)
    End Sub

    Private Sub HzToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.NextCommand = New Command(195)
    End Sub

    Private Sub EnableToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableToolStripMenuItem1.Click
        Me.NextCommand = New Command(202)
    End Sub

    Private Sub DisableToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableToolStripMenuItem1.Click
        Me.NextCommand = New Command(203)
    End Sub

    Private Sub EnableToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableToolStripMenuItem2.Click
        Me.NextCommand = New Command(204)
    End Sub

    Private Sub DisabledToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisabledToolStripMenuItem.Click
        Me.NextCommand = New Command(205)
    End Sub

    ''' <summary>
    ''' This box and the five KeyDown handlers after it share one pattern: parse a whole number from
    ''' 0 to 65535 and send it with its own code, 196 through 201. Empty, negative or non-numeric
    ''' text throws, no command is set, no message is shown, and the box is cleared either way.
    ''' </summary>
    Private Sub ToolStripTextBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox1.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim offset As UInt16 = Convert.ToUInt16(Me.ToolStripTextBox1.Text)
                Me.NextCommand = New Command(196, CInt(offset))
            Catch ex As Exception
            Finally
                Me.ToolStripTextBox1.Text = ""
            End Try
        End If
    End Sub

    Private Sub ToolStripTextBox2_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox2.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim offset As UInt16 = Convert.ToUInt16(Me.ToolStripTextBox2.Text)
                Me.NextCommand = New Command(197, CInt(offset))
            Catch ex As Exception
            Finally
                Me.ToolStripTextBox2.Text = ""
            End Try
        End If
    End Sub

    Private Sub ToolStripTextBox5_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox5.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim offset As UInt16 = Convert.ToUInt16(Me.ToolStripTextBox5.Text)
                Me.NextCommand = New Command(198, CInt(offset))
            Catch ex As Exception
            Finally
                Me.ToolStripTextBox5.Text = ""
            End Try
        End If
    End Sub

    Private Sub ToolStripTextBox6_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox6.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim offset As UInt16 = Convert.ToUInt16(Me.ToolStripTextBox6.Text)
                Me.NextCommand = New Command(199, CInt(offset))
            Catch ex As Exception
            Finally
                Me.ToolStripTextBox6.Text = ""
            End Try
        End If
    End Sub


    Private Sub ToolStripTextBox3_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox3.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim offset As UInt16 = Convert.ToUInt16(Me.ToolStripTextBox3.Text)
                Me.NextCommand = New Command(200, CInt(offset))
            Catch ex As Exception
            Finally
                Me.ToolStripTextBox3.Text = ""
            End Try
        End If
    End Sub

    Private Sub ToolStripTextBox4_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox4.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim offset As UInt16 = Convert.ToUInt16(Me.ToolStripTextBox4.Text)
                Me.NextCommand = New Command(201, CInt(offset))
            Catch ex As Exception
            Finally
                Me.ToolStripTextBox4.Text = ""
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Unlike the boxes above, this handler has no Finally block, so the text stays in
    ''' ZeroOffsetTextBox after Enter whether or not it parsed. A bad value sets no command and
    ''' shows no message.
    ''' </summary>
    Private Sub ZeroOffsetTextBox_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ZeroOffsetTextBox.KeyDown
        If e.KeyCode = Keys.Enter Then
            Try
                Dim offset As UInt16 = Convert.ToUInt16(Me.ZeroOffsetTextBox.Text)
                Me.NextCommand = New Command(180, CInt(offset))
            Catch ex As Exception

            End Try
        End If


    End Sub

    Private Sub EnableToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableToolStripMenuItem3.Click
        Me.NextCommand = New Command(187)
    End Sub

    Private Sub DisableToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisableToolStripMenuItem2.Click
        Me.NextCommand = New Command(188)
    End Sub

    ''' <summary>
    ''' Wired to DropDownOpening rather than Click, so command 209 is set every time this submenu
    ''' opens, before any item in it is chosen.
    ''' </summary>
    Private Sub ZeroMeterOffsetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZeroMeterOffsetToolStripMenuItem.DropDownOpening
        Me.NextCommand = New Command(209)
    End Sub

    Private Sub KToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KToolStripMenuItem.Click
        ' The four items on this and the next three handlers all send command 210, each with a
        ' different fixed argument: 107, 53, 26 and 13.
        Me.NextCommand = New Command(210, 107)
    End Sub

    Private Sub ToolStripMenuItem3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Me.NextCommand = New Command(210, 53)
    End Sub

    Private Sub KToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KToolStripMenuItem1.Click
        Me.NextCommand = New Command(210, 26)
    End Sub

    Private Sub KToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KToolStripMenuItem2.Click
        Me.NextCommand = New Command(210, 13)
    End Sub

    Private Sub ClearInterlaceOffsetsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearInterlaceOffsetsToolStripMenuItem.Click
        Me.NextCommand = New Command(212)
    End Sub

    ''' <summary>
    ''' Shows only the pulse-width items allowed for the current OTDR.Range before the submenu
    ''' appears. Range 1 shows Ns5 to Ns100, 4 shows Ns10 to Ns1000, 16 shows Ns30 to Ns3000, 64
    ''' shows Ns300 to Ns20000, and 128 or 255 shows Ns1000 to Ns20000. Any other value shows all
    ''' nine items.
    ''' </summary>
    Private Sub SetPulseWidthToolStripMenuItem_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetPulseWidthToolStripMenuItem.DropDownOpening
        If Me.OTDR.Range = 1 Then
            Me.Ns5ToolStripMenuItem.Visible = True
            Me.Ns10ToolStripMenuItem1.Visible = True
            Me.Ns30ToolStripMenuItem2.Visible = True
            Me.Ns100ToolStripMenuItem3.Visible = True
            Me.Ns300ToolStripMenuItem4.Visible = False
            Me.Ns1000ToolStripMenuItem5.Visible = False
            Me.Ns3000ToolStripMenuItem6.Visible = False
            Me.Ns10000ToolStripMenuItem7.Visible = False
            Me.Ns20000ToolStripMenuItem8.Visible = False
        ElseIf Me.OTDR.Range = 4 Then
            Me.Ns5ToolStripMenuItem.Visible = False
            Me.Ns10ToolStripMenuItem1.Visible = True
            Me.Ns30ToolStripMenuItem2.Visible = True
            Me.Ns100ToolStripMenuItem3.Visible = True
            Me.Ns300ToolStripMenuItem4.Visible = True
            Me.Ns1000ToolStripMenuItem5.Visible = True
            Me.Ns3000ToolStripMenuItem6.Visible = False
            Me.Ns10000ToolStripMenuItem7.Visible = False
            Me.Ns20000ToolStripMenuItem8.Visible = False
        ElseIf Me.OTDR.Range = 16 Then
            Me.Ns5ToolStripMenuItem.Visible = False
            Me.Ns10ToolStripMenuItem1.Visible = False
            Me.Ns30ToolStripMenuItem2.Visible = True
            Me.Ns100ToolStripMenuItem3.Visible = True
            Me.Ns300ToolStripMenuItem4.Visible = True
            Me.Ns1000ToolStripMenuItem5.Visible = True
            Me.Ns3000ToolStripMenuItem6.Visible = True
            Me.Ns10000ToolStripMenuItem7.Visible = False
            Me.Ns20000ToolStripMenuItem8.Visible = False
        ElseIf Me.OTDR.Range = 64 Then
            Me.Ns5ToolStripMenuItem.Visible = False
            Me.Ns10ToolStripMenuItem1.Visible = False
            Me.Ns30ToolStripMenuItem2.Visible = False
            Me.Ns100ToolStripMenuItem3.Visible = False
            Me.Ns300ToolStripMenuItem4.Visible = True
            Me.Ns1000ToolStripMenuItem5.Visible = True
            Me.Ns3000ToolStripMenuItem6.Visible = True
            Me.Ns10000ToolStripMenuItem7.Visible = True
            Me.Ns20000ToolStripMenuItem8.Visible = True
        ElseIf Me.OTDR.Range = 255 Or Me.OTDR.Range = 128 Then
            Me.Ns5ToolStripMenuItem.Visible = False
            Me.Ns10ToolStripMenuItem1.Visible = False
            Me.Ns30ToolStripMenuItem2.Visible = False
            Me.Ns100ToolStripMenuItem3.Visible = False
            Me.Ns300ToolStripMenuItem4.Visible = False
            Me.Ns1000ToolStripMenuItem5.Visible = True
            Me.Ns3000ToolStripMenuItem6.Visible = True
            Me.Ns10000ToolStripMenuItem7.Visible = True
            Me.Ns20000ToolStripMenuItem8.Visible = True
        Else
            Me.Ns5ToolStripMenuItem.Visible = True
            Me.Ns10ToolStripMenuItem1.Visible = True
            Me.Ns30ToolStripMenuItem2.Visible = True
            Me.Ns100ToolStripMenuItem3.Visible = True
            Me.Ns300ToolStripMenuItem4.Visible = True
            Me.Ns1000ToolStripMenuItem5.Visible = True
            Me.Ns3000ToolStripMenuItem6.Visible = True
            Me.Ns10000ToolStripMenuItem7.Visible = True
            Me.Ns20000ToolStripMenuItem8.Visible = True
        End If
    End Sub

    Private Sub ToolStripMenuItem22_DropDownOpening(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.IORTextBox.Text = Me.OTDR.IOR.ToString()
    End Sub

    Private Sub AutocalAllRangesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutocalAllRangesToolStripMenuItem.Click
        Me.NextCommand = New Command(166)
    End Sub

    Private Sub AutoInterlaceCalThisRangeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoInterlaceCalThisRangeToolStripMenuItem.Click
        Me.NextCommand = New Command(167)
    End Sub

    Private Sub AutoInterlaceCalAllRangesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoInterlaceCalAllRangesToolStripMenuItem.Click
        Me.NextCommand = New Command(168)
    End Sub

    Private Sub ShowInitialSetupScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowInitialSetupScreenToolStripMenuItem.Click
        ' The flag is set before the command is assigned, so it is already True by the time
        ' NextCommand holds code 5.
        Me.UpdateSetupFlag = True
        Me.NextCommand = New Command(5)
    End Sub

    Private Sub ExportCSVDataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.SaveFileDialog1.Filter = "CSV Data Files|*.csv"
        Me.SaveFileDialog1.InitialDirectory = Application.StartupPath()
        ' show the dialog
        If Me.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' The path is stored only on OK. Cancel leaves both ExportCSVFilePath and NextCommand
            ' as they were.
            Me.ExportCSVFilePath = Me.SaveFileDialog1.FileName
            Me.NextCommand = New Command(215)
        End If
    End Sub

    ''' <summary>
    ''' Runs three checks before starting: the folder dialog must not be cancelled, the selected
    ''' path must exist, and the fiber prompt must be confirmed. Directory.Exists returns False for
    ''' an empty path, so confirming with no folder chosen reaches the error message. The chosen
    ''' folder stays in FolderBrowserDialog1.SelectedPath and is not copied elsewhere here.
    ''' </summary>
    Private Sub AutoCalAllDocumentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoCalAllDocumentToolStripMenuItem.Click
        Me.FolderBrowserDialog1.Description = "Please select a directory to save traces to."
        Dim res As System.Windows.Forms.DialogResult
        res = Me.FolderBrowserDialog1.ShowDialog()

        If (res = Windows.Forms.DialogResult.Cancel) Then
            Return
        End If

        If (Directory.Exists(Me.FolderBrowserDialog1.SelectedPath) = False) Then
            MessageBox.Show("Selected directory is not valid.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        res = MessageBox.Show("Please connect ~1km (short) fiber to both SM and MM ports BEFORE" + _
                              " clicking OK to continue.", "Attention!", MessageBoxButtons.OKCancel, _
                              MessageBoxIcon.Exclamation)


        If (res = Windows.Forms.DialogResult.Cancel) Then
            Return
        End If

        ' SET FULL AUTO MODE
        FullAutoMode = 1
        ' Sends the same code 166 as AutocalAllRangesToolStripMenuItem_Click. The only difference
        ' on this path is that FullAutoMode is set to 1 first.
        Me.NextCommand = New Command(166)


    End Sub

End Class
