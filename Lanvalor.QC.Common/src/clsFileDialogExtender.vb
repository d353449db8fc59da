' Switches the view of an open file dialog to a chosen layout. The host form must pass its window
' messages to WndProc. When the extender is enabled and message 289 arrives, the LParam is taken
' as the dialog handle. For each new handle it finds the dialog's "SHELLDLL_DefView" child and
' sends it WM_COMMAND with the chosen view code.
Imports System.Windows.Forms

Public Class clsFileDialogExtender
    Private Const WM_COMMAND As Integer = &H111

    ''' <summary>
    ''' Holds the last dialog handle handled, so the view is set only once per dialog. If the same
    ''' handle value returns later, the view is not sent again.
    ''' </summary>
    Private _LastDialogHandle As Integer = 0
    Private _ViewType As DialogViewTypes

    Private _Enabled As Boolean

    ''' <summary>
    ''' Each value is sent unchanged as the wParam of WM_COMMAND to the shell view window.
    ''' </summary>
    Public Enum DialogViewTypes
        Icons = &H7029
        List = &H702B
        Details = &H702C
        Thumbnails = &H702D
        Tiles = &H702E
    End Enum

#Region "Public Methods"

    Public Sub New()
        Me.New(DialogViewTypes.List, False)
    End Sub

    Public Sub New(ByVal viewType As DialogViewTypes)
        Me.New(viewType, False)
    End Sub

    Public Sub New(ByVal viewType As DialogViewTypes, ByVal enabled As Boolean)
        _ViewType = viewType
        _Enabled = enabled
    End Sub

    Public Property DialogViewType() As DialogViewTypes
        Get
            Return _ViewType
        End Get
        Set(ByVal value As DialogViewTypes)
            _ViewType = value
        End Set
    End Property

    Public Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            _Enabled = value
        End Set
    End Property

    Public Sub WndProc(ByRef m As Message)
        If _Enabled AndAlso m.Msg = 289 Then
            Dim handle As Integer = CInt(m.LParam)

            If handle <> _LastDialogHandle Then
                ' The wParam is the view type and the lParam is 0. The handle is recorded only
                ' after the send, so the next message for this dialog is ignored.
                SendMessage(CUInt(FindWindowEx(CUInt(handle), 0, "SHELLDLL_DefView", "")), WM_COMMAND, CUInt(_ViewType), 0)
                _LastDialogHandle = handle
            End If
        End If
    End Sub
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal Hdc As System.UInt32, ByVal Msg_Const As System.UInt32, ByVal wParam As System.UInt32, ByVal lParam As System.UInt32) As System.UInt32
    Private Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hwndParent As UInt32, ByVal hwndChildAfter As UInt32, ByVal lpszClass As String, ByVal lpszWindow As String) As UInt32

#End Region

End Class
