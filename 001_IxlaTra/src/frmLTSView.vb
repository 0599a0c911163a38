''' <summary>
''' Shows six per-wavelength rows of absolute and relative readings, taken from tagged text, in a
''' grid. The Load handler creates and labels the rows first, then calls LoadLTSDataFromFile, which
''' needs rows 0 to 5 to exist. LoadLTSDataFromFile goes on only if the text holds an [LTS] marker.
''' It then uses GetParam to cut out the text between each wavelength's opening and closing tags.
''' Each value is parsed after its last three characters are dropped. The raw strings go into
''' columns 0 and 1, and the relative minus absolute difference goes into column 2.
''' </summary>
Public Class frmLTSView

    ''' <summary>
    ''' Exactly six rows are added before loading because LoadLTSDataFromFile writes to Rows.Item(0)
    ''' through Rows.Item(5); with fewer rows those writes would throw.
    ''' </summary>
    Private Sub frmLTSView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.DataGridView1.Rows.Add()
        Me.DataGridView1.Rows.Add()
        Me.DataGridView1.Rows.Add()
        Me.DataGridView1.Rows.Add()
        Me.DataGridView1.Rows.Add()
        Me.DataGridView1.Rows.Add()
        ' The header order fixes which row each wavelength's data lands in: 850 is row 0, 1300 is
        ' row 1, and so on up to 1625 in row 5.
        Me.DataGridView1.Rows.Item(0).HeaderCell.Value = "850"
        Me.DataGridView1.Rows.Item(1).HeaderCell.Value = "1300"
        Me.DataGridView1.Rows.Item(2).HeaderCell.Value = "1310"
        Me.DataGridView1.Rows.Item(3).HeaderCell.Value = "1490"
        Me.DataGridView1.Rows.Item(4).HeaderCell.Value = "1550"
        Me.DataGridView1.Rows.Item(5).HeaderCell.Value = "1625"


        LoadLTSDataFromFile()
    End Sub

    Public Sub LoadLTSDataFromFile()

        Dim pos As Integer = 0
        Dim cfgFile As String = ""

        Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK)
            Exit Sub
        End Try

        ' Without the [LTS] marker nothing is parsed or written, so the grid keeps its six empty
        ' labelled rows.
        pos = cfgFile.IndexOf("[LTS]")
        If pos = -1 Then Exit Sub

        ' Each result is the raw text between the tags, unit suffix included; an absent closing
        ' tag gives an empty string, which leaves the matching value at 9999.
        Dim LTS850Abs As String = GetParam(cfgFile, "[LTS:850:ABS]", "[/LTS:850:ABS]")
        Dim LTS1300Abs As String = GetParam(cfgFile, "[LTS:1300:ABS]", "[/LTS:1300:ABS]")
        Dim LTS1310Abs As String = GetParam(cfgFile, "[LTS:1310:ABS]", "[/LTS:1310:ABS]")
        Dim LTS1490Abs As String = GetParam(cfgFile, "[LTS:1490:ABS]", "[/LTS:1490:ABS]")
        Dim LTS1550Abs As String = GetParam(cfgFile, "[LTS:1550:ABS]", "[/LTS:1550:ABS]")
        Dim LTS1625Abs As String = GetParam(cfgFile, "[LTS:1625:ABS]", "[/LTS:1625:ABS]")

        Dim LTS850Rel As String = GetParam(cfgFile, "[LTS:850:REL]", "[/LTS:850:REL]")
        Dim LTS1300Rel As String = GetParam(cfgFile, "[LTS:1300:REL]", "[/LTS:1300:REL]")
        Dim LTS1310Rel As String = GetParam(cfgFile, "[LTS:1310:REL]", "[/LTS:1310:REL]")
        Dim LTS1490Rel As String = GetParam(cfgFile, "[LTS:1490:REL]", "[/LTS:1490:REL]")
        Dim LTS1550Rel As String = GetParam(cfgFile, "[LTS:1550:REL]", "[/LTS:1550:REL]")
        Dim LTS1625Rel As String = GetParam(cfgFile, "[LTS:1625:REL]", "[/LTS:1625:REL]")

        ' 9999 marks a reading that was not parsed, and the reference column is only filled when
        ' neither the absolute nor the relative value is 9999.
        Dim LTS850AbsValue As Double = 9999
        Dim LTS1300AbsValue As Double = 9999
        Dim LTS1310AbsValue As Double = 9999
        Dim LTS1490AbsValue As Double = 9999
        Dim LTS1550AbsValue As Double = 9999
        Dim LTS1625AbsValue As Double = 9999

        Dim LTS850RelValue As Double = 9999
        Dim LTS1300RelValue As Double = 9999
        Dim LTS1310RelValue As Double = 9999
        Dim LTS1490RelValue As Double = 9999
        Dim LTS1550RelValue As Double = 9999
        Dim LTS1625RelValue As Double = 9999
        ' The last three characters are dropped and the rest is converted implicitly to Double, so
        ' "-3dBm" becomes -3. A value of one to three characters, or a non-numeric remainder,
        ' throws and leaves 9999 in place.
        Try
            If LTS850Abs.Length > 0 Then LTS850AbsValue = LTS850Abs.Substring(0, LTS850Abs.Length - 3)
        Catch
            LTS850AbsValue = 9999
        End Try
        Try
            If LTS1300Abs.Length > 0 Then LTS1300AbsValue = LTS1300Abs.Substring(0, LTS1300Abs.Length - 3)
        Catch
            LTS1300AbsValue = 9999
        End Try
        Try
            If LTS1310Abs.Length > 0 Then LTS1310AbsValue = LTS1310Abs.Substring(0, LTS1310Abs.Length - 3)
        Catch
            LTS1310AbsValue = 9999
        End Try
        Try
            If LTS1490Abs.Length > 0 Then LTS1490AbsValue = LTS1490Abs.Substring(0, LTS1490Abs.Length - 3)
        Catch
            LTS1490AbsValue = 9999
        End Try
        Try
            If LTS1550Abs.Length > 0 Then LTS1550AbsValue = LTS1550Abs.Substring(0, LTS1550Abs.Length - 3)
        Catch
            LTS1550AbsValue = 9999
        End Try
        Try
            If LTS1625Abs.Length > 0 Then LTS1625AbsValue = LTS1625Abs.Substring(0, LTS1625Abs.Length - 3)
        Catch
            LTS1625AbsValue = 9999
        End Try
        Try
            If LTS850Rel.Length > 0 Then LTS850RelValue = LTS850Rel.Substring(0, LTS850Rel.Length - 3)
        Catch
            LTS850AbsValue = 9999
        End Try
        Try
            If LTS1300Rel.Length > 0 Then LTS1300RelValue = LTS1300Rel.Substring(0, LTS1300Rel.Length - 3)
        Catch
            LTS1300AbsValue = 9999
        End Try
        Try
            If LTS1310Rel.Length > 0 Then LTS1310RelValue = LTS1310Rel.Substring(0, LTS1310Rel.Length - 3)
        Catch
            LTS1310AbsValue = 9999
        End Try
        Try
            If LTS1490Rel.Length > 0 Then LTS1490RelValue = LTS1490Rel.Substring(0, LTS1490Rel.Length - 3)
        Catch
            LTS1490AbsValue = 9999
        End Try
        Try
            If LTS1550Rel.Length > 0 Then LTS1550RelValue = LTS1550Rel.Substring(0, LTS1550Rel.Length - 3)
        Catch
            LTS1550AbsValue = 9999
        End Try
        Try
            If LTS1625Rel.Length > 0 Then LTS1625RelValue = LTS1625Rel.Substring(0, LTS1625Rel.Length - 3)
        Catch
            LTS1625AbsValue = 9999
        End Try


        ' Columns 0 and 1 always show the raw extracted strings, even where parsing failed, so a
        ' row can show text with an empty difference cell.
        Me.DataGridView1.Rows.Item(0).Cells(0).Value = LTS850Abs
        Me.DataGridView1.Rows.Item(0).Cells(1).Value = LTS850Rel
        ' With absolute "-3dBm" and relative "-5dBm", the difference is -5 - (-3), which is shown
        ' as "-2 dBm".
        If LTS850AbsValue <> 9999 AndAlso LTS850RelValue <> 9999 Then
            Me.DataGridView1.Rows.Item(0).Cells(2).Value = (LTS850RelValue - LTS850AbsValue).ToString + " dBm"
        End If

        Me.DataGridView1.Rows.Item(1).Cells(0).Value = LTS1300Abs
        Me.DataGridView1.Rows.Item(1).Cells(1).Value = LTS1300Rel
        If LTS1300AbsValue <> 9999 AndAlso LTS1300RelValue <> 9999 Then
            Me.DataGridView1.Rows.Item(1).Cells(2).Value = (LTS1300RelValue - LTS1300AbsValue).ToString + " dBm"
        End If

        Me.DataGridView1.Rows.Item(2).Cells(0).Value = LTS1310Abs
        Me.DataGridView1.Rows.Item(2).Cells(1).Value = LTS1310Rel
        If LTS1310AbsValue <> 9999 AndAlso LTS1310RelValue <> 9999 Then
            Me.DataGridView1.Rows.Item(2).Cells(2).Value = (LTS1310RelValue - LTS1310AbsValue).ToString + " dBm"
        End If

        Me.DataGridView1.Rows.Item(3).Cells(0).Value = LTS1490Abs
        Me.DataGridView1.Rows.Item(3).Cells(1).Value = LTS1490Rel
        If LTS1490AbsValue <> 9999 AndAlso LTS1490RelValue <> 9999 Then
            Me.DataGridView1.Rows.Item(3).Cells(2).Value = (LTS1490RelValue - LTS1490AbsValue).ToString + " dBm"
        End If

        Me.DataGridView1.Rows.Item(4).Cells(0).Value = LTS1550Abs
        Me.DataGridView1.Rows.Item(4).Cells(1).Value = LTS1550Rel
        If LTS1550AbsValue <> 9999 AndAlso LTS1550RelValue <> 9999 Then
            Me.DataGridView1.Rows.Item(4).Cells(2).Value = (LTS1550RelValue - LTS1550AbsValue).ToString + " dBm"
        End If

        Me.DataGridView1.Rows.Item(5).Cells(0).Value = LTS1625Abs
        Me.DataGridView1.Rows.Item(5).Cells(1).Value = LTS1625Rel
        ' The last row follows the same pattern as the five above: raw strings, then a difference
        ' only when both readings parsed.
        If LTS1625AbsValue <> 9999 AndAlso LTS1625RelValue <> 9999 Then
            Me.DataGridView1.Rows.Item(5).Cells(2).Value = (LTS1625RelValue - LTS1625AbsValue).ToString + " dBm"
        End If

    End Sub
    ''' <summary>
    ''' For "[LTS:850:ABS]-3dBm[/LTS:850:ABS]", StartPos is 0 + 13 = 13, EndPos is 18 and the length
    ''' is 5, which returns "-3dBm". Only the first occurrence of each key is used.
    ''' </summary>
    Public Function GetParam(text As String, StartKey As String, EndKey As String) As String

        ' When StartKey is absent, IndexOf returns -1, so StartPos becomes StartKey.Length - 1 and
        ' the text is measured from that position instead.
        Dim StartPos As Integer = text.IndexOf(StartKey) + StartKey.Length
        Dim EndPos As Integer = text.IndexOf(EndKey)

        If EndPos = -1 Then Return ""

        Dim length = EndPos - StartPos
        ' A closing tag found before the end of the opening tag gives a negative length, and this
        ' returns an empty string instead of letting Substring throw.
        If length < 0 Then Return ""

        Return text.Substring(StartPos, length)

    End Function

End Class
