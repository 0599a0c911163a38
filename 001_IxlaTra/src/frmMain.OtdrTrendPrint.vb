' The frmMain partial handles the general menu commands and draws the sections of the OTDR trend
' print report. The menu handlers cover clearing the script boxes, exiting, toggling the tutorial
' window, uploading resources, updating firmware, opening the help manual and showing the About
' box. The scope-image, overview and header print methods each take the page's PrintPageEventArgs
' and a ByRef print-state struct. Each one draws starting at printVars.cursor.Y, moves that cursor
' down past what it drew, and sets its flag in printVars.printed. The two footer methods draw at
' fixed spots around MarginBounds.Bottom and leave the cursor alone. The header also stores the
' grid row height in printVars.cellHeight.
Imports System.CodeDom
Imports System.IO
Imports System.IO.File
Imports System.Reflection.Emit
Imports System.Runtime.ExceptionServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports IxlaTra.Class_FiberTrace
Imports System.Drawing.Printing
Imports ZedGraph
Imports System.Threading

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "General"
	''' <summary>
	''' Handles both the File menu item and the toolbar button. It empties the main script box and
	''' the three sub-script boxes only after the user confirms.
	''' </summary>
	Public Sub TLS_Clear_Click(sender As Object, e As EventArgs) _
	Handles Menu_File_ClearScript.Click, TSB_TLS_ClearButton.Click
		' Answering No leaves all four text boxes untouched.
		If MessageBox.Show("Are you sure you want to clear the current script? Any unsaved changes will be lost.", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
			TLS_Script_TextBox.Clear()
			TLS_Sub1_TextBox.Clear()
			TLS_Sub2_TextBox.Clear()
			TLS_Sub3_TextBox.Clear()
		End If
	End Sub

	''' <summary>
	''' Close runs the form's normal closing events rather than ending the process directly.
	''' </summary>
	Public Sub Menu_File_Exit_Click(sender As Object, e As EventArgs) _
	Handles Menu_File_Exit.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Toggles the tutorial window and keeps the menu caption showing the action the next click
	''' will take: "Show" after closing the window, "Hide" after opening it.
	''' </summary>
	Public Sub Menu_Help_Tutorial_Click(sender As Object, e As EventArgs) _
	Handles Menu_Help_Tutorial.Click
		If frmTutorialWindow.Visible = True Then
			Menu_Help_Tutorial.Text = "Show Dynamic Help Window"
			frmTutorialWindow.Close()
		Else
			Menu_Help_Tutorial.Text = "Hide Dynamic Help Window"
			frmTutorialWindow.Show()
			' Gives focus back to the main form so the newly shown help window does not keep it.
			Me.Activate()
		End If
	End Sub


	''' <summary>
	''' Pauses the connection manager thread while the resource upload window is being opened.
	''' </summary>
	Public Sub Menu_Help_LoadResourceFiles_Click(sender As Object, e As EventArgs) _
	Handles Menu_Help_LoadResourceFiles.Click

		ConnectionManagerThread.Suspend()
		' Suspend only requests the pause, so this loop pumps the message queue until the thread
		' has left the SuspendRequested state.
		While ConnectionManagerThread.ThreadState = ThreadState.SuspendRequested
			My.Application.DoEvents()
		End While
		UploadResourcesUI.Show()
		' If Show returns without waiting for the window to close, the thread resumes as soon as
		' the window appears, not when the upload finishes.
		ConnectionManagerThread.Resume()

	End Sub

	''' <summary>
	''' Opens the firmware upgrade dialog modally. After it closes, a message the dialog left behind
	''' is reported to the user.
	''' </summary>
	Public Sub Menu_Help_7000AFirmwareUpdate_Click(sender As Object, e As EventArgs) _
	Handles Menu_Help_7000AFirmwareUpdate.Click

		Dim FirmwareUpdateUI As New _7000A_FirmwareUpgradeUI

		FirmwareUpdateUI.ShowDialog()

		' In VB, Nothing compares equal to "", so a dialog that set no message shows nothing here.
		If FirmwareUpdateUI.ClosingMessage <> "" Then
			MessageBox.Show(FirmwareUpdateUI.ClosingMessage, "Complete", MessageBoxButtons.OK, MessageBoxIcon.Information)
		End If
	End Sub

	''' <summary>
	''' Builds an absolute path to manual\manual.html under the application's startup folder and
	''' opens it in the help window's browser.
	''' </summary>
	Public Sub Menu_Help_Help_Click(sender As Object, e As EventArgs) _
	Handles Menu_Help_Help.Click
		Dim FullURI As String = Application.StartupPath & "\manual\manual.html"
		Dim EscapedURI As String = Uri.EscapeDataString(FullURI)


		' New Uri on an absolute local path produces a file URI. The window is then shown and told
		' to navigate to the same path.
		HelpWindow.WebBrowser1.Url = New System.Uri(FullURI)
		HelpWindow.Show()
		HelpWindow.WebBrowser1.Navigate(FullURI)
		HelpWindow.WebBrowser1.AllowNavigation = True
	End Sub

	Public Sub Menu_Help_About_Click(sender As Object, e As EventArgs) _
	Handles Menu_Help_About.Click
		If Me.BetaVersion <> 0 Then
			MessageBox.Show("Version:" & vbCrLf &
							 My.Application.Info.Version.ToString & " Beta " & Me.BetaVersion.ToString & vbCrLf & vbCrLf &
							"Disclaimer:" & vbCrLf &
							"THIS SOFTWARE IS PROVIDED ""AS IS"" AND THE AUTHOR DISCLAIMS ALL " &
							"WARRANTIES WITH REGARD TO THIS SOFTWARE INCLUDING ALL IMPLIED WARRANTIES OF " &
							"MERCHANTABILITY AND FITNESS. IN NO EVENT SHALL THE AUTHOR BE LIABLE FOR ANY " &
							"SPECIAL, DIRECT, INDIRECT, OR CONSEQUENTIAL DAMAGES OR ANY DAMAGES WHATSOEVER " &
							"RESULTING FROM LOSS OF USE, DATA OR PROFITS, WHETHER IN AN ACTION OF CONTRACT, " &
							"NEGLIGENCE OR OTHER TORTIOUS ACTION, ARISING OUT OF OR IN CONNECTION WITH THE " &
							"USE OR PERFORMANCE OF THIS SOFTWARE.", "About", MessageBoxButtons.OK)
		Else
			MessageBox.Show("Version:" & vbCrLf &
							 My.Application.Info.Version.ToString & vbCrLf & vbCrLf &
							"Disclaimer:" & vbCrLf &
							"THIS SOFTWARE IS PROVIDED ""AS IS"" AND THE AUTHOR DISCLAIMS ALL " &
							"WARRANTIES WITH REGARD TO THIS SOFTWARE INCLUDING ALL IMPLIED WARRANTIES OF " &
							"MERCHANTABILITY AND FITNESS. IN NO EVENT SHALL THE AUTHOR BE LIABLE FOR ANY " &
							"SPECIAL, DIRECT, INDIRECT, OR CONSEQUENTIAL DAMAGES OR ANY DAMAGES WHATSOEVER " &
							"RESULTING FROM LOSS OF USE, DATA OR PROFITS, WHETHER IN AN ACTION OF CONTRACT, " &
							"NEGLIGENCE OR OTHER TORTIOUS ACTION, ARISING OUT OF OR IN CONNECTION WITH THE " &
							"USE OR PERFORMANCE OF THIS SOFTWARE.", "About", MessageBoxButtons.OK)
		End If
	End Sub

	''' <summary>
	''' Draws the two connector scope images side by side under a heading. The first image is at the
	''' left margin and the second is right-aligned. Either image may be missing, and its slot is
	''' then left blank.
	''' </summary>
	Public Sub OTDR_PrintScopeImages_Trend(e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)
		Dim insetX As Integer 'start of drawing
		Dim insetY As Integer
		Dim img1 As Image
		Dim img2 As Image
		Dim newrect1, newrect2 As Rectangle

		' With neither image present, the section is marked printed without drawing anything or
		' moving the cursor.
		If OTDR.ScopeTab.ScopeImage.Image Is Nothing And OTDR.ScopeTab.ScopeImage2.Image Is Nothing Then
			printVars.printed.scopeImages = True
			Exit Sub
		End If

		insetX = e.MarginBounds.Left
		insetY = printVars.cursor.Y

		img1 = OTDR.ScopeTab.ScopeImage.Image
		img2 = OTDR.ScopeTab.ScopeImage2.Image
		' Black brush used only for the heading; it is disposed before the method returns.
		Dim brush As New SolidBrush(Color.FromArgb(0, 0, 0))


		'draw images on page
		e.Graphics.DrawString("Connector Images", printVars.subtitleFont, brush, insetX, insetY)
		' Leaves 40 units below the heading for its text before the images start.
		insetY += 40

		insetX = e.MarginBounds.Left
		Dim heightStandardized As Integer
		If img1 IsNot Nothing Then
			heightStandardized = img1.Width
			heightStandardized = img1.Height
			' The image is stretched to a fixed 300 by 228 box whatever its own aspect ratio, then
			' outlined in black.
			e.Graphics.DrawImage(img1, insetX, insetY, 300, 228)
			e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(insetX, insetY, 300, 228))
		End If

		' Places the second box so its right edge meets the right margin.
		insetX = e.MarginBounds.Right - 300
		If img2 IsNot Nothing Then
			heightStandardized = img2.Width
			heightStandardized = img2.Height
			e.Graphics.DrawImage(img2, insetX, insetY, 300, 228)
			e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(insetX, insetY, 300, 228))
		End If

		' 228 for the image height plus a 30-unit gap. With the 40 for the heading, the cursor
		' moves down 298 in total.
		insetY += 258
		brush.Dispose()
		printVars.cursor.Y = insetY

		printVars.printed.scopeImages = True
	End Sub

	''' <summary>
	''' The trend report's overview, in the layout of OTDR_PrintOverview: the trace parameters, the
	''' trend file's pass/fail limits ("N/A" where the file leaves one off) and the results. It sets
	''' printed.overview, which the LTS, event table, graph and schematic sections wait for.
	''' </summary>
	Public Sub OTDR_PrintOverview_Trend(e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)
		Dim t As OTDR_Trace_Class = printVars.trace
		' The page width is split into five columns, and Convert.ToInt32 rounds to the nearest
		' integer. For a 650-wide margin, colWidth is 130 and x4 is Left plus 390, so the limits
		' table fills columns four and five and ends at the right margin.
		Dim colWidth As Integer = Convert.ToInt32(e.MarginBounds.Width / 5)
		Dim x4 As Integer = e.MarginBounds.Left + colWidth * 3
		Dim format As New StringFormat()
		format.Alignment = StringAlignment.Far
		Dim wavelength As String = t.WavelengthString
		' A non-standard wavelength is shown as its DWDM channel followed by the wavelength in
		' brackets, and the row label switches to "Channel" to match.
		If Not Util.isStandardWavelength(t.WavelengthInPicometers) Then wavelength = Util.DWDMWavelengthInPicometersToChannelAsString(t.WavelengthInPicometers) & " (" & wavelength & ")"
		' Each row is a label cell and a value cell, 20 high, counted down from the table top y.
		Dim y As Integer = printVars.cursor.Y + 30
		' Row is a lambda that captures the variable y itself, not its current value. Rows drawn
		' after y changes below are therefore positioned from the new y.
		Dim font As Font = printVars.printFont
		Dim Row As Action(Of Integer, Integer, String, String) = Sub(x As Integer, r As Integer, label As String, value As String)
			e.Graphics.DrawRectangle(Pens.Black, x, y + r * 20, colWidth, 20)
			e.Graphics.DrawRectangle(Pens.Black, x + colWidth, y + r * 20, colWidth, 20)
			e.Graphics.DrawString(label, font, Brushes.Black, x + 5, y + r * 20 + 3)
			e.Graphics.DrawString(value, font, Brushes.Black, x + colWidth + 5, y + r * 20 + 3)
		End Sub

		' Both titles sit at the cursor and both tables start 30 below it. The Far alignment makes
		' the right-hand title end at the right margin.
		e.Graphics.DrawString("Trace Parameters", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, printVars.cursor.Y)
		e.Graphics.DrawString("Pass/Fail Parameters", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Right, printVars.cursor.Y, format)
		Row(e.MarginBounds.Left, 0, If(Util.isStandardWavelength(t.WavelengthInPicometers), "Wavelength", "Channel"), wavelength)
		Row(e.MarginBounds.Left, 1, "Pulse Width", t.PulseWidthString)
		Row(e.MarginBounds.Left, 2, "Range", t.RangeString)
		Row(e.MarginBounds.Left, 3, "Averages", t.CurrentAverage)
		With t.TrendData
			Row(x4, 0, "Link Loss Max", If(.LinkLossEnabled, "< " & .LinkLossMax.ToString("f2") & " dB", "N/A"))
			Row(x4, 1, "System ORL Min", If(.SystemORLEnabled, "> " & .SystemORLMax.ToString("f2") & " dB", "N/A"))
			Row(x4, 2, "Splice Loss Max", If(.SpliceLossEnabled, "< " & .SpliceLossMax.ToString("f2") & " dB", "N/A"))
			Row(x4, 3, "Connector Loss Max", If(.ConnectorLossEnabled, "< " & .ConnectorLossMax.ToString("f2") & " dB", "N/A"))
			Row(x4, 4, "Length Max", If(.LengthEnabled, "< " & .LengthMax.ToString("f2") & " Km", "N/A"))
			Row(x4, 5, "Attenuation Max", If(.AttenuationEnabled, "< " & .AttenuationMax.ToString("f2") & " dB/Km", "N/A"))
		End With
		' Steps past the six-row limits table plus a 20-unit gap.
		y += 140

		' The results title goes where the limits table ends, and its rows start 30 below it.
		' Tracing it with the cursor at 100: the tables start at 130, the title is at 270, the
		' rows at 300, and the cursor ends at 380.
		e.Graphics.DrawString("Results Overview", printVars.subtitleFont, Brushes.Black, e.MarginBounds.Left, y)
		y += 30
		' Total length leaves out the launch section, as in OTDR_PrintOverview.
		Row(e.MarginBounds.Left, 0, "Total Length", UoM.Convert_FromKilometers_ToCurrent(t.Link.DistanceInKilometers - t.GetLaunchLocationInKm).ToString("f3") + UoM.Get_Printable_Suffix(UoM.GetCurrent()))
		' Loss is printed to three decimals and ORL to two, with the unit appended without a
		' space.
		Row(e.MarginBounds.Left, 1, "Link Loss", t.Link.Loss.ToString("f3") + "dB")
		Row(e.MarginBounds.Left, 2, "System ORL", t.Link.ORL.ToString("f2") + "dB")

		' The three result rows take 60 units, and 20 more leave a gap before the next section.
		printVars.cursor.Y = y + 80
		printVars.printed.overview = True
	End Sub

	''' <summary>
	''' Draws the report header. A logo goes at the top-left and a pass or fail mark at the
	''' top-right, then the report title and a bordered grid of job fields, ending with a notes box
	''' three rows tall. Most fields come from OTDR.Graph.PrimaryTrace, while the file name and the
	''' pass flag come from printVars.trace.
	''' </summary>
	Public Sub OTDR_PrintHeader_Trend(e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)
		'initialize variables
		Dim headerPropertyList_OTDR(11) As String
		Dim insetX As Integer 'start of drawing
		Dim insetY As Integer
		Dim eachColumnWidth As Double
		Dim columnPercent As Double
		Dim brush As SolidBrush
		Dim InputStringFormat As StringFormat
		Dim bitmap As Bitmap
		Dim ratio As Double
		' Declared without a type, these are Object, so width / height below is still a
		' floating-point division.
		Dim width, height
		Dim l1, l2, l3 As String

		'=====ASSIGN THE VALUES TO BE USED IN THE HEADER=====
		headerPropertyList_OTDR(0) = My.Resources.str_Company_Name & ": " & OTDR.Graph.PrimaryTrace.Header.Company
		headerPropertyList_OTDR(1) = My.Resources.str_Customer & ": " & OTDR.Graph.PrimaryTrace.Header.Customer
		headerPropertyList_OTDR(2) = My.Resources.str_Test_Date & ": " & OTDR.Graph.PrimaryTrace.Header.TestDate
		headerPropertyList_OTDR(3) = My.Resources.str_Operator & ": " & OTDR.Graph.PrimaryTrace.Header.OperatorName
		headerPropertyList_OTDR(4) = My.Resources.str_Model_Number & ": " & OTDR.Graph.PrimaryTrace.TrendData.ModelNumber
		headerPropertyList_OTDR(5) = My.Resources.str_Fiber_Type & ": " & OTDR.Graph.PrimaryTrace.Header.FiberType
		headerPropertyList_OTDR(6) = My.Resources.str_Serial_Number & ": " & OTDR.Graph.PrimaryTrace.TrendData.SerialNumber
		headerPropertyList_OTDR(7) = My.Resources.str_Cable_Type & ": " & OTDR.Graph.PrimaryTrace.Header.CableType
		headerPropertyList_OTDR(8) = My.Resources.str_Cable_ID & ": " & OTDR.Graph.PrimaryTrace.Header.CableID
		headerPropertyList_OTDR(9) = My.Resources.str_Location_From & ": " & OTDR.Graph.PrimaryTrace.Header.LocationFrom
		headerPropertyList_OTDR(10) = My.Resources.str_Fiber_ID & ": " & OTDR.Graph.PrimaryTrace.Header.FiberID
		headerPropertyList_OTDR(11) = My.Resources.str_Location_To & ": " & OTDR.Graph.PrimaryTrace.Header.LocationTo

		l1 = My.Resources.str_Version & ": " & OTDR.Graph.PrimaryTrace.TrendData.VersionNumber
		l2 = My.Resources.str_Calibration_Date & ": " & OTDR.Graph.PrimaryTrace.TrendData.CalibrationDate
		l3 = My.Resources.str_Test_Standard & ": " & OTDR.Graph.PrimaryTrace.TrendData.TestStandard

		'=====MEASURE UPCOMING AREAS=====
		insetX = e.MarginBounds.Left 'start of drawing
		insetY = printVars.cursor.Y

		' The grid uses half-width cells for paired fields and quarter-width cells for the version
		' row. These are Doubles and are converted to integers where a Rectangle needs them.
		eachColumnWidth = (e.MarginBounds.Right - e.MarginBounds.Left) / 2
		Dim col3width As Double = (e.MarginBounds.Right - e.MarginBounds.Left) / 4
		Dim desiredHeight As Integer
		' An optional user logo is read from Documents\PriteNor v2\Logo\logo. If it is absent, the
		' built-in footer image is used instead.
		If System.IO.File.Exists(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo")) Then
			Try
				bitmap = New Bitmap(IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo"))
				width = bitmap.Width
				height = bitmap.Height
				ratio = width / height

				' Scales the logo to 30 units high while keeping its shape. A 200 by 50 logo has
				' ratio 4 and is drawn at 120 by 30.
				height = 30
				width = Convert.ToInt32(30 * ratio)

				e.Graphics.DrawImage(bitmap, e.MarginBounds.Left, e.MarginBounds.Top, width, height)

			Catch ex As Exception
				width = My.Resources.trendPrintFooterS.Size.Width
				height = My.Resources.trendPrintFooterS.Size.Height

				e.Graphics.DrawImage(My.Resources.trendPrintFooterS, e.MarginBounds.Left, e.MarginBounds.Top, width, height)
			Finally
				' bitmap is still Nothing when the Bitmap constructor threw, so the Dispose call
				' is guarded.
				If bitmap IsNot Nothing Then bitmap.Dispose()
			End Try
		Else
			width = My.Resources.trendPrintFooterS.Size.Width
			height = My.Resources.trendPrintFooterS.Size.Height

			e.Graphics.DrawImage(My.Resources.trendPrintFooterS, e.MarginBounds.Left, e.MarginBounds.Top, width, height)
		End If
		' The mark is drawn at its natural size, 50 units in from the right margin, on the top
		' margin line.
		If printVars.trace.Pass Then
			e.Graphics.DrawImage(My.Resources.passCheck, e.MarginBounds.Right - 50, e.MarginBounds.Top)
		Else
			e.Graphics.DrawImage(My.Resources.failX, e.MarginBounds.Right - 50, e.MarginBounds.Top)
		End If

		' The logo and the mark are placed at the top margin whatever the cursor is; the title is
		' placed 45 below the cursor.
		insetY += 45

		'=====DRAW HEADER=====
		brush = New SolidBrush(Color.FromArgb(20, 60, 144))
		e.Graphics.DrawString(My.Resources.str_OTDR_Certification_Report, printVars.subtitleFont, brush, insetX, insetY)
		insetY += 40

		' The row height is the measured height of the company line wrapped to the margin width,
		' plus 7. The text rectangles use 3 units of top inset and a height of cellHeight - 6.
		printVars.cellHeight = CInt(e.Graphics.MeasureString(headerPropertyList_OTDR(0), printVars.printFont, e.MarginBounds.Width).Height + 7)

		InputStringFormat = New StringFormat()
		InputStringFormat.Alignment = StringAlignment.Near
		InputStringFormat.LineAlignment = StringAlignment.Center
		' Vertically centred text that is too long for its cell is cut at a word boundary and ends
		' with an ellipsis.
		InputStringFormat.Trimming = StringTrimming.EllipsisWord
		Dim boldFont As New System.Drawing.Font(printVars.printFont, FontStyle.Bold)
		Dim regularFont As New System.Drawing.Font(printVars.printFont, FontStyle.Regular)

		' The first grid row spans the full width and shows the trace's file name in bold.
		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight))
		e.Graphics.DrawString(My.Resources.str_File & ": " & System.IO.Path.GetFileName(printVars.trace.FilePath), boldFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight - 6), InputStringFormat)
		insetY += printVars.cellHeight

		' The company row is outlined across the full width, and the customer cell drawn next is
		' outlined over its right half, which divides the row in two.
		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(0), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + eachColumnWidth, insetY, eachColumnWidth, printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(1), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + eachColumnWidth + 2, insetY + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight - 6), InputStringFormat)
		insetY += printVars.cellHeight

		' From here on, each row is a left cell and a right cell of equal width, and insetY steps
		' down by one cellHeight after each pair.
		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, CInt(eachColumnWidth), printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(2), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + eachColumnWidth, insetY, eachColumnWidth, printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(3), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + eachColumnWidth + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)
		insetY += printVars.cellHeight

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, CInt(eachColumnWidth), printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(4), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + eachColumnWidth, insetY, eachColumnWidth, printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(5), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + eachColumnWidth + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)
		insetY += printVars.cellHeight

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, CInt(eachColumnWidth), printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(6), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + eachColumnWidth, insetY, eachColumnWidth, printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(7), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + eachColumnWidth + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)
		insetY += printVars.cellHeight

		' The version row has three cells: two quarter-width cells for the version and calibration
		' date, then a half-width cell for the test standard.
		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, CInt(col3width), printVars.cellHeight))
		e.Graphics.DrawString(l1, regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, col3width, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + col3width, insetY, col3width, printVars.cellHeight))
		e.Graphics.DrawString(l2, regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + col3width + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + eachColumnWidth, insetY, eachColumnWidth, printVars.cellHeight))
		e.Graphics.DrawString(l3, regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + eachColumnWidth + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)

		insetY += printVars.cellHeight

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, CInt(eachColumnWidth), printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(8), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + eachColumnWidth, insetY, eachColumnWidth, printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(9), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + eachColumnWidth + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)
		insetY += printVars.cellHeight

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, CInt(eachColumnWidth), printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(10), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)

		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left + eachColumnWidth, insetY, eachColumnWidth, printVars.cellHeight))
		e.Graphics.DrawString(headerPropertyList_OTDR(11), regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + eachColumnWidth + 2, insetY + 3, eachColumnWidth, printVars.cellHeight - 6), InputStringFormat)
		insetY += printVars.cellHeight

		' The notes box is three rows tall. With no StringFormat, the notes wrap inside it and are
		' clipped at its edges rather than ending in an ellipsis.
		e.Graphics.DrawRectangle(System.Drawing.Pens.Black, New System.Drawing.Rectangle(e.MarginBounds.Left, insetY, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight * 3))
		e.Graphics.DrawString(OTDR.Graph.PrimaryTrace.Header.Notes, regularFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, insetY + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight * 3))
		' The cursor ends 25 units below the notes box. With cellHeight 20 it moves 60 - 5 + 30 =
		' 85 past the box's top.
		insetY += printVars.cellHeight * 3 - 5

		insetY += 30
		' Only the fonts and the brush created in this method are disposed; printVars.printFont is
		' left for the caller's use.
		regularFont.Dispose()
		boldFont.Dispose()
		brush.Dispose()
		printVars.cursor.Y = insetY
		printVars.printed.header = True
	End Sub

	''' <summary>
	''' Draws the OTDR page footer around the bottom margin line. It takes the file name from
	''' printVars.trace and does not move the cursor.
	''' </summary>
	Public Sub OTDR_PrintFooter_Trend(e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars)
		Dim pageNumString As String = My.Resources.str_Page & ": " & printVars.pageNumber.ToString
		Dim CompanyLeached As String = ""
		Dim width = My.Resources.trendPrintFooterS.Size.Width
		Dim height = My.Resources.trendPrintFooterS.Size.Height
		'draw page number, file name, cert software footer, date printed

		e.Graphics.DrawString(pageNumString, printVars.printFont, Brushes.Black, e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(pageNumString, printVars.printFont, e.MarginBounds.Width).Width), e.MarginBounds.Bottom)
		' Centres the footer image horizontally, with its bottom edge 15 units below the bottom
		' margin. For a 650-wide margin and a 200-wide image, x is Left plus 225.
		e.Graphics.DrawImage(My.Resources.trendPrintFooterS, Convert.ToSingle(e.MarginBounds.Left + ((e.MarginBounds.Right - e.MarginBounds.Left - width) / 2)), e.MarginBounds.Bottom - height + 15, width, height)

		' The file name sits 12 units above the print date, which is drawn on the bottom margin
		' line.
		e.Graphics.DrawString(My.Resources.str_File & ": " & System.IO.Path.GetFileName(printVars.trace.FilePath), printVars.printFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom - 12)
		e.Graphics.DrawString(My.Resources.str_Printed_on & " " & Date.Now.ToString, printVars.printFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom)
	End Sub

	''' <summary>
	''' Same footer layout as the OTDR version, but it reads the LTS print-state struct and takes
	''' the file name from the loaded LTS file path.
	''' </summary>
	Public Sub LTS_PrintFooter_Trend(e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars_LTS)
		Dim pageNumString As String = My.Resources.str_Page & ": " & printVars.pageNumber.ToString
		Dim CompanyLeached As String = ""
		Dim width = My.Resources.trendPrintFooterS.Size.Width
		Dim height = My.Resources.trendPrintFooterS.Size.Height
		'draw page number, file name, cert software footer, date printed

		e.Graphics.DrawString(pageNumString, printVars.printFont, Brushes.Black, e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(pageNumString, printVars.printFont, e.MarginBounds.Width).Width), e.MarginBounds.Bottom)
		e.Graphics.DrawImage(My.Resources.trendPrintFooterS, Convert.ToSingle(e.MarginBounds.Left + ((e.MarginBounds.Right - e.MarginBounds.Left - width) / 2)), e.MarginBounds.Bottom - height + 15, width, height)

		e.Graphics.DrawString(My.Resources.str_File & ": " & System.IO.Path.GetFileName(printVars.file.LoadedFilePath), printVars.printFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom - 12)
		e.Graphics.DrawString(My.Resources.str_Printed_on & " " & Date.Now.ToString, printVars.printFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Bottom)
	End Sub

#End Region

End Class
