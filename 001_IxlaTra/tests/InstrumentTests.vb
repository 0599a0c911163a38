''' <summary>
''' The stand-in instrument (stubs/OtdrStandIn, IxlaTraLink) as one model on a virtual port the
''' program lists (/dev/ttyUSB47, the tests' own, a socat pty), with what it logs.
''' </summary>
Public Class Instrument
    Implements IDisposable

    ''' <summary>
    ''' The fixed device path that every Instrument opens, so only one Instrument can be plugged in
    ''' at a time.
    ''' </summary>
    Public Const PortPath As String = "/dev/ttyUSB47"
    Public ReadOnly Port As New VirtualPort(PortPath)
    Public ReadOnly Link As IxlaTraLink
    Private ReadOnly log As New StringWriter
    Private ReadOnly worker As Thread

    Public Sub New(model As String)
        ' The port must be open before the link is built on it, because Run starts reading from it
        ' right away on the worker thread.
        Port.Open()
        Link = New IxlaTraLink(Port, New Otdr(New Fiber()), TextWriter.Synchronized(log), model)
        ' A background thread, so a link that never returns from Run cannot keep the test process
        ' alive after the tests end.
        worker = New Thread(AddressOf Link.Run) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public ReadOnly Property Logged As String
        Get
            ' Returns a snapshot of everything logged so far; tests poll it with WaitFor, because
            ' lines arrive asynchronously from the worker.
            Return log.ToString()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Setting Stopping asks Run to return; Join then waits at most 3000 ms, and the port is
        ' disposed after that whether or not the worker has ended.
        Link.Stopping = True
        worker.Join(3000)
        Port.Dispose()
    End Sub
End Class

