' Prints a one-page certification report from OSAFileData and the StatsExpanded grid, builds the
' menu bar and toolbar for the TLS tab, and checks the parameters of TLS script commands. Printing
' starts at OSA_Print or OSA_PrintPreview. The PrintPage event goes to
' OSA_PrintDocument_PrintPageAsBitmap, which passes the drawing to OSA_PrintDocument_PrintPage;
' that method draws the logo, then the header box from OSA_PrintDocument_PrintPage_Header, then
' the title and the table. For the script editor, choosing a command sets the parameter labels and
' text boxes, and then TLS_CheckInput runs. TLS_CheckInput runs again on every text change and
' turns the four add buttons on or off together.
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports ZedGraph
Imports Ionic.Zip
Imports System.Security.Cryptography
Imports System.Net.Mail

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "OSA Print"

    ''' <summary>
    ''' Prints the header info of a certification print-out.
    ''' </summary>
    ''' <param name="x">x coordinate of upper left corner of header</param>
    ''' <param name="y">y coordinate of upper left corner of header</param>
    ''' <param name="e">PrintPageEventArgs tied to calling OSA_PrintDocument</param>
    ''' <remarks></remarks>
    Public Sub OSA_PrintDocument_PrintPage_Header(ByVal x As Integer, ByVal y As Integer, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' The header is a 500 by 60 box split into three columns at offsets 166 and 332. The first
        ' two columns have four rows of 15 units each, and the third column holds the notes at
        ' full height. With x = 320 the columns start at 320, 486 and 652.
        Dim oFont As New Font("Ariel", 8, FontStyle.Regular, GraphicsUnit.Point)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(x + 0, y + 0, 500, 60))
        e.Graphics.DrawLine(Pens.Black, x + 166, y + 0, x + 166, y + 60)
        e.Graphics.DrawLine(Pens.Black, x + 332, y + 0, x + 332, y + 60)
        e.Graphics.DrawLine(Pens.Black, x + 0, y + 15, x + 332, y + 15)
        e.Graphics.DrawLine(Pens.Black, x + 0, y + 30, x + 332, y + 30)
        e.Graphics.DrawLine(Pens.Black, x + 0, y + 45, x + 332, y + 45)
        e.Graphics.DrawLine(Pens.Black, x + 0, y + 60, x + 332, y + 60)
        ' The left column shows job, company, model and fiber ID, one in each 15-unit row. A
        ' 2-unit inset keeps the text off the border.
        e.Graphics.DrawString("Job: " & OSAFileData.HeaderData.Description, oFont, Brushes.Black, New RectangleF(x + 2, y + 0, 166, 15))
        e.Graphics.DrawString("Company: " & OSAFileData.HeaderData.Company, oFont, Brushes.Black, New RectangleF(x + 2, y + 15, 166, 15))
        e.Graphics.DrawString("Model: " & OSAFileData.HeaderData.Model, oFont, Brushes.Black, New RectangleF(x + 2, y + 30, 166, 15))
        e.Graphics.DrawString("Fiber ID: " & OSAFileData.HeaderData.FiberID, oFont, Brushes.Black, New RectangleF(x + 2, y + 45, 166, 15))
        ' The middle column starts at x + 168, 2 units past its divider, and holds operator,
        ' customer, serial and cable ID.
        e.Graphics.DrawString("Operator: " & OSAFileData.HeaderData.OperatorName, oFont, Brushes.Black, New RectangleF(x + 168, y + 0, 166, 15))
        e.Graphics.DrawString("Customer: " & OSAFileData.HeaderData.Customer, oFont, Brushes.Black, New RectangleF(x + 168, y + 15, 166, 15))
        e.Graphics.DrawString("Serial: " & OSAFileData.HeaderData.Serial, oFont, Brushes.Black, New RectangleF(x + 168, y + 30, 166, 15))
        e.Graphics.DrawString("Cable ID: " & OSAFileData.HeaderData.CableID, oFont, Brushes.Black, New RectangleF(x + 168, y + 45, 166, 15))
        ' Notes gets the whole 60-unit height of the third column, so long text can wrap over
        ' several lines instead of being cut off after one row.
        e.Graphics.DrawString("Notes: " & OSAFileData.HeaderData.Notes, oFont, Brushes.Black, New RectangleF(x + 334, y + 0, 167, 60))
        ' Only the font is created here, so only the font is disposed; the stock pens and brushes
        ' belong to the framework.
        oFont.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the page on a bitmap that is then printed (Mono's printer graphics misplace text).
    ''' </summary>
    Private Sub OSA_PrintDocument_PrintPageAsBitmap(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles OSA_PrintDocument.PrintPage
        ' Drawing is passed to OSA_PrintDocument_PrintPage with whatever page arguments
        ' clsPrintOTDRNew.PrintPageAsBitmap gives the lambda. The lambda captures sender from this
        ' handler and passes it through unchanged.
        clsPrintOTDRNew.PrintPageAsBitmap(e, Sub(pageArgs) OSA_PrintDocument_PrintPage(sender, pageArgs))
    End Sub

    ''' <summary>
    ''' This event is handled by OSA_PrintDocument.PrintPage.  Prints the rows of the stats grid.
    ''' </summary>
    ''' <param name="sender">The object that the event is bound to.</param>
    ''' <param name="e">PrintPageEventArgs tied to OSA_PrintDocument</param>
    ''' <remarks></remarks>
    Public Sub OSA_PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Column start positions and widths are kept in parallel untyped lists and read by index
        ' when each cell rectangle is built.
        Dim ColStartXAry As New ArrayList()
        Dim ColWidthAry As New ArrayList()
        Dim i As Short
        Dim yCurrent As Short
        Dim rowHeight As Short
        Dim currentCell As Rectangle
        Dim currentFont As Font
        Dim smallFont As New Font("Ariel", 6, FontStyle.Regular, GraphicsUnit.Point)
        Dim oFont As New Font("Ariel", 8, FontStyle.Regular, GraphicsUnit.Point)
        Dim g As Graphics = Me.CreateGraphics()

        ' set font based on number of channels
        If OSAFileData.NumChannels = 18 Then
            currentFont = oFont
            rowHeight = 16
            yCurrent = 30
        Else
            currentFont = smallFont
            rowHeight = 10
            yCurrent = 15
        End If

        ' print logo
        If IO.File.Exists(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo")) Then
            Try
                Using myImage As New Bitmap(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo"))
                ' The logo is scaled to 30 units high and keeps its aspect ratio. For example, a
                ' 200 by 50 image gives a ratio of 4 and is drawn 120 wide by 30 high.
                Dim width As Object = myImage.Width
                Dim height As Object = myImage.Height
                Dim ratio As Double = width / height
                height = 30
                width = Convert.ToInt32(height * ratio)
                ' draw image
                e.Graphics.DrawImage(myImage, 20, yCurrent, width, height)
                End Using
            Catch ex As Exception
                ' Any failure while loading or drawing the custom logo falls back to the embedded
                ' image, drawn at its own size.
                e.Graphics.DrawImage(My.Resources.trendPrintFooterS, 20, yCurrent, My.Resources.trendPrintFooterS.Size.Width, My.Resources.trendPrintFooterS.Size.Height)
            End Try
        Else
            e.Graphics.DrawImage(My.Resources.trendPrintFooterS, 20, yCurrent, My.Resources.trendPrintFooterS.Size.Width, My.Resources.trendPrintFooterS.Size.Height)
        End If

        ' The header box starts at the same top as the logo but 320 units to the right, so the two
        ' sit side by side.
        OSA_PrintDocument_PrintPage_Header(320, yCurrent, e)

        'print header
        yCurrent += 37
        ' The title goes 37 units below the logo top. The brush and font are disposed right away
        ' because nothing later uses them.
        Dim greenBrush As New SolidBrush(Color.FromArgb(20, 60, 144))
        Dim titleFont As New Font("Microsoft Sans Serif", 16, FontStyle.Regular, GraphicsUnit.Point)
        e.Graphics.DrawString("OCA Certification Report", titleFont, greenBrush, 20, yCurrent)
        titleFont.Dispose()
        greenBrush.Dispose()

        ' print readings table
        PopulateExtendedStatsTable()
        ' The table starts 58 units below the title for the 18-channel layout and 38 units below
        ' it otherwise. Traced through: 30 + 37 + 58 = 125, or 15 + 37 + 38 = 90.
        If OSAFileData.NumChannels = 18 Then
            yCurrent += 58
        Else
            yCurrent += 38
        End If

        ' initialize columns width arrays.
        ColStartXAry.Clear()
        ColWidthAry.Clear()
        ' Each column starts where the previous one ends. A first width of 50 followed by six
        ' widths of 80 gives starts of 20, 70, 150, 230, 310, 390 and 470, so the seven grid
        ' columns end at 550. The header and row loops index these lists by grid column position.
        ColStartXAry.Add(20)
        ColWidthAry.Add(50)
        ColStartXAry.Add(ColStartXAry(ColStartXAry.Count - 1) + ColWidthAry(ColWidthAry.Count - 1))
        ColWidthAry.Add(80)
        ColStartXAry.Add(ColStartXAry(ColStartXAry.Count - 1) + ColWidthAry(ColWidthAry.Count - 1))
        ColWidthAry.Add(80)
        ColStartXAry.Add(ColStartXAry(ColStartXAry.Count - 1) + ColWidthAry(ColWidthAry.Count - 1))
        ColWidthAry.Add(80)
        ColStartXAry.Add(ColStartXAry(ColStartXAry.Count - 1) + ColWidthAry(ColWidthAry.Count - 1))
        ColWidthAry.Add(80)
        ColStartXAry.Add(ColStartXAry(ColStartXAry.Count - 1) + ColWidthAry(ColWidthAry.Count - 1))
        ColWidthAry.Add(80)
        ColStartXAry.Add(ColStartXAry(ColStartXAry.Count - 1) + ColWidthAry(ColWidthAry.Count - 1))
        ColWidthAry.Add(80)

        ' print table header
        i = 0
        ' Header cells are drawn in grid column order. The three abbreviated grid headers are
        ' written out in full for print.
        For Each col As DataGridViewColumn In StatsExpanded.Columns
            Dim colHeaderText As String = col.HeaderText
            If colHeaderText = "Ch" Then
                colHeaderText = "Channel"
            ElseIf colHeaderText = "Min Pow" Then
                colHeaderText = "Min Power"
            ElseIf colHeaderText = "Max Pow" Then
                colHeaderText = "Max Power"
            End If
            currentCell = New Rectangle(ColStartXAry(i), yCurrent, ColWidthAry(i), rowHeight)
            e.Graphics.FillRectangle(Brushes.LightGray, currentCell)
            e.Graphics.DrawRectangle(Pens.Black, currentCell)
            ' use font and color consistent with what the user sees in the grid.
            Using textBrush As New SolidBrush(col.HeaderCell.InheritedStyle.ForeColor)
                ' Header text uses the column header's inherited fore color, and every cell uses
                ' the shared oStringFormat for layout.
                e.Graphics.DrawString(colHeaderText, currentFont, textBrush, CType(currentCell, RectangleF), oStringFormat)
            End Using
            i += 1
        Next

        ' print table header notes
        currentCell = New Rectangle(ColStartXAry(6) + ColWidthAry(6), yCurrent, 270, rowHeight)
        ' Notes is not a grid column. It is an extra 270-unit cell placed right after the last
        ' grid column, which is 470 + 80 = 550, so it ends at 820.
        e.Graphics.FillRectangle(Brushes.LightGray, currentCell)
        e.Graphics.DrawRectangle(Pens.Black, currentCell)
        e.Graphics.DrawString("Notes", currentFont, Brushes.Black, CType(currentCell, RectangleF), oStringFormat)

        ' print table rows
        Dim brush As SolidBrush
        ' One row is printed for each channel, and grid row iRow is read directly, so
        ' StatsExpanded must have at least NumChannels rows. yCurrent moves down before each row
        ' is drawn. In the 18-channel layout the first row is at 141 and the last at 141 + 17 × 16
        ' = 413.
        For iRow = 0 To OSAFileData.NumChannels - 1
            yCurrent += rowHeight           'start at end of header
            i = 0
            For Each cell As DataGridViewCell In StatsExpanded.Rows.Item(iRow).Cells
                ' The first column always gets a gray fill. In the other columns, a nonzero iRow
                ' Mod 2 counts as True, so rows 1, 3, 5 and so on are tinted and even rows are
                ' white.
                If cell.ColumnIndex = 0 Then
                    brush = New SolidBrush(Color.FromArgb(255, 224, 223, 227))
                Else
                    If iRow Mod 2 Then
                        ' if odd
                        brush = New SolidBrush(Color.FromArgb(255, 230, 230, 255))
                    Else
                        ' even
                        brush = New SolidBrush(Color.FromArgb(255, 255, 255, 255))
                    End If
                End If
                currentCell = New Rectangle(ColStartXAry(i), yCurrent, ColWidthAry(i), rowHeight)
                e.Graphics.FillRectangle(brush, currentCell)
                ' A new brush is made for every cell, so each one is disposed right after its
                ' fill.
                brush.Dispose()
                e.Graphics.DrawRectangle(Pens.Black, currentCell)

                ' The text rectangle moves down 1 unit so the text clears the top border line of
                ' the cell.
                currentCell.Y += 1
                Using textBrush As New SolidBrush(cell.InheritedStyle.ForeColor)
                    ' ToString is called straight on each cell value, so every printed cell must
                    ' hold a value.
                    e.Graphics.DrawString(cell.Value.ToString, currentFont, textBrush, CType(currentCell, RectangleF), oStringFormat)
                End Using
                i += 1
            Next

            ' print notes
            If iRow Mod 2 Then
                ' The notes cell in each row gets the same odd and even striping as the data cells
                ' but stays blank.
                brush = New SolidBrush(Color.FromArgb(255, 230, 230, 255))
            Else
                brush = New SolidBrush(Color.FromArgb(255, 255, 255, 255))
            End If
            currentCell = New Rectangle(ColStartXAry(6) + ColWidthAry(6), yCurrent, 270, rowHeight)
            e.Graphics.FillRectangle(brush, currentCell)
            brush.Dispose()
            e.Graphics.DrawRectangle(Pens.Black, currentCell)
        Next
        smallFont.Dispose()
        oFont.Dispose()
        g.Dispose()
        ' Everything is drawn on one page. Rows past the bottom margin are not carried over to
        ' another page.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Handles the printing of the table.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OSA_Print()
        ' The printer chosen in the dialog is copied to the document before Print, which raises
        ' the PrintPage handler above. Cancelling the dialog prints nothing.
        If OSA_PrintDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim PrinterProperties As New ArrayList()
            OSA_PrintDocument.PrinterSettings = OSA_PrintDialog.PrinterSettings
            OSA_PrintDocument.Print()
        End If
    End Sub

    ''' <summary>
    ''' Handles the preview of the printing of the table.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OSA_PrintPreview()
        ' Any exception from the preview is shown to the user in a message box and is not raised
        ' to the caller.
        Try
            OSA_PrintPreviewDialog.ShowDialog()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

#Region "tabpage layout"

    ''' <summary>
    ''' Create Menu_File items of MainMenu.
    ''' Create Menu_Help items of MainMenu
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TLS_DrawMenuBar()
        ' file menu
        MainMenu.Items.Clear()                  'remove all existing items on the menu bar
        ' The menus are cleared and rebuilt on every call, so calling this again does not
        ' duplicate items.
        Menu_File.DropDownItems.Clear()         'remove all items from Menu_File
        Menu_File.DropDownItems.Add(Menu_File_Open)
        Menu_File.DropDownItems.Add(New ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_SaveScript)
        Menu_File.DropDownItems.Add(Menu_File_LoadScript)
        Menu_File.DropDownItems.Add(Menu_File_ClearScript)
        Menu_File.DropDownItems.Add(New ToolStripSeparator)
        Menu_File.DropDownItems.Add(Menu_File_Exit)
        MainMenu.Items.Add(Menu_File)

        ' help menu
        Menu_Help.DropDownItems.Clear()         'remove all items from Menu_Help
        ' The firmware-update and resource-file help items are added only while connected and only
        ' when InstrumentModel exactly matches one of the listed model strings. Help and About are
        ' always added.
        If Connection.Connected And (Connection.InstrumentModel = "FTE 7000-A (OTDR)" Or Connection.InstrumentModel = "OFT-3 v2 (OTDR)" Or Connection.InstrumentModel = "OTR-700 (OTDR)" Or Connection.InstrumentModel = "OVR Bobcat II (OTDR)" Or Connection.InstrumentModel = "FTE 7000-A" Or Connection.InstrumentModel = "OFT-3 v2" Or Connection.InstrumentModel = "OTR-700" Or Connection.InstrumentModel = "OVR Bobcat II" _
        Or Connection.InstrumentModel = "FTE-8100 (OSA)" Or Connection.InstrumentModel = "FIS OSR-80 (OSA)" Or Connection.InstrumentModel = "OFT DWDM-2 (OSA)" Or Connection.InstrumentModel = "??? (8100 OSA)" Or Connection.InstrumentModel = "FTE-5100-A" Or Connection.InstrumentModel = "FTE 5000-A" Or Connection.InstrumentModel = "OV4") Then
            Menu_Help.DropDownItems.Add(Menu_Help_7000AFirmwareUpdate)
            Menu_Help.DropDownItems.Add(Menu_Help_LoadResourceFiles)
        End If
        Menu_Help.DropDownItems.Add(Menu_Help_Help)
        Menu_Help.DropDownItems.Add(Menu_Help_About)
        MainMenu.Items.Add(Menu_Help)

        ' background color
        Me.BackColor = Color.FromArgb(225, 210, 210)
        ' The form and the TLS tab page get the same background color so the tab blends into the
        ' form.
        TLS_Tab_Page.BackColor = Color.FromArgb(225, 210, 210)
    End Sub

    ''' <summary>
    ''' Draws the toolbar specific to the TLS.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TLS_DrawToolBar()
        ' populate toolbar
        MainToolStrip.Items.Add(TSB_Open)
        ' Items are appended without clearing, so they land at indexes 0, 1 and 2 only if
        ' MainToolStrip is empty first. TLS_ToolBarClickHandler identifies clicks by those
        ' positions.
        MainToolStrip.Items.Add(New ToolStripSeparator)
        MainToolStrip.Items.Add(TSB_Connect)
        MainToolStrip.Items.Add(New ToolStripSeparator)
        MainToolStrip.Items.Add(TSB_TLS_SaveAsButton)
        MainToolStrip.Items.Add(TSB_TLS_LoadButton)
        MainToolStrip.Items.Add(TSB_TLS_ClearButton)
        MainToolStrip.Items.Add(TSB_ConnectionStatus)
    End Sub

#End Region

#Region "tabpage functions"
    Public Sub TLS_ToolBarClickHandler(ByVal e As ToolStripItemClickedEventArgs)
        ' Clicks are matched by toolbar position, not by item. Index 2 is the connect button. It
        ' does nothing while disconnected and opens a virtual-instrument form only for the five
        ' model strings checked below. Any other model does nothing.
        If MainToolStrip.Items(0).Equals(e.ClickedItem) Then       ' Open a test card
            ' do nothing
        ElseIf MainToolStrip.Items(1).Equals(e.ClickedItem) Then   '---separator---
            Exit Sub
        ElseIf MainToolStrip.Items(2).Equals(e.ClickedItem) Then   'If the clicked item was connect, open Virtual Testplug interface
            If Connection.Connected = False Then Exit Sub
            If Connection.InstrumentModel = "OVX (OTDR)" Then
                frmOTDRVI.Show()
            ElseIf Connection.InstrumentModel = "OVP (OTDR)" Then
                frmOVPVI.Show()
            ElseIf Connection.InstrumentModel = "CWDM (OSA)" Then
                frmOSAVI.Show()

            ElseIf Connection.InstrumentModel = "OSX (OSA)" Then
                frmOSAVI.Show()
            ElseIf Connection.InstrumentModel = "TLS (Tunable Source)" Then
                frmTLSVI.Show()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The four add buttons are always switched together, so a command is either addable to the
    ''' script and to all three subroutines, or to none of them.
    ''' </summary>
    Public Sub EnableAddButtons()

        ' enable buttons
        TLS_AddToScript_Button.Enabled = True
        TLS_AddToSub1_Button.Enabled = True
        TLS_AddToSub2_Button.Enabled = True
        TLS_AddToSub3_Button.Enabled = True
    End Sub

    Public Sub DisableAddButtons()

        ' disable buttons
        TLS_AddToScript_Button.Enabled = False
        TLS_AddToSub1_Button.Enabled = False
        TLS_AddToSub2_Button.Enabled = False
        TLS_AddToSub3_Button.Enabled = False
    End Sub

    ''' <summary>
    ''' The command's index in the list decides which parameter boxes are active and what their
    ''' labels say. At the end, TLS_CheckInput sets the add buttons from the text already in the
    ''' boxes.
    ''' </summary>
    Public Sub TLS_Command_ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TLS_Command_ComboBox.SelectedIndexChanged
        ' user selects a new command to add to the script - change the box descriptions below.

        ' if needed channel input
        If TLS_Command_ComboBox.SelectedIndex = 0 Or TLS_Command_ComboBox.SelectedIndex = 1 Or TLS_Command_ComboBox.SelectedIndex = 2 Then
            ' Indexes 0 to 2 take one channel number, and the buttons start disabled until the
            ' channel is checked.
            DisableAddButtons()
            'one parameter - channel
            TLS_Parameter1_Label.Text = "Channel #"
            TLS_Parameter1_TextBox.Enabled = True
            TLS_Parameter2_Label.Text = "Parameter 2: N/A"
            TLS_Parameter2_TextBox.Enabled = False
            TLS_Parameter3_Label.Text = "Parameter 3: N/A"
            TLS_Parameter3_TextBox.Enabled = False
            TLS_Parameter4_Label.Text = "Parameter 4: N/A"
            TLS_Parameter4_TextBox.Enabled = False

            ' if needs safety level input xx.xx dBm
        ElseIf TLS_Command_ComboBox.SelectedIndex = 3 Then
            ' Index 3 takes one power level, given as dB times 100 in the range 800 to 1400.
            DisableAddButtons()
            TLS_AddToScript_Button.Enabled = False
            TLS_Parameter1_Label.Text = "Power Level (dB*100, 800-1400)"
            TLS_Parameter1_TextBox.Enabled = True
            TLS_Parameter2_Label.Text = "Parameter 2: N/A"
            TLS_Parameter2_TextBox.Enabled = False
            TLS_Parameter3_Label.Text = "Parameter 3: N/A"
            TLS_Parameter3_TextBox.Enabled = False
            TLS_Parameter4_Label.Text = "Parameter 4: N/A"
            TLS_Parameter4_TextBox.Enabled = False

            ' if need dwell input
        ElseIf TLS_Command_ComboBox.SelectedIndex = 4 Then
            ' Index 4 takes one dwell time in hundredths of a second.
            DisableAddButtons()
            TLS_Parameter1_Label.Text = "Dwell Time (in 100ths of a second)"
            TLS_Parameter1_TextBox.Enabled = True
            TLS_Parameter2_Label.Text = "Parameter 2: N/A"
            TLS_Parameter2_TextBox.Enabled = False
            TLS_Parameter3_Label.Text = "Parameter 3: N/A"
            TLS_Parameter3_TextBox.Enabled = False
            TLS_Parameter4_Label.Text = "Parameter 4: N/A"
            TLS_Parameter4_TextBox.Enabled = False

            ' if needs no parameters
        ElseIf TLS_Command_ComboBox.SelectedIndex = 5 Or TLS_Command_ComboBox.SelectedIndex = 6 Or TLS_Command_ComboBox.SelectedIndex = 7 Or TLS_Command_ComboBox.SelectedIndex = 8 Or TLS_Command_ComboBox.SelectedIndex = 9 Or TLS_Command_ComboBox.SelectedIndex = 12 Or TLS_Command_ComboBox.SelectedIndex = 13 Then
            ' These commands take no parameters, so the buttons are enabled at once.
            ' TLS_CheckInput has no case for these indexes, so it leaves them enabled.
            EnableAddButtons()
            TLS_Parameter1_Label.Text = "Parameter 1: N/A"
            TLS_Parameter1_TextBox.Enabled = False
            TLS_Parameter2_Label.Text = "Parameter 2: N/A"
            TLS_Parameter2_TextBox.Enabled = False
            TLS_Parameter3_Label.Text = "Parameter 3: N/A"
            TLS_Parameter3_TextBox.Enabled = False
            TLS_Parameter4_Label.Text = "Parameter 4: N/A"
            TLS_Parameter4_TextBox.Enabled = False
        ElseIf TLS_Command_ComboBox.SelectedIndex = 10 Then 'channel power and duration (TLG)
            ' Index 10 uses three boxes: channel, power level and duration. It is the only command
            ' that enables the second and third boxes.
            DisableAddButtons()
            TLS_Parameter1_Label.Text = "Channel #"
            TLS_Parameter1_TextBox.Enabled = True
            TLS_Parameter2_Label.Text = "Power Level (dB*100, 800-1400)"
            TLS_Parameter2_TextBox.Enabled = True
            TLS_Parameter3_Label.Text = "Duration (in 100ths of a second)"
            TLS_Parameter3_TextBox.Enabled = True
            TLS_Parameter4_Label.Text = "Parameter 4: N/A"
            TLS_Parameter4_TextBox.Enabled = False
        ElseIf TLS_Command_ComboBox.SelectedIndex = 11 Then 'delay (TLG)
            ' Index 11 takes one delay time in hundredths of a second.
            DisableAddButtons()
            TLS_Parameter1_Label.Text = "Delay Time (in 100ths of a second)"
            TLS_Parameter1_TextBox.Enabled = True
            TLS_Parameter2_Label.Text = "Parameter 2: N/A"
            TLS_Parameter2_TextBox.Enabled = False
            TLS_Parameter3_Label.Text = "Parameter 3: N/A"
            TLS_Parameter3_TextBox.Enabled = False
            TLS_Parameter4_Label.Text = "Parameter 4: N/A"
            TLS_Parameter4_TextBox.Enabled = False
        End If
        ' Running the check here means switching commands reuses text already typed in the boxes,
        ' instead of waiting for the next edit.
        TLS_CheckInput() 'this checks the inputs and enables the add buttons if the inputs meet the requirements
    End Sub

    ''' <summary>
    ''' This method contains all the tests for each command.  It enables/disables the add button.  It displays the errors with the parameter inputs.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub TLS_CheckInput()
        ' test input validity and enable buttons is so.
        Select Case TLS_Command_ComboBox.SelectedIndex
            ' Indexes 0 to 2 count as valid when TryParse_ChannelWavelengthFrequency returns a
            ' non-empty string for the first box.
            Case 0
                ' Channel Wavelengths
                If TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) <> "" Then
                    EnableAddButtons()
                Else
                    DisableAddButtons()
                End If
            Case 1
                ' Channel Frequencies
                If TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) <> "" Then
                    EnableAddButtons()
                Else
                    DisableAddButtons()
                End If
            Case 2
                ' Channel Attenuation
                If TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) <> "" Then
                    EnableAddButtons()
                Else
                    DisableAddButtons()
                End If

            Case 3
                ' Set Level
                ' LevelVal ranges 8 - 14 mw
                DisableAddButtons()
                ' Convert.ToUInt16 throws for empty, non-numeric, negative or over-65535 text, and
                ' the method then exits with the buttons still disabled. For example, "900"
                ' enables the buttons, "1500" parses but is out of range, and "-5" throws.
                Dim compVal As Integer
                Try
                    compVal = Convert.ToUInt16(TLS_Parameter1_TextBox.Text)
                Catch
                    Exit Sub
                End Try
                If compVal >= 800 And compVal <= 1400 Then
                    EnableAddButtons()
                End If

            Case 4
                ' Dwell Time (in 100ths of a second)
                DisableAddButtons()
                Dim compVal As Integer
                Try
                    ' A dwell time from 1 to 9999 hundredths, which is up to 99.99 seconds, is
                    ' accepted. "0" is rejected.
                    compVal = Convert.ToUInt16(TLS_Parameter1_TextBox.Text)
                Catch
                    Exit Sub
                End Try
                If compVal > 0 And compVal < 10000 Then
                    EnableAddButtons()
                End If

            Case 10
                ' Channel Power and Duration (TLG only) p1: channel xx, p2: power xx.xx, p3: duration xx.xx sec, p4: -
                DisableAddButtons()
                ' The three checks run in order: channel, then power from 800 to 1400, then
                ' duration from 1 to 9999. The buttons are enabled only if all three pass, and the
                ' first failure leaves them disabled.
                If TryParse_ChannelWavelengthFrequency(TLS_Parameter1_TextBox.Text) <> "" Then
                    Dim compVal As Integer
                    Try
                        compVal = Convert.ToUInt16(TLS_Parameter2_TextBox.Text)
                    Catch
                        Exit Sub
                    End Try
                    If compVal >= 800 And compVal <= 1400 Then
                        Try
                            compVal = Convert.ToUInt16(TLS_Parameter3_TextBox.Text)
                        Catch
                            Exit Sub
                        End Try
                        If compVal > 0 And compVal < 10000 Then
                            EnableAddButtons()
                        End If
                    End If
                End If

            Case 11
                ' Delay (TLG only) p1: dur xx.xx sec, p2: -, p3: -, p4: -
                DisableAddButtons()
                Dim compVal As Integer
                Try
                    ' A delay uses the same rule as dwell time: a whole number from 1 to 9999
                    ' hundredths of a second.
                    compVal = Convert.ToUInt16(TLS_Parameter1_TextBox.Text)
                Catch
                    Exit Sub
                End Try
                If compVal > 0 And compVal < 10000 Then
                    EnableAddButtons()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Editing boxes 1 to 3 re-runs the whole check for the current command. No command here uses
    ''' box 4, and box 4 has no handler.
    ''' </summary>
    Public Sub TLS_Parameter1_TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TLS_Parameter1_TextBox.TextChanged
        TLS_CheckInput()
    End Sub
    Public Sub TLS_Parameter2_TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TLS_Parameter2_TextBox.TextChanged
        TLS_CheckInput()
    End Sub
    Public Sub TLS_Parameter3_TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TLS_Parameter3_TextBox.TextChanged
        TLS_CheckInput()
    End Sub

#End Region


End Class
