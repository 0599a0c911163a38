''' <summary>
''' Builds two side-by-side tables on the measurements tab, one for distances and one for losses,
''' and fills their value cells from the two graph cursors on a trace. The constructor shares one
''' set of styles between both tables, lays them out, writes the label column and keeps references
''' to the value cells in Cells, so later updates reach them directly. UpdateFromTrace derives
''' two-point distance, loss and attenuation from the cursor positions and sends each string through
''' UpdateCell, which repaints only that cell. Paint draws both tables, and AutoSize places the
''' second table to the right of the first.
''' </summary>
Public Class Class_OTDR_Measurement_Tab
    Public Tables(2) As My_Table_Class
    Private TableLeft As Integer
    Private TableTop As Integer
    Private Margin As Integer
    Public Structure CellQuickLinks
        Public TwoPointLoss As My_Table_Cell_Class
        Public TwoPointDistance As My_Table_Cell_Class
        Public TwoPointAttenuation As My_Table_Cell_Class
        Public CursorADistance As My_Table_Cell_Class
        Public CursorBDistance As My_Table_Cell_Class
        Public CursorALoss As My_Table_Cell_Class
        Public CursorBLoss As My_Table_Cell_Class
    End Structure

    Public Cells As CellQuickLinks
    Public Sub New()
        Dim Font1 As New Font("Segoe UI", 10, FontStyle.Bold, GraphicsUnit.Point)
        Dim Font2 As New Font("Segoe UI", 10, FontStyle.Regular, GraphicsUnit.Point)
        Dim sf_left As New StringFormat
        sf_left.Alignment = StringAlignment.Near
        sf_left.LineAlignment = StringAlignment.Center
        Dim sf_center As New StringFormat
        sf_center.Alignment = StringAlignment.Center
        sf_center.LineAlignment = StringAlignment.Center
        Dim border_colour As Color = Color.FromArgb(255, 220, 220, 220)
        Dim border_colour_alt As Color = Color.FromArgb(255, 200, 200, 200)
        Dim border_colour_white As Color = Color.White
        Dim BorderBrush As New SolidBrush(border_colour)
        Dim BorderBrushAlt As New SolidBrush(border_colour_alt)
        Dim BorderBrushWhite As New SolidBrush(border_colour_white)

        Dim lable_style As New My_Table_Cell_Style_Class(BorderBrush, Font1, sf_center)
        Dim text_style As New My_Table_Cell_Style_Class(BorderBrushAlt, Font2, sf_left)
        Dim value_style As New My_Table_Cell_Style_Class(BorderBrushWhite, Font2, sf_left)
        Dim tbl_settings As My_Table_Setup_Class
        ' Every row of both tables uses this height, and it also sets the initial gap between the
        ' two tables.
        Dim h As Integer = 19 'fixed height
        TableLeft = 15
        TableTop = 15
        Margin = 15
        'DISTANCE  TABLE
        Dim w() As Integer = {100, 150}
        ' There is one more row here than labels written into column 0 below: the distance table
        ' gets 4 rows for 3 labels, and the loss table gets 5 rows for 4 labels.
        Dim rh() As Integer = {h, h, h, h}
        tbl_settings = New My_Table_Setup_Class(lable_style, text_style, value_style, TableLeft, TableTop, 2, Tables.Length, w, rh)
        Tables(0) = New My_Table_Class(tbl_settings)
        Dim DistanceCellText() As String = {My.Resources.str_A_Distance, My.Resources.str_B_Distance, My.Resources.str_2_Point_Distance}
        Tables(0).SetHeaderText(My.Resources.str_Distance_Measurements)
        Tables(0).SetColumnTexts(0, DistanceCellText)

        'LOSS  TABLE
        w = {100, 150}
        rh = {h, h, h, h, h}
        ' The loss table starts h pixels right of the distance table, while AutoSize later uses
        ' Margin instead. If Tables(0).settings.Right were 265, the loss table would start at 284
        ' here and at 280 after AutoSize.
        tbl_settings = New My_Table_Setup_Class(lable_style, text_style, value_style, Tables(0).settings.Right + h, TableTop, 2, Tables.Length + 1, w, rh)
        Tables(1) = New My_Table_Class(tbl_settings)
        Dim LossCellText() As String = {My.Resources.str_A_Loss, My.Resources.str_B_Loss, My.Resources.str_2_Point_Loss, My.Resources.str_2_point_Att}
        Tables(1).SetHeaderText(My.Resources.str_Loss_Measurements)
        Tables(1).SetColumnTexts(0, LossCellText)

        ' Column 1 holds the values, and its row index follows the label order set above. For
        ' example, loss label index 2 is the two-point loss and index 3 is the attenuation.
        Cells.TwoPointLoss = Tables(1).cells(1)(2)
        Cells.TwoPointDistance = Tables(0).cells(1)(2)
        Cells.TwoPointAttenuation = Tables(1).cells(1)(3)
        Cells.CursorADistance = Tables(0).cells(1)(0)
        Cells.CursorBDistance = Tables(0).cells(1)(1)
        Cells.CursorALoss = Tables(1).cells(1)(0)
        Cells.CursorBLoss = Tables(1).cells(1)(1)

    End Sub
    Public Sub Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)
        Tables(0).Draw(e)
        Tables(1).Draw(e)
    End Sub
    ''' <summary>
    ''' Table 0 must be sized first, because table 1's left edge is read from table 0's new Right.
    ''' </summary>
    Public Sub AutoSize()
        Tables(0).AutoSize(TableLeft, TableTop)
        Tables(1).AutoSize(Tables(0).settings.Right + Margin, TableTop)
    End Sub
    Public Sub UpdateFromTrace(ByRef t As OTDR_Trace_Class)
        ' With no trace, all seven value cells are blanked.
        If t Is Nothing Then
            UpdateCell(Cells.CursorADistance, "")
            UpdateCell(Cells.CursorBDistance, "")
            UpdateCell(Cells.CursorALoss, "")
            UpdateCell(Cells.CursorBLoss, "")
            UpdateCell(Cells.TwoPointLoss, "")
            UpdateCell(Cells.TwoPointDistance, "")
            UpdateCell(Cells.TwoPointAttenuation, "")
            Exit Sub
        End If
        'Calculate and update distance and loss difference
        Dim curve As ZedGraph.CurveItem = t.ZedGraph.CurveItem
        Dim cursorA As Class_OTDR_Cursor = frmMain.OTDR.Graph.Cursors(0)
        Dim cursorB As Class_OTDR_Cursor = frmMain.OTDR.Graph.Cursors(1)
        ' Distance is B minus A, and loss is A minus B, using the curve points at each cursor
        ' index. With A at (100, -10) and B at (600, -12.5), distance is 500, loss is 2.5 dB and
        ' attenuation is 0.005 dB per unit. If B lies left of A, the distance is negative.
        Dim dist_meter As Double = curve(CInt(cursorB.Index)).X - curve(CInt(cursorA.Index)).X
        ' The value has four decimals, a leading zero, a minus sign rather than parentheses, and
        ' default grouping, followed by the current unit suffix.
        Dim PrintableDistance As String = FormatNumber(dist_meter, 4, TriState.True, TriState.False, TriState.UseDefault) & " " & UoM.Get_Printable_Suffix(UoM.GetCurrent)
        Dim loss_db As Double = curve(CInt(cursorA.Index)).Y - curve(CInt(cursorB.Index)).Y
        Dim PrintableLoss = FormatNumber(loss_db, 3, TriState.True, TriState.False, TriState.UseDefault) & " dB"
        ' When both cursors sit at the same X, dist_meter is 0 and Double division gives infinity
        ' or NaN instead of throwing.
        Dim atten_db_per_m As Double = loss_db / dist_meter
        Dim Printableatten = FormatNumber(atten_db_per_m, 3, TriState.True, TriState.False, TriState.UseDefault) & " dB/" & UoM.Get_Printable_Suffix(UoM.GetCurrent)

        ' Any exception here is swallowed, so cells written before the failure keep their new
        ' text.
        Try
            UpdateCell(Cells.CursorADistance, cursorA.DistanceString)
            UpdateCell(Cells.CursorBDistance, cursorB.DistanceString)
            UpdateCell(Cells.CursorALoss, cursorA.LossString)
            UpdateCell(Cells.CursorBLoss, cursorB.LossString)
            UpdateCell(Cells.TwoPointLoss, PrintableLoss)
            UpdateCell(Cells.TwoPointDistance, PrintableDistance)
            UpdateCell(Cells.TwoPointAttenuation, Printableatten)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Only the cell's print rectangle on the tab is invalidated, so just that area is repainted.
    ''' </summary>
    Public Sub UpdateCell(ByRef cell As My_Table_Cell_Class, ByVal t As String)
        cell.text = t
        frmMain.Tab_Measurements.Invalidate(cell.rect_Print)
    End Sub
End Class
