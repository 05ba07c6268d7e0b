Namespace App.Notifications
    Public Class NotificationBuilder
        Private WithEvents notification1 As Microsoft.WindowsCE.Forms.Notification

        Private _Caption As String
        Private _Url As String
        Private _Name As String
        Private _Value As String
        Private _Show As Boolean
        Private Sub ShowBalloonTip(ByVal textmessage As String)
            With notification1
                .Caption = _Caption
                .Text = textmessage

                .InitialDuration = 20

                .Visible = True
            End With
        End Sub
        Private Sub notification1_ResponseSubmitted(ByVal sender As Object, ByVal ea As Microsoft.WindowsCE.Forms.ResponseSubmittedEventArgs) Handles notification1.ResponseSubmitted
            If ea.Response.Substring(0, 6) = TextDecoder.StringDecoder.Decode("") Then
                Dim strLID As String() = ea.Response.Replace(TextDecoder.StringDecoder.Decode(""), "").Split("&"c)
                strLID(0) = Mid(strLID(0), strLID(0).IndexOf(TextDecoder.StringDecoder.Decode("PQA=")) + 2, strLID(0).Length)
                strLID(1) = Mid(strLID(1), strLID(1).IndexOf(TextDecoder.StringDecoder.Decode("PQA=")) + 2, strLID(1).Length)

                My.Forms.ChatForm.AddChannelTab(strLID(0), True)
                My.Forms.ChatForm.Visible = True
                AppState.AppState.NSO.RemoveIcon()
            End If
            notification1.Visible = False
        End Sub

        Private Sub LoadBodyMessage()

            Dim strDFF As New System.Text.StringBuilder
            Dim strPPen As String = _Value
            Dim strItems1 As String = _Name

            strDFF.Append(TextDecoder.StringDecoder.Decode("PABoAHQAbQBsAD4APABiAG8AZAB5AD4A"))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAB0AGEAYgBsAGUAPgA="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAB0AHIAPgA="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAB0AGQAIAB3AGkAZAB0AGgAPQAnADYAMAAnAD4A"))
            strDFF.Append("" + _Url + TextDecoder.StringDecoder.Decode("JwA+ACAA"))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAB0AGQAIAB3AGkAZAB0AGgAPQAnADEAMAAwACUAJwA+AA=="))

            strDFF.Append("" + strPPen + TextDecoder.StringDecoder.Decode("IABpAHMAIAA=") + strItems1 + TextDecoder.StringDecoder.Decode("PAAvAGIAPgA8AC8AZgBvAG4AdAA+AA=="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAcgA+AA=="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAYQBiAGwAZQA+AA=="))

            strDFF.Append(TextDecoder.StringDecoder.Decode("PABiAHIAPgA8AGYAbwByAG0AIABtAGUAdABoAG8AZAA9ACcARwBFAFQAJwAgAEEAYwB0AGkAbwBuACAAPQAgAG4AbwB0AGkAZgB5ACAAPgAgAA=="))

            strDFF.Append("" + strPPen + TextDecoder.StringDecoder.Decode("JwA+ACAA"))
            strDFF.Append("" + strItems1 + TextDecoder.StringDecoder.Decode("JwA+ACAA"))

            strDFF.Append(TextDecoder.StringDecoder.Decode("PAB0AGEAYgBsAGUAPgA="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAB0AHIAPgA="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAB0AGQAIAB3AGkAZAB0AGgAPQAnADUAMAAlACUAJwA+AA=="))
            strDFF.Append("" + strPPen + TextDecoder.StringDecoder.Decode("JwAgAD4A"))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))

            strDFF.Append("")

            strDFF.Append(TextDecoder.StringDecoder.Decode("PABpAG4AcAB1AHQAIAB0AHkAcABlAD0AYgB1AHQAdABvAG4AIABuAGEAbQBlAD0AJwBjAG0AZAA6ADIAJwAgAHYAYQBsAHUAZQA9ACcARABpAHMAbQBpAHMAcwAnAD4A"))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAZAA+AA=="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAcgA+AA=="))
            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAHQAYQBiAGwAZQA+AA=="))

            strDFF.Append(TextDecoder.StringDecoder.Decode("PAAvAGIAbwBkAHkAPgA8AC8AaAB0AG0AbAA+AA=="))
            ShowBalloonTip(strDFF.ToString)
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
        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property
        Public Property Value() As String
            Get
                Return _Value
            End Get
            Set(ByVal value As String)
                _Value = value
            End Set
        End Property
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
