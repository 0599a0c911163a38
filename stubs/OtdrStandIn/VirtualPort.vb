' Stands in for the serial cable between the PC and the instrument: socat makes a pair of linked
' pseudo terminals; the PC opens PcPath, this program talks on the other end, a unique link in the
' temp folder, where no port scan looks (a link beside PcPath, under /dev, is listed as a port).
Imports System.Collections.Concurrent
Imports System.Diagnostics

Public Class VirtualPort
    Implements IDisposable

    Public ReadOnly PcPath As String
    Public ReadOnly InstrumentPath As String
    Private socat As Process
    Private input As FileStream
    Private output As FileStream
    Private ReadOnly inbox As New BlockingCollection(Of Integer)

    Public Sub New(path As String)
        PcPath = System.IO.Path.GetFullPath(path)
        InstrumentPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "otdr-standin-" & Guid.NewGuid().ToString("N"))
    End Sub

    Public Sub Open()
        Dim psi As New ProcessStartInfo("socat", String.Format("-d -d pty,raw,echo=0,link={0} pty,raw,echo=0,link={1}", PcPath, InstrumentPath))
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        socat = Process.Start(psi)
        AddHandler socat.ErrorDataReceived, Sub(s, e) Return
        socat.BeginErrorReadLine()
        Dim waited As Integer = 0
        While Not (File.Exists(PcPath) AndAlso File.Exists(InstrumentPath))
            If socat.HasExited OrElse waited > 10000 Then Throw New IOException("socat did not make " & PcPath)
            Thread.Sleep(20) : waited += 20
        End While
        input = New FileStream(InstrumentPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        output = New FileStream(InstrumentPath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Dim reader As New Thread(AddressOf ReadLoop)
        reader.IsBackground = True
        reader.Start()
    End Sub

    Private Sub ReadLoop()
        Dim buffer(4095) As Byte
        Try
            Do
                Dim n As Integer = input.Read(buffer, 0, buffer.Length)
                If n <= 0 Then Thread.Sleep(10)
                For i As Integer = 0 To n - 1
                    inbox.Add(buffer(i))
                Next
            Loop
        Catch ex As Exception
            ' the port was closed
        End Try
    End Sub

    ''' <summary>The next byte from the PC, or -1 after timeoutMs without one.</summary>
    Public Function ReadByte(timeoutMs As Integer) As Integer
        Dim b As Integer
        If inbox.TryTake(b, timeoutMs) Then Return b
        Return -1
    End Function

    ''' <summary>Drops whatever the PC sent that nobody asked for.</summary>
    Public Function Drain() As Integer
        Dim b As Integer, n As Integer
        While inbox.TryTake(b)
            n += 1
        End While
        Return n
    End Function

    Public Sub Write(bytes() As Byte)
        output.Write(bytes, 0, bytes.Length)
        output.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If socat IsNot Nothing AndAlso Not socat.HasExited Then socat.Kill()
        Catch ex As Exception
        End Try
        If input IsNot Nothing Then input.Dispose()
        If output IsNot Nothing Then output.Dispose()
        File.Delete(PcPath)
        File.Delete(InstrumentPath)
    End Sub
End Class
