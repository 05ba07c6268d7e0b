''' <summary>
''' These tests follow notes left for a nick while it was off line. A Peer leaves two notes, and the
''' main window then connects with that nick. The first test follows the notes from the new-message
''' picture on the friends tab into MessagesForm, reads one note and deletes the other. The second
''' test uses a local TcpListener as the server and clicks MenuItem20 before the server has answered
''' the client's request, so it checks that only a message box appears. Both tests depend on
''' UI.WaitFor pumping window messages while Replies answers the boxes that the window opens.
''' </summary>
Public Class MessageTests
    <Fact>
    Public Sub MessagesLeftWhileOffLineShowThePictureAndAreListedReadAndDeleted()
        Dim nick = Chat.Unique("me")
        Using other As New Peer(Chat.Unique("them"))
            ' The line OnSendClicked sends for a friend who is off line.
            other.Send(L("TQBFAE0ATwBTAEUAUgBWACAAUwBFAE4ARAAgAA==") & nick & L("IAA=") & "first note")
            other.Send(L("TQBFAE0ATwBTAEUAUgBWACAAUwBFAE4ARAAgAA==") & nick & L("IAA=") & "second note")
            other.Members(L("IwA=") & nick)
            ' The window is opened with the sender as its only friend, so each row of the list is
            ' expected to show that nick.
            Dim form = UI.OpenMainWindow(other.Nick)
            ' UpdateNewMessageIndicator shows the picture on the friends tab alone; connecting selects the server tab.
            Dim friendsTab = form.TabC.TabPages.Cast(Of TabPage).Single(Function(p) p.Contains(form.FriendsPanelMain))
            form.TabC.SelectedTab = friendsTab
            Assert.False(form.PicnewMessage.Visible)
            Chat.Connect(form, nick)
            form.TabC.SelectedTab = friendsTab
            Assert.True(UI.WaitFor(Function() form.PicnewMessage.Visible))

            ' PicnewMessage has no public click method, so the protected Control.OnClick is called
            ' through reflection to raise Click as a user would.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(form.PicnewMessage, {EventArgs.Empty})
            Dim list As App.Forms.MessagesForm = Nothing
            ' The list opens asynchronously, so the wait polls OpenForms and also keeps the form
            ' it finds for the asserts below.
            Assert.True(UI.WaitFor(Function()
                                       list = Application.OpenForms.OfType(Of App.Forms.MessagesForm).SingleOrDefault
                                       Return list IsNot Nothing
                                   End Function))
            ' There is one row per note, in the order they were sent, which is why row 0 later
            ' shows "first note".
            Assert.Equal({other.Nick, other.Nick}, list.Messages.Items.Cast(Of ListViewItem).Select(Function(row) row.Text))

            Dim first = list.Messages.Items(0)
            first.Focused = True
            first.Selected = True
            ' AnswerBox is set up before the click so that its timer catches the box MenuItem2
            ' opens and records that box's text.
            Dim shown = Replies.AnswerBox("OK")
            list.MenuItem2.PerformClick()
            Assert.True(UI.WaitFor(Function() shown.Value IsNot Nothing))
            Assert.Equal("first note", shown.Value)
            Assert.Equal(Drawing.Color.LightSkyBlue, first.BackColor)
            ' Reading a note colours its row LightSkyBlue, and the picture stays visible while the
            ' other note is still unread.
            Assert.True(form.PicnewMessage.Visible)

            Dim second = list.Messages.Items(1)
            second.Focused = True
            second.Selected = True
            ' Yes answers the question that the delete item asks.
            shown = Replies.AnswerBox("Yes")
            list.MenuItem3.PerformClick()
            Assert.Equal(L(""), shown.Value)
            ' Deleting disposes this list and opens a new MessagesForm, so the asserts below use
            ' the form found again rather than list.
            Assert.True(list.IsDisposed)
            Dim after = Application.OpenForms.OfType(Of App.Forms.MessagesForm).Single
            Assert.Equal({other.Nick}, after.Messages.Items.Cast(Of ListViewItem).Select(Function(row) row.Text))
            ' The row that remains has the same Tag as the row that was read, which shows that the
            ' deleted row was the second note.
            Assert.Equal(first.Tag, after.Messages.Items(0).Tag)
            Assert.False(form.PicnewMessage.Visible)
            ' FullMessageDelete can still be set after the new list appears, so the test waits
            ' until it clears.
            Assert.True(UI.WaitFor(Function() Not AppState.AppState.FullMessageDelete))
            after.Close()
            form.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub MenuItem20BeforeTheListCameShowsTheCodesMessage()
        Dim form = UI.OpenMainWindow()
        Dim nick = Chat.Unique("me")
        ' Port 0 lets the system choose a free port, which is read back from LocalEndpoint for the
        ' client's settings.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Chat.Settings(CType(listener.LocalEndpoint, Net.IPEndPoint).Port, nick)
        form.MenuItem2.PerformClick()
        Assert.True(UI.WaitFor(Function() listener.Pending))
        Using server As New Peer(listener.AcceptTcpClient(), L("DQA="))
            ' The server waits for the client's line that ends with the nick before it sends its
            ' own line naming that nick.
            server.WaitLine(Function(line) line.EndsWith(nick & L("DQAKAA==")))
            server.Send(":srv " & L("VQBTAEUAUgAgAA==") & nick)
            ' The test clicks MenuItem20 once this line arrives, but the server never answers it.
            server.WaitLine(Function(line) line = L("TQBFAE0ATwBTAEUAUgBWACAATABJAFMAVAA="))
            Dim shown = Replies.AnswerBox("OK")
            form.MenuItem20.PerformClick()
            Assert.Equal(L("UwBlAHIAdgBlAHIAIABkAG8AZQBzACAAbgBvAHQAIABzAHUAcABwAG8AcgB0ACAAbwBmAGYAbABpAG4AZQAgAG0AZQBzAHMAYQBnAGUAcwA="), shown.Value)
            ' The message box is the only result; no MessagesForm opens.
            Assert.Empty(Application.OpenForms.OfType(Of App.Forms.MessagesForm))
            form.Disconnect()
        End Using
        listener.Stop()
    End Sub
End Class
