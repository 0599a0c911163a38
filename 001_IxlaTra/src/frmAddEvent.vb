' Adds an event to the primary trace from a chosen type and a location in kilometers, placing it
' at the nearest trace curve point and then closing the form. Pressing Enter in the type box or on
' the form runs the OK path, and Cancel closes without adding anything.
Imports ZedGraph
Public Class frmAddEvent

    Private Sub frmAddEvent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Public Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click

        If cmbEventType.SelectedItem = "" Then
            MessageBox.Show(My.Resources.str_Please_select_an_event_type, My.Resources.str_Warning, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Dim tmpLocation As Double
            Try
                ' Text that will not convert shows the message and exits, leaving the form open
                ' for another try.
                tmpLocation = Convert.ToDouble(Location.Text)
            Catch ex As Exception
                MessageBox.Show("Location is invalid. Please enter a location in kilometers." & vbNewLine & vbNewLine & "Example:" & vbNewLine & "For an event at 1245 meters you would enter 1.245", "Input Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            Dim CoreIndex As Integer
            ' The event goes at the trace point nearest the location, in the unit shown (the box
            ' starts at the active cursor's distance). SnapIndex gives the first point past it.
            CoreIndex = frmMain.SnapIndex(tmpLocation)
            ' Steps back one point when the previous point is strictly closer: with points at 1.20
            ' and 1.25 and 1.22 typed, 0.02 < 0.03 picks 1.20, while ties and index 0 keep the
            ' point found.
            If CoreIndex > 0 AndAlso tmpLocation - frmMain.OTDR.Graph.PrimaryTraceCurve(CoreIndex - 1).X < frmMain.OTDR.Graph.PrimaryTraceCurve(CoreIndex).X - tmpLocation Then CoreIndex -= 1
            frmMain.OTDR.Graph.PrimaryTrace.Events.AddEvent(cmbEventType.SelectedIndex, CoreIndex)
            Me.Close()
        End If

    End Sub

    Public Sub EnterKeyPress(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbEventType.KeyDown, Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            OK_Button_Click(sender, e)
        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

End Class
