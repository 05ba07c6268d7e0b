' Shows a Windows CE notification balloon whose HTML body is built from the Caption, Url, Message
' and Sender properties. Setting Show to True builds the body from the current property values and
' displays it at once, so the other properties must be set first. When the user submits a response
' from the balloon, a response with a matching decoded prefix is split into fields. The first
' field's value opens a channel tab in ChatForm, ChatForm is shown and the tray icon is removed.
Namespace App.Notifications
    Public Class NotificationBuilder
        ''' <summary>
        ''' WithEvents lets ResponseSubmitted be handled below. The instance is created in the
        ''' constructor.
        ''' </summary>
        Private WithEvents notification1 As Microsoft.WindowsCE.Forms.Notification

        Private _Caption As String
        Private _Url As String
        Private _Message As String
        Private _Sender As String
        Private _Show As Boolean
        Private Sub ShowBalloonTip(ByVal textmessage As String)
            With notification1
                .Caption = _Caption
                .Text = textmessage

                ' InitialDuration is given in seconds.
                .InitialDuration = 20

                .Visible = True
            End With
        End Sub
        ''' <summary>
        ''' Substring(0, 6) needs a response of at least six characters.
        ''' </summary>
        Private Sub notification1_ResponseSubmitted(ByVal sender As Object, ByVal ea As Microsoft.WindowsCE.Forms.ResponseSubmittedEventArgs) Handles notification1.ResponseSubmitted
            If ea.Response.Substring(0, 6) = TextDecoder.StringDecoder.Decode("") Then
                ' The decoded prefix is removed and the rest is split on '&'. At least two fields
                ' are then indexed.
                Dim fields As String() = ea.Response.Replace(TextDecoder.StringDecoder.Decode(""), "").Split("&"c)
                ' IndexOf is zero-based and Mid is one-based, so +2 starts just past a
                ' one-character separator. With the separator at index 4, Mid starts at position
                ' 6, the first character after it. Passing the full length as the count keeps the
                ' rest of the field.
                fields(0) = Mid(fields(0), fields(0).IndexOf(TextDecoder.StringDecoder.Decode("PQA=")) + 2, fields(0).Length)
                fields(1) = Mid(fields(1), fields(1).IndexOf(TextDecoder.StringDecoder.Decode("PQA=")) + 2, fields(1).Length)

                My.Forms.ChatForm.AddChannelTab(fields(0), True)
                My.Forms.ChatForm.Visible = True
                AppState.AppState.Tray.RemoveIcon()
            End If
            ' The balloon is hidden for every response, whether or not it matched the prefix.
            notification1.Visible = False
        End Sub

        ''' <summary>
        ''' Joins decoded markup fragments with the property values inserted as given, without
        ''' escaping. Url appears once, Message twice and Sender three times. The joined text
        ''' becomes the balloon's Text.
        ''' </summary>
        Private Sub LoadBodyMessage()

            Dim body As New System.Text.StringBuilder

            body.Append(TextDecoder.StringDecoder.Decode("PABoAHQAbQBsAD4APABiAG8AZAB5AD4A"))
            body.Append(TextDecoder.StringDecoder.Decode("PAB0AGEAYgBsAGUAPgA="))
            body.Append(TextDecoder.StringDecoder.Decode("PAB0AHIAPgA="))
            body.Append(TextDecoder.StringDecoder.Decode("PAB0AGQAIAB3AGkAZAB0AGgAPQAnADYAMAAnAD4A"))
            body.Append("" + _Url + TextDecoder.StringDecoder.Decode("JwA+ACAA"))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))
            body.Append(TextDecoder.StringDecoder.Decode("PAB0AGQAIAB3AGkAZAB0AGgAPQAnADEAMAAwACUAJwA+AA=="))

            body.Append("" + _Sender + TextDecoder.StringDecoder.Decode("IABpAHMAIAA=") + _Message + TextDecoder.StringDecoder.Decode("PAAvAGIAPgA8AC8AZgBvAG4AdAA+AA=="))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAcgA+AA=="))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAYQBiAGwAZQA+AA=="))

            body.Append(TextDecoder.StringDecoder.Decode("PABiAHIAPgA8AGYAbwByAG0AIABtAGUAdABoAG8AZAA9ACcARwBFAFQAJwAgAEEAYwB0AGkAbwBuACAAPQAgAG4AbwB0AGkAZgB5ACAAPgAgAA=="))

            body.Append("" + _Sender + TextDecoder.StringDecoder.Decode("JwA+ACAA"))
            body.Append("" + _Message + TextDecoder.StringDecoder.Decode("JwA+ACAA"))

            body.Append(TextDecoder.StringDecoder.Decode("PAB0AGEAYgBsAGUAPgA="))
            body.Append(TextDecoder.StringDecoder.Decode("PAB0AHIAPgA="))
            body.Append(TextDecoder.StringDecoder.Decode("PAB0AGQAIAB3AGkAZAB0AGgAPQAnADUAMAAlACUAJwA+AA=="))
            body.Append("" + _Sender + TextDecoder.StringDecoder.Decode("JwAgAD4A"))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))

            body.Append("")

            body.Append(TextDecoder.StringDecoder.Decode("PABpAG4AcAB1AHQAIAB0AHkAcABlAD0AYgB1AHQAdABvAG4AIABuAGEAbQBlAD0AJwBjAG0AZAA6ADIAJwAgAHYAYQBsAHUAZQA9ACcARABpAHMAbQBpAHMAcwAnAD4A"))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAcgA+AA=="))
            body.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAYQBiAGwAZQA+AA=="))

            body.Append(TextDecoder.StringDecoder.Decode("PAAvAGIAbwBkAHkAPgA8AC8AaAB0AG0AbAA+AA=="))
            ShowBalloonTip(body.ToString)
        End Sub
        Public Sub New()
            notification1 = New Microsoft.WindowsCE.Forms.Notification
        End Sub
        Public Property Caption() As String
            Get
                Return _Caption
            End Get
            Set(ByVal value As String)
                _Caption = value
            End Set
        End Property
        Public Property Url() As String
            Get
                Return _Url
            End Get
            Set(ByVal value As String)
                _Url = value
            End Set
        End Property
        Public Property Message() As String
            Get
                Return _Message
            End Get
            Set(ByVal value As String)
                _Message = value
            End Set
        End Property
        Public Property Sender() As String
            Get
                Return _Sender
            End Get
            Set(ByVal value As String)
                _Sender = value
            End Set
        End Property
        ''' <summary>
        ''' Each assignment of True rebuilds and shows the balloon again. Assigning False only
        ''' stores the flag and does not hide it.
        ''' </summary>
        Public Property Show() As Boolean
            Get
                Return _Show
            End Get
            Set(ByVal value As Boolean)
                _Show = value
                If value Then LoadBodyMessage()
            End Set
        End Property
    End Class
End Namespace
