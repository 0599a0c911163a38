' Stands in for the OTDR instrument (a device that is not rebuilt here): a console program that makes
' a virtual serial port with socat, simulates a fiber and an OTDR (Fiber.vb) and speaks the
' instrument's link protocol on the port (TorvaRiaLink.vb, what TorvaRia expects).
'   mono OtdrStandIn.exe PORT [MODEL]
'   mono OtdrStandIn.exe write-sor DIR   (writes sample .sor files, SorWriter.vb)
'   mono OtdrStandIn.exe write-osa DIR   (writes DWDM and CWDM .osa records, OsaWriter.vb)
'   mono OtdrStandIn.exe write-lts DIR   (writes binary .lts tests, LtsWriter.vb)
' PORT is the path the PC program opens (a symlink socat makes). MODEL picks the link protocol:
' "torvaria" (the default) is TorvaRia's; 7000a, 7500, 7500a, 8100 and scope speak IxlaTra's as that
' instrument (IxlaTraLink.vb, whose console words are its pushes). The operator types words at the console: help, status, quit.

Module Program

    Function Main(args() As String) As Integer
        If args.Length = 2 AndAlso args(0) = "write-sor" Then Return SorWriter.WriteSamples(args(1))
        If args.Length = 2 AndAlso args(0) = "write-osa" Then OsaWriter.WriteFiles(args(1), 3).ForEach(AddressOf Console.WriteLine) : Return 0
        If args.Length = 2 AndAlso args(0) = "write-lts" Then LtsWriter.WriteFiles(args(1), 4).ForEach(AddressOf Console.WriteLine) : Return 0
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: mono OtdrStandIn.exe PORT [MODEL]   (MODEL: torvaria, 7000a, 7500, 7500a, 8100, scope)")
            Return 2
        End If
        Dim model As String = If(args.Length > 1, args(1).ToLowerInvariant(), "torvaria")
        If IxlaTraLink.Models.ContainsKey(model) Then Return IxlaTraLink.RunConsole(args(0), model)
        If model <> "torvaria" Then
            Console.Error.WriteLine("unknown model " & args(1))
            Return 2
        End If

        Using port As New VirtualPort(args(0))
            port.Open()
            AddHandler Console.CancelKeyPress, Sub(s, e) port.Dispose()
            Dim otdr As New Otdr(New Fiber())
            Dim link As New TorvaRiaLink(port, otdr, Console.Out)
            Dim worker As New Thread(AddressOf link.Run)
            worker.IsBackground = True
            worker.Start()
            Console.WriteLine("OTDR stand-in ready: the PC opens {0} (type help)", port.PcPath)
            Do
                Dim line As String = Console.ReadLine()
                If line Is Nothing Then
                    ' No console (stdin closed): run until killed.
                    worker.Join()
                    Exit Do
                End If
                Select Case line.Trim().ToLowerInvariant()
                    Case "" 
                    Case "help" : Console.WriteLine("words: help, status, quit")
                    Case "status"
                        SyncLock otdr
                            Console.WriteLine(link.Status())
                        End SyncLock
                    Case "quit", "exit"
                        link.Stopping = True
                        worker.Join(2000)
                        Exit Do
                    Case Else : Console.WriteLine("unknown word: " & line.Trim() & " (type help)")
                End Select
            Loop
        End Using
        Return 0
    End Function

End Module
