' The Connect button's job (the instrument's remote front panel), with the instrument helpers of
' InstrumentTests.vb.
Partial Public Class InstrumentTests

    ''' <summary>A control of the panel (TorvaRia's Main) by name.</summary>
    Private Function PanelCtl(panel As TorvaRia.Main, name As String) As Object
        ' Reads a non-public instance property of TorvaRia.Main by reflection, on the UI thread
        ' through app.Run, so tests can reach the panel's controls.
        Return app.Run(Function() GetType(TorvaRia.Main).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(panel))
    End Function

    <Fact>
    Public Sub ConnectOpensThe7000APanelOnTheInstrumentsPortAndClosingItConnectsAgain()
        Plug("7000a", "FTE-7000-A (OTDR)")
        app.ClickToolBarButton(app.Form.TSB_Connect)
        ' Single throws unless exactly one such panel is open, so the test also checks that one
        ' click opens one panel.
        Dim panel As frmOTR700VI = app.Run(Function() Application.OpenForms.OfType(Of frmOTR700VI).Single())
        ' While the panel holds the link, the main window's status starts with Disconnected.
        Assert.StartsWith("Disconnected|", Status())
        ' The stand-in's trace and events, over the remote-panel protocol.
        ProgramHarness.WaitFor(Function() PanelCtl(panel, "Range_Label").Text = "Range: 64km" AndAlso PanelCtl(panel, "Graph").GraphPane.CurveList.Count > 0)
        Dim trace As ZedGraph.IPointList = PanelCtl(panel, "Graph").GraphPane.CurveList(0).Points
        ' The trace has 240 points and falls from point 10 to point 200.
        Assert.Equal(240, trace.Count)
        Assert.True(trace(10).Y > trace(200).Y)
        ' Column 2 of the first event row gives the event's distance in km with four decimals.
        ProgramHarness.WaitFor(Function() PanelCtl(panel, "EventTable").Rows(0).Cells(2).Value = "1.2500 Km")
        app.Run(Sub() panel.Close())
        ' After the panel closes, the main window reconnects; this wait allows 40 seconds, not the
        ' default 20.
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("PC is closing the port") AndAlso ShowsConnected() AndAlso Status().EndsWith("FTE-7000-A (OTDR)") AndAlso inst.Link.Connected, 40)
    End Sub

    <Fact>
    Public Sub ConnectOpensThe8100PanelAgainOnceItWasClosed()
        Plug("8100", "FTE-8100 (OSA)")
        ' Round i expects i closes but i + 1 connections, since the first connection comes before
        ' any panel opens: round 1 waits for 1 and 2.
        For i As Integer = 1 To 2
            app.ClickToolBarButton(app.Form.TSB_Connect)
            Dim panel As frm8100VI = app.Run(Function() Application.OpenForms.OfType(Of frm8100VI).Single())
            ProgramHarness.WaitFor(Function() PanelCtl(panel, "Graph").GraphPane.CurveList.Count > 0)
            app.Run(Sub() panel.Close())
            ProgramHarness.WaitFor(Function() Times("PC is closing the port") = i AndAlso Times("PC connected") = i + 1 AndAlso ShowsConnected() AndAlso app.Run(Function() app.Form.SerialPort1?.IsOpen), 40)
        Next
    End Sub

End Class
