Namespace App.Forms
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Public Class MessagesForm
        Inherits System.Windows.Forms.Form

        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer
        Private MainMenu1 As System.Windows.Forms.MainMenu

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.MainMenu1 = New System.Windows.Forms.MainMenu
            Me.MenuItem1 = New System.Windows.Forms.MenuItem
            Me.MenuItem5 = New System.Windows.Forms.MenuItem
            Me.MenuItem4 = New System.Windows.Forms.MenuItem
            Me.MenuItem3 = New System.Windows.Forms.MenuItem
            Me.MenuItem2 = New System.Windows.Forms.MenuItem
            Me.Messages = New System.Windows.Forms.ListView
            Me.InputKeyboard = New Microsoft.WindowsCE.Forms.InputPanel
            Me.SuspendLayout()
            '
            'MainMenu1
            '
            Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
            '
            'MenuItem1
            '
            Me.MenuItem1.MenuItems.Add(Me.MenuItem5)
            Me.MenuItem1.MenuItems.Add(Me.MenuItem4)
            Me.MenuItem1.MenuItems.Add(Me.MenuItem3)
            Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
            Me.MenuItem1.Text = TextDecoder.StringDecoder.Decode("TQBlAG4AdQA=")
            '
            'MenuItem5
            '
            Me.MenuItem5.Text = TextDecoder.StringDecoder.Decode("RQB4AGkAdAAgAE0AZQBzAHMAYQBnAGUAcwA=")
            '
            'MenuItem4
            '
            Me.MenuItem4.Text = TextDecoder.StringDecoder.Decode("LQA=")
            '
            'MenuItem3
            '
            Me.MenuItem3.Enabled = False
            Me.MenuItem3.Text = TextDecoder.StringDecoder.Decode("RABlAGwAZQB0AGUAIABNAGUAcwBzAGEAZwBlAA==")
            '
            'MenuItem2
            '
            Me.MenuItem2.Enabled = False
            Me.MenuItem2.Text = TextDecoder.StringDecoder.Decode("UgBlAGEAZAAgAE0AZQBzAHMAYQBnAGUA")
            '
            'Messages
            '
            Me.Messages.Location = New System.Drawing.Point(60, 6)
            Me.Messages.Name = TextDecoder.StringDecoder.Decode("")
            Me.Messages.Size = New System.Drawing.Size(155, 170)
            Me.Messages.TabIndex = 1
            '
            'MessagesForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
            Me.AutoScroll = True
            Me.ClientSize = New System.Drawing.Size(240, 268)
            Me.Controls.Add(Me.Messages)
            Me.Menu = Me.MainMenu1
            Me.Name = TextDecoder.StringDecoder.Decode("")
            Me.Text = TextDecoder.StringDecoder.Decode("")
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents Messages As System.Windows.Forms.ListView
        Friend WithEvents InputKeyboard As Microsoft.WindowsCE.Forms.InputPanel
        Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
        Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
        Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
        Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
        Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    End Class
End Namespace
