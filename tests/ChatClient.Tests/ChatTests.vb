Public Class ChatTests
    <Fact>
    Public Sub ConnectAsksForNickOffersOwnerNameAndSendsPassword()
        Dim form = UI.OpenMainWindow()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Chat.Settings(CType(listener.LocalEndpoint, Net.IPEndPoint).Port, "", "secret")
        Dim offered As String = Nothing
        Replies.Answer(Sub(prompt)
                           offered = Replies.Find(Of TextBox)(prompt)(0).Text
                           Replies.Find(Of TextBox)(prompt)(0).Text = "newbie"
                           Replies.Find(Of Button)(prompt)(0).PerformClick()
                       End Sub)
        form.MenuItem2.PerformClick()
        Assert.Equal(Environment.UserName, offered)
        Assert.Equal("newbie", AppState.AppState.VNick)

        ' The link can arrive after the click has returned, so the test waits for a pending
        ' connection before it accepts.
        Assert.True(UI.WaitFor(Function() listener.Pending))
        Dim link = listener.AcceptTcpClient()
        Using server As New Peer(link, L("DQA="))
            server.WaitLine(Function(line) line.Contains(L("IABhACAAYQAgAGEADQAKAE4ASQBDAEsAIAA=") & "newbie" & L("DQAKAA==")))
            ' The join item stays disabled until the server has answered the registration line.
            Assert.False(form.MenuItem4.Enabled)
            server.Send(":srv " & L("VQBTAEUAUgAgAA==") & "newbie")
            ' The password goes out only after the registration reply; readiness and the three
            ' menu items are checked once that line has been seen.
            server.WaitLine(Function(line) line = L("SQBEAEUATgBUAEkARgBZACAA") & "secret")
            Assert.True(form.IsReady)
            Assert.True(form.MenuItem4.Enabled And form.MenuItem17.Enabled And form.MenuItem20.Enabled)
            ' A line that comes in two reads is shown whole, and a reset of the link disconnects.
            link.GetStream.Write(Text.Encoding.UTF8.GetBytes("hello "), 0, 6)
            ' A condition that never holds turns WaitFor into a one-second pause that keeps
            ' pumping messages, so "hello " arrives in a read of its own before "world" and its
            ' ending.
            UI.WaitFor(Function() False, 1)
            server.Send("world")
            Assert.True(UI.WaitFor(Function() UI.Texts(form.TabC.TabPages(0)).Any(Function(t) t.StartsWith("hello world"))))
            ' Lingering for zero seconds makes the Close in Dispose reset the link rather than
            ' close it in order, which is the reset the next assertion waits on.
            link.LingerState = New Net.Sockets.LingerOption(True, 0)
        End Using
        Assert.True(UI.WaitFor(Function() form.MenuItem2.Text = L("") And Not form.MenuItem4.Enabled))
        listener.Stop()
    End Sub

    <Fact>
    Public Sub RoomAndPrivateMessagesShownAndChatLineMenuFindsTheNick()
        Dim form = UI.OpenMainWindow()
        ' The room's full name is the literal prefix followed by a unique name, as JoinFromMenu
        ' builds it.
        Dim nick = Chat.Unique("me"), name = Chat.Unique("talk"), room = L("IwA=") & name
        Chat.Connect(form, nick)
        Chat.JoinFromMenu(form, name)
        Using other As New Peer(Chat.Unique("Them"))
            other.Send(room)
            other.WaitLine(Function(line) line = ":" & other.Nick & " " & room)
            other.Send(L("UABSAEkAVgBNAFMARwAgAA==") & room & L("IAA=") & L("OgA=") & "hello room")
            Assert.True(UI.WaitFor(Function() Chat.TabTexts(form, room).Any(Function(t) t.Contains("hello room"))))

            ' Pressing a line sets MenuItem13 to talk to that line's sender; clicking it opens a
            ' private tab named by that nick.
            Chat.PressLine(form, room, "hello room")
            Assert.Equal(L("VABhAGwAawAgAHQAbwAgAA==") & other.Nick, form.MenuItem13.Text)
            Assert.True(form.MenuItem13.Enabled)
            form.MenuItem13.PerformClick()
            Assert.Equal(other.Nick, form.TabC.SelectedTab.Name)

            ' The Send item stays behind the registration, which refuses: sending is tried through DisplayServerLine.
            form.TxtSend.Text = "from the send item"
            Dim refused As Boolean = False
            Replies.Answer(Sub(registration)
                               refused = TypeOf registration Is RegistrationApp.RegistrationForm
                               registration.Close()
                           End Sub)
            form.MenuItem3.PerformClick()
            Assert.True(refused)
            form.DisplayServerLine(L("UABSAEkAVgBNAFMARwAgAA==") & room & L("IAA="), L("OgA=") & "from me")
            Assert.EndsWith("from me", other.WaitLine(Function(line) line.StartsWith(":" & nick & " ")))

            other.Send(L("UABSAEkAVgBNAFMARwAgAA==") & nick & L("IAA=") & L("OgA=") & "just you")
            Assert.True(UI.WaitFor(Function() Chat.TabTexts(form, other.Nick).Any(Function(t) t.Contains("just you"))))

            ' A private tab closed from MenuItem11 opens again with the nick's next message.
            Dim close = form.MenuItem11.MenuItems.Cast(Of MenuItem).Single(Function(item) item.Text = other.Nick)
            Assert.True(form.MenuItem11.Enabled And close.Enabled)
            close.PerformClick()
            ' Closing the item removes the private tab at once, before any new message comes.
            Assert.False(form.TabC.TabPages.ContainsKey(other.Nick))
            other.Send(L("UABSAEkAVgBNAFMARwAgAA==") & nick & L("IAA=") & L("OgA=") & "once more")
            Assert.True(UI.WaitFor(Function() Chat.TabTexts(form, other.Nick).Any(Function(t) t.Contains("once more"))))
        End Using
        form.Disconnect()
    End Sub

    <Fact>
    Public Sub JoinedRoomHasItsTabAndItsLeaveItemLeavesAndJoiningAgainOpensItAgain()
        Dim form = UI.OpenMainWindow()
        Dim nick = Chat.Unique("me"), name = Chat.Unique("room"), room = L("IwA=") & name
        Chat.Connect(form, nick)
        Chat.JoinFromMenu(form, name)
        Assert.True(form.TabC.TabPages.ContainsKey(room))
        Using other As New Peer(Chat.Unique("them"))
            ' Members sends a fresh query on each call and waits for its own answer, so calling it
            ' inside WaitFor polls the server.
            Assert.Contains(nick, other.Members(room))
            ' The leave submenu holds one item per joined room, named by the room's full name.
            Dim leave = form.MenuItem9.MenuItems.Cast(Of MenuItem).Single(Function(item) item.Text = room)
            Assert.True(form.MenuItem9.Enabled And leave.Enabled)
            leave.PerformClick()
            Assert.False(form.TabC.TabPages.ContainsKey(room))
            Assert.DoesNotContain(leave, form.MenuItem9.MenuItems.Cast(Of MenuItem))
            ' The server drops the nick a little after the tab closes, so membership is polled
            ' rather than checked once.
            Assert.True(UI.WaitFor(Function() Not other.Members(room).Contains(nick)))
        End Using
        ' Joining the same room after leaving it has to open its tab again.
        Chat.JoinFromMenu(form, name)
        form.Disconnect()
    End Sub

    <Fact>
    Public Sub DisconnectShowsItInEveryTabAndReconnectRejoinsTheRooms()
        Dim form = UI.OpenMainWindow()
        Dim nick = Chat.Unique("me"), name = Chat.Unique("room"), room = L("IwA=") & name
        Dim gone = L("KgBlXHjTBPVPMTsLleVrHH1LstUeJVMXTcP2CVZHXDDfZRcRIsNrXB==")
        Chat.Connect(form, nick)
        Chat.JoinFromMenu(form, name)
        ' While connected, the connect item disconnects.
        form.MenuItem2.PerformClick()
        ' The disconnect notice is written both to the server tab, page 0, and to each room's tab.
        Assert.Contains(UI.Texts(form.TabC.TabPages(0)), Function(t) t.Contains(gone))
        Assert.Contains(Chat.TabTexts(form, room), Function(t) t.Contains(gone))
        Assert.False(form.MenuItem4.Enabled Or form.MenuItem17.Enabled Or form.MenuItem20.Enabled Or form.MenuItem3.Enabled)
        Assert.Equal(L(""), form.MenuItem2.Text)
        Using other As New Peer(Chat.Unique("them"))
            Assert.True(UI.WaitFor(Function() Not other.Members(room).Contains(nick)))
            Chat.Connect(form, nick)
            ' Nothing joins the room here, so finding the nick back in it shows that reconnecting
            ' rejoins the rooms on its own.
            Assert.True(UI.WaitFor(Function() other.Members(room).Contains(nick)))
        End Using
        form.Disconnect()
    End Sub
End Class
