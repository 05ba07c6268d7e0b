' Wraps Windows CE native calls that show or hide shell elements: the taskbar, the SIP button and
' the start icon. Each public method calls one or two private helpers. A helper finds a target
' window, either the window of class MS_SIPBUTTON or the current foreground window. It then passes
' a single SHFS flag to SHFullScreen or enables or disables the window with EnableWindow. Each
' helper skips the native call when the window handle is zero, and the public methods ignore every
' return value. The class holds no state.
Imports System.Runtime.InteropServices

Namespace App.FullScreen
    Public Class FullScreenHelper
        Private Declare Function GetForegroundWindow Lib "coredll.dll" () As IntPtr
        ''' <summary>
        ''' dwState takes the SHFS flags declared below. SetLastError lets the native error code be
        ''' read after a failed call.
        ''' </summary>
        <DllImport("aygshell.dll", SetLastError:=True)> _
        Private Shared Function SHFullScreen(ByVal hwndRequester As IntPtr, ByVal dwState As Integer) As Boolean
        End Function

        <DllImport("coredll.dll")> _
        Private Shared Function EnableWindow(ByVal hwnd As IntPtr, ByVal FEnabled As Boolean) As Boolean
        End Function

        <DllImport("coredll.dll")> _
        Private Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
        End Function

        ''' <summary>
        ''' The flags come in show/hide pairs, and each call passes exactly one of them.
        ''' </summary>
        Const SHFS_SHOWSTARTICON = &H10
        Const SHFS_HIDESTARTICON = &H20
        Const SHFS_SHOWSIPBUTTON = &H4
        Const SHFS_HIDESIPBUTTON = &H8
        Const SHFS_SHOWTASKBAR = &H1
        Const SHFS_HIDETASKBAR = &H2

        ''' <summary>
        ''' If no MS_SIPBUTTON window exists, this returns True without calling EnableWindow.
        ''' </summary>
        Private Shared Function EnableSipButton(ByVal EnableSip As Boolean) As Boolean
            Dim hwndToolbar As IntPtr = FindWindow("MS_SIPBUTTON", Nothing)
            ' Object.Equals boxes both IntPtr values and compares the handles by value.
            If (Not Object.Equals(hwndToolbar, IntPtr.Zero)) Then
                If EnableSip Then
                    Return EnableWindow(hwndToolbar, True)
                Else
                    Return EnableWindow(hwndToolbar, False)
                End If
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Uses the MS_SIPBUTTON window, not the foreground window, as the requester for the
        ''' taskbar flag.
        ''' </summary>
        Private Shared Function TaskbarVisible(ByVal ShowLayer As Boolean) As Boolean
            Dim hwndToolbar As IntPtr = FindWindow("MS_SIPBUTTON", Nothing)
            If (Not Object.Equals(hwndToolbar, IntPtr.Zero)) Then
                If ShowLayer Then
                    Return SHFullScreen(hwndToolbar, SHFS_SHOWTASKBAR)
                Else
                    Return SHFullScreen(hwndToolbar, SHFS_HIDETASKBAR)
                End If
            Else
                ' Nothing converts to False for a Boolean return, so a missing window reports
                ' False.
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Acts on whatever window is in the foreground at the moment of the call.
        ''' </summary>
        Private Shared Function StartIconVisible(ByVal ShowLayer As Boolean) As Boolean
            Dim hWnd As IntPtr = GetForegroundWindow()
            If (Not Object.Equals(hWnd, IntPtr.Zero)) Then
                If ShowLayer Then
                    Return SHFullScreen(hWnd, SHFS_SHOWSTARTICON)
                Else
                    Return SHFullScreen(hWnd, SHFS_HIDESTARTICON)
                End If
            Else
                Return Nothing
            End If
        End Function

        Private Shared Function SipButtonVisible(ByVal ShowLayer As Boolean) As Boolean
            Dim hWnd As IntPtr = GetForegroundWindow()
            If (Not Object.Equals(hWnd, IntPtr.Zero)) Then
                If ShowLayer Then
                    Return SHFullScreen(hWnd, SHFS_SHOWSIPBUTTON)
                Else
                    Return SHFullScreen(hWnd, SHFS_HIDESIPBUTTON)
                End If
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Re-enables the SIP button before showing the taskbar. HideTaskbar does the same two
        ''' steps in reverse order.
        ''' </summary>
        Public Shared Sub ShowTaskbar()
            EnableSipButton(True)
            TaskbarVisible(True)
        End Sub
        Public Shared Sub HideTaskbar()
            TaskbarVisible(False)

            EnableSipButton(False)

        End Sub

        Public Shared Sub ShowSipButton()
            SipButtonVisible(True)
        End Sub
        Public Shared Sub HideSipButton()
            SipButtonVisible(False)
        End Sub
        Public Shared Sub HideStartIcon()
            StartIconVisible(False)
        End Sub
        Public Shared Sub ShowStartIcon()
            StartIconVisible(True)
        End Sub
    End Class
End Namespace
