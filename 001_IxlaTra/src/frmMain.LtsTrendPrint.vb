Imports ZedGraph
Imports core = IxlaTra.frmMain.CoreCommands
Imports MyToolbox
Imports System.IO.Ports
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports Ionic.Zip
Partial Public Class frmMain
    Inherits Form

#Region "Variables"
#End Region

#Region "Reports"
    Public Sub LTS_PrintMeasurements_Trend(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars_LTS)
        'Set the X to the same as the start of the margin
        printVars.cursor.X = e.MarginBounds.Left

        'Write the title
        Dim brush As New SolidBrush(Color.FromArgb(20, 60, 144))
        e.Graphics.DrawString(My.Resources.Resources.str_Power_Meter_Measurements, printVars.subtitleFont, brush, printVars.cursor.X, printVars.cursor.Y)

        'Set the cursor under the title
        printVars.cursor.Y += 30

        'Draw a line to seperate the image and text 
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y, e.MarginBounds.Right, printVars.cursor.Y)

        'Set the cursor Y under the line
        printVars.cursor.Y += 20

        'Now start printing the Measurements
        Dim cellWidth As Integer = 100
        Dim cellHeight As Integer

        '''' Absolute Power: 
        '''' Shows the power in dBm
        '''' In other words, the true value the power meter is measuring
        '''' Relative Power:
        '''' Shows the power in dB
        '''' In other words, the Absolute Power minus the Reference. 
        '''' The relative power is the average loss between your launches and receive fibers. 
        '''' Example, relative power of 2.2 dB at 1490 nm does not mean the power in your launch cord
        '''' is -2.2 dBm. It simply means your combined connector and splice loss in that system is 2.2 dB at 1490 nm
        '''' Reference:
        '''' If you are using the setup screen, this will be the same value as the Test Launch. 
        '''' This is the power in dBm that the power meter will use as a comparison against the Absolute Power 
        '''' to show the Relative Power

        cellHeight = (e.Graphics.MeasureString("0123456789", printVars.printFont, e.MarginBounds.Width).Height + 7)

        Dim x0 As Integer = printVars.cursor.X
        Dim x1 As Integer = x0 + cellWidth
        Dim x2 As Integer = x1 + cellWidth
        Dim x3 As Integer = x2 + cellWidth
        Dim x4 As Integer = x3 + cellWidth

        Dim y0 As Integer = printVars.cursor.Y
        Dim y1 As Integer = y0 + cellHeight
        Dim y2 As Integer = y1 + cellHeight
        Dim y3 As Integer = y2 + cellHeight
        Dim y4 As Integer = y3 + cellHeight
        Dim y5 As Integer = y4 + cellHeight
        Dim y6 As Integer = y5 + cellHeight
        Dim y7 As Integer = y6 + cellHeight

        'Fill the header cell in grey
        e.Graphics.FillRectangle(Brushes.LightGray, x0, y0, (x4 - x0), cellHeight)
        e.Graphics.FillRectangle(Brushes.LightGray, x0, y0, cellWidth, (y7 - y0))

        'Draw enclosing outline
        e.Graphics.DrawRectangle(Pens.Black, x0, y0, (x4 - x0), (y7 - y0))

        'Draw row dividers
        e.Graphics.DrawLine(Pens.Black, x0, y1, x4, y1) 'Header
        e.Graphics.DrawLine(Pens.Black, x0, y2, x4, y2) '850
        e.Graphics.DrawLine(Pens.Black, x0, y3, x4, y3) '1300
        e.Graphics.DrawLine(Pens.Black, x0, y4, x4, y4) '1310
        e.Graphics.DrawLine(Pens.Black, x0, y5, x4, y5) '1490
        e.Graphics.DrawLine(Pens.Black, x0, y6, x4, y6) '1550

        'Draw the column dividers
        e.Graphics.DrawLine(Pens.Black, x1, y0, x1, y7)
        e.Graphics.DrawLine(Pens.Black, x2, y0, x2, y7)
        e.Graphics.DrawLine(Pens.Black, x3, y0, x3, y7)

        'Draw the headers
        Dim sF As New StringFormat
        sF.Alignment = StringAlignment.Center
        sF.LineAlignment = StringAlignment.Center
        sF.Trimming = StringTrimming.EllipsisWord

        Dim myFont As New Font(printVars.printFont, FontStyle.Bold)
        Dim myFont2 As New Font(printVars.printFont, FontStyle.Regular)

        e.Graphics.DrawString("Wavelength", myFont, Brushes.Black, New RectangleF(x0 + 2, y0 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("Absolute", myFont, Brushes.Black, New RectangleF(x1 + 2, y0 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("Relative", myFont, Brushes.Black, New RectangleF(x2 + 2, y0 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("Reference", myFont, Brushes.Black, New RectangleF(x3 + 2, y0 + 3, cellWidth, cellHeight - 5), sF)

        e.Graphics.DrawString("850", myFont, Brushes.Black, New RectangleF(x0 + 2, y1 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("1300", myFont, Brushes.Black, New RectangleF(x0 + 2, y2 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("1310", myFont, Brushes.Black, New RectangleF(x0 + 2, y3 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("1490", myFont, Brushes.Black, New RectangleF(x0 + 2, y4 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("1550", myFont, Brushes.Black, New RectangleF(x0 + 2, y5 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString("1625", myFont, Brushes.Black, New RectangleF(x0 + 2, y6 + 3, cellWidth, cellHeight - 5), sF)

        'Draw the measurement values (850nm)
        Dim absP As String = ""
        Dim relP As String = ""
        Dim ref As String = ""
        For Each val As LTS.LTS_Row In printVars.file.measurements
            If val.wavelength = 850 Then
                absP = val.value.ToString & " dBm"
                relP = val.relative.ToString("F3") & " dB"
                ref = val.reference.ToString & " dBm"
            End If
        Next
        e.Graphics.DrawString(absP, myFont2, Brushes.Black, New RectangleF(x1 + 2, y1 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(relP, myFont2, Brushes.Black, New RectangleF(x2 + 2, y1 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(ref, myFont2, Brushes.Black, New RectangleF(x3 + 2, y1 + 3, cellWidth, cellHeight - 5), sF)

        'Draw the measurement values (1300nm)
        absP = ""
        relP = ""
        ref = ""
        For Each val As LTS.LTS_Row In printVars.file.measurements
            If val.wavelength = 1300 Then
                absP = val.value.ToString & " dBm"
                relP = val.relative.ToString("F3") & " dB"
                ref = val.reference.ToString & " dBm"
            End If
        Next
        e.Graphics.DrawString(absP, myFont2, Brushes.Black, New RectangleF(x1 + 2, y2 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(relP, myFont2, Brushes.Black, New RectangleF(x2 + 2, y2 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(ref, myFont2, Brushes.Black, New RectangleF(x3 + 2, y2 + 3, cellWidth, cellHeight - 5), sF)

        'Draw the measurement values (1310nm)
        absP = ""
        relP = ""
        ref = ""
        For Each val As LTS.LTS_Row In printVars.file.measurements
            If val.wavelength = 1310 Then
                absP = val.value.ToString & " dBm"
                relP = val.relative.ToString("F3") & " dB"
                ref = val.reference.ToString & " dBm"
            End If
        Next
        e.Graphics.DrawString(absP, myFont2, Brushes.Black, New RectangleF(x1 + 2, y3 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(relP, myFont2, Brushes.Black, New RectangleF(x2 + 2, y3 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(ref, myFont2, Brushes.Black, New RectangleF(x3 + 2, y3 + 3, cellWidth, cellHeight - 5), sF)

        'Draw the measurement values (1490nm)
        absP = ""
        relP = ""
        ref = ""
        For Each val As LTS.LTS_Row In printVars.file.measurements
            If val.wavelength = 1490 Then
                absP = val.value.ToString & " dBm"
                relP = val.relative.ToString("F3") & " dB"
                ref = val.reference.ToString & " dBm"
            End If
        Next
        e.Graphics.DrawString(absP, myFont2, Brushes.Black, New RectangleF(x1 + 2, y4 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(relP, myFont2, Brushes.Black, New RectangleF(x2 + 2, y4 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(ref, myFont2, Brushes.Black, New RectangleF(x3 + 2, y4 + 3, cellWidth, cellHeight - 5), sF)

        'Draw the measurement values (1550nm)
        absP = ""
        relP = ""
        ref = ""
        For Each val As LTS.LTS_Row In printVars.file.measurements
            If val.wavelength = 1550 Then
                absP = val.value.ToString & " dBm"
                relP = val.relative.ToString("F3") & " dB"
                ref = val.reference.ToString & " dBm"
            End If
        Next
        e.Graphics.DrawString(absP, myFont2, Brushes.Black, New RectangleF(x1 + 2, y5 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(relP, myFont2, Brushes.Black, New RectangleF(x2 + 2, y5 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(ref, myFont2, Brushes.Black, New RectangleF(x3 + 2, y5 + 3, cellWidth, cellHeight - 5), sF)

        'Draw the measurement values (1625nm)
        absP = ""
        relP = ""
        ref = ""
        For Each val As LTS.LTS_Row In printVars.file.measurements
            If val.wavelength = 1625 Then
                absP = val.value.ToString & " dBm"
                relP = val.relative.ToString("F3") & " dB"
                ref = val.reference.ToString & " dBm"
            End If
        Next
        e.Graphics.DrawString(absP, myFont2, Brushes.Black, New RectangleF(x1 + 2, y6 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(relP, myFont2, Brushes.Black, New RectangleF(x2 + 2, y6 + 3, cellWidth, cellHeight - 5), sF)
        e.Graphics.DrawString(ref, myFont2, Brushes.Black, New RectangleF(x3 + 2, y6 + 3, cellWidth, cellHeight - 5), sF)

        myFont.Dispose()
        myFont2.Dispose()
        brush.Dispose()

    End Sub
    Public Sub LTS_PrintImages_Trend(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars_LTS)
        Dim connectorImg1 As Image = printVars.file.getImage1()
        Dim connectorImg2 As Image = printVars.file.getImage2()

        If connectorImg1 Is Nothing And connectorImg2 Is Nothing Then
            Exit Sub
        End If

        'Set the X to the same as the start of the margin
        printVars.cursor.X = e.MarginBounds.Left

        'Write the title
        Dim subT As New SolidBrush(Color.FromArgb(20, 60, 144))
        e.Graphics.DrawString("Connector Images", printVars.subtitleFont, subT, printVars.cursor.X, printVars.cursor.Y)
        subT.Dispose()

        'Set the cursor under the title
        printVars.cursor.Y += 30

        'Draw a line to seperate the image and text 
        e.Graphics.DrawLine(Pens.Black, e.MarginBounds.Left, printVars.cursor.Y, e.MarginBounds.Right, printVars.cursor.Y)

        'Set the cursor Y under the line
        printVars.cursor.Y += 20

        'Draw the images
        If Not connectorImg1 Is Nothing Then
            e.Graphics.DrawString(printVars.file.HeaderInfo.Image1Label, printVars.boldFont, Brushes.Black, printVars.cursor.X, printVars.cursor.Y)
            printVars.cursor.Y += 20
            e.Graphics.DrawImage(connectorImg1, printVars.cursor.X, printVars.cursor.Y, 240, 200)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(printVars.cursor.X, printVars.cursor.Y, 240, 200))
            printVars.cursor.X += 290
            printVars.cursor.Y -= 20
        End If

        If Not connectorImg2 Is Nothing Then
            e.Graphics.DrawString(printVars.file.HeaderInfo.Image2Label, printVars.boldFont, Brushes.Black, printVars.cursor.X, printVars.cursor.Y)
            printVars.cursor.Y += 20
            e.Graphics.DrawImage(connectorImg2, printVars.cursor.X, printVars.cursor.Y, 240, 200)
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(printVars.cursor.X, printVars.cursor.Y, 240, 200))

            'Update the cursor for the next page section
            printVars.cursor.X = e.MarginBounds.Left
            printVars.cursor.Y -= 20
        End If

        printVars.cursor.Y += 250

    End Sub
    Public Sub LTS_PrintHeader_Trend(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef printVars As Struct_PrintVars_LTS)
        Dim x As Integer = e.MarginBounds.Left
        Dim y As Integer = e.MarginBounds.Top
        Dim cellSeparator As Double = (e.MarginBounds.Right - e.MarginBounds.Left) / 2
        Dim cellSeparator4 As Double = (e.MarginBounds.Right - e.MarginBounds.Left) / 4 'For the bottom row of the table with 4 cells

        'I need to add the footer to the top
        Dim strFileName As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "PriteNor v2", "Logo", "logo")

        If System.IO.File.Exists(strFileName) = True Then
            Try
                Using bm As Bitmap = New Bitmap(strFileName)

                Dim theWidth As Object = bm.Width
                Dim theHeight As Object = bm.Height

                Dim theRatio As Double = (theWidth / theHeight)

                theHeight = 30
                theWidth = Convert.ToInt32(30 * theRatio)

                e.Graphics.DrawImage(bm, e.MarginBounds.Left, e.MarginBounds.Top, theWidth, theHeight)
                End Using
            Catch ex As Exception
                Dim footerWidth As Object = My.Resources.trendPrintFooterS.Size.Width
                Dim footerHeight As Object = My.Resources.trendPrintFooterS.Size.Height
                e.Graphics.DrawImage(My.Resources.trendPrintFooterS, e.MarginBounds.Left, e.MarginBounds.Top, footerWidth, footerHeight)
            End Try
        Else
            Dim footerWidth As Object = My.Resources.trendPrintFooterS.Size.Width
            Dim footerHeight As Object = My.Resources.trendPrintFooterS.Size.Height
            e.Graphics.DrawImage(My.Resources.trendPrintFooterS, e.MarginBounds.Left, e.MarginBounds.Top, footerWidth, footerHeight)
        End If

        y += 60

        'First thing to print out is the table with the header info in it
        'I will print the information that isn't needed in the table and instead in the
        'footer maybe. Just to increase space for information that has to be shown like
        'dates and locations. For header info we need:
        'Company Name
        'Customer
        'Test Date
        'Operator
        'Fiber Type
        'Cable Type
        'Cable ID
        'Location From
        'Fiber ID
        'Location To

        'So lets make a table. Job ID doesn't matter as long as you have a company name which 
        'most agencies make up a different server system ID for companies.. so we don't need it.

        Dim tablecontent(11) As String '12 rows
        tablecontent(0) = "Company Name: " & printVars.file.HeaderInfo.Company
        tablecontent(1) = "Customer: " & printVars.file.HeaderInfo.Customer

        tablecontent(2) = "Test Date: " & printVars.file.HeaderInfo.TestDate
        tablecontent(3) = "Operator: " & printVars.file.HeaderInfo._Operator
        tablecontent(5) = "Fiber Type: " & printVars.file.HeaderInfo.FiberType
        tablecontent(7) = "Cable Type: " & printVars.file.HeaderInfo.CableType
        tablecontent(8) = "Cable ID: " & printVars.file.HeaderInfo.CableID
        tablecontent(9) = "Location From: " & printVars.file.HeaderInfo.LocationFrom
        tablecontent(10) = "Fiber ID: " & printVars.file.HeaderInfo.FiberID
        tablecontent(11) = "Location To: " & printVars.file.HeaderInfo.LocationTo

        Dim notes As String = printVars.file.HeaderInfo.Notes

        Dim brush As New SolidBrush(Color.FromArgb(20, 60, 144))
        e.Graphics.DrawString("PM Certification Report - " & Path.GetFileName(printVars.file.LoadedFilePath), printVars.subtitleFont, brush, x, y)
        brush.Dispose()

        y += 30

        'Find the height of the uuhhhh height
        printVars.cellHeight = (e.Graphics.MeasureString(tablecontent(0), printVars.printFont, e.MarginBounds.Width).Height + 7)

        Dim sF As New StringFormat
        sF.Alignment = StringAlignment.Near
        sF.LineAlignment = StringAlignment.Center
        sF.Trimming = StringTrimming.EllipsisWord

        'First Row (1 cell)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, y, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight))

        Dim cellFont As New Font(printVars.printFont, FontStyle.Regular)
        e.Graphics.DrawString(tablecontent(0), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, y + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight - 6), sF)
        y += printVars.cellHeight 'Set up for next row
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, y, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight))

        e.Graphics.DrawString(tablecontent(1), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, y + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight - 6), sF)
        y += printVars.cellHeight 'Set up for next row
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(2), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + cellSeparator, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(3), cellFont, Brushes.Black, New RectangleF((e.MarginBounds.Left + cellSeparator) + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)
        y += printVars.cellHeight 'Set up for next row

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(5), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + cellSeparator, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(7), cellFont, Brushes.Black, New RectangleF((e.MarginBounds.Left + cellSeparator) + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)
        y += printVars.cellHeight 'Set up for next row

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(8), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + cellSeparator, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(9), cellFont, Brushes.Black, New RectangleF((e.MarginBounds.Left + cellSeparator) + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)
        y += printVars.cellHeight 'Set up for next row

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(10), cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + cellSeparator, y, cellSeparator, printVars.cellHeight))
        e.Graphics.DrawString(tablecontent(11), cellFont, Brushes.Black, New RectangleF((e.MarginBounds.Left + cellSeparator) + 2, y + 3, cellSeparator, printVars.cellHeight - 6), sF)
        y += printVars.cellHeight 'Set up for next row

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, y, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight * 4))
        e.Graphics.DrawString(notes, cellFont, Brushes.Black, New RectangleF(e.MarginBounds.Left + 2, y + 3, e.MarginBounds.Right - e.MarginBounds.Left, printVars.cellHeight * 4))
        y += printVars.cellHeight * 4

        y += 30 'sets the cursor below where report generated on

        'Set the startpoint for next page
        printVars.cursor.Y = y

        'set that this has been printed
        printVars.printed.header = True
        cellFont.Dispose()
    End Sub

#End Region

#Region "Downloading files"
    Public Sub Download5000ALTSFile()
        'Make the tooltip here
        Invoke(New UpdateConnectionToolTip_Delegate2(AddressOf UpdateConnectionToolTip2), New Object() {"Downloading LTS file", TSB_ConnectionStatus.Bounds.X, TSB_ConnectionStatus.Bounds.Y + 30, 60000})

        'Get the default directory
        Dim fileGuess As String = My.Settings.FileDirectory
        Const fileExt As String = ".lts"

        'Get the filename (null terminated string - up to 255 characters)
        'The format is [File Length - 4 bytes][File - x Bytes]
        'Get the length
        Dim length As Integer
        Dim byteName(1) As Byte
        Dim id As Integer

        length = SerialPortData.Read(0)
        SerialPortData.Remove(0, 0)

        Array.Resize(byteName, length)

        While (SerialPortData.GetWriteIndex < length + 4) 'does not have file name and length and length of 4 bytes
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        'Read the filename.. 
        'For the files name
        Dim b As Byte
        For id = 0 To length - 1 'For x amount of times (as specified by the length
            'Get the value from the serial port
            b = SerialPortData.Read(id)

            'Error checking
            If b = 0 Then 'This means the end of the string
                Exit For
            Else
                byteName(id) = b
            End If
        Next
        SerialPortData.Remove(0, (length - 1)) 'remove the file name
        length = id

        'Now get the image length
        Dim imgLength As Int32

        imgLength = SerialPortData.Read(0)
        imgLength = imgLength << 8
        imgLength = imgLength Or SerialPortData.Read(1)
        imgLength = imgLength << 8
        imgLength = imgLength Or SerialPortData.Read(2)
        imgLength = imgLength << 8
        imgLength = imgLength Or SerialPortData.Read(3)


        SerialPortData.Remove(0, 3)

        'Define our byte array
        Dim imgBuf(1) As Byte

        Array.Resize(imgBuf, imgLength)

        While (SerialPortData.GetWriteIndex < imgLength)
            If SerialPort1 Is Nothing Then Exit Sub
            GetNewBytes(False)
            My.Application.DoEvents()
        End While

        For id = 0 To imgLength - 1
            imgBuf(id) = SerialPortData.Read(id) 'get a byte out
        Next
        SerialPortData.Remove(0, (imgLength - 1))

        Array.Resize(byteName, length)
        Dim ltsName As String = Encoding.ASCII.GetString(byteName)

        Dim ltsFN As String = fileGuess & "\" & ltsName & fileExt

        Invoke(New HideConnectionToolTip_Delegate(AddressOf HideConnectionToolTip))
        Try
            Dim baseDir As String = Path.GetFullPath(fileGuess & "\")
            Dim fullPath As String = Path.GetFullPath(ltsFN)
            If Not fullPath.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
                Throw New IOException("Invalid file name: " & ltsName)
            End If
            File.WriteAllBytes(fullPath, imgBuf)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region
End Class
