Namespace ChatClient
Partial Public Class ChatForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


#Region "Send Message"

    ''' <summary>
    ''' When MenuItem2's caption equals the first v.StringDecoder.da string, the handler shows the
    ''' first tab, reloads settings, prompts for a nickname and enables TimerStartConn, in that
    ''' order. Any other caption sends a line and disconnects.
    ''' </summary>
    Private Sub OnConnectClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        If MenuItem2.Text = v.StringDecoder.da("") Then
            TabC.SelectedIndex = 0
            AppState.AppState.LoadSettings()
            PromptNickname()
            TimerStartConn.Enabled = True

        Else
            ' DisplayServerLine passes prefix and message to SendLine, so this line reaches the
            ' server before Disconnect runs.
            DisplayServerLine(v.StringDecoder.da("UQBVAEkAVAA="), "", "")
            Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' Sending stops early for empty text, for an unregistered copy (which shows the registration
    ''' form) and for a form that is not ready. It then routes the text by the selected tab's name:
    ''' the server tab, a channel, an offline friend, or anyone else as a private message.
    ''' </summary>
    Private Sub OnSendClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim target As String = ""
        If TxtSend.Text.Trim.Length < 1 Then Exit Sub
        If AppState.AppState.IsConfigured = False Then
            Dim registration As New RegistrationApp.RegistrationForm
            registration.ShowDialog()
            Exit Sub
        End If
        If Me.IsReady = False Then Exit Sub

        Dim tabName As String = TabC.TabPages(TabC.SelectedIndex).Name

        ' Tabs whose names match these v.StringDecoder.da strings take no input.
        If tabName = v.StringDecoder.da("") Then Exit Sub
        If tabName = v.StringDecoder.da("RABvAHcAbgBFAEUAQQAxADMANgA2ADcAOAA4ADEAMQA=") Then Exit Sub
        If tabName = v.StringDecoder.da("") Then Exit Sub

        target = TabC.TabPages(TabC.SelectedIndex).Name


        ' On the server tab the raw text is sent as typed and echoed into the main display.
        If target = v.StringDecoder.da("UwBlAHIAdgBFAEUAQQAxADMANgA2ADcAOAA4ADEANAA=") Then
            DisplayServerLine(TxtSend.Text, "", "")
            PostToChannel(v.StringDecoder.da("PAA8ACAA") & AppState.AppState.VNick & v.StringDecoder.da("IAA+AD4AIAA=") & TxtSend.Text & v.StringDecoder.da("DQAKAA=="))
            TxtSend.Text = ""
            TxtSend.Focus()

        ElseIf target.Substring(0, 1) = v.StringDecoder.da("IwA=") Then
            DisplayServerLine(v.StringDecoder.da("UABSAEkAVgBNAFMARwAgAA==") & target & v.StringDecoder.da("IAA="), v.StringDecoder.da("OgA=") & TxtSend.Text, target)
            PostToChannel(v.StringDecoder.da("PAA8ACAA") & AppState.AppState.VNick & v.StringDecoder.da("IAA+AD4AIAA=") & TxtSend.Text & v.StringDecoder.da("DQAKAA=="), target)
            TxtSend.Text = ""
            TxtSend.Focus()
        ElseIf AppState.AppState.IsUserOnline(target) = False And AppState.AppState.ContainsFriend(target) Then
            If AppState.AppState.AllowOfflineMessages Then
                ' FlagList(0) records only the latest offline send; each new one overwrites it.
                AppState.AppState.FlagList(0).MessageSent = True
                AppState.AppState.FlagList(0).Recipient = target
                SendLine(v.StringDecoder.da("TQBFAE0ATwBTAEUAUgBWACAAUwBFAE4ARAAgAA==") & target & v.StringDecoder.da("IAA=") & TxtSend.Text)
                PostToChannel(v.StringDecoder.da("PAA8ACAA") & AppState.AppState.VNick & v.StringDecoder.da("IAA+AD4AIAA=") & TxtSend.Text & v.StringDecoder.da("DQAKAA=="), target)
                TxtSend.Text = ""
                TxtSend.Focus()
            Else

                ' With offline messages off, a message box is shown and nothing is sent; the typed
                ' text stays in TxtSend.
                MsgBox(target & v.StringDecoder.da(""), MsgBoxStyle.Information)
                Exit Sub

            End If

        Else
            ' All other tabs (online friends and non-friends) are treated as private messages to
            ' the tab's name.
            DisplayServerLine(v.StringDecoder.da("UABSAEkAVgBNAFMARwAgAA==") & target & v.StringDecoder.da("IAA="), v.StringDecoder.da("OgA=") & TxtSend.Text, target)
            PostToChannel(v.StringDecoder.da("PAA8ACAA") & AppState.AppState.VNick & v.StringDecoder.da("IAA+AD4AIAA=") & TxtSend.Text & v.StringDecoder.da("DQAKAA=="), target)
            TxtSend.Text = ""
            TxtSend.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Prefix and message go to the server as one line through SendLine. The channel argument is
    ''' not used here. Exceptions from SendLine are caught and dropped, so callers get no sign of a
    ''' failed send.
    ''' </summary>
    Public Sub DisplayServerLine(ByVal prefix As String, ByVal message As String, Optional ByVal channel As String = "")
        Try

            SendLine(prefix & message)
            message = Mid(message, 2, Len(message))
            If IsNumeric(Mid(message, 1, 1)) Then message = v.StringDecoder.da("AQA=") & message
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With a channel, AddChannelTab makes sure its tab and panel exist (it returns early for an
    ''' existing name). The message is then added to the panel whose name matches
    ''' case-insensitively. With an empty channel, AddMessageBubble falls back to txtDisplay.
    ''' </summary>
    Public Sub PostToChannel(ByVal message As String, Optional ByVal channel As String = "")
        If channel.Length > 0 Then
            Dim index As Integer = 0
            AddChannelTab(channel)
            For index = 1 To UBound(_chatPanels)
                If _chatPanels(index).Name.ToLower = channel.ToLower Then

                    AddMessageBubble(message, channel)

                End If
            Next
        Else

            AddMessageBubble(message, channel)

        End If

    End Sub

    ''' <summary>
    ''' Adds the message as a Label stacked below the target panel's last control. Label height is
    ''' estimated from text length, and colours, gaps and indents are random unless ShowClassicStyle
    ''' is set. The panel is then scrolled to the bottom.
    ''' </summary>
    Public Sub AddMessageBubble(ByVal message As String, ByVal channel As String)

        ' Strips the two v.StringDecoder.da characters so the text is one line before the label is
        ' sized.
        message = message.Replace(v.StringDecoder.da("DQA="), "").Replace(v.StringDecoder.da("CgA="), "")
        Dim target As System.Windows.Forms.Panel
        Dim spare As Long = 0&
        Dim lastHeight As Integer
        Dim lastTop As Integer = 0
        lastHeight = 0
        Dim usedHeight As Long = 0&
        Dim index As Integer = 0
        Dim counter As Integer
        Dim found = False
        If UBound(_chatPanels) > 0 Then
            Try
                For index = 1 To UBound(_chatPanels)
                    If _chatPanels(index).Name.ToLower = channel.ToLower Then
                        target = _chatPanels(index)
                        found = True
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

        ' An unknown or empty channel name sends the message to txtDisplay.
        If found = False Then
            target = txtDisplay
        End If

        counter = 0


        Try

            ' More than 20 controls empties the panel, so usedHeight stays 0 and the new label
            ' starts at the top again.
            If target.Controls.Count > 20 Then
                For Each oldLabel As Label In target.Controls.OfType(Of Label).ToArray : oldLabel.Dispose() : Next
                target.Controls.Clear()
                GC.Collect()
            Else

                ' Reads the last control's Top and Height so the new label goes below it. On an
                ' empty panel, Controls(-1) throws; the exception is caught and the label takes
                ' the first-row position.
                Dim lastIndex = 0
                lastIndex = target.Controls.Count - 1
                Dim lblTest As Label
                lblTest = target.Controls(lastIndex)
                lastTop = lblTest.Top
                lastHeight = lblTest.Height
                usedHeight = usedHeight + lastHeight

            End If

        Catch ex As Exception

        End Try

        Try

            Dim lblR As New Label
            lblR.TextAlign = ContentAlignment.TopLeft
            lblR.Tag = channel
            lblR.Text = message & v.StringDecoder.da("DQAKAA==")
            Dim graph As Graphics = Me.CreateGraphics()
            Dim pointSize As Integer = 0
            Dim pxWidth As Integer = 0
            Dim ratio As String = v.StringDecoder.da("MAA=")
            ' Font.Size is rounded into an Integer, so 8.25 points becomes 8.
            pointSize = lblR.Font.Size
            ' Rough text width: pixels per character times character count. For example, at 8
            ' points and 96 dpi, PointsToPixels gives 10.67, which rounds to 11; for 50 characters
            ' that makes pxWidth 550.
            pxWidth = Convert.ToInt32(PointsToPixels(pointSize, graph.DpiX)) * (lblR.Text.Length)
            graph.Dispose()
            ' The rounded ratio of pxWidth to the panel's width less 20, with a v.StringDecoder.da
            ' string appended, is read by Val as a height.
            ratio = Convert.ToInt32(pxWidth / (target.ClientRectangle.Width - 20)).ToString & v.StringDecoder.da("MAA=")
            lblR.Height = Val(ratio)
            ' With the 550 example on a 420-pixel panel, 550/4 = 137.5 is below 420, so the height
            ' is 40. Longer text keeps the ratio-based height plus 15.
            If pxWidth / 4 < target.ClientRectangle.Width Then
                lblR.Height = 40
            Else
                lblR.Height = lblR.Height + 15
            End If

            If AppState.AppState.ShowClassicStyle = False Then
                Dim itemType As Short = 0
                ' Floor(5*Rnd()) gives 0 to 4. Values 1 to 4 pick one of four colour pairs, and 0
                ' gives white with black text.
                itemType = Math.Floor((4 - 0 + 1) * Rnd() + 0)
                Select Case itemType
                    Case 1
                        lblR.BackColor = Color.GreenYellow
                        lblR.ForeColor = Color.Black
                    Case 2
                        lblR.BackColor = Color.Pink
                        lblR.ForeColor = Color.Black
                    Case 3
                        lblR.BackColor = Color.Red
                        lblR.ForeColor = Color.White
                    Case 4
                        lblR.BackColor = Color.LightSteelBlue
                        lblR.ForeColor = Color.White

                    Case Else
                        lblR.BackColor = Color.White
                        lblR.ForeColor = Color.Black
                End Select
            End If


            target.Controls.Add(lblR)
            ' Only channel panels get this. The label-relative click point is shifted by the
            ' label's Left and Top, because OnChannelMouseDown hit-tests in panel coordinates.
            If found Then AddHandler lblR.MouseDown, Sub(s, m) OnChannelMouseDown(target, New MouseEventArgs(m.Button, m.Clicks, m.X + lblR.Left, m.Y + lblR.Top, m.Delta))

            ' The first label goes at Top 1, with Left 0 to 4 at random or 1 in classic style.
            ' Later labels sit below the previous one with a gap of 0 to 20 (or 1 in classic
            ' style) and Left 0 to 20.
            If usedHeight = 0 Then

                lblR.Top = 1

                If AppState.AppState.ShowClassicStyle = False Then
                    lblR.Left = Math.Floor((4 - 0 + 1) * Rnd() + 0)
                Else
                    lblR.Left = 1
                End If

            Else

                If AppState.AppState.ShowClassicStyle = False Then

                    Dim offset As Integer = 10

                    offset = Math.Floor((20 - 0 + 1) * Rnd() + 0)
                    lblR.Top = lastTop + lastHeight + offset
                    lblR.Left = Math.Floor((20 - 0 + 1) * Rnd() + 0)
                Else
                    lblR.Top = lastTop + lastHeight + 1
                    lblR.Left = 1
                End If

            End If

            If AppState.AppState.ShowClassicStyle = False Then
                ' Width is the panel width minus 20, minus Left, minus a random 0..Left. For
                ' example, Left 10 gives a width between panel-30 and panel-40.
                lblR.Width = target.ClientRectangle.Width - (20 + lblR.Left + Math.Floor(((lblR.Left - 0) + 1) * Rnd() + 0))
            Else
                lblR.Width = target.ClientRectangle.Width - 20
            End If

            lblR.Show()
            lblR.Visible = True
            ' A Y far past the content makes AutoScrollPosition clamp to the bottom. The X value
            ' is taken from txtDisplay, whatever the target is.
            Dim newScrollPosition As New Drawing.Point(0, 100000000)

            target.ResumeLayout()
            target.AutoScrollPosition = New System.Drawing.Point(Math.Abs(txtDisplay.AutoScrollPosition.X), Math.Abs(newScrollPosition.Y))
            GC.Collect()

            Exit Sub
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' There are 72 points to an inch; for example, 12 points at 96 dpi is 16 pixels.
    ''' </summary>
    Private Function PointsToPixels(ByVal points As Single, ByVal dpi As Single) As Single
        Return ((dpi * points) / 72)
    End Function

    ''' <summary>
    ''' Pixels divided by dpi, which reduces to points/72; 36 points is 0.5 inch.
    ''' </summary>
    Private Function PointsToInches(ByVal points As Single, ByVal dpi As Single) As Single
        Return Me.PointsToPixels(points, dpi) / dpi
    End Function

    Private Function MeasureTextHeight(ByVal width As Single, ByVal textFont As Font, ByVal dpi As Single) As Single

    End Function

    ''' <summary>
    ''' Inverse of PointsToPixels: 16 pixels at 96 dpi gives 12 points.
    ''' </summary>
    Private Function PixelsToPoints(ByVal pixels As Single, ByVal dpi As Single) As Single
        Return pixels * 72 / dpi
    End Function

    ''' <summary>
    ''' Finds the label under the click and reads the nick from its text. When the nick is someone
    ''' else, the user menu items are relabelled for that nick before ContextMenuUsers is shown
    ''' under the label.
    ''' </summary>
    Private Sub OnChannelMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim clicked As Label
        Dim nick As String
        Dim index As Integer
        Dim hit As Boolean


        Dim channelPanel As System.Windows.Forms.Panel = CType(sender, System.Windows.Forms.Panel)
        hit = False
        Dim x As Integer = e.X
        Dim y As Integer = e.Y
        Dim friendIndex As Integer

        Dim start = 0
        For index = start To channelPanel.Controls.Count - 1

            ' Strict comparisons: a click exactly on a control's edge misses it. Controls are
            ' checked in collection order and the first hit wins.
            If channelPanel.Controls(index).Top < y And channelPanel.Controls(index).Top + channelPanel.Controls(index).Height > y And _
            channelPanel.Controls(index).Left < x And channelPanel.Controls(index).Left + channelPanel.Controls(index).Width > x Then

                clicked = channelPanel.Controls(index)
                hit = True
                Exit For
            End If
        Next


        If hit = False Then Exit Sub

        nick = ""

        ' The nick is the text before the first colon; a colon at position 0 or no colon shows no
        ' menu. The v.StringDecoder.da prefix and separator strings are then removed from it.
        If clicked.Text.IndexOf(":") > 0 Then
            nick = clicked.Text.Substring(0, clicked.Text.IndexOf(":"))
            nick = nick.Replace(v.StringDecoder.da("PAA8AA=="), "").Replace(v.StringDecoder.da("IAA="), "")

            ' For the user's own nick the captions are not changed, so the menu shows whatever
            ' captions it last had.
            If nick <> AppState.AppState.VNick Then

                MenuItem13.Text = v.StringDecoder.da("VABhAGwAawAgAHQAbwAgAA==") & nick
                MenuItem14.Text = v.StringDecoder.da("UwBlAG4AZAAgAEYAaQBsAGUAIAB0AG8AIAA=") & nick

                friendIndex = 0
                Dim isFriend As Boolean = False
                Try
                    ' This match is exact and case-sensitive, unlike ContainsFriend; Exit Try ends
                    ' the search at the first live entry.
                    For friendIndex = 1 To UBound(AppState.AppState.Contacts)
                        If AppState.AppState.Contacts(friendIndex).UserName = nick And AppState.AppState.Contacts(friendIndex).IsDeleted = False Then
                            isFriend = True
                            Exit Try
                        End If
                    Next
                Catch ex As Exception
                End Try

                If isFriend Then MenuItem16.Text = v.StringDecoder.da("UgBlAG0AbwB2AGUAIAA=") & nick & v.StringDecoder.da("IABmAHIAbwBtACAARgByAGkAZQBuAGQAcwA=") Else MenuItem16.Text = v.StringDecoder.da("QQBkAGQAIAA=") & nick & v.StringDecoder.da("IAB0AG8AIABGAHIAaQBlAG4AZABzAA==")

            End If


            ' The menu opens at the label's bottom-left corner.
            Dim menuPoint As New System.Drawing.Point(0, clicked.Height - 1)
            clicked.ContextMenu = ContextMenuUsers

            ContextMenuUsers.Show(clicked, menuPoint)

        End If

        channelPanel = Nothing

    End Sub

    ''' <summary>
    ''' Prompts for a name and needs more than one non-space character. The channel mark is added
    ''' when missing, and the tab is opened and selected before the join line is sent.
    ''' </summary>
    Private Sub OnJoinChannelClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim channel As String = ""
        channel = InputBox(v.StringDecoder.da("RQBuAHQAZQByACAAQwBoAGEAbgBuAGUAbAAgAG4AYQBtAGUAIAB0AG8AIABqAG8AaQBuAA=="), v.StringDecoder.da(""))
        If channel.Trim.Length > 1 Then
            If channel.Substring(0, 1) <> v.StringDecoder.da("IwA=") Then channel = v.StringDecoder.da("IwA=") & channel
            AddChannelTab(channel, True)
            DisplayServerLine(v.StringDecoder.da("") & channel, "")
        End If
    End Sub

    ''' <summary>
    ''' Adds a tab holding a new auto-scrolling panel with txtDisplay's bounds. _chatPanels is
    ''' 1-based and grows by one per tab, with _channelCount as its last index.
    ''' </summary>
    Public Sub AddChannelTab(ByVal channel As String, Optional ByVal selectTab As Boolean = False)
        Dim index As Integer
        Dim page As New System.Windows.Forms.TabPage


        index = 0
        ' Names are compared case-insensitively. An existing name returns before anything else, so
        ' selectTab has no effect for it.
        For index = 1 To UBound(_chatPanels)

            If _chatPanels(index).Name.ToLower = channel.ToLower Then

                Exit Sub

            End If

        Next

        _channelCount = _channelCount + 1
        ReDim Preserve _chatPanels(_channelCount)
        _chatPanels(_channelCount) = New System.Windows.Forms.Panel

        page.Name = channel
        page.Text = channel

        page.Controls.Add(_chatPanels(_channelCount))
        _chatPanels(_channelCount).Name = channel


        _chatPanels(_channelCount).AutoScroll = True

        _chatPanels(_channelCount).Width = txtDisplay.Width
        _chatPanels(_channelCount).Height = txtDisplay.Height
        _chatPanels(_channelCount).Left = txtDisplay.Left
        _chatPanels(_channelCount).Top = txtDisplay.Top
        _chatPanels(_channelCount).Visible = True

        TabC.TabPages.Add(page)
        TabC.TabPages(TabC.TabPages.Count - 1).Show()


        AddHandler _chatPanels(_channelCount).MouseDown, AddressOf Me.OnChannelMouseDown

        ' Names with the channel mark get a channel menu item; any other name gets a private-chat
        ' one.
        If channel.StartsWith(v.StringDecoder.da("IwA=")) Then
            AddChannelTabMenuItem(channel, True)
        Else
            AddPrivateTabMenuItem(channel, True)
        End If

        ' Each call moves the tab with that name, if present, to the end, so those tabs stay after
        ' the new one.
        MoveChannelPanel(v.StringDecoder.da(""), DCCPanelSend, v.StringDecoder.da(""))
        MoveChannelPanel(v.StringDecoder.da("RABvAHcAbgBFAEUAQQAxADMANgA2ADcAOAA4ADEAMQA="), DCCPanel, v.StringDecoder.da(""))

        If selectTab Then

            Dim pageIndex As Integer = 0

            ' Selection matches the name exactly and case-sensitively, and also enables the send
            ' menu item.
            For pageIndex = 0 To TabC.TabPages.Count - 1

                If TabC.TabPages(pageIndex).Name = channel Then
                    TabC.SelectedIndex = pageIndex
                    MenuItem3.Enabled = True
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Moves the first tab named tabName to the end of TabC, restoring its name and bounds, setting
    ''' its text to tabText and adding DCCPanel to it. The tab selected before the move is then
    ''' reselected by name, because removal shifts indexes.
    ''' </summary>
    Private Sub MoveChannelPanel(ByVal tabName As String, ByVal panel As System.Windows.Forms.Panel, ByVal tabText As String)
        Dim index As Integer = 0
        Dim selected As Integer = 0
        Dim selectedName As String
        Dim moved As Boolean = False

        Try

            ' With no tab pages this throws and is caught, leaving selectedName as Nothing, so no
            ' reselection matches.
            selected = TabC.SelectedIndex
            selectedName = TabC.TabPages(selected).Name

        Catch ex As Exception
        End Try

        Dim page As System.Windows.Forms.TabPage
        Dim pageLeft As Integer
        Dim pageHeight As Integer
        Dim savedName As String
        Dim pageTop As Integer
        Dim pageWidth As Integer
        For index = 0 To TabC.TabPages.Count - 1
            If TabC.TabPages(index).Name = tabName Then
                page = TabC.TabPages(index)
                savedName = tabName
                ' Bounds are read from TabC.Controls at the same index as the tab page.
                pageTop = TabC.Controls.Item(index).Top
                pageLeft = TabC.Controls.Item(index).Left
                pageWidth = TabC.Controls.Item(index).Width
                pageHeight = TabC.Controls.Item(index).Height
                TabC.TabPages(index).Name = savedName & TabC.TabPages.Count
                TabC.TabPages.RemoveAt(index)
                TabC.TabPages.Add(page)
                page.Name = tabName
                page.Text = tabText
                page.Top = pageTop
                page.Left = pageLeft
                page.Width = pageWidth
                page.Height = pageHeight
                ' The page receives DCCPanel, whatever panel was passed in.
                panel = DCCPanel
                page.Controls.Add(DCCPanel)
                moved = True

                Exit For
            End If
        Next

        Try

            If moved Then
                For index = 0 To TabC.TabPages.Count - 1
                    If TabC.TabPages(index).Name = selectedName Then
                        TabC.SelectedIndex = index
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Adds one transfer row to DCCPanel on the transfer tab, creating and selecting that tab the
    ''' first time. Each row is a panel holding a 0-100 progress bar, a percent label, a hidden
    ''' completion link that calls OpenLink, and a file caption. The rows live in 1-based arrays
    ''' indexed by _linkIndex.
    ''' </summary>
    Public Sub AddDccTransfer(ByVal sender As String, ByVal fileName As String)
        Dim caption As String
        Dim index As Integer = 0
        Dim found As Boolean = False
        Dim foundIndex As Integer = 0
        Dim nextTop As Integer = txtDisplay.Top + 15
        ' The search starts at 1, so tab 0 is never taken as the transfer tab.
        For index = 1 To TabC.TabPages.Count - 1
            If TabC.TabPages(index).Name = v.StringDecoder.da("RABvAHcAbgBFAEUAQQAxADMANgA2ADcAOAA4ADEAMQA=") Then
                found = True
                foundIndex = index

                Exit For
            End If
        Next

        Dim page As System.Windows.Forms.TabPage
        Dim scrollPoint As System.Drawing.Point

        ' A new tab starts rows at txtDisplay.Top + 15. With an existing tab, the new row goes 1
        ' pixel below DCCPanel's last control.
        If found = False Then
            page = New System.Windows.Forms.TabPage
            TabC.TabPages.Add(page)
            TabC.TabPages(TabC.TabPages.Count - 1).Show()
            TabC.SelectedIndex = TabC.TabPages.Count - 1
            page.Name = v.StringDecoder.da("RABvAHcAbgBFAEUAQQAxADMANgA2ADcAOAA4ADEAMQA=")
            page.Text = v.StringDecoder.da("")
            page.Controls.Add(DCCPanel)
            DCCPanel.AutoScroll = True
            DCCPanel.Width = txtDisplay.Width
            DCCPanel.Height = txtDisplay.Height
            DCCPanel.Left = txtDisplay.Left
            DCCPanel.Top = txtDisplay.Top
            DCCPanel.Visible = True

        Else

            nextTop = DCCPanel.Controls.Item(DCCPanel.Controls.Count - 1).Top + DCCPanel.Controls.Item(DCCPanel.Controls.Count - 1).Height + 1
        End If

        ' _linkIndex numbers rows from 1; all four parallel arrays are grown to it together.
        _linkIndex = _linkIndex + 1

        ReDim Preserve _dccTransferPanels(_linkIndex)
        _dccTransferPanels(_linkIndex) = New System.Windows.Forms.Panel
        _dccTransferPanels(_linkIndex).Name = v.StringDecoder.da("RABDAEMAUABhAG4AZQBsAFAAcgBvAGcAcgBlAHMAcwA=") & _linkIndex.ToString
        DCCPanel.Controls.Add(_dccTransferPanels(_linkIndex))
        _dccTransferPanels(_linkIndex).Visible = True
        ' Layout example for a 400-pixel txtDisplay: the row is 380 wide and the bar 360 wide at
        ' Left 8. The percent label is 380/2-40 = 150 wide at Left 8+360-151 = 217. The file label
        ' is 229 wide at Left 10.
        _dccTransferPanels(_linkIndex).Width = txtDisplay.Width - 20
        _dccTransferPanels(_linkIndex).Height = 50
        _dccTransferPanels(_linkIndex).Left = 0
        _dccTransferPanels(_linkIndex).Top = nextTop

        ReDim Preserve _dccProgressBars(_linkIndex)
        _dccProgressBars(_linkIndex) = New System.Windows.Forms.ProgressBar
        _dccTransferPanels(_linkIndex).Controls.Add(_dccProgressBars(_linkIndex))
        _dccProgressBars(_linkIndex).Width = _dccTransferPanels(_linkIndex).Width - 20
        _dccProgressBars(_linkIndex).Height = 15
        _dccProgressBars(_linkIndex).Left = 8
        _dccProgressBars(_linkIndex).Top = 20
        _dccProgressBars(_linkIndex).Name = v.StringDecoder.da("RABDAEMAUAByAG8AZwByAGUAcwBzAEIAYQByAA==") & _linkIndex.ToString
        _dccProgressBars(_linkIndex).Visible = True
        _dccProgressBars(_linkIndex).Minimum = 0
        _dccProgressBars(_linkIndex).Maximum = 100
        _dccProgressBars(_linkIndex).Value = 0
        _dccProgressBars(_linkIndex).BringToFront()

        ReDim Preserve _dccPercentLabels(_linkIndex)
        _dccPercentLabels(_linkIndex) = New System.Windows.Forms.Label
        _dccTransferPanels(_linkIndex).Controls.Add(_dccPercentLabels(_linkIndex))
        _dccPercentLabels(_linkIndex).Width = (_dccTransferPanels(_linkIndex).Width / 2) - 40
        _dccPercentLabels(_linkIndex).Height = 20
        _dccPercentLabels(_linkIndex).Left = (_dccProgressBars(_linkIndex).Width + _dccProgressBars(_linkIndex).Left) - (_dccPercentLabels(_linkIndex).Width + 1)
        _dccPercentLabels(_linkIndex).Top = 0
        _dccPercentLabels(_linkIndex).Name = v.StringDecoder.da("RABDAEMAUAByAG8AZwByAGUAcwBzAEIAYQByAA==") & _linkIndex.ToString
        _dccPercentLabels(_linkIndex).Text = v.StringDecoder.da("MAAlAA==")
        _dccPercentLabels(_linkIndex).Visible = True
        _dccPercentLabels(_linkIndex).BringToFront()
        _dccPercentLabels(_linkIndex).TextAlign = ContentAlignment.TopRight


        ReDim Preserve _completedLinks(_linkIndex)
        _completedLinks(_linkIndex) = New System.Windows.Forms.LinkLabel
        _dccTransferPanels(_linkIndex).Controls.Add(_completedLinks(_linkIndex))
        _completedLinks(_linkIndex).Width = (_dccTransferPanels(_linkIndex).Width / 2) - 40
        _completedLinks(_linkIndex).Height = 20
        ' The completion link takes the percent label's place and starts hidden.
        _completedLinks(_linkIndex).Left = (_dccProgressBars(_linkIndex).Width + _dccProgressBars(_linkIndex).Left) - (_dccPercentLabels(_linkIndex).Width + 1)
        _completedLinks(_linkIndex).Top = 0
        _completedLinks(_linkIndex).Name = v.StringDecoder.da("") & _linkIndex.ToString
        _completedLinks(_linkIndex).ForeColor = Color.DarkBlue
        _completedLinks(_linkIndex).Text = v.StringDecoder.da("VgBpAGUAdwAgAGYAaQBsAGUA")
        _completedLinks(_linkIndex).TextAlign = ContentAlignment.TopRight
        _completedLinks(_linkIndex).Visible = False
        _completedLinks(_linkIndex).BringToFront()

        AddHandler _completedLinks(_linkIndex).Click, AddressOf Me.OpenLink

        ReDim Preserve _dccFileLabels(_linkIndex)
        _dccFileLabels(_linkIndex) = New System.Windows.Forms.Label
        _dccTransferPanels(_linkIndex).Controls.Add(_dccFileLabels(_linkIndex))
        _dccFileLabels(_linkIndex).Width = _dccTransferPanels(_linkIndex).Width - (_dccPercentLabels(_linkIndex).Width + 1)
        _dccFileLabels(_linkIndex).Height = 20
        _dccFileLabels(_linkIndex).Left = 10
        _dccFileLabels(_linkIndex).Top = 0
        _dccFileLabels(_linkIndex).Name = v.StringDecoder.da("RABDAEMAUAByAG8AZwByAGUAcwBzAEIAYQByAA==") & _linkIndex.ToString

        caption = fileName & v.StringDecoder.da("IABmAHIAbwBtACAA") & sender
        ' Captions over 20 characters are cut to their first 19 with a v.StringDecoder.da suffix
        ' appended; exactly 20 are kept whole.
        If caption.Length > 20 Then
            caption = caption.Substring(0, 19) & v.StringDecoder.da("LgAuAA==")
            _dccFileLabels(_linkIndex).Text = caption
        Else
            _dccFileLabels(_linkIndex).Text = caption
        End If

        _dccFileLabels(_linkIndex).TextAlign = ContentAlignment.TopLeft
        _dccFileLabels(_linkIndex).Visible = True
        _dccFileLabels(_linkIndex).BringToFront()

        ' Brought to front last so the percent label draws over the file label where they overlap
        ' (from 217 onward in the example above).
        _dccPercentLabels(_linkIndex).BringToFront()


        Try


            ' Scrolls DCCPanel to its bottom the same way AddMessageBubble does; failures are
            ' ignored.
            scrollPoint = New Drawing.Point(0, 100000000)
            DCCPanel.ResumeLayout()
            DCCPanel.AutoScrollPosition = New System.Drawing.Point(Math.Abs(DCCPanel.AutoScrollPosition.X), Math.Abs(scrollPoint.Y))

        Catch ex As Exception

        End Try

    End Sub

#End Region

End Class
End Namespace
