Imports System.Reflection
Imports IxlaTra

' The Connect button's job (the instrument's remote front panel), with the instrument helpers of
' InstrumentTests.vb.
Partial Public Class InstrumentTests

    ''' <summary>A control of the panel (TorvaRia's Main) by name.</summary>
    Private Function PanelCtl(panel As TorvaRia.Main, name As String) As Object
        Return app.Run(Function() GetType(TorvaRia.Main).GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(panel))
    End Function

    <Fact>
    Public Sub ConnectOpensThe7000APanelOnTheInstrumentsPortAndClosingItConnectsAgain()
        Plug("7000a", "FTE-7000-A (OTDR)")
        ' A click on the toolbar button (Mono's PerformClick does not reach the strip's ItemClicked).
        app.Run(Sub() GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app.Form.MainToolStrip, {New ToolStripItemClickedEventArgs(app.Form.TSB_Connect)}))
        Dim panel As frmOTR700VI = app.Run(Function() Application.OpenForms.OfType(Of frmOTR700VI).Single())
        Assert.StartsWith("Disconnected|", Status())
        ' The stand-in's trace and events, over the remote-panel protocol.
        ProgramHarness.WaitFor(Function() PanelCtl(panel, "Range_Label").Text = "Range: 64km" AndAlso PanelCtl(panel, "Graph").GraphPane.CurveList.Count > 0)
        Dim trace As ZedGraph.IPointList = PanelCtl(panel, "Graph").GraphPane.CurveList(0).Points
        Assert.Equal(240, trace.Count)
        Assert.True(trace(10).Y > trace(200).Y)
        ProgramHarness.WaitFor(Function() PanelCtl(panel, "EventTable").Rows(0).Cells(2).Value = "1.2500 Km")
        app.Run(Sub() panel.Close())
        ProgramHarness.WaitFor(Function() inst.Logged.Contains("PC is closing the port") AndAlso Status().StartsWith("Connected|") AndAlso Status().EndsWith("FTE-7000-A (OTDR)") AndAlso inst.Link.Connected, 40)
    End Sub

End Class
