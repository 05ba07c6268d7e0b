' Stand-in for the program's hidden-string reader (TextDecoder.StringDecoder).
' It decodes nothing: each call returns its argument as it is.
Namespace TextDecoder
    Public Class StringDecoder
        Public Shared Function Decode(ByVal text As String) As String
            Return text
        End Function

        Public Shared Function da(ByVal text As String) As String
            Return text
        End Function

        Public Shared Function passWord_64(ByVal text As String) As String
            Return text
        End Function
    End Class
End Namespace
