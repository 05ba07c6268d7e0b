Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Namespace ChatClient
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both imports bind to coredll.dll, the Windows CE system library. They fail at call time on
    ''' platforms without it.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("coredll.dll")> _
    Private Shared Function LoadIcon(ByVal hinst As IntPtr, ByVal strParam As String) As IntPtr
    End Function
    <System.Runtime.InteropServices.DllImport("coredll.dll")> _
    Private Shared Function GetModuleHandle(ByVal lpModuleName As String) As IntPtr
    End Function

    ''' <summary>
    ''' With WithEvents, Handles clauses attach when the field is assigned. Putting another control
    ''' in the field moves the handlers to that control.
    ''' </summary>
    Friend WithEvents _txtSend As System.Windows.Forms.TextBox
    Friend WithEvents _menuItemOne As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemTwo As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemThree As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemFour As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemFive As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemSix As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemEight As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemSeven As System.Windows.Forms.MenuItem
    Friend WithEvents _tabMain As System.Windows.Forms.TabControl
    Friend WithEvents _tabServer As System.Windows.Forms.TabPage
    Friend WithEvents _menuItemNine As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemEleven As System.Windows.Forms.MenuItem
    Friend WithEvents _displayPanel As System.Windows.Forms.Panel
    Friend WithEvents _connectTimer As System.Windows.Forms.Timer
    Friend WithEvents _eventsTimer As System.Windows.Forms.Timer
    Friend WithEvents _menuItemTwelve As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemTen As System.Windows.Forms.MenuItem
    Friend WithEvents _keyboardInput As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents _dccPanel As System.Windows.Forms.Panel
    Friend WithEvents _dccSendPanel As System.Windows.Forms.Panel
    Friend WithEvents _watchUsersTimer As System.Windows.Forms.Timer
    Friend WithEvents _titleOffLabel As System.Windows.Forms.Label
    Friend WithEvents _titleOnLabel As System.Windows.Forms.Label
    Friend WithEvents _defaultLinePicture As System.Windows.Forms.PictureBox
    Friend WithEvents _friendsPanel As System.Windows.Forms.Panel
    Friend WithEvents _offlinePicture As System.Windows.Forms.PictureBox
    Friend WithEvents _onlinePicture As System.Windows.Forms.PictureBox
    Friend WithEvents _statusLabel As System.Windows.Forms.Label
    Friend WithEvents _deleteFriendPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _talkPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _deleteFriendDownPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _talkDownPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _uploadDefPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _uploadDownPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _extendOnPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _extendOffPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _usersContextMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents _menuItemThirteen As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemFourteen As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemFifteen As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemSixteen As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemSeventeen As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemEighteen As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemNineteen As System.Windows.Forms.MenuItem
    Friend WithEvents _findUpPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _findDownPicture As System.Windows.Forms.PictureBox
    Friend WithEvents _newMessagePicture As System.Windows.Forms.PictureBox
    Friend WithEvents _menuItemTwenty As System.Windows.Forms.MenuItem
    Friend WithEvents _menuItemTwentyOne As System.Windows.Forms.MenuItem
    Friend WithEvents _newMessagePicture2 As System.Windows.Forms.PictureBox
    Friend WithEvents _newMessagePicture3 As System.Windows.Forms.PictureBox
    Friend WithEvents _offlineMessageTimer As System.Windows.Forms.Timer
    Friend WithEvents _menuItemTwentyTwo As System.Windows.Forms.MenuItem
    Friend WithEvents _folderClosePicture As System.Windows.Forms.PictureBox
    Friend WithEvents _filePicture As System.Windows.Forms.PictureBox
    Friend WithEvents _folderOpenPicture As System.Windows.Forms.PictureBox

    Public _buffer As Byte()
    ''' <summary>
    ''' Field initializers, this decode included, run on every construction after the base
    ''' constructor and before InitializeComponent.
    ''' </summary>
    Public _cipherKey As String = StringDecoder.da("LAA=")
    Private _friendCount As Integer = 0
    ''' <summary>
    ''' New Panel(0) {} gives one slot at index 0, not an empty array, because VB takes the upper
    ''' bound here. The same holds for the arrays below that use (0).
    ''' </summary>
    Private _displayPanels As System.Windows.Forms.Panel() = New System.Windows.Forms.Panel(0) {}
    Private _session As UserListForm
    Private _isBusy As Boolean = False
    Private _statusText As String = ""
    Public _totalBytes As Long = 0
    Public _friendLabels As System.Windows.Forms.Label() = New System.Windows.Forms.Label(0) {}
    Private _isUploading As Boolean
    Private _lastCommand As String = ""
    Private _chatBlockPanels As System.Windows.Forms.Panel() = New System.Windows.Forms.Panel(0) {}
    Private _progressBars As System.Windows.Forms.ProgressBar() = New System.Windows.Forms.ProgressBar(0) {}
    Private _progressLabels As System.Windows.Forms.Label() = New System.Windows.Forms.Label(0) {}
    Private _fileNameLabels As System.Windows.Forms.Label() = New System.Windows.Forms.Label(0) {}
    Private _transferLinkLabels As System.Windows.Forms.LinkLabel() = New System.Windows.Forms.LinkLabel(0) {}
    Private _blockCount As Integer = 0
    Private _downloadPanels As System.Windows.Forms.Panel() = New System.Windows.Forms.Panel(0) {}
    Private _downloadProgressBars As System.Windows.Forms.ProgressBar() = New System.Windows.Forms.ProgressBar(0) {}
    Private _downloadNameLabels As System.Windows.Forms.Label() = New System.Windows.Forms.Label(0) {}
    Private _downloadSizeLabels As System.Windows.Forms.Label() = New System.Windows.Forms.Label(0) {}
    Private _entryCount As Integer = 0
    Public _selectedUserIndex As Integer = 0
    ''' <summary>
    ''' The upper bound 2 gives three slots, indices 0 to 2.
    ''' </summary>
    Private _spinnerFrames As System.Windows.Forms.PictureBox() = New System.Windows.Forms.PictureBox(2) {}
    ''' <summary>
    ''' This stays Nothing until a receive thread is set up.
    ''' </summary>
    Private _receiveThreadStart As ThreadStart = Nothing
    Private _receiveThread As Thread
    Private _lastWidth As Short
    Private _lastHeight As Short

    ''' <summary>
    ''' Every designer control is created here. Members that touch the controls must not be called
    ''' before this returns.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Shared Sub StartApplication()
        ' Run blocks and pumps messages on the calling thread until the passed form closes, so
        ' nothing after it runs while the client is open.
        System.Windows.Forms.Application.Run(Shell.ava.ClientSession)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose. On the finalizer path they
        ' may already have been finalized, so touching them there is not allowed.
        If disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        ' The base form is disposed on both paths, after this class's own components.
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
