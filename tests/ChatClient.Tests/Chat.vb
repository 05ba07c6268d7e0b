''' <summary>
''' The chat-server stand-in, started once for the tests on a free port of this machine, and the
''' raw TCP peers that write the lines the client itself would write.
''' </summary>
Public Module Chat
    Private _server As Process
    Private _port As Integer
    Private _count As Integer

    Public ReadOnly Property Port() As Integer
        Get
            If _server Is Nothing Then
                _port = FreePort()
                _server = Process.Start(New ProcessStartInfo("mono", Path.Combine(UI.Folder, "ChatServer.exe") & " " & _port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
                _server.StandardOutput.ReadLine()
                AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() _server.Kill()
            End If
            Return _port
        End Get
    End Property

    Public Function FreePort() As Integer
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>A nick or room name no other test uses.</summary>
    Public Function Unique(ByVal stem As String) As String
        _count += 1
        Return stem & _count
    End Function

    Public Function L(ByVal literal As String) As String
        Return TextDecoder.StringDecoder.passWord_64(literal)
    End Function

    ''' <summary>Points the client at a port with a saved nick, as the settings file would.</summary>
    Public Sub Settings(ByVal port As Integer, ByVal nick As String, Optional ByVal password As String = "")
        AppState.AppState.SaveValue("ServerIP", "127.0.0.1")
        AppState.AppState.SaveValue("ServerPort", port.ToString)
        AppState.AppState.SaveValue(L(""), nick)
        AppState.AppState.SaveValue("Password", password)
    End Sub

    ''' <summary>Connects the main window from its menu, with a saved nick, and waits for the registration.</summary>
    Public Sub Connect(ByVal form As ChatClient.ChatForm, ByVal nick As String)
        Settings(Port, nick)
        form.IsReady = False
        form.MenuItem2.PerformClick()
        Assert.True(UI.WaitFor(Function() form.IsReady))
    End Sub

    ''' <summary>Joins a room from the menu, typing its name into the prompt, and waits for the server's answer.</summary>
    Public Sub JoinFromMenu(ByVal form As ChatClient.ChatForm, ByVal room As String)
        Replies.Answer(Sub(prompt)
                           Replies.Find(Of TextBox)(prompt)(0).Text = room
                           Replies.Find(Of Button)(prompt)(0).PerformClick()
                       End Sub)
        form.MenuItem4.PerformClick()
        Assert.True(UI.WaitFor(Function() TabTexts(form, L("IwA=") & room).Any(Function(t) t.Contains(AppState.AppState.VNick & L("IAA=") & L("IwA=") & room))))
    End Sub

    ''' <summary>Presses on the line of a tab that holds text, as a user opening the chat-line menu.</summary>
    Public Sub PressLine(ByVal form As ChatClient.ChatForm, ByVal name As String, ByVal text As String)
        Dim panel = form.TabC.TabPages(name).Controls.OfType(Of Panel).Single
        Dim bubble = panel.Controls.Cast(Of Control).Single(Function(c) c.Text.Contains(text))
        ' Mono's ContextMenu.Show waits in a loop of its own until the menu closes: a disposed menu does not open.
        form.ContextMenuUsers.Dispose()
        UI.Raise(bubble, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
    End Sub

    ''' <summary>The texts shown in the tab whose name is given.</summary>
    Public Function TabTexts(ByVal form As ChatClient.ChatForm, ByVal name As String) As List(Of String)
        Dim page = form.TabC.TabPages.Cast(Of TabPage).FirstOrDefault(Function(p) p.Name = name)
        Return If(page Is Nothing, New List(Of String), UI.Texts(page))
    End Function
End Module

''' <summary>One end of a raw TCP link that reads its lines on a thread of its own.</summary>
Public Class Peer
    Implements IDisposable

    Public ReadOnly Nick As String
    Private ReadOnly _link As Net.Sockets.TcpClient
    Private ReadOnly _ending As String
    Private ReadOnly _lines As New Concurrent.BlockingCollection(Of String)

    ''' <summary>A user of the stand-in, registered with the client's own registration line.</summary>
    Public Sub New(ByVal nick As String)
        Me.New(New Net.Sockets.TcpClient("127.0.0.1", Chat.Port), vbLf)
        Me.Nick = nick
        Send(L("VQBTAEUAUgAgAA==") & L("YQA=") & L("IABhACAAYQAgAGEADQAKAE4ASQBDAEsAIAA=") & nick & L("DQAKAA=="))
        WaitLine(Function(line) line.EndsWith(L("VQBTAEUAUgAgAA==") & nick))
    End Sub

    ''' <summary>A link whose lines end with ending: vbLf from the server, the client's literal from the client.</summary>
    Public Sub New(ByVal link As Net.Sockets.TcpClient, ByVal ending As String)
        _link = link
        _ending = ending
        Dim reader As New Thread(AddressOf Read) With {.IsBackground = True}
        reader.Start()
    End Sub

    Private Sub Read()
        Dim text As String = ""
        Dim buffer(4095) As Byte
        Try
            Do
                Dim count As Integer = _link.GetStream.Read(buffer, 0, buffer.Length)
                If count < 1 Then Exit Do
                text &= System.Text.Encoding.UTF8.GetString(buffer, 0, count).Replace(ChrW(&HFEFF), "")
                Dim cut As Integer = text.IndexOf(_ending)
                Do While cut >= 0
                    _lines.Add(text.Substring(0, cut))
                    text = text.Substring(cut + _ending.Length)
                    cut = text.IndexOf(_ending)
                Loop
            Loop
        Catch ex As Exception
        End Try
        _lines.Add(Nothing)
    End Sub

    Public Sub Send(ByVal line As String)
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(line & If(_ending = vbLf, L("DQA="), vbLf))
        _link.GetStream.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>Waits, pumping the form's messages, for a line that fits; lines before it are passed over.</summary>
    Public Function WaitLine(ByVal fits As Func(Of String, Boolean), Optional ByVal seconds As Integer = 10) As String
        Dim found As String = Nothing
        Assert.True(UI.WaitFor(Function()
                                   Dim line As String = Nothing
                                   Do While _lines.TryTake(line)
                                       If line Is Nothing Then Return False
                                       If fits(line) Then found = line : Return True
                                   Loop
                                   Return False
                               End Function, seconds), "no such line came")
        Return found
    End Function

    ''' <summary>Asks the stand-in for a room's members.</summary>
    Public Function Members(ByVal room As String) As String()
        Send(L("TgBBAE0ARQBTACAA") & room)
        Dim answer As String = WaitLine(Function(line) line.StartsWith(":chatserver " & L("TgBBAE0ARQBTACAA") & room))
        Return answer.Split(New String() {L("IAA=")}, StringSplitOptions.None).Skip(1).ToArray
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _link.Close()
    End Sub
End Class
