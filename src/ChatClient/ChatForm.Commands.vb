Namespace ChatClient
Partial Public Class ChatForm

    ''' <summary>
    ''' Every line from the server comes here, on the form's thread (ProcessReceivedBytes): a line is
    ''' ":" source " " rest, and rest starts with the literal of the client line it answers or relays.
    ''' </summary>
    Public Sub Call_cmd(ByVal line As String)
        ' Removes one trailing copy of the end literal, if present, so the fields parsed below
        ' never carry it.
        If line.EndsWith(StringDecoder.Decode("CgA=")) Then line = line.Substring(0, line.Length - StringDecoder.Decode("CgA=").Length)
        ' cut is the first space: ":ann abc def" gives source "ann" and rest "abc def". A line
        ' that does not start with ":" or has no space is posted whole to the main channel, and
        ' nothing else runs.
        Dim cut As Integer = line.IndexOf(" "c)
        If Not line.StartsWith(":") OrElse cut < 0 Then
            PostToChannel(line)
            Exit Sub
        End If
        Dim source As String = line.Substring(1, cut - 1)
        Dim rest As String = line.Substring(cut + 1)
        ' All field splitting below uses this one separator literal. Starts fills after, through
        ' its ByRef argument, with the text that follows whichever command literal matched.
        Dim separator As String = StringDecoder.Decode("IAA=")
        Dim after As String = ""

        ' Branches are tried in order and the first match wins. A branch whose pending flag is off
        ' falls through to the later tests and can end in the final Else, which posts the raw
        ' rest. This branch marks the session ready. PendingEvent becomes 3 instead of 2 when any
        ' tab after the first has a title starting with the prefix literal that the message and
        ' channel branches also test.
        If Starts(rest, StringDecoder.Decode("VQBTAEUAUgAgAA=="), after) Then
            IsReady = True
            ' Setting IsConnected runs OnConnected, which sends the start-up requests whose
            ' replies the later branches handle.
            IsConnected = True
            AppState.AppState.VConnStatus = 4
            AppState.AppState.PendingEvent = 2
            For i As Integer = 1 To TabC.TabPages.Count - 1
                If TabC.TabPages(i).Text.StartsWith(StringDecoder.Decode("IwA=")) Then AppState.AppState.PendingEvent = 3
            Next

        ElseIf Starts(rest, StringDecoder.Decode("UABSAEkAVgBNAFMARwAgAA=="), after) Then
            ' A message carrying the offer marker is not shown as chat. The fields after the
            ' marker, split on the separator, go to ReceiveFile.
            Dim offer As Integer = after.IndexOf(StringDecoder.Decode("IAA6AAEARABDAEMAIABTAEUATgBEACAA"))
            If offer >= 0 Then
                ReceiveFile(source, after.Substring(offer + StringDecoder.Decode("IAA6AAEARABDAEMAIABTAEUATgBEACAA").Length).Split(New String() {separator}, StringSplitOptions.None))
                Exit Sub
            End If
            ' Otherwise the first field is the target. text is the remainder with the separator
            ' stripped, then one leading literal stripped, in that order. With no separator,
            ' target is all of after and text is empty.
            Dim target As String = Before(after, separator)
            Dim text As String = after.Substring(target.Length)
            If text.StartsWith(separator) Then text = text.Substring(separator.Length)
            If text.StartsWith(StringDecoder.Decode("OgA=")) Then text = text.Substring(StringDecoder.Decode("OgA=").Length)
            Dim bubble As String = StringDecoder.Decode("PAA8AA==") & source & ":" & separator & text
            ' A target starting with the prefix literal sends the bubble to that target's tab. Any
            ' other target goes to the sender's tab. The notification is raised either way.
            If target.StartsWith(StringDecoder.Decode("IwA=")) Then PostToChannel(bubble, target) Else PostToChannel(bubble, source)
            ShowChatNotification(source, text)

        ElseIf rest.StartsWith(StringDecoder.Decode("IwA=")) Then
            ' Any other rest starting with the prefix literal is posted with the whole rest as its
            ' second argument. This test comes after the message test, so messages sent to such a
            ' target still take the branch above.
            PostToChannel(source & separator & rest, rest)

        ElseIf Starts(rest, StringDecoder.Decode("UABBAFIAVAAgAA=="), after) Then
            ' Lines caused by the local nick are skipped. For other sources, the text after the
            ' literal is passed as the target.
            If source <> AppState.AppState.VNick Then PostToChannel(source & separator & rest, after)

        ElseIf Starts(rest, StringDecoder.Decode("TgBBAE0ARQBTACAA"), after) AndAlso _namesPending Then
            ' Only the first names reply after a request is shown. Clearing the flag makes later
            ' replies fail the guard and fall through. The first field names the room, and the
            ' rest, still starting with the separator, is posted to it.
            _namesPending = False
            Dim room As String = Before(after, separator)
            PostToChannel(after.Substring(room.Length), room)

        ElseIf Starts(rest, StringDecoder.Decode("TABJAFMAVAAgAA=="), after) AndAlso AppState.AppState.RoomSearchPending Then
            ' Each non-empty reply adds one room: fields A, B, C are stored at the next index, and
            ' at least three fields are needed. An empty reply ends the listing: rows from index 1
            ' are posted and the search controls are restored.
            If after.Length > 0 Then
                Dim found As String() = after.Split(New String() {separator}, StringSplitOptions.None)
                ' count is one past RoomNames' upper bound. The other two arrays are resized to
                ' the same bound, so the three stay aligned by index.
                Dim count As Integer = UBound(AppState.AppState.RoomNames) + 1
                ReDim Preserve AppState.AppState.RoomNames(count), AppState.AppState.RoomUserCounts(count), AppState.AppState.RoomTopics(count)
                AppState.AppState.RoomNames(count) = found(0)
                AppState.AppState.RoomUserCounts(count) = found(1)
                AppState.AppState.RoomTopics(count) = found(2)
            Else
                For i As Integer = 1 To UBound(AppState.AppState.RoomNames)
                    PostToChannel(AppState.AppState.RoomNames(i) & separator & AppState.AppState.RoomUserCounts(i) & separator & AppState.AppState.RoomTopics(i))
                Next
                AppState.AppState.RoomSearchPending = False
                MenuItem17.Enabled = True
                Cursor.Current = Cursors.Default
            End If

        ElseIf Starts(rest, StringDecoder.Decode("VwBIAE8ASQBTACAA"), after) Then
            ' Five fields a, b, c, d, e give names {a, b}, servers {c} and channels {d, e}. A
            ' single field gives {a} and two empty arrays. A reply about the local nick stores its
            ' second field as VLocalIP.
            Dim found As String() = after.Split(New String() {separator}, StringSplitOptions.None)
            AppState.AppState.WhoisNames = found.Take(Math.Min(2, found.Length)).ToArray
            AppState.AppState.WhoisServers = found.Skip(2).Take(1).ToArray
            AppState.AppState.WhoisChannels = found.Skip(3).ToArray
            If found(0) = AppState.AppState.VNick AndAlso found.Length > 1 Then AppState.AppState.VLocalIP = found(1)
            ' The reply is shown only when the user asked for it, and the flag is cleared, so one
            ' reply is shown per request.
            If AppState.AppState.WhoisPending Then
                AppState.AppState.WhoisPending = False
                TabC.SelectedIndex = 0
                PostToChannel(after)
                Cursor.Current = Cursors.Default
            End If

        ElseIf Starts(rest, StringDecoder.Decode("SQBTAE8ATgA="), after) Then
            ' Empty entries are dropped. Each contact from index 1 is compared case-insensitively
            ' with the online names. RefreshContacts runs only when some contact's state flipped.
            Dim online As String() = after.Split(New String() {separator}, StringSplitOptions.RemoveEmptyEntries)
            Dim changed As Boolean = False
            For i As Integer = 1 To UBound(AppState.AppState.Contacts)
                Dim isOnline As Boolean = online.Contains(AppState.AppState.Contacts(i).UserName, StringComparer.OrdinalIgnoreCase)
                changed = changed Or isOnline <> AppState.AppState.Contacts(i).IsOnline
                AppState.AppState.Contacts(i).IsOnline = isOnline
            Next
            If changed Then AppState.AppState.RefreshContacts()

        ElseIf rest.StartsWith(AppState.AppState.VCommand) Then
            ' The server sent back the watch line it does not serve: ask it which friends are on line.
            AppState.AppState.WatchStatus = StringDecoder.Decode("SQBTAE8ATgA=")
            ' A pending event of 3 starts the watch timer at once; otherwise PendingEvent becomes
            ' 2.
            If AppState.AppState.PendingEvent = 3 Then TimerWatchUsers.Enabled = True Else AppState.AppState.PendingEvent = 2

        ElseIf Starts(rest, StringDecoder.Decode("TQBFAE0ATwBTAEUAUgBWACAATABJAFMAVAA="), after) Then
            ' Any list reply turns on offline messages. A non-empty reply is one message row for
            ' ListMessage; an empty one ends the list and refreshes the new-message picture.
            AppState.AppState.AllowOfflineMessages = True
            If after.Length > 0 Then
                ListMessage(after.Split(New String() {separator}, StringSplitOptions.None))
            Else
                UpdateMessagePicture()
            End If

        ElseIf Starts(rest, StringDecoder.Decode("TQBFAE0ATwBTAEUAUgBWACAAUgBFAEEARAAgAA=="), after) AndAlso AppState.AppState.MessageLoaded Then
            ' Handled once per request through MessageLoaded. The first field is the message id:
            ' matching entries are marked read and matching rows tinted. The box shows what
            ' follows the id and separator, with the start clamped to after's length, so a reply
            ' holding only the id shows an empty box.
            AppState.AppState.MessageLoaded = False
            Dim id As String = Before(after, separator)
            For i As Integer = 1 To UBound(AppState.AppState.AllMessages)
                If AppState.AppState.AllMessages(i).MessageID = id Then AppState.AppState.AllMessages(i).MessageWasRead = True
            Next
            For Each row As ListViewItem In AppState.AppState.frmRetMessage.Messages.Items
                If CStr(row.Tag) = id Then row.BackColor = Color.LightSkyBlue
            Next
            Cursor.Current = Cursors.Default
            UpdateMessagePicture()
            MsgBox(after.Substring(Math.Min(after.Length, id.Length + separator.Length)), MsgBoxStyle.Information)

        ElseIf Starts(rest, StringDecoder.Decode("TQBFAE0ATwBTAEUAUgBWACAARABFAEwAIAA="), after) Then
            ' A delete reply only clears FullMessageDelete.
            AppState.AppState.FullMessageDelete = False

        Else
            ' Unmatched lines lose their source: only rest is posted to the main channel.
            PostToChannel(rest)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when rest begins with literal, and only then sets after to the text past it; on
    ''' no match after keeps its previous value.
    ''' </summary>
    Private Shared Function Starts(ByVal rest As String, ByVal literal As String, ByRef after As String) As Boolean
        If Not rest.StartsWith(literal) Then Return False
        after = rest.Substring(literal.Length)
        Return True
    End Function

    ''' <summary>
    ''' Returns the text up to the first separator, or all of text when there is none:
    ''' Before("ab|cd", "|") is "ab".
    ''' </summary>
    Private Shared Function Before(ByVal text As String, ByVal separator As String) As String
        Dim cut As Integer = text.IndexOf(separator)
        Return If(cut < 0, text, text.Substring(0, cut))
    End Function

    ''' <summary>A line of the offline messages' list: number, sender, date, read or not.</summary>
    Private Sub ListMessage(ByVal found As String())
        ' index starts one past the end, so a new id is appended. An id already listed is
        ' overwritten in place, with the last match winning, so repeated list replies add no
        ' duplicates. Four fields are needed.
        Dim index As Integer = UBound(AppState.AppState.AllMessages) + 1
        For i As Integer = 1 To UBound(AppState.AppState.AllMessages)
            If AppState.AppState.AllMessages(i).MessageID = found(0) Then index = i
        Next
        If index > UBound(AppState.AppState.AllMessages) Then ReDim Preserve AppState.AppState.AllMessages(index)
        AppState.AppState.AllMessages(index).MessageID = found(0)
        AppState.AppState.AllMessages(index).FolderName = found(1)
        AppState.AppState.AllMessages(index).Message = found(2)
        ' The message counts as read only when the fourth field equals this literal exactly.
        AppState.AppState.AllMessages(index).MessageWasRead = found(3) = StringDecoder.Decode("MQA=")
    End Sub

    ''' <summary>Shows and animates the new-message picture while some message is unread.</summary>
    Private Sub UpdateMessagePicture()
        ' While some message is unread, the Tag is cleared and the animation timer runs. Otherwise
        ' the Tag gets the literal, the timer stops and the picture is hidden.
        If AppState.AppState.HasNewMessages() Then
            PicnewMessage.Tag = ""
            inComingOfflineMessage.Enabled = True
        Else
            PicnewMessage.Tag = StringDecoder.Decode("aABpAGQAZQA=")
            inComingOfflineMessage.Enabled = False
            PicnewMessage.Visible = False
        End If
        UpdateNewMessageIndicator()
    End Sub

    ''' <summary>A file offer: name, address number, port, size. Its entry and its panel share an index.</summary>
    Private Sub ReceiveFile(ByVal sender As String, ByVal offer As String())
        Dim entry As New ReceivedFile
        ' Every occurrence of this literal is removed from the size field before it is stored.
        entry.FileSize = offer(3).Replace(StringDecoder.Decode("AQA="), "")
        ' The file is saved in the user's Personal folder under the offered name.
        entry.SavedPath = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), offer(0))
        ' The count is raised before the ReDim, so entries start at index 1. The new entry is
        ' stored before Receive starts on the address and port fields.
        AppState.AppState.FilesReceivedCount += 1
        ReDim Preserve AppState.AppState.FilesReceived(AppState.AppState.FilesReceivedCount)
        AppState.AppState.FilesReceived(AppState.AppState.FilesReceivedCount) = entry
        entry.Receive(offer(1), offer(2))
        AddDccTransfer(sender, offer(0))
    End Sub

End Class
End Namespace
