Imports System.Reflection
Imports System.Threading
Imports IxlaTra

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program's main window as the application framework creates it: frmMain's My.Forms default
''' instance, run by Application.Run on a UI thread of its own, so that the code's own references to
''' the default instance (frmMain.OTDR ...) and its Invoke calls reach this window. One window
''' serves every test in the "frmMain" collection.
''' </summary>
Public Class ProgramHarness
    Implements IDisposable

    Public Form As frmMain
    Private ReadOnly ui As Thread

    Public Sub New()
        Dim shown As New ManualResetEvent(False)
        ui = New Thread(Sub()
                            Dim myProject As Type = GetType(frmMain).Assembly.GetType("IxlaTra.My.MyProject")
                            Dim forms As Object = myProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
                            Form = forms.GetType().GetProperty("frmMain").GetValue(forms)
                            AddHandler Form.Shown, Sub() shown.Set()
                            Application.Run(Form)
                        End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        If Not shown.WaitOne(60000) Then Throw New TimeoutException("frmMain did not show")
        ' AfterMainLoad_Handle runs once on MainLoadTimer's first tick and then disposes it.
        WaitFor(Function() Run(Function() Form.MainLoadTimer.Enabled = False))
    End Sub

    ''' <summary>Runs f on the window's UI thread and returns its result.</summary>
    Public Function Run(Of T)(f As Func(Of T)) As T
        Return CType(Form.Invoke(f), T)
    End Function

    Public Sub Run(a As Action)
        Form.Invoke(a)
    End Sub

    Public Shared Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 20)
        Dim until As Date = Now.AddSeconds(seconds)
        While Not condition()
            If Now > until Then Throw New TimeoutException()
            Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>Pointer moves, clicks and keys through the X server, as a user's reach the program (xdotool).</summary>
    Public Shared Sub Xdo(ParamArray args() As Object)
        Using p = Process.Start(New ProcessStartInfo("xdotool", String.Join(" ", args)) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        Thread.Sleep(300)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub() Form.Close())
        ui.Join(20000)
    End Sub

End Class

<CollectionDefinition("frmMain")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramHarness)
End Class
