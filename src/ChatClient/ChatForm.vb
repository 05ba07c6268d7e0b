' Declares the main chat window of a Windows CE client. It holds the designer-declared controls,
' menus and timers, two native imports from coredll.dll for loading icons, and the state the form
' keeps about its TCP connection, channel tabs, transfer entries and animation frames. Dispose
' releases the designer's component container before the base form disposes itself.
' StartApplication runs the message loop on the shared My.Forms instance.
Imports System.Threading

Namespace ChatClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary> 
    ''' Clean up any resources being used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning an explicit Dispose
        ' call rather than finalization, while MyBase.Dispose runs in both cases.
        If disposing Then
            ' The container can still be Nothing if no component was ever added to it, so the
            ' check avoids a NullReferenceException.
            If Not (_components Is Nothing) Then
                _components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The form owns this container, and Dispose is the one place it is released.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Platform call into coredll.dll, the Windows CE system library. It returns an icon handle for
    ''' the named resource in the given module, or IntPtr.Zero if the icon is not found.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("coredll.dll", EntryPoint:="LoadIcon")> _
    Private Shared Function LoadIcon(ByVal hInstance As IntPtr, ByVal iconName As String) As IntPtr
    End Function

    ''' <summary>
    ''' Passing Nothing as the name returns the handle of the running executable's own module, which
    ''' is what LoadIcon needs to find icons stored in this program.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("coredll.dll", EntryPoint:="GetModuleHandle")> _
    Private Shared Function GetModuleHandle(ByVal moduleName As String) As IntPtr
    End Function

    Private _mainMenu As MainMenu
    Friend WithEvents TxtSend As TextBox
    Friend WithEvents MenuItem1 As MenuItem
    Friend WithEvents MenuItem2 As MenuItem
    Friend WithEvents MenuItem3 As MenuItem
    Friend WithEvents MenuItem4 As MenuItem
    Friend WithEvents MenuItem5 As MenuItem
    Friend WithEvents MenuItem6 As MenuItem
    Friend WithEvents MenuItem8 As MenuItem
    Friend WithEvents MenuItem7 As MenuItem
    Friend WithEvents TabC As TabControl
    Friend WithEvents ServerTab As TabPage
    Friend WithEvents MenuItem9 As MenuItem
    Friend WithEvents MenuItem11 As MenuItem
    Friend WithEvents txtDisplay As Panel
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can update controls
    ''' directly without Invoke.
    ''' </summary>
    Friend WithEvents TimerStartConn As System.Windows.Forms.Timer
    Friend WithEvents TimerEvents As System.Windows.Forms.Timer
    Friend WithEvents MenuItem12 As MenuItem
    Friend WithEvents MenuItem10 As MenuItem
    ''' <summary>
    ''' InputPanel is the Windows CE on-screen keyboard, exposed so the form can react when it opens
    ''' or closes.
    ''' </summary>
    Friend WithEvents InputKeyboard As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents DCCPanel As Panel
    Friend WithEvents DCCPanelSend As Panel
    Friend WithEvents TimerWatchUsers As System.Windows.Forms.Timer
    Friend WithEvents LabelTitleMainOff As Label
    Friend WithEvents LabelTitleMainOn As Label
    Friend WithEvents PicDefaultLine As PictureBox
    Friend WithEvents FriendsPanelMain As Panel
    Friend WithEvents PicOffline As PictureBox
    Friend WithEvents PicOnline As PictureBox
    Friend WithEvents LblStatus As Label
    Friend WithEvents PicDelFriendDown As PictureBox
    Friend WithEvents PicTalkDown As PictureBox
    Friend WithEvents PicUploadDown As PictureBox
    Friend WithEvents ContextMenuUsers As ContextMenu
    Friend WithEvents MenuItem13 As MenuItem
    Friend WithEvents MenuItem14 As MenuItem
    Friend WithEvents MenuItem15 As MenuItem
    Friend WithEvents MenuItem16 As MenuItem
    Friend WithEvents MenuItem17 As MenuItem
    Friend WithEvents MenuItem18 As MenuItem
    Friend WithEvents MenuItem19 As MenuItem
    Friend WithEvents PicFinddown As PictureBox
    Friend WithEvents PicnewMessage As PictureBox
    Friend WithEvents MenuItem20 As MenuItem
    Friend WithEvents MenuItem21 As MenuItem
    Friend WithEvents PicnewMessage2 As PictureBox
    Friend WithEvents PicnewMessage3 As PictureBox
    Friend WithEvents inComingOfflineMessage As System.Windows.Forms.Timer
    Friend WithEvents MenuItem22 As MenuItem
    Friend WithEvents FolderClose As PictureBox
    Friend WithEvents File As PictureBox
    Friend WithEvents FolderOpen As PictureBox

#End Region
#Region " Gegevens "

    Public _client As System.Net.Sockets.TcpClient
    Public _receiveBuffer As Byte()
    Private _partialLine As String = "" ' a server line's start that came without its end, kept for the next read
    Public _serverHost As String
    Public _userName As String
    Public _sessionKey As String = v.StringDecoder.da("LAA=")
    Private _channelCount As Integer = 0

    ''' <summary>
    ''' In VB the array bound is the top index and not the length, so each array declared with (0)
    ''' starts with exactly one slot, at index 0.
    ''' </summary>
    Private _chatPanels(0) As Panel
    Private _pendingText As String = ""

    Private _isConnected As Boolean = False
    Private _connection As System.Net.Sockets.TcpClient

    Private _isLoggedIn As Boolean = False

    Public IsReady As Boolean = False
    Dim _currentUser As String = ""
    Public _bytesReceived As Long = 0

    Public _chatLabels(0) As Label
    Dim _isTyping As Boolean

    Dim _lastMessage As String = ""

    Dim _dccTransferPanels(0) As Panel
    Dim _dccProgressBars(0) As ProgressBar
    Dim _dccPercentLabels(0) As Label
    Dim _dccFileLabels(0) As Label
    Dim _completedLinks(0) As LinkLabel
    Dim _linkIndex As Integer = 0

    Dim _entryPanels(0) As Panel
    Dim _entryProgressBars(0) As ProgressBar
    Dim _entryTitleLabels(0) As Label
    Dim _entryTextLabels(0) As Label

    Dim _currentIndex As Integer = 0
    Public _closedTabCount As Integer = 0

    ''' <summary>
    ''' Bound 2 gives three slots, indexes 0 to 2.
    ''' </summary>
    Dim _animationFrames(2) As PictureBox
    ''' <summary>
    ''' This stays Nothing until a delegate is assigned, and a Thread cannot be built from a Nothing
    ''' start delegate.
    ''' </summary>
    Dim _connectThreadStart As ThreadStart = Nothing
    Dim _connectThread As Thread
    Private _frameStep As Short
    Private _frameIndex As Short
    Private _namesPending As Boolean = False
#End Region

    ''' <summary>
    ''' Application.Run blocks until My.Forms.ChatForm, the program's main window, closes.
    ''' </summary>
    Public Shared Sub StartApplication()
        ' The first access to My.Forms.ChatForm creates the default instance. That makes the form
        ' running here the same object other code reaches through My.Forms.
        System.Windows.Forms.Application.Run(My.Forms.ChatForm)
    End Sub

End Class
End Namespace
