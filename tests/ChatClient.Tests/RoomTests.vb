''' <summary>A room's members (MenuItem5) and the room search (RoomSearchForm, opened by MenuItem17).</summary>
Public Class RoomTests
    <Fact>
    Public Sub MembersItemShowsTheSelectedRoomsMembersInItsTab()
        Dim form = UI.OpenMainWindow()
        ' The room name is built from the L prefix and a unique name, so each run uses a fresh
        ' room.
        Dim nick = Chat.Unique("me"), name = Chat.Unique("crowd"), room = L("IwA=") & name
        Chat.Connect(form, nick)
        Chat.JoinFromMenu(form, name)
        Using other As New Peer(Chat.Unique("them"))
            ' Once other joins the room, the room tab shows a line with other's nick and the room
            ' name.
            other.Send(room)
            Assert.True(UI.WaitFor(Function() Chat.TabTexts(form, room).Any(Function(t) t.Contains(other.Nick & L("IAA=") & room))))
            ' Selecting tab 0 first ensures the room tab is then chosen through a real change of
            ' selection before MenuItem5's Enabled is checked.
            form.TabC.SelectedIndex = 0
            form.TabC.SelectedTab = form.TabC.TabPages(room)
            Assert.True(form.MenuItem5.Enabled)
            form.MenuItem5.PerformClick()
            ' The members answer is expected to name both nicks in the room's own tab.
            Assert.True(UI.WaitFor(Function() Chat.TabTexts(form, room).Any(Function(t) t.Contains(L("IAA=") & nick & L("IAA=") & other.Nick))))
        End Using
        form.Disconnect()
    End Sub

    ''' <summary>Opens the search from its menu item, fills the form and starts it; waits for the answer's end.</summary>
    Private Shared Function Search(ByVal form As ChatClient.ChatForm, ByVal count As String, ByVal comparison As Integer, ByVal keyword As String) As List(Of String)
        ' Earlier output is cleared, so the texts read from tab 0 at the end come from this search
        ' alone.
        form.txtDisplay.Controls.Clear()
        Dim started As Boolean = False
        Replies.Answer(Sub(window)
                           Dim dialog = DirectCast(window, RoomSearchForm)
                           dialog.TextNums.Text = count
                           dialog.CmbNum.SelectedIndex = comparison
                           dialog.RoomParams.Text = keyword
                           dialog.OkButton.PerformClick()
                           ' MenuItem17 being disabled right after OK is taken as the sign that
                           ' the search started.
                           started = Not form.MenuItem17.Enabled
                       End Sub)
        form.MenuItem17.PerformClick()
        Assert.True(UI.WaitFor(Function() started))
        ' The item is enabled again once the answer ends, and by then RoomSearchPending must be
        ' false.
        Assert.True(UI.WaitFor(Function() form.MenuItem17.Enabled))
        Assert.False(AppState.AppState.RoomSearchPending)
        Return UI.Texts(form.TabC.TabPages(0))
    End Function

    <Fact>
    Public Sub SearchFindsRoomsByMoreOrFewerMembersAndByKeyword()
        Dim form = UI.OpenMainWindow()
        Chat.Connect(form, Chat.Unique("me"))
        Dim big = L("IwA=") & Chat.Unique("big"), small = L("IwA=") & Chat.Unique("small")
        ' Three peers join big and only the first peer joins small, which gives member counts of 3
        ' and 1.
        Dim peers = Enumerable.Range(1, 3).Select(Function(i) New Peer(Chat.Unique("member"))).ToList()
        For Each member In peers
            member.Send(big)
            ' Each peer waits for the line about its own join before the next peer sends.
            member.WaitLine(Function(line) line = ":" & member.Nick & " " & big)
        Next
        peers(0).Send(small)
        peers(0).WaitLine(Function(line) line = ":" & peers(0).Nick & " " & small)
        Dim shows = Function(texts As List(Of String), room As String) texts.Any(Function(t) t.Contains(room & L("IAA=")))

        ' Comparison 0 with count 2 finds big, with 3 members, and not small.
        Dim more = Search(form, "2", 0, "")
        Assert.Contains(more, Function(t) t.StartsWith(big & L("IAA=") & "3" & L("IAA=")))
        Assert.False(shows(more, small))
        ' Comparison 1 with count 2 finds small, with 1 member, and not big.
        Dim fewer = Search(form, "2", 1, "")
        Assert.Contains(fewer, Function(t) t.StartsWith(small & L("IAA=") & "1" & L("IAA=")))
        Assert.False(shows(fewer, big))
        ' With an empty count, the keyword is small's name without its prefix, and only small is
        ' found.
        Dim named = Search(form, "", 0, small.Substring(L("IwA=").Length))
        Assert.True(shows(named, small))
        Assert.False(shows(named, big))

        peers.ForEach(Sub(member) member.Dispose())
        form.Disconnect()
    End Sub

    <Fact>
    Public Sub SearchWithACountThatIsNotANumberSaysSoAndSendsNothing()
        Dim form = UI.OpenMainWindow()
        Chat.Connect(form, Chat.Unique("me"))
        Dim message As Runtime.CompilerServices.StrongBox(Of String) = Nothing, search As RoomSearchForm = Nothing
        Replies.Answer(Sub(window)
                           search = DirectCast(window, RoomSearchForm)
                           ' The count "many" is not a number.
                           search.TextNums.Text = "many"
                           ' AnswerBox is set up inside the handler, after the search form has
                           ' been found, so it catches the message box and not the search form.
                           message = Replies.AnswerBox("OK")
                           search.OkButton.PerformClick()
                       End Sub)
        form.MenuItem17.PerformClick()
        Assert.True(UI.WaitFor(Function() message IsNot Nothing AndAlso message.Value IsNot Nothing))
        Assert.Equal(L("UABsAGUAYQBzAGUAIAB1AHMAZQAgAG8AbgBsAHkAIABuAHUAbQBiAGUAcgBzACAAbwByACAAZQBtAHAAdAB5ACAAZgBpAGUAbABkAC4A"), message.Value)
        ' The bad count is cleared and the form stays open without any search pending, so
        ' MenuItem17 stays enabled.
        Assert.Equal("", search.TextNums.Text)
        Assert.True(search.Visible)
        Assert.False(AppState.AppState.RoomSearchPending)
        Assert.True(form.MenuItem17.Enabled)
        search.Close()
        form.Disconnect()
    End Sub
End Class
