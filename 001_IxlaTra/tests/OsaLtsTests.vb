''' <summary>
''' The OSA and LTS tabs' jobs on files the stand-in writes (OsaWriter, LtsWriter), each run as the
''' user starts it: a folder, a double-click in the file list, toolbar and menu items, dialogs answered.
''' </summary>
<Collection("frmMain")>
Public Class OsaLtsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit hands the same ProgramHarness to every class in the "frmMain" collection, so all of
    ''' them drive one window. Tests in a collection run one at a time, and these need that because
    ''' they change the shared form and the stored settings.
    ''' </summary>
    Private ReadOnly app As ProgramHarness
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder under the temp
    ''' path. The GUID in "N" form is 32 hex digits with no hyphens, so two tests never share a
    ''' folder.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "h9-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Read when the instance is built, before OpenTab points the setting at the temporary folder,
    ''' so Dispose can put the user's own folder back.
    ''' </summary>
    Private ReadOnly oldDir As String = Global.IxlaTra.My.MySettings.Default.FileDirectory

    ''' <summary>
    ''' Writes the files the tests open: DWDM_1/2.osa, CWDM_1/2.osa and LTS_1/2.lts in the test's
    ''' folder. Each test starts from fresh, unedited copies.
    ''' </summary>
    Public Sub New(app As ProgramHarness)
        Me.app = app
        OsaWriter.WriteFiles(dir, 2)
        LtsWriter.WriteFiles(dir, 2)
    End Sub

    ''' <summary>
    ''' Runs after every test. The steps happen in this order: release the LTS file, restore the
    ''' setting, return to the first tab, let the file list settle, and only then delete the folder.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        app.Run(Sub()
                    ' Skipped when the test never opened an LTS file. Otherwise the file is
                    ' unloaded, the tab's controls are disabled and the field is cleared, so the
                    ' next test finds no LTS file loaded.
                    If app.Form.LTS_LoadedFile IsNot Nothing Then app.Form.LTS_LoadedFile.unloadFile() : app.Form.LTS_LoadedFile.disableControls() : app.Form.LTS_LoadedFile = Nothing
                    Global.IxlaTra.My.MySettings.Default.FileDirectory = oldDir
                    ' Index 0 is the tab the other classes in the collection expect to start from.
                    app.Form.Tab_Control.SelectedIndex = 0
                End Sub)
        ' Waiting here keeps the list refresh started by the tab change from reading the folder
        ' while it is being deleted.
        app.WaitForFileList()
        ' Recursive delete, which also removes what the tests created there: printed.ps, out.csv,
        ' face.bmp and copied files.
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>Shows the tab and opens the folder in the file list.</summary>
    Private Sub OpenTab(tab As Integer)
        ' The directory setting is changed before the tab and the refresh, so the refresh lists
        ' this test's folder. Tab 1 is OSA and tab 2 is LTS.
        app.Run(Sub()
                    Global.IxlaTra.My.MySettings.Default.FileDirectory = dir
                    app.Form.Tab_Control.SelectedIndex = tab
                    app.Form.FileList_Refresh()
                End Sub)
        ' Both conditions are polled on the UI thread. A non-empty list alone is not enough,
        ' because the worker may still be filling it.
        ProgramHarness.WaitFor(Function() app.Run(Function() app.Form.ListView_FileList.Items.Count > 0 AndAlso Not app.Form.BackgroundWorker_UpdateFileList.IsBusy))
    End Sub

    Private Function Cells(grid As DataGridView, row As Integer) As String
        ' Row cells joined with "|". An empty cell adds nothing between its bars, which gives
        ' results such as "21.0|1560.61|192.10|".
        Return app.Run(Function() String.Join("|", grid.Rows(row).Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value))))
    End Function

    ''' <summary>Runs print, answers its print dialog with OK after choosing print to file, and counts the pages printed.</summary>
    Private Function PrintedPages(dialog As PrintDialog, print As Action) As Integer
        ' Written inside the test folder, so Dispose removes it.
        Dim ps As String = Path.Combine(dir, "printed.ps")
        ' Registered before the print call that shows the dialog. The answer sets print-to-file on
        ' the dialog passed in; setting DialogResult to OK closes that dialog as accepted.
        app.Answer(Sub(d)
                   dialog.PrinterSettings.PrintToFile = True
                   dialog.PrinterSettings.PrintFileName = ps
                   d.DialogResult = DialogResult.OK
               End Sub)
        app.Run(print)
        ' The window outlives this test, so print-to-file is switched off again for later prints.
        app.Run(Sub() dialog.PrinterSettings.PrintToFile = False)
        ' PostScript output begins each page with a "%%Page: " comment line, so the count of those
        ' lines is the page count: a one-page OSA report gives 1, two LTS files give 2.
        Return File.ReadAllLines(ps).Count(Function(l) l.StartsWith("%%Page: "))
    End Function

    ' ---------------------------------------------------------------- OSA tab

    ''' <summary>The text of the OSA graph's label with this tag (file date, channel count, total, ...).</summary>
    Private Function Label(tag As String) As String
        ' First throws if no TextObj carries the tag, so a missing label fails the test instead of
        ' comparing against nothing.
        Return app.Run(Function() app.Form.OSA_Graph.GraphPane.GraphObjList.OfType(Of ZedGraph.TextObj).First(Function(t) CStr(t.Tag) = tag).Text)
    End Function

    <Fact>
    Public Sub OpeningOsaFilesShowsTheirChannelsInGraphTablesAndLabels()
        OpenTab(1)
        ' Channel powers of DWDM_1, 40 values, with channel k at index k-1.
        Dim p() As Double = OsaWriter.DwdmPowers(1)
        ' Converted to a 1-based channel number. With tied minimums, IndexOf picks the first.
        Dim low As Integer = Array.IndexOf(p, p.Min()) + 1
        app.DoubleClickFile("DWDM_1.osa")
        Dim f As frmMain = app.Form
        ' Point 0 is not a channel, so bars(k) is channel k; the point after channel 40 holds the
        ' -99.99 floor.
        Dim bars = app.Run(Function() f.OSA_Graph.GraphPane.CurveList(0).Points)
        Assert.Equal(p(0), bars(1).Y, 2)
        Assert.Equal(p(39), bars(40).Y, 2)
        Assert.Equal(-99.99, bars(41).Y, 2)
        Assert.Equal("40 Ch's. (1-40)", Label("NumChannels"))
        Assert.Equal("Total = " & Format(OsaWriter.TotalPower(p), "0.00"), Label("TotalPower"))
        Assert.Equal("Min = " & p.Min().ToString("f2") & " (" & low & ")", Label("MinChannel"))
        Assert.Equal("Max = " & p.Max().ToString("f2") & " (" & (Array.IndexOf(p, p.Max()) + 1) & ")", Label("MaxChannel"))
        ' One decimal, leading zero kept, no parentheses for negatives and no digit grouping, as
        ' the value table shows it.
        Assert.Equal(FormatNumber(p(0), 1, TriState.True, TriState.False, TriState.False), app.Run(Function() CStr(f.Table.Rows(0).Cells(1).Value)))
        ' Channel statistics: ITU channel number, wavelength, frequency, min, power, max, average;
        ' a power under the file's low pass level is red, one inside the levels green.
        Assert.Equal(40, app.Run(Function() f.StatsExpanded.Rows.Count))
        ' The first 20 characters cover channel number, wavelength, frequency and the bar after
        ' them. Channel 1 is ITU channel 21 at 1560.61 nm and 192.10 THz.
        Assert.Equal("21.0|1560.61|192.10|", Cells(f.StatsExpanded, 0).Substring(0, 20))
        ' Cell 4 is the power. Cell 6, the average, reads 0.03 dB under it.
        Assert.Equal(p(0).ToString("f2") & "|" & (p(0) - 0.03).ToString("f2"), app.Run(Function() f.StatsExpanded.Rows(0).Cells(4).Value & "|" & f.StatsExpanded.Rows(0).Cells(6).Value))
        Assert.Equal(Color.Green, app.Run(Function() f.StatsExpanded.Rows(0).Cells(4).Style.ForeColor))
        ' The row of the weakest channel, which sits under the low pass level.
        Assert.Equal(Color.Red, app.Run(Function() f.StatsExpanded.Rows(low - 1).Cells(4).Style.ForeColor))

        ' A CWDM record: 18 channels by wavelength; the dark ones under the scale count for nothing.
        app.DoubleClickFile("CWDM_2.osa")
        ' The 18 powers of CWDM_2. The first four are dark.
        Dim c() As Double = OsaWriter.CwdmPowers(2)
        Assert.Equal("14 Ch's. (5-18)", Label("NumChannels"))
        Assert.Equal("Total = N/A or LOW", Label("TotalPower"))
        ' Row 4 is channel 5 at 1351 nm. Its min, power, max and average are the power -0.25, +0,
        ' +0.15 and -0.04 dB.
        Assert.Equal("5|1351|221.90|" & String.Join("|", {c(4) - 0.25, c(4), c(4) + 0.15, c(4) - 0.04}.Select(Function(v) v.ToString("f2"))), Cells(f.StatsExpanded, 4))
        ' Only the 14 lit channels count: Skip(4) leaves channels 5 to 18, and their sum is
        ' divided by 14.
        Assert.Equal("Avg = " & (c.Skip(4).Sum() / 14).ToString("f2"), Label("Average"))
        ' The second file's graph has one pass band and one set of labels, as the first had.
        Assert.Equal(9, app.Run(Function() f.OSA_Graph.GraphPane.GraphObjList.Count))
    End Sub

    <Fact>
    Public Sub AFileOsaCannotReadLeavesTheShownFile()
        OpenTab(1)
        ' Something is shown first, so the failed open below can be checked against it.
        app.DoubleClickFile("DWDM_2.osa")
        ' A single byte near the start of DWDM_1 is overwritten, which makes the file unreadable.
        Dim damaged As Byte() = File.ReadAllBytes(Path.Combine(dir, "DWDM_1.osa"))
        damaged(9) = AscW("X"c)
        File.WriteAllBytes(Path.Combine(dir, "DWDM_1.osa"), damaged)
        app.DoubleClickFile("DWDM_1.osa")
        ' The graph still shows DWDM_2's channel 1 power.
        Assert.Equal(OsaWriter.DwdmPowers(2)(0), app.Run(Function() app.Form.OSA_Graph.GraphPane.CurveList(0).Points(1).Y), 2)
        ' The failed read leaves file data with no channels, while the graph keeps the earlier
        ' file.
        Assert.Equal(0, app.Run(Function() app.Form.OSAFileData.NumChannels))
        ' Nor does a file cut short.
        File.WriteAllBytes(Path.Combine(dir, "DWDM_1.osa"), File.ReadAllBytes(Path.Combine(dir, "DWDM_2.osa")).Take(50).ToArray())
        ' The first 50 bytes of DWDM_2 saved as DWDM_1. This short file also leaves DWDM_2 on the
        ' graph.
        app.DoubleClickFile("DWDM_1.osa")
        Assert.Equal(OsaWriter.DwdmPowers(2)(0), app.Run(Function() app.Form.OSA_Graph.GraphPane.CurveList(0).Points(1).Y), 2)
    End Sub

    <Fact>
    Public Sub StatisticsExpandAndCollapseAndAGraphClickSelectsTheChannel()
        OpenTab(1)
        app.DoubleClickFile("DWDM_1.osa")
        Dim f As frmMain = app.Form
        ' OnClick is protected on Control, so it is found by reflection with NonPublic. Invoking
        ' it raises Click as the button's own click would.
        Dim click = GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic)
        app.Run(Sub() click.Invoke(f.StatsExpandButton, {EventArgs.Empty}))
        ' Expanding hides the graph and shows the full statistics and the collapse button.
        Assert.Equal("False True True", app.Run(Function() f.OSA_Graph.Visible & " " & f.StatsExpanded.Visible & " " & f.StatsCollapseButton.Visible))
        app.Run(Sub() click.Invoke(f.StatsCollapseButton, {EventArgs.Empty}))
        Assert.Equal("True False True", app.Run(Function() f.OSA_Graph.Visible & " " & f.StatsExpanded.Visible & " " & f.StatsExpandButton.Visible))

        ' A click on channel 24's bar selects its value cell and shows it in the mini table.
        app.Run(Sub()
                    ' Channel 24 sits at x=24. Aiming 1 dB under its power puts the point inside
                    ' its bar.
                    Dim pane = f.OSA_Graph.GraphPane
                    Dim pt As Point = f.OSA_Graph.PointToScreen(Point.Round(pane.GeneralTransform(24, OsaWriter.DwdmPowers(1)(23) - 1, ZedGraph.CoordType.AxisXYScale)))
                    ' The event built below carries 0,0, so the click position reaches the graph
                    ' only through the screen cursor set here.
                    Cursor.Position = pt
                    GetType(Control).GetMethod("OnMouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.OSA_Graph, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                End Sub)
        ' Channel 24 falls at row 3, column 5 of the value table.
        Assert.Equal("3 5", app.Run(Function() f.Table.SelectedCells(0).RowIndex & " " & f.Table.SelectedCells(0).ColumnIndex))
        ' The mini table follows the ITU grid: channel k is ITU channel 20+k at 192.10 + 0.1(k-1)
        ' THz, so channel 24 gives 44 and 194.40.
        Assert.Equal("44.0|194.40", app.Run(Function() f.Stats.Rows(0).Cells(1).Value & "|" & f.Stats.Rows(1).Cells(1).Value))
    End Sub

    ''' <summary>Opens the OSA toolbar's Header editor, edits it (saving or closing it) and waits until it is closed.</summary>
    Private Sub EditHeader(edit As Action(Of frmOSAHeader))
        ' Answer is registered before the toolbar's Header item (index 3) opens the editor.
        app.Answer(Sub(h) edit(CType(h, frmOSAHeader)))
        app.ClickToolBarButton(app.Form.MainToolStrip.Items(3))
        ' Waits until no header editor is open, whether the edit saved or just closed it, so the
        ' next step sees the result.
        ProgramHarness.WaitFor(Function() app.Run(Function() Not Application.OpenForms.OfType(Of frmOSAHeader).Any()))
    End Sub

    <Fact>
    Public Sub TheHeaderEditorSavesTheHeaderIntoTheFile()
        OpenTab(1)
        app.DoubleClickFile("CWDM_1.osa")
        Dim f As frmMain = app.Form
        EditHeader(Sub(h)
                       h.txtCustomer.Text = "Harbour Telecom"
                       h.txtFiberID.Text = "F-17"
                       h.SaveChanges.PerformClick()
                   End Sub)
        ' Opening another file and then this one again makes the check read the header back from
        ' disk, not from memory.
        app.DoubleClickFile("CWDM_2.osa")
        app.DoubleClickFile("CWDM_1.osa")
        Assert.Equal("Harbour Telecom F-17", app.Run(Function() f.OSAFileData.HeaderData.Customer & " " & f.OSAFileData.HeaderData.FiberID))
        ' The channel count is unchanged, so saving the header left the channel data readable.
        Assert.Equal("14 Ch's. (5-18)", Label("NumChannels"))
        ' Closed without saving after checking that the editor shows the stored customer.
        EditHeader(Sub(h)
                       Assert.Equal("Harbour Telecom", h.txtCustomer.Text)
                       h.Close()
                   End Sub)
        ' A copy of the saved file keeps its own header: the copy's is saved into the copy.
        File.Copy(Path.Combine(dir, "CWDM_1.osa"), Path.Combine(dir, "CWDM_9.osa"))
        ' The folder is listed again so the copy shows up and can be double-clicked.
        OpenTab(1)
        app.DoubleClickFile("CWDM_9.osa")
        EditHeader(Sub(h)
                       h.txtCustomer.Text = "Bay Networks"
                       h.SaveChanges.PerformClick()
                   End Sub)
        app.DoubleClickFile("CWDM_1.osa")
        ' Each file keeps its own customer: saving through the copy did not write into the
        ' original.
        Assert.Equal("Harbour Telecom", app.Run(Function() f.OSAFileData.HeaderData.Customer))
        app.DoubleClickFile("CWDM_9.osa")
        Assert.Equal("Bay Networks", app.Run(Function() f.OSAFileData.HeaderData.Customer))
    End Sub

    <Fact>
    Public Sub OsaPrintPrintsTheReportAndPreviewShowsIt()
        OpenTab(1)
        app.DoubleClickFile("DWDM_2.osa")
        Dim f As frmMain = app.Form
        ' An OSA report is one page.
        Assert.Equal(1, PrintedPages(f.OSA_PrintDialog, Sub() f.Menu_File_Print_Click(Nothing, Nothing)))
        Dim shown As String = Nothing
        app.Answer(Sub(d)
                   ' Stored as text from the dialog answer and checked after the menu call
                   ' returns.
                   shown = (CType(d, PrintPreviewDialog).Document Is f.OSA_PrintDocument).ToString()
                   d.Close()
               End Sub)
        app.Run(Sub() f.Menu_File_PrintPreview_Click(Nothing, Nothing))
        Assert.Equal("True", shown)
    End Sub

    ' ---------------------------------------------------------------- LTS tab

    <Fact>
    Public Sub OpeningLtsFilesShowsMeasurementsImagesAndHeader()
        OpenTab(2)
        Dim f As frmMain = app.Form
        app.DoubleClickFile("LTS_1.lts")
        ' Relative loss is absolute minus reference, here at 1550 nm.
        Dim rel As Double = LtsWriter.Absolute(1, 1550) - LtsWriter.Reference(1, 1550)
        ' One row per wavelength, four in all.
        Assert.Equal(4, app.Run(Function() f.LTS_DataGridView.Rows.Count))
        ' Row 2 is 1550 nm. Absolute and reference keep default number text; relative is fixed to
        ' three decimals; units follow a space.
        Assert.Equal("1550|" & LtsWriter.Absolute(1, 1550) & " dBm|" & rel.ToString("F3") & " dB|" & LtsWriter.Reference(1, 1550) & " dBm", Cells(f.LTS_DataGridView, 2))
        ' Once an image is attached, its button offers "Clear Image 1" instead of selecting one.
        Assert.Equal("160x120 Clear Image 1", app.Run(Function() f.PictureBox_LTS_Image1.Image.Width & "x" & f.PictureBox_LTS_Image1.Image.Height & " " & f.Button_LTS_Image1_SelectClear.Text))
        Assert.Equal("Metro Fiber Co.|F01|End face A|File - LTS_1", app.Run(Function() f.TextBox_LTS_Customer.Text & "|" & f.TextBox_LTS_FiberID.Text & "|" & f.TextBox_LTS_Image1_Label.Text & "|" & f.GroupBox_LTS_File.Text))

        ' Without a header section the date comes from the instrument record; without images the boxes are empty.
        app.DoubleClickFile("LTS_2.lts")
        ' The date is checked together with an empty customer and an empty picture box.
        Assert.Equal("11/04/2026||True", app.Run(Function() f.TextBox_LTS_Date.Text & "|" & f.TextBox_LTS_Customer.Text & "|" & (f.PictureBox_LTS_Image1.Image Is Nothing)))
        ' Row 0 of LTS_2 is 1310 nm.
        Assert.Equal((LtsWriter.Absolute(2, 1310) - LtsWriter.Reference(2, 1310)).ToString("F3") & " dB", app.Run(Function() CStr(f.LTS_DataGridView.Rows(0).Cells(2).Value)))
    End Sub

    <Fact>
    Public Sub ADamagedLtsFileIsRefused()
        OpenTab(2)
        Dim bad As String = Path.Combine(dir, "LTS_2.lts")
        Dim b As Byte() = File.ReadAllBytes(bad)
        ' One byte near the start is overwritten so the file can no longer be read.
        b(6) = AscW("X"c)
        File.WriteAllBytes(bad, b)
        app.DoubleClickFile("LTS_2.lts")
        ' Nothing is listed: no rows, and the group box falls back to "[None]".
        Assert.Equal("0 File - [None]:", app.Run(Function() app.Form.LTS_DataGridView.Rows.Count & " " & app.Form.GroupBox_LTS_File.Text))
        ' A separate reader confirms the refusal comes from reading the file, not from the tab.
        Assert.False(New LTS(False).loadFile(bad))
    End Sub

    <Fact>
    Public Sub ImagesAttachAndRemoveAndTheHeaderSavesToTheFileOrToAllFiles()
        OpenTab(2)
        Dim f As frmMain = app.Form
        Dim bmp As String = Path.Combine(dir, "face.bmp")
        ' The Bitmap is built over the stream and saved before both are disposed.
        Using b As New Bitmap(New MemoryStream(LtsWriter.EndFace(4)))
            b.Save(bmp, Imaging.ImageFormat.Bmp)
        End Using
        app.DoubleClickFile("LTS_2.lts")
        ' A reader separate from the form, used to see what each click wrote to disk.
        Dim saved As New LTS(False)
        app.Answer(ProgramHarness.Choose(bmp))
        ' With no image 2, the button asks for a file (answered above with face.bmp) and the file
        ' is saved right away.
        app.Run(Sub() f.Button_LTS_Image2_SelectClear.PerformClick())
        saved.loadFile(Path.Combine(dir, "LTS_2.lts"))
        Assert.Equal("160 Clear Image 2", saved.getImage2().Width & " " & app.Run(Function() f.Button_LTS_Image2_SelectClear.Text))
        ' The same button now clears the image; the file on disk loses it as well.
        app.Run(Sub() f.Button_LTS_Image2_SelectClear.PerformClick())
        saved.loadFile(Path.Combine(dir, "LTS_2.lts"))
        Assert.Null(saved.getImage2())

        app.Run(Sub()
                    f.TextBox_LTS_Customer.Text = "Harbour Telecom"
                    ' Applies the header panel to the loaded file only.
                    f.Button_LTS_ApplyHeaderToFile.PerformClick()
                End Sub)
        saved.loadFile(Path.Combine(dir, "LTS_2.lts"))
        Assert.Equal("Harbour Telecom", saved.HeaderInfo.Customer)
        app.Run(Sub()
                    f.TextBox_LTS_CableID.Text = "CBL-99"
                    ' The panel, still holding the customer typed before, is written to every file
                    ' in the folder.
                    f.Button_LTS_ApplyHeaderToAllFiles.PerformClick()
                End Sub)
        saved.loadFile(Path.Combine(dir, "LTS_1.lts"))
        ' LTS_1 gets both fields while its own image 1 stays.
        Assert.Equal("Harbour Telecom CBL-99 160", saved.HeaderInfo.Customer & " " & saved.HeaderInfo.CableID & " " & saved.getImage1().Width)
        ' Measurements survive the header rewrite: index 3 is the 1625 nm record.
        Assert.Equal(LtsWriter.Absolute(1, 1625), saved.measurements(3).value)
    End Sub

    <Fact>
    Public Sub AHeaderTheLtsTabCannotReadIsKeptWhenTheFileIsSaved()
        ' A file with no header section and no images, followed by a header block in a layout the
        ' LTS tab does not read.
        Dim head As New List(Of Byte)(LtsWriter.Lts(9, New Date(2026, 11, 20), False, False))
        head.AddRange({&H48, &H45, &H41, &H44, &HB, &HD, &H11, &H13, &H17, &H1D})
        head.AddRange(System.Text.Encoding.ASCII.GetBytes("Other" & vbNullChar & "layout" & vbNullChar))
        Dim endMark() As Byte = {&H45, &H4E, &H44, &H5F, &H48, &H45, &H41, &H44, &H17, &H1D}
        head.AddRange(endMark)
        Dim lts As String = Path.Combine(dir, "LTS_9.lts")
        ' Written before the tab is opened, so the listing includes it.
        File.WriteAllBytes(lts, head.ToArray())
        Dim bmp As String = Path.Combine(dir, "face.bmp")
        Using b As New Bitmap(New MemoryStream(LtsWriter.EndFace(4)))
            b.Save(bmp, Imaging.ImageFormat.Bmp)
        End Using
        OpenTab(2)
        app.DoubleClickFile("LTS_9.lts")
        ' Image 2 attached, then removed: each saves the file, and the header stays as it was.
        app.Answer(ProgramHarness.Choose(bmp))
        app.Run(Sub() app.Form.Button_LTS_Image2_SelectClear.PerformClick())
        app.Run(Sub() app.Form.Button_LTS_Image2_SelectClear.PerformClick())
        ' Both saves together must leave the file identical byte for byte, unread header block
        ' included.
        Assert.Equal(head, File.ReadAllBytes(lts))
    End Sub

    <Fact>
    Public Sub ExportCsvWritesTheSelectedFilesMeasurements()
        OpenTab(2)
        Dim csv As String = Path.Combine(dir, "out.csv")
        app.SelectFiles("LTS_1.lts", "LTS_2.lts")
        ' The save dialog is answered with the CSV path before the export menu runs.
        app.Answer(ProgramHarness.Choose(csv))
        app.Run(Sub() app.Form.Menu_File_Export_CSV(Nothing, Nothing))
        Dim lines() As String = File.ReadAllLines(csv)
        ' A header line plus four wavelength rows for each of the two files: 1 + 2×4 = 9.
        Assert.Equal(9, lines.Length)
        Assert.Equal("Filename,Test Date,Wavelength,Absolute(dBm),Relative(dB),Reference(dBm)", lines(0))
        Dim a As Double = LtsWriter.Absolute(1, 1310), r As Double = LtsWriter.Reference(1, 1310)
        ' Unlike the grid, the CSV puts units right after the numbers, with no space.
        Assert.Contains("LTS_1.lts,11/03/2026,1310nm," & a & "dBm," & (a - r).ToString("F3") & "dB," & r & "dBm", lines)
        Assert.Equal(4, lines.Count(Function(l) l.StartsWith("LTS_2.lts,11/04/2026,")))
    End Sub

    <Fact>
    Public Sub LtsPrintPrintsAPagePerFileAndPreviewShowsIt()
        OpenTab(2)
        app.SelectFiles("LTS_1.lts", "LTS_2.lts")
        ' With two files selected, printing makes one page per file.
        Assert.Equal(2, PrintedPages(app.Form.PrintDialog1, Sub() app.Form.Menu_File_Print_Click(Nothing, Nothing)))
        app.DoubleClickFile("LTS_1.lts")
        ' After the double-click, one page.
        Assert.Equal(1, PrintedPages(app.Form.PrintDialog1, Sub() app.Form.Menu_File_Print_Click(Nothing, Nothing)))
        Dim shown As Boolean
        app.Answer(Sub(d)
                   ' Boolean set from inside the answer. The dialog is closed there so the menu
                   ' call can return.
                   shown = TypeOf d Is PrintPreviewDialog
                   d.Close()
               End Sub)
        app.Run(Sub() app.Form.Menu_File_PrintPreview_Click(Nothing, Nothing))
        Assert.True(shown)
    End Sub

End Class
