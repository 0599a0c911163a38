' Lays out and fills the identification page for the primary trace as three drawn tables: general
' data (file, test date and time, job, customer, company, operator), fiber data (cable, fiber,
' both locations) and free-text notes from the trace header. The constructor builds the styles,
' fixed row heights and label column, then AutoSize places the tables side by side and stretches
' the notes table to the tab width. Paint refills the value column from the primary trace, re-runs
' AutoSize and draws the three tables, so each repaint reflects the current trace and tab size.
Imports System.Drawing
Imports System.IO
Public Class Class_OTDR_Identification_Tab

    ''' <summary>
    ''' Indexes 0, 1 and 2 hold the overview, fiber and notes tables; the left, top and gap fields
    ''' below are shared by the constructor and AutoSize.
    ''' </summary>
    Public Tables(3) As My_Table_Class
    Private TableLeft As Integer
    Private TableTop As Integer
    Private Margin As Integer

    Public Sub New()

        '--- define fonts and formats
        Dim CustomFont_Bold As New Font("Segoe UI", 10, FontStyle.Bold, GraphicsUnit.Point)
        Dim CustomFont_Regular As New Font("Segoe UI", 10, FontStyle.Regular, GraphicsUnit.Point)
        Dim CustomFont_Small As New Font("Segoe UI", 7, FontStyle.Regular, GraphicsUnit.Point)

        Dim StringFormat_TopLeft As New StringFormat
        StringFormat_TopLeft.Alignment = StringAlignment.Near
        StringFormat_TopLeft.LineAlignment = StringAlignment.Near

        Dim StringFormat_LeftCenter As New StringFormat
        StringFormat_LeftCenter.Alignment = StringAlignment.Near
        StringFormat_LeftCenter.LineAlignment = StringAlignment.Center

        Dim StringFormat_Centered As New StringFormat
        StringFormat_Centered.Alignment = StringAlignment.Center
        StringFormat_Centered.LineAlignment = StringAlignment.Center

        ' Light grey is used for table headers, darker grey for the label column and white for
        ' values.
        Dim StdBackColor1 As New SolidBrush(Color.FromArgb(255, 220, 220, 220))
        Dim StdBackColor2 As New SolidBrush(Color.FromArgb(255, 200, 200, 200))
        Dim StdBackColor3 As New SolidBrush(Color.White)

        Dim StdStyle_CellHeader As New My_Table_Cell_Style_Class(StdBackColor1, CustomFont_Bold, StringFormat_Centered)
        Dim StdStyle_ColHeader As New My_Table_Cell_Style_Class(StdBackColor2, CustomFont_Regular, StringFormat_LeftCenter)
        Dim StdStyle_Contents As New My_Table_Cell_Style_Class(StdBackColor3, CustomFont_Regular, StringFormat_LeftCenter)
        ' This small top-left style becomes the content style of the notes table, so multi-line
        ' notes start at the top of its tall value cell.
        Dim StdStyle_CellHeader_ContentsLeft As New My_Table_Cell_Style_Class(StdBackColor3, CustomFont_Small, StringFormat_TopLeft)

        '--- General Identification: Filename, date,...
        Dim RowHeight As Integer = 19

        ' left and top position of table
        TableLeft = 15
        TableTop = 15
        Margin = 15

        ' Column Widths and Row Heights (in pixels)
        Dim ColumnWidths() As Integer = {55, 130}
        ' Eight heights cover the header row plus seven label rows; the setup below is given 2
        ' columns and 7 rows.
        Dim RowHeights() As Integer =
            {RowHeight, RowHeight, RowHeight, RowHeight, RowHeight, RowHeight, RowHeight, RowHeight}

        Dim TableSettings As New My_Table_Setup_Class(StdStyle_CellHeader, StdStyle_ColHeader, StdStyle_Contents,
                                                    TableLeft, TableTop, 2, 7, ColumnWidths, RowHeights)
        Tables(0) = New My_Table_Class(TableSettings)

        ' setup texts and width
        Dim HeaderTexts() As String = {
            My.Resources.Resources.str_Filename,
            My.Resources.Resources.str_Test_Date,
            My.Resources.Resources.str_Test_Time,
            My.Resources.Resources.str_Job_ID,
            My.Resources.Resources.str_Customer,
            My.Resources.Resources.str_Company,
            My.Resources.Resources.str_Operator
        }

        ' and display in table
        Tables(0).SetHeaderText(My.Resources.Resources.str_General_Identification)
        Tables(0).SetColumnTexts(0, HeaderTexts)

        '--- Fiber Identification: Cable, Fiber, locations,...

        ' Column Widths and Row Heights (in pixels)
        ColumnWidths = {55, 220}
        RowHeights =
            {RowHeight, RowHeight, RowHeight, RowHeight, RowHeight, RowHeight, RowHeight}

        ' Placed right of the overview table; this left position and the notes table's position
        ' below it are provisional, because AutoSize at the end of the constructor moves all three
        ' tables.
        TableSettings = New My_Table_Setup_Class(StdStyle_CellHeader, StdStyle_ColHeader, StdStyle_Contents,
                                                 Tables(0).settings.Right + RowHeight, TableTop, 2, 6, ColumnWidths, RowHeights)
        Tables(1) = New My_Table_Class(TableSettings)

        ' setup texts and width
        HeaderTexts = {
            My.Resources.Resources.str_Cable_ID,
            My.Resources.Resources.str_Cable_Type,
            My.Resources.Resources.str_Fiber_ID,
            My.Resources.Resources.str_Fiber_Type,
            My.Resources.Resources.str_Location_A,
            My.Resources.Resources.str_Location_B
        }

        ' and display in table
        Tables(1).SetHeaderText(My.Resources.Resources.str_Fiber_Identification)
        Tables(1).SetColumnTexts(0, HeaderTexts)

        '--- additional information: notes
        StdStyle_ColHeader = New My_Table_Cell_Style_Class(StdBackColor2, CustomFont_Regular, New StringFormat)
        StdStyle_Contents = New My_Table_Cell_Style_Class(StdBackColor3, CustomFont_Regular, New StringFormat)

        ' Column Widths and Row Heights (in pixels)
        ColumnWidths = {55, 415}
        ' Header row plus one 45-pixel value row; AutoSize later resizes that row to fill the
        ' overview table's height.
        RowHeights = {RowHeight, 45}

        TableSettings = New My_Table_Setup_Class(
            StdStyle_CellHeader,
            StdStyle_ColHeader,
            StdStyle_CellHeader_ContentsLeft,
            TableLeft,
            Tables(0).settings.Bottom + RowHeight,
            2, 1,
            ColumnWidths, RowHeights
            )

        Tables(2) = New My_Table_Class(TableSettings)

        ' setup texts and width
        HeaderTexts = {
            My.Resources.Resources.str_Comments
        }

        ' and display in table
        Tables(2).SetHeaderText(My.Resources.Resources.str_Additional_Information)
        Tables(2).SetColumnTexts(0, HeaderTexts)

        '--- done
        Me.AutoSize()

    End Sub
    Public Sub Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

        ' Refilling from the primary trace on every paint keeps the values in step with the trace
        ' without a separate notification.
        UpdateFromTrace(frmMain.OTDR.Graph.PrimaryTrace)
        Me.AutoSize()

        Tables(0).Draw(e)
        Tables(1).Draw(e)
        Tables(2).Draw(e)

    End Sub
    Public Sub UpdateCell(ByRef cell As My_Table_Cell_Class, ByVal t As String)
        cell.text = t
        ' Only the cell's print rectangle is invalidated, so the tab redraws that region rather
        ' than the whole page.
        frmMain.Tab_Identification.Invalidate(cell.rect_Print)
        Me.AutoSize()
    End Sub
    Public Sub AutoSize()

        '--- complete table scales to fit page width
        Dim TotalWidth = frmMain.Tab_Identification.Size.Width

        ' overview
        Tables(0).AutoSize(TableLeft, TableTop)
        ' The fiber table sits Margin pixels right of the overview table, both aligned at
        ' TableTop.
        Tables(1).AutoSize(Tables(0).settings.Right + Margin, TableTop)

        '--- additional info fits correspondingly
        Tables(2).settings.Left = Tables(1).settings.Right + Margin
        Tables(2).settings.Top = TableTop
        Tables(2).settings.ColumnWidths(0) = 75
        ' Example: a tab 900 wide and a fiber table ending at 500 give Left 515, a 75-pixel label
        ' and a value column of 900 - (515 + 75) - 15 = 295, leaving a 15-pixel right margin.
        Tables(2).settings.ColumnWidths(1) = TotalWidth - (Tables(2).settings.Left + Tables(2).settings.ColumnWidths(0)) - Margin
        ' On a narrow tab the formula goes below 30 or negative; 30 pixels is the floor, and the
        ' table then runs past the tab's edge.
        If Tables(2).settings.ColumnWidths(1) < 30 Then Tables(2).settings.ColumnWidths(1) = 30
        ' The value row takes whatever the overview table's height leaves after the header row, so
        ' the notes and overview tables end level.
        Tables(2).settings.RowHeights(1) = Tables(0).Height - Tables(2).settings.RowHeights(0)

        Tables(2).Resize(Tables(1).settings.Right + Margin, TableTop)

    End Sub
    Public Sub Refresh()
        Me.UpdateFromTrace(frmMain.OTDR.Graph.PrimaryTrace)
    End Sub
    Public Sub UpdateFromTrace(ByRef t As OTDR_Trace_Class)
        ' Array lengths match each table's label rows (7, 6, 1), so with no trace every value cell
        ' is cleared to an empty string.
        Dim Column1Content() As String = {"", "", "", "", "", "", ""}
        Dim Column2Content() As String = {"", "", "", "", "", ""}
        Dim Column3Content() As String = {""}
        If t Is Nothing Then
            Tables(0).SetColumnTexts(1, Column1Content)
            Tables(1).SetColumnTexts(1, Column2Content)
            Tables(2).SetColumnTexts(1, Column3Content)
        Else
            Column1Content(0) = Path.GetFileName(t.FilePath)
            ' The date is the first space-separated token of TestDate.
            Column1Content(1) = t.Header.TestDate.Split(" ")(0)
            Try
                ' The time is tokens two and three joined by a space; a TestDate with fewer than
                ' three tokens fails the index, and the catch leaves the time blank.
                Column1Content(2) = t.Header.TestDate.Split(" ")(1) + " " + t.Header.TestDate.Split(" ")(2)
            Catch ex As Exception
                Column1Content(2) = ""
            End Try
            Column1Content(3) = t.Header.JobID
            Column1Content(4) = t.Header.Customer
            Column1Content(5) = t.Header.Company
            Column1Content(6) = t.Header.OperatorName
            '
            Column2Content(0) = t.Header.CableID
            Column2Content(1) = t.Header.CableType
            Column2Content(2) = t.Header.FiberID
            Column2Content(3) = t.Header.FiberType
            Column2Content(4) = t.Header.LocationFrom
            Column2Content(5) = t.Header.LocationTo
            '
            Column3Content(0) = t.Header.Notes
            '
            Tables(0).SetColumnTexts(1, Column1Content)
            Tables(1).SetColumnTexts(1, Column2Content)
            Tables(2).SetColumnTexts(1, Column3Content)
        End If

    End Sub
End Class
