<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Main joined to one end of a socat pty pair (or to a given port); the test plays the instrument
''' on the other end. Main_Load runs as the program runs it; the port it names (the command line's
''' first argument, here the test assembly) fails to open, so the pty is opened after it. Started
''' (start, or a given port), the window shows and Main_Load opens the port handed to it as
''' PortName and starts COMThread, as at the program's start.
''' </summary>
Public Class Harness
    Implements IDisposable

    Public ReadOnly Form As New Main()
    Public ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), "torvaria-" & Guid.NewGuid().ToString("N"))
    Private socat As Process
    Private peerIn, peerOut As FileStream

    Public Sub New(Optional portPath As String = Nothing, Optional start As Boolean = False)
        If portPath Is Nothing Then
            Directory.CreateDirectory(Dir)
            portPath = Path.Combine(Dir, "pc")
            socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & portPath & " pty,raw,echo=0,link=" & portPath & "-otdr") With {.UseShellExecute = False})
            WaitFor(Function() File.Exists(portPath) AndAlso File.Exists(portPath & "-otdr"))
            peerIn = New FileStream(portPath & "-otdr", FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            peerOut = New FileStream(portPath & "-otdr", FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
        Else
            start = True
        End If
        If start Then
            Form.PortName = portPath
            Form.Show()
            Return
        End If
        Dim handle As IntPtr = Form.Handle
        Try
            Run("Main_Load", Form, EventArgs.Empty)
        Catch ex As TargetInvocationException
        End Try
        Port.PortName = portPath
        Port.Open()
    End Sub

    Public ReadOnly Property Port As IO.Ports.SerialPort
        Get
            Return Ctl("SerialPort1")
        End Get
    End Property

    ''' <summary>A control or field of Main by name, whatever its access.</summary>
    Public Function Ctl(name As String) As Object
        Dim p As PropertyInfo = GetType(Main).GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        If p IsNot Nothing Then Return p.GetValue(Form)
        Return GetType(Main).GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Form)
    End Function

    Public Function Run(name As String, ParamArray args() As Object) As Object
        Return GetType(Main).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form, args)
    End Function

    ''' <summary>Raises a component's own event the way a user would (OnClick, OnKeyDown...).</summary>
    Public Shared Sub Raise(target As Object, method As String, e As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, New Type() {e.GetType()}, Nothing).Invoke(target, New Object() {e})
    End Sub

    Public Sub Send(ParamArray bytes() As Byte)
        peerOut.Write(bytes, 0, bytes.Length)
        peerOut.Flush()
    End Sub

    Public Function Receive(count As Integer) As Byte()
        Dim buffer(count - 1) As Byte, got As Integer
        While got < count
            Dim read = peerIn.ReadAsync(buffer, got, count - got)
            If Not read.Wait(3000) Then Throw New TimeoutException("received " & got & " of " & count & " bytes")
            got += read.Result
        End While
        Return buffer
    End Function

    ''' <summary>Polls as the instrument does and returns the code of the answer.</summary>
    Public Function Poll() As Byte
        Send(1)
        Return Receive(1)(0)
    End Function

    ''' <summary>
    ''' A key pressed on a control, as Mono's message loop hands it on: first to the menu that holds
    ''' the keyboard while it is open, then, unless that menu took it, to the control's window.
    ''' </summary>
    Public Shared Sub Press(key As Keys, target As Control, Optional menu As ToolStrip = Nothing)
        Dim m As Message = Message.Create(target.Handle, &H100, New IntPtr(key), IntPtr.Zero)
        If menu IsNot Nothing AndAlso menu.PreProcessControlMessage(m) = PreProcessControlState.MessageProcessed Then Return
        GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {m})
    End Sub

    ''' <summary>Sends a packet and dispatches it on a thread of its own, as the COM thread does.</summary>
    Public Sub Push(ParamArray bytes() As Byte)
        Send(bytes)
        WaitFor(Function() Port.BytesToRead >= bytes.Length)
        Dim reader As New Threading.Thread(Sub() Run("CommThread_ReadCommand"))
        reader.Start()
        WaitFor(Function() Not reader.IsAlive)
    End Sub

    ''' <summary>Pumps the UI (Invoke from the COM thread needs it) until done() or the timeout.</summary>
    Public Shared Sub WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 10)
        Dim until As DateTime = DateTime.Now.AddSeconds(seconds)
        While Not done()
            If DateTime.Now > until Then Throw New TimeoutException()
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
    End Sub

    ''' <summary>U16 values, high byte first.</summary>
    Public Shared Function U16(ParamArray values() As Integer) As Byte()
        Dim b As New List(Of Byte)
        For Each v As Integer In values
            b.Add(CByte(v >> 8)) : b.Add(CByte(v And &HFF))
        Next
        Return b.ToArray()
    End Function

    Public Shared Function Cat(ParamArray parts() As Object) As Byte()
        Dim b As New List(Of Byte)
        For Each part As Object In parts
            If TypeOf part Is Byte() Then b.AddRange(DirectCast(part, Byte())) Else b.Add(CByte(part))
        Next
        Return b.ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A started COMThread that was never told to close would poll the closed port for good.
        If Form.COMThread IsNot Nothing Then Form.COMThread.Abort()
        If Port.IsOpen Then Port.Close()
        If socat IsNot Nothing Then socat.Kill()
        If peerIn IsNot Nothing Then peerIn.Dispose() : peerOut.Dispose()
        Form.Dispose()
        If Directory.Exists(Dir) Then Directory.Delete(Dir, True)
    End Sub
End Class
