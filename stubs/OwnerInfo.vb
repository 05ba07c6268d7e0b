' Stand-in for the device's owner information (OwnerInfo.OwnerRegistry):
' the owner's name is this machine's user name.
Namespace OwnerInfo
    Public Class OwnerRegistry
        Public Shared Function ReadOwnerName() As String
            Return Environment.UserName
        End Function
    End Class
End Namespace
