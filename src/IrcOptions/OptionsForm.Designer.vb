Namespace IrcOptions
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class OptionsForm
        Inherits System.Windows.Forms.Form

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.ServerText = New System.Windows.Forms.TextBox()
            Me.PortText = New System.Windows.Forms.TextBox()
            Me.NickText = New System.Windows.Forms.TextBox()
            Me.PasswordText = New System.Windows.Forms.TextBox()
            Me.ClassicStyleCheck = New System.Windows.Forms.CheckBox()
            Me.RememberUserCheck = New System.Windows.Forms.CheckBox()
            Me.OkButton = New System.Windows.Forms.Button()
            Me.Cancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            AddLabel("Server", 6)
            Me.ServerText.Location = New System.Drawing.Point(80, 4)
            Me.ServerText.Size = New System.Drawing.Size(150, 21)
            AddLabel("Port", 32)
            Me.PortText.Location = New System.Drawing.Point(80, 30)
            Me.PortText.Size = New System.Drawing.Size(60, 21)
            AddLabel("Nick", 58)
            Me.NickText.Location = New System.Drawing.Point(80, 56)
            Me.NickText.Size = New System.Drawing.Size(150, 21)
            AddLabel("Password", 84)
            Me.PasswordText.Location = New System.Drawing.Point(80, 82)
            Me.PasswordText.Size = New System.Drawing.Size(150, 21)
            Me.PasswordText.PasswordChar = "*"c
            Me.ClassicStyleCheck.Location = New System.Drawing.Point(4, 110)
            Me.ClassicStyleCheck.Size = New System.Drawing.Size(220, 20)
            Me.ClassicStyleCheck.Text = "Classic style"
            Me.RememberUserCheck.Location = New System.Drawing.Point(4, 134)
            Me.RememberUserCheck.Size = New System.Drawing.Size(220, 20)
            Me.RememberUserCheck.Text = "Remember the user"
            Me.OkButton.Location = New System.Drawing.Point(27, 164)
            Me.OkButton.Size = New System.Drawing.Size(92, 23)
            Me.OkButton.Text = "OK"
            Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Cancel.Location = New System.Drawing.Point(128, 164)
            Me.Cancel.Size = New System.Drawing.Size(92, 23)
            Me.Cancel.Text = "Cancel"
            Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
            Me.ClientSize = New System.Drawing.Size(240, 268)
            Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ServerText, Me.PortText, Me.NickText, Me.PasswordText, Me.ClassicStyleCheck, Me.RememberUserCheck, Me.OkButton, Me.Cancel})
            Me.Text = "Options"
            Me.ResumeLayout(False)
        End Sub

        Private Sub AddLabel(ByVal text As String, ByVal top As Integer)
            Dim caption As New System.Windows.Forms.Label()
            caption.Location = New System.Drawing.Point(4, top)
            caption.Size = New System.Drawing.Size(74, 18)
            caption.Text = text
            Me.Controls.Add(caption)
        End Sub

        Friend WithEvents ServerText As System.Windows.Forms.TextBox
        Friend WithEvents PortText As System.Windows.Forms.TextBox
        Friend WithEvents NickText As System.Windows.Forms.TextBox
        Friend WithEvents PasswordText As System.Windows.Forms.TextBox
        Friend WithEvents ClassicStyleCheck As System.Windows.Forms.CheckBox
        Friend WithEvents RememberUserCheck As System.Windows.Forms.CheckBox
        Friend WithEvents OkButton As System.Windows.Forms.Button
        Friend WithEvents Cancel As System.Windows.Forms.Button
    End Class
End Namespace
