''' <summary>
''' Entry point that hands control straight to ChatForm.StartApplication.
''' </summary>
Module Program
    Sub Main()
        ChatClient.ChatForm.StartApplication()
    End Sub
End Module
