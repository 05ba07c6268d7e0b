''' <summary>Test helpers: pump the form's messages while waiting, and answer the dialogs it opens.</summary>
Public Module UI
    Public ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 10) As Boolean
        Dim ends As Date = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > ends Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>Opens the main window as the start does, on a friends file made for the test.</summary>
    Public Function OpenMainWindow(ParamArray friends As String()) As ChatClient.ChatForm
        My.MyProject.Forms.ChatForm = Nothing
        File.WriteAllLines(Path.Combine(Folder, "friends.txt"), friends)
        Dim form As ChatClient.ChatForm = My.MyProject.Forms.ChatForm
        form.Show()
        WaitFor(Function() form.IsHandleCreated)
        Return form
    End Function

    ''' <summary>The texts of the controls under a control, its own included.</summary>
    Public Function Texts(ByVal root As Control) As List(Of String)
        Dim found As New List(Of String) From {root.Text}
        For Each child As Control In root.Controls
            found.AddRange(Texts(child))
        Next
        Return found
    End Function
End Module
