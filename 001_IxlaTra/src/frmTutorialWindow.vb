''' <summary>
''' Shows help text that follows the mouse over the main window. Load sets a welcome message and
''' starts Timer1. Every tick runs UpdateTutorialWindow, which reads the cursor's screen position
''' once and picks a branch from the selected index of frmMain's Tab_Control. It then converts the
''' point into the client coordinates of each candidate control in turn. The first area that
''' contains the point writes its text into TutorialText and returns, so the order of the checks is
''' their priority, and a point that nothing claims gets the generic text at the end. MeClosing
''' stops the timer and resets a caption on frmMain's help menu, the only thing this class changes
''' outside its own form.
''' </summary>
Public Class frmTutorialWindow
    ''' <summary>
    ''' Runs once when the form loads: it places the window, sets the opening text and starts
    ''' polling the mouse.
    ''' </summary>
    Private Sub frmTutorialWindow_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' This position is kept only because the designer sets StartPosition to Manual; with any
        ' other start position Windows would choose the location and this line would have no
        ' effect.
        Me.Location = New Point(0, 0)

        ' This replaces the designer's placeholder text of two line feeds, so the window has a
        ' message before the first tick.
        TutorialText.Text = "Dynamic help texts will be displayed in this window as you move your mouse over the various " &
            "controls and components of the application." & _
            vbCrLf & vbCrLf & _
            "You can use the X button to close this window or select Hide Dynamic Help Window from the help menu."

        ' The timer's Interval is never set, so it ticks at the Windows Forms default of 100 ms,
        ' about ten lookups a second. Starting it last means the first tick overwrites the welcome
        ' text only after it has been set.
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Stopping the timer first keeps Tick from running against a form that is closing. The menu
    ''' caption is reset so that the help menu offers to show the window again.
    ''' </summary>
    Public Sub MeClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Tick and FormClosing are both raised on the UI thread, so no tick can be part way
        ' through when this handler starts. After Stop, no further Tick is raised for this
        ' instance.
        Timer1.Stop()
        ' frmMain is named by its type throughout this class, which in Visual Basic refers to the
        ' default instance of that form. Every area check and this caption therefore act on that
        ' one instance.
        frmMain.Menu_Help_Tutorial.Text = "Show Dynamic Help Window"
    End Sub
    ''' <summary>
    ''' Called on every timer tick, on the UI thread. It works out which part of frmMain is under
    ''' the mouse and puts the matching text in TutorialText. Each match ends with Return. Only when
    ''' nothing matches does the method fall through to the generic text at the end. That covers a
    ''' point outside every checked area, the TLS and LTS tabs anywhere off the toolbar, and a
    ''' SelectedIndex that is not 0 to 3.
    ''' </summary>
    Public Sub UpdateTutorialWindow(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' Cursor.Position is in screen coordinates. It is read once so every check in this tick
        ' tests the same point, even if the mouse moves mid-tick.
        Dim cursorPos = Cursor.Position

        ' The branch is picked from the selected instrument tab, so the same toolbar button can
        ' give different text on different tabs.
        If frmMain.Tab_Control.SelectedIndex = 0 Then
            'OTDR
            Dim buttonStripRelativeLoc = frmMain.MainToolStrip.PointToClient(cursorPos)
            ' Only geometry is compared, not which window is on top, so a point that lies over
            ' this help window still matches any frmMain control whose rectangle contains it.
            ' Example: with the strip's client origin at screen (10, 60) and the cursor at (410,
            ' 70), PointToClient gives (400, 10), which is inside a strip 800 wide and 25 high. A
            ' cursor at (5, 70) gives X -5 and fails.
            Dim bWidth = frmMain.MainToolStrip.Width
            ' The test below joins its four comparisons with And, which in Visual Basic evaluates
            ' every operand instead of stopping at the first False. Each is a plain integer
            ' comparison with no side effect, so the result is the same as with AndAlso, and the
            ' same holds for every area test in this method.
            Dim bHeight = frmMain.MainToolStrip.Height

            ' The point counts as on the toolbar only when it is strictly inside, so the row and
            ' column at 0 and the pixels at Width and Height do not count. ToolStripItem.Bounds is
            ' given in the tool strip's own coordinates, so the buttons below can be tested
            ' against this strip-relative point directly.
            If buttonStripRelativeLoc.X > 0 And buttonStripRelativeLoc.Y > 0 And buttonStripRelativeLoc.X < bWidth And buttonStripRelativeLoc.Y < bHeight Then

                'check each button
                If frmMain.TSB_Open.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' Rectangle.Contains counts the left and top edges and leaves out the right
                    ' and bottom ones. A button with X 3 and Width 23 therefore claims client X 3
                    ' through 25, and a point at X 26 goes on to the next ElseIf. Each pair of
                    ' vbCrLf between the pieces of the text leaves an empty line between
                    ' paragraphs.
                    TutorialText.Text = "This is the trace directory button." & _
                    vbCrLf & vbCrLf & _
                    "Clicking this button opens up a folder selection dialog box allowing you to select the top level directory from which the hard drive is searched for relavent instrument files." & _
                    vbCrLf & vbCrLf & _
                    "The folder selected and all of it's subfolders will be searched and all application relevant files found will be added to the file list for the appropriate instrument." & _
                    vbCrLf & vbCrLf & _
                    "WARNING: Selecting folders that contain a large number of non-application files is not recommended as the search may take a very long time. While the file search is done in the background and the application is fully usable during this process it may still be detrimental to the performance of the application or PC in general."
                    ' Returning here keeps the later checks from replacing this text in the same
                    ' tick. Every match below returns the same way, so the order of the checks
                    ' decides which text wins where areas overlap.
                    Return
                ElseIf frmMain.TSB_Print.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The pieces of this text are joined in two styles: lines ending in & _ and
                    ' lines ending in a bare &. Visual Basic accepts both, because the underscore
                    ' is optional after a binary operator, and both build one string.
                    TutorialText.Text = "This is the print report button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button will print a report containing the header information and event table for the primary trace, as well as the graph view as it is currently displayed.:" & _
                        vbCrLf & vbCrLf &
                        "If a scope image is linked to the primary trace it will also be included in the printed report."
                    Return
                ElseIf frmMain.TSB_PrintPreview.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The print preview text is the same string in all four tab branches, so a
                    ' wording change has to be made in each of them.
                    TutorialText.Text = "This is the print preview button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button shows a preview of the printed report in a new window. If the preview is satisfactory you can print the report directly from this window using the printer icon in the upper left hand corner."
                    Return
                ElseIf frmMain.TSB_Header.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' TSB_Header is tested only in the OTDR and OSA branches, and their texts
                    ' differ in the last two paragraphs, one speaking of traces and the other of
                    ' files. On the TLS and LTS tabs a point over this item gets the generic
                    ' toolbar text in the Else, unless an item tested there claims the same point
                    ' first.
                    TutorialText.Text = "This is the trace header button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button brings up the trace header window which displays the header information for the primary trace. This window allows you to view or edit the various fields in the header data, such as the test date, the operators name, the customers name, the fiber and cable types, the locations of each end point, and a custom notes section, among others." & _
                        vbCrLf & vbCrLf &
                        "Changes made to this information can be applied to the primary trace, to all selected traces, or to all traces in the same directory. This is useful if you have a group of traces where most of the header fields will be the same. You can set this information for all of these files at once, and then customize the remaining fields on a per file basis." &
                        vbCrLf & vbCrLf &
                        "The information contained in the header is printed at the top of the report for this trace and is saved with the trace file and will persist until manually changed through this software."
                    Return
                ElseIf frmMain.TSB_Connect.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The launch VI text, like the print preview and connection status texts, is
                    ' repeated word for word in every tab branch.
                    TutorialText.Text = "This is the launch VI button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button with an appropriate instrument attached to the PC via USB cable will launch the virtual instrument and remote control interface for that instrument. More information about each instruments VI interface is available in the help documentation accessible by the Help-Contents menu." & _
                        vbCrLf & vbCrLf &
                        "WARNING: Do not disconnect the instrument from the PC while using the VI. Doing so will cause that instrument to fail to be recognized by the software when it is reconnected. The instrument must be shut down and restarted to correct this."
                    Return
                ElseIf frmMain.TSB_IOR.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' TSB_IOR, TSB_LossMode, TSB_DBOffset, TSB_Unit and TSB_Zoom are tested only
                    ' in this branch. On the OSA, TLS and LTS tabs a point over any of them
                    ' reaches the generic toolbar text, unless an item tested on that tab claims
                    ' it first.
                    TutorialText.Text = "This is the set IOR button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button will display an edit box directly directly beneath it where you may enter the index of refraction for the primary trace." & _
                        vbCrLf & vbCrLf &
                        "The IOR value is embedded in the trace file and is originally set on the instrument when the trace is created. It is only necessary to modify this number here if it is known that the instruments IOR was set incorrectly when this trace was recorded." & _
                        vbCrLf & vbCrLf &
                        "The IOR value is used in distance calculations and using an incorrect IOR value for the fiber represented by the trace file being analyzed will result in incorrect distance measurements."
                    Return
                ElseIf frmMain.TSB_LossMode.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The sections of this text are split by vbCrLf & vbCrLf. Each heading, such
                    ' as Hidden:, is followed by a single vbCrLf, so the heading sits directly
                    ' above its paragraph with no empty line between them.
                    TutorialText.Text = "This is the select loss mode button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button will allow you to select between one of three loss measurement and display modes. These 3 modes will be detailed below:" & _
                        vbCrLf & vbCrLf &
                        "Hidden:" & _
                        vbCrLf &
                        "When the loss mode is set to hidden the splice zones will not be shown on the trace at all. This mode is usefull if you find the splice zones that are shown in the other two modes to be getting in the way. The measurement displayed next to the Splice label in the trace header will be calculated using the averaging method. For more information on this method see below..." &
                        vbCrLf & vbCrLf &
                        "Avg. Splice:" &
                        vbCrLf &
                        "This loss mode, like the previous, allows you to make splice measurements by averaging an area of level backscatter before an event and an area after the event and calculating the difference between those 2 average values in dB. Unlike the previous mode, the areas used to make this measurement are highlighted around the active cursor on the trace graph. To make this measurement you would set either of the two cursors at the beginning of an event and adjust the two splice zones so that they each fall on level backscatter, one before the event and one after." &
                        vbCrLf & vbCrLf &
                        "LSA Splice:" &
                        vbCrLf &
                        "LSA splice mode is similar to the average splice mode except that instead of averaging the two splice zones a linear regression analysis is made in an attempt to match the slope of the fiber before and after the event. This can be more accurate than the averaging method as it extrapolates the natural attenuation of the fiber after the event back through the dead zone to the cursor at the beginning of the event, where the difference in height is calculated."
                    Return
                ElseIf frmMain.TSB_DBOffset.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the dB Offset button." & _
                        vbCrLf & vbCrLf & _
                        "This allows you to set an offset value to shift the display of the trace up or down on the graph. This can be useful when trying to compare two traces that do not line up with each other." & _
                        vbCrLf & vbCrLf & _
                        "NOTE: This is a linear shift of the display of the trace on the graph for visual comparison purposes only, this does not perform a logarithmic shift of the data on the dB scale."
                    Return
                ElseIf frmMain.TSB_Unit.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the measurement unit button." & _
                        vbCrLf & vbCrLf & _
                        "This allows you to set the distance units used in measurements between kilometers, kilofeet, and miles. This setting does not effect anything other than the display of the measurements on the graph, and is included only for the convenience of the user."
                    Return
                ElseIf frmMain.TSB_Zoom.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The count of zoom levels in this text is part of the fixed string; nothing
                    ' in this method reads it from the item.
                    TutorialText.Text = "This is the zoom button." & _
                        vbCrLf & vbCrLf & _
                        "This button allows you to select between the five different zoom levels which match the zoom levels available on the OTDR instrument." & _
                        vbCrLf & vbCrLf & _
                        "You can also zoom using the mouses scroll wheel while on the graph or using the zoom scroll bar to the right of the graph." & _
                        vbCrLf & vbCrLf & _
                        "At 1x zoom the entire trace is displayed in the graph window and the cursors move independently, at any other zoom level the view of the trace on the graph is centered horizontally on the active cursor and vertically on the dB level of the trace at the active cursor."
                    Return
                ElseIf frmMain.TSB_ConnectionStatus.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' This connection status text is identical in all four branches, warning
                    ' paragraph included. On every tab the item is the last named one tested
                    ' before the generic Else.
                    TutorialText.Text = "This is the connection status indicator." & _
                        vbCrLf & vbCrLf & _
                        "This icon will change to indicate whether or not an instrument is connected to the PC." & _
                        vbCrLf & vbCrLf & _
                        "If you hover your mouse over this icon you can see details of the connected instrument such as which instrument is connected, the firmware version of the instrument, and the COM port and baud rate of the connection." & _
                        vbCrLf & vbCrLf & _
                        "Clicking on this icon when no instrument is connected opens the manual connection window. Using this window you can attempt to manually set the COM port and baud rate and connect to the instrument. This feature is provided in the unforseen case that the instrument is not able to be automatically detected by the software. Clicking on this icon when an instrument is connected allows you to safely disconnect the instrument from the PC." &
                        vbCrLf & vbCrLf &
                        "WARNING: Disconnecting the instrument in any other way than described above could lead to application crashes and cause the instrument to be undetectable by the PC until it is power cycled."
                    ' Return ends the whole Sub and with it this tick. The next tick starts again
                    ' from the top with a new cursor position, since the method keeps no state
                    ' between ticks.
                    Return
                Else
                    ' This catches any other point on the strip: gaps between items, and items
                    ' that have no text of their own on this tab.
                    TutorialText.Text = "This is the tool bar." & _
                        vbCrLf & vbCrLf & _
                        "The tools available on this bar depend on which instrument is currently selected via the instrument selection tabs. For more information on a specific element on this bar hover the mouse over that element."
                    ' Every path inside the strip test ends in Return, so the code after the outer
                    ' End If only sees points that are off the strip. That is why the scroll bar
                    ' and graph checks need no toolbar test of their own.
                    Return
                End If
            End If

            ' The scroll bars are checked before the graph and the other panels, so within this
            ' branch their texts win over the graph text wherever the areas overlap.
            Dim vBarRelativeLoc = frmMain.VScrollBar1.PointToClient(cursorPos)
            ' Example of the strict test for a bar 17 wide and 300 high: client X 1 to 16 with Y 1
            ' to 299 counts. X 0, X 17, Y 0 and Y 300 all fall through to the horizontal bar
            ' check.
            Dim vbWidth = frmMain.VScrollBar1.Width
            Dim vbHeight = frmMain.VScrollBar1.Height
            ' This uses the same strict inside test as the toolbar: the point is converted into
            ' the bar's own coordinates and compared against its Width and Height.
            If vBarRelativeLoc.X > 0 And vBarRelativeLoc.Y > 0 And vBarRelativeLoc.X < vbWidth And vBarRelativeLoc.Y < vbHeight Then
                ' The 1x to 100x range in this text is part of the string; the code does not read
                ' it from the bar's Minimum or Maximum.
                TutorialText.Text = "This is the zoom scroll bar. Use this scroll bar to zoom in and out of the primary trace displayed on the graph." & _
                    vbCrLf & vbCrLf & _
                    "Zoom levels from 1x to 100x are possible, at 1x the beginning of the trace is aligned with the left edge of the graph, otherwise the trace is centered on the active cursors position."
                ' If both bars' rectangles cover the same point, this Return gives the vertical
                ' bar's text, because the horizontal bar is tested after it.
                Return
            End If

            ' The horizontal bar moves the cursor while the vertical bar zooms, so each gets its
            ' own text even though the test is the same.
            Dim hBarRelativeLoc = frmMain.HScrollBar1.PointToClient(cursorPos)
            ' Width and Height are read on every tick, not cached, so a bar that moves or resizes
            ' with the main window is tested at its current place and size.
            Dim hbWidth = frmMain.HScrollBar1.Width
            Dim hbHeight = frmMain.HScrollBar1.Height
            ' Example: for a bar 600 wide and 17 high, client (0, 8) lies on the left edge and
            ' fails X > 0, so the point goes on to the graph test. Client (1, 8) is claimed by
            ' this bar.
            If hBarRelativeLoc.X > 0 And hBarRelativeLoc.Y > 0 And hBarRelativeLoc.X < hbWidth And hBarRelativeLoc.Y < hbHeight Then
                TutorialText.Text = "This is the cursor scroll bar. Use this scroll bar to move the active cursor left or right across the primary trace displayed on the graph." & _
                    vbCrLf & vbCrLf & _
                    "For different scroll speeds or degrees of control you can drag the position indicator, click the left or right arrows at the far ends of the bar, or click the bar area between the position indicator and the arrow buttons."
                Return
            End If

            ' The graph text comes after both scroll bars and before the trace map, event list and
            ' tabs.
            Dim graphRelativeLoc = frmMain.OTDR.Graph.GraphControl.PointToClient(cursorPos)
            If frmMain.OTDR.Graph.GraphControl.Bounds.Contains(graphRelativeLoc) Then
                TutorialText.Text = "This is the main graph display for the OTDR instrument." & _
                    vbCrLf & vbCrLf & _
                    "Trace files that have been downloaded from an OTDR instrument can be loaded to this graph by double clicking their name in the file list to the left. Up to 5 traces can be displayed at once, but only the primary trace (indicated by a 'P' icon) will be active and analyzed for events" & vbCrLf & vbCrLf & _
                    "There are two cursors on the graph which can be manipulated by the user, moving these cursors allows you to take various measurements, displayed at the top of the graph, and move your view when zoomed in. To move the cursors you can use the arrow keys on your keyboard, the scroll bar at the bottom of the graph, or click and drag the cursor line itself. To zoom in and out you can use the scroll wheel on the mouse, the zoom bar on the right of the graph, or the instrument-matched zoom menu item."
                Return
            End If

            ' The map's width and height are kept in locals because the inside test uses each
            ' twice.
            Dim mapRelativeLoc = frmMain.OTDR.Map.GraphControl.PointToClient(cursorPos)
            Dim mdWidth = frmMain.OTDR.Map.GraphControl.Width
            Dim mdHeight = frmMain.OTDR.Map.GraphControl.Height
            ' Example: a map 200 wide and 100 high accepts client points with X from 1 to 199 and
            ' Y from 1 to 99. A point on its border pixels goes on to the later checks.
            If mapRelativeLoc.X > 0 And mapRelativeLoc.Y > 0 And mapRelativeLoc.X < mdWidth And mapRelativeLoc.Y < mdHeight Then
                TutorialText.Text = "This is the trace map/file preview." & _
                    vbCrLf & vbCrLf & _
                    "When your cursor is over the trace grid this area displays a small image of the full trace with a black rectangle representing your viewable area on the main graph. This is useful when zoomed in to keep track of your overall location on the trace. You can also click on this map to set your primary cursor, or click and drag to move it smoothly." & _
                    vbCrLf & vbCrLf & _
                    "Alternatively, when your mouse cursor is over a trace file in the file list this area displays a preview image of that file. This is useful to quickly identify which file you are looking for without having to load each of them to the graph to see them."
                Return
            End If

            If mapRelativeLoc.X > 0 And mapRelativeLoc.Y > 0 And mapRelativeLoc.X < mdWidth And mapRelativeLoc.Y < mdHeight Then
                TutorialText.Text = "This is the scope image." & _
                    vbCrLf & vbCrLf & _
                    "Clicking in this area will open a file browser window allowing you to select a scope image file previously downloaded from the OTDR instrument to associate with the currently active trace." & _
                    vbCrLf & vbCrLf & _
                    "Once this association is made the scope image will appear in this area whenever this trace is the primary trace on the graph and it will also be shown on the printed report for this trace. This association persists between non-consecutive uses of this application, and can be cleared by right clicking on the image."
                Return
            End If

            ' The event list is checked after the graph and the map and before the tab control.
            Dim tableRelativeLoc = frmMain.ListView_EventList.PointToClient(cursorPos)
            ' tWidth and tHeight are the list's outer size. They are compared against a point in
            ' the list's client coordinates, in the same way as every other area in this branch.
            Dim tWidth = frmMain.ListView_EventList.Width
            Dim tHeight = frmMain.ListView_EventList.Height
            ' Example: for a list 400 wide and 150 high, client (200, 75) is inside and gets the
            ' event list text. Client (200, 150) is on the bottom edge and goes on to the tab
            ' control check.
            If tableRelativeLoc.X > 0 And tableRelativeLoc.Y > 0 And tableRelativeLoc.X < tWidth And tableRelativeLoc.Y < tHeight Then
                TutorialText.Text = "This is the event list." & _
                    vbCrLf & vbCrLf & _
                    "After loading a new trace it will be analyzed and any points of interest found will be added to this list." & _
                    vbCrLf & vbCrLf & _
                    "Various measurements are displayed for each event, such as the distance to the event, the event type, the splice loss at the event, and the ORL for reflecting events. Events that do not meet the user settable thresholds are displayed in red. If any measurement fails these tests the Pass/Fail column indicates that the event failed to meet minimum specifications as set by the user." & _
                    vbCrLf & vbCrLf & _
                    "Clicking on an event in the list will place the active cursor at that events location on the graph, right clicking on an event will display a menu allowing you to delete the event, modify the events location or type, or add a new event to the table." & _
                    vbCrLf & vbCrLf & _
                    "Changing certain parameters in the software, such as the event sensitivity level or the LSA zone sizes, will effect the measurements on the event table. In order to see these changes for a previously analyzed trace you must right click on any event in the table and choose refresh. Note that refreshing the table will undo any customizations that had previously been made."
                Return
            End If

            ' The whole Tab_Control area counts here, not just the tab headers. Keeping this check
            ' last on the tab makes it a catch-all for any point in the control that no earlier
            ' check claimed.
            Dim tabsRelativeLoc = frmMain.Tab_Control.PointToClient(cursorPos)
            Dim tbWidth = frmMain.Tab_Control.Width
            Dim tbHeight = frmMain.Tab_Control.Height
            ' Example: with a tab control 900 wide and 600 high, client (5, 5) is inside and gets
            ' the tabs text. A point left of the control gives a negative X and misses it.
            If tabsRelativeLoc.X > 0 And tabsRelativeLoc.Y > 0 And tabsRelativeLoc.X < tbWidth And tabsRelativeLoc.Y < tbHeight Then
                TutorialText.Text = "These are the instrument selection tabs." & _
                    vbCrLf & vbCrLf & _
                    "Clicking on one of these tabs will switch the primary display area of the application to the interface for the specific instrument selected." & _
                    vbCrLf & vbCrLf & _
                    "In addition, if the instrument selected has it's own associated files the file list to the left will be updated to display these files."
                ' If this test also fails, control leaves the ElseIf chain at its End If and
                ' reaches the generic text. On the OTDR tab, the generic text therefore means the
                ' point is off every area checked here.
                Return
            End If

        ElseIf frmMain.Tab_Control.SelectedIndex = 1 Then
            'OSA
            Dim buttonStripRelativeLoc = frmMain.MainToolStrip.PointToClient(cursorPos)
            ' The OSA branch tests the same shared MainToolStrip as the OTDR branch, but with the
            ' items that belong to this tab. Items such as the scale, pass and span boxes are
            ' tested only here.
            Dim bWidth = frmMain.MainToolStrip.Width
            ' Each ElseIf block is its own scope in Visual Basic, so these locals can reuse the
            ' OTDR branch's names. They measure the same shared strip again.
            Dim bHeight = frmMain.MainToolStrip.Height

            If buttonStripRelativeLoc.X > 0 And buttonStripRelativeLoc.Y > 0 And buttonStripRelativeLoc.X < bWidth And buttonStripRelativeLoc.Y < bHeight Then

                'check each button
                If frmMain.TSB_Open.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' From this branch on, the first sentence calls the item the file directory
                    ' button. The rest of the text matches the OTDR text word for word, so a
                    ' change to the shared part has to be made in all four branches.
                    TutorialText.Text = "This is the file directory button." & _
                    vbCrLf & vbCrLf & _
                    "Clicking this button opens up a folder selection dialog box allowing you to select the top level directory from which the hard drive is searched for relavent instrument files." & _
                    vbCrLf & vbCrLf & _
                    "The folder selected and all of it's subfolders will be searched and all application relevant files found will be added to the file list for the appropriate instrument." & _
                    vbCrLf & vbCrLf & _
                    "WARNING: Selecting folders that contain a large number of non-application files is not recommended as the search may take a very long time. While the file search is done in the background and the application is fully usable during this process it may still be detrimental to the performance of the application or PC in general."
                    Return
                ElseIf frmMain.TSB_Print.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' This print report text is the same string used in the TLS and LTS branches,
                    ' while the OTDR branch has its own.
                    TutorialText.Text = "This is the print report button." & _
                    vbCrLf & vbCrLf & _
                    "Clicking this button will print a report containing the header information and detailed measurement table for the loaded OSA file, as well as the graph view as it is currently displayed."
                    Return
                ElseIf frmMain.TSB_PrintPreview.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the print preview button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button shows a preview of the printed report in a new window. If the preview is satisfactory you can print the report directly from this window using the printer icon in the upper left hand corner."
                    Return
                ElseIf frmMain.TSB_Header.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' This header text matches the OTDR one except in its last two paragraphs,
                    ' which speak of the current file and OSA files where the OTDR text speaks of
                    ' traces.
                    TutorialText.Text = "This is the trace header button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button brings up the trace header window which displays the header information for the primary trace. This window allows you to view or edit the various fields in the header data, such as the test date, the operators name, the customers name, the fiber and cable types, the locations of each end point, and a custom notes section, among others." & _
                        vbCrLf & vbCrLf &
                        "Changes made to this information can be applied to the current file, to all selected files, or to all files in the same directory. This is useful if you have a group of files where most of the header fields will be the same. You can set this information for all of these files at once, and then customize the remaining fields on a per file basis." &
                        vbCrLf & vbCrLf &
                        "The information contained in the header is printed at the top of the report for this file and is saved with the OSA file and will persist until manually changed through this software."
                    Return
                ElseIf frmMain.TSB_Connect.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the launch VI button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button with an appropriate instrument attached to the PC via USB cable will launch the virtual instrument and remote control interface for that instrument. More information about each instruments VI interface is available in the help documentation accessible by the Help-Contents menu." & _
                        vbCrLf & vbCrLf &
                        "WARNING: Do not disconnect the instrument from the PC while using the VI. Doing so will cause that instrument to fail to be recognized by the software when it is reconnected. The instrument must be shut down and restarted to correct this."
                    Return
                ElseIf frmMain.ScaleLabel.Bounds.Contains(buttonStripRelativeLoc) Or frmMain.ScaleMinTextBox.Bounds.Contains(buttonStripRelativeLoc) Or frmMain.ScaleMaxTextBox.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' Or evaluates all three Contains calls. A point on the label or on either box
                    ' gives this one shared text, so the label's area explains the pair of boxes
                    ' beside it.
                    TutorialText.Text = "These are the vertical scale controls." & _
                        vbCrLf & vbCrLf & _
                        "Use these text boxes to set the minimum and maximum vertical scales of the graph." & _
                        vbCrLf & vbCrLf & _
                        "If an invalid entry is made the text box will turn red and the last good setting will be maintained." & _
                        vbCrLf & vbCrLf & _
                        "When a file is loaded the scale will automatically be set to match the instruments default scale depending on which power mode was in use when the file was saved."
                    Return
                ElseIf frmMain.PassLabel.Bounds.Contains(buttonStripRelativeLoc) Or frmMain.PassMinTextBox.Bounds.Contains(buttonStripRelativeLoc) Or frmMain.PassMaxTextBox.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The pass group follows the same three-way Or and is reached only when no
                    ' scale item claimed the point.
                    TutorialText.Text = "These are the pass area controls." & _
                        vbCrLf & vbCrLf & _
                        "Use these text boxes to set the minimum and maximum acceptable dB value for a channel." & _
                        vbCrLf & vbCrLf & _
                        "A green band will be drawn to indicate this region on the graph. This allows you to quickly visualize which channels meet specifications and which ones do not and how far off they are."
                    Return
                ElseIf frmMain.SpanLabel.Bounds.Contains(buttonStripRelativeLoc) Or frmMain.SpanBeginTextBox.Bounds.Contains(buttonStripRelativeLoc) Or frmMain.SpanEndTextBox.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' Span, like scale and pass, is one label plus two boxes under a single text.
                    ' These three groups, AutoSizeButton and PowerTilt are tested only on the OSA
                    ' tab.
                    TutorialText.Text = "These are the span size controls." & _
                        vbCrLf & vbCrLf & _
                        "Use these text boxes to set the first and last channel displayed on the graph." & _
                        vbCrLf & vbCrLf & _
                        "This can be used to zoom in horizontally on only the channel range that you are interested in and ignore the ones that you are not."
                    Return
                ElseIf frmMain.AutoSizeButton.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' On any other tab, a point over AutoSizeButton gets the generic toolbar text,
                    ' unless an item tested on that tab claims it first, since no other branch
                    ' tests it.
                    TutorialText.Text = "This is the auto scale button." & _
                        vbCrLf & vbCrLf & _
                        "This button toggles automatic scaling of the graphs vertical and horizontal axis on or off." & _
                        vbCrLf & vbCrLf & _
                        "With automatic scaling enabled the graphs vertical and horizontal scale is determined based on the active channels in the file and is zoomed in to best fit the data." & _
                        vbCrLf & vbCrLf & _
                        "When disabled, the full horizontal span is used and the vertical scale returns to match the instruments default for the power mode in use when the file was saved."
                    Return
                ElseIf frmMain.PowerTilt.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the power tilt button" & _
                        vbCrLf & vbCrLf & _
                        "This button toggles the display of the power tilt line on the main graph display." & _
                        vbCrLf & vbCrLf & _
                        "This line is a linear regression analysis of the active channels and represents the tilt of the power band."
                    Return
                ElseIf frmMain.TSB_ConnectionStatus.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the connection status indicator." & _
                        vbCrLf & vbCrLf & _
                        "This icon will change to indicate whether or not an instrument is connected to the PC." & _
                        vbCrLf & vbCrLf & _
                        "If you hover your mouse over this icon you can see details of the connected instrument such as which instrument is connected, the firmware version of the instrument, and the COM port and baud rate of the connection." & _
                        vbCrLf & vbCrLf & _
                        "Clicking on this icon when no instrument is connected opens the manual connection window. Using this window you can attempt to manually set the COM port and baud rate and connect to the instrument. This feature is provided in the unforseen case that the instrument is not able to be automatically detected by the software. Clicking on this icon when an instrument is connected allows you to safely disconnect the instrument from the PC." &
                        vbCrLf & vbCrLf &
                        "WARNING: Disconnecting the instrument in any other way than described above could lead to application crashes and cause the instrument to be undetectable by the PC until it is power cycled."

                    Return
                Else
                    ' The generic toolbar text is identical in all four branches. It covers the
                    ' gaps between items as well as items that only other tabs describe.
                    TutorialText.Text = "This is the tool bar." & _
                        vbCrLf & vbCrLf & _
                        "The tools available on this bar depend on which instrument is currently selected via the instrument selection tabs. For more information on a specific element on this bar hover the mouse over that element."
                    Return
                End If
            End If

            ' StatsExpanded's Width and Height are read inline in the test below instead of into
            ' locals, since each is used once.
            Dim statsRelativeLoc = frmMain.StatsExpanded.PointToClient(cursorPos)
            ' Visible is tested because PointToClient and Width and Height still give results for
            ' a hidden control; without it this text would show over whatever lies where the
            ' hidden table would be. It is tested before the stats buttons, the stats table, the
            ' channel table and the graph, so while it is shown it wins over any of them it
            ' overlaps.
            If frmMain.StatsExpanded.Visible And statsRelativeLoc.X > 0 And statsRelativeLoc.Y > 0 And statsRelativeLoc.X < frmMain.StatsExpanded.Width And statsRelativeLoc.Y < frmMain.StatsExpanded.Height Then
                TutorialText.Text = "This is the expanded stats display." & _
                    vbCrLf & vbCrLf & _
                    "This table shows the statistics for every channel. This table will be included on the printed report and can also be selected and copy/pasted into an excel sheet for further analysis." & _
                    vbCrLf & vbCrLf & _
                    "To close this table and return to the graph display use the X button in the upper right hand corner, next to the instrument tabs."
                Return
            End If

            ' The expand and collapse buttons are tested before the single channel Stats table, so
            ' their texts win over the table text where they overlap.
            Dim statsExpRelativeLoc = frmMain.StatsExpandButton.PointToClient(cursorPos)
            ' Example: for a button 20 wide and 20 high, client (10, 10) is inside, while (20, 5)
            ' is not, because X has to stay below the Width.
            If statsExpRelativeLoc.X > 0 And statsExpRelativeLoc.Y > 0 And statsExpRelativeLoc.X < frmMain.StatsExpandButton.Width And statsExpRelativeLoc.Y < frmMain.StatsExpandButton.Height Then
                ' This text and the collapse button's text are single paragraphs with no vbCrLf.
                TutorialText.Text = "This button is used to expand the channel stats table to fill the entire view area and display the detailed statistics for all channels in the file. After showing this table a windows close button (X button) will be displayed to the upper right which can be used to return to the contracted single channel view."
                Return
            End If

            ' The collapse button is tested after the expand button, so where the two share a
            ' point the expand text wins.
            Dim statsConRelativeLoc = frmMain.StatsCollapseButton.PointToClient(cursorPos)
            If statsConRelativeLoc.X > 0 And statsConRelativeLoc.Y > 0 And statsConRelativeLoc.X < frmMain.StatsCollapseButton.Width And statsConRelativeLoc.Y < frmMain.StatsCollapseButton.Height Then
                TutorialText.Text = "This button closes the extended stats table, allowing you to view the graph, the single channel stats table, and the channel power overview table."
                Return
            End If

            ' The single channel table comes after the expanded view and both buttons, so it only
            ' gets the point when none of those claimed it.
            Dim statsRelativeLoc2 = frmMain.Stats.PointToClient(cursorPos)
            If statsRelativeLoc2.X > 0 And statsRelativeLoc2.Y > 0 And statsRelativeLoc2.X < frmMain.Stats.Width And statsRelativeLoc2.Y < frmMain.Stats.Height Then
                TutorialText.Text = "This is the single channel stats table." & _
                    vbCrLf & vbCrLf & _
                    "This table shows the statistics for the currently selected channel. You can select the channel you are interested in by either clicking it's bar on the graph or by selecting it by number on the channel power table to the right." & _
                    vbCrLf & vbCrLf & _
                    "This graph can be expanded to show the complete statistics for all channels by clicking on the upper right corner of the table. Using this view you can get a complete overview of all relevant data in the file, such as the maximum, minimum, average, and instantaneous power levels for each channel and the wavelength and frequency of each channel."
                Return
            End If

            ' The channel power table is checked before the graph, so its text wins where the two
            ' overlap.
            Dim tableRelativeLoc = frmMain.Table.PointToClient(cursorPos)
            ' Example: for a table 300 wide and 120 high, client (150, 119) is inside. Client
            ' (150, 120) is on the bottom edge and goes on to the graph check.
            If tableRelativeLoc.X > 0 And tableRelativeLoc.Y > 0 And tableRelativeLoc.X < frmMain.Table.Width And tableRelativeLoc.Y < frmMain.Table.Height Then
                TutorialText.Text = "This is the channel power table." & _
                    vbCrLf & vbCrLf & _
                    "This table shows the instantaneous power level for each possible channel at the time the file was saved. Selecting a cell will update the stats table to the left with the statistics for that channel, such as the minimum, maximum, and average power level for that channel over the duration of the scan period. You can also select the channel to display stats for by clicking on a vertical bar on the graph."
                Return
            End If

            Dim graphRelativeLoc = frmMain.OSA_Graph.PointToClient(cursorPos)
            If frmMain.OSA_Graph.Bounds.Contains(graphRelativeLoc) Then
                TutorialText.Text = "This is the main graph display for the OSA instrument." & _
                    vbCrLf & vbCrLf & _
                    "Files that have been downloaded from an OSA instrument can be loaded to this graph by clicking their name in the file list to the left." & vbCrLf & vbCrLf & _
                    "By hovering the mouse cursor over any of the channel bars you can see the power level and wavelength/frequency of that channel. You can also click on any of the bars to set the stats window at the lower left to display the stats for that channel."
                Return
            End If

            ' As on the OTDR tab, the whole tab control is tested last, so it only gets points
            ' that the more specific areas above did not claim.
            Dim tabsRelativeLoc = frmMain.Tab_Control.PointToClient(cursorPos)
            Dim tbWidth = frmMain.Tab_Control.Width
            Dim tbHeight = frmMain.Tab_Control.Height
            ' This is the last check on the OSA tab; a point it rejects reaches the generic text
            ' after the outer End If.
            If tabsRelativeLoc.X > 0 And tabsRelativeLoc.Y > 0 And tabsRelativeLoc.X < tbWidth And tabsRelativeLoc.Y < tbHeight Then
                TutorialText.Text = "These are the instrument selection tabs." & _
                    vbCrLf & vbCrLf & _
                    "Clicking on one of these 5 tabs will switch the primary display area of the application to the interface for the specific instrument selected." & _
                    vbCrLf & vbCrLf & _
                    "In addition, if the instrument selected has it's own associated files the file list to the left will be updated to display these files."
                Return
            End If
        ElseIf frmMain.Tab_Control.SelectedIndex = 2 Then
            'TLS
            Dim buttonStripRelativeLoc = frmMain.MainToolStrip.PointToClient(cursorPos)
            ' On this tab only the toolbar has texts; anywhere off the strip falls through to the
            ' generic text at the end of the method.
            Dim bWidth = frmMain.MainToolStrip.Width
            ' The TLS and LTS branches measure the same shared strip as the others. They have no
            ' area checks after it, so their blocks end at the strip test.
            Dim bHeight = frmMain.MainToolStrip.Height

            ' A point above the strip gives a negative Y after PointToClient and fails the Y > 0
            ' term, so on this tab it falls through to the generic text.
            If buttonStripRelativeLoc.X > 0 And buttonStripRelativeLoc.Y > 0 And buttonStripRelativeLoc.X < bWidth And buttonStripRelativeLoc.Y < bHeight Then

                'check each button
                If frmMain.TSB_Open.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The open, print, print preview and launch VI texts here are the same strings
                    ' as in the OSA and LTS branches.
                    TutorialText.Text = "This is the file directory button." & _
                    vbCrLf & vbCrLf & _
                    "Clicking this button opens up a folder selection dialog box allowing you to select the top level directory from which the hard drive is searched for relavent instrument files." & _
                    vbCrLf & vbCrLf & _
                    "The folder selected and all of it's subfolders will be searched and all application relevant files found will be added to the file list for the appropriate instrument." & _
                    vbCrLf & vbCrLf & _
                    "WARNING: Selecting folders that contain a large number of non-application files is not recommended as the search may take a very long time. While the file search is done in the background and the application is fully usable during this process it may still be detrimental to the performance of the application or PC in general."
                    Return
                ElseIf frmMain.TSB_Print.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the print report button." & _
                    vbCrLf & vbCrLf & _
                    "Clicking this button will print a report containing the header information and detailed measurement table for the loaded OSA file, as well as the graph view as it is currently displayed."
                    Return
                ElseIf frmMain.TSB_PrintPreview.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the print preview button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button shows a preview of the printed report in a new window. If the preview is satisfactory you can print the report directly from this window using the printer icon in the upper left hand corner."
                    Return
                ElseIf frmMain.TSB_Connect.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the launch VI button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button with an appropriate instrument attached to the PC via USB cable will launch the virtual instrument and remote control interface for that instrument. More information about each instruments VI interface is available in the help documentation accessible by the Help-Contents menu." & _
                        vbCrLf & vbCrLf &
                        "WARNING: Do not disconnect the instrument from the PC while using the VI. Doing so will cause that instrument to fail to be recognized by the software when it is reconnected. The instrument must be shut down and restarted to correct this."
                    Return
                ElseIf frmMain.TSB_TLS_SaveAsButton.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' The script buttons TSB_TLS_SaveAsButton, TSB_TLS_LoadButton and
                    ' TSB_TLS_ClearButton are tested only in this branch. On other tabs a point
                    ' over them falls to the toolbar's generic text.
                    TutorialText.Text = "This is the save script button." & _
                        vbCrLf & vbCrLf &
                        "Use this button to save the current tunable laser source script and sub scripts to a file."
                    Return
                ElseIf frmMain.TSB_TLS_LoadButton.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the load script button." & _
                        vbCrLf & vbCrLf &
                        "Use this button to load a previously saved tunable laser source script." & _
                        vbCrLf & vbCrLf &
                        "WARNING: Loading a script will cause the current script to be lost!"
                    ' The load text is the only script text with a second paragraph, a warning set
                    ' off by an empty line.
                    Return
                ElseIf frmMain.TSB_TLS_ClearButton.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' Save, load and clear each have their own text. A point between them on the
                    ' strip reaches the generic toolbar text in the Else.
                    TutorialText.Text = "This is the clear script button." & _
                        vbCrLf & vbCrLf &
                        "Use this button to quickly clear the contents of the tunable laser source script and all sub scripts."
                    Return
                ElseIf frmMain.TSB_ConnectionStatus.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the connection status indicator." & _
                        vbCrLf & vbCrLf & _
                        "This icon will change to indicate whether or not an instrument is connected to the PC." & _
                        vbCrLf & vbCrLf & _
                        "If you hover your mouse over this icon you can see details of the connected instrument such as which instrument is connected, the firmware version of the instrument, and the COM port and baud rate of the connection." & _
                        vbCrLf & vbCrLf & _
                        "Clicking on this icon when no instrument is connected opens the manual connection window. Using this window you can attempt to manually set the COM port and baud rate and connect to the instrument. This feature is provided in the unforseen case that the instrument is not able to be automatically detected by the software. Clicking on this icon when an instrument is connected allows you to safely disconnect the instrument from the PC." &
                        vbCrLf & vbCrLf &
                        "WARNING: Disconnecting the instrument in any other way than described above could lead to application crashes and cause the instrument to be undetectable by the PC until it is power cycled."
                    Return
                Else
                    TutorialText.Text = "This is the tool bar." & _
                        vbCrLf & vbCrLf & _
                        "The tools available on this bar depend on which instrument is currently selected via the instrument selection tabs. For more information on a specific element on this bar hover the mouse over that element."
                    Return
                End If
            End If

        ElseIf frmMain.Tab_Control.SelectedIndex = 3 Then
            'LTS
            Dim buttonStripRelativeLoc = frmMain.MainToolStrip.PointToClient(cursorPos)
            ' On this tab too, only the toolbar has texts; any other point falls through to the
            ' generic text.
            Dim bWidth = frmMain.MainToolStrip.Width
            Dim bHeight = frmMain.MainToolStrip.Height

            If buttonStripRelativeLoc.X > 0 And buttonStripRelativeLoc.Y > 0 And buttonStripRelativeLoc.X < bWidth And buttonStripRelativeLoc.Y < bHeight Then

                'check each button
                If frmMain.TSB_Open.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the file directory button." & _
                    vbCrLf & vbCrLf & _
                    "Clicking this button opens up a folder selection dialog box allowing you to select the top level directory from which the hard drive is searched for relavent instrument files." & _
                    vbCrLf & vbCrLf & _
                    "The folder selected and all of it's subfolders will be searched and all application relevant files found will be added to the file list for the appropriate instrument." & _
                    vbCrLf & vbCrLf & _
                    "WARNING: Selecting folders that contain a large number of non-application files is not recommended as the search may take a very long time. While the file search is done in the background and the application is fully usable during this process it may still be detrimental to the performance of the application or PC in general."
                    Return
                ElseIf frmMain.TSB_Print.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the print report button." & _
                    vbCrLf & vbCrLf & _
                    "Clicking this button will print a report containing the header information and detailed measurement table for the loaded OSA file, as well as the graph view as it is currently displayed."
                    Return
                ElseIf frmMain.TSB_PrintPreview.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the print preview button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button shows a preview of the printed report in a new window. If the preview is satisfactory you can print the report directly from this window using the printer icon in the upper left hand corner."
                    Return
                ElseIf frmMain.TSB_Connect.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the launch VI button." & _
                        vbCrLf & vbCrLf &
                        "Clicking this button with an appropriate instrument attached to the PC via USB cable will launch the virtual instrument and remote control interface for that instrument. More information about each instruments VI interface is available in the help documentation accessible by the Help-Contents menu." & _
                        vbCrLf & vbCrLf &
                        "WARNING: Do not disconnect the instrument from the PC while using the VI. Doing so will cause that instrument to fail to be recognized by the software when it is reconnected. The instrument must be shut down and restarted to correct this."
                    Return
                ElseIf frmMain.TSB_DownloadLTS.Bounds.Contains(buttonStripRelativeLoc) Then
                    ' TSB_DownloadLTS is tested only in this branch. On other tabs a point over it
                    ' gets the toolbar's generic text.
                    TutorialText.Text = "This is the download LTS-1500 file button." & _
                        vbCrLf & vbCrLf & _
                        "Clicking this button allows you to download files from the LTS-1500 instrument."
                    Return
                ElseIf frmMain.TSB_ConnectionStatus.Bounds.Contains(buttonStripRelativeLoc) Then
                    TutorialText.Text = "This is the connection status indicator." & _
                        vbCrLf & vbCrLf & _
                        "This icon will change to indicate whether or not an instrument is connected to the PC." & _
                        vbCrLf & vbCrLf & _
                        "If you hover your mouse over this icon you can see details of the connected instrument such as which instrument is connected, the firmware version of the instrument, and the COM port and baud rate of the connection." & _
                        vbCrLf & vbCrLf & _
                        "Clicking on this icon when no instrument is connected opens the manual connection window. Using this window you can attempt to manually set the COM port and baud rate and connect to the instrument. This feature is provided in the unforseen case that the instrument is not able to be automatically detected by the software. Clicking on this icon when an instrument is connected allows you to safely disconnect the instrument from the PC." &
                        vbCrLf & vbCrLf &
                        "WARNING: Disconnecting the instrument in any other way than described above could lead to application crashes and cause the instrument to be undetectable by the PC until it is power cycled."
                    Return
                Else
                    TutorialText.Text = "This is the tool bar." & _
                        vbCrLf & vbCrLf & _
                        "The tools available on this bar depend on which instrument is currently selected via the instrument selection tabs. For more information on a specific element on this bar hover the mouse over that element."
                    Return
                End If
            End If
        End If

        'add generic tutorial text here
        TutorialText.Text = "This is the dynamic help window." & _
            vbCrLf & vbCrLf & _
            "Help texts will be displayed in this window as you move your mouse over the various " &
            "controls and components of the application." &
            vbCrLf & vbCrLf &
            "You can use the X button at the upper right to close this window or select Hide Dynamic Help Window from the help menu."
    End Sub

End Class
