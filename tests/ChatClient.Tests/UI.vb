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
        Dim old As ChatClient.ChatForm = My.MyProject.Forms.m_ChatForm
        If old IsNot Nothing Then
            old.TimerEvents.Stop()
            old.TimerWatchUsers.Stop()
            old.TimerStartConn.Stop()
            old.inComingOfflineMessage.Stop()
            If Not old.IsDisposed Then old.Disconnect()
            My.MyProject.Forms.ChatForm = Nothing
        End If
        File.WriteAllLines(Path.Combine(Folder, "friends.txt"), friends)
        Dim form As ChatClient.ChatForm = My.MyProject.Forms.ChatForm
        form.Show()
        WaitFor(Function() form.IsHandleCreated)
        Return form
    End Function

    ''' <summary>Raises a control's event as a user's click or press would (OnClick, OnMouseDown).</summary>
    Public Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        GetType(Control).GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(target, {args})
    End Sub

    ''' <summary>The texts of the controls under a control, its own included.</summary>
    Public Function Texts(ByVal root As Control) As List(Of String)
        Dim found As New List(Of String) From {root.Text}
        For Each child As Control In root.Controls
            found.AddRange(Texts(child))
        Next
        Return found
    End Function
End Module

Public Module Replies
    ''' <summary>Answers the next window the program opens (a MsgBox, an InputBox or a form) with reply.</summary>
    Public Sub Answer(ByVal reply As Action(Of Form))
        Dim known As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each opened As Form In Application.OpenForms
                    If Not known.Contains(opened) AndAlso opened.Visible Then
                        timer.Dispose()
                        reply(opened)
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
    End Sub

    ''' <summary>Clicks the button of a window whose text holds answer (a MsgBox's Yes, No or OK).</summary>
    Public Sub Press(ByVal box As Form, ByVal answer As String)
        Find(Of Button)(box).First(Function(b) b.Text.Contains(answer)).PerformClick()
    End Sub

    ''' <summary>Answers the next MsgBox with the button whose text holds button; the box's text comes back in Value.</summary>
    Public Function AnswerBox(ByVal button As String) As Runtime.CompilerServices.StrongBox(Of String)
        Dim shown As New Runtime.CompilerServices.StrongBox(Of String)
        Answer(Sub(box)
                   shown.Value = BoxText(box)
                   Press(box, button)
               End Sub)
        Return shown
    End Function

    ''' <summary>The text of a MsgBox: Mono's message box draws it and keeps it in a field of its own.</summary>
    Public Function BoxText(ByVal box As Form) As String
        Return CStr(box.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box))
    End Function

    ''' <summary>The buttons and boxes of a window, to read and click.</summary>
    Public Function Find(Of T As Control)(ByVal root As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In root.Controls
            If TypeOf child Is T Then found.Add(DirectCast(child, T))
            found.AddRange(Find(Of T)(child))
        Next
        Return found
    End Function
End Module
