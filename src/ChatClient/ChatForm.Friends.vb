
Namespace ChatClient
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Template pictures: each new friend's delete, talk and upload icons copy their Image from
    ''' these.
    ''' </summary>
    Public WithEvents PicDelFriend As System.Windows.Forms.PictureBox
    Public WithEvents PicTalk As System.Windows.Forms.PictureBox
    Public WithEvents PicUploadDef As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' PicExtendOn marks a collapsed friend and PicExtendOff an expanded one; ToggleEntriesByName
    ''' swaps between them.
    ''' </summary>
    Public WithEvents PicExtendOn As System.Windows.Forms.PictureBox
    Public WithEvents PicExtendOff As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Image template for each friend's find icon.
    ''' </summary>
    Public WithEvents PicFindUp As System.Windows.Forms.PictureBox

    ''Característica para DCC Send File,
#Region "UIm - funciones avanzadas con archivo"

    'Método para Agregar la barra de progreso para documentos dcc enviados.
    Public Sub AddMessageEntry(ByVal as_value As String, ByVal as_friend As String)

        ' alto1 is the top of the new entry: txtDisplay.Top + 15 for the first one, or just below
        ' the last control once the panel exists. The page search starts at 1, so the first tab
        ' never holds the panel.
        Dim areaView As Integer = 0 : Dim ends As Boolean = False
        Dim alto1 As Integer = txtDisplay.Top + 15 : Dim idxcon As Integer = 1

        For a As Integer = idxcon To TabC.TabPages.Count - 1
            If TabC.TabPages(a).Contains(DCCPanelSend) Then ends = True : areaView = a : Exit For
        Next

        ' When no page holds DCCPanelSend yet, a page is added, selected and given the panel,
        ' sized and placed like txtDisplay.
        If ends = False Then

            Dim pagina2 As New TabPage

            TabC.TabPages.Add(pagina2)
            TabC.TabPages(TabC.TabPages.Count - 1).Show()
            TabC.SelectedIndex = TabC.TabPages.Count - 1

            pagina2.Name = ""  'ID para DCC SEnd barras de progreso
            pagina2.Text = ""

            pagina2.Controls.Add(DCCPanelSend)
            DCCPanelSend.AutoScroll = True

            DCCPanelSend.Width = txtDisplay.Width
            DCCPanelSend.Height = txtDisplay.Height
            DCCPanelSend.Left = txtDisplay.Left
            DCCPanelSend.Top = txtDisplay.Top

            DCCPanelSend.Visible = True

        Else

            ' The last control in the panel is the newest entry, so the new one goes 1 pixel under
            ' it.
            alto1 = DCCPanelSend.Controls(DCCPanelSend.Controls.Count - 1).Top + DCCPanelSend.Controls(DCCPanelSend.Controls.Count - 1).Height + 1
        End If

        ' Each transfer has one index. The panel, bar and both labels live in arrays grown to the
        ' same bound, so _currentIndex addresses all four.
        _currentIndex = _currentIndex + 1

        ReDim Preserve _entryPanels(_currentIndex)
        _entryPanels(_currentIndex) = New Panel
        _entryPanels(_currentIndex).Name = v.StringDecoder.da("RABDAEMAUABhAG4AZQBsAFAAcgBvAGcAcgBlAHMAcwBTAGUAbgBkAA==") & _currentIndex.ToString
        ' Entry panels are appended to DCCPanelSend in order, which the last-control lookup above
        ' relies on.
        DCCPanelSend.Controls.Add(_entryPanels(_currentIndex))
        _entryPanels(_currentIndex).Visible = True
        ' Example with txtDisplay 420 wide: the entry panel is 400 by 50, and the bar is 380 wide
        ' from left 8, under a 20-pixel label row.
        _entryPanels(_currentIndex).Width = txtDisplay.Width - 20
        _entryPanels(_currentIndex).Height = 50
        _entryPanels(_currentIndex).Left = 0

        _entryPanels(_currentIndex).Top = alto1

        'Asignando las barras de estado  - Agregado la barra de estado 1
        ReDim Preserve _entryProgressBars(_currentIndex)
        _entryProgressBars(_currentIndex) = New ProgressBar
        _entryPanels(_currentIndex).Controls.Add(_entryProgressBars(_currentIndex))
        _entryProgressBars(_currentIndex).Width = _entryPanels(_currentIndex).Width - 20
        _entryProgressBars(_currentIndex).Height = 15
        _entryProgressBars(_currentIndex).Left = 8

        _entryProgressBars(_currentIndex).Top = 20
        _entryProgressBars(_currentIndex).Name = v.StringDecoder.da("RABDAEMAUAByAG8AZwByAGUAcwBzAEIAYQByAFMAZQBuAGQA") & _currentIndex.ToString
        _entryProgressBars(_currentIndex).Visible = True
        _entryProgressBars(_currentIndex).Minimum = 0
        ' The bar runs from 0 to 100 and starts empty.
        _entryProgressBars(_currentIndex).Maximum = 100
        _entryProgressBars(_currentIndex).Value = 0
        _entryProgressBars(_currentIndex).BringToFront()

        'Creando el Label de Datos
        ReDim Preserve _entryTitleLabels(_currentIndex)
        _entryTitleLabels(_currentIndex) = New Label
        _entryPanels(_currentIndex).Controls.Add(_entryTitleLabels(_currentIndex))
        ' The title label is half the panel less 40, right-aligned to the bar. With a 400-wide
        ' panel it is 160 wide at left 227 (380 + 8 - 161), ending at 387 beside the bar's end at
        ' 388. The division yields a Double that is rounded to Integer on assignment.
        _entryTitleLabels(_currentIndex).Width = _entryPanels(_currentIndex).Width / 2 - 40
        _entryTitleLabels(_currentIndex).Height = 20
        _entryTitleLabels(_currentIndex).Left = _entryProgressBars(_currentIndex).Width + _entryProgressBars(_currentIndex).Left - (_entryTitleLabels(_currentIndex).Width + 1)
        _entryTitleLabels(_currentIndex).Top = 0
        _entryTitleLabels(_currentIndex).Name = v.StringDecoder.da("RABDAEMAUAByAG8AZwByAGUAcwBzAEIAYQByAFMAZQBuAGQA") & _currentIndex.ToString
        _entryTitleLabels(_currentIndex).Text = v.StringDecoder.da("MAAlAA==")
        _entryTitleLabels(_currentIndex).Visible = True
        _entryTitleLabels(_currentIndex).BringToFront()
        _entryTitleLabels(_currentIndex).TextAlign = ContentAlignment.TopRight

        Dim pname As String
        ' The entry text is the friend, a joining literal and the value. Anything over 20
        ' characters keeps its first 19 plus a closing literal.
        pname = as_friend & v.StringDecoder.da("IAB0AG8AIAA=") & as_value
        If pname.Length > 20 Then : pname = pname.Substring(0, 19) & v.StringDecoder.da("LgAuAA==") : End If

        ReDim Preserve _entryTextLabels(_currentIndex)
        _entryTextLabels(_currentIndex) = New Label
        _entryPanels(_currentIndex).Controls.Add(_entryTextLabels(_currentIndex))
        ' The text label fills the row from left 10. In the example it is 400 - 161 = 239 wide and
        ' reaches 249, so it overlaps the title label, which starts at 227.
        _entryTextLabels(_currentIndex).Width = _entryPanels(_currentIndex).Width - (_entryTitleLabels(_currentIndex).Width + 1)
        _entryTextLabels(_currentIndex).Height = 20
        _entryTextLabels(_currentIndex).Left = 10
        _entryTextLabels(_currentIndex).Top = 0
        _entryTextLabels(_currentIndex).Name = v.StringDecoder.da("RABDAEMAUAByAG8AZwByAGUAcwBzAEIAYQByAFMAZQBuAGQA") & _currentIndex.ToString
        _entryTextLabels(_currentIndex).Text = pname
        _entryTextLabels(_currentIndex).TextAlign = ContentAlignment.TopLeft
        _entryTextLabels(_currentIndex).Visible = True
        _entryTextLabels(_currentIndex).BringToFront()

        ' The title is brought forward again after the text label was added, so the overlap shows
        ' the title on top.
        _entryTitleLabels(_currentIndex).BringToFront()

        Dim pY As Point

        Try
            ' Scrolls to the newest entry. WinForms clamps a set AutoScrollPosition to the largest
            ' valid offset. Math.Abs turns the negative X the getter returns into the positive
            ' value the setter expects, so the horizontal position is kept. Errors are ignored.
            pY = New Point(0, 100000000)
            DCCPanelSend.ResumeLayout()

            DCCPanelSend.AutoScrollPosition = New Point(Math.Abs(DCCPanelSend.AutoScrollPosition.X), Math.Abs(pY.Y))
        Catch ex As Exception

        End Try

    End Sub

#End Region

    'Métodos para agregar amigos online y offline
    Public Sub AddFriendEntry(ByVal as_value As String, ByVal as_Isoffline As Boolean, ByVal as_addFiletitle As Boolean, Optional ByVal pcontador As Integer = 0, Optional ByVal as_online As Boolean = False, Optional ByVal as_skype As Boolean = False)

        Dim a As Integer = 0 : Dim picdf1 As PictureBox
        Dim areaView As Integer = 0 : Dim ends As Boolean = False : Dim alto1 As Integer = txtDisplay.Top

        ' A blank name adds nothing.
        If as_value.Trim.Length < 1 Then Exit Sub

        ' The friends page is found by the same Name given to the page created below, searching
        ' from page 1. When it is missing, a page is added, selected and given FriendsPanelMain,
        ' sized like txtDisplay.
        For a = 1 To TabC.TabPages.Count - 1
            If TabC.TabPages(a).Name = "" Then ends = True : Exit For
        Next

        If ends = False Then

            Dim pagina2 As New TabPage

            TabC.TabPages.Add(pagina2)
            TabC.TabPages(TabC.TabPages.Count - 1).Show()
            TabC.SelectedIndex = TabC.TabPages.Count - 1

            pagina2.Name = ""
            pagina2.Text = ""

            pagina2.Controls.Add(FriendsPanelMain)
            FriendsPanelMain.AutoScroll = True

            FriendsPanelMain.Width = txtDisplay.Width
            FriendsPanelMain.Height = txtDisplay.Height
            FriendsPanelMain.Left = txtDisplay.Left
            FriendsPanelMain.Top = txtDisplay.Top

            FriendsPanelMain.Visible = True

        Else

            ' On an existing page the entry goes 1 pixel below the panel's last control. If that
            ' lookup fails, alto1 stays at txtDisplay.Top.
            Try : alto1 = FriendsPanelMain.Controls(FriendsPanelMain.Controls.Count - 1).Top + FriendsPanelMain.Controls(FriendsPanelMain.Controls.Count - 1).Height + 1
            Catch ex As Exception : End Try

        End If

        ' A control has one parent, so adding LblStatus here moves it into the friends panel on
        ' every call.
        FriendsPanelMain.Controls.Add(LblStatus)
        ' The online header sits 10 below alto1, with LblStatus at its right: at txtDisplay width
        ' 420 that is left 255 (420 - 165). The offline header sits pcontador * 2 below, with
        ' LblStatus beside it only while no friend is online. A separator line follows 21 below
        ' either header.
        If as_addFiletitle = True Then

            Dim pitemAB As Label 'Control para mostrar los Titulos "Offline, Online"

            If as_online = True Then
                pitemAB = LabelTitleMainOn : LblStatus.Visible = True
            Else

                If AppState.CountOnlineFriends < 1 Then : FriendsPanelMain.Controls.Add(LblStatus) : LblStatus.Visible = True : End If
                pitemAB = LabelTitleMainOff
            End If

            LblStatus.Width = 140 : FriendsPanelMain.Controls.Add(pitemAB)
            pitemAB.Width = txtDisplay.Width / 2
            pitemAB.Height = 15 : pitemAB.Left = 10

            If as_online = True Then
                pitemAB.Top = alto1 + 10 : LblStatus.Top = pitemAB.Top
                LblStatus.Left = txtDisplay.Width - (LblStatus.Width + 25)
            Else : pitemAB.Top = alto1 + pcontador * 2

                If AppState.CountOnlineFriends < 1 Then
                    LblStatus.Top = pitemAB.Top : LblStatus.Visible = True
                End If
            End If

            ' Header and line names use FriendCount before it is raised below, so they carry the
            ' number of entries already listed.
            pitemAB.Name = v.StringDecoder.da("TABhAGIAZQBsAFQAaQB0AGwAZQA=") & AppState.FriendCount.ToString
            pitemAB.Visible = True : pitemAB.BringToFront()

            Dim picdLine1 As New PictureBox  'LINEA DE SEPARACION DE CATEGORIAS

            FriendsPanelMain.Controls.Add(picdLine1) : picdLine1.SizeMode = PictureBoxSizeMode.StretchImage
            picdLine1.Width = txtDisplay.Width - 25 : picdLine1.Height = 5

            picdLine1.Left = 8 : picdLine1.Top = pitemAB.Top + 21
            picdLine1.Name = v.StringDecoder.da("UABpAGMAbABpAG4AZQA=") & AppState.FriendCount.ToString
            picdLine1.Image = PicDefaultLine.Image : picdLine1.Visible = True

            ' After a header, pcontador is multiplied by 7 and becomes the entry's Y offset;
            ' without a header it is used as given. With pcontador 5 and an offline header, the
            ' header is at alto1 + 10, the line at alto1 + 31 and the entry at alto1 + 35.
            pcontador = pcontador * 7  'Desplazamiento en Y para con cada item

            picdLine1.BringToFront()

        End If

        ' FriendCount is raised first, and every per-friend array in AppState is grown to it. One
        ' index therefore joins a friend's panel, avatar, expand icon, link, action panel and four
        ' icons. ToggleEntriesByName depends on FriendPanels(i) and ExpandIcons(i) matching.
        AppState.FriendCount = AppState.FriendCount + 1

        ReDim Preserve AppState.FriendPanels(AppState.FriendCount) : AppState.FriendPanels(AppState.FriendCount) = New Panel

        AppState.FriendPanels(AppState.FriendCount).Name = "" & AppState.FriendCount.ToString

        FriendsPanelMain.Controls.Add(AppState.FriendPanels(AppState.FriendCount)) : AppState.FriendPanels(AppState.FriendCount).Visible = True

        ' Each entry panel is 50 high and 20 narrower than txtDisplay, at left 0.
        AppState.FriendPanels(AppState.FriendCount).Width = txtDisplay.Width - 20 : AppState.FriendPanels(AppState.FriendCount).Height = 50

        AppState.FriendPanels(AppState.FriendCount).Left = 0 : AppState.FriendPanels(AppState.FriendCount).Top = alto1 + pcontador

        'Añadiendo la foto del amigo

        ReDim Preserve AppState.FriendAvatars(AppState.FriendCount) : AppState.FriendAvatars(AppState.FriendCount) = New PictureBox

        AppState.FriendPanels(AppState.FriendCount).Controls.Add(AppState.FriendAvatars(AppState.FriendCount))
        ' The avatar is 50 by 50 at left 8 and top 0. The other controls' positions are measured
        ' from it.
        AppState.FriendAvatars(AppState.FriendCount).Width = 50 : AppState.FriendAvatars(AppState.FriendCount).Height = 50
        AppState.FriendAvatars(AppState.FriendCount).Left = 8 : AppState.FriendAvatars(AppState.FriendCount).Top = 0

        AppState.FriendAvatars(AppState.FriendCount).Name = v.StringDecoder.da("RgByAGkAZQBuAGQAcwBQAHIAbwBnAHIAZQBzAHMAQgBhAHIA") & AppState.FriendCount.ToString
        ' The avatar copies the offline or online template picture, chosen by as_Isoffline.
        If as_Isoffline = True Then : picdf1 = PicOffline : Else : picdf1 = PicOnline : End If
        AppState.FriendAvatars(AppState.FriendCount).Image = picdf1.Image
        AppState.FriendAvatars(AppState.FriendCount).Visible = True : AppState.FriendAvatars(AppState.FriendCount).BringToFront()

        ReDim Preserve AppState.ExpandIcons(AppState.FriendCount) : AppState.ExpandIcons(AppState.FriendCount) = New PictureBox

        AppState.FriendPanels(AppState.FriendCount).Controls.Add(AppState.ExpandIcons(AppState.FriendCount))
        AppState.ExpandIcons(AppState.FriendCount).Width = 11 : AppState.ExpandIcons(AppState.FriendCount).Height = 11
        AppState.ExpandIcons(AppState.FriendCount).Left = AppState.FriendAvatars(AppState.FriendCount).Width + 10

        ' The expand icon's Tag holds the friend name that OnExpandClicked passes to
        ' ToggleEntriesByName. It starts with PicExtendOn, matching the hidden action panel.
        AppState.ExpandIcons(AppState.FriendCount).Name = v.StringDecoder.da("UABpAGMARQB4AHQAZQBuAGQA") & as_value
        AppState.ExpandIcons(AppState.FriendCount).Image = PicExtendOn.Image : AppState.ExpandIcons(AppState.FriendCount).Tag = as_value
        AppState.ExpandIcons(AppState.FriendCount).Visible = True : AppState.ExpandIcons(AppState.FriendCount).BringToFront()
        AddHandler AppState.ExpandIcons(AppState.FriendCount).Click, AddressOf OnExpandClicked

        'Añadiendo el Label con el Nombre del amigo
        ReDim Preserve AppState.FriendLinks(AppState.FriendCount) : AppState.FriendLinks(AppState.FriendCount) = New LinkLabel

        AppState.FriendPanels(AppState.FriendCount).Controls.Add(AppState.FriendLinks(AppState.FriendCount))
        AppState.FriendLinks(AppState.FriendCount).Width = AppState.FriendPanels(AppState.FriendCount).Width - 20
        AppState.FriendLinks(AppState.FriendCount).Height = 20
        ' The link starts after the avatar, a 10 gap, the 11-wide icon and another 10, at left 81,
        ' and sits 5 down. The icon's top is 5 + 11 / 4 = 7.75, rounded to 8 on assignment, which
        ' puts it level with the text.
        AppState.FriendLinks(AppState.FriendCount).Left = AppState.FriendAvatars(AppState.FriendCount).Width + 10 + AppState.ExpandIcons(AppState.FriendCount).Width + 10
        AppState.FriendLinks(AppState.FriendCount).Top = AppState.FriendAvatars(AppState.FriendCount).Top + 5
        AppState.ExpandIcons(AppState.FriendCount).Top = AppState.FriendLinks(AppState.FriendCount).Top + AppState.ExpandIcons(AppState.FriendCount).Height / 4

        AppState.FriendLinks(AppState.FriendCount).Name = v.StringDecoder.da("RgByAGkAZQBuAGQAcwBQAHIAbwBnAHIAZQBzAHMAQgBhAHIA") & AppState.FriendCount.ToString
        AppState.FriendLinks(AppState.FriendCount).ForeColor = Color.DarkBlue : AppState.FriendLinks(AppState.FriendCount).Text = as_value
        AppState.FriendLinks(AppState.FriendCount).TextAlign = ContentAlignment.TopLeft : AppState.FriendLinks(AppState.FriendCount).Visible = True : AppState.FriendLinks(AppState.FriendCount).BringToFront()
        ' Clicking the name toggles the same entry as the expand icon, since the link's Text is
        ' also the friend name.
        AddHandler AppState.FriendLinks(AppState.FriendCount).Click, AddressOf OnLinkClicked

        ReDim Preserve AppState.ActionPanels(AppState.FriendCount) : AppState.ActionPanels(AppState.FriendCount) = New Panel
        AppState.ActionPanels(AppState.FriendCount).Name = "" & AppState.FriendCount.ToString
        AppState.FriendPanels(AppState.FriendCount).Controls.Add(AppState.ActionPanels(AppState.FriendCount))
        ' The action panel stays hidden until toggled.
        AppState.ActionPanels(AppState.FriendCount).Visible = False

        AppState.ActionPanels(AppState.FriendCount).Width = txtDisplay.Width - 20 : AppState.ActionPanels(AppState.FriendCount).Height = 60
        ' Left is 8 + 50 + 20 = 78, and top is half the 50-pixel avatar, 25.
        AppState.ActionPanels(AppState.FriendCount).Left = AppState.FriendAvatars(AppState.FriendCount).Left + AppState.FriendAvatars(AppState.FriendCount).Width + 20
        AppState.ActionPanels(AppState.FriendCount).Top = AppState.FriendAvatars(AppState.FriendCount).Top + AppState.FriendAvatars(AppState.FriendCount).Height / 2
        AppState.ActionPanels(AppState.FriendCount).Tag = "" & as_value

        ' This replaces the Name set above. The friend name is what ToggleEntriesByName matches
        ' among the friend panel's children.
        AppState.ActionPanels(AppState.FriendCount).Name = "" & as_value

        AppState.ActionPanels(AppState.FriendCount).BringToFront()

        ReDim Preserve AppState.TalkIcons(AppState.FriendCount)
        AppState.TalkIcons(AppState.FriendCount) = New PictureBox

        AppState.ActionPanels(AppState.FriendCount).Controls.Add(AppState.TalkIcons(AppState.FriendCount))

        AppState.TalkIcons(AppState.FriendCount).Width = 25 : AppState.TalkIcons(AppState.FriendCount).Height = 20
        AppState.TalkIcons(AppState.FriendCount).Left = 0
        AppState.TalkIcons(AppState.FriendCount).Top = 0
        ' The talk icon sits at left 0 of the action panel, and its click opens the chat. The
        ' mouse handlers swap its pressed and normal images. The upload, find and delete icons
        ' follow at 35, 60 and 89.
        AppState.TalkIcons(AppState.FriendCount).Name = v.StringDecoder.da("UABpAGMAVABhAGwAawBPAG4AbABpAG4AZQA=") & as_value
        AppState.TalkIcons(AppState.FriendCount).Image = PicTalk.Image : AppState.TalkIcons(AppState.FriendCount).Tag = v.StringDecoder.da("MQA=")
        AppState.TalkIcons(AppState.FriendCount).Visible = True : AppState.TalkIcons(AppState.FriendCount).BringToFront()
        AddHandler AppState.TalkIcons(AppState.FriendCount).Click, AddressOf OpenChat_Click
        AddHandler AppState.TalkIcons(AppState.FriendCount).MouseDown, AddressOf ShowTalkDownImage
        AddHandler AppState.TalkIcons(AppState.FriendCount).MouseUp, AddressOf ShowTalkImage

        ReDim Preserve AppState.FindIcons(AppState.FriendCount) : AppState.FindIcons(AppState.FriendCount) = New PictureBox
        AppState.ActionPanels(AppState.FriendCount).Controls.Add(AppState.FindIcons(AppState.FriendCount))

        AppState.FindIcons(AppState.FriendCount).Width = 22 : AppState.FindIcons(AppState.FriendCount).Height = 22
        AppState.FindIcons(AppState.FriendCount).Left = 60 : AppState.FindIcons(AppState.FriendCount).Top = -2
        ' The find, delete and upload icons carry the friend name in Name and Tag for their click
        ' handlers. As children of the action panel they lie outside ToggleEntriesByName's search,
        ' which looks only at the friend panel's direct children.
        AppState.FindIcons(AppState.FriendCount).Name = "" & as_value
        AppState.FindIcons(AppState.FriendCount).Image = PicFindUp.Image : AppState.FindIcons(AppState.FriendCount).Tag = as_value
        AppState.FindIcons(AppState.FriendCount).Visible = True : AppState.FindIcons(AppState.FriendCount).BringToFront()

        ' Find runs Whois_Click, with the same pressed and normal image swap.
        AddHandler AppState.FindIcons(AppState.FriendCount).Click, AddressOf Whois_Click
        AddHandler AppState.FindIcons(AppState.FriendCount).MouseDown, AddressOf ShowFindDownImage
        AddHandler AppState.FindIcons(AppState.FriendCount).MouseUp, AddressOf ShowFindUpImage

        ReDim Preserve AppState.DeleteIcons(AppState.FriendCount) : AppState.DeleteIcons(AppState.FriendCount) = New PictureBox
        AppState.ActionPanels(AppState.FriendCount).Controls.Add(AppState.DeleteIcons(AppState.FriendCount))

        AppState.DeleteIcons(AppState.FriendCount).Width = 20 : AppState.DeleteIcons(AppState.FriendCount).Height = 20
        AppState.DeleteIcons(AppState.FriendCount).Left = 89 : AppState.DeleteIcons(AppState.FriendCount).Top = -1
        AppState.DeleteIcons(AppState.FriendCount).Name = "" & as_value
        AppState.DeleteIcons(AppState.FriendCount).Image = PicDelFriend.Image : AppState.DeleteIcons(AppState.FriendCount).Tag = as_value
        AppState.DeleteIcons(AppState.FriendCount).Visible = True : AppState.DeleteIcons(AppState.FriendCount).BringToFront()
        ' Delete runs RemoveFriend_Click.
        AddHandler AppState.DeleteIcons(AppState.FriendCount).Click, AddressOf RemoveFriend_Click

        AddHandler AppState.DeleteIcons(AppState.FriendCount).MouseDown, AddressOf ShowDelFriendDownImage
        AddHandler AppState.DeleteIcons(AppState.FriendCount).MouseUp, AddressOf ShowDelFriendImage

        ReDim Preserve AppState.UploadIcons(AppState.FriendCount) : AppState.UploadIcons(AppState.FriendCount) = New PictureBox
        AppState.ActionPanels(AppState.FriendCount).Controls.Add(AppState.UploadIcons(AppState.FriendCount))

        AppState.UploadIcons(AppState.FriendCount).Width = 20 : AppState.UploadIcons(AppState.FriendCount).Height = 20
        AppState.UploadIcons(AppState.FriendCount).Left = 35 : AppState.UploadIcons(AppState.FriendCount).Top = 0
        AppState.UploadIcons(AppState.FriendCount).Name = "" & as_value
        AppState.UploadIcons(AppState.FriendCount).Image = PicUploadDef.Image : AppState.UploadIcons(AppState.FriendCount).Tag = as_value
        AppState.UploadIcons(AppState.FriendCount).Visible = True : AppState.UploadIcons(AppState.FriendCount).BringToFront()
        ' Upload runs SendFile_Click.
        AddHandler AppState.UploadIcons(AppState.FriendCount).Click, AddressOf SendFile_Click
        AddHandler AppState.UploadIcons(AppState.FriendCount).MouseDown, AddressOf ShowUploadDownImage
        AddHandler AppState.UploadIcons(AppState.FriendCount).MouseUp, AddressOf ShowUploadImage

        ' LblStatus is brought forward last, so the entry just added does not cover it.
        LblStatus.BringToFront()

    End Sub

    ''' <summary>
    ''' Works like the title part of AddFriendEntry, but adds no friend entry and does not raise
    ''' FriendCount. It always uses the offline header and places it 10 below txtDisplay.Top rather
    ''' than below existing controls, then adds a centred category label 20 below the line.
    ''' </summary>
    Public Sub AddFriendGroupHeader(ByVal as_value As String, ByVal as_Isoffline As Boolean, ByVal as_addFiletitle As Boolean, Optional ByVal pcontador As Integer = 0, Optional ByVal as_online As Boolean = False, Optional ByVal as_skype As Boolean = False)

        Dim a As Integer = 0
        Dim areaView As Integer = 0 : Dim ends As Boolean = False : Dim alto1 As Integer = txtDisplay.Top

        For a = 1 To TabC.TabPages.Count - 1
            If TabC.TabPages(a).Name = "" Then ends = True : Exit For
        Next

        If ends = False Then

            Dim pagina2 As New TabPage

            TabC.TabPages.Add(pagina2)
            TabC.TabPages(TabC.TabPages.Count - 1).Show()
            TabC.SelectedIndex = TabC.TabPages.Count - 1

            pagina2.Name = ""
            pagina2.Text = ""

            pagina2.Controls.Add(FriendsPanelMain)
            FriendsPanelMain.AutoScroll = True

            FriendsPanelMain.Width = txtDisplay.Width
            FriendsPanelMain.Height = txtDisplay.Height
            FriendsPanelMain.Left = txtDisplay.Left
            FriendsPanelMain.Top = txtDisplay.Top

            FriendsPanelMain.Visible = True

        End If

        If as_addFiletitle = True Then

            Dim pitemAB As Label : Dim pitemA As Label  'Control para mostrar los Titulos "Offline, Online"

            pitemAB = LabelTitleMainOff
            ' LblStatus is moved into the panel and shown level with the header at the right edge.
            FriendsPanelMain.Controls.Add(LblStatus) : LblStatus.Visible = True
            FriendsPanelMain.Controls.Add(pitemAB)
            pitemAB.Width = txtDisplay.Width / 2
            pitemAB.Height = 15 : pitemAB.Left = 10

            pitemAB.Top = alto1 + 10 : LblStatus.Top = pitemAB.Top
            LblStatus.Width = 140 : LblStatus.Left = txtDisplay.Width - (LblStatus.Width + 25)

            pitemAB.Name = v.StringDecoder.da("TABhAGIAZQBsAFQAaQB0AGwAZQA=") & AppState.FriendCount.ToString
            pitemAB.Visible = True : pitemAB.BringToFront()

            Dim picdLine1 As New PictureBox  'LINEA DE SEPARACION DE CATEGORIAS

            FriendsPanelMain.Controls.Add(picdLine1)
            picdLine1.SizeMode = PictureBoxSizeMode.StretchImage
            picdLine1.Width = txtDisplay.Width - 25
            picdLine1.Height = 5

            picdLine1.Left = 8 : picdLine1.Top = pitemAB.Top + 21
            picdLine1.Name = v.StringDecoder.da("UABpAGMAbABpAG4AZQA=") & AppState.FriendCount.ToString
            picdLine1.Image = PicDefaultLine.Image : picdLine1.Visible = True

            pcontador = pcontador * 7  'Desplazamiento en Y para con cada item
            picdLine1.BringToFront()

            pitemA = New Label  'Nombre de la categoria de amigos
            FriendsPanelMain.Controls.Add(pitemA)
            pitemA.Width = txtDisplay.Width - 40
            ' The label is centred: with txtDisplay 420 wide it is 380 wide at left 210 - 190 =
            ' 20.
            pitemA.Height = 15 : pitemA.Left = (txtDisplay.Width / 2) - (pitemA.Width / 2)
            pitemA.Top = picdLine1.Top + 20
            pitemA.Name = ""
            pitemA.Text = ""
            pitemA.TextAlign = ContentAlignment.TopCenter
            pitemA.Visible = True : pitemA.BringToFront()

            LblStatus.BringToFront()

        End If

    End Sub

    ''' <summary>
    ''' Passes the link's Tag string to Process.Start, so the shell opens it with its associated
    ''' handler.
    ''' </summary>
    Private Sub OpenLink(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As String
        Dim link As LinkLabel = CType(sender, LinkLabel)
        target = CStr(link.Tag)
        Process.Start(target, "")
    End Sub

    ''' <summary>
    ''' The link text, which is the friend name, is the key to toggle.
    ''' </summary>
    Private Sub OnLinkClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim link As LinkLabel = CType(sender, LinkLabel)
        ToggleEntriesByName(link.Text)
    End Sub

    ''' <summary>
    ''' Shows or hides every child named entryName inside the friend panels and swaps the matching
    ''' expand icon. Every friend with that name is toggled. The loop runs over FriendsPanelMain's
    ''' control count, not FriendPanels' length. An index past the array's end, or a slot holding
    ''' Nothing, throws and is swallowed by the outer Try.
    ''' </summary>
    Private Sub ToggleEntriesByName(ByVal entryName As String)
        Dim i As Integer = 0
        Dim j As Integer

        For i = 0 To FriendsPanelMain.Controls.Count - 1
            j = 0
            Try
                For j = 0 To AppState.FriendPanels(i).Controls.Count - 1
                    Try
                        If AppState.FriendPanels(i).Controls(j).Name.ToString = "" & entryName Then
                            ' Hiding shows PicExtendOn and showing shows PicExtendOff, so the icon
                            ' follows the panel's state.
                            If AppState.FriendPanels(i).Controls(j).Visible Then
                                AppState.FriendPanels(i).Controls(j).Visible = False
                                AppState.ExpandIcons(i).Image = PicExtendOn.Image
                            Else
                                AppState.FriendPanels(i).Controls(j).Visible = True
                                AppState.ExpandIcons(i).Image = PicExtendOff.Image
                            End If
                        End If
                    Catch innerEx As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' The icon's Tag is the friend name set in AddFriendEntry.
    ''' </summary>
    Private Sub OnExpandClicked(ByVal sender As Object, ByVal e As EventArgs)
        Dim pic As PictureBox = CType(sender, PictureBox)
        ToggleEntriesByName(CStr(pic.Tag))
    End Sub

    Private Sub OnPictureMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim pic As PictureBox = CType(sender, PictureBox)
    End Sub

    Private Sub OnPictureMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim pic As PictureBox = CType(sender, PictureBox)
    End Sub

End Class
End Namespace
