''' <summary>A file queued to be sent to a user.</summary>
Public Class FileEntry
    Public FileName As String
    Public FullPath As String
    Public FileSize As String
    Public RecipientName As String
    Public SendRequest As Boolean
    Public RequestSent As Boolean
    Public LocalAddress As String
    Public Port As Integer
    Public SentBytes As Long
    Public IsClosed As Boolean
End Class

''' <summary>A file being received from a user.</summary>
Public Class ReceivedFile
    Public FileSize As String
    Public SavedPath As String
    Public TransferredBytes As Long
    Public IsClosed As Boolean
End Class
