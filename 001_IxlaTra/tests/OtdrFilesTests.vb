''' <summary>
''' The OTDR tab's file, graph, analysis and print jobs, run in the program's own window on .sor
''' files the stand-in instrument writes (SorWriter: feeder 1310/1550 nm and its far-end 1550 nm
''' trace, a drop fiber with a macrobend at 1310/1550 nm, a multimode campus fiber at 850 nm; the
''' drop and campus files are certifications with a TREND block).
''' </summary>
<Collection("frmMain")>
Public Class OtdrFilesTests
    Implements IDisposable

    ''' <summary>
    ''' The same shared harness as the other "frmMain" classes, one window for the whole collection.
    ''' </summary>
    Private ReadOnly app As ProgramHarness
    ''' <summary>
    ''' A fresh folder for each test instance, written by the constructor. OpenFolder expects its
    ''' six .sor files.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "otdr-files-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The values of SettingNames as they were before the test, restored in Dispose.
    ''' </summary>
    Private ReadOnly saved As New Dictionary(Of String, Object)
    ''' <summary>
    ''' The five settings these tests change: folder, left-click snap, analysis mode, loss mode and
    ''' the Range column's visibility.
    ''' </summary>
    Private Shared ReadOnly SettingNames() As String = {"FileDirectory", "GraphLeftClickSnap", "AnalysisMode_Certification", "LossMode", "ColumnEnabled_Range"}

    Public Sub New(app As ProgramHarness)
        Me.app = app
        ' Writes feeder_1310, feeder_1550, feeder_1550_BA, drop_1310, drop_1550 and
        ' campus_850.sor, the six files the listings count.
        SorWriter.WriteSamples(dir)
        For Each n In SettingNames
            ' Read by name through the settings indexer, so each value is stored as an Object.
            saved(n) = IxlaTra.My.MySettings.Default(n)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        app.Run(Sub()
                    ' Unloading saves traces, so it is done first, while the settings are still
                    ' the test's.
                    app.Form.ClearTraces()
                    ' The unit tests switch to miles or kilofeet. Kilometers are set back through
                    ' the same toolbar handler the user would click.
                    If UoM.GetCurrent() <> UoM.Unit.KILOMETERS Then app.Form.OTDR_ToolBarClick_UnitKM(Nothing, Nothing)
                    For Each n In SettingNames
                        IxlaTra.My.MySettings.Default(n) = saved(n)
                    Next
                    ' Saved so a changed setting does not carry into the next run.
                    IxlaTra.My.MySettings.Default.Save()
                    ' A column-click sort installs a sorter. Without clearing it, later listings
                    ' would come out sorted.
                    app.Form.ListView_FileList.ListViewItemSorter = Nothing
                    app.Form.ListView_FileList.Sorting = SortOrder.None
                    app.Form.Tab_Control.SelectedIndex = 0
                    ' Back on the first tab with a refresh, then the list is awaited so the next
                    ' test does not start during an update.
                    app.Form.FileList_Refresh()
                End Sub)
        app.WaitForFileList()
    End Sub

#Region "Driving the window"
    ''' <summary>Runs a Private member of frmMain (a handler) on the UI thread.</summary>
    Private Function Handler(name As String, ParamArray args() As Object) As Object
        ' Found by name on frmMain, public or not, and invoked on the UI thread. Subs return
        ' Nothing. An overloaded name would make GetMethod throw.
        Return app.Run(Function() GetType(frmMain).GetMethod(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(app.Form, args))
    End Function

    ''' <summary>File > Open Folder, choosing folder in the folder dialog; waits for the list.</summary>
    Private Sub OpenFolder(folder As String, count As Integer)
        ' The answer fills the folder dialog's path and accepts it before the menu item opens it.
        Dim done = app.Answer(Sub(f)
                              app.Form.FolderBrowserDialog.SelectedPath = folder
                              f.DialogResult = DialogResult.OK
                          End Sub)
        app.Run(Sub() app.Form.Menu_File_Open_Click(Nothing, Nothing))
        ' Called once the menu item has run, before the list is awaited.
        done()
        WaitForList(count)
    End Sub

    Private Sub WaitForList(count As Integer)
        ' Both an idle worker and the exact count: the list can still hold the previous folder's
        ' items, e.g. 6 while waiting for the 1 of a sub-folder.
        ProgramHarness.WaitFor(Function() app.Run(Function() Not app.Form.BackgroundWorker_UpdateFileList.IsBusy AndAlso app.Form.ListView_FileList.Items.Count = count))
    End Sub

    ''' <summary>The file list's row of a file: its columns after the name, joined by |.</summary>
    Private Function Row(name As String) As String
        ' SubItems(0) is the item's own text, the file name, so Skip(1) leaves date, range,
        ' wavelength, pulse and pass/fail.
        Return app.Run(Function() String.Join("|", app.Form.ListView_FileList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = name).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(1).Select(Function(s) s.Text)))
    End Function

    ''' <summary>Selects a row of the Event Table sub-tab, as a click on it does.</summary>
    Private Sub SelectEventRow(text As String)
        app.Run(Sub()
                    ' Switched to the Event Table sub-tab first, then the row is matched by its
                    ' first-column text, such as "Event 3" or "Span 0 - 1".
                    app.Form.TabControl2.SelectedTab = app.Form.Tab_EventTable
                    app.Form.ListView_EventList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = text).Selected = True
                End Sub)
    End Sub

    ''' <summary>Loads two files (primary, then secondary), runs a Features item and answers the box it shows.</summary>
    Private Function OnPair(primaryName As String, secondaryName As String, feature As Action, answerWith As Action(Of Form)) As String
        ' Starting from nothing makes the first file the primary and the second the secondary.
        app.Run(Sub() app.Form.ClearTraces())
        app.DoubleClickFile(primaryName)
        app.DoubleClickFile(secondaryName)
        ' Registered before the feature runs so the box it shows is answered.
        Dim shown = app.Answer(answerWith)
        app.Run(feature)
        ' The text of the box that was answered, e.g. the macro bend count.
        Dim text = shown()
        ' A feature that saves refreshes the list; the next unloading saves again, so wait for the
        ' list as the user sees it (its worker reads an empty file in the instant a save begins).
        app.WaitForFileList()
        Return text
    End Function

    Private Function Primary() As OTDR_Trace_Class
        ' Nothing when no trace is loaded. Several tests assert exactly that.
        Return app.Run(Function() app.Form.OTDR.Graph.PrimaryTrace)
    End Function

    ''' <summary>The file read again by the program's own reader, pass/fail judged.</summary>
    Private Function Reopen(name As String) As OTDR_Trace_Class
        ' Read straight from disk with the program's reader, independent of what the graph holds,
        ' so assertions see what was written.
        Dim t As New OTDR_Trace_Class(Path.Combine(dir, name))
        Assert.True(app.Run(Function() t.Load()))
        ' Fills each event's pass flags under the current settings, so the result depends on
        ' AnalysisMode_Certification at call time.
        app.Run(Sub() t.DeterminePassFail())
        Return t
    End Function

    Private Shared Function Events(t As OTDR_Trace_Class) As List(Of OTDR_Event_Class)
        ' The collection holds spans between events. Filtering them out leaves the events, e.g. 7
        ' of feeder_1550's 14 rows.
        Return t.Events.Collection.Cast(Of OTDR_Event_Class).Where(Function(e) Not e.Flags.Span).ToList()
    End Function

    Private Shared Function Spans(t As OTDR_Trace_Class) As List(Of OTDR_Event_Class)
        Return t.Events.Collection.Cast(Of OTDR_Event_Class).Where(Function(e) e.Flags.Span).ToList()
    End Function

    ''' <summary>All cell texts of a sub-tab's tables.</summary>
    Private Shared Function Cells(tables() As My_Table_Class) As String
        ' Tables that are Nothing are skipped. All cells are flattened into one "|"-joined string
        ' for Contains checks.
        Return String.Join("|", tables.Where(Function(t) t IsNot Nothing).SelectMany(Function(t) t.cells).SelectMany(Function(r) r).Select(Function(c) c.text))
    End Function

    ''' <summary>
    ''' Named with a trailing underscore because Path already means System.IO.Path here.
    ''' </summary>
    Private Function Path_(name As String) As String
        Return Path.Combine(dir, name)
    End Function
#End Region

#Region "Jobs"
    <Fact>
    Public Sub OpenFolderListsTheTracesWithPassFail()
        OpenFolder(dir, 6)
        Assert.Equal(dir, app.Run(Function() app.Form.TextBox_FileListDirectory.Text))
        ' Columns after the name: date, range, wavelength, pulse width and pass/fail.
        Assert.Equal("12/01/2026|64 km|1310 nm|1000 ns|Pass", Row("feeder_1310.sor"))
        Assert.Equal("12/01/2026|4 km|850 nm|30 ns|Fail", Row("campus_850.sor"))
    End Sub

    <Fact>
    Public Sub TheProjectListOpensASubFolderAndGoesBack()
        Directory.CreateDirectory(Path_("site B"))
        ' A sub-folder holding one trace, so opening it lists exactly one file.
        File.Copy(Path_("campus_850.sor"), Path.Combine(dir, "site B", "campus_850.sor"))
        OpenFolder(dir, 6)
        Dim openProject = Sub(text As String)
                              ' Matched with EndsWith because the project list adds text before
                              ' the folder name.
                              app.Run(Sub() app.Form.ListView_ProjectList.Items.Cast(Of ListViewItem).First(Function(i) i.Text.EndsWith(text)).Selected = True)
                              ' The double-click handler is called with a two-click left-button
                              ' event after the row is selected.
                              Handler("ListView_ProjectList_MouseDoubleClick", Nothing, New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0))
                          End Sub
        openProject("site B")
        WaitForList(1)
        Assert.Equal("12/01/2026|4 km|850 nm|30 ns|Fail", Row("campus_850.sor"))
        ' "[BACK]" returns to the parent folder, whose six traces are listed again (the sub-folder
        ' itself is not counted).
        openProject("[BACK]")
        WaitForList(6)
    End Sub

    <Fact>
    Public Sub AColumnClickSortsTheFileListOneWayThenTheOther()
        OpenFolder(dir, 6)
        ' The first click on the wavelength puts the longest first.
        Handler("ListView_FileList_ColumnClick", Nothing, New ColumnClickEventArgs(3))
        Assert.Equal("1550 nm", app.Run(Function() app.Form.ListView_FileList.Items(0).SubItems(3).Text))
        Handler("ListView_FileList_ColumnClick", Nothing, New ColumnClickEventArgs(3))
        ' The second click reverses the order. campus_850 is the only 850 nm trace, so it comes
        ' first.
        Assert.Equal("campus_850.sor", app.Run(Function() app.Form.ListView_FileList.Items(0).Text))
    End Sub

    <Fact>
    Public Sub TheColumnChooserHidesAColumn()
        OpenFolder(dir, 6)
        app.Run(Sub()
                    ' The default instance from My.Forms, shown and driven directly.
                    Dim cs = IxlaTra.My.MyProject.Forms.File_List_Column_Select
                    cs.Show()
                    cs.CheckBox_FileListColumnSelect_Range.Checked = False
                    cs.Button_FileListColumnSelect_Save.PerformClick()
                End Sub)
        WaitForList(6)
        ' The Range column is hidden by zero width, not removed, so column 3 keeps its index and a
        ' visible width.
        Assert.Equal(0, app.Run(Function() app.Form.ListView_FileList.Columns(2).Width))
        Assert.NotEqual(0, app.Run(Function() app.Form.ListView_FileList.Columns(3).Width))
    End Sub

    <Fact>
    Public Sub RefreshListsAFileAddedToTheFolder()
        OpenFolder(dir, 6)
        File.Copy(Path_("drop_1310.sor"), Path_("drop_1310 copy.sor"))
        ' The copy was made after listing, so only the refresh brings the count to 7.
        Handler("FileList_ContextMenuStrip_Refresh_Click", Nothing, EventArgs.Empty)
        WaitForList(7)
    End Sub

    <Fact>
    Public Sub OpeningTracesFillsGraphMapAndSubTabs_UnloadingKeepsTheView()
        OpenFolder(dir, 6)
        app.DoubleClickFile("feeder_1550.sor")
        ' The first double-click loads the primary, the second the secondary.
        app.DoubleClickFile("feeder_1550_BA.sor")
        app.Run(Sub()
                    Dim g = app.Form.OTDR.Graph
                    Assert.Equal(Path_("feeder_1550.sor"), g.PrimaryTrace.FilePath)
                    Assert.Equal(Path_("feeder_1550_BA.sor"), g.SecondaryTrace.FilePath)
                    ' Curves are keyed by file path: the primary is drawn red, the secondary blue.
                    Assert.Equal(Color.Red, g.GraphControl.GraphPane.CurveList(Path_("feeder_1550.sor")).Color)
                    Assert.Equal(Color.Blue, g.GraphControl.GraphPane.CurveList(Path_("feeder_1550_BA.sor")).Color)
                    ' The overview map carries the full 2400-point trace.
                    Assert.Equal(2400, app.Form.OTDR.Map.GraphControl.GraphPane.CurveList(Path_("feeder_1550.sor")).NPts)
                    ' Summary, Identification, Thresholds and Measurements show the primary trace.
                    Dim summary = Cells(app.Form.OTDR.SummaryTab.Tables)
                    Assert.Contains("1550 nm", summary)
                    Assert.Contains("64 km", summary)
                    Assert.Contains("1000 ns", summary)
                    Assert.Contains("Fail", summary)
                    app.Form.TabControl2.SelectedTab = app.Form.Tab_Identification
                    ' The tab is selected and repainted before its tables are read.
                    app.Form.Tab_Identification.Refresh()
                    Assert.Contains("CBL-01", Cells(app.Form.OTDR.IdentificationTab.Tables))
                    Assert.Contains("Cabinet 7", Cells(app.Form.OTDR.IdentificationTab.Tables))
                    Assert.NotEqual("", Cells(app.Form.OTDR.ThresholdTab.Tables).Replace("|", ""))
                    Assert.Contains("dB", Cells(app.Form.OTDR.MeasurementTab.Tables))
                    ' The event table: a span before each of the seven events the instrument found.
                    Dim rows = app.Form.ListView_EventList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & "," & i.SubItems(1).Text).ToList()
                    ' Seven events, each with a span before it: 7 + 7 rows.
                    Assert.Equal(14, rows.Count)
                    Assert.Equal({"Event 1,Fail", "Event 2,Pass", "Event 3,Pass", "Event 4,Fail"}, rows.Where(Function(r) r.StartsWith("Event")).Take(4))
                    ' The schematic has one item per event-table row.
                    Assert.Equal(14, app.Form.OTDR.SchematicTab.items.Count)
                End Sub)
        ' The primary's file-list entry takes its curve's red.
        Assert.Equal(Color.Red, app.Run(Function() app.Form.ListView_FileList.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "feeder_1550.sor").ForeColor))

        ' Unloading the primary writes its cursors into the file; the secondary becomes primary.
        app.Run(Sub() app.Form.MoveToIndex(640))
        ' A double-click on a loaded file unloads it.
        app.DoubleClickFile("feeder_1550.sor")
        Assert.Equal(Path_("feeder_1550_BA.sor"), Primary().FilePath)
        ' Whichever of A and B was active holds 640 in the saved file.
        Assert.Contains(640, {Reopen("feeder_1550.sor").CursorAIndex, Reopen("feeder_1550.sor").CursorBIndex})
        app.DoubleClickFile("feeder_1550_BA.sor")
        Assert.Null(Primary())
        ' With no trace left, the summary no longer shows the feeder's wavelength.
        Assert.DoesNotContain("1550 nm", app.Run(Function() Cells(app.Form.OTDR.SummaryTab.Tables)))
    End Sub

    ''' <summary>Opens the folder and loads the trace (the tests of the graph's work start from it).</summary>
    Private Function OpenTrace(name As String) As Class_OTDR_Graph
        OpenFolder(dir, 6)
        app.DoubleClickFile(name)
        Return app.Run(Function() app.Form.OTDR.Graph)
    End Function

    ''' <summary>A mouse button pressed and released on the graph (or the map) at a distance and level.</summary>
    Private Sub ClickAt(graph As ZedGraph.ZedGraphControl, x As Double, y As Double, button As MouseButtons)
        app.Run(Sub()
                    ' Data coordinates to pane pixels. The screen cursor is placed there too, and
                    ' the event carries the same pixel.
                    Dim px = graph.GraphPane.GeneralTransform(New PointF(CSng(x), CSng(y)), ZedGraph.CoordType.AxisXYScale)
                    Cursor.Position = graph.PointToScreen(Point.Round(px))
                    Dim e As New MouseEventArgs(button, 1, CInt(px.X), CInt(px.Y), 0)
                    ' The map and the main graph have their own handlers. Down and up together
                    ' make one complete click.
                    If graph Is app.Form.OTDR.Map.GraphControl Then
                        app.Form.OTDR_Map_MouseDownEvent(graph, e)
                        app.Form.OTDR_Map_MouseUpEvent(graph, e)
                    Else
                        app.Form.OTDR_Graph_MouseDownEvent(graph, e)
                        app.Form.OTDR_Graph_MouseUpEvent(graph, e)
                    End If
                End Sub)
    End Sub

    <Fact>
    Public Sub AClickOnTheGraphPutsTheActiveCursorThere()
        Dim g = OpenTrace("feeder_1310.sor")
        ' Snap on for this test. Dispose restores the stored value.
        app.Run(Sub() IxlaTra.My.MySettings.Default.GraphLeftClickSnap = True)
        ClickAt(g.GraphControl, 10, 20, MouseButtons.Left)
        ' Going by the asserted figures, points are about 26.7 m apart on this trace, so 10 km
        ' lands near index 375.
        Assert.InRange(g.ActiveCursorIndex, 370, 380)
    End Sub

    <Fact>
    Public Sub ArrowKeysStepTheCursorAndEnterJumpsToTheNextEvent()
        Dim g = OpenTrace("feeder_1310.sor")
        app.Run(Sub() app.Form.MoveToIndex(375))
        app.Run(Sub() g.OTDR_Graph_KeyDown(New KeyEventArgs(Keys.Right)))
        ' The range allows the right arrow to step one point or a few.
        Assert.InRange(g.ActiveCursorIndex, 376, 381)
        ' The bend at 7.8 km is behind it, the connector at 12.4 km ahead.
        app.Run(Sub() g.OTDR_Graph_KeyDown(New KeyEventArgs(Keys.Enter)))
        ' Enter skips the bend near point 291 (7.8 km), which is behind the cursor, and lands on
        ' the connector at 464 (12.4 km ≈ 464 × 26.7 m).
        Assert.Equal(464.0, g.ActiveCursorIndex)
    End Sub

    <Fact>
    Public Sub ARightClickSwapsTheActiveCursor()
        Dim g = OpenTrace("feeder_1310.sor")
        Dim wasA = g.Cursors(0).Active
        ClickAt(g.GraphControl, 10, 20, MouseButtons.Right)
        ' A right click makes the other cursor active, so A's active flag flips.
        Assert.NotEqual(wasA, g.Cursors(0).Active)
    End Sub

    <Fact>
    Public Sub TheWheelThePresetsAndTheZoomScrollbarZoom()
        Dim g = OpenTrace("feeder_1310.sor")
        app.Run(Sub() app.Form.MouseWheelZoom(120))
        ' One wheel notch, 120, gives zoom 1.2.
        Assert.Equal(1.2, g.Zoom, 6)
        app.Run(Sub() app.Form.OTDR_ToolBarClick_Zoom8x(Nothing, Nothing))
        ' The 8x preset sets both axes to 8.
        Assert.Equal({8.0, 8.0}, {g.Zoom, g.ZoomY})
        app.Run(Sub()
                    app.Form.VScrollBar1.Value = 40
                    ' Setting Value from code does not raise Scroll, so the handler is called with
                    ' the event a thumb drag would give.
                    app.Form.VScrollBar1_Scroll(Nothing, New ScrollEventArgs(ScrollEventType.ThumbPosition, 40))
                End Sub)
        ' Here a bar value of 40 gives zoom 4.0.
        Assert.Equal(4.0, g.Zoom, 6)
    End Sub

    <Fact>
    Public Sub TheCursorScrollbarMovesTheCursor()
        Dim g = OpenTrace("feeder_1310.sor")
        app.Run(Sub()
                    app.Form.HScrollBar1.Value = 100
                    ' As with the zoom bar, the handler is called directly. Value 100 puts the
                    ' cursor on point 100.
                    app.Form.HScrollBar1_Scroll(Nothing, New ScrollEventArgs(ScrollEventType.ThumbPosition, 100))
                End Sub)
        Assert.Equal(100.0, g.ActiveCursorIndex)
    End Sub

    <Fact>
    Public Sub AClickOnTheOverviewMapMovesTheCursor()
        Dim g = OpenTrace("feeder_1310.sor")
        ClickAt(app.Run(Function() app.Form.OTDR.Map.GraphControl), 5, 20, MouseButtons.Left)
        ' 5 km at about 26.7 m a point is near 187, inside the 180–195 allowed.
        Assert.InRange(g.ActiveCursorIndex, 180, 195)
    End Sub

    <Fact>
    Public Sub LsaLossModeShowsSpliceZonesWhoseHandlesMoveTheirEnds()
        Dim g = OpenTrace("feeder_1310.sor")
        ' The cursor is placed before LSA is chosen, so the splice zones belong to this cursor.
        app.Run(Sub() app.Form.MoveToIndex(375))
        app.Run(Sub() app.Form.OTDR_ToolBarClick_LossMode_LSA(Nothing, Nothing))
        Assert.Equal("LSA", IxlaTra.My.MySettings.Default.LossMode)
        Dim zoneEnd = g.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset
        app.Run(Sub()
                    ' Marks end-point handle 1 as grabbed, as a mouse-down on it would. Setting it
                    ' to -1 afterwards releases the handle.
                    app.Form.CursorOnSplicePoint = 1
                    ' The X of the trace point 100 points before the cursor, in display units.
                    Dim x = g.GraphControl.GraphPane.CurveList(Primary().FilePath).Points(CInt(g.ActiveCursorIndex) - 100).X
                    Dim px = g.GraphControl.GraphPane.GeneralTransform(New PointF(CSng(x), 20), ZedGraph.CoordType.AxisXYScale)
                    Cursor.Position = g.GraphControl.PointToScreen(Point.Round(px))
                    ' One drag-timer tick reads the screen cursor and moves the grabbed end there.
                    app.Form.ScrollTimer_GraphCursorDrag_Tick(Nothing, Nothing)
                    app.Form.CursorOnSplicePoint = -1
                End Sub)
        ' The end now sits about 100 points before the cursor.
        Assert.InRange(g.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset, -101, -99)
        Assert.NotEqual(zoneEnd, g.ActiveCursor.SpliceZones(0).EndPoints(0).CursorOffset)
    End Sub

    <Fact>
    Public Sub TheIorIsWrittenToTheFileAndScalesTheDistances()
        OpenTrace("feeder_1310.sor")
        Dim eof0 = Primary().EOF.DistanceInKilometers
        app.Run(Sub() app.Form.TSB_IOR_Box.Text = "1.5")
        ' The value is applied on Enter through the box's KeyDown handler.
        Handler("IORbox_KeyDown", Nothing, New KeyEventArgs(Keys.Enter))
        Assert.Equal("1.5", Reopen("feeder_1310.sor").IOR)
        ' Distance is inversely proportional to the index of refraction, so each distance scales
        ' by 1.4682/1.5: 10 km becomes about 9.79 km.
        Assert.Equal(eof0 * 1.4682 / 1.5, Reopen("feeder_1310.sor").EOF.DistanceInKilometers, 2)
    End Sub

    ''' <summary>
    ''' Add Event (frmAddEvent, a splice) with the active cursor moved to an index as a jump to an
    ''' event moves it; with a second index, that point's distance is typed as the location.
    ''' </summary>
    Private Sub AddSplice(cursorIndex As Integer, Optional locationIndex As Integer = -1)
        app.Run(Sub()
                    ' Moved and redrawn as a jump to an event would leave it, before Add Event
                    ' reads the cursor.
                    app.Form.MoveToIndex(cursorIndex)
                    app.Form.OTDR.Graph.Refresh()
                End Sub)
        Handler("Button_AddEvent_Click", Nothing, EventArgs.Empty)
        app.Run(Sub()
                    ' The dialog the handler opened, reached through its My.Forms default
                    ' instance.
                    Dim dialog As frmAddEvent = IxlaTra.My.MyProject.Forms.frmAddEvent
                    dialog.cmbEventType.SelectedIndex = 1
                    ' Typed as the X of the trace point at that index with four decimals, so the
                    ' dialog places the event there instead of at the cursor.
                    If locationIndex >= 0 Then dialog.Location.Text = app.Form.OTDR.Graph.PrimaryTraceCurve(locationIndex).X.ToString("f4")
                    dialog.OK_Button.PerformClick()
                End Sub)
    End Sub

    <Fact>
    Public Sub EventEditsAreWrittenToTheFileAndShownOnReopen()
        OpenFolder(dir, 6)
        app.DoubleClickFile("drop_1550.sor")
        ' Add Event at the active cursor (frmAddEvent, a splice).
        AddSplice(350)
        ' The splice at 350 sits between 239 and 434 in index order.
        Assert.Equal({74, 239, 350, 434, 629}, Events(Reopen("drop_1550.sor")).Select(Function(e) e.Index))
        ' The loaded trace agrees with the file: five events.
        Assert.Equal(5, Events(Primary()).Count)
        SelectEventRow("Event 3")
        ' "Event 3" is now the splice added at 350, and it is the one removed.
        Handler("Button_RemoveEvent_Click", Nothing, EventArgs.Empty)
        Assert.Equal({74, 239, 434, 629}, Events(Reopen("drop_1550.sor")).Select(Function(e) e.Index))

        ' Launch on the first span, receive on the last: the event before it becomes the end.
        SelectEventRow("Span 0 - 1")
        Handler("Button_EventSetLaunch_Click", Nothing, EventArgs.Empty)
        SelectEventRow("Span 3 - 4")
        ' Span 3 - 4 is the last of the four spans left after the removal.
        Handler("Button_EventSetReceive_Click", Nothing, EventArgs.Empty)
        Dim t = Reopen("drop_1550.sor")
        Assert.True(Spans(t)(0).Flags.Launch)
        Assert.True(Spans(t)(3).Flags.Receive)
        ' The fiber end moves to 434, the event before the receive span.
        Assert.Equal(434, t.EOF.Index)
        ' The launch point is the first span's end index × meters per point / 1000, in kilometers.
        Assert.Equal(Spans(t)(0).SpanEndIndex * t.MetersPerPoint / 1000, t.GetLaunchLocationInKm(), 6)
        ' Set the fiber end back on the last event (that clears the receive).
        SelectEventRow("Event 4")
        Handler("Button_SetEventAsEOF_Click", Nothing, EventArgs.Empty)
        t = Reopen("drop_1550.sor")
        Assert.Equal(629, t.EOF.Index)
        ' Moving the end back to the last event drops every receive flag.
        Assert.False(Spans(t).Any(Function(e) e.Flags.Receive))

        ' Recalculate an event's loss from the trace (written with the trace).
        SelectEventRow("Event 2")
        Handler("RecalculateEventLoss_ToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        ' Index 1 is Event 2, since Events lists events in order without spans.
        Dim recalculated = Events(Primary())(1).Loss
        ' Unloading writes the recalculated loss to the file.
        app.Run(Sub() app.Form.ClearTraces())
        Assert.Equal(recalculated, Events(Reopen("drop_1550.sor"))(1).Loss, 3)

        ' Add Event at a location typed in, away from the cursor: the event goes there.
        app.DoubleClickFile("drop_1550.sor")
        AddSplice(100, 500)
        ' The cursor was at 100 but the typed location was point 500's distance, so the event is
        ' at 500. Sorted before the comparison.
        Assert.Equal({74, 239, 434, 500, 629}, Events(Reopen("drop_1550.sor")).Select(Function(e) e.Index).OrderBy(Function(i) i))
    End Sub

    <Fact>
    Public Sub BatchLaunchReceiveAndTestStandards_ForPrimarySelectionAndFolder()
        OpenFolder(dir, 6)
        app.DoubleClickFile("drop_1310.sor")
        ' Launch on the loaded trace only.
        app.Run(Sub() app.Form.Menu_Edit_SetLaunch_Primary_Click(Nothing, Nothing))
        Assert.True(Spans(Reopen("drop_1310.sor"))(0).Flags.Launch)
        app.Run(Sub() app.Form.ClearTraces())
        app.SelectFiles("feeder_1310.sor", "feeder_1550.sor")
        Dim msg = app.Answer(ProgramHarness.Result(DialogResult.OK))
        ' Receive on the two selected files. The completion box is answered with OK.
        app.Run(Sub() app.Form.Menu_Edit_SetReceive_Selected_Click(Nothing, Nothing))
        Assert.Equal("Complete", msg())
        Assert.True(Spans(Reopen("feeder_1550.sor")).Last().Flags.Receive)
        ' The unselected far-end file is untouched.
        Assert.False(Spans(Reopen("feeder_1550_BA.sor")).Last().Flags.Receive)
        msg = app.Answer(ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub() app.Form.Menu_Edit_SetLaunchReceive_Folder_Click(Nothing, Nothing))
        msg()
        ' Every .sor in the folder is checked after the folder-wide command. The file name is the
        ' failure message.
        For Each f In Directory.GetFiles(dir, "*.sor")
            Dim t = Reopen(Path.GetFileName(f))
            Assert.True(Spans(t).First().Flags.Launch AndAlso Spans(t).Last().Flags.Receive, f)
        Next

        ' Test standards are kept in the certification (TREND) block.
        app.DoubleClickFile("campus_850.sor")
        app.Run(Sub() app.Form.Menu_Edit_SetTestStandard_Primary_1G_SX_OM1_Click(Nothing, Nothing))
        Assert.Equal("1G-SX OM1", Reopen("campus_850.sor").TestStandard.Name)
        ' The loaded trace takes the standard too, not just its file.
        Assert.Equal("1G-SX OM1", Primary().TestStandard.Name)
        app.Run(Sub() app.Form.ClearTraces())
        app.SelectFiles("drop_1310.sor", "drop_1550.sor")
        msg = app.Answer(ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub() app.Form.Menu_Edit_SetTestStandard_Selection_1G_LX_SM_Click(Nothing, Nothing))
        msg()
        Assert.Equal("1G-LX SM", Reopen("drop_1550.sor").TestStandard.Name)
        ' The selection command leaves unselected files as they were.
        Assert.Equal("1G-SX OM1", Reopen("campus_850.sor").TestStandard.Name)
        msg = app.Answer(ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub() app.Form.Menu_Edit_SetTestStandard_Folder_1G_SX_OM1_Click(Nothing, Nothing))
        msg()
        ' The folder command replaces the 1G-LX SM just written to drop_1310.
        Assert.Equal("1G-SX OM1", Reopen("drop_1310.sor").TestStandard.Name)
    End Sub

    ''' <summary>On the UI thread: a click on the Thresholds tables opens the editor, set to Custom.</summary>
    Private Function OpenThresholdEditor() As Form_Threshold_Editor
        ' Must be called on the UI thread because it touches the controls directly. A click 2 px
        ' inside the first table opens the editor; preset index 0 is Custom.
        Dim r = app.Form.OTDR.ThresholdTab.Tables(0).rect
        app.Form.OTDR.ThresholdTab.MouseClick(Nothing, New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0))
        Dim te = IxlaTra.My.MyProject.Forms.Form_Threshold_Editor
        te.ComboBox_Presets.SelectedIndex = 0
        Return te
    End Function

    <Fact>
    Public Sub ThresholdAndHeaderEditorsWriteFiles_AnalysisModeRejudgesTheList()
        OpenFolder(dir, 6)
        app.DoubleClickFile("campus_850.sor")
        ' Event 2 fails before the limit is raised.
        Assert.False(Events(Primary())(1).Flags.Pass.Overall)
        ' A click on the Thresholds tables opens the editor; a custom splice limit of 0.6 dB.
        app.Run(Sub()
                    Dim te = OpenThresholdEditor()
                    te.CheckBox_SpliceLoss.Checked = True
                    te.TextBox_SpliceLoss.Text = "0.6"
                    te.Button_Save.PerformClick()
                End Sub)
        ' The limit is stored in the file's TREND data as a single, hence 0.6F.
        Assert.Equal(0.6F, Reopen("campus_850.sor").TrendData.SpliceLossMax)
        Assert.True(Events(Reopen("campus_850.sor"))(1).Flags.Pass.Overall)
        ' Both the file and the loaded trace are judged again with the new limit.
        Assert.True(Events(Primary())(1).Flags.Pass.Overall)
        ' A preset applied to the selected files.
        app.SelectFiles("drop_1310.sor")
        app.Run(Sub()
                    Dim te = IxlaTra.My.MyProject.Forms.Form_Threshold_Editor
                    te.Show()
                    te.ComboBox_Presets.SelectedItem = "1G-LX SM"
                    ' The preset goes to the selected file only and is stored as its test
                    ' standard.
                    te.Button_ApplyToSelected.PerformClick()
                End Sub)
        Assert.Equal("1G-LX SM", Reopen("drop_1310.sor").TestStandard.Name)

        ' A click on the Identification tables opens the header editor: this file, then the folder.
        Dim r2 = app.Run(Function() app.Form.OTDR.IdentificationTab.Tables(0).rect)
        Handler("Tab_Identification_MouseClick", Nothing, New MouseEventArgs(MouseButtons.Left, 1, r2.X + 2, r2.Y + 2, 0))
        app.Run(Sub()
                    Dim he = IxlaTra.My.MyProject.Forms.Form_TelcordiaHeaderEditor
                    he.txtCompany.Text = "Fibre Works"
                    he.txtheadernotes.Text = "spliced 2026-12"
                    ' Saves into the loaded trace's file.
                    he.btnSaveChanges.PerformClick()
                End Sub)
        Dim t = Reopen("campus_850.sor")
        ' Fields the editor did not change, like the cable ID, keep the file's own values.
        Assert.Equal({"Fibre Works", "spliced 2026-12", "MM-CAMPUS"}, {t.Header.Company, t.Header.Notes, t.Header.CableID})
        app.Run(Sub()
                    Dim he = IxlaTra.My.MyProject.Forms.Form_TelcordiaHeaderEditor
                    he.Show()
                    he.txtCustomer.Text = "Campus Estates"
                End Sub)
        Dim yes = app.Answer(ProgramHarness.Result(DialogResult.Yes))
        ' Apply to Folder asks for confirmation; the answer above says Yes.
        app.Run(Sub() IxlaTra.My.MyProject.Forms.Form_TelcordiaHeaderEditor.BtnApplyToFolder.PerformClick())
        yes()
        t = Reopen("feeder_1550_BA.sor")
        ' The folder apply brings the customer and the company typed earlier, but this file keeps
        ' its own cable ID.
        Assert.Equal({"Campus Estates", "Fibre Works", "CBL-01"}, {t.Header.Customer, t.Header.Company, t.Header.CableID})

        ' Troubleshooting mode fails feeder_1310 on its 0.35 dB connector; certification judges the link only.
        ' (No trace loaded: reloading it would write its file while the list reads the folder.)
        app.Run(Sub() app.Form.ClearTraces())
        app.Run(Sub() app.Form.Menu_Settings_AnalysisMode_TroubleShooting_Click(Nothing, Nothing))
        WaitForList(6)
        ' In troubleshooting mode each event is judged: 0.35 dB against the 0.30 limit fails.
        Assert.EndsWith("|Fail", Row("feeder_1310.sor"))
        app.Run(Sub() app.Form.Menu_Settings_AnalysisMode_Certification_Click(Nothing, Nothing))
        WaitForList(6)
        ' In certification mode only the link counts, so the same file passes.
        Assert.EndsWith("|Pass", Row("feeder_1310.sor"))

        ' A file without certification limits keeps a custom limit in its thresholds, and its others.
        app.DoubleClickFile("feeder_1550.sor")
        app.Run(Sub()
                    Dim te = OpenThresholdEditor()
                    te.TextBox_LinkLoss.Text = "9.5"
                    te.Button_Save.PerformClick()
                End Sub)
        ' feeder_1550 has no TREND block, so the edited link limit lands in its Thresholds.
        Dim feeder = Reopen("feeder_1550.sor")
        ' Rounded because the stored 0.3 need not read back as exactly 0.3.
        Assert.Equal({9.5, -40.0, 0.3}, {feeder.Thresholds.LinkLoss.Value, feeder.Thresholds.Reflectance.Value, Math.Round(feeder.Thresholds.SpliceLoss.Value, 3)})
    End Sub

    <Fact>
    Public Sub BidirectionalAnalysisAveragesTheEventLossesOfBothDirections()
        OpenFolder(dir, 6)
        Dim bidirectional = Sub() app.Form.Menu_Features_Bidirectional_Click(Nothing, Nothing)
        ' Mismatched wavelengths (1310 against a 1550 far end) are refused with a message naming
        ' the wavelength.
        Assert.Contains("wavelength", OnPair("feeder_1310.sor", "feeder_1550_BA.sor", bidirectional, ProgramHarness.Result(DialogResult.OK)))
        Dim a As List(Of OTDR_Event_Class) = Nothing, b As List(Of OTDR_Event_Class) = Nothing
        OnPair("feeder_1550.sor", "feeder_1550_BA.sor", Sub()
                                                            ' Captured inside the feature, while both traces are
                                                            ' loaded, before the analysis runs.
                                                            a = Events(Primary())
                                                            b = Events(app.Form.OTDR.Graph.SecondaryTrace)
                                                            bidirectional()
                                                        End Sub, ProgramHarness.Choose(Path_("bidi.sor")))
        ' The new file brings the listing to seven.
        WaitForList(7)
        Dim bidi = Events(Reopen("bidi.sor"))
        ' The gainer at 15.1 km reads -0.07 dB from A and 0.21 dB from B; the 12.4 km connector 0.55 both ways.
        Assert.Equal((a(4).Loss + b(1).Loss) / 2, bidi(4).Loss, 3)
        Assert.InRange(bidi(4).Loss, 0.05, 0.09)
        Assert.Equal((a(3).Loss + b(2).Loss) / 2, bidi(3).Loss, 3)
        ' The averaged trace keeps the events at the primary's indices.
        Assert.Equal(a.Select(Function(e) e.Index), bidi.Select(Function(e) e.Index))
    End Sub

    <Fact>
    Public Sub MacroBendIsFlaggedWhereThe1550nmSpliceLossExceedsThe1310nmOne()
        OpenFolder(dir, 6)
        Dim macroBend = Sub() app.Form.Menu_Features_MacroBend_Click(Nothing, Nothing)
        ' The feeder's 1550 nm splice losses are no larger than at 1310 nm: no bend.
        Assert.Equal("No macro bends found", OnPair("feeder_1550.sor", "feeder_1310.sor", macroBend, ProgramHarness.Result(DialogResult.OK)))
        Assert.Equal("One macro bend found", OnPair("drop_1550.sor", "drop_1310.sor", macroBend, ProgramHarness.Result(DialogResult.OK)))
        ' The third event of the 1550 nm drop is flagged, and only that one.
        Assert.Equal({False, False, True, False}, Events(Reopen("drop_1550.sor")).Select(Function(e) e.Flags.Macro))
        Assert.False(Events(Reopen("drop_1310.sor")).Any(Function(e) e.Flags.Macro))
        ' A second run offers to clear the flags.
        Dim msg = app.Answer(ProgramHarness.Result(DialogResult.Yes))
        ' Runs again with the drop pair still loaded. It asks whether to clear the flags, and the
        ' answer Yes clears them.
        app.Run(macroBend)
        msg()
        Assert.False(Events(Reopen("drop_1550.sor")).Any(Function(e) e.Flags.Macro))
    End Sub

    <Fact>
    Public Sub TheEditorsKeepAnEditMadeAfterAPresetAndClearAnUntickedLimit()
        OpenFolder(dir, 6)
        app.DoubleClickFile("campus_850.sor")
        Dim r = app.Run(Function() app.Form.OTDR.ThresholdTab.Tables(0).rect)
        ' Opens the threshold editor with a click 2 px inside the first Thresholds table.
        Dim openEditor = Sub() app.Run(Sub() app.Form.OTDR.ThresholdTab.MouseClick(Nothing, New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0)))
        ' A limit typed after a preset is picked stays, and the preset turns into Custom.
        openEditor()
        Assert.Equal("0.47|Custom", app.Run(Function()
                                                Dim te = IxlaTra.My.MyProject.Forms.Form_Threshold_Editor
                                                te.ComboBox_Presets.SelectedItem = "1G-SX OM1"
                                                te.TextBox_SpliceLoss.Text = "0.47"
                                                ' Read before closing. A limit typed after a preset
                                                ' keeps its text and turns the preset into Custom.
                                                Dim shown = te.TextBox_SpliceLoss.Text & "|" & CStr(te.ComboBox_Presets.SelectedItem)
                                                ' Closed without saving, so the file is not changed.
                                                te.Close()
                                                Return shown
                                            End Function))
        ' An attenuation limit saved, then unticked and saved again, is gone from the file.
        For Each ticked In {True, False}
            openEditor()
            app.Run(Sub()
                        Dim te = IxlaTra.My.MyProject.Forms.Form_Threshold_Editor
                        te.CheckBox_Attenuation.Checked = ticked
                        ' Ticked saves 3.5. The second pass only unticks and saves.
                        If ticked Then te.TextBox_Attenuation.Text = "3.5"
                        te.Button_Save.PerformClick()
                    End Sub)
            ' The TREND flag follows the box: set after the first save, gone after the second.
            Assert.Equal(ticked, Reopen("campus_850.sor").TrendData.AttenuationEnabled)
        Next
        ' With no trace loaded, the header editor's Save closes it and writes nothing.
        app.Run(Sub() app.Form.ClearTraces())
        app.Run(Sub()
                    Dim he = IxlaTra.My.MyProject.Forms.Form_TelcordiaHeaderEditor
                    he.Show()
                    he.btnSaveChanges.PerformClick()
                End Sub)
        ' With nothing loaded, Save only closes the editor.
        Assert.False(app.Run(Function() Application.OpenForms.OfType(Of Form_TelcordiaHeaderEditor).Any()))
    End Sub

    ''' <summary>A 64 x 48 connector end-face picture, endface.bmp in the folder.</summary>
    Private Sub WriteEndFace()
        Using bmp As New Bitmap(64, 48)
            ' The Graphics is disposed before the bitmap is saved.
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Gray) : g.FillEllipse(Brushes.White, 12, 4, 40, 40)
            End Using
            bmp.Save(Path_("endface.bmp"), Imaging.ImageFormat.Bmp)
        End Using
    End Sub

    <Fact>
    Public Sub ScopeImagesAndLtsMeasurementAreStoredInTheTrace()
        WriteEndFace()
        ' A loss test set result: tag, version, four records (wavelength, absolute and reference in 0.01 dB, relative flag).
        Dim lts As New List(Of Byte)(System.Text.Encoding.ASCII.GetBytes("7000_A_LTS")) From {0, 0, 0, 0, 1}
        ' Two real records and two all-zero ones.
        For Each m In {({1310, -1234, -300}), ({1550, -1111, -250}), ({0, 0, 0}), ({0, 0, 0})}
            ' Seven bytes per record: wavelength, absolute and reference as big-endian 16-bit
            ' values (two's complement for negatives), then the flag. -1234 becomes 251, 46.
            lts.AddRange({CByte(m(0) >> 8), CByte(m(0) And 255), CByte((m(1) >> 8) And 255), CByte(m(1) And 255), CByte((m(2) >> 8) And 255), CByte(m(2) And 255), 1})
        Next
        File.WriteAllBytes(Path_("link.lts"), lts.ToArray())
        OpenFolder(dir, 6)
        app.DoubleClickFile("feeder_1310.sor")
        Dim chosen = app.Answer(ProgramHarness.Choose(Path_("endface.bmp")))
        ' A left click on the scope picture asks for an image file.
        Handler("PictureBox_Scope_MouseClick", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
        chosen()
        chosen = app.Answer(ProgramHarness.Choose(Path_("link.lts")))
        Handler("Button_LTS_Measurement_Link_Click", Nothing, EventArgs.Empty)
        chosen()
        ' Two rows, one for each record with a wavelength. The zero records add none.
        Assert.Equal(2, app.Run(Function() app.Form.DataGridView_LTS.Rows.Count))
        ' Unloading saves the image and the measurements into the trace.
        app.DoubleClickFile("feeder_1310.sor")
        Dim t = Reopen("feeder_1310.sor")
        Assert.Equal(New Size(64, 48), t.ScopeImage.Size)
        Assert.Equal({1310, 1550}, t.LTSFile.measurements.Take(2).Select(Function(m) CInt(m.wavelength)))
        ' Relative is absolute minus reference: -12.34 - (-3.00) = -9.34 dB.
        Assert.Equal(-9.34, t.LTSFile.measurements(0).relative, 2)
        ' A right click clears the image.
        app.DoubleClickFile("feeder_1310.sor")
        ' A right click on the picture clears it; the next unload saves that.
        Handler("PictureBox_Scope_MouseClick", Nothing, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
        app.DoubleClickFile("feeder_1310.sor")
        Assert.Null(Reopen("feeder_1310.sor").ScopeImage)
    End Sub

    <Fact>
    Public Sub AReportPrintsWithOneConnectorImage()
        WriteEndFace()
        ' Started one second earlier to allow for coarse file timestamps.
        Dim start = Now.AddSeconds(-1)
        OpenFolder(dir, 6)
        ' A report (the image resized for its header) and a certification's trend report.
        For Each name In {"feeder_1310.sor", "drop_1550.sor"}
            app.Run(Sub() app.Form.ClearTraces())
            app.DoubleClickFile(name)
            Dim chosen = app.Answer(ProgramHarness.Choose(Path_("endface.bmp")))
            Handler("PictureBox_Scope_MouseClick", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
            chosen()
            ' The second image slot stays empty: a report carries one connector image.
            Assert.Null(app.Run(Function() app.Form.OTDR.ScopeTab.ScopeImage2.Image))
            Dim printed = app.Answer(ProgramHarness.Result(DialogResult.OK))
            app.Run(Sub() app.Form.Menu_File_Print_Click(Nothing, Nothing))
            printed()
        Next
        ' One PDF for each report.
        Assert.Equal(2, PdfPages(start, 2).Count)
    End Sub

    ''' <summary>The page counts of the PDFs cups-pdf (~/PDF) has written since a time, oldest first.</summary>
    Private Shared Function PdfPages(since As Date, count As Integer) As List(Of Integer)
        ' PDFs from the print queue land in ~/PDF under the user's profile.
        Dim outDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim found As New List(Of Integer)
        ProgramHarness.WaitFor(Function()
                                   ' "/Type /Page" not followed by "s" counts page objects and
                                   ' leaves out the "/Pages" tree nodes. Files are kept only if
                                   ' written since the start, oldest first.
                                   found = If(Directory.Exists(outDir), Directory.GetFiles(outDir, "*.pdf").Where(Function(f) File.GetLastWriteTime(f) >= since).OrderBy(Function(f) File.GetLastWriteTime(f)) _
                                       .Select(Function(f) System.Text.RegularExpressions.Regex.Matches(System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(f)), "/Type\s*/Page[^s]").Count).ToList(), New List(Of Integer))
                                   ' Waits, up to 90 seconds, for enough files, each with at least
                                   ' one page, so files still being written are not counted.
                                   Return found.Count >= count AndAlso found.All(Function(n) n > 0)
                               End Function, 90)
        Return found
    End Function

    <Fact>
    Public Sub ReportsPrintToPdf_PreviewBatchTrendAndLogo()
        Dim start = Now.AddSeconds(-1)
        OpenFolder(dir, 6)
        app.DoubleClickFile("feeder_1550.sor")
        Dim printed = app.Answer(ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub() app.Form.Menu_File_Print_Click(Nothing, Nothing))
        printed()
        ' Print preview draws the same pages.
        Dim pages As Integer
        Dim shown = app.Answer(Sub(f)
                               ' Counts each page the preview renders. InvalidatePreview makes it
                               ' render again with the handler attached.
                               AddHandler app.Form.PrintPreviewDialog1.Document.PrintPage, Sub() pages += 1
                               app.Form.PrintPreviewDialog1.PrintPreviewControl.InvalidatePreview()
                               Dim until = Now.AddSeconds(20)
                               ' Pumps messages until two pages are drawn or 20 seconds pass, then
                               ' closes the preview so the menu call returns.
                               While pages < 2 And Now < until
                                   Application.DoEvents()
                               End While
                               f.Close()
                           End Sub)
        app.Run(Sub() app.Form.Menu_File_PrintPreview_Click(Nothing, Nothing))
        shown()
        ' The preview draws the same two pages as the printed report.
        Assert.Equal(2, pages)
        ' A certification file prints the trend report; then a batch of two with a report logo.
        app.Run(Sub() app.Form.ClearTraces())
        app.DoubleClickFile("drop_1550.sor")
        printed = app.Answer(ProgramHarness.Result(DialogResult.OK))
        app.Run(Sub() app.Form.Menu_File_Print_Click(Nothing, Nothing))
        printed()
        Using logo As New Bitmap(120, 30)
            Using g = Graphics.FromImage(logo)
                g.Clear(Color.Navy)
            End Using
            logo.Save(Path_("logo.png"), Imaging.ImageFormat.Png)
        End Using
        ' The user's own logo, if any, is put back afterwards.
        Dim stored = Path.Combine(IxlaTra.My.MyProject.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo")
        ' Any existing logo is kept so the Finally block can put it back.
        Dim usersLogo = If(File.Exists(stored), File.ReadAllBytes(stored), Nothing)
        Try
            Dim chosen = app.Answer(ProgramHarness.Choose(Path_("logo.png")))
            app.Run(Sub() app.Form.Menu_Features_ReportLogo_Click(Nothing, Nothing))
            chosen()
            Assert.True(File.Exists(stored))
            app.SelectFiles("feeder_1310.sor", "campus_850.sor")
            printed = app.Answer(ProgramHarness.Result(DialogResult.OK))
            ' A batch of the two selected files, printed together.
            app.Run(Sub() app.Form.Menu_File_PrintBatch_Click(Nothing, Nothing))
            printed()
            Dim cleared = app.Answer(ProgramHarness.Result(DialogResult.OK))
            app.Run(Sub() app.Form.Menu_Features_ClearReportLogo_Click(Nothing, Nothing))
            cleared()
            ' Clearing the report logo deletes the stored file.
            Assert.False(File.Exists(stored))
        Finally
            ' Restores the user's logo, or removes the one this test left.
            If usersLogo IsNot Nothing Then
                File.WriteAllBytes(stored, usersLogo)
            ElseIf File.Exists(stored) Then
                File.Delete(stored)
            End If
        End Try
        ' Report, trend report, batch (other programs printing meanwhile add their own PDFs).
        Dim pdfs = PdfPages(start, 3)
        ' At least two 2-page PDFs (report and trend report) and one of 4 pages (the batch). Other
        ' programs' PDFs are tolerated; the list is the failure message.
        Assert.True(pdfs.Where(Function(n) n = 2).Count() >= 2 AndAlso pdfs.Contains(4), String.Join(",", pdfs))
    End Sub

    <Fact>
    Public Sub FirstStartMakesTheDownloadFolderInsideDocuments()
        Dim home = Path_("home")
        Directory.CreateDirectory(home)
        ' A second program process under mono, separate from the shared window.
        Dim psi As New ProcessStartInfo("mono", """" & GetType(frmMain).Assembly.Location & """") With {.UseShellExecute = False}
        ' HOME points into the test folder. With XDG_CONFIG_HOME removed, the documents folder
        ' resolves under that HOME.
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables.Remove("XDG_CONFIG_HOME")
        Using started = Process.Start(psi)
            Try
                ' Polls for up to 90 seconds for the download folder the first start creates.
                ProgramHarness.WaitFor(Function() Directory.Exists(Path.Combine(home, "PriteNor v2", "Downloads")), 90)
            Finally
                ' Killed in Finally, so the process does not outlive the test whether or not the
                ' folder appeared.
                started.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TwoPointLossModeIsCheckedAgainAfterARestart()
        ' Saved and reloaded so the next window reads the choice from the settings store. LossMode
        ' is restored in Dispose.
        app.Run(Sub() app.Form.OTDR_ToolBarClick_LossMode_Hide(Nothing, Nothing))
        IxlaTra.My.MySettings.Default.Save()
        IxlaTra.My.MySettings.Default.Reload()
        ' The menus a new window builds at its start (InitializeMenus) from the stored settings.
        Assert.Equal(CheckState.Checked, app.Run(Function()
                                                     Using restarted As New frmMain()
                                                         ' A new, never-shown window builds its menus from
                                                         ' the stored settings, as at a restart.
                                                         restarted.InitializeMenus()
                                                         Dim checked = CType(restarted.TSB_LossMode.DropDownItems(0), ToolStripMenuItem).CheckState
                                                         ' Its tool strip items are disposed before the
                                                         ' window, and the window's Using block ends.
                                                         ProgramHarness.DisposeToolStripItems(restarted)
                                                         Return checked
                                                     End Using
                                                 End Function))
    End Sub

    <Fact>
    Public Sub SwitchingUnitsChangesOnlyTheDisplay()
        ' Read from disk before anything is loaded, for comparison after the unload.
        Dim range = Reopen("drop_1310.sor").RangeString
        OpenTrace("drop_1310.sor")
        Dim x0 = Primary().ZedGraph.PointList(100).X
        app.Run(Sub() app.Form.OTDR_ToolBarClick_UnitMI(Nothing, Nothing))
        ' 1 km = 0.621371 mi, so the same point's X scales by that factor.
        Assert.Equal(x0 * 0.621371, Primary().ZedGraph.PointList(100).X, 3)
        ' Changing the unit leaves the pass/fail verdict as it was.
        Assert.Contains("Fail", app.Run(Function() Cells(app.Form.OTDR.SummaryTab.Tables)))
        ' Unloading saves the trace: its file keeps its own unit and range.
        app.DoubleClickFile("drop_1310.sor")
        Assert.Equal(range, Reopen("drop_1310.sor").RangeString)
        ' Unloading saves the trace, yet the file keeps kilometers and its range: the unit change
        ' is display only.
        Assert.Equal("km", Reopen("drop_1310.sor").DistanceUnit)
    End Sub

    <Fact>
    Public Sub DbOffsetAppliesOnEnterInItsDropDown()
        OpenTrace("feeder_1310.sor")
        Dim y0 = app.Run(Function() Primary().ZedGraph.PointList(300).Y)
        ' Clicks, keys and typing through the X server, as Mono's drop-down gets them from a user.
        Dim center = Function(c As Control, r As Rectangle) app.Run(Function() c.PointToScreen(New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)))
        ' The toolbar button's bounds are relative to its tool strip, so the strip does the
        ' conversion.
        Dim button = center(app.Run(Function() app.Form.TSB_DBOffset.Owner), app.Run(Function() app.Form.TSB_DBOffset.Bounds))
        Dim enter = Sub(text As String)
                        ' Real clicks and keys through the X server, as the drop-down gets them
                        ' from a user.
                        ProgramHarness.Xdo("mousemove", button.X, button.Y, "click", 1)
                        ' The drop-down box must be visible before it can be clicked.
                        ProgramHarness.WaitFor(Function() app.Run(Function() app.Form.TSB_DBOffset_Box.Control.Visible))
                        Dim box = center(app.Run(Function() app.Form.TSB_DBOffset_Box.Control), app.Run(Function() app.Form.TSB_DBOffset_Box.Control.ClientRectangle))
                        ' End and three backspaces clear a value of up to three characters, such
                        ' as "2.5", before the new text is typed.
                        ProgramHarness.Xdo("mousemove", box.X, box.Y, "click", 1, "key", "End", "BackSpace", "BackSpace", "BackSpace", "type", text)
                        ProgramHarness.Xdo("key", "Return")
                    End Sub
        enter("2.5")
        ' Awaited because the X events reach the window asynchronously. Every point moves up by
        ' the offset.
        ProgramHarness.WaitFor(Function() Math.Abs(app.Run(Function() Primary().ZedGraph.PointList(300).Y) - (y0 + 2.5)) < 0.0001)
        ' A non-number gets the program's message and leaves the offset.
        Dim shown = app.Answer(ProgramHarness.Result(DialogResult.OK))
        enter("x")
        ' The message comes from the program's resources, so the test does not depend on its
        ' wording.
        Assert.Equal(IxlaTra.My.Resources.Resources.str_Please_enter_only_numbers_in_the_offset_field, shown())
        ' The bad entry leaves the earlier 2.5 dB offset on the trace.
        Assert.Equal(y0 + 2.5, app.Run(Function() Primary().ZedGraph.PointList(300).Y), 4)
    End Sub

    <Fact>
    Public Sub FileListJudgesWithTheWindowsTestStandards()
        OpenFolder(dir, 6)
        app.SelectFiles("campus_850.sor")
        Dim msg = app.Answer(ProgramHarness.Result(DialogResult.OK))
        ' A stricter standard is put on the campus file through the selection menu.
        app.Run(Sub() app.Form.Menu_Edit_SetTestStandard_Selection_100G_SR4_OM3_Click(Nothing, Nothing))
        msg()
        Handler("FileList_ContextMenuStrip_Refresh_Click", Nothing, EventArgs.Empty)
        ' The refresh judges the list again with the new standard.
        WaitForList(6)
        app.DoubleClickFile("campus_850.sor")
        Assert.Contains("Fail", app.Run(Function() Cells(app.Form.OTDR.SummaryTab.Tables)))
        ' The summary and the file list give the same verdict.
        Assert.EndsWith("|Fail", Row("campus_850.sor"))
    End Sub

    <Fact>
    Public Sub RefreshAnalysisThenUnloadingSavesTheTrace()
        OpenTrace("feeder_1550.sor")
        ' The end's loss before the analysis is refreshed.
        Dim eofLoss = Primary().EOF.Loss
        Handler("RefreshAnalysisToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        app.DoubleClickFile("feeder_1550.sor")
        Assert.Null(Primary())
        ' The refreshed analysis, saved on unload, keeps the end loss to three decimals.
        Assert.Equal(eofLoss, Reopen("feeder_1550.sor").EOF.Loss, 3)
    End Sub

#End Region

#Region "Rules the jobs rest on"
    <Fact>
    Public Sub PassFailJudgesEachThreshold_LaunchAndReceiveBoundTheEventsJudged()
        ' A trace read from disk, not loaded in the window, so its thresholds can be changed
        ' freely.
        Dim t = Reopen("feeder_1310.sor")
        ' Sets the mode (restored in Dispose) and judges again. The result is trace pass, link
        ' loss pass, ORL pass, then each failing event's index with L for loss and R for
        ' reflectance, e.g. "46L,464LR".
        Dim judge = Function(certification As Boolean) As String
                        IxlaTra.My.MySettings.Default.AnalysisMode_Certification = certification
                        app.Run(Sub() t.DeterminePassFail())
                        Return t.Pass & "|" & t.Link.LossPass & "|" & t.Link.ORLPass & "|" & String.Join(",", Events(t).Where(Function(e) e.Flags.Pass.Enabled AndAlso Not e.Flags.Pass.Overall).Select(Function(e) e.Index & If(e.Flags.Pass.Loss, "", "L") & If(e.Flags.Pass.Reflectance, "", "R")))
                    End Function
        ' The file's limits: 0.3 dB loss (splices and connectors), -40 dB reflectance, 12 dB link, 27.5 dB ORL.
        Assert.Equal("False|True|True|46L,464LR", judge(False))
        ' The reason quotes the measured 0.34x or 0.35x dB against the 0.30 limit.
        Assert.Matches("Loss of 0\.3[45]\d exceeds threshold of 0\.30", t.FailReason)
        ' Certification judges the link only, so the same failing events leave the trace passing.
        Assert.Equal("True|True|True|46L,464LR", judge(True))
        t.Thresholds.ConnectorLoss.Value = 0.6
        t.Thresholds.Reflectance.Value = -35
        ' With connector 0.6 and reflectance -35, events 46 and 464 pass, so both are connectors.
        Assert.Equal("True|True|True|", judge(False))
        t.Thresholds.SpliceLoss.Value = 0.05
        ' A 0.05 dB splice limit fails the three splices at 96, 291 and 685.
        Assert.Equal("False|True|True|96L,291L,685L", judge(False))
        t.Thresholds.SpliceLoss.Value = 0.3
        t.Thresholds.LinkLoss.Value = 8
        ' An 8 dB limit fails the link.
        Assert.Equal("False|False|True|", judge(True))
        t.Thresholds.LinkLoss.Value = 12
        t.Thresholds.SystemORL.Value = 30
        ' A 30 dB ORL limit fails the system ORL.
        Assert.Equal("False|True|False|", judge(True))
        ' Events before the launch span's end or from the receive on are not judged.
        t.Thresholds.SystemORL.Value = 27.5
        t.Thresholds.ConnectorLoss.Value = 0.3
        Spans(t)(1).Flags.Launch = True
        Spans(t)(3).Flags.Receive = True
        ' Launch on span 1 and receive on span 3 leave 46 and 464 outside the judged stretch, so
        ' they pass even at the 0.3 dB connector limit.
        Assert.Equal("True|True|True|", judge(False))
        ' A certification file judges its events by its TREND limits (0.3 dB splice, 0.75 dB connector).
        t = Reopen("drop_1550.sor")
        ' drop_1550 fails at 434 on loss, and on ORL.
        Assert.Equal("False|True|False|434L", judge(False))
    End Sub

    <Fact>
    Public Sub TheLongWavelengthMultimodeStandardLimitsTheLinkLossAt1300nm()
        ' 1300 nm given in picometers.
        Dim t As New OTDR_Trace_Class With {.WavelengthInPicometers = 1300000}
        t.TestStandard = app.Run(Function() app.Form.STANDARD_1G_LX_OMX)
        t.Link.DistanceInKilometers = 0.3
        t.Link.Loss = 2.5
        app.Run(Sub() t.DeterminePassFail())
        ' 2.5 dB over 0.3 km of multimode fiber fails this standard at 1300 nm.
        Assert.False(t.Link.LossPass)
    End Sub

    <Fact>
    Public Sub LaunchLevelSearchSkipsThePulseAndWantsABackscatterSlopeForTheWavelength()
        ' 10 m per point, 100 ns: the first window is points 10 to 24. A 10 dB/km fall up to point 30
        ' (a reflection's tail), then 0.35 dB/km backscatter.
        Dim t As New OTDR_Trace_Class With {.MetersPerPoint = 10, .PulseWidthInNanoseconds = 100, .WavelengthInPicometers = 1310000}
        t.ZedGraph.PointList = New ZedGraph.PointPairList()
        For i = 0 To 199
            t.ZedGraph.PointList.Add(i * 0.01, 30 - 10 * Math.Min(i, 30) * 0.01 - 0.35 * Math.Max(0, i - 30) * 0.01)
        Next
        ' A reader with an empty path, used only for its launch-level search.
        Dim sor As New Telcordia_SR4731_File("")
        Dim at1310 = app.Run(Function() sor.FindLaunchLevelIndex(0, 150, t))
        t.WavelengthInPicometers = 1550000
        Dim at1550 = app.Run(Function() sor.FindLaunchLevelIndex(0, 150, t))
        Assert.InRange(at1310, 11, 30)
        ' The 1550 nm search ends later than the 1310 nm one, but no later than point 30.
        Assert.InRange(at1550, at1310 + 1, 30)
        ' Starting at 20, inside the steep fall, the search stops at 30, where the backscatter
        ' slope begins.
        Assert.Equal(30, app.Run(Function() sor.FindLaunchLevelIndex(20, 150, t)))
        ' A trace that never falls gives the start back.
        For Each p In t.ZedGraph.PointList
            p.Y = 20 + p.X
        Next
        ' A rising trace offers no fall to find, so the start index comes back.
        Assert.Equal(7, app.Run(Function() sor.FindLaunchLevelIndex(7, 150, t)))
    End Sub

    <Fact>
    Public Sub ATraceSavedInKilofeetReopensInKilofeet()
        Dim t = Reopen("feeder_1310.sor")
        Dim x0 = t.ZedGraph.PointList(1000).X
        ' Saved under a new name with the kilofeet unit.
        t.DistanceUnit = "kf"
        t.FilePath = Path_("feeder_kf.sor")
        app.Run(Function() t.Save())
        OpenFolder(dir, 7)
        app.DoubleClickFile("feeder_kf.sor")
        ' Opening the file switches the display to its unit.
        Assert.Equal(UoM.Unit.KILOFEET, UoM.GetCurrent())
        ' 1 km = 3.28084 kft.
        Assert.Equal(x0 * 3.28084, Primary().ZedGraph.PointList(1000).X, 0.0001)
        app.Run(Sub() app.Form.OTDR_ToolBarClick_UnitKM(Nothing, Nothing))
        Assert.Equal(x0, Primary().ZedGraph.PointList(1000).X, 0.0001)
        ' Back in kilometers, the end distance matches the original file's last event.
        Assert.Equal(Events(Reopen("feeder_1310.sor")).Last().DistanceInKilometers, Primary().EOF.DistanceInKilometers, 6)
    End Sub

    <Fact>
    Public Sub SorWrittenBackReadsTheSame_ADamagedSorIsRefused()
        Dim a = Reopen("drop_1550.sor")
        a.FilePath = Path_("copy.sor")
        ' Written back by the program under a new name.
        app.Run(Function() a.Save())
        Dim b = Reopen("copy.sor")
        ' Every header, threshold, link, cursor and event field plus the trace levels (to 0.001
        ' dB). Non-strings are formatted "0.####", so equal numbers give equal text.
        Dim describe = Function(t As OTDR_Trace_Class) String.Join("|", New Object() {t.WavelengthString, t.PulseWidthString, t.RangeString, t.IOR, CDate(t.Header.TestDate).ToString("s"), t.Header.CableID, t.Header.FiberID,
            t.Header.LocationFrom, t.Header.LocationTo, t.Header.Company, t.Header.Customer, t.Header.JobID, t.Thresholds.SpliceLoss.Value, t.Thresholds.Reflectance.Value, t.Thresholds.EOF.Value,
            t.Thresholds.LinkLoss.Value, t.Thresholds.SystemORL.Value, t.TrendData.ConnectorLossMax, t.Link.ORL, t.Link.Loss, t.CursorAIndex, t.CursorBIndex, t.Zoom,
            String.Join(",", t.Events.Collection.Cast(Of OTDR_Event_Class).Select(Function(e) e.Index & ":" & e.Loss & ":" & e.Reflectance & ":" & e.Flags.Reflective & e.Flags.EOF & e.Flags.Span)),
            String.Join(",", t.ZedGraph.PointList.Select(Function(p) Math.Round(p.Y, 3)))}.Select(Function(v) If(TypeOf v Is String, CStr(v), Format(v, "0.####"))))
        Assert.Equal(describe(Reopen("drop_1550.sor")), describe(b))
        ' The first 18 fields checked against known values.
        Assert.Equal("1550 nm|100 ns|16 km|1.4682|2026-12-01T09:30:00|DROP-12|F012|Central Office|Building 3|Test company|Test customer|JOB-100|0.3|-40|3|12|27.5|0.75",
                     String.Join("|", describe(b).Split("|"c).Take(18)))
        ' Saved again, the program's own file comes out byte for byte the same.
        Dim first = File.ReadAllBytes(Path_("copy.sor"))
        app.Run(Function() b.Save())
        ' A second save of the program's own file must reproduce it byte for byte.
        Assert.Equal(first, File.ReadAllBytes(Path_("copy.sor")))

        ' Damaged files: cut short, not a .sor, a block length past the end.
        Dim good = File.ReadAllBytes(Path_("feeder_1310.sor"))
        ' Only the first 400 bytes.
        File.WriteAllBytes(Path_("cut.sor"), good.Take(400).ToArray())
        ' 3000 bytes counting 0 to 250 over and over.
        File.WriteAllBytes(Path_("junk.sor"), Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 251)).ToArray())
        ' A length field overwritten so the block runs past the end of the file.
        good(30) = 255 : good(31) = 127
        File.WriteAllBytes(Path_("badlength.sor"), good)
        File.WriteAllBytes(Path_("empty.sor"), {})
        For Each n In {"cut.sor", "junk.sor", "badlength.sor", "empty.sor"}
            ' Both the trace reader and the window's loader must refuse each file. The file name
            ' is the failure message.
            Assert.False(app.Run(Function() New OTDR_Trace_Class(Path_(n)).Load()), n)
            Assert.False(app.Run(Function() app.Form.LoadTelcordiaTraceFromPath(Path_(n))), n)
        Next
        Assert.Null(Primary())
        OpenFolder(dir, 7)
        ' The folder now holds 11 .sor files: six originals, copy.sor and four damaged ones. Seven
        ' are listed, so none of the damaged files is.
        Assert.DoesNotContain("cut.sor", app.Run(Function() app.Form.ListView_FileList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToList()))
        ' A listed file that is damaged afterwards opens nothing.
        File.WriteAllBytes(Path_("copy.sor"), File.ReadAllBytes(Path_("junk.sor")))
        ' The listed copy, now damaged, loads nothing when double-clicked.
        app.DoubleClickFile("copy.sor")
        Assert.Null(Primary())
    End Sub
#End Region

End Class
