Public Class PrintClass
  Inherits System.Drawing.Printing.PrintDocument

  ' Declare variables used when printing.
  Public ImageToPrint As Image

  Public Sub New()
    ImageToPrint = Nothing
  End Sub

  Public Sub New(ByVal img As Image)
    ImageToPrint = img
  End Sub

  ' Overrides the System.Drawing.Printing.PrintDocument OnPrintPage method.
  ' The PrintPage event is raised for each page to be printed.
  Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

    ' Returning before MyBase.OnPrintPage also means PrintPage event handlers are not raised.
    If ImageToPrint Is Nothing Then
      Exit Sub
    End If

    MyBase.OnPrintPage(e)

    Dim MarginLeft, MarginRight, MarginTop, MarginBottom, ReqPrintHeight, ReqPrintWidth

    ' Sets the Printer
    PrinterSettings.PrinterName = "CutePDF Writer"

    ' Get printer margins from the page settings
    DefaultPageSettings.Landscape = True

        ' Margins and paper size are in hundredths of an inch.
        MarginLeft = DefaultPageSettings.Margins.Left
        MarginRight = DefaultPageSettings.Margins.Right
        MarginTop = DefaultPageSettings.Margins.Top
        MarginBottom = DefaultPageSettings.Margins.Bottom

    ' Calculate the required image margins for print
    ReqPrintHeight = DefaultPageSettings.PaperSize.Height - MarginTop - MarginBottom
    ReqPrintWidth = DefaultPageSettings.PaperSize.Width - MarginLeft - MarginRight

    ' A copy is turned, so the caller's image stays as it is for the next print.
    Using Turned As Image = CType(ImageToPrint.Clone(), Image)
      Turned.RotateFlip(RotateFlipType.Rotate90FlipNone)

      ' The image is stretched to fill the area inside the margins.
      e.Graphics.DrawImage(Turned, MarginLeft, MarginTop, ReqPrintWidth, ReqPrintHeight)
    End Using

    e.HasMorePages = False

  End Sub

End Class
