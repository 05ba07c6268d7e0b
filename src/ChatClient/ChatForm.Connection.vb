Namespace ChatClient
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form

#Region " Control Refs "

#End Region

#Region "Connect part "

    Private Sub Connect()
        ' Connection settings are loaded first. The TcpClient constructor connects at once and
        ' blocks until the connection succeeds or fails.
        Call AppState.AppState.GetConnData()

        Try

            _connection = New System.Net.Sockets.TcpClient(AppState.AppState.VServerIP, AppState.AppState.VServerPort)


            ' ReDim gives ReceiveBufferSize + 1 bytes, one more than each read asks for. Only one
            ' BeginRead is outstanding at a time, because OnDataReceived starts the next read
            ' itself.
            ReDim _receiveBuffer(_connection.ReceiveBufferSize)
            _connection.GetStream.BeginRead(_receiveBuffer, 0, _connection.ReceiveBufferSize, AddressOf OnDataReceived, Nothing)


            ' The login line carries VNick. Status 3 marks it as sent, and Call_cmd moves the
            ' status to 4 when the answer arrives.
            SendLine("" + TextDecoder.StringDecoder.passWord_64("VQBTAEUAUgAgAA==") + TextDecoder.StringDecoder.passWord_64("YQA=") + TextDecoder.StringDecoder.passWord_64("IABhACAAYQAgAGEADQAKAE4ASQBDAEsAIAA=") + AppState.AppState.VNick + TextDecoder.StringDecoder.passWord_64("DQAKAA=="))
            AppState.AppState.VConnStatus = 3

        Catch ex As Exception

            ' A failed connect is reported in the main channel and leaves status 1.
            PostToChannel(ex.Message, "")
            AppState.AppState.VConnStatus = 1

        End Try
    End Sub

    ''' <summary>
    ''' Lets other code send a raw line through SendLine.
    ''' </summary>
    Public WriteOnly Property OutgoingMessage() As String
        Set(ByVal Value As String)
            Call SendLine(Value)
        End Set
    End Property

    ''' <summary>
    ''' Setting True runs OnConnected, which enables menus and sends the start-up requests. Setting
    ''' False only re-enables MenuItem2.
    ''' </summary>
    Public Property IsConnected() As Boolean
        Get
            Return _isLoggedIn
        End Get
        Set(ByVal Value As Boolean)
            _isLoggedIn = Value
            If _isLoggedIn Then
                OnConnected()
            Else
                MenuItem2.Enabled = True
            End If
        End Set
    End Property

    Private Sub SendLine(ByVal line As String)
        Try

            ' Each call makes a new writer with a buffer just over the line's length. The writer
            ' is flushed but not disposed, because disposing a StreamWriter also closes the stream
            ' under it. Encoding.Default is the system ANSI code page. Any error, including a
            ' Nothing connection, is posted instead of thrown.
            Dim writer As New System.IO.StreamWriter(_connection.GetStream, System.Text.Encoding.Default, line.Length + 1)
            writer.Write(line + TextDecoder.StringDecoder.passWord_64("DQA="))
            writer.Flush()
        Catch ex As Exception
            PostToChannel(ex.Message, "")
        End Try
    End Sub

    Public Sub OnDataReceived(ByVal ar As System.IAsyncResult)

        Try
            ' This runs on a thread-pool thread. A zero-byte read means the server closed the
            ' connection, and disconnecting is left to the form's thread through PendingEvent.
            Dim num As Integer = _connection.GetStream().EndRead(ar)

            If num < 1 Then
                AppState.AppState.PendingEvent = 1 ' TimerEvents disconnects on the form's thread
                Exit Sub
            End If

            ' Bytes are handled before the next read starts, so the single shared buffer is not
            ' refilled while it is being parsed.
            Call ProcessReceivedBytes(_receiveBuffer, 0, num)
            _connection.GetStream.BeginRead(_receiveBuffer, 0, _connection.ReceiveBufferSize, AddressOf OnDataReceived, Nothing)

        Catch ex As Exception
            ' Once Disconnect has cleared the connection, a failing read is ignored instead of
            ' requesting another disconnect.
            If _connection IsNot Nothing Then AppState.AppState.PendingEvent = 1
        End Try
    End Sub

    Public Sub Disconnect()
        If _connection IsNot Nothing Then
            _connection.Close()
            _connection = Nothing

        End If

        AppState.AppState.VLocalIP = ""
        AppState.AppState.VConnStatus = 0

        ' The watch timer is stopped and its interval reset to 100 ms for the next session.
        TimerWatchUsers.Enabled = False
        TimerWatchUsers.Interval = 100

        ' The IsConnected setter re-enables MenuItem2. _isConnected is the separate flag that
        ' OnConnected sets.
        IsConnected = False
        _isConnected = False

        PostToChannel(TextDecoder.StringDecoder.passWord_64("KgMlIYdAEBEXBRvImdFpRS9DyzGfZKXFQtA2BKBHRNMkHEgYGhKcOZ=="), "")
        MenuItem2.Text = TextDecoder.StringDecoder.passWord_64("")
        LblStatus.Text = TextDecoder.StringDecoder.passWord_64("RASiETXOLqPpOO8HccFbEDZQeBIzOBYH")
        MenuItem5.Text = TextDecoder.StringDecoder.passWord_64("")

        MenuItem4.Enabled = False
        MenuItem5.Enabled = False
        MenuItem17.Enabled = False
        MenuItem19.Enabled = False
        MenuItem3.Enabled = False
        MenuItem20.Enabled = False

        'Clear Global Variables

        AppState.AppState.VCommand = TextDecoder.StringDecoder.passWord_64("VwBBAFQAQwBIAA==")
        AppState.AppState.VChar = TextDecoder.StringDecoder.passWord_64("KwA=")
        AppState.AppState.VFunc = TextDecoder.StringDecoder.passWord_64("LQA=")
        AppState.AppState.VWStatus = True
        AppState.AppState.VAStatus = True

        ReDim AppState.AppState.VPrivT(0)

        If PicnewMessage.Tag = TextDecoder.StringDecoder.passWord_64("") Then
            PicnewMessage.Tag = TextDecoder.StringDecoder.passWord_64("aABpAGQAZQA=")
            PicnewMessage.Visible = False
        End If

        Dim i As Integer = 0
        ' The notice is posted to every chat panel from index 1, after the main channel above.
        For i = 1 To UBound(_chatPanels)
            PostToChannel(TextDecoder.StringDecoder.passWord_64("KgMlIYdAEBEXBRvImdFpRS9DyzGfZKXFQtA2BKBHRNMkHEgYGhKcOZ=="), _chatPanels(i).Name)

        Next

        ' FreeVars runs last, after the fields above have been reset.
        Call AppState.AppState.FreeVars()

    End Sub

    ''' <summary>
    ''' Rebuilds lines across reads. Text left from the previous read starts the line, each byte 10
    ''' closes it, and whatever follows the last one is kept in _partialLine. Bytes a, b, 10, c send
    ''' "ab" plus the end literal and keep "c". A following read of d, 10 then sends "cd" plus the
    ''' literal.
    ''' </summary>
    Private Sub ProcessReceivedBytes(ByVal buf() As Byte, ByVal start As Integer,
    ByVal count As Integer)

        Dim index As Integer


        Dim sb As New System.Text.StringBuilder(_partialLine)

        For index = start To (start + count - 1)
            If buf(index) = 10 Then

                sb.Append(TextDecoder.StringDecoder.passWord_64("CgA="))
                Dim newData(0) As Object
                newData(0) = sb.ToString
                ' Invoke runs Call_cmd on the form's thread and waits for it, so lines are handled
                ' one at a time and in arrival order.
                Invoke(New AppState.AppState.AppendLineDelegate(AddressOf Call_cmd), newData)
                sb = New System.Text.StringBuilder
            Else
                ' Each byte becomes one character through Chr, so a multi-byte character arrives
                ' as several characters.
                sb.Append(Chr(buf(index)))
            End If
        Next

        _partialLine = sb.ToString
        sb = Nothing

    End Sub

    ''' <summary>
    ''' Only a blank nick prompts. The InputBox, prefilled with the registry owner name, repeats
    ''' until something non-blank is typed, since cancelling returns an empty string. The new nick
    ''' is saved and used at once.
    ''' </summary>
    Public Sub PromptNickname()
        Dim tmpNick As String
        If AppState.AppState.VNick.Trim.Length < 1 Then
            Do
                tmpNick = ""
                tmpNick = InputBox(TextDecoder.StringDecoder.passWord_64("UABoEBUJKJYaMSVKDLUoGY6FmVZxYCBJISE1EH3QsJSdLEZTWzOhOHNMpjFoIPGXlRXlGL=="), "", OwnerInfo.OwnerRegistry.ReadOwnerName())
            Loop Until tmpNick.Trim.Length > 0

            AppState.AppState.SaveValue(TextDecoder.StringDecoder.passWord_64(""), tmpNick)
            AppState.AppState.VNick = tmpNick
        End If

        MenuItem2.Text = TextDecoder.StringDecoder.passWord_64("RAHfTIZJDfToTE2RpqDxZOLVcMH=")
        MenuItem2.Enabled = True
        PostToChannel(TextDecoder.StringDecoder.passWord_64("VAMjPDsYoHCiFAoTVYS3SZ2FVGVyXR6HvtTgZAERGvL9CJIVFwUgYG=="), "")
        LblStatus.Text = TextDecoder.StringDecoder.passWord_64("VAMjPDsYoHCiFAoTVYS3SZ2FVGVyXR6HvtTgZAERGvL9CJIVFwUgYG==")

    End Sub

    ''' <summary>
    ''' The identify line is sent only when a password is set. The watch list, the message list and
    ''' a whois on the local nick follow. Call_cmd handles their replies, and the whois reply fills
    ''' VLocalIP.
    ''' </summary>
    Public Sub OnConnected()
        MenuItem2.Enabled = True
        MenuItem4.Enabled = True
        MenuItem17.Enabled = True
        MenuItem19.Enabled = True
        MenuItem20.Enabled = True

        _isConnected = True

        PostToChannel(TextDecoder.StringDecoder.passWord_64(""), "")
        MenuItem2.Text = TextDecoder.StringDecoder.passWord_64("RAHfTIZJDfToTE2RpqDxZOLVcMH=")
        LblStatus.Text = TextDecoder.StringDecoder.passWord_64("")

        If AppState.AppState.VPassword.Length > 0 Then
            SendLine(TextDecoder.StringDecoder.passWord_64("SQBEAEUATgBUAEkARgBZACAA") + AppState.AppState.VPassword)
        End If
        SendLine(AppState.AppState.WatchListCommand())
        SendLine(TextDecoder.StringDecoder.passWord_64("TQBFAE0ATwBTAEUAUgBWACAATABJAFMAVAA="))
        SendLine(TextDecoder.StringDecoder.passWord_64("VwBIAE8ASQBTACAA") + AppState.AppState.VNick)
    End Sub

#End Region

End Class
End Namespace
