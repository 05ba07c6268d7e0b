''' <summary>
''' These tests cover the options dialog, FileBrowser.FolderTree and InputDialog. The first test
''' stores port 1, lets OptionsForm replace it with a listener's port and turn on classic style,
''' then connects and checks the layout of a private message's bubble. At the end it restores the
''' saved style setting. The folder tests make a fresh folder under the test folder, show a
''' FolderTree on a host Form and drive it through its single TreeView; OnTree and Pick share that
''' setup and the context-menu click path. The last test checks the result and text of InputDialog
''' for each of its two buttons.
''' </summary>
Public Class OptionsTests
    <Fact>
    Public Sub OptionsSetPortForNextConnectAndClassicStyleForNextBubble()
        Dim form = UI.OpenMainWindow()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        Dim nick = Chat.Unique("opt")
        ' Port 1 is saved first, so the text the dialog shows proves it reads the stored port.
        Chat.Settings(1, nick)
        Dim shown As String = Nothing
        ' The handler runs on a timer once OptionsForm is visible. It records the current port
        ' text, writes the new values and presses OK.
        Replies.Answer(Sub(window)
                           Dim options = DirectCast(window, IrcOptions.OptionsForm)
                           shown = options.PortText.Text
                           options.PortText.Text = port.ToString
                           options.ClassicStyleCheck.Checked = True
                           options.OkButton.PerformClick()
                       End Sub)
        form.MenuItem10.PerformClick()
        ' The test waits for the handler to run and for the form to close, so the new settings are
        ' in place before MenuItem2 connects.
        Assert.True(UI.WaitFor(Function() shown IsNot Nothing AndAlso Not Application.OpenForms.OfType(Of IrcOptions.OptionsForm).Any))
        Assert.Equal("1", shown)

        form.MenuItem2.PerformClick()
        Assert.True(UI.WaitFor(Function() listener.Pending))
        Using server As New Peer(listener.AcceptTcpClient(), L("DQA="))
            ' A line that holds the nick arrives on this listener, which shows that the client
            ' dialed the port set in the dialog.
            server.WaitLine(Function(line) line.Contains(L("IABhACAAYQAgAGEADQAKAE4ASQBDAEsAIAA=") & nick & L("DQAKAA==")))
            server.Send(":pal " & L("UABSAEkAVgBNAFMARwAgAA==") & nick & L("IAA=") & L("OgA=") & "classic")
            Assert.True(UI.WaitFor(Function() Chat.TabTexts(form, "pal").Any(Function(t) t.Contains("classic"))))
            ' A message from pal opens a tab keyed "pal", and that tab holds exactly one Panel
            ' whose children are the bubbles.
            Dim panel = form.TabC.TabPages("pal").Controls.OfType(Of Panel).Single
            Dim bubble = panel.Controls.Cast(Of Control).Single(Function(c) c.Text.Contains("classic"))
            ' Only the classic style puts a bubble at the left edge with the full width; the other style moves and narrows it.
            Assert.Equal(1, bubble.Left)
            ' For example, with a client width of 400 the bubble must be 380 wide.
            Assert.Equal(panel.ClientRectangle.Width - 20, bubble.Width)
            form.Disconnect()
        End Using
        listener.Stop()
        ' The dialog saved True into the shared settings, so the value is set back to False, saved
        ' and reloaded for the tests that follow.
        AppState.AppState.SaveValue("ShowClassicStyle", "False")
        AppState.AppState.SettingsFile.Save()
        AppState.AppState.LoadSettings()
    End Sub

    <Fact>
    Public Sub FolderTreeShowsSubfoldersFilesSelectedPathAndCheckedPaths()
        Dim root As String = Path.Combine(UI.Folder, Chat.Unique("tree")) & Path.DirectorySeparatorChar
        ' Folder b is created before a, so the a, b order checked below does not come from
        ' creation order.
        Directory.CreateDirectory(root & "b")
        Directory.CreateDirectory(root & "a")
        File.WriteAllText(root & "a" & Path.DirectorySeparatorChar & "f.txt", "")
        File.WriteAllText(root & "a" & Path.DirectorySeparatorChar & "g.log", "")
        ' With the *.txt filter, f.txt is shown and g.log is left out.
        Dim tree As New FileBrowser.FolderTree With {.RootPath = root, .FileFilter = "*.txt"}
        Using host As New Form
            host.Controls.Add(tree)
            host.Show()
            ' Loading from a missing root makes the tree show a message box, which is answered OK;
            ' the tree is then pointed back at the real root.
            tree.RootPath = root & "none"
            Replies.AnswerBox("OK")
            tree.LoadTree()
            tree.RootPath = root
            ' No further LoadTree call follows, so the nodes checked below come from setting these
            ' properties.
            tree.ShowFiles = True
            tree.CheckBoxes = True
            Dim view = Replies.Find(Of TreeView)(tree).Single
            Assert.Equal({"a", "b"}, view.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.True(view.Nodes(1).IsVisible)

            ' Checking folder a shows its matching files. CheckedPaths then lists the folder first
            ' and its file after it.
            view.Nodes(0).Checked = True
            Assert.Equal({"f.txt"}, view.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Dim txtFile As String = root & "a" & Path.DirectorySeparatorChar & "f.txt"
            Assert.Equal({root & "a", txtFile}, tree.CheckedPaths.Cast(Of String))

            ' Selecting a file node puts that file's full path in PathText.
            view.SelectedNode = view.Nodes(0).Nodes(0)
            Assert.Equal(txtFile, tree.PathText)
        End Using
        Directory.Delete(root, True)
    End Sub

    ''' <summary>Shows a FolderTree on folders a and b of a new root, as a host form does, and runs test on its tree.</summary>
    Private Sub OnTree(ByVal test As Action(Of String, TreeView))
        Dim root As String = Path.Combine(UI.Folder, Chat.Unique("tree")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(root & "a")
        Directory.CreateDirectory(root & "b")
        Using host As New Form, tree As New FileBrowser.FolderTree With {.RootPath = root}
            host.Controls.Add(tree)
            host.Show()
            ' LoadTree is called explicitly, and then the one TreeView inside the tree is passed
            ' to test with the root.
            tree.LoadTree()
            test(root, Replies.Find(Of TreeView)(tree).Single)
        End Using
        Directory.Delete(root, True)
    End Sub

    ''' <summary>Selects a node and clicks the context menu's item at index, as a user does.</summary>
    Private Sub Pick(ByVal view As TreeView, ByVal node As TreeNode, ByVal index As Integer)
        view.SelectedNode = node
        ' Enabled is checked first so that a disabled item fails the test instead of ignoring the
        ' click.
        Assert.True(view.ContextMenu.MenuItems(index).Enabled)
        view.ContextMenu.MenuItems(index).PerformClick()
    End Sub

    <Fact>
    Public Sub FolderTreeMenuMakesTypedFolder()
        OnTree(Sub(root, view)
                   ' The new-folder item opens a window. The name is typed into its first text box
                   ' and its first button is clicked.
                   Replies.Answer(Sub(window)
                                      Replies.Find(Of TextBox)(window)(0).Text = "new"
                                      Replies.Find(Of Button)(window)(0).PerformClick()
                                  End Sub)
                   ' Index 4 is the item that makes a folder under the selected node; the new
                   ' folder then appears as that node's only child.
                   Pick(view, view.Nodes(0), 4)
                   Assert.True(Directory.Exists(root & "a" & Path.DirectorySeparatorChar & "new"))
                   Assert.Equal({"new"}, view.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
               End Sub)
    End Sub

    <Fact>
    Public Sub FolderTreeMenuCutAndPasteMovesFolder()
        OnTree(Sub(root, view)
                   ' Index 0 cuts folder a and index 2 pastes it into b, which moves it on disk.
                   Pick(view, view.Nodes(0), 0)
                   Pick(view, view.Nodes(1), 2)
                   Assert.True(Directory.Exists(root & "b" & Path.DirectorySeparatorChar & "a"))
                   Assert.False(Directory.Exists(root & "a"))
               End Sub)
    End Sub

    <Fact>
    Public Sub FolderTreeMenuDeleteTakesNodeOut()
        OnTree(Sub(root, view)
                   Pick(view, view.Nodes(0), 0)
                   ' Index 3 takes node a out of the view, but the folder stays on disk.
                   Pick(view, view.Nodes(0), 3)
                   Assert.Equal({"b"}, view.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
                   ' Node b is now Nodes(0). Pasting the cut into it makes b\a on disk while a
                   ' stays on disk as well.
                   Pick(view, view.Nodes(0), 2)
                   Assert.True(Directory.Exists(root & "a") AndAlso Directory.Exists(root & "b" & Path.DirectorySeparatorChar & "a"))
               End Sub)
    End Sub

    <Fact>
    Public Sub InputDialogReturnsTypedTextOnOkAndNothingOnCancel()
        ' Button index 0 acts as OK and index 1 as Cancel.
        For Each button As Integer In {0, 1}
            Dim dialog As New Dialogs.InputDialog
            Dim onEmpty As DialogResult
            Replies.Answer(Sub(window)
                               ' Clicking the first button while the box is empty leaves
                               ' DialogResult at None, so the dialog stays open for the text typed
                               ' next.
                               Replies.Find(Of Button)(window)(0).PerformClick()
                               onEmpty = window.DialogResult
                               Replies.Find(Of TextBox)(window)(0).Text = "typed"
                               Replies.Find(Of Button)(window)(button).PerformClick()
                           End Sub)
            Assert.Equal(If(button = 0, DialogResult.OK, DialogResult.Cancel), dialog.ShowDialog())
            ' Cancel gives an empty InputText even though text was typed.
            Assert.Equal(If(button = 0, "typed", ""), dialog.InputText)
            Assert.Equal(DialogResult.None, onEmpty)
        Next
    End Sub
End Class
