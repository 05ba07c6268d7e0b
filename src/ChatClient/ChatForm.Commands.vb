Namespace ChatClient
Partial Public Class ChatForm

    ''' <summary>
    ''' Every line from the server comes here, on the form's thread (ProcessReceivedBytes).
    ''' </summary>
    Public Sub Call_cmd(ByVal line As String)
    End Sub

End Class
End Namespace
