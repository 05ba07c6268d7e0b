' Stand-in for Microsoft.WindowsCE.Forms, the Compact Framework's device assembly.
' The device's soft keyboard, tray message window and notification bubble are not rebuilt:
' these types only hold their values so that the program's code runs.
Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Private _enabled As Boolean
        Public Event EnabledChanged As EventHandler

        Public Property Enabled() As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                If value <> _enabled Then
                    _enabled = value
                    RaiseEvent EnabledChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return Rectangle.Empty
            End Get
        End Property
    End Class

    Public Structure Message
        Public Msg As Integer
        Public WParam As IntPtr
        Public LParam As IntPtr
    End Structure

    Public Class MessageWindow
        Public ReadOnly Property Hwnd() As IntPtr
            Get
                ' Gives zero in this stub, whereas the Compact Framework's MessageWindow creates a
                ' real window and returns its handle, so messages posted to it never reach WndProc
                ' here.
                Return IntPtr.Zero
            End Get
        End Property

        Protected Overridable Sub WndProc(ByRef m As Message)
        End Sub
    End Class

    Public Class ResponseSubmittedEventArgs
        Inherits EventArgs

        Public Response As String
    End Class

    Public Delegate Sub ResponseSubmittedEventHandler(ByVal sender As Object, ByVal e As ResponseSubmittedEventArgs)

    Public Class Notification
        Public Caption As String
        Public Text As String
        Public InitialDuration As Integer
        Public Visible As Boolean
        Public Event ResponseSubmitted As ResponseSubmittedEventHandler
    End Class
End Namespace
