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

    ''' <summary>
    ''' Answers the next windows the program opens (dialogs and message boxes, on whichever thread
    ''' shows them) in turn: each step runs on its window once it shows. The function returned waits
    ''' for the answers and gives the first window's text (a message box's message).
    ''' </summary>
    Public Function Answer(ParamArray steps As Action(Of Form)()) As Func(Of String)
        Dim seen As List(Of Form) = Run(Function() Application.OpenForms.Cast(Of Form).ToList())
        Dim text As String = Nothing
        Dim t As New Thread(Sub()
                                For Each [step] As Action(Of Form) In steps
                                    Dim f As Form = Nothing
                                    Try
                                        WaitFor(Function()
                                                    f = Run(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) Not seen.Contains(x) AndAlso x.Visible AndAlso x.IsHandleCreated))
                                                    Return f IsNot Nothing
                                                End Function, 120)
                                    Catch ex As TimeoutException
                                        Return ' no window came: the test fails on its own
                                    End Try
                                    seen.Add(f)
                                    ' A first file dialog takes a while to set itself up.
                                    Thread.Sleep(500)
                                    If text Is Nothing Then
                                        Dim msg = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                        text = If(msg Is Nothing, f.Text, CStr(msg.GetValue(f)))
                                    End If
                                    f.Invoke([step], f)
                                Next
                            End Sub) With {.IsBackground = True}
        t.Start()
        Return Function()
                   t.Join(130000)
                   Return text
               End Function
    End Function

    Public Shared Function Result(r As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = r
    End Function

    ''' <summary>A file dialog's answer: the path typed into its name box, then its accept button.</summary>
    Public Shared Function Choose(file As String) As Action(Of Form)
        Return Sub(f)
                   Dim boxes As New List(Of Control)({f})
                   Dim i As Integer
                   While i < boxes.Count
                       boxes.AddRange(boxes(i).Controls.Cast(Of Control))
                       i += 1
                   End While
                   boxes.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                   CType(f.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ''' <summary>Waits until the file list's refresh (a worker reading each file) is over.</summary>
    Public Sub WaitForFileList()
        WaitFor(Function() Run(Function() Not Form.BackgroundWorker_UpdateFileList.IsBusy))
    End Sub

    ''' <summary>Selects these files' rows in the file list (once it has them and is not refilling).</summary>
    Public Sub SelectFiles(ParamArray names() As String)
        WaitFor(Function() Run(Function()
                                   If Form.BackgroundWorker_UpdateFileList.IsBusy Then Return False
                                   For Each item As ListViewItem In Form.ListView_FileList.Items
                                       item.Selected = names.Contains(item.Text)
                                   Next
                                   Return Form.ListView_FileList.SelectedItems.Count = names.Length
                               End Function))
    End Sub

    ''' <summary>Double-clicks a file's row in the file list (the other rows given selected too).</summary>
    Public Sub DoubleClickFile(name As String, ParamArray alsoSelected() As String)
        SelectFiles(alsoSelected.Concat({name}).ToArray())
        Run(Sub() GetType(Control).GetMethod("OnMouseDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Form.ListView_FileList, {New MouseEventArgs(MouseButtons.Left, 2, 5, 5, 0)}))
    End Sub

    ''' <summary>Clicks a toolbar button as the mouse does (Mono's PerformClick does not reach the strip's ItemClicked).</summary>
    Public Sub ClickToolBarButton(button As ToolStripItem)
        Run(Sub() GetType(ToolStrip).GetMethod("OnItemClicked", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button.Owner, {New ToolStripItemClickedEventArgs(button)}))
    End Sub

    ''' <summary>Pointer moves, clicks and keys through the X server, as a user's reach the program (xdotool).</summary>
    Public Shared Sub Xdo(ParamArray args() As Object)
        Using p = Process.Start(New ProcessStartInfo("xdotool", String.Join(" ", args)) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        Thread.Sleep(300)
    End Sub

    ''' <summary>
    ''' Disposes the window's toolbar items. The items of the tabs not shown are on no toolbar, so the
    ''' window's Dispose leaves them, and Mono's finalizer of a drop-down's text box measures its text
    ''' with GDI+ on the finalizer thread, which fails and ends the test run.
    ''' </summary>
    Public Shared Sub DisposeToolStripItems(window As frmMain)
        For Each field In GetType(frmMain).GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Where(Function(x) GetType(ToolStripItem).IsAssignableFrom(x.FieldType))
            CType(field.GetValue(window), ToolStripItem)?.Dispose()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub()
                AddHandler Form.FormClosed, Sub() DisposeToolStripItems(Form)
                Form.Close()
            End Sub)
        ui.Join(20000)
    End Sub

End Class

<CollectionDefinition("frmMain")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramHarness)
End Class
