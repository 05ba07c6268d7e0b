''' <summary>
''' Opens the main window with two friends and checks the friend count, the friends tab and the
''' off-line title.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithFriendsTabAndMenu()
        Dim form = UI.OpenMainWindow("carol", "dave")
        Dim friendsTab = form.TabC.TabPages.Cast(Of TabPage).Single(Function(p) p.Contains(form.FriendsPanelMain))
        Assert.Equal(2, AppState.AppState.FriendCount)
        Assert.Contains("carol", UI.Texts(friendsTab))
        Assert.Contains("dave", UI.Texts(friendsTab))
        Assert.True(form.LabelTitleMainOff.Visible)

        ' OnPopup is protected, so it is called through reflection; the test fails only if the
        ' popup handler throws.
        Dim popup = GetType(MenuItem).GetMethod("OnPopup", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        popup.Invoke(form.MenuItem1, {EventArgs.Empty})
    End Sub
End Class
