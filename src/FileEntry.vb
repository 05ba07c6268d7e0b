''' <summary>A file queued to be sent to a user.</summary>
Public Class FileEntry
    Public FileName As String
    Public FullPath As String
    Public FileSize As String
    Public RecipientName As String
    Public RequestSent As Boolean
    Public LocalAddress As String
    Public Port As Integer
    Public SentBytes As Long
    Private _sendRequest As Boolean
    Private _isClosed As Boolean
    Private _listener As Net.Sockets.TcpListener
    Private _socket As Net.Sockets.Socket
    Private _link As App.Networking.SocketConnection

    ''' <summary>Set once the entry is filled: listens on the local end of the chat link and asks for the offer.</summary>
    Public Property SendRequest() As Boolean
        Get
            Return _sendRequest
        End Get
        Set(ByVal value As Boolean)
            ' The value is stored first; setting False stops here and starts nothing.
            _sendRequest = value
            If Not value Then Return
            LocalAddress = AppState.AppState.VLocalIP
            ' Port 0 lets the system pick a free port on the local address, and the chosen number
            ' is read back into Port.
            _listener = New Net.Sockets.TcpListener(Net.IPAddress.Parse(LocalAddress), 0)
            _listener.Start()
            Port = CType(_listener.LocalEndpoint, Net.IPEndPoint).Port
            ' Accepting runs asynchronously, and Send is called once a receiver connects.
            _listener.BeginAcceptSocket(AddressOf Send, Nothing)
            RequestSent = True
        End Set
    End Property

    Public Property IsClosed() As Boolean
        Get
            Return _isClosed
        End Get
        Set(ByVal value As Boolean)
            _isClosed = value
            If Not value Then Return
            If _listener IsNot Nothing Then _listener.Stop()
            ' Both statements after Then run only when a connection was accepted; with only the
            ' listener open, stopping it is all that happens.
            If _link IsNot Nothing Then _link.IsClosed = True : _socket.Close()
        End Set
    End Property

    ''' <summary>The receiver connected: the file goes out through the socket wrapper.</summary>
    Private Sub Send(ByVal result As IAsyncResult)
        Try
            ' The listener is stopped right after the first accept, so at most one receiver is
            ' served.
            _socket = _listener.EndAcceptSocket(result)
            _listener.Stop()
            _link = New App.Networking.SocketConnection(_socket)
            ' The whole file is read into memory and sent in chunks of at most 1024 bytes, counted
            ' in SentBytes, so a 2500-byte file goes out as 1024, 1024 and 452. Setting IsClosed
            ' ends the loop between chunks, and any error ends the transfer silently.
            Dim bytes As Byte() = IO.File.ReadAllBytes(FullPath)
            Do While SentBytes < bytes.Length And Not _isClosed
                Dim count As Integer = Math.Min(1024, bytes.Length - SentBytes)
                _link.SendBytes(bytes, SentBytes, count)
                SentBytes += count
            Loop
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>A file being received from a user.</summary>
Public Class ReceivedFile
    Public FileSize As String
    Public SavedPath As String
    Public TransferredBytes As Long
    Private _isClosed As Boolean
    Private _link As New Net.Sockets.TcpClient

    Public Property IsClosed() As Boolean
        Get
            Return _isClosed
        End Get
        Set(ByVal value As Boolean)
            _isClosed = value
            ' Closing the client also makes a Read waiting in Save fail, so the transfer ends
            ' through its Catch.
            If value Then _link.Close()
        End Set
    End Property

    ''' <summary>Connects to the offer's address number and port and writes FileSize bytes to SavedPath.</summary>
    Public Sub Receive(ByVal address As Long, ByVal port As Integer)
        ' Save runs on a background thread, so Receive returns at once and the thread does not
        ' keep the process alive.
        Dim worker As New Threading.Thread(Sub() Save(address, port))
        worker.IsBackground = True
        worker.Start()
    End Sub

    Private Sub Save(ByVal address As Long, ByVal port As Integer)
        Try
            ' The address number is written out as decimal text and handed to IPAddress.Parse.
            _link.Connect(Net.IPAddress.Parse(address.ToString), port)
            Using file As IO.FileStream = IO.File.Create(SavedPath)
                Dim buffer(1023) As Byte
                ' The loop ends when FileSize bytes have arrived, when IsClosed is set, or when
                ' Read returns 0 because the sender closed. FileSize is converted from text on
                ' every pass, and each chunk is flushed to disk as it is written.
                Do While TransferredBytes < CLng(FileSize) And Not _isClosed
                    Dim count As Integer = _link.GetStream.Read(buffer, 0, buffer.Length)
                    If count < 1 Then Exit Do
                    file.Write(buffer, 0, count)
                    file.Flush()
                    TransferredBytes += count
                Loop
            End Using
            _link.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
