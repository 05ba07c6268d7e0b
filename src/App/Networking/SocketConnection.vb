' Wraps one connected endpoint, either a raw Socket or a TcpClient depending on which constructor
' is used, and turns its incoming bytes into text events. Each constructor raises Connected and
' then starts an asynchronous read into a shared buffer. The matching callback ends that read,
' hands the bytes to OnReceived and starts the next read, so only one read is pending at a time.
' OnReceived builds a string, filters characters out of it and raises DataReceived. A zero-byte
' read, a set closed flag or an exception raises Disconnected instead, and sending picks the
' socket or the client stream by whether a TcpClient was given.
Imports System.IO
Imports System.Text
Imports System.Net.Sockets

Namespace App.Networking
Public Class SocketConnection
    Implements IDisposable

    Public Delegate Sub OnClientConnectEventHandler(ByVal Client As SocketConnection)
    Public Delegate Sub OnClientDisconnectEventHandler(ByVal Client As SocketConnection)
    Public Delegate Sub OnMessageReceivedEventHandler(ByVal Client As SocketConnection, ByVal Message As String)

    ''' <summary>
    ''' Connected is raised inside the constructor, so only the handler passed as OnConnect receives
    ''' it; handlers added after construction never see it.
    ''' </summary>
    Public Event Connected As OnClientConnectEventHandler
    Public Event Disconnected As OnClientDisconnectEventHandler
    Public Event DataReceived As OnMessageReceivedEventHandler

    Private _uid As Guid = Guid.NewGuid()
    Private _command As String = ""
    Private _label As String = ""

    Private _isClosed As Boolean = False
    Private _prefix As String = ""

    Private _extra As String
    Private _suffix As String

    ''' <summary>
    ''' A VB upper bound of 1024 makes 1025 bytes, while every read asks for 1024, so no read ever
    ''' fills the last byte.
    ''' </summary>
    Private _tempBuffer(1024) As Byte

    Private _sb As New StringBuilder()

    ''' <summary>
    ''' Only one of these two is set, chosen by the constructor; SendText and SendBytes test _client
    ''' for Nothing to pick the path.
    ''' </summary>
    Private _client As TcpClient
    Private _socket As Socket

    Protected _disposed As Boolean = False

    '  Создаем конструкторы класса
    Public Sub New(ByVal S As Socket, Optional ByVal OnConnect As OnClientConnectEventHandler = Nothing)
        _socket = S
        If OnConnect IsNot Nothing Then AddHandler Connected, OnConnect
        RaiseEvent Connected(Me)
        ' The read starts only after Connected has run, so a handler can set Command, Label or
        ' Prefix before any DataReceived arrives.
        _socket.BeginReceive(_tempBuffer, 0, 1024, SocketFlags.None, AddressOf ReceivedCallback, Nothing)
    End Sub

    Public Sub New(ByVal C As TcpClient, Optional ByVal OnConnect As OnClientConnectEventHandler = Nothing)
        _client = C
        If OnConnect IsNot Nothing Then AddHandler Connected, OnConnect

        RaiseEvent Connected(Me)
        _client.GetStream.BeginRead(_tempBuffer, 0, 1024, AddressOf ReceivedCallback2, Nothing)
    End Sub

    Public ReadOnly Property Id() As String
        Get
            Return _uid.ToString()
        End Get
    End Property

    Public Property Command() As String
        Get
            Return _command
        End Get
        Set(ByVal value As String)
            ' Appends a decoded terminator when the value does not already end with it; an empty
            ' value makes Substring throw, because Length - 1 is -1.
            If (Not value.Substring(value.Length - 1) = TextDecoder.StringDecoder.da("XAA=")) Then
                value = value & TextDecoder.StringDecoder.da("XAA=")
            End If
            ' The removals and the replacement run after the terminator is appended, so the
            ' replacement's target is the same terminator.
            value = value.Replace(TextDecoder.StringDecoder.da("CgA="), "")
            value = value.Replace(TextDecoder.StringDecoder.da("DQA="), "")
            value = value.Replace(TextDecoder.StringDecoder.da("IABcAA=="), TextDecoder.StringDecoder.da("XAA="))
            _command = value
        End Set
    End Property

    Public Property Label() As String
        Get
            Return _label
        End Get
        Set(ByVal value As String)
            _label = value
        End Set
    End Property

    Public Property IsClosed() As Boolean
        Get
            Return _isClosed
        End Get
        Set(ByVal value As Boolean)
            ' Only True has an effect: it sets the flag, raises Disconnected and disposes.
            ' Assigning False is ignored, so this property never reopens a connection.
            If Not value = False Then
                _isClosed = True
                RaiseEvent Disconnected(Me)
                Me.Dispose()
            End If
        End Set
    End Property

    Public Property Prefix() As String
        Get
            Return _prefix
        End Get
        Set(ByVal value As String)
            _prefix = value
        End Set
    End Property

    Public Property Extra() As String
        Get
            Return _extra
        End Get
        Set(ByVal value As String)
            _extra = value
        End Set
    End Property

    Public Property Suffix() As String
        Get
            Return _suffix
        End Get
        Set(ByVal value As String)
            ' Same terminator rule as Command, including the throw on an empty value, but with no
            ' removals.
            If Not value.Substring(value.Length - 1) = TextDecoder.StringDecoder.da("XAA=") Then
                value = value & TextDecoder.StringDecoder.da("XAA=")
            End If
            _suffix = value
        End Set
    End Property
    ' Receive    

    Private Sub ReceivedCallback2(ByVal result As IAsyncResult)
        Dim readBytes As Integer
        Try
            ' The stream object is the lock shared with SendText and SendBytes, so this EndRead
            ' does not interleave with their writes on the same stream.
            SyncLock _client.GetStream()
                readBytes = _client.GetStream.EndRead(result)
            End SyncLock

            ' Zero bytes means the peer closed the connection; in that case, or when closed, no
            ' further read is issued and the chain ends.
            If readBytes < 1 Or _isClosed Then
                RaiseEvent Disconnected(Me)
                _client.Close()
                Me.Dispose()
                Exit Sub
            End If
            If _isClosed Then
                RaiseEvent Disconnected(Me)
                _client.Close()
                Me.Dispose()
                Exit Sub
            Else
                ' OnReceived reads _tempBuffer and then swaps in a new array, so the BeginRead
                ' below targets that fresh array.
                OnReceived(_tempBuffer, 0, readBytes)
                SyncLock _client.GetStream()
                    _client.GetStream.BeginRead(_tempBuffer, 0, 1024, AddressOf ReceivedCallback2, Nothing)
                End SyncLock
            End If
        Catch ex As Exception
            ' Any exception raises Disconnected and closes the client, but Dispose is not called
            ' on this path.
            RaiseEvent Disconnected(Me)
            _client.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Same read chain as ReceivedCallback2, for the Socket constructor, with no lock around
    ''' EndReceive or BeginReceive.
    ''' </summary>
    Private Sub ReceivedCallback(ByVal result As IAsyncResult)
        Dim readBytes As Integer
        Try
            readBytes = _socket.EndReceive(result)

            If readBytes < 1 Or _isClosed Then
                RaiseEvent Disconnected(Me)
                _socket.Close()
                Me.Dispose()
                Exit Sub
            End If
            If _isClosed Then
                RaiseEvent Disconnected(Me)
                _socket.Close()
                Me.Dispose()
                Exit Sub
            Else
                OnReceived(_tempBuffer, 0, readBytes)
                _socket.BeginReceive(_tempBuffer, 0, 1024, SocketFlags.None, AddressOf ReceivedCallback, Nothing)
            End If
        Catch ex As Exception
            RaiseEvent Disconnected(Me)
            _socket.Close()
        End Try
    End Sub

    Private Function getString(ByVal bytes As Byte()) As String
        ' Each byte becomes the char with the same code, 0 to 255, with no text decoding; for
        ' example, byte 65 becomes code 65.
        Dim s As New StringBuilder(UBound(bytes) + 1)
        With s
            Dim index As Integer
            For index = 0 To UBound(bytes)
                .Append(ChrW(bytes(index)))
            Next index
        End With
        Return s.ToString
    End Function

    Private Function getString2(ByVal bytes As Byte(), ByVal start As Integer, ByVal length As Integer) As String
        Dim s As New StringBuilder(length)
        With s
            Dim index As Integer
            ' Covers indexes start through start + length - 1; for example, start 2 and length 3
            ' reads indexes 2, 3 and 4.
            For index = start To start + length - 1
                .Append(ChrW(bytes(index)))
            Next index
        End With
        Return s.ToString
    End Function

    Private Sub OnReceived(ByVal bytes As Byte(), ByVal start As Integer, ByVal length As Integer)
        Dim AmpPos As Integer = 0
        Dim x As Integer = 0
        Dim tStr As String = ""
        Dim tStr2 As String = ""

        Dim tBool As Boolean = False

        ' Converts every byte of the 1025-byte buffer, one char per byte, regardless of the length
        ' argument.
        For x = 0 To _tempBuffer.Length - 1
            tStr = tStr & ChrW(bytes(x))
        Next

        tStr = tStr.Replace(TextDecoder.StringDecoder.da("DQA="), TextDecoder.StringDecoder.da("IAA="))
        tStr = tStr.Replace(TextDecoder.StringDecoder.da("CgA="), TextDecoder.StringDecoder.da("IAA="))

        Dim y As Integer

        For y = 1 To Len(tStr)
            ' Each character's code is compared with three decoded values that are converted to
            ' numbers; a character is kept only when it matches none of them.
            If (Not Asc(Mid(tStr, y, 1)) = TextDecoder.StringDecoder.da("MAA=")) And (Not Asc(Mid(tStr, y, 1)) = TextDecoder.StringDecoder.da("MQAwAA==")) And (Not Asc(Mid(tStr, y, 1)) = TextDecoder.StringDecoder.da("MQAzAA==")) Then
                tStr2 = tStr2 & Mid(tStr, y, 1)
                tBool = True
            End If
        Next

        ' DataReceived fires only when at least one character survived the filter, so a buffer
        ' made only of excluded codes produces no event.
        If tBool = True Then
            RaiseEvent DataReceived(Me, tStr2)
        End If

        ' A new zeroed array replaces the old one, so bytes from this read cannot reappear in the
        ' next one.
        _tempBuffer = New Byte(1024) {}

    End Sub

    ' Send
    Public Sub SendText(ByVal data As String)
        '  имеем дело с серверами без подключения
        If IsNothing(_client) Then
            ' Each character becomes one byte through Asc, so "AB" yields a two-byte array; this
            ' path differs from the StreamWriter path, whose default encoding is UTF-8.
            Dim encoded(Len(data) - 1) As Byte
            For index As Integer = 1 To Len(data)
                encoded(index - 1) = Asc(Mid(data, index, 1))
            Next index
            ' No callback or state is passed, so nothing here waits for or completes the send.
            _socket.BeginSend(encoded, 0, Len(data), SocketFlags.None, Nothing, Nothing)

            '  если есть подключения, то общаемся напрямую
        Else
            SyncLock _client.GetStream()
                ' A new writer is made on each call and flushed but not disposed, because
                ' disposing a StreamWriter also closes the stream underneath it.
                Dim writer As New StreamWriter(_client.GetStream())
                writer.Write(data)
                writer.Flush()
            End SyncLock
        End If
    End Sub

    Public Sub SendBytes(ByVal bytes As Byte(), ByVal index As Integer, ByVal length As Integer)
        If IsNothing(_client) Then
            _socket.BeginSend(bytes, index, length, SocketFlags.None, Nothing, Nothing)
        Else
            SyncLock _client.GetStream()
                ' The lock covers only the start of the write; the write may still be in progress
                ' after the lock is released.
                _client.GetStream().BeginWrite(bytes, index, length, Nothing, Nothing)
            End SyncLock
        End If
    End Sub

    ' Dispose
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' This only sets the flag and closes neither the socket nor the client, which is why the read
    ''' callbacks call Close themselves.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me._disposed Then
            If disposing Then
            End If
        End If
        Me._disposed = True
    End Sub
End Class
End Namespace
