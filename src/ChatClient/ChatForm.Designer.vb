Namespace ChatClient
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChatForm))
        Me._mainMenu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem20 = New System.Windows.Forms.MenuItem
        Me.MenuItem21 = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem17 = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.TxtSend = New System.Windows.Forms.TextBox
        Me.TabC = New System.Windows.Forms.TabControl
        Me.ServerTab = New System.Windows.Forms.TabPage
        Me.DCCPanelSend = New System.Windows.Forms.Panel
        Me.txtDisplay = New System.Windows.Forms.Panel
        Me.DCCPanel = New System.Windows.Forms.Panel
        Me.TimerStartConn = New System.Windows.Forms.Timer
        Me.TimerEvents = New System.Windows.Forms.Timer
        Me.InputKeyboard = New Microsoft.WindowsCE.Forms.InputPanel
        Me.TimerWatchUsers = New System.Windows.Forms.Timer
        Me.LabelTitleMainOff = New System.Windows.Forms.Label
        Me.LabelTitleMainOn = New System.Windows.Forms.Label
        Me.PicDefaultLine = New System.Windows.Forms.PictureBox
        Me.FriendsPanelMain = New System.Windows.Forms.Panel
        Me.PicFinddown = New System.Windows.Forms.PictureBox
        Me.PicFindUp = New System.Windows.Forms.PictureBox
        Me.PicExtendOff = New System.Windows.Forms.PictureBox
        Me.PicExtendOn = New System.Windows.Forms.PictureBox
        Me.PicUploadDown = New System.Windows.Forms.PictureBox
        Me.PicTalkDown = New System.Windows.Forms.PictureBox
        Me.PicDelFriendDown = New System.Windows.Forms.PictureBox
        Me.PicDelFriend = New System.Windows.Forms.PictureBox
        Me.PicOffline = New System.Windows.Forms.PictureBox
        Me.PicOnline = New System.Windows.Forms.PictureBox
        Me.LblStatus = New System.Windows.Forms.Label
        Me.PicTalk = New System.Windows.Forms.PictureBox
        Me.PicUploadDef = New System.Windows.Forms.PictureBox
        Me.ContextMenuUsers = New System.Windows.Forms.ContextMenu
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.MenuItem16 = New System.Windows.Forms.MenuItem
        Me.PicnewMessage = New System.Windows.Forms.PictureBox
        Me.PicnewMessage2 = New System.Windows.Forms.PictureBox
        Me.PicnewMessage3 = New System.Windows.Forms.PictureBox
        Me.inComingOfflineMessage = New System.Windows.Forms.Timer
        Me.FolderClose = New System.Windows.Forms.PictureBox
        Me.File = New System.Windows.Forms.PictureBox
        Me.FolderOpen = New System.Windows.Forms.PictureBox
        Me.TabC.SuspendLayout()
        Me.ServerTab.SuspendLayout()
        Me.txtDisplay.SuspendLayout()
        Me.FriendsPanelMain.SuspendLayout()
        Me.SuspendLayout()
        '
        '_mainMenu
        '
        Me._mainMenu.MenuItems.Add(Me.MenuItem1)
        Me._mainMenu.MenuItems.Add(Me.MenuItem3)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuItem8)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem22)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem12)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem10)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem7)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem20)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem21)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem11)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem5)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem6)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem9)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem19)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem17)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem18)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.Text = StringDecoder.da("TQBlAG4AdQA=")
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = StringDecoder.da("")
        '
        'MenuItem22
        '
        Me.MenuItem22.Text = StringDecoder.da("")
        '
        'MenuItem12
        '
        Me.MenuItem12.Text = StringDecoder.da("LQA=")
        '
        'MenuItem10
        '
        Me.MenuItem10.Text = StringDecoder.da("")
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = StringDecoder.da("LQA=")
        '
        'MenuItem20
        '
        Me.MenuItem20.Enabled = False
        Me.MenuItem20.Text = StringDecoder.da("TwBmAGYAbABpAG4AZQAgAE0AZQBzAHMAYQBnAGUAcwA=")
        '
        'MenuItem21
        '
        Me.MenuItem21.Text = StringDecoder.da("LQA=")
        '
        'MenuItem11
        '
        Me.MenuItem11.Enabled = False
        Me.MenuItem11.Text = StringDecoder.da("RQB4AGkAdAAgAFAAcgBpAHYAYQB0AGUAIABDAGgAYQB0AA==")
        '
        'MenuItem5
        '
        Me.MenuItem5.Enabled = False
        Me.MenuItem5.Text = StringDecoder.da("")
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = StringDecoder.da("LQA=")
        '
        'MenuItem9
        '
        Me.MenuItem9.Enabled = False
        Me.MenuItem9.Text = StringDecoder.da("RQB4AGkAdAAgAFIAbwBvAG0A")
        '
        'MenuItem19
        '
        Me.MenuItem19.Enabled = False
        Me.MenuItem19.MenuItems.Add(New System.Windows.Forms.MenuItem)
        Me.MenuItem19.MenuItems.Add(New System.Windows.Forms.MenuItem)
        Me.MenuItem19.Text = StringDecoder.da("")
        '
        'MenuItem4
        '
        Me.MenuItem4.Enabled = False
        Me.MenuItem4.Text = StringDecoder.da("")
        '
        'MenuItem17
        '
        Me.MenuItem17.Enabled = False
        Me.MenuItem17.Text = StringDecoder.da("UwBlAGEAcgBjAGgAIABSAG8AbwBtAHMA")
        '
        'MenuItem18
        '
        Me.MenuItem18.Text = StringDecoder.da("LQA=")
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = StringDecoder.da("")
        '
        'MenuItem3
        '
        Me.MenuItem3.Enabled = False
        Me.MenuItem3.Text = StringDecoder.da("UwBlAG4AZAA=")
        '
        'TxtSend
        '
        Me.TxtSend.Location = New System.Drawing.Point(12, 246)
        Me.TxtSend.Name = StringDecoder.da("VAB4AHQAUwBlAG4AZAA=")
        Me.TxtSend.Size = New System.Drawing.Size(214, 21)
        Me.TxtSend.TabIndex = 3
        '
        'TabC
        '
        Me.TabC.Controls.Add(Me.ServerTab)
        Me.TabC.Location = New System.Drawing.Point(0, 0)
        Me.TabC.Name = StringDecoder.da("VABhAGIAQwA=")
        Me.TabC.SelectedIndex = 0
        Me.TabC.Size = New System.Drawing.Size(240, 198)
        Me.TabC.TabIndex = 4
        '
        'ServerTab
        '
        Me.ServerTab.Controls.Add(Me.DCCPanelSend)
        Me.ServerTab.Controls.Add(Me.txtDisplay)
        Me.ServerTab.Location = New System.Drawing.Point(0, 0)
        Me.ServerTab.Name = StringDecoder.da("UwBlAHIAdgBFAEUAQQAxADMANgA2ADcAOAA4ADEANAA=")
        Me.ServerTab.Size = New System.Drawing.Size(240, 175)
        Me.ServerTab.Text = StringDecoder.da("UwBlAHIAdgBlAHIA")
        '
        'DCCPanelSend
        '
        Me.DCCPanelSend.Location = New System.Drawing.Point(74, 166)
        Me.DCCPanelSend.Name = StringDecoder.da("RABDAEMAUABhAG4AZQBsAFMAZQBuAGQA")
        Me.DCCPanelSend.Size = New System.Drawing.Size(87, 74)
        Me.DCCPanelSend.Visible = False
        '
        'txtDisplay
        '
        Me.txtDisplay.AutoScroll = True
        Me.txtDisplay.Controls.Add(Me.DCCPanel)
        Me.txtDisplay.Location = New System.Drawing.Point(4, 7)
        Me.txtDisplay.Name = StringDecoder.da("dAB4AHQARABpAHMAcABsAGEAeQA=")
        Me.txtDisplay.Size = New System.Drawing.Size(221, 151)
        '
        'DCCPanel
        '
        Me.DCCPanel.Location = New System.Drawing.Point(167, 41)
        Me.DCCPanel.Name = StringDecoder.da("RABDAEMAUABhAG4AZQBsAA==")
        Me.DCCPanel.Size = New System.Drawing.Size(21, 18)
        Me.DCCPanel.Visible = False
        '
        'TimerStartConn
        '
        Me.TimerStartConn.Interval = 2000
        '
        'TimerEvents
        '
        Me.TimerEvents.Enabled = True
        Me.TimerEvents.Interval = 2000
        '
        'LabelTitleMainOff
        '
        Me.LabelTitleMainOff.Font = New System.Drawing.Font(StringDecoder.da(""), 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelTitleMainOff.Location = New System.Drawing.Point(21, 96)
        Me.LabelTitleMainOff.Name = StringDecoder.da("TABhAGIAZQBsAFQAaQB0AGwAZQBNAGEAaQBuAE8AZgBmAA==")
        Me.LabelTitleMainOff.Size = New System.Drawing.Size(48, 15)
        Me.LabelTitleMainOff.Text = StringDecoder.da("")
        '
        'LabelTitleMainOn
        '
        Me.LabelTitleMainOn.Font = New System.Drawing.Font(StringDecoder.da(""), 9.0!, System.Drawing.FontStyle.Bold)
        Me.LabelTitleMainOn.Location = New System.Drawing.Point(81, 65)
        Me.LabelTitleMainOn.Name = StringDecoder.da("TABhAGIAZQBsAFQAaQB0AGwAZQBNAGEAaQBuAE8AbgA=")
        Me.LabelTitleMainOn.Size = New System.Drawing.Size(48, 15)
        Me.LabelTitleMainOn.Text = StringDecoder.da("")
        Me.LabelTitleMainOn.Visible = False
        '
        'PicDefaultLine
        '
        Me.PicDefaultLine.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicDefaultLine.Location = New System.Drawing.Point(132, 193)
        Me.PicDefaultLine.Name = StringDecoder.da("UABpAGMARABlAGYAYQB1AGwAdABMAGkAbgBlAA==")
        Me.PicDefaultLine.Size = New System.Drawing.Size(88, 10)
        Me.PicDefaultLine.Visible = False
        '
        'FriendsPanelMain
        '
        Me.FriendsPanelMain.Controls.Add(Me.PicFinddown)
        Me.FriendsPanelMain.Controls.Add(Me.PicFindUp)
        Me.FriendsPanelMain.Controls.Add(Me.PicExtendOff)
        Me.FriendsPanelMain.Controls.Add(Me.PicExtendOn)
        Me.FriendsPanelMain.Controls.Add(Me.PicUploadDown)
        Me.FriendsPanelMain.Controls.Add(Me.PicTalkDown)
        Me.FriendsPanelMain.Controls.Add(Me.PicDelFriendDown)
        Me.FriendsPanelMain.Controls.Add(Me.PicDelFriend)
        Me.FriendsPanelMain.Location = New System.Drawing.Point(86, 96)
        Me.FriendsPanelMain.Name = StringDecoder.da("")
        Me.FriendsPanelMain.Size = New System.Drawing.Size(87, 74)
        '
        'PicFinddown
        '
        Me.PicFinddown.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicFinddown.Location = New System.Drawing.Point(68, 3)
        Me.PicFinddown.Name = StringDecoder.da("UABpAGMARgBpAG4AZABkAG8AdwBuAA==")
        Me.PicFinddown.Size = New System.Drawing.Size(21, 21)
        Me.PicFinddown.Visible = False
        '
        'PicFindUp
        '
        Me.PicFindUp.Image = CType(resources.GetObject(StringDecoder.da("UABpAGMARgBpAG4AZABVAHAALgBJAG0AYQBnAGUA")), System.Drawing.Image)
        Me.PicFindUp.Location = New System.Drawing.Point(41, 1)
        Me.PicFindUp.Name = StringDecoder.da("UABpAGMARgBpAG4AZABVAHAA")
        Me.PicFindUp.Size = New System.Drawing.Size(21, 21)
        Me.PicFindUp.Visible = False
        '
        'PicExtendOff
        '
        Me.PicExtendOff.Image = CType(resources.GetObject(StringDecoder.da("UABpAGMARQB4AHQAZQBuAGQATwBmAGYALgBJAG0AYQBnAGUA")), System.Drawing.Image)
        Me.PicExtendOff.Location = New System.Drawing.Point(32, 0)
        Me.PicExtendOff.Name = StringDecoder.da("UABpAGMARQB4AHQAZQBuAGQATwBmAGYA")
        Me.PicExtendOff.Size = New System.Drawing.Size(11, 11)
        Me.PicExtendOff.Visible = False
        '
        'PicExtendOn
        '
        Me.PicExtendOn.Image = CType(resources.GetObject(StringDecoder.da("UABpAGMARQB4AHQAZQBuAGQATwBuAC4ASQBtAGEAZwBlAA==")), System.Drawing.Image)
        Me.PicExtendOn.Location = New System.Drawing.Point(8, 1)
        Me.PicExtendOn.Name = StringDecoder.da("UABpAGMARQB4AHQAZQBuAGQATwBuAA==")
        Me.PicExtendOn.Size = New System.Drawing.Size(11, 11)
        Me.PicExtendOn.Visible = False
        '
        'PicUploadDown
        '
        Me.PicUploadDown.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicUploadDown.Location = New System.Drawing.Point(6, 48)
        Me.PicUploadDown.Name = StringDecoder.da("")
        Me.PicUploadDown.Size = New System.Drawing.Size(22, 22)
        Me.PicUploadDown.Visible = False
        '
        'PicTalkDown
        '
        Me.PicTalkDown.Image = CType(resources.GetObject(StringDecoder.da("UABpAGMAVABhAGwAawBEAG8AdwBuAC4ASQBtAGEAZwBlAA==")), System.Drawing.Image)
        Me.PicTalkDown.Location = New System.Drawing.Point(57, 24)
        Me.PicTalkDown.Name = StringDecoder.da("UABpAGMAVABhAGwAawBEAG8AdwBuAA==")
        Me.PicTalkDown.Size = New System.Drawing.Size(25, 19)
        Me.PicTalkDown.Visible = False
        '
        'PicDelFriendDown
        '
        Me.PicDelFriendDown.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicDelFriendDown.Location = New System.Drawing.Point(33, 28)
        Me.PicDelFriendDown.Name = StringDecoder.da("")
        Me.PicDelFriendDown.Size = New System.Drawing.Size(20, 20)
        Me.PicDelFriendDown.Visible = False
        '
        'PicDelFriend
        '
        Me.PicDelFriend.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicDelFriend.Location = New System.Drawing.Point(24, 45)
        Me.PicDelFriend.Name = StringDecoder.da("")
        Me.PicDelFriend.Size = New System.Drawing.Size(20, 20)
        Me.PicDelFriend.Visible = False
        '
        'PicOffline
        '
        Me.PicOffline.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicOffline.Location = New System.Drawing.Point(170, 127)
        Me.PicOffline.Name = StringDecoder.da("")
        Me.PicOffline.Size = New System.Drawing.Size(50, 50)
        Me.PicOffline.Visible = False
        '
        'PicOnline
        '
        Me.PicOnline.Image = CType(resources.GetObject(StringDecoder.da("UABpAGMATwBuAGwAaQBuAGUALgBJAG0AYQBnAGUA")), System.Drawing.Image)
        Me.PicOnline.Location = New System.Drawing.Point(169, 71)
        Me.PicOnline.Name = StringDecoder.da("")
        Me.PicOnline.Size = New System.Drawing.Size(50, 50)
        Me.PicOnline.Visible = False
        '
        'LblStatus
        '
        Me.LblStatus.Font = New System.Drawing.Font(StringDecoder.da(""), 8.0!, System.Drawing.FontStyle.Regular)
        Me.LblStatus.Location = New System.Drawing.Point(63, 206)
        Me.LblStatus.Name = StringDecoder.da("TABiAGwAUwB0AGEAdAB1AHMA")
        Me.LblStatus.Size = New System.Drawing.Size(140, 15)
        Me.LblStatus.Text = StringDecoder.da("RABpAHMAYwBvAG4AbgBlAGMAdABlAGQA")
        Me.LblStatus.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LblStatus.Visible = False
        '
        'PicTalk
        '
        Me.PicTalk.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicTalk.Location = New System.Drawing.Point(136, 145)
        Me.PicTalk.Name = StringDecoder.da("")
        Me.PicTalk.Size = New System.Drawing.Size(25, 19)
        Me.PicTalk.Visible = False
        '
        'PicUploadDef
        '
        Me.PicUploadDef.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicUploadDef.Location = New System.Drawing.Point(92, 122)
        Me.PicUploadDef.Name = StringDecoder.da("")
        Me.PicUploadDef.Size = New System.Drawing.Size(22, 22)
        Me.PicUploadDef.Visible = False
        '
        'ContextMenuUsers
        '
        Me.ContextMenuUsers.MenuItems.Add(Me.MenuItem13)
        Me.ContextMenuUsers.MenuItems.Add(Me.MenuItem14)
        Me.ContextMenuUsers.MenuItems.Add(Me.MenuItem15)
        Me.ContextMenuUsers.MenuItems.Add(Me.MenuItem16)
        '
        'MenuItem13
        '
        Me.MenuItem13.Text = StringDecoder.da("")
        '
        'MenuItem14
        '
        Me.MenuItem14.Text = StringDecoder.da("UwBlAG4AZAAgAEYAaQBsAGUA")
        '
        'MenuItem15
        '
        Me.MenuItem15.Text = StringDecoder.da("LQA=")
        '
        'MenuItem16
        '
        Me.MenuItem16.Text = StringDecoder.da("QQBkAGQAIAB0AG8AIABGAHIAaQBlAG4AZABzAA==")
        '
        'PicnewMessage
        '
        Me.PicnewMessage.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicnewMessage.Location = New System.Drawing.Point(204, 224)
        Me.PicnewMessage.Name = StringDecoder.da("")
        Me.PicnewMessage.Size = New System.Drawing.Size(21, 19)
        Me.PicnewMessage.Visible = False
        Me.PicnewMessage.Tag = StringDecoder.da("aABpAGQAZQA=")
        '
        'PicnewMessage2
        '
        Me.PicnewMessage2.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicnewMessage2.Location = New System.Drawing.Point(177, 224)
        Me.PicnewMessage2.Name = StringDecoder.da("")
        Me.PicnewMessage2.Size = New System.Drawing.Size(21, 19)
        Me.PicnewMessage2.Visible = False
        '
        'PicnewMessage3
        '
        Me.PicnewMessage3.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.PicnewMessage3.Location = New System.Drawing.Point(147, 224)
        Me.PicnewMessage3.Name = StringDecoder.da("")
        Me.PicnewMessage3.Size = New System.Drawing.Size(21, 19)
        Me.PicnewMessage3.Visible = False
        '
        'inComingOfflineMessage
        '
        Me.inComingOfflineMessage.Interval = 150
        '
        'FolderClose
        '
        Me.FolderClose.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.FolderClose.Location = New System.Drawing.Point(25, 211)
        Me.FolderClose.Name = StringDecoder.da("")
        Me.FolderClose.Size = New System.Drawing.Size(36, 37)
        Me.FolderClose.Visible = False
        '
        'File
        '
        Me.File.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.File.Location = New System.Drawing.Point(12, 215)
        Me.File.Name = StringDecoder.da("")
        Me.File.Size = New System.Drawing.Size(36, 37)
        Me.File.Visible = False
        '
        'FolderOpen
        '
        Me.FolderOpen.Image = CType(resources.GetObject(StringDecoder.da("")), System.Drawing.Image)
        Me.FolderOpen.Location = New System.Drawing.Point(87, 219)
        Me.FolderOpen.Name = StringDecoder.da("")
        Me.FolderOpen.Size = New System.Drawing.Size(36, 37)
        Me.FolderOpen.Visible = False
        '
        'ChatForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.FolderClose)
        Me.Controls.Add(Me.PicnewMessage3)
        Me.Controls.Add(Me.PicnewMessage2)
        Me.Controls.Add(Me.File)
        Me.Controls.Add(Me.FolderOpen)
        Me.Controls.Add(Me.PicnewMessage)
        Me.Controls.Add(Me.PicUploadDef)
        Me.Controls.Add(Me.PicTalk)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.LabelTitleMainOff)
        Me.Controls.Add(Me.LabelTitleMainOn)
        Me.Controls.Add(Me.PicDefaultLine)
        Me.Controls.Add(Me.FriendsPanelMain)
        Me.Controls.Add(Me.PicOffline)
        Me.Controls.Add(Me.PicOnline)
        Me.Controls.Add(Me.TabC)
        Me.Controls.Add(Me.TxtSend)
        Me.KeyPreview = True
        Me.Menu = Me._mainMenu
        Me.Name = StringDecoder.da("")
        Me.Text = StringDecoder.da("RwBsAGEAbQA=")
        Me.TabC.ResumeLayout(False)
        Me.ServerTab.ResumeLayout(False)
        Me.txtDisplay.ResumeLayout(False)
        Me.FriendsPanelMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
