' Stand-in for the chat server the client connects to: a small working server for local runs and tests (see shared/PROTOCOL.md)
' Usage: ChatServer.exe PORT   (listens on 127.0.0.1 only, runs until killed)
' The tokens below are the client's literals, copied as they are written; they are matched and built as plain strings.
Module ChatServer

    Const ServerName As String = "chatserver"
    Const LineEnd As String = "DQA="

    Const REG1 As String = "VQBTAEUAUgAgAA=="
    Const REG2 As String = "YQA="
    Const REG3 As String = "IABhACAAYQAgAGEADQAKAE4ASQBDAEsAIAA="
    Const REGEND As String = "DQAKAA=="
    Const SendClickedLine As String = "UABSAEkAVgBNAFMARwAgAA=="
    Const Separator As String = "IAA="
    Const TimerEventsOffer As String = "IAA6AAEARABDAEMAIABTAEUATgBEACAA"
    Const ROOM As String = "IwA="
    Const LeaveChannelLine As String = "UABBAFIAVAAgAA=="
    Const ClosingLine As String = "UQBVAEkAVAA="
    Const MembersLine As String = "TgBBAE0ARQBTACAA"
    Const SearchCountLine As String = "TABJAFMAVAAgAA=="
    Const SearchKeywordLine As String = "TABJAFMAVAAgACoA"
    Const SearchKeywordEnd As String = "KgA="
    Const CmbNumFirst As String = "PgA="
    Const CmbNumSecond As String = "PAA="
    Const WhoisClickLine As String = "VwBIAE8ASQBTACAA"
    Const ContactsCommandLine As String = "SQBTAE8ATgA="
    Const PasswordLine As String = "SQBEAEUATgBUAEkARgBZACAA"
    Const MessagesListLine As String = "TQBFAE0ATwBTAEUAUgBWACAATABJAFMAVAA="
    Const ShowMessagesFormLine As String = "TQBFAE0ATwBTAEUAUgBWACAATABJAFMAVAAgAE4ARQBXAA=="
    Const MessageReadLine As String = "TQBFAE0ATwBTAEUAUgBWACAAUgBFAEEARAAgAA=="
    Const MessageDeleteLine As String = "TQBFAE0ATwBTAEUAUgBWACAARABFAEwAIAA="
    Const OfflineMessageLine As String = "TQBFAE0ATwBTAEUAUgBWACAAUwBFAE4ARAAgAA=="
    Const READ As String = "MQA="
    Const UNREAD As String = "MAA="

    Class Client
        Public Tcp As TcpClient
        Public Stream As NetworkStream
        Public Nick As String = ""
        Public Address As String = ""
        Public Gone As Boolean
    End Class

    Class ChatRoom
        Public Name As String
        Public Topic As String = ""
        Public Members As New List(Of Client)
    End Class

    Class StoredMessage
        Public Id As Integer
        Public ToNick As String
        Public From As String
        Public SentAt As String
        Public Text As String
        Public IsRead As Boolean
    End Class

    ' Shared state, always used under Gate.
    Dim Gate As New Object
    Dim Clients As New List(Of Client)
    Dim Rooms As New List(Of ChatRoom)
    Dim Stored As New List(Of StoredMessage)
    Dim NextMessageId As Integer = 1

    Sub Main(ByVal args() As String)
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: ChatServer.exe PORT")
            Environment.Exit(2)
        End If
        Dim port As Integer = CInt(args(0))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.Out.WriteLine("listening " & port)
        Console.Out.Flush()
        Do
            Dim tcp As TcpClient = listener.AcceptTcpClient()
            Dim c As New Client
            c.Tcp = tcp
            c.Stream = tcp.GetStream()
            c.Address = CType(tcp.Client.RemoteEndPoint, IPEndPoint).Address.ToString()
            tcp.SendTimeout = 5000
            Dim t As New Thread(AddressOf Serve)
            t.IsBackground = True
            t.Start(c)
        Loop
    End Sub

    ' One thread a client: read UTF-8 text, split it into lines at LineEnd.
    Sub Serve(ByVal o As Object)
        Dim c As Client = CType(o, Client)
        Dim decoder As Decoder = Encoding.UTF8.GetDecoder()
        Dim bytes(4095) As Byte
        Dim chars(4096) As Char
        Dim pending As String = ""
        Try
            Do
                Dim n As Integer = c.Stream.Read(bytes, 0, bytes.Length)
                If n <= 0 Then Exit Do
                Dim k As Integer = decoder.GetChars(bytes, 0, n, chars, 0)
                pending &= New String(chars, 0, k).Replace(ChrW(&HFEFF), "")
                Dim i As Integer = pending.IndexOf(LineEnd, StringComparison.Ordinal)
                While i >= 0
                    Dim line As String = pending.Substring(0, i)
                    pending = pending.Substring(i + LineEnd.Length)
                    If line <> "" Then
                        SyncLock Gate
                            HandleLine(c, line)
                        End SyncLock
                    End If
                    If c.Gone Then Exit Do
                    i = pending.IndexOf(LineEnd, StringComparison.Ordinal)
                End While
                If c.Gone Then Exit Do
            Loop
        Catch ex As Exception
        End Try
        SyncLock Gate
            If Not c.Gone Then Leave(c, ClosingLine)
        End SyncLock
    End Sub

    Function Starts(ByVal line As String, ByVal token As String) As Boolean
        Return line.StartsWith(token, StringComparison.Ordinal)
    End Function

    Function Same(ByVal a As String, ByVal b As String) As Boolean
        Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
    End Function

    Sub Send(ByVal c As Client, ByVal source As String, ByVal rest As String)
        Dim data() As Byte = Encoding.UTF8.GetBytes(":" & source & " " & rest & vbLf)
        Try
            c.Stream.Write(data, 0, data.Length)
        Catch ex As Exception
            c.Tcp.Close()
        End Try
    End Sub

    Sub Answer(ByVal c As Client, ByVal rest As String)
        Send(c, ServerName, rest)
    End Sub

    Function FindClient(ByVal nick As String) As Client
        For Each c As Client In Clients
            If Same(c.Nick, nick) Then Return c
        Next
        Return Nothing
    End Function

    Function FindRoom(ByVal name As String) As ChatRoom
        For Each r As ChatRoom In Rooms
            If Same(r.Name, name) Then Return r
        Next
        Return Nothing
    End Function

    Sub HandleLine(ByVal c As Client, ByVal line As String)
        If c.Nick = "" Then
            Register(c, line)
            Return
        End If

        If Starts(line, SendClickedLine) Then
            Chat(c, line)
        ElseIf Starts(line, ROOM) Then
            Dim r As ChatRoom = FindRoom(line)
            If r Is Nothing Then
                r = New ChatRoom
                r.Name = line
                Rooms.Add(r)
            End If
            If Not r.Members.Contains(c) Then r.Members.Add(c)
            For Each m As Client In r.Members.ToArray()
                Send(m, c.Nick, line)
            Next
        ElseIf Starts(line, LeaveChannelLine) Then
            Dim r As ChatRoom = FindRoom(line.Substring(LeaveChannelLine.Length))
            If r IsNot Nothing AndAlso r.Members.Contains(c) Then
                For Each m As Client In r.Members.ToArray()
                    Send(m, c.Nick, line)
                Next
                r.Members.Remove(c)
                If r.Members.Count = 0 Then Rooms.Remove(r)
            End If
        ElseIf Starts(line, ClosingLine) Then
            Leave(c, line)
        ElseIf Starts(line, MembersLine) Then
            Dim name As String = line.Substring(MembersLine.Length)
            Dim s As String = MembersLine & name
            Dim r As ChatRoom = FindRoom(name)
            If r IsNot Nothing Then
                For Each m As Client In r.Members
                    s &= Separator & m.Nick
                Next
            End If
            Answer(c, s)
        ElseIf Starts(line, SearchKeywordLine) Then
            Dim key As String = line.Substring(SearchKeywordLine.Length)
            If key.EndsWith(SearchKeywordEnd, StringComparison.Ordinal) Then key = key.Substring(0, key.Length - SearchKeywordEnd.Length)
            For Each r As ChatRoom In Rooms.ToArray()
                If key = "" OrElse r.Name.IndexOf(key, StringComparison.OrdinalIgnoreCase) >= 0 OrElse r.Topic.IndexOf(key, StringComparison.OrdinalIgnoreCase) >= 0 Then
                    AnswerRoom(c, r)
                End If
            Next
            Answer(c, SearchCountLine)
        ElseIf Starts(line, SearchCountLine) Then
            Dim rest As String = line.Substring(SearchCountLine.Length)
            For Each r As ChatRoom In Rooms.ToArray()
                Dim ok As Boolean = True
                If Starts(rest, CmbNumFirst) Then
                    ok = r.Members.Count > Val(rest.Substring(CmbNumFirst.Length))
                ElseIf Starts(rest, CmbNumSecond) Then
                    ok = r.Members.Count < Val(rest.Substring(CmbNumSecond.Length))
                End If
                If ok Then AnswerRoom(c, r)
            Next
            Answer(c, SearchCountLine)
        ElseIf Starts(line, WhoisClickLine) Then
            Dim nick As String = line.Substring(WhoisClickLine.Length)
            Dim w As Client = FindClient(nick)
            Dim s As String = WhoisClickLine & nick
            If w IsNot Nothing Then
                s &= Separator & w.Address & Separator & ServerName
                For Each r As ChatRoom In Rooms
                    If r.Members.Contains(w) Then s &= Separator & r.Name
                Next
            End If
            Answer(c, s)
        ElseIf Starts(line, ContactsCommandLine) Then
            Dim s As String = ContactsCommandLine
            For Each nick As String In line.Substring(ContactsCommandLine.Length).Split(New String() {Separator}, StringSplitOptions.RemoveEmptyEntries)
                Dim w As Client = FindClient(nick)
                If w IsNot Nothing Then s &= Separator & w.Nick
            Next
            Answer(c, s)
        ElseIf Starts(line, ShowMessagesFormLine) Then
            ListMessages(c, True)
        ElseIf Starts(line, MessagesListLine) Then
            ListMessages(c, False)
        ElseIf Starts(line, MessageReadLine) Then
            Dim m As StoredMessage = FindMessage(c, line.Substring(MessageReadLine.Length))
            If m IsNot Nothing Then
                Answer(c, MessageReadLine & m.Id & Separator & m.Text)
                m.IsRead = True
            End If
        ElseIf Starts(line, MessageDeleteLine) Then
            Dim id As String = line.Substring(MessageDeleteLine.Length)
            Dim m As StoredMessage = FindMessage(c, id)
            If m IsNot Nothing Then Stored.Remove(m)
            Answer(c, MessageDeleteLine & id)
        ElseIf Starts(line, OfflineMessageLine) Then
            Dim rest As String = line.Substring(OfflineMessageLine.Length)
            Dim i As Integer = rest.IndexOf(Separator, StringComparison.Ordinal)
            Dim m As New StoredMessage
            m.Id = NextMessageId
            NextMessageId += 1
            m.From = c.Nick
            m.SentAt = Now.ToString("yyyy-MM-dd HH:mm", Globalization.CultureInfo.InvariantCulture)
            If i >= 0 Then
                m.ToNick = rest.Substring(0, i)
                m.Text = rest.Substring(i + Separator.Length)
            Else
                m.ToNick = rest
                m.Text = ""
            End If
            Stored.Add(m)
        ElseIf Starts(line, PasswordLine) Then
            ' accepted, no answer
        Else
            Answer(c, line)
        End If
    End Sub

    Sub Register(ByVal c As Client, ByVal line As String)
        Dim head As String = REG1 & REG2 & REG3
        If Not Starts(line, head) OrElse Not line.EndsWith(REGEND, StringComparison.Ordinal) Then Return
        If line.Length < head.Length + REGEND.Length Then Return
        Dim nick As String = line.Substring(head.Length, line.Length - head.Length - REGEND.Length)
        If nick = "" Then Return
        If FindClient(nick) IsNot Nothing Then
            c.Gone = True
            c.Tcp.Close()
            Return
        End If
        c.Nick = nick
        Clients.Add(c)
        Answer(c, REG1 & nick)
    End Sub

    Sub Chat(ByVal c As Client, ByVal line As String)
        Dim rest As String = line.Substring(SendClickedLine.Length)
        Dim i As Integer = rest.IndexOf(TimerEventsOffer, StringComparison.Ordinal)
        Dim j As Integer = rest.IndexOf(Separator, StringComparison.Ordinal)
        Dim target As String
        If i >= 0 AndAlso (j < 0 OrElse i < j) Then
            target = rest.Substring(0, i)
        ElseIf j >= 0 Then
            target = rest.Substring(0, j)
        Else
            target = rest
        End If
        If Starts(target, ROOM) Then
            Dim r As ChatRoom = FindRoom(target)
            If r Is Nothing Then Return
            For Each m As Client In r.Members.ToArray()
                If m IsNot c Then Send(m, c.Nick, line)
            Next
        Else
            Dim w As Client = FindClient(target)
            If w IsNot Nothing Then Send(w, c.Nick, line)
        End If
    End Sub

    ' Closing or a dropped link: tell the others in the sender's rooms (once each), remove it everywhere, close it.
    Sub Leave(ByVal c As Client, ByVal line As String)
        c.Gone = True
        If c.Nick <> "" Then
            Dim told As New List(Of Client)
            For Each r As ChatRoom In Rooms.ToArray()
                If r.Members.Contains(c) Then
                    For Each m As Client In r.Members.ToArray()
                        If m IsNot c AndAlso Not told.Contains(m) Then
                            Send(m, c.Nick, line)
                            told.Add(m)
                        End If
                    Next
                    r.Members.Remove(c)
                    If r.Members.Count = 0 Then Rooms.Remove(r)
                End If
            Next
            Clients.Remove(c)
        End If
        c.Tcp.Close()
    End Sub

    Sub AnswerRoom(ByVal c As Client, ByVal r As ChatRoom)
        Answer(c, SearchCountLine & r.Name & Separator & r.Members.Count & Separator & r.Topic)
    End Sub

    Sub ListMessages(ByVal c As Client, ByVal onlyUnread As Boolean)
        For Each m As StoredMessage In Stored
            If Same(m.ToNick, c.Nick) AndAlso Not (onlyUnread AndAlso m.IsRead) Then
                Answer(c, MessagesListLine & m.Id & Separator & m.From & Separator & m.SentAt & Separator & If(m.IsRead, READ, UNREAD))
            End If
        Next
        Answer(c, MessagesListLine)
    End Sub

    Function FindMessage(ByVal c As Client, ByVal id As String) As StoredMessage
        For Each m As StoredMessage In Stored
            If Same(m.ToNick, c.Nick) AndAlso CStr(m.Id) = id.Trim() Then Return m
        Next
        Return Nothing
    End Function

End Module
