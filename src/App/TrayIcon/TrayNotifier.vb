' Keeps one Windows CE tray icon through Shell_NotifyIcon, with a hidden MessageWindow that
' receives the icon's callbacks. The constructor creates that window and gives it the icon ID.
' Add, modify and remove all pass the same window handle and ID to TrayMessage, which builds the
' structure and makes the native call. A tap on the icon reaches the window's WndProc, which shows
' ChatForm and removes the icon.
Namespace App.TrayIcon
    Public Class TrayNotifier
        Private m_MessageWindow As TrayMessageWindow
        ''' <summary>
        ''' The same ID goes to every Shell_NotifyIcon call and to the window's filter. It is copied
        ''' to the window only in the constructor.
        ''' </summary>
        Private m_IconId As Integer = 5000
        Private Const WM_LBUTTONDOWN As Integer = &H201
        ''' <summary>
        ''' The shell posts this message to the callback window, with WParam holding the icon ID and
        ''' LParam holding the mouse message.
        ''' </summary>
        Private Const WM_TRAY_CALLBACK As Integer = &HBD1
        Private Const NIM_ADD = &H0
        Private Const NIM_MODIFY = &H1
        Private Const NIM_DELETE = &H2

        Private Declare Function Shell_NotifyIcon Lib "coredll.dll" (ByVal dwMessage As Integer, ByRef pData As NotifyIconData) As Integer
        Private Declare Function SetForegroundWindow Lib "coredll.dll" (ByVal hWnd As IntPtr) As Integer
        Private Declare Function ShowWindow Lib "coredll.dll" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Integer
        Private Declare Function GetFocus Lib "coredll.dll" () As IntPtr

        ''' <summary>
        ''' Passed ByRef to Shell_NotifyIcon, so the field order must match the leading members of
        ''' the native structure.
        ''' </summary>
        Private Structure NotifyIconData
            Friend Size As Integer
            Friend WindowHandle As IntPtr
            Friend uID As UInteger
            Friend Flags As UInteger
            Friend CallbackMessage As UInteger
            Friend IconHandle As IntPtr
        End Structure

        Public Event Closed As EventHandler

        Friend Class TrayMessageWindow
            Inherits Microsoft.WindowsCE.Forms.MessageWindow

            Private m_IconId As Integer = 0
            Private m_Notifier As TrayNotifier

            Public Sub New(ByVal Notification As TrayNotifier)
                m_Notifier = Notification
            End Sub

            Public WriteOnly Property ExpectedId() As Integer
                Set(ByVal Value As Integer)
                    m_IconId = Value
                End Set
            End Property

            ''' <summary>
            ''' Acts only on a left-button-down callback whose icon ID matches the expected one. Any
            ''' other message falls through with no action.
            ''' </summary>
            Protected Overrides Sub WndProc(ByRef msg As Microsoft.WindowsCE.Forms.Message)

                If msg.Msg = WM_TRAY_CALLBACK Then

                    If (msg.LParam.ToInt32 = WM_LBUTTONDOWN) Then

                        If (msg.WParam.ToInt32 = m_IconId) Then
                            My.Forms.ChatForm.Visible = True
                            m_Notifier.RemoveIcon()
                        End If
                    End If
                End If
            End Sub
        End Class
        Public Sub New()
            MyBase.New()
            m_MessageWindow = New TrayMessageWindow(Me)
            m_MessageWindow.ExpectedId = Me.m_IconId
        End Sub

        Public Sub AddIcon(ByVal hIcon As IntPtr)
            TrayMessage(m_MessageWindow.Hwnd, NIM_ADD, Convert.ToUInt32(m_IconId), hIcon)
        End Sub

        Public Sub RemoveIcon()
            TrayMessage(m_MessageWindow.Hwnd, NIM_DELETE, Convert.ToUInt32(m_IconId), IntPtr.Zero)
        End Sub

        Public Sub ModifyIcon(ByVal hIcon As IntPtr)
            TrayMessage(m_MessageWindow.Hwnd, NIM_MODIFY, Convert.ToUInt32(m_IconId), hIcon)
        End Sub

        ''' <summary>
        ''' Flags 3 combines NIF_MESSAGE (1) and NIF_ICON (2), so the callback message and the icon
        ''' handle are applied and no tooltip is set. Size is always written as 152.
        ''' </summary>
        Private Sub TrayMessage(ByVal hwnd As IntPtr, ByVal dwMessage As Integer, ByVal uID As UInteger, ByVal hIcon As IntPtr)
            Dim data As NotifyIconData
            data = New NotifyIconData()
            data.Size = 152
            data.IconHandle = hIcon
            data.WindowHandle = hwnd
            data.CallbackMessage = Convert.ToUInt32(WM_TRAY_CALLBACK)
            data.Flags = Convert.ToUInt32(3)
            data.uID = uID
            ' The result of Shell_NotifyIcon is not checked.
            Shell_NotifyIcon(dwMessage, data)
        End Sub
    End Class
End Namespace
