Namespace Dialogs
Partial Class InputDialog
    Inherits System.Windows.Forms.Form

    ' Clean up any resources being used.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub 'Dispose

    Private Sub InitializeComponent()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.pnBackground = New System.Windows.Forms.Panel()
        Me.pn0TitleBar = New System.Windows.Forms.Panel()
        Me.lb0Title = New System.Windows.Forms.Label()
        Me.pn1UserInteractions = New System.Windows.Forms.Panel()
        Me.txUserName = New System.Windows.Forms.TextBox()
        Me.pnBackground.SuspendLayout()
        Me.pn0TitleBar.SuspendLayout()
        Me.pn1UserInteractions.SuspendLayout()
        Me.SuspendLayout()
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(29, 30)
        Me.btOK.Name = StringDecoder.Decode("YgB0AG4ATwBLAA==")
        Me.btOK.Size = New System.Drawing.Size(72, 18)
        Me.btOK.TabIndex = 1
        Me.btOK.Text = StringDecoder.Decode("TwBLAA==")
        AddHandler Me.btOK.Click, AddressOf Me.btOK_Click
        '
        'btCancel
        '
        Me.btCancel.Location = New System.Drawing.Point(117, 30)
        Me.btCancel.Name = StringDecoder.Decode("")
        Me.btCancel.Size = New System.Drawing.Size(72, 18)
        Me.btCancel.TabIndex = 2
        Me.btCancel.Text = StringDecoder.Decode("")
        AddHandler Me.btCancel.Click, AddressOf Me.btCancel_Click
        '
        'pnBackground
        '
        Me.pnBackground.BackColor = System.Drawing.Color.Black
        Me.pnBackground.Controls.Add(Me.pn0TitleBar)
        Me.pnBackground.Controls.Add(Me.pn1UserInteractions)
        Me.pnBackground.Location = New System.Drawing.Point(0, 0)
        Me.pnBackground.Name = StringDecoder.Decode("")
        Me.pnBackground.Size = New System.Drawing.Size(216, 76)
        '
        'pn0TitleBar
        '
        Me.pn0TitleBar.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.pn0TitleBar.Controls.Add(Me.lb0Title)
        Me.pn0TitleBar.Location = New System.Drawing.Point(1, 1)
        Me.pn0TitleBar.Name = StringDecoder.Decode("")
        Me.pn0TitleBar.Size = New System.Drawing.Size(214, 21)
        AddHandler Me.pn0TitleBar.MouseDown, AddressOf Me.pnTitleBar_MouseDown
        AddHandler Me.pn0TitleBar.MouseMove, AddressOf Me.pnTitleBar_MouseMove
        AddHandler Me.pn0TitleBar.MouseUp, AddressOf Me.pnTitleBar_MouseUp
        '
        'lb0Title
        '
        Me.lb0Title.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lb0Title.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lb0Title.Location = New System.Drawing.Point(5, 3)
        Me.lb0Title.Name = StringDecoder.Decode("")
        Me.lb0Title.Size = New System.Drawing.Size(206, 16)
        '
        'pn1UserInteractions
        '
        Me.pn1UserInteractions.BackColor = System.Drawing.Color.White
        Me.pn1UserInteractions.Controls.Add(Me.txUserName)
        Me.pn1UserInteractions.Controls.Add(Me.btOK)
        Me.pn1UserInteractions.Controls.Add(Me.btCancel)
        Me.pn1UserInteractions.Location = New System.Drawing.Point(1, 23)
        Me.pn1UserInteractions.Name = StringDecoder.Decode("")
        Me.pn1UserInteractions.Size = New System.Drawing.Size(214, 52)
        '
        'txUserName
        '
        Me.txUserName.Location = New System.Drawing.Point(7, 5)
        Me.txUserName.Name = StringDecoder.Decode("")
        Me.txUserName.Size = New System.Drawing.Size(200, 21)
        Me.txUserName.TabIndex = 0
        '
        'InputDialog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(216, 76)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnBackground)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MinimizeBox = False
        Me.InputText = StringDecoder.Decode("")
        AddHandler Me.Load, AddressOf Me.InputDialog_Load
        Me.pnBackground.ResumeLayout(False)
        Me.pn0TitleBar.ResumeLayout(False)
        Me.pn1UserInteractions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

    Private btOK, btCancel As Button
    Private pnBackground, pn0TitleBar, pn1UserInteractions As Panel
    Private lb0Title As Label
    Private txUserName As TextBox

End Class
End Namespace
