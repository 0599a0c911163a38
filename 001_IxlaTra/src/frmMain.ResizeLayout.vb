' Keeps the main form's layout proportional to its current size and lets the user place trace
' cursors by clicking on the map chart. Every form resize and every move of two splitters runs
' ResizeApplication, which sizes the containers, menus, table and stats grids and the command
' panel, then redraws whichever OTDR views exist. A left press on the map converts the pixel to an
' X data value, snaps the active cursor there and starts a timer. Each tick repeats that
' conversion from the live mouse position until the mouse up handler stops the timer.
Imports MyToolbox.Miscellaneous
Imports System.Drawing.Drawing2D
Imports MyToolbox.Interface
Imports System.ComponentModel
Imports MyToolbox.Numeric
Imports MyToolbox.Numeric.ColorScales
Imports MyToolbox.SerialPortClass
Imports MyToolbox.Data_Collections
Imports ZedGraph
Imports MyToolbox.ExtensionMethods

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    'Objects

#Region "Moving/Resizing"
    Public Sub ResizeApplication()
        'SplitContainer1 Handles everything in the application
        SplitContainer1.Width = Me.Width - 10
        ' Fixed margins of 10 and 85 pixels keep the main container inside the form as it grows or
        ' shrinks.
        SplitContainer1.Height = Me.Height - 85

        'Menu objects
        MainMenu.Width = Me.Width - 15
        MainToolStrip.Width = Me.Width - 15

        'Set the table and stat cell sizes proportional to the Table Tab
        If Table.Columns.Count > 0 Then
            ' These are Object values, so the arithmetic is late bound and results are rounded to
            ' integers when assigned to Width and Height. The code expects Table to have at least
            ' 18 columns and 10 rows, and Stats at least 2 columns and 8 rows.
            Dim TableLength As Object = SplitContainer6.Panel2.Size.Width
            ' Four pixels are reserved before the height is split over ten rows, e.g. a 404 pixel
            ' panel gives rows of 40.
            Dim TableHeight As Object = (SplitContainer6.Panel2.Size.Height - 4) / 10
            ' Columns alternate narrow and wide so that nine pairs fill the panel: for a 900 pixel
            ' panel, narrow is 900*0.35/9 = 35 and wide is 900*0.65/9 = 65, and 9*(35+65) = 900.
            Dim CellWidth1 As Object = (TableLength * 0.35) / 9
            Dim CellWidth2 As Object = (TableLength * 0.65) / 9

            Table.Columns(0).Width = CellWidth1
            Table.Columns(1).Width = CellWidth2
            Table.Columns(2).Width = CellWidth1
            Table.Columns(3).Width = CellWidth2
            Table.Columns(4).Width = CellWidth1
            Table.Columns(5).Width = CellWidth2
            Table.Columns(6).Width = CellWidth1
            Table.Columns(7).Width = CellWidth2
            Table.Columns(8).Width = CellWidth1
            Table.Columns(9).Width = CellWidth2
            Table.Columns(10).Width = CellWidth1
            Table.Columns(11).Width = CellWidth2
            Table.Columns(12).Width = CellWidth1
            Table.Columns(13).Width = CellWidth2
            Table.Columns(14).Width = CellWidth1
            Table.Columns(15).Width = CellWidth2
            Table.Columns(16).Width = CellWidth1
            Table.Columns(17).Width = CellWidth2

            Table.Rows(0).Height = TableHeight
            Table.Rows(1).Height = TableHeight
            Table.Rows(2).Height = TableHeight
            Table.Rows(3).Height = TableHeight
            Table.Rows(4).Height = TableHeight
            Table.Rows(5).Height = TableHeight
            Table.Rows(6).Height = TableHeight
            Table.Rows(7).Height = TableHeight
            Table.Rows(8).Height = TableHeight
            Table.Rows(9).Height = TableHeight

            'Stats
            TableLength = SplitContainer6.Panel1.Size.Width / 2
            ' The stats grid is split into two equal columns and eight equal rows of its own
            ' panel.
            TableHeight = SplitContainer6.Panel1.Size.Height / 8
            Stats.Columns(0).Width = TableLength
            Stats.Columns(1).Width = TableLength
            Stats.Rows(0).Height = TableHeight
            Stats.Rows(1).Height = TableHeight
            Stats.Rows(2).Height = TableHeight
            Stats.Rows(3).Height = TableHeight
            Stats.Rows(4).Height = TableHeight
            Stats.Rows(5).Height = TableHeight
            Stats.Rows(6).Height = TableHeight
            Stats.Rows(7).Height = TableHeight
        End If

        'Secondly re-position the buttons
        StatsExpandButton.Location = New Point(Stats.Right - StatsExpandButton.Width - 1, Stats.Top + 1)
        ' Placed after the grid sizing so the expand button on the line above reads the new Stats
        ' bounds; the collapse button stays 10 pixels from the form's right edge at its current
        ' height.
        StatsCollapseButton.Location = New Point(Me.Width - StatsCollapseButton.Width - 10, StatsCollapseButton.Location.Y)

        'Commands
        'Set the width of the objects depending on the size of the panel.
        Dim w As Object = Tab_Control.Width
        ' The left margin is 2% of the tab control width, e.g. 10 pixels at 500. Long controls get
        ' the panel width minus that margin on both sides.
        Dim LabelOffset As Object = w * 0.02
        Dim dl As Object
        Dim dw As Object

        'Set the length of the long objects
        dw = SplitContainer10.Panel1.Width - LabelOffset * 2

        'Set the lengths of the history combo boxes
        dl = w * 0.33
        Dim SubOffset As Object = w * 0.33

        'Set the positions of the objects in the Command Panel
        TLS_SelectCommand_Label.Location = New Point(LabelOffset, TLS_SelectCommand_Label.Location.Y)
        TLS_Parameter1_Label.Location = New Point(LabelOffset, TLS_Parameter1_Label.Location.Y)
        TLS_Parameter2_Label.Location = New Point(LabelOffset, TLS_Parameter2_Label.Location.Y)
        TLS_Parameter3_Label.Location = New Point(LabelOffset, TLS_Parameter3_Label.Location.Y)
        TLS_Parameter4_Label.Location = New Point(LabelOffset, TLS_Parameter4_Label.Location.Y)
        TLS_History_Label.Location = New Point(LabelOffset, TLS_History_Label.Location.Y)
        TLS_Command_ComboBox.Location = New Point(LabelOffset, TLS_Command_ComboBox.Location.Y)
        TLS_Command_ComboBox.Width = dw
        TLS_Parameter1_TextBox.Location = New Point(LabelOffset, TLS_Parameter1_TextBox.Location.Y)
        TLS_Parameter1_TextBox.Width = dw
        TLS_Parameter2_TextBox.Location = New Point(LabelOffset, TLS_Parameter2_TextBox.Location.Y)
        TLS_Parameter2_TextBox.Width = dw
        TLS_Parameter3_TextBox.Location = New Point(LabelOffset, TLS_Parameter3_TextBox.Location.Y)
        TLS_Parameter3_TextBox.Width = dw
        TLS_Parameter4_TextBox.Location = New Point(LabelOffset, TLS_Parameter4_TextBox.Location.Y)
        TLS_Parameter4_TextBox.Width = dw
        TLS_AddToScript_Button.Location = New Point(LabelOffset, TLS_AddToScript_Button.Location.Y)
        TLS_AddToScript_Button.Width = dw
        ' Three sub buttons of 32% and two gaps of 2% add up to the full width: for dw = 300, 3*96
        ' + 2*6 = 300.
        Dim bw As Object = dw * 0.32
        Dim bo As Object = dw * 0.02
        TLS_AddToSub1_Button.Location = New Point(LabelOffset, TLS_AddToSub1_Button.Location.Y)
        TLS_AddToSub1_Button.Width = bw
        ' Each button is placed from the previous button's Right, so they must be set in this
        ' order. All three share Sub1's Y to stay on one row.
        TLS_AddToSub2_Button.Location = New Point(TLS_AddToSub1_Button.Right + bo, TLS_AddToSub1_Button.Location.Y)
        TLS_AddToSub2_Button.Width = bw
        TLS_AddToSub3_Button.Location = New Point(TLS_AddToSub2_Button.Right + bo, TLS_AddToSub1_Button.Location.Y)
        TLS_AddToSub3_Button.Width = bw
        TLS_CommandHistory_ListBox.Location = New Point(LabelOffset, TLS_CommandHistory_ListBox.Location.Y)
        TLS_CommandHistory_ListBox.Width = dw


        ' The OTDR object and each of its views may not exist yet, so each refresh is guarded
        ' separately.
        If OTDR IsNot Nothing Then
            If OTDR.Graph IsNot Nothing Then
                OTDR.Graph.Refresh()
            End If
            If OTDR.Map IsNot Nothing Then
                OTDR.Map.Refresh()
            End If
            If OTDR.SchematicTab IsNot Nothing Then
                OTDR.SchematicTab.Refresh()
            End If
        End If
    End Sub
    'Event Handles
    Public Sub Splitter6Moving(sender As Object, e As SplitterEventArgs) Handles SplitContainer6.SplitterMoved,
        SplitContainer5.SplitterMoved
        ' Moving either splitter changes the panel sizes the grid calculations read, so the whole
        ' layout is recomputed.
        ResizeApplication()
    End Sub
    ''' <summary>
    ''' Handling both events relays out the form during a drag and once more when it ends.
    ''' </summary>
    Public Sub FormResize(sender As Object, e As EventArgs) Handles Me.Resize, Me.ResizeEnd
        ResizeApplication()
    End Sub
#End Region
#Region "Map Events"
    ''' <summary>
    ''' Without loaded traces there is no curve or cursor to work with, so the press is ignored.
    ''' Paths that reach no Return give the function's default value of False.
    ''' </summary>
    Public Function OTDR_Map_MouseDownEvent(ByVal zgControl As ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles OTDR_Map.MouseDownEvent
        If OTDR.Graph.LoadedTraces.Count = 0 Then
            Return False
        End If

        ' The primary trace's curve is looked up in the pane's curve list by its file path.
        Dim Curve As CurveItem = OTDR.Graph.GraphControl.GraphPane.CurveList(OTDR.Graph.PrimaryTrace.FilePath)
        Select Case e.Button
            Case MouseButtons.Left
                Dim DataPoint As New PointF(e.X, e.Y)
                Dim LeftCursorIndex As Single = CSng(Curve(CInt(OTDR.Graph.Cursors(0).Index)).X)
                Dim RightCursorIndex As Single = CSng(Curve(CInt(OTDR.Graph.Cursors(1).Index)).X)
                Dim DataCoord As Single
                Dim yy As Double

                ' Converts the click from pixels to a data X value; the Y value is not used.
                Call OTDR_Map.GraphPane.ReverseTransform(DataPoint, DataCoord, yy)

                ' Only one cursor moves per press: cursor 0 while it is active, otherwise cursor
                ' 1.
                If OTDR.Graph.Cursors(0).Active Then
                    OTDR.Graph.Cursors(0).Index = SnapIndex(DataCoord)
                Else
                    OTDR.Graph.Cursors(1).Index = SnapIndex(DataCoord)
                End If
                OTDR.Graph.Refresh()
                ' The timer keeps the cursor following the mouse while the button is held.
                ScrollTimer_MapCursorDrag.Enabled = True

            Case MouseButtons.Middle
            Case MouseButtons.Right
        End Select
    End Function
    Public Function OTDR_Map_MouseUpEvent(ByVal zgControl As ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles OTDR_Map.MouseUpEvent
        ' Stopping the timer here ends the drag started by the mouse down handler.
        ScrollTimer_MapCursorDrag.Enabled = False
        Return False
    End Function
    Public Sub MouseWheelEvent_Map(sender As Object, e As MouseEventArgs) Handles OTDR_Map.MouseWheel
        MouseWheelZoom(e.Delta)
    End Sub

#End Region
#Region "Timers"
    ''' <summary>
    ''' The timer gets no mouse event, so it reads the screen cursor position and converts it to the
    ''' chart control's client coordinates before mapping it to data X.
    ''' </summary>
    Public Sub ScrollTimer2_Tick(sender As Object, e As EventArgs) Handles ScrollTimer_MapCursorDrag.Tick
        Dim X As Single
        Dim yy As Double
        Dim pane As GraphPane = OTDR.Map.GraphControl.GraphPane
        Dim mousePt As PointF = OTDR.Map.GraphControl.PointToClient(Cursor.Position)

        Call pane.ReverseTransform(mousePt, X, yy)
        If OTDR.Graph.Cursors(0).Active Then
            OTDR.Graph.Cursors(0).Index = SnapIndex(X)
        Else
            OTDR.Graph.Cursors(1).Index = SnapIndex(X)
        End If
        ' Both views are redrawn so the moved cursor shows on the graph and the map.
        OTDR.Graph.Refresh()
        OTDR.Map.Refresh()
    End Sub
#End Region

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Releases the components container only on an explicit dispose, then lets the base form
        ' finish.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
