' Dialog that collects a room search filter and sends it through the chat form as a server line.
' OK validates the count box, resets the shared room lists, disables a chat menu item and sets a
' pending flag. It then builds either a comparison-and-number command, with the comparison chosen
' by the combo index, or a text-pattern command from RoomParams, and closes. Resizing or toggling
' the on-screen keyboard fits the options pane above the keyboard.
Imports TextDecoder
Imports System.Windows.Forms
Public Class RoomSearchForm
    Inherits System.Windows.Forms.Form

    Private Sub ok_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' The default equals the string for combo index 0, so any other index keeps that
        ' comparison.
        Dim selstr As String = StringDecoder.da("PgA=")
        ' An empty count box is accepted; non-numeric text is rejected, the box is cleared and the
        ' dialog stays open.
        If (Len(TextNums.Text) > 0) And Not IsNumeric(TextNums.Text) Then
            MsgBox(StringDecoder.da("UABsAGUAYQBzAGUAIAB1AHMAZQAgAG8AbgBsAHkAIABuAHUAbQBiAGUAcgBzACAAbwByACAAZQBtAHAAdAB5ACAAZgBpAGUAbABkAC4A"), MsgBoxStyle.Critical)
            TextNums.Text = ""
        Else
            Cursor.Current = Cursors.WaitCursor
            My.Forms.ChatForm.MenuItem17.Enabled = False
            ' New String(0) {} holds one Nothing element, not zero elements.
            AppState.AppState.RoomNames = New String(0) {}
            AppState.AppState.RoomUserCounts = New String(0) {}
            AppState.AppState.RoomTopics = New String(0) {}
            AppState.AppState.RoomSearchPending = True

            If IsNumeric(TextNums.Text) Then
                Select Case CmbNum.SelectedIndex
                    Case 0
                        selstr = StringDecoder.da("PgA=")
                    Case 1
                        selstr = StringDecoder.da("PAA=")
                End Select
                My.Forms.ChatForm.DisplayServerLine(StringDecoder.da("TABJAFMAVAAgAA==") & selstr & TextNums.Text, "", "")
            Else
                My.Forms.ChatForm.DisplayServerLine(StringDecoder.da("TABJAFMAVAAgACoA") & RoomParams.Text & StringDecoder.da("KgA="), "", "")
            End If
            Close()
        End If
    End Sub

    Private Sub cancel_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub form_load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MinimizeBox = False
        CmbNum.SelectedIndex = 0
    End Sub

    Private Sub form_resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        RepositionKeyboardAwareControls()
    End Sub

    Private Sub RepositionKeyboardAwareControls()
        Dim kbHeight As Integer = 0
        Try
            If InputKeyboard.Enabled Then
                kbHeight = InputKeyboard.Bounds.Height
            Else
                kbHeight = 0
            End If

            PaneListOptions.Top = 0
            ' Left is computed from the old width before Width is reassigned; for example, client
            ' width 240 and pane width 200 give Left 20, then Width 238.
            PaneListOptions.Left = CInt((ClientRectangle.Width / 2) - (PaneListOptions.Width / 2))
            PaneListOptions.Width = ClientRectangle.Width - 2


            ' With the keyboard enabled at height 80 and client height 300, the pane height
            ' becomes 218.
            PaneListOptions.Height = ClientRectangle.Height - 2 - kbHeight
        Catch ex As Exception
        End Try
    End Sub

    Private Sub InputKeyboard_EnabledChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputKeyboard.EnabledChanged
        RepositionKeyboardAwareControls()
    End Sub

End Class
