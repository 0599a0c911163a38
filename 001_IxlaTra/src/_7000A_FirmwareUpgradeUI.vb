''' <summary>
''' The 7000A firmware update window: the user chooses a firmware image and it is sent to the
''' connected instrument, framed as TorvaRia's SendFirmwareImage frames one (code 0x20, a checksum
''' byte, then &H40000 image bytes in 1056-byte blocks). The instrument answers "K" (75) when the
''' checksum agrees, as it acknowledges each file of UploadResourcesUI. The outcome is left in
''' ClosingMessage, which the caller shows once the window closes; an empty message shows nothing.
''' </summary>
Public Class _7000A_FirmwareUpgradeUI
    Inherits System.Windows.Forms.Form
    Public ClosingMessage As String = ""
    Friend WithEvents Button_Upgrade As New Button With {.Text = "Upgrade...", .Location = New Point(12, 50), .Size = New Size(120, 25)}
    Friend ProgressBar_Image As New ProgressBar With {.Location = New Point(12, 86), .Size = New Size(336, 20)}
    Friend OpenFileDialog1 As New OpenFileDialog With {.Filter = "Firmware image|*.bin|All files|*.*"}

    Public Sub New()
        Text = "Firmware Upgrade"
        ClientSize = New Size(360, 118)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(New Label With {.Text = "Choose a firmware image to send to the connected instrument.", .Location = New Point(12, 12), .Size = New Size(336, 32)})
        Controls.Add(Button_Upgrade)
        Controls.Add(ProgressBar_Image)
    End Sub

    Private Sub Button_Upgrade_Click(sender As Object, e As EventArgs) Handles Button_Upgrade.Click
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        If Not frmMain.Connection.Connected OrElse frmMain.SerialPort1 Is Nothing OrElse frmMain.SerialPort1.IsOpen = False Then
            ClosingMessage = "No instrument is connected. The firmware was not sent."
            Me.Close()
            Return
        End If

        ' A shorter file is padded with zeros and a longer one is cut, as the instrument takes
        ' exactly &H40000 bytes.
        Dim image() As Byte = System.IO.File.ReadAllBytes(OpenFileDialog1.FileName)
        ReDim Preserve image(&H3FFFF)
        Dim crc As Byte = 0
        For Each b As Byte In image
            crc = CByte((CInt(crc) + b) And &HFF)
        Next
        crc = CByte(((crc Xor &HFF) + 1) And &HFF) ' the two's complement, as TorvaRia's CalculateFileCRC: image and checksum add to 0

        Button_Upgrade.Enabled = False
        ProgressBar_Image.Maximum = image.Length
        ' The connection manager is paused so it does not take the instrument's answer.
        frmMain.ConnectionManagerThread.Suspend()
        frmMain.SerialPort1.DiscardInBuffer()
        frmMain.SerialPort1.Write(New Byte() {&H20, crc}, 0, 2)
        For offset As Integer = 0 To image.Length - 1 Step 1056
            frmMain.SerialPort1.Write(image, offset, Math.Min(1056, image.Length - offset))
            ProgressBar_Image.Value = Math.Min(image.Length, offset + 1056)
            Application.DoEvents()
        Next

        While frmMain.SerialPort1.BytesToRead = 0
            Application.DoEvents()
        End While
        If frmMain.SerialPort1.ReadByte() = 75 Then
            ClosingMessage = "The firmware image was sent and accepted. Please restart the instrument."
        Else
            ClosingMessage = "The instrument rejected the firmware image (checksum error). Please try again."
        End If
        frmMain.ConnectionManagerThread.Resume()
        Me.Close()
    End Sub
End Class
