' Lists the PC's serial port names, filling the list at load and again on each tick of a timer
' started at load, so ports that appear or vanish show up while the dialog is open. Continue and
' Cancel close it with an OK or Cancel dialog result.
Imports System.IO.Ports

Public Class frmEnterCOMPort

    Private Sub frmEnterCOMPort_Load(sender As Object, e As EventArgs) Handles Me.Load

        RefreshPortList()

        ' Started after the first fill, so the list is populated at once rather than on the first
        ' tick.
        Timer_RefreshPorts.Enabled = True

    End Sub

    Private Sub Timer_RefreshPorts_Tick(sender As Object, e As EventArgs) Handles Timer_RefreshPorts.Tick

        RefreshPortList()

    End Sub

    Private Sub RefreshPortList()

        'Function: Updates list of available COM ports on the PC

        Dim TempAryStr(0) As String, ports As String()
        ports = SerialPort.GetPortNames

        Array.Resize(TempAryStr, 0)
        For Each x As String In ListBox1.Items
            Array.Resize(TempAryStr, TempAryStr.Length + 1)
            TempAryStr(TempAryStr.Length - 1) = x
        Next

        'Remove disconnected ports
        If ListBox1.Items.Count > 0 Then
            ' Walks backwards so RemoveAt does not shift unchecked items; an entry matching no
            ' current port name is dropped.
            For i As Integer = ListBox1.Items.Count - 1 To (0) Step -1
                Dim Remove As Boolean = False
                For Each z As String In ports
                    If ListBox1.Items(i).Equals(z) = True Then Remove = True : Exit For
                Next
                If Remove = False Then ListBox1.Items.RemoveAt(i)
            Next
        End If

        'Add newly detected COM ports
        For Each y As String In ports
            ' Only unlisted names are appended, so surviving entries keep their position.
            Dim found As Boolean = False
            For Each x As String In ListBox1.Items
                If x = y Then found = True : Exit For
            Next
            If found = False Then ListBox1.Items.Add(y)
        Next

    End Sub

    Private Sub Button_Continue_Click(sender As Object, e As EventArgs) Handles Button_Continue.Click

        Me.DialogResult = DialogResult.OK

        Me.Close()

    End Sub

    Private Sub Button_Cancel_Click(sender As Object, e As EventArgs) Handles Button_Cancel.Click

        Me.DialogResult = DialogResult.Cancel

        Me.Close()

    End Sub

End Class
