''' <summary>File transfer with raw peers: a file sent, a file received, and exit stopping a transfer.</summary>
Public Class FileTests
    ''' <summary>
    ''' Received files are saved in this folder under their offered names.
    ''' </summary>
    Private Shared ReadOnly Personal As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

    ''' <summary>A new main window, with the transfers of earlier windows forgotten as a new start would.</summary>
    Private Shared Function OpenFresh(ParamArray friends As String()) As ChatClient.ChatForm
        ' Clears the transfer lists that AppState keeps across windows; a ReDim to bound 0 leaves
        ' one slot, and entries are used from index 1, as FilesReceived(1) shows below.
        AppState.AppState.FilesToSendCount = 0 : ReDim AppState.AppState.FilesToSend(0)
        AppState.AppState.FilesReceivedCount = 0 : ReDim AppState.AppState.FilesReceived(0)
        Return UI.OpenMainWindow(friends)
    End Function

    Private Shared Function Bytes(ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        ' Seeding with the size gives the same bytes for the same size, e.g. every Bytes(6000)
        ' call returns identical data.
        Call New Random(count).NextBytes(data)
        Return data
    End Function

    ''' <summary>other offers nick a file, as TimerEvents_Tick builds the offer, served from 127.0.0.1: the link the client makes to it.</summary>
    Private Shared Function Offered(ByVal other As Peer, ByVal nick As String, ByVal name As String, ByVal size As Integer) As Net.Sockets.TcpClient
        ' Port 0 lets the system pick a free port, which the offer then names together with the
        ' loopback address turned into a number.
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        other.Send(L("UABSAEkAVgBNAFMARwAgAA==") & nick & L("IAA6AAEARABDAEMAIABTAEUATgBEACAA") & name & L("IAA=") &
            AppState.AppState.AddressToNumber("127.0.0.1") & L("IAA=") & CType(listener.LocalEndpoint, Net.IPEndPoint).Port & L("IAA=") & size & L("AQA="))
        Assert.True(UI.WaitFor(Function() listener.Pending))
        ' The link accepted here is the one the client opened to fetch the file, and the listener
        ' is stopped since no second link is expected.
        Offered = listener.AcceptTcpClient()
        listener.Stop()
    End Function

    <Fact>
    Public Sub FileSentToFriendArrivesAndItsBarReachesTheEnd()
        Using other As New Peer(Chat.Unique("taker"))
            ' Opening with the taker as the only friend makes UploadIcons(1) that friend's upload
            ' icon.
            Dim form = OpenFresh(other.Nick)
            Chat.Connect(form, Chat.Unique("giver"))
            ' The offer needs the local address, so the test waits for it as well as for the
            ' friend to be on line.
            Assert.True(UI.WaitFor(Function() AppState.AppState.IsUserOnline(other.Nick) And AppState.AppState.VLocalIP <> ""))
            Dim data = Bytes(6000), file = Path.Combine(Path.GetTempPath, "=AAX" & other.Nick & ".bin")
            IO.File.WriteAllBytes(file, data)
            ' The file dialog's answer is registered inside the box's answer, so it is in place
            ' before "Yes" opens the dialog.
            Replies.Answer(Sub(box)
                               Replies.Answer(Sub(dialog)
                                                  ' The editable combo box is the file-name field of
                                                  ' the dialog.
                                                  Replies.Find(Of ComboBox)(dialog).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                                                  Replies.Press(dialog, "Open")
                                              End Sub)
                               Replies.Press(box, "Yes")
                           End Sub)
            UI.Raise(AppState.AppState.UploadIcons(1), "OnClick", EventArgs.Empty)

            Dim fields = other.WaitLine(Function(line) line.Contains(L("IAA6AAEARABDAEMAIABTAEUATgBEACAA"))).Split(
                {L("IAA6AAEARABDAEMAIABTAEUATgBEACAA")}, StringSplitOptions.None)(1).Split({L("IAA=")}, StringSplitOptions.None)
            Assert.Equal({other.Nick & ".bin", "6000" & L("AQA=")}, {fields(0), fields(3)})
            Dim got(5999) As Byte, count As Integer
            Using link As New Net.Sockets.TcpClient
                link.Connect(Net.IPAddress.Parse(fields(1)), CInt(fields(2)))
                ' A single Read can return fewer bytes than asked, so reading continues until all
                ' 6000 have come.
                Do While count < got.Length
                    count += link.GetStream.Read(got, count, got.Length - count)
                Loop
            End Using
            Assert.Equal(data, got)
            ' The send bar reaches 100 only after the peer has taken every byte.
            Assert.True(UI.WaitFor(Function() Replies.Find(Of ProgressBar)(form.DCCPanelSend).Single.Value = 100))
            IO.File.Delete(file)
            form.Disconnect()
        End Using
    End Sub

    <Fact>
    Public Sub OfferedFileIsSavedAndItsBarEndsInTheViewLink()
        Dim form = OpenFresh(), nick = Chat.Unique("getter"), name = Chat.Unique("got") & ".bin"
        Chat.Connect(form, nick)
        Dim data = Bytes(7000)
        Using other As New Peer(Chat.Unique("sender"))
            Using served = Offered(other, nick, name, data.Length)
                served.GetStream.Write(data, 0, data.Length)
                ' The view link becoming visible marks a finished transfer, and the bar is
                ' expected at 100 by then.
                Assert.True(UI.WaitFor(Function() Replies.Find(Of LinkLabel)(form.DCCPanel).Single.Visible))
                Assert.Equal(100, Replies.Find(Of ProgressBar)(form.DCCPanel).Single.Value)
            End Using
        End Using
        Assert.Equal(data, File.ReadAllBytes(Path.Combine(Personal, name)))
        File.Delete(Path.Combine(Personal, name))
        form.Disconnect()
    End Sub

    <Fact>
    Public Sub ExitAsksThenStopsATransferAndSavesTheSettingsWhenRemembered()
        Dim form = OpenFresh(), nick = Chat.Unique("closer"), name = Chat.Unique("half") & ".bin"
        ' Remembering the user is what makes exit write the settings file.
        AppState.AppState.SaveValue("RememberUser", "True")
        Chat.Connect(form, nick)
        Dim settings = Path.Combine(UI.Folder, "settings.ini")
        ' Deleting the file first lets its existence after exit show that exit wrote it.
        File.Delete(settings)
        Dim data = Bytes(8000)
        Using other As New Peer(Chat.Unique("sender"))
            Using served = Offered(other, nick, name, data.Length)
                ' Only 3000 of the 8000 bytes are written, so the transfer is still running at
                ' exit.
                served.GetStream.Write(data, 0, 3000)
                Assert.True(UI.WaitFor(Function() AppState.AppState.FilesReceived(1).TransferredBytes = 3000))
                ' The server link goes first, so that no late disconnect of this window reaches the next test.
                form.Disconnect()
                ' "No" keeps the window open and writes no settings.
                Replies.Answer(Sub(box) Replies.Press(box, "No"))
                form.MenuItem8.PerformClick()
                Assert.True(form.Visible And Not File.Exists(settings))
                Replies.Answer(Sub(box) Replies.Press(box, "Yes"))
                form.MenuItem8.PerformClick()
                ' A Read that returns 0 shows that the client closed the transfer link; the
                ' timeout makes the test fail instead of hanging if it never does.
                served.GetStream.ReadTimeout = 5000
                Assert.Equal(0, served.GetStream.Read(data, 0, 1))
            End Using
        End Using
        ' The part already received stays on disk, 3000 bytes long.
        Assert.Equal(3000, New FileInfo(Path.Combine(Personal, name)).Length)
        Assert.Contains("=" & nick, File.ReadAllLines(settings))
        File.Delete(Path.Combine(Personal, name))
    End Sub
End Class
