''' <summary>
''' Edits the pass/fail limits of the main window's primary trace and writes them back to one or
''' more trace files. Init fills the check boxes and text boxes from one of three sources: a named
''' test standard, the trace's trend data, or its own thresholds. The programmaticInput flag
''' silences the change handlers while Init does this. A hand edit switches the preset combo to
''' "Custom" and re-checks that one box against its range, while picking a preset runs Init again.
''' Each of the three apply buttons runs VerifyAll first, then calls ApplyToTrace on the primary
''' trace, on every listed file, or on the selected files, and each trace passes through
''' ApplyToTrace, which saves it.
''' </summary>
Public Class Form_Threshold_Editor

    Private Standard As frmMain.TestStandardClass
    Private SpliceLoss As String
    Private ConnectorLoss As String
    Private Reflectance As String
    Private Attenuation As String
    Private SystemORL As String
    Private IntegratedORL As String
    Private LinkLoss As String
    Private LinkLength As String
    Private EOF As String

    ''' <summary>
    ''' True only while code itself writes to the controls. Every TextChanged, CheckedChanged and
    ''' SelectedValueChanged handler exits early while it is set, so filling the form neither marks
    ''' it "Custom" nor calls Init again from inside Init.
    ''' </summary>
    Private programmaticInput As Boolean = False

    ''' <summary>
    ''' Puts all seven limits into the unchecked, disabled and empty state, unchecks EOF and selects
    ''' "Custom". Empty text is harmless here because Verify_Generic passes any disabled box without
    ''' parsing it. The only caller is Init, after it has set programmaticInput; without the flag,
    ''' the combo write below would re-enter Init through the preset handler.
    ''' </summary>
    Private Sub Clear()

        TextBox_SpliceLoss.Enabled = False
        TextBox_ConnectorLoss.Enabled = False
        TextBox_Reflectance.Enabled = False
        TextBox_Attenuation.Enabled = False
        TextBox_LinkLength.Enabled = False
        TextBox_LinkLoss.Enabled = False
        TextBox_SystemORL.Enabled = False

        CheckBox_SpliceLoss.Checked = False
        CheckBox_ConnectorLoss.Checked = False
        CheckBox_Reflectance.Checked = False
        CheckBox_Attenuation.Checked = False
        CheckBox_LinkLength.Checked = False
        CheckBox_LinkLoss.Checked = False
        CheckBox_SystemORL.Checked = False

        CheckBox_EOF.Checked = False

        TextBox_SpliceLoss.Text = ""
        TextBox_ConnectorLoss.Text = ""
        TextBox_Reflectance.Text = ""
        TextBox_Attenuation.Text = ""
        TextBox_LinkLength.Text = ""
        TextBox_LinkLoss.Text = ""
        TextBox_SystemORL.Text = ""

        ComboBox_Presets.SelectedItem = "Custom"

    End Sub
    ''' <summary>
    ''' Loads one of three sources. With a standard, wavelength-specific attenuation and link loss
    ''' come in along with splice loss, connector loss and length. Without one, a trend file
    ''' supplies its trend maxima and the trace's reflectance. Any other file supplies its
    ''' thresholds for splice, connector, reflectance, System ORL and link loss. Limits a source
    ''' does not supply stay cleared, for example System ORL under a standard. VerifyAll runs last,
    ''' after the flag is lowered, so bad stored values show in red at once.
    ''' </summary>
    Private Sub Init(Thresholds As OTDR_Trace_Class.OTDR_Trace_Thresholds, Standard As frmMain.TestStandardClass)

        ' Raised before Clear, because Clear and every control write below would otherwise fire
        ' the handlers and recurse into Init.
        programmaticInput = True


        Clear()

        If Standard IsNot Nothing Then

            ' The combo shows the standard only if Standard.Name equals one of its items;
            ' GetTestStandardFromName maps the same texts back.
            ComboBox_Presets.SelectedItem = Standard.Name

            ' The wavelength must equal one of the six tested values exactly. A trace at 1550000
            ' takes only the At1550 limits. A trace at any wavelength outside these six gets no
            ' attenuation or link loss limit, and those boxes stay unchecked from Clear.
            If frmMain.OTDR.Graph.PrimaryTrace.WavelengthInPicometers = 850000 Then
                If Standard.maxAttenuationAt850.Enabled Then
                    CheckBox_Attenuation.Checked = True
                    TextBox_Attenuation.Enabled = True
                    TextBox_Attenuation.Text = Standard.maxAttenuationAt850.Value.ToString("f2")
                End If
                If Standard.maxLinkLossAt850.Enabled Then
                    CheckBox_LinkLoss.Checked = True
                    TextBox_LinkLoss.Enabled = True
                    TextBox_LinkLoss.Text = Standard.maxLinkLossAt850.Value.ToString("f2")
                End If
            End If
            If frmMain.OTDR.Graph.PrimaryTrace.WavelengthInPicometers = 1300000 Then
                If Standard.maxAttenuationAt1300.Enabled Then
                    CheckBox_Attenuation.Checked = True
                    TextBox_Attenuation.Enabled = True
                    TextBox_Attenuation.Text = Standard.maxAttenuationAt1300.Value.ToString("f2")
                End If
                If Standard.maxLinkLossAt1300.Enabled Then
                    CheckBox_LinkLoss.Checked = True
                    TextBox_LinkLoss.Enabled = True
                    TextBox_LinkLoss.Text = Standard.maxLinkLossAt1300.Value.ToString("f2")
                End If
            End If
            If frmMain.OTDR.Graph.PrimaryTrace.WavelengthInPicometers = 1310000 Then
                If Standard.maxAttenuationAt1310.Enabled Then
                    CheckBox_Attenuation.Checked = True
                    TextBox_Attenuation.Enabled = True
                    TextBox_Attenuation.Text = Standard.maxAttenuationAt1310.Value.ToString("f2")
                End If
                If Standard.maxLinkLossAt1310.Enabled Then
                    CheckBox_LinkLoss.Checked = True
                    TextBox_LinkLoss.Enabled = True
                    TextBox_LinkLoss.Text = Standard.maxLinkLossAt1310.Value.ToString("f2")
                End If
            End If
            If frmMain.OTDR.Graph.PrimaryTrace.WavelengthInPicometers = 1490000 Then
                If Standard.maxAttenuationAt1490.Enabled Then
                    CheckBox_Attenuation.Checked = True
                    TextBox_Attenuation.Enabled = True
                    TextBox_Attenuation.Text = Standard.maxAttenuationAt1490.Value.ToString("f2")
                End If
                If Standard.maxLinkLossAt1490.Enabled Then
                    CheckBox_LinkLoss.Checked = True
                    TextBox_LinkLoss.Enabled = True
                    TextBox_LinkLoss.Text = Standard.maxLinkLossAt1490.Value.ToString("f2")
                End If
            End If
            If frmMain.OTDR.Graph.PrimaryTrace.WavelengthInPicometers = 1550000 Then
                If Standard.maxAttenuationAt1550.Enabled Then
                    CheckBox_Attenuation.Checked = True
                    TextBox_Attenuation.Enabled = True
                    TextBox_Attenuation.Text = Standard.maxAttenuationAt1550.Value.ToString("f2")
                End If
                If Standard.maxLinkLossAt1550.Enabled Then
                    CheckBox_LinkLoss.Checked = True
                    TextBox_LinkLoss.Enabled = True
                    TextBox_LinkLoss.Text = Standard.maxLinkLossAt1550.Value.ToString("f2")
                End If
            End If
            If frmMain.OTDR.Graph.PrimaryTrace.WavelengthInPicometers = 1625000 Then
                If Standard.maxAttenuationAt1625.Enabled Then
                    CheckBox_Attenuation.Checked = True
                    TextBox_Attenuation.Enabled = True
                    TextBox_Attenuation.Text = Standard.maxAttenuationAt1625.Value.ToString("f2")
                End If
                If Standard.maxLinkLossAt1625.Enabled Then
                    CheckBox_LinkLoss.Checked = True
                    TextBox_LinkLoss.Enabled = True
                    TextBox_LinkLoss.Text = Standard.maxLinkLossAt1625.Value.ToString("f2")
                End If
            End If
            ' Splice loss, connector loss and length apply whatever the wavelength. Reflectance
            ' and System ORL are never filled from a standard, so they stay unchecked in this
            ' branch.
            If Standard.maxSpliceLoss.Enabled Then
                CheckBox_SpliceLoss.Checked = True
                TextBox_SpliceLoss.Enabled = True
                TextBox_SpliceLoss.Text = Standard.maxSpliceLoss.Value.ToString("f2")
            End If
            If Standard.maxConnectorLoss.Enabled Then
                CheckBox_ConnectorLoss.Checked = True
                TextBox_ConnectorLoss.Enabled = True
                TextBox_ConnectorLoss.Text = Standard.maxConnectorLoss.Value.ToString("f2")
            End If
            If Standard.maxLength.Enabled Then
                CheckBox_LinkLength.Checked = True
                TextBox_LinkLength.Enabled = True
                TextBox_LinkLength.Text = Standard.maxLength.Value.ToString("f2")
            End If


            ' The EOF flag and its label come from the trace's own thresholds even when a standard
            ' drives the other limits.
            CheckBox_EOF.Checked = Thresholds.EOF.Enabled And Thresholds.EOF.Valid

            ' The label always shows the stored value, even when EOF is off; a value of 3 reads
            ' "End of Fiber Loss > 3.00".
            Label_EOF_Thresh.Text = "End of Fiber Loss > " & Thresholds.EOF.Value.ToString("f2")

        Else

            ' Trend files keep their limits in TrendData, and only enabled limits get text. A
            ' disabled limit keeps the empty text from Clear.
            If frmMain.OTDR.Graph.PrimaryTrace.TrendData.TrendFile Then

                If frmMain.OTDR.Graph.PrimaryTrace.TrendData.SpliceLossEnabled Then
                    TextBox_SpliceLoss.Text = frmMain.OTDR.Graph.PrimaryTrace.TrendData.SpliceLossMax.ToString("f2")
                    TextBox_SpliceLoss.Enabled = True
                    CheckBox_SpliceLoss.Checked = True
                End If
                If frmMain.OTDR.Graph.PrimaryTrace.TrendData.ConnectorLossEnabled Then
                    TextBox_ConnectorLoss.Text = frmMain.OTDR.Graph.PrimaryTrace.TrendData.ConnectorLossMax.ToString("f2")
                    TextBox_ConnectorLoss.Enabled = True
                    CheckBox_ConnectorLoss.Checked = True
                End If
                If frmMain.OTDR.Graph.PrimaryTrace.TrendData.LengthEnabled Then
                    TextBox_LinkLength.Text = frmMain.OTDR.Graph.PrimaryTrace.TrendData.LengthMax.ToString("f2")
                    TextBox_LinkLength.Enabled = True
                    CheckBox_LinkLength.Checked = True
                End If
                If frmMain.OTDR.Graph.PrimaryTrace.TrendData.LinkLossEnabled Then
                    TextBox_LinkLoss.Text = frmMain.OTDR.Graph.PrimaryTrace.TrendData.LinkLossMax.ToString("f2")
                    TextBox_LinkLoss.Enabled = True
                    CheckBox_LinkLoss.Checked = True
                End If
                If frmMain.OTDR.Graph.PrimaryTrace.TrendData.AttenuationEnabled Then
                    TextBox_Attenuation.Text = frmMain.OTDR.Graph.PrimaryTrace.TrendData.AttenuationMax.ToString("f2")
                    TextBox_Attenuation.Enabled = True
                    CheckBox_Attenuation.Checked = True
                End If
                If frmMain.OTDR.Graph.PrimaryTrace.TrendData.SystemORLEnabled Then
                    TextBox_SystemORL.Text = frmMain.OTDR.Graph.PrimaryTrace.TrendData.SystemORLMax.ToString("f2")
                    TextBox_SystemORL.Enabled = True
                    CheckBox_SystemORL.Checked = True
                End If
                ' Reflectance is the one limit read from Thresholds in a trend file, the same
                ' place ApplyToTrace writes it for trend files.
                If Thresholds.Reflectance.Enabled Then
                    TextBox_Reflectance.Text = Thresholds.Reflectance.Value.ToString("f2")
                    TextBox_Reflectance.Enabled = True
                    CheckBox_Reflectance.Checked = True
                End If
                CheckBox_EOF.Checked = Thresholds.EOF.Enabled And Thresholds.EOF.Valid

                Label_EOF_Thresh.Text = "End of Fiber Loss > " & Thresholds.EOF.Value.ToString("f2")

            Else

                ' Text is filled even for limits that end up disabled, so checking the box later
                ' shows the stored value instead of an empty field. Attenuation and link length
                ' are not set here and stay empty.
                TextBox_SpliceLoss.Text = Thresholds.SpliceLoss.Value.ToString("f2")
                TextBox_ConnectorLoss.Text = Thresholds.ConnectorLoss.Value.ToString("f2")
                TextBox_Reflectance.Text = Thresholds.Reflectance.Value.ToString("f2")

                TextBox_SystemORL.Text = Thresholds.SystemORL.Value.ToString("f2")
                TextBox_LinkLoss.Text = Thresholds.LinkLoss.Value.ToString("f2")

                Label_EOF_Thresh.Text = "End of Fiber Loss > " & Thresholds.EOF.Value.ToString("f2")


                ' A limit shows as active only when it is both Enabled and Valid. An Enabled limit
                ' with Valid False ends up unchecked, with its box disabled and skipped by
                ' validation.
                CheckBox_SpliceLoss.Checked = (Thresholds.SpliceLoss.Enabled And Thresholds.SpliceLoss.Valid)
                TextBox_SpliceLoss.Enabled = (Thresholds.SpliceLoss.Enabled And Thresholds.SpliceLoss.Valid)

                CheckBox_ConnectorLoss.Checked = (Thresholds.ConnectorLoss.Enabled And Thresholds.ConnectorLoss.Valid)
                TextBox_ConnectorLoss.Enabled = (Thresholds.ConnectorLoss.Enabled And Thresholds.ConnectorLoss.Valid)

                CheckBox_Reflectance.Checked = (Thresholds.Reflectance.Enabled And Thresholds.Reflectance.Valid)
                TextBox_Reflectance.Enabled = (Thresholds.Reflectance.Enabled And Thresholds.Reflectance.Valid)

                CheckBox_SystemORL.Checked = (Thresholds.SystemORL.Enabled And Thresholds.SystemORL.Valid)
                TextBox_SystemORL.Enabled = (Thresholds.SystemORL.Enabled And Thresholds.SystemORL.Valid)

                CheckBox_LinkLoss.Checked = (Thresholds.LinkLoss.Enabled And Thresholds.LinkLoss.Valid)
                TextBox_LinkLoss.Enabled = (Thresholds.LinkLoss.Enabled And Thresholds.LinkLoss.Valid)

                CheckBox_EOF.Checked = (Thresholds.EOF.Enabled And Thresholds.EOF.Valid)

            End If

        End If

        ' EOF is display only: the user cannot toggle it, and ApplyToTrace does not read it.
        CheckBox_EOF.Enabled = False

        programmaticInput = False

        ' The Boolean result is dropped here; the call is made only to colour invalid enabled
        ' boxes red.
        VerifyAll()

    End Sub
    ''' <summary>
    ''' Every check runs, not just those up to the first failure, so all bad boxes turn red
    ''' together. The result is False if any enabled box fails. The integrated ORL box is not part
    ''' of this check.
    ''' </summary>
    Private Function VerifyAll() As Boolean

        Dim v As Boolean = True

        If Not Verify_SpliceLoss() Then v = False
        If Not Verify_ConnectorLoss() Then v = False
        If Not Verify_Reflectance() Then v = False

        If Not Verify_SystemORL() Then v = False

        If Not Verify_LinkLoss() Then v = False
        If Not Verify_LinkLength() Then v = False
        If Not Verify_Attenuation() Then v = False

        Return v

    End Function
    Private Function Verify_SpliceLoss()
        Return Verify_Generic(TextBox_SpliceLoss, 0, 40)
    End Function
    Private Function Verify_ConnectorLoss()
        Return Verify_Generic(TextBox_ConnectorLoss, 0, 40)
    End Function
    ''' <summary>
    ''' Reflectance uses a negative range from -65 to -30 inclusive, so -45 passes and -20 fails.
    ''' </summary>
    Private Function Verify_Reflectance()
        Return Verify_Generic(TextBox_Reflectance, -65.0, -30)
    End Function
    Private Function Verify_SystemORL()
        ' System ORL accepts 14.5 through 60 inclusive, so 14.4 fails and 14.5 passes.
        Return Verify_Generic(TextBox_SystemORL, 14.5, 60)
    End Function
    Private Function Verify_IntegratedORL()
        Return Verify_Generic(TextBox_IntegratedORL, 25, 60)
    End Function
    Private Function Verify_LinkLoss()
        Return Verify_Generic(TextBox_LinkLoss, 0, 40)
    End Function
    Private Function Verify_LinkLength()
        Return Verify_Generic(TextBox_LinkLength, 0, 250)
    End Function
    Private Function Verify_Attenuation()
        Return Verify_Generic(TextBox_Attenuation, 0, 100)
    End Function
    ''' <summary>
    ''' The colour is reset to black first, so a box that was red turns black once fixed or
    ''' disabled. A disabled box passes without parsing, whatever its text. For an enabled box, the
    ''' text must parse as a Double under the current culture and lie within min..Max inclusive.
    ''' With 0..40, "40" passes while "40.01", "-1" and "" fail.
    ''' </summary>
    Private Function Verify_Generic(ByRef textbox As TextBox, min As Double, Max As Double) As Boolean

        textbox.ForeColor = Color.Black

        If textbox.Enabled = False Then Return True

        Dim temp As Double
        If Not Double.TryParse(textbox.Text, temp) Then
            textbox.ForeColor = Color.Red
            Return False
        Else
            If temp < min Or temp > Max Then
                textbox.ForeColor = Color.Red
                Return False
            Else
                Return True
            End If
        End If

    End Function
    ''' <summary>
    ''' Saves only the primary trace. The path is read before ClearTraces, so the reload does not
    ''' depend on PrimaryTrace afterwards. Reloading from the file makes the display reflect what
    ''' ApplyToTrace saved.
    ''' </summary>
    Private Sub Button_Save_Click(sender As Object, e As EventArgs) Handles Button_Save.Click

        If Not VerifyAll() Then
            MessageBox.Show(My.Resources.str_Fix_errors_before_continuing, My.Resources.str_Invalid_Entry_Detected, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim tData As String

        ApplyToTrace(frmMain.OTDR.Graph.PrimaryTrace)
        frmMain.ThresholdsChanged()

        tData = frmMain.OTDR.Graph.PrimaryTrace.FilePath

        frmMain.ClearTraces()
        frmMain.LoadTelcordiaTraceFromPath(tData)

        Me.Close()

    End Sub
    ''' <summary>
    ''' Applies the current limits to every file in the main list, where each item's Name holds the
    ''' file path. Missing files are gathered into one warning shown after the loop instead of
    ''' stopping it. Pass status and thresholds are refreshed once all files are written.
    ''' </summary>
    Private Sub Button_ApplyToDirectory_Click(sender As Object, e As EventArgs) Handles Button_ApplyToDirectory.Click

        If Not VerifyAll() Then
            MessageBox.Show(My.Resources.str_Fix_errors_before_continuing, My.Resources.str_Invalid_Entry_Detected, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim resp As String = ""

        For Each lvItem As ListViewItem In frmMain.ListView_FileList.Items

            Dim tHeader As String = lvItem.Name

            If Not System.IO.File.Exists(tHeader) Then
                resp &= My.Resources.str_File_not_found & ": " & tHeader & vbNewLine
            Else
                ' A plain string comparison, so the same path written with different casing goes
                ' down the load-from-disk branch. For the primary trace, the object in memory is
                ' updated and saved, so the open trace picks up the limits without a reload.
                If tHeader = frmMain.OTDR.Graph.PrimaryTrace.FilePath Then
                    ApplyToTrace(frmMain.OTDR.Graph.PrimaryTrace)
                Else
                    Dim t As New OTDR_Trace_Class(tHeader)
                    t.Load()
                    ApplyToTrace(t)
                End If
            End If

        Next

        frmMain.FileList_Refresh_PassStatus()
        frmMain.ThresholdsChanged()

        If resp <> "" Then MessageBox.Show(resp, My.Resources.str_File_not_found, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Me.Close()

    End Sub

    ''' <summary>
    ''' Same as applying to the directory, but only for the files selected in the main list. With
    ''' nothing selected, the loop does nothing and the main form is still refreshed before closing.
    ''' </summary>
    Private Sub Button_ApplyToSelected_Click(sender As Object, e As EventArgs) Handles Button_ApplyToSelected.Click

        If Not VerifyAll() Then
            MessageBox.Show(My.Resources.str_Fix_errors_before_continuing, My.Resources.str_Invalid_Entry_Detected, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim resp As String = ""

        For Each lvItem As ListViewItem In frmMain.ListView_FileList.SelectedItems

            Dim tHeader As String = lvItem.Name

            If Not System.IO.File.Exists(tHeader) Then
                resp &= My.Resources.str_File_not_found & ": " & tHeader & vbNewLine
            Else
                If tHeader = frmMain.OTDR.Graph.PrimaryTrace.FilePath Then
                    ApplyToTrace(frmMain.OTDR.Graph.PrimaryTrace)
                Else
                    Dim t As New OTDR_Trace_Class(tHeader)
                    t.Load()
                    ApplyToTrace(t)
                End If
            End If

        Next

        frmMain.FileList_Refresh_PassStatus()
        frmMain.ThresholdsChanged()

        If resp <> "" Then MessageBox.Show(resp, My.Resources.str_File_not_found, MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Me.Close()

    End Sub
    ''' <summary>
    ''' Every limit is first reset to disabled and zero. An unchecked box therefore leaves its limit
    ''' off, rather than keeping an older value from the file. The first combo item takes the custom
    ''' path, and every branch ends in t.Save, so each call writes the file.
    ''' </summary>
    Private Sub ApplyToTrace(ByRef t As OTDR_Trace_Class)

        ' These resets run for every file, including non-trend files and files getting a standard.
        ' So trend maxima and reflectance are always cleared unless the custom trend branch or the
        ' reflectance box sets them again.
        t.TrendData.SpliceLossEnabled = False
        t.TrendData.SpliceLossMax = 0

        t.TrendData.ConnectorLossEnabled = False
        t.TrendData.ConnectorLossMax = 0

        t.Thresholds.Reflectance.Enabled = False
        t.Thresholds.Reflectance.Value = 0

        t.TrendData.LengthEnabled = False
        t.TrendData.LengthMax = 0

        t.TrendData.LinkLossEnabled = False
        t.TrendData.LinkLossMax = 0

        t.TrendData.SystemORLEnabled = False
        t.TrendData.SystemORLMax = 0

        t.TrendData.AttenuationEnabled = False
        t.TrendData.AttenuationMax = 0

        ' The combo text is mapped back through GetTestStandardFromName. An item with no matching
        ' case yields Nothing, which sets TestStandard to Nothing.
        If ComboBox_Presets.SelectedIndex > 0 Then
            t.TestStandard = GetTestStandardFromName(ComboBox_Presets.SelectedItem)

        Else

            ' Trend files keep custom values in their trend data. Other files keep them in the
            ' trace's thresholds, which the dialog shows for them, and TestStandard is left as it
            ' was.
            If t.TrendData.TrendFile Then

                ' A trend file saved with custom limits drops its standard. This matches Init,
                ' which reads the trend maxima only when no standard is set.
                t.TestStandard = Nothing

                If CheckBox_SpliceLoss.Checked Then
                    t.TrendData.SpliceLossEnabled = True
                    ' Parsing cannot fail for a checked box: the check box handlers keep Enabled
                    ' equal to Checked, and VerifyAll has already accepted every enabled box.
                    t.TrendData.SpliceLossMax = Single.Parse(TextBox_SpliceLoss.Text)
                End If

                If CheckBox_ConnectorLoss.Checked Then
                    t.TrendData.ConnectorLossEnabled = True
                    t.TrendData.ConnectorLossMax = Single.Parse(TextBox_ConnectorLoss.Text)
                End If

                If CheckBox_Reflectance.Checked Then
                    t.Thresholds.Reflectance.Enabled = True
                    t.Thresholds.Reflectance.Value = Double.Parse(TextBox_Reflectance.Text)
                End If

                If CheckBox_LinkLength.Checked Then
                    t.TrendData.LengthEnabled = True
                    t.TrendData.LengthMax = Single.Parse(TextBox_LinkLength.Text)
                End If

                If CheckBox_Attenuation.Checked Then
                    t.TrendData.AttenuationEnabled = True
                    t.TrendData.AttenuationMax = Single.Parse(TextBox_Attenuation.Text)
                End If

                If CheckBox_LinkLoss.Checked Then
                    t.TrendData.LinkLossEnabled = True
                    t.TrendData.LinkLossMax = Single.Parse(TextBox_LinkLoss.Text)
                End If

                If CheckBox_SystemORL.Checked Then
                    t.TrendData.SystemORLEnabled = True
                    t.TrendData.SystemORLMax = Single.Parse(TextBox_SystemORL.Text)
                End If

            Else

                ' In non-trend files, only Reflectance gets its Enabled flag set here. The other
                ' four limits get a new Value and keep Enabled as loaded, so checking or
                ' unchecking them does not change their Enabled flag.
                If CheckBox_SpliceLoss.Checked Then t.Thresholds.SpliceLoss.Value = Single.Parse(TextBox_SpliceLoss.Text)
                If CheckBox_ConnectorLoss.Checked Then t.Thresholds.ConnectorLoss.Value = Single.Parse(TextBox_ConnectorLoss.Text)
                If CheckBox_Reflectance.Checked Then
                    t.Thresholds.Reflectance.Enabled = True
                    t.Thresholds.Reflectance.Value = Double.Parse(TextBox_Reflectance.Text)
                End If
                If CheckBox_LinkLoss.Checked Then t.Thresholds.LinkLoss.Value = Single.Parse(TextBox_LinkLoss.Text)
                If CheckBox_SystemORL.Checked Then t.Thresholds.SystemORL.Value = Single.Parse(TextBox_SystemORL.Text)

            End If

        End If

        ' The file is written on every path through this method, including when a standard was
        ' chosen.
        t.Save()

    End Sub
    Private Sub Button_Cancel_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Shows "Custom" in the combo after an edit by hand. The flag keeps the preset handler from
    ''' running Init, which would reload the limits and undo the edit.
    ''' </summary>
    Private Sub SetCustom()
        programmaticInput = True
        ComboBox_Presets.SelectedItem = "Custom"
        programmaticInput = False
    End Sub
    ''' <summary>
    ''' Each TextChanged handler follows the same pattern: it ignores writes made by code, switches
    ''' the preset to "Custom" so a save takes the custom branch of ApplyToTrace, then recolours
    ''' only its own box.
    ''' </summary>
    Private Sub TextBox_SpliceLoss_TextChanged(sender As Object, e As EventArgs) Handles TextBox_SpliceLoss.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_SpliceLoss()

    End Sub
    Private Sub TextBox_ConnectorLoss_TextChanged(sender As Object, e As EventArgs) Handles TextBox_ConnectorLoss.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_ConnectorLoss()

    End Sub
    Private Sub TextBox_Reflectance_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Reflectance.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_Reflectance()

    End Sub

    Private Sub TextBox_SystemORL_TextChanged(sender As Object, e As EventArgs) Handles TextBox_SystemORL.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_SystemORL()

    End Sub

    ''' <summary>
    ''' The integrated ORL box is checked against 25 through 60 as the user types; VerifyAll and
    ''' ApplyToTrace do not read it.
    ''' </summary>
    Private Sub TextBox_IntegratedORL_TextChanged(sender As Object, e As EventArgs) Handles TextBox_IntegratedORL.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_IntegratedORL()

    End Sub

    Private Sub TextBox_LinkLoss_TextChanged(sender As Object, e As EventArgs) Handles TextBox_LinkLoss.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_LinkLoss()

    End Sub
    Private Sub TextBox_LinkLength_TextChanged(sender As Object, e As EventArgs) Handles TextBox_LinkLength.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_LinkLength()

    End Sub
    Private Sub TextBox_Attenuation_TextChanged(sender As Object, e As EventArgs) Handles TextBox_Attenuation.TextChanged

        If programmaticInput Then Exit Sub

        SetCustom()

        Verify_Attenuation()

    End Sub
    ''' <summary>
    ''' Each check box handler keeps its text box's Enabled in step with Checked, which
    ''' Verify_Generic and ApplyToTrace both rely on. No check runs here, so a box re-enabled with
    ''' bad text stays black until its next edit or until VerifyAll runs on an apply button.
    ''' </summary>
    Private Sub CheckBox_SpliceLoss_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_SpliceLoss.CheckedChanged

        If programmaticInput Then Exit Sub

        If CheckBox_SpliceLoss.Checked = True Then
            TextBox_SpliceLoss.Enabled = True
        Else
            TextBox_SpliceLoss.Enabled = False
        End If

        SetCustom()

    End Sub
    Private Sub CheckBox_ConnectorLoss_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ConnectorLoss.CheckedChanged

        If programmaticInput Then Exit Sub

        If CheckBox_ConnectorLoss.Checked = True Then
            TextBox_ConnectorLoss.Enabled = True
        Else
            TextBox_ConnectorLoss.Enabled = False
        End If

        SetCustom()

    End Sub
    Private Sub CheckBox_Reflectance_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Reflectance.CheckedChanged

        If programmaticInput Then Exit Sub

        If CheckBox_Reflectance.Checked = True Then
            TextBox_Reflectance.Enabled = True
        Else
            TextBox_Reflectance.Enabled = False
        End If

        SetCustom()

    End Sub
    Private Sub CheckBox_LinkLoss_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_LinkLoss.CheckedChanged

        If programmaticInput Then Exit Sub

        If CheckBox_LinkLoss.Checked = True Then
            TextBox_LinkLoss.Enabled = True
        Else
            TextBox_LinkLoss.Enabled = False
        End If

        SetCustom()

    End Sub
    Private Sub CheckBox_SystemORL_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_SystemORL.CheckedChanged

        If programmaticInput Then Exit Sub

        If CheckBox_SystemORL.Checked = True Then
            TextBox_SystemORL.Enabled = True
        Else
            TextBox_SystemORL.Enabled = False
        End If

        SetCustom()

    End Sub
    Private Sub CheckBox_LinkLength_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_LinkLength.CheckedChanged

        If programmaticInput Then Exit Sub

        If CheckBox_LinkLength.Checked = True Then
            TextBox_LinkLength.Enabled = True
        Else
            TextBox_LinkLength.Enabled = False
        End If

        SetCustom()

    End Sub
    Private Sub CheckBox_Attenuation_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Attenuation.CheckedChanged

        If programmaticInput Then Exit Sub

        If CheckBox_Attenuation.Checked = True Then
            TextBox_Attenuation.Enabled = True
        Else
            TextBox_Attenuation.Enabled = False
        End If

        SetCustom()

    End Sub
    Private Sub CheckBox_IntegratedORL_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_IntegratedORL.CheckedChanged

    End Sub

    ''' <summary>
    ''' An exact, case-sensitive match on the combo text. "Custom", an empty string or any other
    ''' unknown text returns Nothing, which Init treats as "no standard".
    ''' </summary>
    Public Function GetTestStandardFromName(name As String) As frmMain.TestStandardClass

        Select Case name

            Case "ANSI/TIA 568.3-E: 2022" : Return frmMain.STANDARD_ANSI_TIA_568_3_E_2022
            Case "ISO/IEC 14763-3: 2014" : Return frmMain.STANDARD_ISO_IEC_14763_3_2014
            Case "ISO/IEC 11801-2017" : Return frmMain.STANDARD_ISO_IEC_11801_2017
            Case "EN 50173: 2018" : Return frmMain.STANDARD_EN_50173_2018

            Case "1G-SX OM1" : Return frmMain.STANDARD_1G_SX_OM1
            Case "1G-SX OM2" : Return frmMain.STANDARD_1G_SX_OM2
            Case "1G-LX OMx" : Return frmMain.STANDARD_1G_LX_OMX
            Case "10G-S OM3" : Return frmMain.STANDARD_10G_S_OM3
            Case "10G-S OM4" : Return frmMain.STANDARD_10G_S_OM4
            Case "10G-LX4 OMx" : Return frmMain.STANDARD_10G_LX4_OMX
            Case "40G-SR4 OM3" : Return frmMain.STANDARD_40G_SR4_OM3
            Case "40G-SR4 OM4" : Return frmMain.STANDARD_40G_SR4_OM4
            Case "100G-SR4 OM3" : Return frmMain.STANDARD_100G_SR4_OM3
            Case "100G-SR4 OM4" : Return frmMain.STANDARD_100G_SR4_OM4
            Case "100G-SR10 OM3" : Return frmMain.STANDARD_100G_SR10_OM3
            Case "100G-SR10 OM4" : Return frmMain.STANDARD_100G_SR10_OM4

            Case "1G-LX SM" : Return frmMain.STANDARD_1G_LX_SM
            Case "10G-LX4 SM" : Return frmMain.STANDARD_10G_LX4_SM
            Case "10G-E SM" : Return frmMain.STANDARD_10G_E_SM
            Case "10G-L SM" : Return frmMain.STANDARD_10G_L_SM
            Case "40G-LR4 SM" : Return frmMain.STANDARD_40G_LR4_SM
            Case "100G-LR4 SM" : Return frmMain.STANDARD_100G_LR4_SM

            Case Else : Return Nothing

        End Select

    End Function
    ''' <summary>
    ''' Picking a standard reloads its limits over any hand edits. Picking "Custom" passes Nothing,
    ''' so the form returns to the primary trace's trend data or thresholds, discarding unsaved
    ''' edits.
    ''' </summary>
    Private Sub ComboBox_Presets_SelectedValueChanged(sender As Object, e As EventArgs) Handles ComboBox_Presets.SelectedValueChanged

        If programmaticInput Then Exit Sub

        Init(frmMain.OTDR.Graph.PrimaryTrace.Thresholds, GetTestStandardFromName(CStr(ComboBox_Presets.SelectedItem)))

    End Sub
    ''' <summary>
    ''' The form starts from the primary trace's current standard and thresholds, so a trace must
    ''' already be loaded when the form opens.
    ''' </summary>
    Private Sub Form_Threshold_Editor_Load(sender As Object, e As EventArgs) Handles Me.Load
        Init(frmMain.OTDR.Graph.PrimaryTrace.Thresholds, frmMain.OTDR.Graph.PrimaryTrace.TestStandard)
    End Sub

End Class
