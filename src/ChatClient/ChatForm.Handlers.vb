Imports System.IO
Imports System.Threading
Imports TextDecoder

Namespace ChatClient
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works out the user name by removing a fixed decoded prefix from the clicked PictureBox's
    ''' Name, not from its Tag as the other click handlers here do. It opens a chat tab only if the
    ''' box is enabled and the trimmed name is longer than one character.
    ''' </summary>
    Private Sub OpenChat_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)

        Dim unm As String
        unm = tP.Name.ToString.Replace(StringDecoder.Decode("UABpAGMAVABhAGwAawBPAG4AbABpAG4AZQA="), "")
        If tP.Enabled = True AndAlso unm.Trim.Length > 1 Then

            ' When not connected, the message box has only an OK button, so it always returns Ok
            ' and the handler always stops here without opening a tab.
            If _isConnected = False Then
                Dim msgH As MsgBoxResult = MsgBox(StringDecoder.Decode("WQBvAHUAIABhAHIAZQAgAE8AZgBmAGwAaQBuAGUALgANAAoAWQBvAHUAcgAgAG0AZQBzAHMAYQBnAGUAIAB0AG8AIAA=") _
                 + unm + StringDecoder.Decode("IABjAGEAbgBuAG8AdAAgAGIAZQAgAHMAZQBuAHQALgA="), _
                 MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
                If msgH = MsgBoxResult.Ok Then Return
            End If

            ' With offline messages allowed, an offline user still gets a tab once the Yes/No
            ' prompt is answered Yes. Without it, an offline user is refused and only an online
            ' user gets a tab.
            If AppState.AppState.AllowOfflineMessages = True Then
                If AppState.AppState.IsUserOnline(unm) = False Then
                    Dim MsgBoxHandler As MsgBoxResult = MsgBox(unm + StringDecoder.Decode("IABpAHMAIABPAGYAZgBsAGkAbgBlAC4ADQAKAA==") + unm + StringDecoder.Decode _
                     ("IAB3AGkAbABsACAAcgBlAGMAZQBpAHYAZQAgAHkAbwB1AHIAIABtAGUAcwBzAGEAZwBlACAAdABoAGUAIABuAGUAeAB0ACAAdABpAG0AZQAgAHcAaABlAHIAZQAgAGkAdAAgAHcAaQBs" + _
                    "AGwAIABiAGUAIABvAG4AbABpAG4AZQAuAA0ACgBDAG8AbgB0AGkAbgB1AGUAIAA/AA=="), MsgBoxStyle.YesNo Or MsgBoxStyle.Information)

                    If MsgBoxHandler = MsgBoxResult.No Then Return
                End If

                ' Reached for an online user, or for an offline user after Yes. AddChannelTab
                ' receives the bare name with True.
                AddChannelTab(unm, True)

            Else

                If AppState.AppState.IsUserOnline(unm) = False Then
                    MsgBox(unm + StringDecoder.Decode("IABpAHMAIABPAGYAZgBsAGkAbgBlAC4A") + unm + StringDecoder.Decode("IABjAGEAbgBuAG8AdAAgAGIAZQAgAHMAZQBuAHQALgA="), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
                Else

                    Call AddChannelTab(unm, True)

                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' The mouse handlers below give a button its pressed or released look. They copy the Image of
    ''' a template PictureBox on the form onto the sender, which must be a PictureBox or the
    ''' DirectCast throws.
    ''' </summary>
    Private Sub ShowTalkDownImage( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicTalkDown.Image

    End Sub

    Private Sub ShowTalkImage( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicTalk.Image


    End Sub

    Private Sub ShowDelFriendDownImage( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicDelFriendDown.Image


    End Sub

    Private Sub ShowDelFriendImage( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicDelFriend.Image


    End Sub


    ''' <summary>
    ''' The name comes from the PictureBox Tag, so it must hold a String. Names of one character or
    ''' blank are ignored, and nothing changes unless the user answers Yes.
    ''' </summary>
    Private Sub RemoveFriend_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        Dim unm As String
        unm = CType(tP.Tag, String)
        If tP.Enabled = True AndAlso unm.Trim.Length > 1 Then

            Dim MsgBoxHandler As MsgBoxResult = MsgBox(StringDecoder.Decode("RABvACAAeQBvAHUAIAByAGUAYQBsAHkAIAB3AGEAbgB0ACAAdABvACAAcgBlAG0AbwB2AGUAIAA=") _
            + unm + StringDecoder.Decode("IABmAHIAbwBtACAAZgByAGkAZQBuAGQAcwAgAGwAaQBzAHQAIAA/AA==" _
            ), MsgBoxStyle.YesNo Or MsgBoxStyle.Question)

            If MsgBoxHandler = MsgBoxResult.No Then Return

            Dim i As Integer = 0
            Try

                ' Scanning starts at index 1, so slot 0 of Contacts is never checked. Only the
                ' first contact with an exactly matching UserName is flagged. The entry is marked
                ' IsDeleted and left in the array, so the array length stays the same.
                For i = 1 To UBound(AppState.AppState.Contacts)

                    If AppState.AppState.Contacts(i).UserName = unm Then
                        AppState.AppState.Contacts(i).IsDeleted = True
                        Exit For
                    End If

                Next

                ' The friend list is rebuilt first and the contacts refreshed after. When
                ' connected, the command from ContactsCommand is then passed to DisplayServerLine
                ' so the server side gets the updated list.
                AppState.AppState.RebuildFriends()
                AppState.AppState.RefreshContacts()

                If _isConnected = True Then
                    DisplayServerLine(AppState.AppState.ContactsCommand(), "", "")
                End If

            Catch ex As Exception
                ' Any exception raised while flagging or rebuilding appears as a warning box and
                ' does not propagate.
                MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Queues a file offer to the user named in the Tag. It goes ahead only when connected, when
    ''' the user is online and when the user confirms. The OkOnly boxes always return Ok, so either
    ''' failed check ends the handler.
    ''' </summary>
    Private Sub SendFile_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        Dim unm As String
        unm = CType(tP.Tag, String)
        If tP.Enabled = True AndAlso unm.Trim.Length > 1 Then

            If _isConnected = False Then
                Dim MsgBoxHandler As MsgBoxResult = MsgBox(StringDecoder.Decode(""), _
                MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
                If MsgBoxHandler = MsgBoxResult.Ok Then Return
            End If

            If AppState.AppState.IsUserOnline(unm) = False Then
                Dim MsgBoxHandler As MsgBoxResult = MsgBox(unm + StringDecoder.Decode(""), _
                MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)

                If MsgBoxHandler = MsgBoxResult.Ok Then Return
            Else
                Dim MsgBoxHandler As MsgBoxResult = MsgBox(StringDecoder.Decode("UwBlAG4AZAAgAGYAaQBsAGUAIAB0AG8AIAA=") + unm + StringDecoder.Decode("DQAKAEMAbwBuAHQAaQBuAHUAZQA/AA=="), _
                MsgBoxStyle.YesNo Or MsgBoxStyle.Question)

                If MsgBoxHandler = MsgBoxResult.No Then Return

                Dim recipient As String = ""
                recipient = unm
                ' Six single decoded characters are stripped from the name before it is stored as
                ' the recipient. MenuItem13_Click strips the same set from a nick.
                recipient = recipient.Replace(StringDecoder.Decode("KwA="), "")
                recipient = recipient.Replace(StringDecoder.Decode("WwA="), "")
                recipient = recipient.Replace(StringDecoder.Decode("XQA="), "")
                recipient = recipient.Replace(StringDecoder.Decode("QAA="), "")
                recipient = recipient.Replace(StringDecoder.Decode("CgA="), "")
                recipient = recipient.Replace(StringDecoder.Decode("DQA="), "")

                Dim openF As New OpenFileDialog
                If openF.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    Dim c As String = openF.FileName
                    Dim shortFs As New FileInfo(c)
                    Dim fileName As String = c
                    ' Reversing the path, keeping the characters before the first decoded marker
                    ' and reversing back yields the text after the marker's last occurrence.
                    ' IndexOf is zero-based, so it equals the count of characters that come before
                    ' the marker.
                    fileName = StrReverse(fileName)
                    fileName = Mid(fileName, 1, fileName.IndexOf(StringDecoder.Decode("XAA=")))
                    fileName = StrReverse(fileName)
                    Dim sizeB As Long = shortFs.Length

                    ' The counter is raised first and then used as the new upper bound, so entries
                    ' live at 1..FilesToSendCount and slot 0 stays unused. For example, a count of
                    ' 2 becomes 3, the array is resized to 0..3, and the new FileEntry goes into
                    ' index 3.
                    AppState.AppState.FilesToSendCount += 1
                    ReDim Preserve AppState.AppState.FilesToSend(AppState.AppState.FilesToSendCount)
                    AppState.AppState.FilesToSend(AppState.AppState.FilesToSendCount) = New FileEntry
                    AppState.AppState.FilesToSend(AppState.AppState.FilesToSendCount).FileName = fileName
                    AppState.AppState.FilesToSend(AppState.AppState.FilesToSendCount).FullPath = c
                    ' The size is stored as text. TimerEvents_Tick converts it back with CType to
                    ' Long and puts it into the offer line.
                    AppState.AppState.FilesToSend(AppState.AppState.FilesToSendCount).FileSize = CStr(sizeB)
                    AppState.AppState.FilesToSend(AppState.AppState.FilesToSendCount).RecipientName = recipient
                    AppState.AppState.FilesToSend(AppState.AppState.FilesToSendCount).SendRequest = True

                End If

            End If ' meme exist

        End If ' length 
    End Sub

    Private Sub ShowUploadDownImage( _
       ByVal sender As System.Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicUploadDown.Image


    End Sub

    Private Sub ShowUploadImage( _
       ByVal sender As System.Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicUploadDef.Image


    End Sub
    ''' <summary>
    ''' Asks the server about the tagged user. The request is sent only when the PictureBox is
    ''' enabled, the name is longer than one character, the client is connected and the user is
    ''' online. Every other path returns first.
    ''' </summary>
    Private Sub Whois_Click( _
    ByVal sender As Object, _
    ByVal e As System.EventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        Dim unm As String
        unm = CType(tP.Tag, String)
        If tP.Enabled = True AndAlso unm.Trim.Length > 1 Then

            If _isConnected = False Then
                Dim msgH As MsgBoxResult = MsgBox(StringDecoder.Decode(""), _
                 MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
                If msgH = MsgBoxResult.Ok Then Return
            End If

            If AppState.AppState.IsUserOnline(unm) = False Then

                MsgBox(unm + StringDecoder.Decode(""), _
                MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
                Return

            End If

        Else : Return
        End If  ' enabled 

        ' The three result arrays are reset to a single slot and WhoisPending is set before the
        ' request goes out. This way the replies collect into empty arrays and can be told apart
        ' from unrelated server lines.
        ReDim AppState.AppState.WhoisNames(0)
        ReDim AppState.AppState.WhoisChannels(0)
        ReDim AppState.AppState.WhoisServers(0)
        AppState.AppState.WhoisPending = True

        ' Cursor.Current changes only the current cursor. Nothing in this handler resets it, so
        ' the code that handles the reply must do that.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        DisplayServerLine(StringDecoder.Decode("VwBIAE8ASQBTACAA") & unm, "", "")

    End Sub

    Private Sub ShowFindDownImage( _
    ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicFinddown.Image


    End Sub

    Private Sub ShowFindUpImage( _
        ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs)

        Dim tP As PictureBox = DirectCast(sender, PictureBox)
        tP.Image = Me.PicFindUp.Image


    End Sub


    ''' <summary>
    ''' Adds a menu item under MenuItem11 whose text is the tab name; clicking it closes the private
    ''' tab that has exactly that text. The parent menu is enabled each time an item is added.
    ''' </summary>
    Private Sub AddPrivateTabMenuItem(ByVal tabName As String, Optional ByVal enabled As Boolean = True)
        Dim item As MenuItem = New MenuItem
        item.Text = tabName
        item.Enabled = enabled

        MenuItem11.MenuItems.Add(item)
        MenuItem11.Enabled = True
        AddHandler item.Click, AddressOf ClosePrivateTab_Click
    End Sub


    Private Sub ClosePrivateTab_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim clicked As MenuItem = CType(sender, MenuItem)

        Dim i As Integer = 0
        ' The counter grows on every close. Appending it to the page's Name and Text makes them
        ' differ from the clicked text before disposal, and each closed page gets a different
        ' suffix.
        _closedTabCount += 1
        ' Starts at page 1, so the first tab page can never be closed from this menu. Only the
        ' first page whose Text matches exactly is torn down.
        For i = 1 To (TabC.TabPages.Count - 1)
            If TabC.TabPages(i).Text = clicked.Text Then
                TabC.TabPages(i).Name = StringDecoder.Decode("") & TabC.TabPages(i).Name & _closedTabCount
                TabC.TabPages(i).Text = StringDecoder.Decode("") & TabC.TabPages(i).Text & _closedTabCount

                Dim ivx As Integer = 0

                ' Every chat label whose Tag matches, ignoring case, is renamed and disposed. For
                ' panels, only the first matching Name is handled, because of Exit For.
                For ivx = 1 To UBound(Me._chatLabels)
                    If Me._chatLabels(ivx).Tag.ToString.ToLower = clicked.Text.ToLower Then
                        Me._chatLabels(ivx).Tag = StringDecoder.Decode("") & TabC.TabPages(i).Name & _closedTabCount
                        Me._chatLabels(ivx).Dispose()
                    End If
                Next

                For ivx = 1 To UBound(Me._chatPanels)
                    If Me._chatPanels(ivx).Name.ToLower = clicked.Text.ToLower Then
                        Me._chatPanels(ivx).Name = StringDecoder.Decode("") & Me._chatPanels(ivx).Name & _closedTabCount
                        Me._chatPanels(ivx).Dispose()
                        Exit For
                    End If
                Next

                TabC.TabPages(i).Controls.Clear()
                TabC.TabPages(i).Dispose()
                Exit For
            End If
        Next

        ' The count is checked before the item is removed, so a value under 2 means this was the
        ' last item and the parent menu is turned off.
        If MenuItem11.MenuItems.Count < 2 Then MenuItem11.Enabled = False
        MenuItem11.MenuItems.Remove(clicked)
        RemoveHandler clicked.Click, AddressOf ClosePrivateTab_Click
        clicked = Nothing
    End Sub


    ''' <summary>
    ''' Mirrors AddPrivateTabMenuItem for channels. The items go under MenuItem9 and are wired to
    ''' LeaveChannel_Click.
    ''' </summary>
    Private Sub AddChannelTabMenuItem(ByVal tabName As String, Optional ByVal enabled As Boolean = True)
        Dim item As MenuItem = New MenuItem
        item.Text = tabName
        item.Enabled = enabled

        MenuItem9.MenuItems.Add(item)
        MenuItem9.Enabled = True
        AddHandler item.Click, AddressOf LeaveChannel_Click
    End Sub

    Private Sub LeaveChannel_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim clicked As MenuItem = CType(sender, MenuItem)
        ' The server command with the channel name is sent before the local tab is torn down, so
        ' it goes out even if the teardown below fails.
        DisplayServerLine(StringDecoder.Decode("UABBAFIAVAAgAA==") & clicked.Text, "", "")

        Dim i As Integer = 0
        _closedTabCount = _closedTabCount + 1

        ' Same teardown as ClosePrivateTab_Click. Any exception is swallowed, and then the menu
        ' item may stay in place, still wired to this handler.
        Try

            For i = 1 To (TabC.TabPages.Count - 1)

                If TabC.TabPages(i).Text = clicked.Text Then
                    TabC.TabPages(i).Name = StringDecoder.Decode("") & TabC.TabPages(i).Name & _closedTabCount
                    TabC.TabPages(i).Text = StringDecoder.Decode("") & TabC.TabPages(i).Text & _closedTabCount
                    Dim ivx As Integer = 0
                    For ivx = 1 To UBound(Me._chatLabels)
                        If Me._chatLabels(ivx).Tag.ToString.ToLower = clicked.Text.ToLower Then
                            Me._chatLabels(ivx).Tag = StringDecoder.Decode("") & TabC.TabPages(i).Name & _closedTabCount
                            Me._chatLabels(ivx).Dispose()
                        End If
                    Next

                    For ivx = 1 To UBound(Me._chatPanels)
                        If Me._chatPanels(ivx).Name.ToLower = clicked.Text.ToLower Then
                            Me._chatPanels(ivx).Name = StringDecoder.Decode("") & Me._chatPanels(ivx).Name & _closedTabCount
                            Me._chatPanels(ivx).Dispose()
                            Exit For
                        End If
                    Next

                    TabC.TabPages(i).Controls.Clear()
                    TabC.TabPages(i).Dispose()
                    Exit For
                End If

            Next

            If MenuItem9.MenuItems.Count < 2 Then MenuItem9.Enabled = False
            MenuItem9.MenuItems.Remove(clicked)

            RemoveHandler clicked.Click, AddressOf LeaveChannel_Click
            clicked = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets _namesPending before sending the command for the selected tab's Name, so the reply can
    ''' be recognised when it arrives.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim tabName As String = ""
        tabName = TabC.TabPages(TabC.SelectedIndex).Name
        _namesPending = True
        DisplayServerLine(StringDecoder.Decode("TgBBAE0ARQBTACAA") & tabName, "", "")
    End Sub

    ''' <summary>
    ''' Close raises the Closing event, so the exit confirmation in ChatForm_Closing still applies.
    ''' </summary>
    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Me.Close()

    End Sub

    ''' <summary>
    ''' Answering No sets Cancel and keeps the form open. Otherwise every queued and received
    ''' transfer is flagged IsClosed before its reference is dropped, and both arrays shrink back to
    ''' the single unused slot 0.
    ''' </summary>
    Private Sub ChatForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim msgH As MsgBoxResult = MsgBox(StringDecoder.Decode("RABvACAAeQBvAHUAIAByAGUAYQBsAHkAIAB3AGEAbgB0ACAAdABvACAAZQB4AGkAdAA/AA=="), _
        MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
        If msgH = MsgBoxResult.No Then e.Cancel = True : Return


        Dim i As Integer = 0
        For i = 1 To UBound(AppState.AppState.FilesToSend)

            AppState.AppState.FilesToSend(i).IsClosed = True
            AppState.AppState.FilesToSend(i) = Nothing

        Next

        ReDim AppState.AppState.FilesToSend(0)

        For i = 1 To UBound(AppState.AppState.FilesReceived)
            AppState.AppState.FilesReceived(i).IsClosed = True
            AppState.AppState.FilesReceived(i) = Nothing

        Next

        ReDim AppState.AppState.FilesReceived(0)

        ' The command is sent only while connected. Settings are saved on Dispose only if a
        ' non-blank last user name exists and RememberUser is set. The And evaluates both sides.
        If _isConnected = True Then DisplayServerLine(StringDecoder.Decode("UQBVAEkAVAA="), "", "")
        If AppState.AppState.LastUserName.Trim.Length > 0 And AppState.AppState.RememberUser = True Then _
        AppState.AppState.SettingsFile.SaveOnDispose = True

        AppState.AppState.SettingsFile.Dispose()
        RemoveHandler Me.Closing, AddressOf ChatForm_Closing ' Mono's Application.Exit closes this form again: ask once
        Application.Exit()

    End Sub

    Private Sub ChatForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MinimizeBox = False

        ' Three PictureBoxes hold the frames of the new-message animation. PicnewMessage then
        ' starts on the second frame's image.
        Me._animationFrames(0) = New PictureBox
        Me._animationFrames(0).Image = Me.PicnewMessage.Image
        Me._animationFrames(1) = New PictureBox
        Me._animationFrames(1).Image = Me.PicnewMessage2.Image
        Me._animationFrames(2) = New PictureBox
        Me._animationFrames(2).Image = Me.PicnewMessage3.Image

        Me.PicnewMessage.Image = Me.PicnewMessage2.Image

        ' A failure in LoadSettings is ignored, so the friends list is still loaded and the
        ' contacts refreshed.
        Try
            AppState.AppState.LoadSettings()

        Catch ex As Exception

        End Try

        AppState.AppState.LoadFriends()
        AppState.AppState.RefreshContacts()

        ' Stays off until TabC_SelectedIndexChanged enables it for a suitable tab while connected.
        Me.MenuItem3.Enabled = False


    End Sub

    Private Sub ChatForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        LayoutControls()


    End Sub


    ''' <summary>
    ''' Runs once per enable, because it turns itself off first. On later runs the previous connect
    ''' thread is aborted and a new ThreadStart is built. Connect then runs on a background thread,
    ''' which does not keep the process alive once the application exits.
    ''' </summary>
    Private Sub TimerStartConn_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStartConn.Tick

        Me.TimerStartConn.Enabled = False

        If Me._connectThreadStart Is Nothing Then
            Me._connectThreadStart = New ThreadStart(AddressOf Connect)
        Else
            Me._connectThread.Abort() : Me._connectThread = Nothing : Me._connectThreadStart = Nothing
            Me._connectThreadStart = New ThreadStart(AddressOf Connect)
        End If

        Me._connectThread = New Thread(Me._connectThreadStart)
        Me._connectThread.IsBackground = True
        Me._connectThread.Start()

    End Sub

    ''' <summary>
    ''' Polls PendingEvent, a code shared through AppState. Code 1 disconnects, codes 2 and 4 start
    ''' TimerWatchUsers, and code 3 sends a line for each tab past the first whose text starts with
    ''' the decoded marker. Each handled code is reset to 0 so it runs once.
    ''' </summary>
    Private Sub TimerEvents_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerEvents.Tick

        Select Case AppState.AppState.PendingEvent

            Case 1
                Disconnect()
                AppState.AppState.PendingEvent = 0

            Case 2
                If Me.TimerWatchUsers.Enabled = False Then Me.TimerWatchUsers.Enabled = True
                AppState.AppState.PendingEvent = 0
            Case 3
                AppState.AppState.PendingEvent = 0
                Dim i As Integer = 0
                For i = 1 To (TabC.TabPages.Count - 1)
                    If TabC.TabPages(i).Text.StartsWith(StringDecoder.Decode("IwA=")) Then
                        DisplayServerLine(StringDecoder.Decode("") + Me.TabC.TabPages(i).Text, "", "")
                    End If
                Next

            Case 4
                If Me.TimerWatchUsers.Enabled = False Then Me.TimerWatchUsers.Enabled = True
                AppState.AppState.PendingEvent = 0

        End Select

        ' loop thrue all oor progress bar 
        Dim d4 As Integer = 0

        ' The whole loop shares one Try, so an exception on one entry skips the later entries
        ' until the next tick.
        Try

            ' Receive progress is worked out as a percentage. For example, 512 of 2048 bytes gives
            ' 25, and a size of zero counts as 100. At 100 or more, the entry's completion link is
            ' shown, tagged with SavedPath; below that, the label shows the percentage.
            If AppState.AppState.FilesReceivedCount > 0 Then
                For d4 = 1 To UBound(AppState.AppState.FilesReceived)

                    Dim receivedBytes As Long = 0
                    Dim fileSize As Long = 0
                    Dim percent As Long = 0
                    receivedBytes = AppState.AppState.FilesReceived(d4).TransferredBytes
                    fileSize = CType(AppState.AppState.FilesReceived(d4).FileSize, Long)
                    If fileSize > 0 Then percent = (receivedBytes / fileSize) * 100 Else percent = 100

                    If percent >= 100 Then
                        _completedLinks(d4).Tag = AppState.AppState.FilesReceived(d4).SavedPath
                        Me._completedLinks(d4).Visible = True
                        Me._completedLinks(d4).BringToFront()
                    Else
                        _dccPercentLabels(d4).Text = percent.ToString & StringDecoder.Decode("JQA=")
                    End If
                    _dccProgressBars(d4).Value = percent

                Next
            End If

        Catch ex As Exception

        End Try

        If AppState.AppState.FilesToSendCount > 0 Then
            Try

                For d4 = 1 To UBound(AppState.AppState.FilesToSend)
                    If AppState.AppState.FilesToSend(d4).RequestSent = True Then


                        ' RequestSent is cleared before the offer is built, so each entry's offer
                        ' is sent only once. The line is built from the recipient, the file name,
                        ' the local address turned into a number by AddressToNumber, the port and
                        ' the size.
                        AppState.AppState.FilesToSend(d4).RequestSent = False
                        Dim offer As String = ""
                        offer = StringDecoder.Decode("UABSAEkAVgBNAFMARwAgAA==") & AppState.AppState.FilesToSend(d4).RecipientName & StringDecoder.Decode("IAA6AAEARABDAEMAIABTAEUATgBEACAA") + _
                        AppState.AppState.FilesToSend(d4).FileName & StringDecoder.Decode("IAA=") _
                        & AppState.AppState.AddressToNumber(AppState.AppState.FilesToSend(d4).LocalAddress) & StringDecoder.Decode("IAA=") & AppState.AppState.FilesToSend(d4).Port & _
                        StringDecoder.Decode("IAA=") & AppState.AppState.FilesToSend(d4).FileSize & StringDecoder.Decode("AQA=")
                        DisplayServerLine(offer, "", "")

                        ' After the offer is sent, an entry for the recipient and file is added.
                        ' The loop below relies on its label and progress bar existing at the same
                        ' index.
                        AddMessageEntry(AppState.AppState.FilesToSend(d4).RecipientName, AppState.AppState.FilesToSend(d4).FileName)

                    End If
                Next

            Catch ex As Exception

            End Try

            Try

                For d4 = 1 To UBound(AppState.AppState.FilesToSend)

                    Dim sentBytes As Long = 0
                    Dim fileSize As Long = 0
                    Dim percent As Long = 0

                    sentBytes = AppState.AppState.FilesToSend(d4).SentBytes
                    fileSize = CType(AppState.AppState.FilesToSend(d4).FileSize, Long)
                    ' Send progress uses the same formula as the receive side. For example, 300 of
                    ' 1200 bytes shows 25, and a zero size shows 100.
                    If fileSize > 0 Then percent = (sentBytes / fileSize) * 100 Else percent = 100
                    _entryTitleLabels(d4).Text = percent.ToString & StringDecoder.Decode("JQA=")
                    _entryProgressBars(d4).Value = percent

                Next

            Catch ex As Exception

            End Try
        End If


        ' Runs on every tick, whether or not any transfers exist.
        UpdateNewMessageIndicator()

    End Sub

    ''' <summary>
    ''' The options form is shown modeless, so the chat form stays usable behind it.
    ''' </summary>
    Private Sub MenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem10.Click

        Dim options As New IrcOptions.OptionsForm()
        options.Show()

    End Sub

    ''' <summary>
    ''' Tabs whose Name matches one of the fixed decoded names, or contains the decoded marker past
    ''' index 0, have MenuItem5 and MenuItem3 disabled. Exit Try skips the rest, but the indicator
    ''' update after End Try still runs.
    ''' </summary>
    Private Sub TabC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabC.SelectedIndexChanged
        Dim tabName As String
        Try
            tabName = TabC.TabPages(TabC.SelectedIndex).Name

            Select Case tabName
                Case StringDecoder.Decode("UwBlAHIAdgBFAEUAQQAxADMANgA2ADcAOAA4ADEANAA=")
                    MenuItem5.Enabled = False
                    MenuItem3.Enabled = False
                    MenuItem5.Text = StringDecoder.Decode("")
                    Exit Try
                Case StringDecoder.Decode("")
                    MenuItem5.Enabled = False
                    MenuItem3.Enabled = False
                    MenuItem5.Text = StringDecoder.Decode("")
                    Exit Try
                Case StringDecoder.Decode("RABvAHcAbgBFAEUAQQAxADMANgA2ADcAOAA4ADEAMQA=")
                    MenuItem5.Enabled = False
                    MenuItem3.Enabled = False
                    MenuItem5.Text = StringDecoder.Decode("")
                    Exit Try
                Case StringDecoder.Decode("")
                    MenuItem5.Enabled = False
                    MenuItem3.Enabled = False
                    MenuItem5.Text = StringDecoder.Decode("")
                    Exit Try
            End Select

            Select Case tabName.IndexOf(StringDecoder.Decode(""))
                Case Is > 0
                    MenuItem5.Enabled = False
                    MenuItem3.Enabled = False
                    MenuItem5.Text = StringDecoder.Decode("")
                    Exit Try
            End Select
            ' When not connected, both menu items keep whatever state they had. When connected,
            ' MenuItem5 stays enabled and gets a composed caption only for names starting with the
            ' decoded marker.
            If _isConnected = True Then
                MenuItem5.Enabled = True : MenuItem3.Enabled = True

                If tabName.StartsWith(StringDecoder.Decode("IwA=")) Then
                    MenuItem5.Enabled = True
                    MenuItem5.Text = StringDecoder.Decode("TABpAHMAdAAgAA==") & tabName & StringDecoder.Decode("IABVAHMAZQByAHMA")
                Else
                    MenuItem5.Enabled = False
                    MenuItem5.Text = StringDecoder.Decode("")
                End If
            End If
        Catch ex As Exception

        End Try

        UpdateNewMessageIndicator()

    End Sub

    ''' <summary>
    ''' TimerEvents_Tick starts this timer. While WatchStatus equals the decoded value, it re-sends
    ''' the contacts command every 15000 ms (15 s). Otherwise it refreshes the contacts once and
    ''' stops itself.
    ''' </summary>
    Private Sub TimerWatchUsers_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerWatchUsers.Tick

        If AppState.AppState.WatchStatus = StringDecoder.Decode("SQBTAE8ATgA=") Then
            Me.TimerWatchUsers.Interval = 15000
            SendLine(AppState.AppState.ContactsCommand())
        Else
            AppState.AppState.RefreshContacts()
            Me.TimerWatchUsers.Enabled = False

        End If

    End Sub

    ''' <summary>
    ''' The nick is taken from MenuItem13's caption after removing a decoded prefix and the same six
    ''' characters that SendFile_Click strips. A tab opens only if more than one character remains.
    ''' </summary>
    Private Sub MenuItem13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem13.Click
        Dim nick As String = ""
        nick = MenuItem13.Text.Replace(StringDecoder.Decode("VABhAGwAawAgAHQAbwAgAA=="), "")
        nick = nick.Replace(StringDecoder.Decode("KwA="), "")
        nick = nick.Replace(StringDecoder.Decode("WwA="), "")
        nick = nick.Replace(StringDecoder.Decode("XQA="), "")
        nick = nick.Replace(StringDecoder.Decode("QAA="), "")
        nick = nick.Replace(StringDecoder.Decode("CgA="), "")
        nick = nick.Replace(StringDecoder.Decode("DQA="), "")

        If nick.Trim.Length > 1 Then

            AddChannelTab(nick, True)
        End If


    End Sub
End Class
End Namespace
