''' <summary>
''' Lays out and paints a grid of text cells with GDI+: a full-width header strip on top, a
''' row-header column at index 0, and data columns to its right. Cells are stored as
''' cells(column)(row); RowHeights(0) is the header strip height and RowHeights(r + 1) is data row
''' r, so RowHeights needs NumRows + 1 entries and ColumnWidths needs NumColumns. InitCells builds
''' or rebuilds the cell objects from the shared settings, while Resize, AutoSize and MatchWidth
''' change widths or position and move the existing cells. Each layout pass writes Right and Bottom
''' back into settings and copies the outer bounds into rect, and Draw uses Right and Bottom for its
''' edge lines.
''' </summary>
Public Class My_Table_Class

    Public tableHeader As My_Table_Cell_Class
    ''' <summary>
    ''' Jagged array indexed by column first, then row; column 0 holds the row headers.
    ''' </summary>
    Public cells()() As My_Table_Cell_Class
    Public settings As My_Table_Setup_Class
    ''' <summary>
    ''' Outer bounds of the header plus all rows, refreshed by InitCells and Resize.
    ''' </summary>
    Public rect As Drawing.Rectangle

    Sub New()
        settings = New My_Table_Setup_Class()
        InitCells()
    End Sub

    Sub New(ByVal settings As My_Table_Setup_Class)
        Me.settings = settings
        InitCells()
    End Sub

    ReadOnly Property Height
        Get
            Return settings.Bottom - settings.Top
        End Get
    End Property

    ''' <summary>
    ''' Builds the cell grid from settings, stacking it downward from Top and rightward from Left.
    ''' Example: Top 0 and RowHeights {15, 20, 20} put the header at y 0, row 0 at y 15 and row 1 at
    ''' y 35, giving a Bottom of 55.
    ''' </summary>
    Sub InitCells()
        ' ReDim Preserve keeps cells that already exist, so calling this again after settings
        ' change keeps their text while their rectangles and styles are rebuilt.
        ReDim Preserve cells(settings.NumColumns - 1)

        For c As Integer = 0 To settings.NumColumns - 1
            ReDim Preserve cells(c)(settings.NumRows - 1)
        Next

        InitTableHeader()

        Dim top As Integer
        Dim left As Integer

        ' Data rows start below the header strip.
        top = settings.Top + settings.RowHeights(0)
        For r = 0 To settings.NumRows - 1
            InitRowHeader(cells(0)(r), top, settings.RowHeights(r + 1))
            top = top + settings.RowHeights(r + 1)
        Next

        ' Data columns start right of the row-header column; with NumColumns of 1 this loop is
        ' skipped and top still holds the value left by the row-header loop.
        left = settings.Left + settings.ColumnWidths(0)
        For c = 1 To settings.NumColumns - 1
            top = settings.Top + settings.RowHeights(0)
            For r = 0 To settings.NumRows - 1
                InitCell(cells(c)(r), left, top, settings.ColumnWidths(c), settings.RowHeights(r + 1))
                top = top + settings.RowHeights(r + 1)
            Next
            left = left + settings.ColumnWidths(c)
        Next

        ' After the loops, top and left sit just past the last row and column, which gives the
        ' table's bottom and right edges.
        settings.Bottom = top
        settings.Right = left

        rect.X = settings.Left
        rect.Y = settings.Top
        rect.Width = settings.Right - settings.Left
        rect.Height = settings.Bottom - settings.Top
    End Sub
    ''' <summary>
    ''' The header spans the sum of all column widths, the row-header column included, and takes
    ''' RowHeights(0) as its height.
    ''' </summary>
    Sub InitTableHeader()
        Dim width = 0

        For i As Integer = 0 To settings.NumColumns - 1
            width = width + settings.ColumnWidths(i)
        Next

        ' A new header starts with empty text; a rebuilt one keeps the old header text.
        If tableHeader Is Nothing Then
            tableHeader = New My_Table_Cell_Class(
                "",
                New Drawing.Rectangle(
                    settings.Left,
                    settings.Top,
                    width,
                    settings.RowHeights(0)),
                settings.TableHeaderStyle)
        Else
            tableHeader = New My_Table_Cell_Class(
                tableHeader.text,
                New Drawing.Rectangle(
                    settings.Left,
                    settings.Top,
                    width,
                    settings.RowHeights(0)),
                settings.TableHeaderStyle)
        End If
    End Sub
    ''' <summary>
    ''' ByRef lets the caller's array slot receive the new object; existing text is carried over,
    ''' while geometry and RowHeaderStyle are applied fresh.
    ''' </summary>
    Sub InitRowHeader(ByRef cell As My_Table_Cell_Class, ByVal top As Integer, ByVal height As Integer)
        If cell Is Nothing Then
            cell = New My_Table_Cell_Class(
                "",
                New Drawing.Rectangle(
                    settings.Left,
                    top,
                    settings.ColumnWidths(0),
                    height),
                settings.RowHeaderStyle)
        Else
            cell = New My_Table_Cell_Class(
                cell.text,
                New Drawing.Rectangle(
                    settings.Left,
                    top,
                    settings.ColumnWidths(0),
                    height),
                settings.RowHeaderStyle)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as InitRowHeader, but for a data cell placed at the given position and using
    ''' CellStyle.
    ''' </summary>
    Sub InitCell(ByRef cell As My_Table_Cell_Class, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer)
        If cell Is Nothing Then
            cell = New My_Table_Cell_Class(
                "",
                New Drawing.Rectangle(
                    left,
                    top,
                    width,
                    height),
                settings.CellStyle)
        Else
            cell = New My_Table_Cell_Class(
                cell.text,
                New Drawing.Rectangle(
                    left,
                    top,
                    width,
                    height),
                settings.CellStyle)
        End If
    End Sub

    ''' <summary>
    ''' texts needs at least NumRows entries; passing column 0 sets the row-header labels.
    ''' </summary>
    Sub SetColumnTexts(ByVal column As Integer, texts() As String)
        For i = 0 To settings.NumRows - 1
            cells(column)(i).text = texts(i)
        Next
    End Sub
    ''' <summary>
    ''' Row comes first in the arguments, but the array is indexed column first.
    ''' </summary>
    Sub SetCellText(ByVal row As Integer, ByVal column As Integer, ByVal text As String)
        cells(column)(row).text = text
    End Sub
    Sub SetHeaderText(ByVal text As String)
        tableHeader.text = text
    End Sub
    ''' <summary>
    ''' Paints the header and every cell, then draws two black lines one pixel outside the right and
    ''' bottom edges.
    ''' </summary>
    Sub Draw(ByRef e As PaintEventArgs)
        tableHeader.Draw(e)

        For c = 0 To settings.NumColumns - 1
            For r = 0 To settings.NumRows - 1
                cells(c)(r).Draw(e)
            Next
        Next

        e.Graphics.DrawLine(Pens.Black, settings.Right + 1, settings.Top + 1, settings.Right + 1, settings.Bottom)
        e.Graphics.DrawLine(Pens.Black, settings.Left + 1, settings.Bottom + 1, settings.Right + 1, settings.Bottom + 1)
    End Sub
    ''' <summary>
    ''' Gives both tables the larger width of each column so their columns line up, then lays both
    ''' out again at their current positions. Example: widths {50, 80} and {60, 70} both become {60,
    ''' 80}. Tables with different column counts get an error box and are left unchanged.
    ''' </summary>
    Public Sub MatchWidth(ByRef t2 As My_Table_Class)
        Dim t1 = Me

        If t1.settings.NumColumns <> t2.settings.NumColumns Then
            MessageBox.Show("Error: My_Table_Class::MatchWidth - table 1 must have the same number of columns as table 2", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim w1, w2 As Integer


        For i = 0 To settings.NumColumns - 1
            w1 = t1.settings.ColumnWidths(i)
            w2 = t2.settings.ColumnWidths(i)


            If w1 >= w2 Then
                t2.settings.ColumnWidths(i) = w1
            Else
                t1.settings.ColumnWidths(i) = w2
            End If

        Next

        t1.Resize(t1.settings.Left, t1.settings.Top)
        t2.Resize(t2.settings.Left, t2.settings.Top)
    End Sub

    ''' <summary>
    ''' Sizes each column to its widest text, measured with the main form's graphics, then lays the
    ''' table out at left, top.
    ''' </summary>
    Public Sub AutoSize(ByVal left As Integer, ByVal top As Integer)
        'determine the dimensions of the table header
        Dim th_width = 0
        Dim t_width = 0
        Dim g As Drawing.Graphics
        g = frmMain.CreateGraphics()

        Dim th_font As Drawing.Font
        th_font = tableHeader.style.font

        Dim S As String
        S = tableHeader.text
        Dim S_SIZE As Drawing.SizeF
        S_SIZE = g.MeasureString(S, th_font)

        Dim BLANK_SIZE As Drawing.SizeF
        ' The width of one "O" is added to each measured text as padding.
        BLANK_SIZE = g.MeasureString("O", th_font)

        th_width = S_SIZE.Width + BLANK_SIZE.Width


        'determine the size of the table data columns
        Dim c_font As Drawing.Font
        Dim t_width_current, t_width_max
        For c = 0 To settings.NumColumns - 1
            t_width_max = 0
            For r = 0 To settings.NumRows - 1
                S = cells(c)(r).text
                c_font = cells(c)(r).style.font
                S_SIZE = g.MeasureString(S, c_font)
                BLANK_SIZE = g.MeasureString("O", c_font)

                t_width_current = S_SIZE.Width + BLANK_SIZE.Width

                If t_width_current > t_width_max Then t_width_max = t_width_current
            Next
            ' No column ends up narrower than 30.
            If t_width_max < 30 Then t_width_max = 30
            settings.ColumnWidths(c) = t_width_max
        Next

        For i = 0 To settings.NumColumns - 1
            t_width = t_width + settings.ColumnWidths(i)
        Next

        ' When the columns together are narrower than the header text, the shortfall is split
        ' evenly among them. Example: if the header needs 200 and two columns total 150, each
        ' column grows by 25.
        If t_width < th_width Then
            Dim offset = (th_width - t_width) / settings.NumColumns

            For i = 0 To settings.NumColumns - 1
                settings.ColumnWidths(i) += offset
            Next
        End If

        g.Dispose()

        Resize(left, top)
    End Sub
    ''' <summary>
    ''' Moves the table to left, top and applies the current ColumnWidths and RowHeights to the
    ''' existing cells, keeping their text and style. It does not change the array sizes, so a
    ''' change to NumRows or NumColumns needs InitCells instead.
    ''' </summary>
    Sub Resize(ByVal left As Integer, ByVal top As Integer)
        settings.Left = left
        settings.Top = top

        Dim th_width = 0
        For i As Integer = 0 To settings.NumColumns - 1
            th_width = th_width + settings.ColumnWidths(i)
        Next

        tableHeader.Resize(New Drawing.Rectangle(
                    settings.Left,
                    settings.Top,
                    th_width,
                    settings.RowHeights(0)))

        Dim th_top, cell_left As Integer

        th_top = settings.Top + settings.RowHeights(0)
        For r = 0 To settings.NumRows - 1
            cells(0)(r).Resize(New Drawing.Rectangle(
                                    settings.Left,
                                    th_top,
                                    settings.ColumnWidths(0),
                                    settings.RowHeights(r + 1)))
            th_top += settings.RowHeights(r + 1)
        Next

        cell_left = settings.Left + settings.ColumnWidths(0)
        For c = 1 To settings.NumColumns - 1
            th_top = settings.Top + settings.RowHeights(0)

            For r = 0 To settings.NumRows - 1
                cells(c)(r).Resize(New Drawing.Rectangle(
                                    cell_left,
                                    th_top,
                                   settings.ColumnWidths(c),
                                   settings.RowHeights(r + 1)))
                th_top += settings.RowHeights(r + 1)
            Next

            cell_left += settings.ColumnWidths(c)
        Next

        settings.Bottom = th_top
        settings.Right = cell_left

        rect.X = settings.Left
        rect.Y = settings.Top
        rect.Width = settings.Right - settings.Left
        rect.Height = settings.Bottom - settings.Top
    End Sub
End Class

''' <summary>
''' One drawn box: rect is the outline and rect_Print is the text area inside it.
''' </summary>
Public Class My_Table_Cell_Class
    Public rect As Drawing.Rectangle
    Public rect_Print As Drawing.Rectangle

    Public text As String
    Public style As My_Table_Cell_Style_Class
    Sub New(
            ByVal t As String,
            ByVal r As Drawing.Rectangle,
            ByVal s As My_Table_Cell_Style_Class)
        text = t
        rect = r
        style = s
        ' The text area is inset one pixel on every side and shifted right by leftMargin. Example:
        ' rect (10, 20, 100, 15) with leftMargin 4 gives (15, 21, 98, 13).
        rect_Print = New Drawing.Rectangle(r.Left + 1 + style.leftMargin, r.Top + 1, r.Width - 2, r.Height - 2)
    End Sub

    Sub Draw(ByRef e As PaintEventArgs)
        e.Graphics.DrawRectangle(Pens.Black, rect)
        ' The fill starts one pixel in from the outline's left and top edges so the black border
        ' stays visible.
        e.Graphics.FillRectangle(style.brush, rect.X + 1, rect.Y + 1, rect.Width - 1, rect.Height - 1)
        e.Graphics.DrawString(text, style.font, style.foreColor, rect_Print, style.format)

    End Sub
    ''' <summary>
    ''' Keeps rect_Print in step with the new rect, using the same inset as the constructor.
    ''' </summary>
    Sub Resize(ByRef newSize As Drawing.Rectangle)
        rect = newSize
        rect_Print = New Drawing.Rectangle(rect.Left + 1 + style.leftMargin, rect.Top + 1, rect.Width - 2, rect.Height - 2)
    End Sub
End Class

''' <summary>
''' Layout inputs and results for one table; Right and Bottom are written by the table's layout
''' passes.
''' </summary>
Public Class My_Table_Setup_Class
    Public TableHeaderStyle As My_Table_Cell_Style_Class
    Public RowHeaderStyle As My_Table_Cell_Style_Class
    Public CellStyle As My_Table_Cell_Style_Class

    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
    Public NumColumns As Integer
    Public NumRows As Integer
    Public ColumnWidths() As Integer
    Public RowHeights() As Integer

    Sub New()
        ' One style object is shared by all three roles, so changing a field of one style changes
        ' the others.
        Dim s As New My_Table_Cell_Style_Class()

        TableHeaderStyle = s
        RowHeaderStyle = s
        CellStyle = s

        Left = 0
        Top = 0
        ReDim RowHeights(1)
        RowHeights(0) = 15
        RowHeights(1) = 15
        NumColumns = 1
        NumRows = 1
        ReDim ColumnWidths(0)
        ColumnWidths(0) = 100
    End Sub
    Sub New(ByVal TableHeaderStyle As My_Table_Cell_Style_Class,
            ByVal RowHeaderStyle As My_Table_Cell_Style_Class,
            ByVal CellStyle As My_Table_Cell_Style_Class,
            ByVal Left As Integer,
            ByVal Top As Integer,
            ByVal NumColumns As Integer,
            ByVal NumRows As Integer,
            ByVal ColumnWidths() As Integer,
            ByVal RowHeights() As Integer)
        Me.TableHeaderStyle = TableHeaderStyle
        Me.RowHeaderStyle = RowHeaderStyle
        Me.CellStyle = CellStyle
        Me.Left = Left
        Me.Top = Top
        ' The arrays are stored as given, not copied, so AutoSize and MatchWidth write into the
        ' caller's arrays.
        Me.RowHeights = RowHeights
        Me.NumColumns = NumColumns
        Me.NumRows = NumRows
        Me.ColumnWidths = ColumnWidths
    End Sub
    Sub New(ByVal TableHeaderStyle As My_Table_Cell_Style_Class,
            ByVal RowHeaderStyle As My_Table_Cell_Style_Class,
            ByVal CellStyle As My_Table_Cell_Style_Class,
            ByVal Left As Integer,
            ByVal Top As Integer,
            ByVal NumColumns As Integer,
            ByVal NumRows As Integer,
            ByVal RowHeights() As Integer)
        ' This overload does not set ColumnWidths, so it must be assigned before a table is built
        ' from these settings.
        Me.TableHeaderStyle = TableHeaderStyle
        Me.RowHeaderStyle = RowHeaderStyle
        Me.CellStyle = CellStyle
        Me.Left = Left
        Me.Top = Top
        Me.RowHeights = RowHeights
        Me.NumColumns = NumColumns
        Me.NumRows = NumRows
    End Sub

    ''' <summary>
    ''' Only meaningful once a layout pass has set Right.
    ''' </summary>
    ReadOnly Property Width
        Get
            Return Right - Left
        End Get
    End Property

End Class

''' <summary>
''' The defaults are a white fill, black 8-point Segoe UI text, a default StringFormat and no left
''' margin.
''' </summary>
Public Class My_Table_Cell_Style_Class
    Public brush As Drawing.SolidBrush
    Public font As Drawing.Font
    Public foreColor As Drawing.Brush
    Public format As Drawing.StringFormat
    Public leftMargin As Integer

    Sub New()
        brush = New Drawing.SolidBrush(Drawing.Color.White)
        font = New Drawing.Font("Segoe UI", 8, Drawing.FontStyle.Regular)
        format = New Drawing.StringFormat()
        foreColor = Drawing.Brushes.Black
        leftMargin = 0
    End Sub

    Sub New(ByVal b As Drawing.SolidBrush, ByVal f As Drawing.Font, ByVal t As Drawing.StringFormat)
        brush = b
        font = f
        format = t
        leftMargin = 0
        foreColor = Drawing.Brushes.Black
    End Sub
End Class
