' Lists the shared AppState messages in a details list and lets the user open or delete one. Load
' builds two columns, and LoadData fills one row per live entry of AppState.AllMessages, keeping
' each message ID in the row's Tag. Selecting a row copies that ID into AppState.SelectedMessageID
' and enables the two action menu items. Both actions send a command through
' ChatForm.DisplayServerLine with the ID appended. The list is re-laid out on resize and whenever
' the input keyboard is enabled or disabled, so it stays above the keyboard.
Namespace App.Forms
    Public Class MessagesForm

        Private Sub MessagesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.MinimizeBox = False
            ' Each column gets half the client width, and the second is 2 pixels narrower so both
            ' fit: a 240-pixel list gives 120 and 118.
            Me.Messages.Columns.Add(TextDecoder.StringDecoder.Decode("RgByAG8AbQA="), CInt((Me.Messages.ClientRectangle.Width / 2)), HorizontalAlignment.Left)
            Me.Messages.Columns.Add(TextDecoder.StringDecoder.Decode("RABhAHQAZQA="), CInt(((Me.Messages.ClientRectangle.Width / 2) - 2)), HorizontalAlignment.Left)
            Me.Messages.View = View.Details
            Me.Messages.FullRowSelect = True
            Me.Messages.HeaderStyle = ColumnHeaderStyle.Clickable
            ' Rows are added only after the columns exist, because each row's subitem fills the
            ' second column.
            LoadData()
        End Sub

        ''' <summary>
        ''' Each entry has its own Try, so an entry that throws (for example, one whose Message is
        ''' Nothing) drops only that row. The outer Try covers UBound failing when the array itself
        ''' is Nothing.
        ''' </summary>
        Private Sub LoadData()
            Dim i As Integer = 0
            Try
                ' The loop starts at 1, so index 0 of AllMessages is never listed.
                For i = 1 To UBound(AppState.AppState.AllMessages)
                    Try
                        ' VB's And does not short-circuit, so Message.Trim runs even for deleted
                        ' entries. A row needs both a non-deleted flag and a non-blank message.
                        If Not AppState.AppState.AllMessages(i).MessageDeleted And AppState.AppState.AllMessages(i).Message.Trim.Length > 0 Then
                            Dim item As New ListViewItem
                            ' Messages already read are drawn with a LightSkyBlue background.
                            If AppState.AppState.AllMessages(i).MessageWasRead = True Then item.BackColor = Color.LightSkyBlue
                            item.Text = AppState.AppState.AllMessages(i).FolderName
                            ' The ID stored here is read back with CInt in the selection handler.
                            item.Tag = AppState.AppState.AllMessages(i).MessageID
                            item.SubItems.Add(AppState.AppState.AllMessages(i).Message)
                            Me.Messages.Items.Add(item)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                Me.Messages.Refresh()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub InputKeyboard_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InputKeyboard.EnabledChanged
            SizeAfterKeyboard()
        End Sub
        ''' <summary>
        ''' The list fills the client area from (1,1) and gives up the keyboard's height while it is
        ''' enabled. With a 240x268 client area and an 80-pixel keyboard, the list is 239 wide and
        ''' 187 tall.
        ''' </summary>
        Private Sub SizeAfterKeyboard()
            Dim KeyboardHeight As Integer = 0
            Try
                If InputKeyboard.Enabled Then
                    KeyboardHeight = InputKeyboard.Bounds.Height
                Else
                    KeyboardHeight = 0
                End If

                Messages.Top = 1
                Messages.Left = 1
                Messages.Width = Me.ClientRectangle.Width - 1
                Messages.Height = Me.ClientRectangle.Height - 1 - KeyboardHeight
            Catch ex As Exception

            End Try
        End Sub
        Private Sub MessagesForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            SizeAfterKeyboard()
        End Sub

        ''' <summary>
        ''' The items are enabled before the lookup. If FocusedItem is Nothing or its Tag won't
        ''' convert, the Catch disables them again and sets the ID to 0, which both action handlers
        ''' treat as no selection.
        ''' </summary>
        Private Sub Messages_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Messages.SelectedIndexChanged
            Try
                Me.MenuItem2.Enabled = True
                Me.MenuItem3.Enabled = True
                AppState.AppState.SelectedMessageID = CInt(Messages.FocusedItem.Tag)
            Catch ex As Exception
                Me.MenuItem2.Enabled = False : Me.MenuItem3.Enabled = False : AppState.AppState.SelectedMessageID = 0

            End Try
        End Sub

        Private Sub MenuItem5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Runs only with a positive selected ID. It sets MessageLoaded, keeps this form in
        ''' AppState.frmRetMessage and turns the row white. It then sends a decoded command prefix
        ''' followed by the ID.
        ''' </summary>
        Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
            If AppState.AppState.SelectedMessageID > 0 Then
                Try
                    AppState.AppState.MessageLoaded = True
                    Cursor.Current = Cursors.WaitCursor
                    Messages.FocusedItem.BackColor = Color.White
                    AppState.AppState.frmRetMessage = Me
                    My.Forms.ChatForm.DisplayServerLine(TextDecoder.StringDecoder.Decode("TQBFAE0ATwBTAEUAUgBWACAAUgBFAEEARAAgAA==") + AppState.AppState.SelectedMessageID.ToString, "", "")
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' After a Yes/No confirmation, marks the entry deleted locally, sends the decoded delete
        ''' command with the ID, and replaces this form with a fresh one.
        ''' </summary>
        Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
            If AppState.AppState.SelectedMessageID > 0 Then
                Dim answer As Microsoft.VisualBasic.MsgBoxResult
                Try
                    answer = MsgBox(TextDecoder.StringDecoder.Decode(""), MsgBoxStyle.YesNo + MsgBoxStyle.Question)

                    If answer = MsgBoxResult.Yes Then
                        AppState.AppState.FullMessageDelete = True
                        Dim a As Integer = 0
                        For a = 1 To UBound(AppState.AppState.AllMessages)
                            ' MessageID is compared with the selected ID converted to a string.
                            If AppState.AppState.AllMessages(a).MessageID = AppState.AppState.SelectedMessageID.ToString Then
                                AppState.AppState.AllMessages(a).MessageDeleted = True
                                ' Only the first entry with a matching ID is marked, even if
                                ' duplicates exist.
                                Exit For
                            End If
                        Next
                        Cursor.Current = Cursors.WaitCursor
                        My.Forms.ChatForm.DisplayServerLine(TextDecoder.StringDecoder.Decode("TQBFAE0ATwBTAEUAUgBWACAARABFAEwAIAA=") + AppState.AppState.SelectedMessageID.ToString, "", "")
                        ' The new form runs LoadData again, so the entry just marked deleted no
                        ' longer appears.
                        Dim frmI As New MessagesForm
                        frmI.Show()
                        ' The new-message picture is hidden, and its Tag is set to a decoded
                        ' value, only when AppState reports no new messages remain.
                        If AppState.AppState.HasNewMessages() = False Then
                            My.Forms.ChatForm.PicnewMessage.Visible = False
                            My.Forms.ChatForm.PicnewMessage.Tag = TextDecoder.StringDecoder.Decode("aABpAGQAZQA=")
                        End If
                        Cursor.Current = Cursors.Default

                        ' This form closes only after its replacement has been shown.
                        Me.Close()
                    End If
                Catch ex As Exception

                End Try

            End If
        End Sub
    End Class
End Namespace
