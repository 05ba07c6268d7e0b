Namespace Dialogs
Friend Class InputDialog
    Public Sub New()
        Me.InitializeComponent()
        txUserName.SelectedText = txUserName.Text
    End Sub 'New

    ' Variables and properties.
    Private pUser As String = ""
    Private MouseDownPt, diff As Point '' For Drag and Drop
    Private IsMouseDown As Boolean '' For Drag and Drop

    Private Sub btOK_Click(ByVal sender As Object, ByVal e As EventArgs)
        If txUserName.Text.Length > 0 Then
            pUser = txUserName.Text
            Me.DialogResult = DialogResult.OK
        End If
    End Sub 'btOK_Click


    Private Sub btCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        Me.DialogResult = DialogResult.Cancel
    End Sub 'btCancel_Click

    Private Sub InputDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim ScreenBounds As Rectangle
        ' Set the new user name.
        txUserName.Text = pUser
        ' Center this form on the screen.
        ScreenBounds = Screen.PrimaryScreen.Bounds
        Me.Location = New Point((ScreenBounds.Width - Me.Width) / 2, _
            (ScreenBounds.Height - Me.Height) / 2)
    End Sub 'InputDialog_Load

    Private Sub pnTitleBar_MouseDown(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Save the new mouse down position.
        IsMouseDown = True
        Me.MouseDownPt = pnBackground.PointToScreen(New Point(e.X, e.Y))
        diff = Me.Location
    End Sub 'pnTitleBar_MouseDown

    Private Sub pnTitleBar_MouseMove(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim MouseMovePt As Point      '' For Drag and Drop

        If IsMouseDown Then
            MouseMovePt = _
            pnBackground.PointToScreen(New Point(e.X, e.Y))
            '' Apply MouseMovePt and diff to move the form
            Me.Left = diff.X + (MouseMovePt.X - MouseDownPt.X)
            Me.Top = diff.Y + (MouseMovePt.Y - MouseDownPt.Y)
        End If
    End Sub 'pnTitleBar_MouseMove

    Private Sub pnTitleBar_MouseUp(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.MouseEventArgs)
        IsMouseDown = False '' For Drag and Drop
    End Sub

    Public Property InputText() As String
        Get
            Return pUser
        End Get
        Set(ByVal Value As String)
            pUser = Value
        End Set
    End Property

    Public Property TitleText() As String
        Get
            Return lb0Title.Text
        End Get
        Set(ByVal Value As String)
            lb0Title.Text = Value
        End Set
    End Property

End Class
End Namespace
