Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Namespace FileDialogExtender
''' <summary>
''' Allows you to set file dialogs 'View type'
''' Handles the WM_ENTERIDLE message to do its magic !
''' </summary>
Public Class FileDialogExtender
    Private Const WM_COMMAND As Int32 = &H111
    ''' <summary>
    ''' Holds the dialog already switched, so the view is set once per dialog. Later idle messages
    ''' then leave the user's own view choice alone.
    ''' </summary>
    Private _LastDialogHandle As Integer = 0
    Private _ViewType As DialogViewTypes
    Private _Enabled As Boolean

    ''' <summary>
    ''' Each value is sent as the WM_COMMAND wParam to the dialog's SHELLDLL_DefView child window.
    ''' </summary>
    Public Enum DialogViewTypes
        Icons = 28713
        List = 28715
        Details = 28716
        Thumbnails = 28717
        Tiles = 28718
    End Enum

    <DllImport("user32.dll", EntryPoint:="SendMessageA", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function SendMessage(ByVal Hdc As UInteger,
                                        ByVal Msg_Const As UInteger,
                                        ByVal wParam As UInteger,
                                        ByVal lParam As UInteger) As UInteger
    End Function

    <DllImport("user32.dll", EntryPoint:="FindWindowExA", CharSet:=CharSet.Ansi, CallingConvention:=CallingConvention.StdCall)>
    Private Shared Function FindWindowEx(ByVal hwndParent As UInt32,
                                         ByVal hwndChildAfter As UInt32,
                                         ByVal lpszClass As String,
                                         ByVal lpszWindow As String) As UInt32
    End Function


    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        Me.New(DialogViewTypes.List, False)
    End Sub

    ''' <summary>
    ''' Constructor 
    ''' </summary>
    ''' <param name="viewType">Sets the view type</param>
    Public Sub New(viewType As DialogViewTypes)
        Me.New(viewType, False)
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="viewType">Initial view type</param>
    ''' <param name="enabled">Use to initially switch the Dialog extender on or off</param>
    Public Sub New(viewType As DialogViewTypes, enabled As Boolean)
        Me._ViewType = viewType
        Me._Enabled = enabled
    End Sub

    ''' <summary>
    ''' Sets/gets the view type for the file dialog
    ''' </summary>
    Public Property DialogViewType As DialogViewTypes
        Get
            Return Me._ViewType
        End Get
        Set(value As DialogViewTypes)
            Me._ViewType = value
        End Set
    End Property

    ''' <summary>
    ''' Turns the Dialog extender on/off
    ''' </summary>
    Public Property Enabled As Boolean

        Get
            Return Me._Enabled
        End Get
        Set(value As Boolean)
            Me._Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Use this function as class instance for the forms WndProc method
    ''' 
    ''' e.g. Public Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
    '''          Me._Extender.WndProc(m)
    '''          MyBase.WndProc(m)
    '''      End Sub
    ''' </summary>
    ''' <param name="m">The Message 'object'</param>
    Public Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' When disabled, messages pass through untouched. The caller still forwards them to the
        ' base WndProc.
        If Not Me._Enabled Then Return

        If m.Msg = &H121 Then 'WM_ENTERIDLE

            ' For WM_ENTERIDLE, LParam carries the handle of the dialog that has gone idle.
            Dim dialogHandle As Integer = CInt(m.LParam)

            If (dialogHandle <> Me._LastDialogHandle) Then

                ' SHELLDLL_DefView is the shell view child that hosts the file list. FindWindowEx
                ' searches direct children only.
                Dim hWndListView As Integer = CType(FindWindowEx(CType(dialogHandle, UInteger),
                                                         Nothing,
                                                         "SHELLDLL_DefView",
                                                         ""), Integer)

                SendMessage(CType(hWndListView, UInteger), WM_COMMAND, CType(Me._ViewType, UInteger), Nothing)

                ' This is stored only after sending. A newly opened dialog has a new handle and is
                ' switched again.
                Me._LastDialogHandle = dialogHandle
            End If
        End If
    End Sub

End Class
End Namespace
