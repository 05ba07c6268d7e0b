Namespace ChatClient
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when MenuItem14 is clicked. The recipient's nick comes from the item's own caption: a
    ''' decoded prefix token is cut out, then each of several decoded one-character tokens. The file
    ''' the user then picks is queued in AppState.FilesToSend for that nick. Cancelling the dialog
    ''' queues nothing.
    ''' </summary>
    Private Sub AddFileToSend(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem14.Click
        Dim tmpSourceFile As String = ""
        Dim recipient As String = MenuItem14.Text.Replace(StringDecoder.Decode("UwBlAG4AZAAgAEYAaQBsAGUAIAB0AG8AIAA="), "")
        recipient = recipient.Replace(StringDecoder.Decode("KwA="), "")
        recipient = recipient.Replace(StringDecoder.Decode("WwA="), "")
        recipient = recipient.Replace(StringDecoder.Decode("XQA="), "")
        recipient = recipient.Replace(StringDecoder.Decode("QAA="), "")
        recipient = recipient.Replace(StringDecoder.Decode("CgA="), "")
        recipient = recipient.Replace(StringDecoder.Decode("DQA="), "")
        Dim ofd As New System.Windows.Forms.OpenFileDialog
        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            tmpSourceFile = ofd.FileName
            Dim fileName As String = tmpSourceFile
            ' The path is reversed, cut at the first decoded separator token, then reversed back.
            ' That leaves only the text after the last separator, so a path ending in a separator
            ' and "notes.txt" gives "notes.txt".
            fileName = StrReverse(fileName)
            fileName = Mid(fileName, 1, fileName.IndexOf(StringDecoder.Decode("XAA=")))
            fileName = StrReverse(fileName)
            Dim fi As New System.IO.FileInfo(tmpSourceFile)
            Dim fSize As Long = fi.Length
            ' FilesToSendCount is raised before the resize and then used as the new index, so slot
            ' 0 is never filled and entries sit at 1 to FilesToSendCount. From a count of 0, the
            ' array becomes two elements long and the entry goes into index 1.
            AppState.FilesToSendCount += 1
            ReDim Preserve AppState.FilesToSend(AppState.FilesToSendCount)
            AppState.FilesToSend(AppState.FilesToSendCount) = New FileEntry
            AppState.FilesToSend(AppState.FilesToSendCount).FileName = fileName
            AppState.FilesToSend(AppState.FilesToSendCount).FullPath = tmpSourceFile
            ' FileEntry.FileSize is a String, so the Long length is stored as its text.
            AppState.FilesToSend(AppState.FilesToSendCount).FileSize = fSize
            AppState.FilesToSend(AppState.FilesToSendCount).RecipientName = recipient
            ' SendRequest must be set last, because its setter starts a listener whose accept
            ' callback reads FullPath, so the other fields have to be in place first.
            AppState.FilesToSend(AppState.FilesToSendCount).SendRequest = True
        End If
        ' The dialog is disposed whether or not a file was chosen.
        ofd.Dispose()
    End Sub
    ''' <summary>
    ''' MenuItem16 toggles one nick between added and removed, and its caption tells which. When the
    ''' caption starts with the decoded add token, the nick is appended to AppState.Contacts and the
    ''' caption is rewritten in the remove form. Otherwise the matching contact is flagged deleted
    ''' and the caption goes back to the add form. Both branches recover the nick by stripping the
    ''' caption's fixed wording and the same decoded one-character tokens used by AddFileToSend.
    ''' </summary>
    Private Sub HandleFriendMenuClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem16.Click
        Dim tFName As String
        If MenuItem16.Text.StartsWith(StringDecoder.Decode("QQBkAGQA")) Then
            ' Contacts grows by exactly one slot past its current upper bound, so with an upper
            ' bound of 3 the new nick lands in index 4.
            Dim index As Integer = UBound(AppState.Contacts) + 1
            ReDim Preserve AppState.Contacts(index)
            tFName = MenuItem16.Text.Replace(StringDecoder.Decode("QQBkAGQAIAA="), "").Replace(StringDecoder.Decode("IAB0AG8AIABGAHIAaQBlAG4AZABzAA=="), "")
            tFName = tFName.Replace(StringDecoder.Decode("KwA="), "")
            tFName = tFName.Replace(StringDecoder.Decode("WwA="), "")
            tFName = tFName.Replace(StringDecoder.Decode("XQA="), "")
            tFName = tFName.Replace(StringDecoder.Decode("QAA="), "")
            tFName = tFName.Replace(StringDecoder.Decode("CgA="), "")
            tFName = tFName.Replace(StringDecoder.Decode("DQA="), "")
            AppState.Contacts(index).UserName = tFName
            MenuItem16.Text = StringDecoder.Decode("UgBlAG0AbwB2AGUAIAA=") + tFName + StringDecoder.Decode("IABmAHIAbwBtACAARgByAGkAZQBuAGQAcwA=")


            ' The friends list is rebuilt only after Contacts holds the new nick, and the
            ' ContactsCommand line is then passed to DisplayServerLine.
            AppState.RebuildFriends()
            DisplayServerLine(AppState.ContactsCommand(), "", "")
        Else
            Dim i As Integer
            Dim tFriend As String = ""
            tFriend = MenuItem16.Text.Replace(StringDecoder.Decode("UgBlAG0AbwB2AGUAIAA="), "").Replace(StringDecoder.Decode("IABmAHIAbwBtACAARgByAGkAZQBuAGQAcwA="), "")
            tFriend = tFriend.Replace(StringDecoder.Decode("KwA="), "")
            tFriend = tFriend.Replace(StringDecoder.Decode("WwA="), "")
            tFriend = tFriend.Replace(StringDecoder.Decode("XQA="), "")
            tFriend = tFriend.Replace(StringDecoder.Decode("QAA="), "")
            tFriend = tFriend.Replace(StringDecoder.Decode("CgA="), "")
            tFriend = tFriend.Replace(StringDecoder.Decode("DQA="), "")

            i = 0

            Try
                ' The search starts at index 1, so slot 0 is never matched, and it stops at the
                ' first contact whose UserName equals the nick exactly. That entry is only flagged
                ' IsDeleted, not removed from the array.
                For i = 1 To UBound(AppState.Contacts)
                    If AppState.Contacts(i).UserName = tFriend Then
                        AppState.Contacts(i).IsDeleted = True
                        Exit For
                    End If
                Next
                ' The caption and lists are updated inside the Try after the search, so an
                ' exception in the search leaves the caption unchanged and is swallowed.
                MenuItem16.Text = StringDecoder.Decode("QQBkAGQAIAA=") + tFriend + StringDecoder.Decode("IAB0AG8AIABGAHIAaQBlAG4AZABzAA==")
                AppState.RebuildFriends()
                AppState.RefreshContacts()
                DisplayServerLine(AppState.ContactsCommand(), "", "")
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sizes the controls to the client area. TabC takes the full width and all the height except
    ''' TxtSend plus 2 pixels and, when InputKeyboard is enabled, the keyboard's height. TxtSend
    ''' sits one pixel below TabC. For a 300-pixel client height, a 20-pixel TxtSend and an 80-pixel
    ''' keyboard, TabC is 198 high and TxtSend.Top is 199.
    ''' </summary>
    Private Sub LayoutControls()
        Dim keyboardHeight As Integer
        Dim i As Integer
        keyboardHeight = 0
        Try
            If InputKeyboard.Enabled Then
                keyboardHeight = InputKeyboard.Bounds.Height
            Else
                keyboardHeight = 0
            End If
            TabC.Top = 0
            TabC.Left = 0
            TabC.Width = Me.ClientRectangle.Width
            TabC.Height = (Me.ClientRectangle.Height - (TxtSend.Height + 2) - keyboardHeight)
            txtDisplay.Left = 0
            txtDisplay.Top = 0

            txtDisplay.Left = 0
            TxtSend.Left = 0
            TxtSend.Top = TabC.Height + 1
            txtDisplay.Width = TabC.ClientRectangle.Width
            ' txtDisplay is kept 24 pixels shorter than TabC, and every panel below is sized to
            ' match txtDisplay.
            txtDisplay.Height = TabC.Height - 24
            TxtSend.Width = TabC.Width
        Catch ex As Exception
        End Try
        i = 1
        ' Each panel is resized in its own Try, so one failing panel does not stop the rest; slot
        ' 0 of _chatPanels is skipped.
        For i = 1 To UBound(_chatPanels)
            Try
                _chatPanels(i).Width = txtDisplay.Width
                _chatPanels(i).Height = txtDisplay.Height
            Catch myex As Exception : End Try
        Next

        Try
            DCCPanel.Width = txtDisplay.Width
            DCCPanel.Height = txtDisplay.Height
        Catch myex As Exception : End Try
        Try
            DCCPanelSend.Width = txtDisplay.Width
            DCCPanelSend.Height = txtDisplay.Height
        Catch myex As Exception : End Try
        Try
            FriendsPanelMain.Width = txtDisplay.Width
            FriendsPanelMain.Height = txtDisplay.Height
            ' LblStatus is placed so its right edge sits 25 pixels inside txtDisplay's width.
            LblStatus.Left = txtDisplay.Width - (LblStatus.Width + 25)
        Catch myex As Exception : End Try
    End Sub
    ''' <summary>
    ''' Turning the keyboard on or off changes the height left for TabC, so the whole layout is
    ''' redone.
    ''' </summary>
    Private Sub OnKeyboardChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputKeyboard.EnabledChanged
        LayoutControls()
    End Sub
    Private Sub OnOpenRoomSearch(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem17.Click
        Dim roomSearch As New RoomSearchForm
        roomSearch.Show()
    End Sub

    ''' <summary>
    ''' Runs as MenuItem1 opens and enables exactly one of the first two entries of MenuItem19, or
    ''' neither. If the selected tab's caption does not start with the decoded room token, both are
    ''' disabled. Otherwise the first is enabled when no entry of AppState.oClients has an oID equal
    ''' to the caption, and the second when one does.
    ''' </summary>
    Private Sub UpdateMenuState(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Popup
        Dim index As Integer = 0
        Dim i As Integer = 0
        Dim IsFound As Boolean = False
        i = 0
        i = TabC.SelectedIndex
        Try
            ' An empty caption makes Substring throw, and the Catch then lets the code fall
            ' through to the oClients search as if the caption had passed.
            If TabC.TabPages(i).Text.Substring(0, 1) <> StringDecoder.Decode("IwA=") Then
                MenuItem19.MenuItems.Item(0).Enabled = False
                MenuItem19.MenuItems.Item(1).Enabled = False
                Exit Sub
            End If

        Catch ex As Exception
        End Try
        ' A failure on one entry is caught, so the search moves on to the next.
        For index = LBound(AppState.oClients) To UBound(AppState.oClients)
            Try
                If AppState.oClients(index).oID = TabC.TabPages(i).Text Then
                    IsFound = True
                    Exit For
                End If
            Catch ex As Exception
            End Try
        Next
        If IsFound Then
            MenuItem19.MenuItems.Item(0).Enabled = False
            MenuItem19.MenuItems.Item(1).Enabled = True
        Else
            MenuItem19.MenuItems.Item(0).Enabled = True
            MenuItem19.MenuItems.Item(1).Enabled = False
        End If
    End Sub

    Private Sub OnShowMessagesForm(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicnewMessage.Click
        ' The decoded request line is sent before the messages form is opened.
        SendLine(StringDecoder.Decode("TQBFAE0ATwBTAEUAUgBWACAATABJAFMAVAAgAE4ARQBXAA=="))
        Dim f As New App.Forms.MessagesForm
        f.Show()
    End Sub

    Private Sub OnShowMessagesChecked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem20.Click
        ' When AllowOfflineMessages is False, only an information box is shown and no form opens.
        If (AppState.AllowOfflineMessages = False) Then
            MsgBox(StringDecoder.Decode("UwBlAHIAdgBlAHIAIABkAG8AZQBzACAAbgBvAHQAIABzAHUAcABwAG8AcgB0ACAAbwBmAGYAbABpAG4AZQAgAG0AZQBzAHMAYQBnAGUAcwA="), MsgBoxStyle.Information)
        Else
            Dim f As New App.Forms.MessagesForm
            f.Show()
        End If
    End Sub
    ''' <summary>
    ''' Ping-pong animation of PicnewMessage, run only while its Tag is empty: _frameIndex moves by
    ''' _frameStep and turns at either end. An overshoot is clamped back to the end frame, which is
    ''' then shown a second time, and the step is reversed. With four frames the indices run
    ''' 0,1,2,3,3,2,1,0,0,1. A zero step is treated as 1.
    ''' </summary>
    Private Sub OnSpinnerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles inComingOfflineMessage.Tick
        Try
            If PicnewMessage.Tag = "" Then
                If _frameStep = 0 Then _frameStep = 1
                _frameIndex += _frameStep
                If _frameIndex > UBound(_animationFrames) Then
                    _frameIndex = UBound(_animationFrames)
                    _frameStep = -1
                ElseIf _frameIndex < 0 Then
                    _frameIndex = 0
                    _frameStep = 1
                End If
                PicnewMessage.Image = _animationFrames(_frameIndex).Image
                ' DoEvents lets pending window messages run, so the new frame is painted within
                ' this tick.
                Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Sub UpdateNewMessageIndicator()
        Try
            ' And evaluates both sides, and the icon shows only when the selected tab has an empty
            ' Name and PicnewMessage.Tag is empty. With no tab selected the index is -1, the
            ' lookup throws, and the visibility is left as it was.
            If TabC.TabPages(TabC.SelectedIndex).Name = "" And PicnewMessage.Tag = "" Then
                PicnewMessage.Visible = True
            Else
                PicnewMessage.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub ShowChatNotification(ByVal NickName As String, ByVal Msg As String)
        ' A notification is built only while the form is hidden.
        If Me.Visible = False Then
            Dim f As New App.Notifications.NotificationBuilder
            f.Sender = NickName
            f.Message = Msg
            f.Caption = NickName & StringDecoder.Decode("IABpAHMAIAA=") + Msg
            ' Appending an empty string turns a Nothing nick into an empty string.
            f.Url = AppState.CurrentNick() & ""
            f.Show = True
        End If
    End Sub
    ''' <summary>
    ''' Hides the form and puts an icon in the tray instead. The icon is loaded from this process's
    ''' own module by a decoded resource name, and its handle is given to AppState.Tray.AddIcon.
    ''' OnRestoreWindow undoes both steps.
    ''' </summary>
    Private Sub OnHideAndLaunch(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem22.Click
        Me.Visible = False
        Dim hWnd As IntPtr
        hWnd = LoadIcon(GetModuleHandle(Nothing), StringDecoder.Decode("IwAzADIANQAxADIA"))
        AppState.Tray.AddIcon(hWnd)
    End Sub
    Public Sub OnRestoreWindow(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Visible = True
        AppState.Tray.RemoveIcon()
    End Sub

End Class

End Namespace
