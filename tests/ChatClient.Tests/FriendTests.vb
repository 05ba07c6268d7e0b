''' <summary>The friends tab: on line and off line, an entry's buttons, removing, and the chat-line menu.</summary>
Public Class FriendTests
    Private Shared ReadOnly Friends As String = Path.Combine(UI.Folder, "friends.txt")

    ''' <summary>The friends' names in the order the tab shows them.</summary>
    Private Shared Function Shown() As String()
        ' Friend entries are numbered from 1 to FriendCount, in the order the tab shows them.
        Return Enumerable.Range(1, AppState.AppState.FriendCount).Select(Function(i) AppState.AppState.FriendLinks(i).Text).ToArray
    End Function

    Private Shared Function Entry(ByVal name As String) As Integer
        ' Gives the entry's 1-based number, or 0 when the name is not shown, since IndexOf gives
        ' -1.
        Return Array.IndexOf(Shown(), name) + 1
    End Function

    <Fact>
    Public Sub FriendComingOnLineAndGoingOffLineMovesBetweenTheGroups()
        ' The peer is not in a Using block because it is disposed midway to take the friend off
        ' line.
        Dim pal As New Peer(Chat.Unique("pal"))
        Dim form = UI.OpenMainWindow("nobody", pal.Nick)
        ' Before connecting, the entries keep the order they were given in.
        Assert.Equal({"nobody", pal.Nick}, Shown())
        Chat.Connect(form, Chat.Unique("me"))
        ' A friend coming on line moves to the first place.
        Assert.True(UI.WaitFor(Function() Shown()(0) = pal.Nick))
        ' The on-line group's title is in the panel while a friend is on line and leaves it once
        ' none is.
        Assert.Contains(form.LabelTitleMainOn, form.FriendsPanelMain.Controls.Cast(Of Control))
        Assert.Same(form.PicOnline.Image, AppState.AppState.FriendAvatars(1).Image)
        pal.Dispose()
        ' TimerWatchUsers asks again every 15 seconds: its ticks are raised here at once.
        Dim poll = GetType(Windows.Forms.Timer).GetMethod("OnTick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Assert.True(UI.WaitFor(Function()
                                   ' Each attempt raises one tick and then waits up to a second
                                   ' for the order to change back.
                                   poll.Invoke(form.TimerWatchUsers, {EventArgs.Empty})
                                   Return UI.WaitFor(Function() Shown()(0) = "nobody", 1)
                               End Function))
        Assert.DoesNotContain(form.LabelTitleMainOn, form.FriendsPanelMain.Controls.Cast(Of Control))
        form.Disconnect()
    End Sub

    <Fact>
    Public Sub EntryExpandsAndItsButtonsTalkAndAskWhoTheFriendIs()
        Using pal As New Peer(Chat.Unique("pal"))
            Dim form = UI.OpenMainWindow("ghost", pal.Nick)
            Chat.Connect(form, Chat.Unique("me"))
            Assert.True(UI.WaitFor(Function() AppState.AppState.IsUserOnline(pal.Nick) And AppState.AppState.AllowOfflineMessages))
            Dim at = Entry(pal.Nick)
            ' The friends tab is the parent of FriendsPanelMain and is selected before its icons
            ' are clicked.
            form.TabC.SelectedTab = CType(form.FriendsPanelMain.Parent, TabPage)
            UI.Raise(AppState.AppState.ExpandIcons(at), "OnClick", EventArgs.Empty)
            Assert.True(AppState.AppState.ActionPanels(at).Visible)

            UI.Raise(AppState.AppState.TalkIcons(at), "OnClick", EventArgs.Empty)
            Assert.Equal(pal.Nick, form.TabC.SelectedTab.Name)

            Dim asked As Boolean = False
            ' Talking to a friend who is off line asks first; "No" declines, so no tab opens for
            ' that friend.
            Replies.Answer(Sub(box)
                               asked = True
                               Replies.Press(box, "No")
                           End Sub)
            UI.Raise(AppState.AppState.TalkIcons(Entry("ghost")), "OnClick", EventArgs.Empty)
            Assert.True(asked And Not form.TabC.TabPages.ContainsKey("ghost"))

            UI.Raise(AppState.AppState.FindIcons(at), "OnClick", EventArgs.Empty)
            ' Asking who the friend is switches to the server tab, where the answer shows the nick
            ' followed by its address.
            Assert.True(UI.WaitFor(Function() form.TabC.SelectedIndex = 0 AndAlso
                                       UI.Texts(form.TabC.TabPages(0)).Any(Function(t) t.Contains(pal.Nick & L("IAA=") & "127.0.0.1"))))
            form.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub RemovingAFriendAsksThenRewritesTheFileAndTheTab()
        Dim form = UI.OpenMainWindow("keep", "drop")
        ' Removing asks for confirmation, answered "Yes" here.
        Replies.Answer(Sub(box) Replies.Press(box, "Yes"))
        UI.Raise(AppState.AppState.DeleteIcons(Entry("drop")), "OnClick", EventArgs.Empty)
        ' Both the friends file and the tab are rewritten without the removed name.
        Assert.Equal({"keep"}, File.ReadAllLines(Friends))
        Assert.Equal({"keep"}, Shown())
    End Sub

    <Fact>
    Public Sub ChatLineMenuAddsAUserAsFriendAndRemovesAFriend()
        Using pal As New Peer(Chat.Unique("pal"))
            Dim form = UI.OpenMainWindow()
            Dim nick = Chat.Unique("me")
            Chat.Connect(form, nick)
            pal.Send(L("UABSAEkAVgBNAFMARwAgAA==") & nick & L("IAA=") & L("OgA=") & "hi stranger")
            Assert.True(UI.WaitFor(Function() Chat.TabTexts(form, pal.Nick).Any(Function(t) t.Contains("hi stranger"))))
            Chat.PressLine(form, pal.Nick, "hi stranger")
            ' On a stranger's line, MenuItem16 offers to add the sender as a friend; once added,
            ' the same item offers removal.
            Assert.Equal(L("QQBkAGQAIAA=") & pal.Nick & L("IAB0AG8AIABGAHIAaQBlAG4AZABzAA=="), form.MenuItem16.Text)
            Assert.True(form.MenuItem16.Enabled)
            form.MenuItem16.PerformClick()
            Assert.Equal({pal.Nick}, File.ReadAllLines(Friends))
            ' The file is written right away, while the tab's entry can appear a little later, so
            ' only the tab is waited on.
            Assert.True(UI.WaitFor(Function() Shown().Contains(pal.Nick)))

            Assert.Equal(L("UgBlAG0AbwB2AGUAIAA=") & pal.Nick & L("IABmAHIAbwBtACAARgByAGkAZQBuAGQAcwA="), form.MenuItem16.Text)
            form.MenuItem16.PerformClick()
            ' Removing through the menu leaves the friends file empty here.
            Assert.Empty(File.ReadAllLines(Friends))
            Assert.DoesNotContain(pal.Nick, Shown())
            form.Disconnect()
        End Using
    End Sub
End Class
