Imports System


Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Private Sub MToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MToolStripMenuItem.Click
        ' The argument lands in CommandArgs(0) and the other ten slots stay 0. Assigning
        ' NextCommand replaces any command still waiting in it, so two clicks before it is taken
        ' leave only the second. The UI suffix makes the code a UInteger literal, matching
        ' CommandCode.
        NextCommand = New Command(106UI, 500)
    End Sub

    Private Sub KmToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmToolStripMenuItem.Click
        ' This item has the same code as the 500 item, so code 106 items are told apart only by
        ' CommandArgs(0).
        NextCommand = New Command(106UI, 1000)
    End Sub

    Private Sub KmToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmToolStripMenuItem1.Click
        ' From here the values grow by factors of four, then two: 4000, 16000, 64000, 128000,
        ' 256000.
        NextCommand = New Command(106UI, 4000)
    End Sub

    Private Sub KmToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmToolStripMenuItem2.Click
        ' Code 106 sets the distance range and passes the argument unchanged. The items send
        ' 16000, 64000, 128000 and 256000, whatever their numbered names suggest.
        NextCommand = New Command(106UI, 16000)
    End Sub

    Private Sub KmToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmToolStripMenuItem3.Click
        NextCommand = New Command(106UI, 64000)
    End Sub

    Private Sub KmToolStripMenuItem128_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmToolStripMenuItem128.Click
        NextCommand = New Command(106UI, 128000)
    End Sub

    Private Sub KmToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KmToolStripMenuItem4.Click
        NextCommand = New Command(106UI, 256000)
    End Sub

    Private Sub Ns5ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns5ToolStripMenuItem.Click
        ' Code 108 sets the pulse width and carries it in ns.
        NextCommand = New Command(108UI, 5)
    End Sub

    Private Sub Ns10ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns10ToolStripMenuItem1.Click
        NextCommand = New Command(108UI, 10)
    End Sub

    Private Sub Ns30ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns30ToolStripMenuItem2.Click
        NextCommand = New Command(108UI, 30)
    End Sub

    Private Sub Ns100ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns100ToolStripMenuItem3.Click
        NextCommand = New Command(108UI, 100)
    End Sub

    Private Sub Ns300ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns300ToolStripMenuItem4.Click
        NextCommand = New Command(108UI, 300)
    End Sub

    Private Sub Ns1000ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns1000ToolStripMenuItem5.Click
        ' The value 1000 is also sent under code 106. Only the code decides whether it is taken as
        ' a range or a pulse width.
        NextCommand = New Command(108UI, 1000)
    End Sub

    Private Sub Ns3000ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns3000ToolStripMenuItem6.Click
        NextCommand = New Command(108UI, 3000)
    End Sub

    Private Sub Ns10000ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns10000ToolStripMenuItem7.Click
        NextCommand = New Command(108UI, 10000)
    End Sub

    Private Sub Ns20000ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ns20000ToolStripMenuItem8.Click
        ' The largest pulse, 20000, still fits the U16 in which ParseParameters reads the pulse
        ' width back.
        NextCommand = New Command(108UI, 20000)
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WL850.Click
        ' Code 107 carries the wavelength value itself as its argument, from 850 up to 1625.
        NextCommand = New Command(107UI, 850)
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WL1300.Click
        ' 1300 and 1310 are only 10 apart but are separate items, and each sends its exact value.
        NextCommand = New Command(107UI, 1300)
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WL1310.Click
        NextCommand = New Command(107UI, 1310)
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WL1490.Click
        NextCommand = New Command(107UI, 1490)
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WL1550.Click
        NextCommand = New Command(107UI, 1550)
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WL1625.Click
        ' Every wavelength here, up to 1625, fits the U16 that ReadID and ParseParameters use to
        ' read wavelengths.
        NextCommand = New Command(107UI, 1625)
    End Sub

    Private Sub RealTimeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RealTimeToolStripMenuItem.Click
        ' Code 109 takes an index from 1 to 6, not a duration. Reordering these values changes
        ' which acquisition time is sent.
        NextCommand = New Command(109UI, 1)
    End Sub

    Private Sub Short10RTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Short10RTToolStripMenuItem.Click
        ' Values 2 and 3 follow the menu order. They are not the 10 and 1000 that appear in the
        ' item names.
        NextCommand = New Command(109UI, 2)
    End Sub

    Private Sub Long1000RTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Long1000RTToolStripMenuItem.Click
        NextCommand = New Command(109UI, 3)
    End Sub

    Private Sub MinutesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem.Click
        NextCommand = New Command(109UI, 4)
    End Sub

    Private Sub MinutesToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem1.Click
        NextCommand = New Command(109UI, 5)
    End Sub

    Private Sub MinutesToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MinutesToolStripMenuItem2.Click
        ' Index 6 is the last in this menu. The AutoSave sequence also uses code 109, with the
        ' argument 800.
        NextCommand = New Command(109UI, 6)
    End Sub

    Private Sub OffToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem.Click
        ' Off, averaging and analysis use codes 110 to 112 with no argument.
        NextCommand = New Command(110UI)
    End Sub

    Private Sub AverageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AverageToolStripMenuItem.Click
        ' Each code minus 110 gives the LossMode value of the same name: 110 - 110 = 0 is Disabled
        ' for Off, and 111 - 110 = 1 is Average.
        NextCommand = New Command(111UI)
    End Sub

    Private Sub LSAToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LSAToolStripMenuItem.Click
        ' 112 - 110 = 2, the LSA member of LossMode.
        NextCommand = New Command(112UI)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        ' Close raises FormClosing. A form shown non-modally is then disposed, which reaches
        ' Dispose below with disposing True.
        Me.Close()
    End Sub

    Private Sub Range_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Range_Label.Click
        ' Label clicks use codes 102 to 105 with no argument, separate from the menu codes that
        ' carry a value.
        NextCommand = New Command(102UI)
    End Sub

    Private Sub Wavelength_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Wavelength_Label.Click
        ' Each label code is the menu code for the same setting minus 4: wavelength is 107 - 4 =
        ' 103, and range is 106 - 4 = 102.
        NextCommand = New Command(103UI)
    End Sub

    Private Sub Pulse_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pulse_Label.Click
        ' Pulse follows the same rule: 108 - 4 = 104.
        NextCommand = New Command(104UI)
    End Sub

    Private Sub Average_Label_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Average_Label.Click
        ' The Average label's 105 pairs with acquisition code 109 by the same minus-4 rule.
        NextCommand = New Command(105UI)
    End Sub

    ''' <summary>
    ''' The attribute makes the debugger step over this method.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' components may be Nothing, so it is checked before being disposed.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs even when disposing is False, so the base form still releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

End Class