''' <summary>
''' The instrument jobs of frmMain as a user runs them, against the stand-in: each test plugs in
''' one model, waits until the program has identified it, does the job and unplugs by clicking the
''' status icon (answering its message) and removing the device.
''' </summary>
<Collection("frmMain")>
Public Class InstrumentTests
    Implements IDisposable

    Private ReadOnly app As ProgramHarness
    ''' <summary>
    ''' A fresh GUID-named folder under the temp path, so files a test receives never collide with
    ''' those of another test or an earlier run.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "ixlatra-instrument-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly savedDir As String
    Private inst As Instrument

    Public Sub New(app As ProgramHarness)
        Me.app = app
        Directory.CreateDirectory(dir)
        ' The program's FileDirectory setting is read and written on the UI thread through
        ' app.Run; it is saved here and restored in Dispose, because the tests point it at dir.
        savedDir = app.Run(Function() IxlaTra.My.MySettings.Default.FileDirectory)
        app.Run(Sub() IxlaTra.My.MySettings.Default.FileDirectory = dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test that fails before unplugging leaves inst set, so cleanup still unplugs it and the
        ' next test starts with no device present.
        If inst IsNot Nothing Then Unplug()
        app.Run(Sub() IxlaTra.My.MySettings.Default.FileDirectory = savedDir)
        Directory.Delete(dir, True)
    End Sub

    Private Function Status() As String
        ' Joins the status label text, its tooltip and the connect button's tooltip with "|", so
        ' one string shows the whole connection state, for example "Connected|<tooltip>|Start VI
        ' ... FTE-7000-A (OTDR)".
        Return app.Run(Function() app.Form.TSB_ConnectionStatus.Text & "|" & app.Form.TSB_ConnectionStatus.ToolTipText & "|" & app.Form.TSB_Connect.ToolTipText)
    End Function

    ''' <summary>The status icon says the instrument is connected (not only pending authentication, as while a plugged port is tried).</summary>
    Private Function ShowsConnected() As Boolean
        ' The check includes the tooltip and the trailing "|", so a label that reads Connected
        ' while the tooltip says something else does not count as connected.
        Return Status().StartsWith("Connected|" & IxlaTra.My.Resources.Resources.str_Connected_to_Instrument & "|")
    End Function

    ''' <summary>Plugs the model in and waits until the program shows it connected and listens.</summary>
    Private Sub Plug(model As String, modelName As String)
        ' Plugging in means opening the virtual port and starting the link thread; the program
        ' then finds the port on its own.
        inst = New Instrument(model)
        Try
            ' Plug succeeds only when three things hold at once: the icon shows connected, the
            ' connect tooltip ends with the model's display name, and the program's serial port is
            ' open. 40 is the WaitFor limit.
            ProgramHarness.WaitFor(Function() ShowsConnected() AndAlso Status().EndsWith(modelName) AndAlso app.Run(Function() app.Form.SerialPort1?.IsOpen), 40)
        Catch ex As TimeoutException
            ' On timeout, the error carries the program's status and the link's log, so a failed
            ' connection can be diagnosed from the test output.
            Throw New TimeoutException(Status() & " / stand-in: " & inst.Logged)
        End Try
    End Sub

    ''' <summary>Clicks the status icon, which asks to unplug the cable before OK: unplugs the stand-in, then OK.</summary>
    Private Sub Unplug()
        If ShowsConnected() Then
            ' The answer is registered before the click, because the click opens a modal message.
            ' Inside it, the instrument is disposed before OK, so the cable is already out when
            ' the program continues.
            app.Answer(Sub(f)
                       inst.Dispose()
                       f.DialogResult = DialogResult.OK
                   End Sub)
            app.Run(Sub() app.Form.TSB_ConnectionStatus.PerformClick())
            ' Waits until the label text begins with "Disconnected", which shows the program has
            ' finished its side of the unplug.
            ProgramHarness.WaitFor(Function() Status().StartsWith("Disconnected"))
        End If
        ' Runs even when the icon did not show connected, so an instrument that never connected is
        ' still released; inst is then cleared so Dispose does not unplug it again.
        inst.Dispose()
        inst = Nothing
    End Sub

    Private Function Landed(name As String) As String
        Return Path.Combine(dir, name)
    End Function

    ''' <summary>The instrument stops answering (off, or hung) with its cable still in.</summary>
    Private Sub Silence()
        ' Stopping ends the link's Run loop while the port stays open, so the program sees a port
        ' that accepts writes but never answers. The 300 ms sleep gives the loop time to stop.
        inst.Link.Stopping = True
        Thread.Sleep(300)
    End Sub

    <Fact>
    Public Sub ConnectsIdentifiesTheModelAndDisconnectsOnTheIconClick()
        Plug("7000a", "FTE-7000-A (OTDR)")
        ' The full status string is checked, not just the prefix: the connect tooltip must name
        ' this model after the "Start VI" text.
        Assert.Equal("Connected|" & IxlaTra.My.Resources.Resources.str_Connected_to_Instrument & "|Start VI Contoso FTE-7000-A (OTDR)", Status())
        ' The link logs each byte it receives from the program; this byte must have arrived during
        ' identification.
        Assert.Contains("got 0xCB", inst.Logged)
        Assert.True(inst.Link.Connected)
        Unplug()
        ' After the unplug, the tooltip starts with "Disconnected" followed by a carriage return,
        ' so only the first line of it is checked.
        Assert.StartsWith("Disconnected|Disconnected" & vbCr, Status())
    End Sub

    <Fact>
    Public Sub ReceivesTheProjectAndFilesThe7000APushes()
        Plug("7000a", "FTE-7000-A (OTDR)")
        ' Command returns the link's reply; a pjt push makes the program switch FileDirectory to a
        ' subfolder named after the project.
        Assert.Equal("pushing pjt RING-NORTH", inst.Link.Command("pjt RING-NORTH"))
        Dim project As String = Path.Combine(dir, "RING-NORTH") & "/"
        ' The program stores the project folder with a trailing "/", so the comparison uses that
        ' exact form.
        ProgramHarness.WaitFor(Function() app.Run(Function() IxlaTra.My.MySettings.Default.FileDirectory) = project)
        Assert.True(Directory.Exists(project))
        inst.Link.Command("sor")
        ' Each push is awaited on both sides: the link's log shows it sent the data, and the file
        ' exists in the project folder.
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("pushed sor") AndAlso File.Exists(project & "FIBER1550.sor"))
        inst.Link.Command("lts")
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("pushed lts") AndAlso File.Exists(project & "LOSS-1.lts"))
        inst.Link.Command("scp")
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("pushed scp") AndAlso File.Exists(project & "FACE-1.bmp"))
        ' The LTS file must be saved byte for byte as the link generates LtsFile(1).
        Assert.Equal(inst.Link.LtsFile(1), File.ReadAllBytes(project & "LOSS-1.lts"))
        ' The .sor is listed in the OTDR tab and opens in its graph.
        app.DoubleClickFile("FIBER1550.sor")
        ' 1550 nm is stored in picometres, so 1550 × 1000 = 1550000.
        Assert.Equal(1550000, app.Run(Function() app.Form.OTDR.Graph.PrimaryTrace.WavelengthInPicometers))
        app.Run(Sub()
                    ' The trace is cleared and the list entry removed (its key is the full path),
                    ' so later tests do not find this project's file in the shared window.
                    app.Form.ClearTraces()
                    app.Form.ListView_FileList.Items.RemoveByKey(project & "FIBER1550.sor")
                End Sub)
        ' The short pause lets the program finish writing FACE-1.bmp before it is opened, since
        ' File.Exists can turn true while the file is still being written.
        Thread.Sleep(500)
        ' Gray yields one grey byte per pixel, row by row, so pixel (x, y) is at index y × 240 +
        ' x; for (120, 100) that is 24120.
        Dim expected As Byte() = inst.Link.Gray(240, 200, 1, 0, 255)
        Using bmp As New Bitmap(project & "FACE-1.bmp")
            Assert.Equal(New Size(240, 200), bmp.Size)
            Assert.Equal(expected(100 * 240 + 120), bmp.GetPixel(120, 100).G)
            Assert.Equal(expected(10 * 240 + 5), bmp.GetPixel(5, 10).G)
        End Using
        ' Removes the project subfolder; the FileDirectory setting still points at it until
        ' Dispose restores the saved value.
        Directory.Delete(project, True)
    End Sub

    Private Function OpenDialogs() As String
        ' Lists every visible form except the main window as "TypeName:Caption"; an empty string
        ' means no dialog is open.
        Return app.Run(Function() String.Join(",", Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot app.Form AndAlso f.Visible).Select(Function(f) f.GetType().Name & ":" & f.Text)))
    End Function

    <Fact>
    Public Sub ReceivesThe7500TraceRecordsAndConvertsThemToSorFiles()
        Plug("7500", "FTE-7500 (OTDR)")
        inst.Link.Command("start")
        ProgramHarness.WaitFor(Function() File.Exists(Landed("FIBER02.155.sor")) OrElse OpenDialogs() <> "", 60)
        ' The two-second pause leaves time for a dialog that appears just after the file, before
        ' the check for an empty list.
        Thread.Sleep(2000)
        Assert.Equal("", OpenDialogs())
        ' The record for 1310 nm on fiber 01 is saved as a .TRC text file, with its sections as
        ' bracketed headers followed by CRLF lines.
        Dim trc As String = File.ReadAllText(Landed("FIBER01.131.TRC"))
        Assert.Contains("[Wavelength]" & vbCrLf & "1310" & vbCrLf, trc)
        Dim record As Byte() = inst.Link.TraceRecord(1310, 0)
        Dim samples As String() = trc.Substring(trc.IndexOf("[TraceData]")).Split({vbCrLf}, StringSplitOptions.None)
        ' samples(0) is the "[TraceData]" line, so samples(101) is the 101st sample. It must equal
        ' record bytes 200 and 201 read big-endian: high byte × 256 + low byte.
        Assert.Equal((record(200) * 256 + record(201)).ToString(), samples(101))
        ' Listed after a refresh of the file list, the .sor beside it opens in the OTDR tab: 1310 nm,
        ' the long pulse (1000 ns), the points from the zero offset (20) on, and the connector's
        ' reflection at 12.4 km.
        app.Run(Sub() app.Form.FileList_ContextMenuStrip_Refresh.PerformClick())
        app.DoubleClickFile("FIBER01.131.sor")
        Dim t As OTDR_Trace_Class = app.Run(Function() app.Form.OTDR.Graph.PrimaryTrace)
        Assert.Equal(1310000, t.WavelengthInPicometers)
        Assert.Equal(1000, t.PulseWidthInNanoseconds)
        ' The expected range counts the points from the zero offset of 20 up to 4064, at the
        ' link's spacing, in km; it is compared to 1 decimal place.
        Assert.Equal((4064 - 20) * inst.Link.TraceSpacingKm, t.RangeInMeters / 1000.0, 1)
        ' Among the points between 12 and 13 km, the highest one is the reflection, and it must
        ' sit at 12.4 km.
        Assert.Equal(12.4, t.ZedGraph.PointList.Where(Function(p) p.X > 12 AndAlso p.X < 13).OrderByDescending(Function(p) p.Y).First().X, 1)
        app.Run(Sub() app.Form.ClearTraces())
    End Sub

    <Fact>
    Public Sub DownloadsTheVideoScopesImagesWhenAskedAndTakesItsScpPush()
        ' Two answers in order: Yes to the program's question about the scope, then the folder
        ' browser, whose SelectedPath is set to dir before OK.
        app.Answer(ProgramHarness.Result(DialogResult.Yes), Sub(f)
                                             app.Form.FolderBrowserDialog_ScopeSave.SelectedPath = dir
                                             f.DialogResult = DialogResult.OK
                                         End Sub)
        Plug("scope", "Video Scope")
        ' The limit is 120, longer than elsewhere, because each of the scope's stored images is
        ' downloaded before the wait can end.
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("pushed scope") AndAlso File.Exists(Landed("PORT-3.bmp")), 120)
        Thread.Sleep(500)
        ' The image is the scope's picture as the program's BMP header declares it.
        Dim gray As Byte() = inst.Link.Gray(240, 228, 2, 160, 255)
        Using bmp As New Bitmap(Landed("PORT-2.bmp"))
            Assert.Equal(New Size(240, 228), bmp.Size)
            ' Counts the pixels whose green value differs from ScopeToRGBConvert of the grey byte;
            ' all 240 × 228 = 54720 must match.
            Assert.Equal(0, Enumerable.Range(0, 240 * 228).Count(Function(i) bmp.GetPixel(i Mod 240, i \ 240).G <> app.Form.ScopeToRGBConvert(gray(i))))
        End Using
        ' A byte under the scope's black (160) is black too.
        Assert.Equal(0, CInt(app.Form.ScopeToRGBConvert(100)))
        ' A scp push sent while the scope is connected lands as SCOPE2.bmp in dir.
        inst.Link.Command("scp")
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("pushed scp") AndAlso File.Exists(Landed("SCOPE2.bmp")), 60)
        ' Unplugged, the program asks again about the scope (the model stays until another connects): No.
        ' The unplug message and that prompt may come in either order.
        Dim unplugThenNo As Action(Of Form) = Sub(f)
                                                  ' One handler serves both dialogs: a window titled
                                                  ' "Video Scope" gets No, and any other window is the
                                                  ' unplug message, which first releases the
                                                  ' instrument and then gets OK.
                                                  If f.Text <> "Video Scope" Then inst.Dispose()
                                                  f.DialogResult = If(f.Text = "Video Scope", DialogResult.No, DialogResult.OK)
                                              End Sub
        ' The handler is registered twice, once for each of the two dialogs, so their order does
        ' not matter.
        Dim answers = app.Answer(unplugThenNo, unplugThenNo)
        app.Run(Sub() app.Form.TSB_ConnectionStatus.PerformClick())
        answers()
        ' inst is disposed and cleared here, because the unplug went through this test's own
        ' handler instead of Unplug.
        inst.Dispose()
        inst = Nothing
    End Sub

    ''' <summary>Types dbg in the main window, which opens the debug console.</summary>
    Private Function OpenDebugConsole() As frmDebug
        For Each c As Char In "dbg"
            ' OnKeyPress is protected, so reflection calls it on the UI thread once for each
            ' character, as if the user had typed dbg.
            app.Run(Sub() GetType(Form).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(app.Form, {New KeyPressEventArgs(c)}))
        Next
        ' The My.Forms default instance is the console the key sequence opened, and it must be
        ' visible.
        Dim debug As frmDebug = app.Run(Function() IxlaTra.My.MyProject.Forms.frmDebug)
        Assert.True(app.Run(Function() debug.Visible))
        Return debug
    End Function

    ''' <summary>How many times the stand-in has logged the line.</summary>
    Private Function Times(line As String) As Integer
        ' Splitting on the line gives one more piece than there are occurrences: "a X b X" split
        ' on X has three pieces, so two occurrences.
        Return inst.Logged.Split({line}, StringSplitOptions.None).Length - 1
    End Function

    <Fact>
    Public Sub DumpsTheDataflashFromTheDebugConsole()
        Plug("7000a", "FTE-7000-A (OTDR)")
        ' Starting 100 bytes before the first stored file puts that file's first byte at
        ' dump(100); the bytes before it read as &HFF.
        Dim first As Integer = inst.Link.Files(0).Address - 100
        Dim debug As frmDebug = OpenDebugConsole()
        ' First the save dialog is given flash.bin, then the completion message gets OK.
        app.Answer(ProgramHarness.Choose(Path.Combine(dir, "flash.bin")), ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub()
                    debug.TextBox_DumpDataflash_From.Text = first.ToString()
                    debug.TextBox_DumpDataflash_To.Text = (first + 1000).ToString()
                    debug.Button_DumpDataflash.PerformClick()
                    debug.Close()
                End Sub)
        Dim dump As Byte() = File.ReadAllBytes(Path.Combine(dir, "flash.bin"))
        ' The dump must hold exactly the 1000 dataflash bytes from first to first + 999.
        Assert.Equal(Enumerable.Range(first, 1000).Select(Function(a) inst.Link.Dataflash(a)), dump)
        Assert.Equal(&HFF, dump(0))
        Assert.Equal(inst.Link.Files(0).Data(0), dump(100))
        ' An instrument that stops sending: the dump ends with an error and saves nothing.
        Silence()
        debug = OpenDebugConsole()
        Dim caption As String = Nothing
        ' With the link silent, the caption of the message that ends the dump is captured; the
        ' save dialog is still answered with cut.bin.
        app.Answer(ProgramHarness.Choose(Path.Combine(dir, "cut.bin")), Sub(f)
                                                                           caption = f.Text
                                                                           f.DialogResult = DialogResult.OK
                                                                       End Sub)
        app.Run(Sub()
                    debug.Button_DumpDataflash.PerformClick()
                    debug.Close()
                End Sub)
        Assert.Equal("Error", caption)
        ' The program reports "Error" and writes no file, even though a path was chosen.
        Assert.False(File.Exists(Path.Combine(dir, "cut.bin")))
    End Sub

    <Fact>
    Public Sub DownloadsTheRamCodeFromTheDebugConsole()
        Plug("7000a", "FTE-7000-A (OTDR)")
        Dim debug As frmDebug = OpenDebugConsole()
        ' The number of handshakes before the click; the wait below ends only when a new one is
        ' logged.
        Dim handshakes As Integer = Times("got 0xF3")
        ' "Close this window then begin code download on OTDR", then the outcome.
        Dim answers = app.Answer(ProgramHarness.Result(DialogResult.OK), ProgramHarness.Result(DialogResult.OK))
        app.Form.BeginInvoke(Sub() debug.Button_DownloadRAMCode.PerformClick())
        ProgramHarness.WaitFor(Function() Times("got 0xF3") > handshakes)
        ' While it waits for the OTDR to begin, the program still answers.
        Dim answering As Boolean = app.Form.BeginInvoke(Sub() Return).AsyncWaitHandle.WaitOne(5000)
        inst.Link.Command("code")
        answers()
        Assert.True(answering)
        ' The program writes the code to c:\code.bin; GetFullPath resolves that name on the
        ' current platform, and the file is deleted after the comparison.
        Dim code As String = Path.GetFullPath("c:\code.bin")
        Assert.Equal(inst.Link.RamCode(), File.ReadAllBytes(code))
        File.Delete(code)
        app.Run(Sub() debug.Close())
    End Sub

    ''' <summary>Features > File Transfer, once the browser has read what the instrument stores.</summary>
    Private Function OpenFileTransfer() As File_Selection_Interface
        ' Calls the menu's click handler directly on the UI thread, with no sender.
        app.Run(Sub() app.Form.Menu_Features_FileTransfer_Click(Nothing, EventArgs.Empty))
        Dim browser As File_Selection_Interface = app.Run(Function() IxlaTra.My.MyProject.Forms.File_Selection_Interface)
        ' The transfer button becomes enabled once the browser has finished reading the
        ' instrument's lists; 30 is the WaitFor limit.
        ProgramHarness.WaitFor(Function() app.Run(Function() browser.Button_TransferFiles.Enabled), 30)
        Return browser
    End Function

    ''' <summary>Checks every file on the Files tab and transfers them into dir; waits until the browser closes and the instrument leaves its file mode.</summary>
    Private Sub TransferEveryFile(browser As File_Selection_Interface)
        ' Counts the lines logged so far; the final wait needs one more, which shows the program
        ' told the instrument to leave file mode.
        Dim leaves As Integer = Times("got 0x04")
        app.Run(Sub()
                    ' The Files tab is chosen by its caption, so the order of the pages does not
                    ' matter.
                    browser.TabControl1.SelectedTab = browser.TabControl1.TabPages.Cast(Of TabPage).First(Function(t) t.Text = "Files")
                    browser.TextBox_FileTransfer_SavePath.Text = dir
                    For Each i As ListViewItem In browser.ListView_FileTransfer_FilesOnInstrument.Items
                        i.Checked = True
                    Next
                    browser.Button_TransferFiles.PerformClick()
                End Sub)
        ProgramHarness.WaitFor(Function() app.Run(Function() Not browser.Visible), 60)
        ProgramHarness.WaitFor(Function() Times("got 0x04") > leaves)
    End Sub

    <Fact>
    Public Sub FileTransferListsProjectsAndFilesAndFetchesTheChosenOnes()
        Plug("7000a", "FTE-7000-A (OTDR)")
        Dim browser As File_Selection_Interface = OpenFileTransfer()
        ' Projects are read from column 1; files become "type:project:name" from columns 1 to 3,
        ' in list order.
        Dim rows As String = app.Run(Function() String.Join(",", browser.ListView_FileTransfer_ProjectsOnInstrument.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text)) & "|" &
                                         String.Join(",", browser.ListView_FileTransfer_FilesOnInstrument.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text & ":" & i.SubItems(2).Text & ":" & i.SubItems(3).Text)))
        ' The listing must match the link's stored files in order, with each file's project number
        ' looked up in Projects.
        Assert.Equal("[DEFAULT],RING-NORTH,CAMPUS|" & String.Join(",", inst.Link.Files.Select(Function(f) f.Type & ":" & inst.Link.Projects(f.Project) & ":" & f.Name)), rows)
        app.Run(Sub() browser.TabControl1.SelectedTab = browser.TabControl1.TabPages.Cast(Of TabPage).First(Function(t) t.Text = "Files"))
        ' The project, name and date columns are wide enough for their text.
        Dim cut As String = app.Run(Function() String.Join(",", From i In browser.ListView_FileTransfer_FilesOnInstrument.Items.Cast(Of ListViewItem), c In {2, 3, 4}
                                                                Where TextRenderer.MeasureText(i.SubItems(c).Text, i.ListView.Font).Width > i.ListView.Columns(c).Width Select i.SubItems(c).Text))
        ' Columns 2 to 4 of every row are measured with the list's font; any text wider than its
        ' column is collected, and none may be.
        Assert.Equal("", cut)
        TransferEveryFile(browser)
        Dim stored As Byte() = inst.Link.Files.First(Function(f) f.Name = "RING1550").Data
        ' The .sor is the stored data minus its first 41 bytes and its last 3; a 1000-byte entry
        ' gives bytes 41 to 996.
        Assert.Equal(stored.Skip(41).Take(stored.Length - 44), File.ReadAllBytes(Landed("RING1550.sor")))
        Assert.Equal(inst.Link.Files.First(Function(f) f.Name = "CAMP-LOSS").Data, File.ReadAllBytes(Landed("CAMP-LOSS.lts")))
        Using bmp As New Bitmap(Landed("CAMP-FACE.bmp"))
            Dim gray As Byte() = inst.Link.Gray(240, 200, 102, 0, 255)
            ' 240 × 200 = 48000 pixels; the largest green difference from the grey bytes may be at
            ' most 3.
            Assert.InRange(Enumerable.Range(0, 48000).Max(Function(i) Math.Abs(bmp.GetPixel(i Mod 240, i \ 240).G - gray(i))), 0, 3)
        End Using
        ' With the instrument silent the browser's handshake gives up and the browser closes.
        Silence()
        ' The menu is opened again with the link silent; the browser must close by itself within
        ' 30.
        app.Run(Sub() app.Form.Menu_Features_FileTransfer_Click(Nothing, EventArgs.Empty))
        ProgramHarness.WaitFor(Function() app.Run(Function() Not Application.OpenForms.OfType(Of File_Selection_Interface).Any()), 30)
    End Sub

    <Fact>
    Public Sub AFileTransferThatBreaksOffIsReportedAndCanBeLeftAfterACancel()
        Plug("7000a", "FTE-7000-A (OTDR)")
        ' The instrument has nothing at the first file's address.
        inst.Link.Files(0).Data = {}
        Dim browser As File_Selection_Interface = OpenFileTransfer()
        Dim transfer As File_Transfer_Interface = app.Run(Function() IxlaTra.My.MyProject.Forms.File_Transfer_Interface)
        ' The user cancels as the first file starts.
        app.Run(Sub() AddHandler transfer.BackgroundWorker1.ProgressChanged, Sub() If transfer.Button_Cancel.Enabled Then transfer.Button_Cancel.PerformClick())
        app.Run(Sub()
                    browser.TabControl1.SelectedTab = browser.TabControl1.TabPages.Cast(Of TabPage).First(Function(t) t.Text = "Files")
                    browser.TextBox_FileTransfer_SavePath.Text = dir
                    browser.ListView_FileTransfer_FilesOnInstrument.Items(0).Checked = True
                    browser.Button_TransferFiles.PerformClick()
                End Sub)
        ' The error message is answered with OK; calling shown gives its text, which is then
        ' compared.
        Dim shown = app.Answer(ProgramHarness.Result(DialogResult.OK))
        Assert.Equal(IxlaTra.My.Resources.Resources.str_Errors_occurred_during_transfer__See_error_log, shown())
        ' After the error, the cancel button is relabelled Continue and stays enabled.
        Assert.Equal(IxlaTra.My.Resources.Resources.str_Continue & " True", app.Run(Function() transfer.Button_Cancel.Text & " " & transfer.Button_Cancel.Enabled))
        ' Clicking Continue closes the transfer, and with it the browser.
        app.Run(Sub() transfer.Button_Cancel.PerformClick())
        ProgramHarness.WaitFor(Function() app.Run(Function() Not browser.Visible))
    End Sub

    <Fact>
    Public Sub FileTransferFetchesAFileWhoseNameFillsAllSixteenBytes()
        Plug("7000a", "FTE-7000-A (OTDR)")
        Dim stored = inst.Link.Files.First(Function(f) f.Name = "CAMP-LOSS")
        ' "CAMP-LOSS-123456" has exactly 16 characters, so the name fills its whole field on the
        ' instrument with no terminator.
        stored.Name = "CAMP-LOSS-123456"
        Dim browser As File_Selection_Interface = OpenFileTransfer()
        TransferEveryFile(browser)
        Assert.Equal(stored.Data, File.ReadAllBytes(Landed("CAMP-LOSS-123456.lts")))
    End Sub

    <Fact>
    Public Sub ATraceNamedWithoutADotLandsBesideTheOneBefore()
        Plug("7500", "FTE-7500 (OTDR)")
        Dim record As Byte() = inst.Link.TraceRecord(1310, 0)
        ' The name field at offset 8128 is cleared before the new name is written, so no bytes of
        ' the old name remain after it.
        Array.Clear(record, 8128, 15)
        IxlaTraLink.Ascii("NODOT").CopyTo(record, 8128)
        ' The frame is &HFF, "START", four bytes 0 1 0 1, the record, then &HFF; the record
        ' therefore starts at offset 1 + 5 + 4 = 10.
        Dim push As New List(Of Byte) From {&HFF}
        push.AddRange(IxlaTraLink.Ascii("START"))
        push.AddRange({0, 1, 0, 1})
        push.AddRange(record)
        push.Add(&HFF)
        ' The same record is sent twice; the second copy must land as "NODOT (0).TRC" rather than
        ' overwrite the first.
        For Each name In {"NODOT.TRC", "NODOT (0).TRC"}
            inst.Link.Send(push.ToArray(), 10)
            ProgramHarness.WaitFor(Function() File.Exists(Landed(name)), 60)
        Next
        ' After two records with dotless names, the connection must still be up.
        Assert.True(ShowsConnected())
        ' A full stop in the name's last places: the fiber ID takes what follows it.
        Array.Clear(record, 8128, 16)
        ' This name is 15 characters, with the full stop in the 14th place; 16 bytes were cleared,
        ' so the byte after the name is zero.
        IxlaTraLink.Ascii("ABCDEFGHIJKLM.1").CopyTo(record, 8128)
        ' Replaces the record in the frame at offset 10, leaving the header and trailing byte as
        ' they were.
        push.RemoveRange(10, record.Length)
        push.InsertRange(10, record)
        inst.Link.Send(push.ToArray(), 10)
        ProgramHarness.WaitFor(Function() File.Exists(Landed("ABCDEFGHIJKLM.1.sor")) OrElse OpenDialogs() <> "", 60)
        Assert.Equal("", OpenDialogs())
        ' The fiber ID is the "1" after the full stop, followed by two zero characters.
        Assert.Contains("[Header_FiberID]" & vbCrLf & "1" & ChrW(0) & ChrW(0) & vbCrLf, File.ReadAllText(Landed("ABCDEFGHIJKLM.1.TRC")))
    End Sub

    <Fact>
    Public Sub ATraceRecordsDateIsReadMonthFirstOnADayFirstMachine()
        ' An all-zero 8448-byte record with only the five date and time bytes set.
        Dim record(8447) As Byte
        record(8156) = 10 : record(8157) = 5 : record(8158) = 1 : record(8159) = 20 : record(8160) = 24
        Dim culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        ' en-GB formats dates day first. The expected text is built with the same culture, so it
        ' reads 20/01/2024 10:05. This holds only if byte 8158 is read as the month and 8159 as
        ' the day.
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            ' Called directly on the test thread, not through app.Run, so the culture set above is
            ' the one used.
            app.Form.SaveOTDRFileFromOVXInstrumentFile(Landed("DATED.TRC"), record)
            Assert.Contains("[TimeStamp]" & vbCrLf & New Date(2024, 1, 20, 10, 5, 0).ToString() & vbCrLf, File.ReadAllText(Landed("DATED.TRC")))
        Finally
            ' Restores the test thread's culture even if the assertion fails.
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub ReceivesTheScopeImagesA7800Sends()
        Plug("7000a", "FTE-7000-A (OTDR)")
        ' Two 296 × 220 images, each 65120 grey bytes, with different Gray arguments so the two
        ' can be told apart.
        Dim images = {inst.Link.Gray(296, 220, 1, 0, 255), inst.Link.Gray(296, 220, 2, 0, 255)}
        ' The marker and the byte after it, the image count, then 65120 grey bytes an image.
        Dim push As New List(Of Byte)(IxlaTraLink.Ascii("7800_SCP"))
        push.AddRange({0, 2})
        push.AddRange(images(0).Concat(images(1)))
        inst.Link.Send(push.ToArray(), 10)
        ' 296 × 220 × 3 = 195360 pixel bytes; waiting until the file is larger than that means the
        ' header and all pixels are written.
        ProgramHarness.WaitFor(Function() File.Exists(Landed("SCOPE2.bmp")) AndAlso New FileInfo(Landed("SCOPE2.bmp")).Length > 195360, 60)
        Thread.Sleep(500)
        For k As Integer = 0 To 1
            Dim bmp As Byte() = File.ReadAllBytes(Landed("SCOPE" & (k + 1) & ".bmp"))
            ' Each grey byte must appear three times in a row, and the last 195360 bytes of the
            ' file are compared, so the header is skipped.
            Assert.Equal(images(k).SelectMany(Function(b) {b, b, b}), bmp.Skip(bmp.Length - 195360))
        Next
    End Sub

    <Fact>
    Public Sub LoadsResourceFilesFromAZipIntoTheInstrument()
        Plug("7000a", "FTE-7000-A (OTDR)")
        Dim src As String = Path.Combine(dir, "resources")
        Directory.CreateDirectory(src)
        ' The first 300 bytes of scope file 7 serve as binary content for the logo resource.
        Dim logo As Byte() = inst.Link.ScopeFile(7).Take(300).ToArray()
        File.WriteAllBytes(Path.Combine(src, "logo.bin"), logo)
        File.WriteAllText(Path.Combine(src, "strings.txt"), "Northwind OTDR")
        ' command.txt lists one resource per line as id|file|description, with lines separated by
        ' carriage returns.
        File.WriteAllText(Path.Combine(src, "command.txt"), "21|logo.bin|Start-up logo" & vbCr & "22|strings.txt|Texts")
        IO.Compression.ZipFile.CreateFromDirectory(src, Path.Combine(dir, "res.zip"))
        app.Run(Sub() app.Form.Menu_Help_LoadResourceFiles_Click(Nothing, EventArgs.Empty))
        Dim upload As UploadResourcesUI = app.Run(Function() IxlaTra.My.MyProject.Forms.UploadResourcesUI)
        ' The zip is chosen in the open dialog, then the completion message gets OK.
        app.Answer(ProgramHarness.Choose(Path.Combine(dir, "res.zip")), ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub()
                    upload.OpenFileDialog1.InitialDirectory = dir
                    upload.Button_Go.PerformClick()
                End Sub)
        ' The link logs how many files it kept when the upload ends; two entries were in
        ' command.txt.
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("resource upload ends (2 files kept)"))
        ' Received keeps each uploaded resource as its id with its bytes, in the order they were
        ' sent.
        Assert.Equal(21, inst.Link.Received(0).Key)
        Assert.Equal(logo, inst.Link.Received(0).Value)
        Assert.Equal("22:Northwind OTDR", inst.Link.Received(1).Key & ":" & System.Text.Encoding.ASCII.GetString(inst.Link.Received(1).Value))
        ' An instrument that does not acknowledge: the upload gives up and its window closes.
        Silence()
        app.Run(Sub() app.Form.Menu_Help_LoadResourceFiles_Click(Nothing, EventArgs.Empty))
        upload = app.Run(Function() IxlaTra.My.MyProject.Forms.UploadResourcesUI)
        ' Only the file choice is answered; with the link silent, no completion message is
        ' expected.
        app.Answer(ProgramHarness.Choose(Path.Combine(dir, "res.zip")))
        app.Run(Sub() upload.Button_Go.PerformClick())
        ' Checked right after the click returns, so the window must already be closed by then.
        Assert.False(app.Run(Function() upload.Visible))
    End Sub

    <Fact>
    Public Sub SendsAFirmwareImageThatTheInstrumentChecksAndAccepts()
        Plug("7000a", "FTE-7000-A (OTDR)")
        ' FirmwareSize bytes, all zero to start, filled from the front with a 512 × 512 grey
        ' pattern.
        Dim image(IxlaTraLink.FirmwareSize - 1) As Byte
        inst.Link.Gray(512, 512, 3, 0, 255).CopyTo(image, 0)
        ' Only the first 200000 bytes are saved, so the program receives a file shorter than the
        ' full image.
        File.WriteAllBytes(Path.Combine(dir, "fw.bin"), image.Take(200000).ToArray())
        Dim shown As String = Nothing
        app.Answer(Sub(f)
                   CType(f, _7000A_FirmwareUpgradeUI).OpenFileDialog1.InitialDirectory = dir
                   ' The upgrade window is answered by setting its folder and posting the click,
                   ' so the answer handler returns before the upgrade starts.
                   f.BeginInvoke(Sub() CType(f, _7000A_FirmwareUpgradeUI).Button_Upgrade.PerformClick())
               End Sub,
               ProgramHarness.Choose(Path.Combine(dir, "fw.bin")),
               Sub(f)
                   ' The caption of the final message is captured and later compared with
                   ' "Complete".
                   shown = f.Text
                   f.DialogResult = DialogResult.OK
               End Sub)
        app.Run(Sub() app.Form.Menu_Help_7000AFirmwareUpdate_Click(Nothing, EventArgs.Empty))
        Assert.Contains("firmware image of 262144 bytes accepted", inst.Logged)
        ' The program pads the file with zeros to the full size: 200000 + 62144 = 262144 bytes,
        ' the size the link logs as accepted.
        Assert.Equal(image.Take(200000).Concat(New Byte(62143) {}), inst.Link.Firmware)
        Assert.Equal("Complete", shown)
    End Sub

    <Fact>
    Public Sub FirmwareUpgradeWithNoInstrumentConnectedSendsNothingAndSaysSo()
        ' No instrument is plugged in, so the content of the file does not matter.
        File.WriteAllBytes(Path.Combine(dir, "fw.bin"), {1, 2, 3})
        Dim ui As _7000A_FirmwareUpgradeUI = Nothing
        app.Answer(Sub(f)
                   ui = CType(f, _7000A_FirmwareUpgradeUI)
                   ui.OpenFileDialog1.InitialDirectory = dir
                   f.BeginInvoke(Sub() ui.Button_Upgrade.PerformClick())
               End Sub,
               ProgramHarness.Choose(Path.Combine(dir, "fw.bin")),
               ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub() app.Form.Menu_Help_7000AFirmwareUpdate_Click(Nothing, EventArgs.Empty))
        ' ui comes from the first answer, and its ClosingMessage records why nothing was sent.
        Assert.Equal("No instrument is connected. The firmware was not sent.", ui.ClosingMessage)
    End Sub

    <Fact>
    Public Sub ReceivesTheRecordThe8100Pushes()
        Plug("8100", "FTE-8100 (OSA)")
        inst.Link.Command("osa")
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("pushed osa") AndAlso File.Exists(Landed("SPECTRUM-1.osa")))
        Thread.Sleep(500)
        ' The saved .osa must equal the first 1056 bytes of the link's record.
        Assert.Equal(inst.Link.OsaFile("SPECTRUM-1").Take(1056), File.ReadAllBytes(Landed("SPECTRUM-1.osa")))
        ' Listed in the OSA tab, it opens in its graph with the stand-in's channels.
        app.Run(Sub()
                    ' Tab index 1 is the OSA tab, whose file list is refreshed before the
                    ' double-click.
                    app.Form.Tab_Control.SelectedIndex = 1
                    app.Form.FileList_Refresh()
                End Sub)
        app.DoubleClickFile("SPECTRUM-1.osa")
        Dim p() As Double = OsaWriter.DwdmPowers(1)
        Assert.Equal(p.Length, app.Run(Function() app.Form.OSAFileData.NumChannels))
        ' Point 1 of the first curve must show the first channel's power to 2 decimal places.
        Assert.Equal(p(0), app.Run(Function() app.Form.OSA_Graph.GraphPane.CurveList(0).Points(1).Y), 2)
        app.Run(Sub() app.Form.Tab_Control.SelectedIndex = 0)
    End Sub

    <Fact>
    Public Sub ClosingTheProgramTellsTheInstrument()
        Plug("7500a", "FTE-7500-A (OTDR)")
        ' Calls the main form's closing handler directly, with a user close that is not cancelled,
        ' so the window itself stays open.
        app.Run(Sub() app.Form.frmMain_Closing(app.Form, New FormClosingEventArgs(CloseReason.UserClosing, False)))
        ' The log line shows the program told the instrument it was closing.
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("got 0x04"))
        inst.Dispose()
        inst = Nothing
        ' The window stays open for the other tests: its connection manager starts over.
        app.Run(Sub()
                    ' Disconnect(False) and a restart of the connection timer put the shared
                    ' window back into looking for an instrument, for the tests that follow.
                    app.Form.Disconnect(False)
                    app.Form.ConnectionManagerTimer.Start()
                End Sub)
    End Sub

    <Fact>
    Public Sub APushSplitAcrossReadsLandsWhole()
        Plug("7000a", "FTE-7000-A (OTDR)")
        Dim lts As Byte() = inst.Link.LtsFile(3)
        ' BitConverter gives the length with its low byte first on a little-endian machine;
        ' reversing it gives big-endian order.
        Dim size As Byte() = BitConverter.GetBytes(lts.Length).Reverse().ToArray()
        For Each piece As Byte() In {IxlaTraLink.Ascii("7000A_"), IxlaTraLink.Ascii("LTS" & ChrW(6) & "LOSS-3").Concat(size).ToArray(), lts.Take(40).ToArray(), lts.Skip(40).ToArray()}
            ' The pieces are written straight to the port, bypassing the link, and 400 ms apart,
            ' so the program receives the push in separate reads.
            inst.Port.Write(piece)
            Thread.Sleep(400)
        Next
        ProgramHarness.WaitFor(Function() File.Exists(Landed("LOSS-3.lts")))
        Thread.Sleep(300)
        ' The file must be the whole LTS file, even though its bytes arrived in four pieces.
        Assert.Equal(lts, File.ReadAllBytes(Landed("LOSS-3.lts")))
    End Sub

End Class
