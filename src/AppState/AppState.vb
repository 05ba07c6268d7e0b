Namespace AppState
    ''' <summary>
    ''' The program's shared state: settings, the link's state, friends, whois, room search,
    ''' offline messages and file transfers. Arrays are 1-based, as their callers loop them.
    ''' </summary>
    Public Module AppState
        Public Delegate Sub AppendLineDelegate(ByVal line As String)

        ''' <summary>
        ''' One slot of the friends list. IsDeleted hides an entry from every lookup, from the
        ''' rewritten friends file and from the friends tab, but the slot stays in Contacts.
        ''' </summary>
        Public Structure Contact
            Public UserName As String
            Public IsDeleted As Boolean
            Public IsOnline As Boolean
        End Structure

        ''' <summary>
        ''' OnSendClicked writes this into FlagList(0) when it sends an offline message. Each such
        ''' send overwrites the slot, so only the latest one is kept.
        ''' </summary>
        Public Structure OfflineFlag
            Public MessageSent As Boolean
            Public Recipient As String
        End Structure

        Public Structure ClientEntry
            Public oID As String
        End Structure

        Public Structure OfflineMessage
            Public MessageID As String
            Public FolderName As String
            Public Message As String
            Public MessageWasRead As Boolean
            Public MessageDeleted As Boolean
        End Structure

        ''' <summary>
        ''' The friends file sits beside the executable and holds one user name per line.
        ''' LoadFriends reads it and RebuildFriends overwrites it.
        ''' </summary>
        Private ReadOnly FriendsPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "friends.txt")

        ' Settings
        Public SettingsFile As New SettingsStore(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.ini"))
        Public VServerIP As String = ""
        Public VServerPort As Integer
        Public VNick As String = ""
        Public VPassword As String = ""
        Public LastUserName As String = ""
        Public RememberUser As Boolean
        Public ShowClassicStyle As Boolean
        ''' <summary>The product's registration; nothing in this version sets it.</summary>
        Public IsConfigured As Boolean = False

        ' The link
        Public VConnStatus As Integer
        Public VLocalIP As String = ""
        Public PendingEvent As Integer
        ''' <summary>
        ''' VCommand and VChar are built by passWord_64 when the module starts. WatchListCommand
        ''' joins them, with VChar as the mark put before each friend's name.
        ''' </summary>
        Public VCommand As String = TextDecoder.StringDecoder.passWord_64("VwBBAFQAQwBIAA==")
        Public VChar As String = TextDecoder.StringDecoder.passWord_64("KwA=")
        Public VFunc As String = TextDecoder.StringDecoder.passWord_64("LQA=")
        Public VWStatus As Boolean = True
        Public VAStatus As Boolean = True
        Public VPrivT(0) As String
        Public WatchStatus As String = ""
        Public FlagList(0) As OfflineFlag
        ''' <summary>Read by UpdateMenuState; nothing in this version fills it.</summary>
        Public oClients(0) As ClientEntry

        ' Friends and the friends tab's controls
        Public Contacts(0) As Contact
        ''' <summary>
        ''' Number of rows on the friends tab. RefreshContacts disposes FriendPanels(1) through
        ''' FriendPanels(FriendCount) before resetting it to 0, so it must not exceed the panels
        ''' actually filled.
        ''' </summary>
        Public FriendCount As Integer = 0
        Public FriendPanels(0) As Panel
        Public FriendAvatars(0) As PictureBox
        Public ExpandIcons(0) As PictureBox
        Public FriendLinks(0) As LinkLabel
        Public ActionPanels(0) As Panel
        Public TalkIcons(0) As PictureBox
        Public FindIcons(0) As PictureBox
        Public DeleteIcons(0) As PictureBox
        Public UploadIcons(0) As PictureBox

        ' Whois and room search
        Public WhoisNames(0) As String
        Public WhoisChannels(0) As String
        Public WhoisServers(0) As String
        Public WhoisPending As Boolean
        Public RoomSearchPending As Boolean
        Public RoomNames(0) As String
        Public RoomUserCounts(0) As String
        Public RoomTopics(0) As String

        ' Offline messages
        Public AllMessages(0) As OfflineMessage
        Public AllowOfflineMessages As Boolean
        Public SelectedMessageID As Integer
        Public MessageLoaded As Boolean
        Public FullMessageDelete As Boolean
        Public frmRetMessage As App.Forms.MessagesForm

        ' File transfers
        Public FilesToSend(0) As FileEntry
        Public FilesToSendCount As Integer = 0
        Public FilesReceived(0) As ReceivedFile
        Public FilesReceivedCount As Integer = 0

        Public Tray As New App.TrayIcon.TrayNotifier

        ''' <summary>
        ''' Booleans are stored as the text "True". Any other value gives False, and so does a
        ''' missing key, because Value returns an empty string for it. Connection data is then
        ''' loaded by GetConnData.
        ''' </summary>
        Public Sub LoadSettings()
            RememberUser = SettingsFile.Value("RememberUser") = "True"
            ShowClassicStyle = SettingsFile.Value("ShowClassicStyle") = "True"
            GetConnData()
        End Sub

        Public Sub GetConnData()
            VServerIP = SettingsFile.Value("ServerIP")
            ' Val reads leading digits and gives 0 for empty or non-numeric text, so a missing
            ' port becomes 0 and "6667x" becomes 6667.
            VServerPort = Val(SettingsFile.Value("ServerPort"))
            VNick = SettingsFile.Value(TextDecoder.StringDecoder.passWord_64(""))
            VPassword = SettingsFile.Value("Password")
            ' LastUserName always mirrors the nick just read from settings.
            LastUserName = VNick
        End Sub

        ''' <summary>
        ''' Only the in-memory store changes. The file is written when SettingsFile.Save runs, or on
        ''' Dispose when SaveOnDispose is set.
        ''' </summary>
        Public Sub SaveValue(ByVal key As String, ByVal value As String)
            SettingsFile.Value(key) = value
        End Sub

        ''' <summary>
        ''' Lines are trimmed and blank lines skipped; duplicate names are kept as separate slots.
        ''' </summary>
        Public Sub LoadFriends()
            Dim names As New List(Of String)
            If IO.File.Exists(FriendsPath) Then
                For Each line As String In IO.File.ReadAllLines(FriendsPath)
                    If line.Trim.Length > 0 Then names.Add(line.Trim)
                Next
            End If
            ' Makes slots 0..n with slot 0 unused. For example, three names fill Contacts(1) to
            ' Contacts(3), each online and not deleted set to False. A missing or empty file
            ' leaves only slot 0, so every 1-based loop over Contacts runs zero times.
            ReDim Contacts(names.Count)
            For i As Integer = 1 To names.Count
                Contacts(i).UserName = names(i - 1)
            Next
        End Sub

        Public Sub RebuildFriends()
            Dim lines As New Text.StringBuilder
            ' Deleted entries are left out of the file, so they vanish for good on the next
            ' LoadFriends.
            For i As Integer = 1 To UBound(Contacts)
                If Not Contacts(i).IsDeleted Then lines.Append(Contacts(i).UserName).Append(vbLf)
            Next
            IO.File.WriteAllText(FriendsPath, lines.ToString)
        End Sub

        ''' <summary>
        ''' Rebuilds the friends tab: the friends on line under their title, then those off line.
        ''' </summary>
        Public Sub RefreshContacts()
            Dim form As ChatClient.ChatForm = My.Forms.ChatForm
            ' Old row panels are disposed first, because clearing the container alone would leave
            ' them alive.
            For i As Integer = 1 To FriendCount
                FriendPanels(i).Dispose()
            Next
            form.FriendsPanelMain.Controls.Clear()
            FriendCount = 0

            ' Two passes put online friends first, then offline ones. Within each pass, the first
            ' matching friend gets True and 5 for its group arguments and every later one gets
            ' False and 0.
            For Each online As Boolean In New Boolean() {True, False}
                Dim first As Boolean = True
                For i As Integer = 1 To UBound(Contacts)
                    If Not Contacts(i).IsDeleted AndAlso Contacts(i).IsOnline = online Then
                        form.AddFriendEntry(Contacts(i).UserName, Not online, first, If(first, 5, 0), online)
                        first = False
                    End If
                Next
            Next
            ' When no row was added by either pass, an untitled group header is added instead.
            If FriendCount = 0 Then form.AddFriendGroupHeader("", False, True)
        End Sub

        ''' <summary>
        ''' The match is case-insensitive and takes the first non-deleted entry. An unknown nick
        ''' also gives False, so callers pair this with ContainsFriend to tell offline from unknown.
        ''' </summary>
        Public Function IsUserOnline(ByVal nick As String) As Boolean
            For i As Integer = 1 To UBound(Contacts)
                If String.Compare(Contacts(i).UserName, nick, True) = 0 AndAlso Not Contacts(i).IsDeleted Then Return Contacts(i).IsOnline
            Next
            Return False
        End Function

        Public Function ContainsFriend(ByVal nick As String) As Boolean
            For i As Integer = 1 To UBound(Contacts)
                If String.Compare(Contacts(i).UserName, nick, True) = 0 AndAlso Not Contacts(i).IsDeleted Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Counts only entries that are online and not deleted.
        ''' </summary>
        Public Function CountOnlineFriends() As Integer
            Dim count As Integer = 0
            For i As Integer = 1 To UBound(Contacts)
                If Contacts(i).IsOnline AndAlso Not Contacts(i).IsDeleted Then count += 1
            Next
            Return count
        End Function

        ''' <summary>The line that asks the server which friends are on line.</summary>
        Public Function ContactsCommand() As String
            ' The passWord_64 prefix followed by every non-deleted friend, with an empty mark.
            Return TextDecoder.StringDecoder.passWord_64("SQBTAE8ATgA=") & FriendList("")
        End Function

        ''' <summary>The line OnConnected sends: the friends to watch, in the server's other way.</summary>
        Public Function WatchListCommand() As String
            Return VCommand & FriendList(VChar)
        End Function

        ''' <summary>
        ''' Each non-deleted name gets the passWord_64 separator and then the mark in front of it.
        ''' For friends a and b with mark m, this gives sep+m+a+sep+m+b. An empty list gives "".
        ''' </summary>
        Private Function FriendList(ByVal mark As String) As String
            Dim line As String = ""
            For i As Integer = 1 To UBound(Contacts)
                If Not Contacts(i).IsDeleted Then line &= TextDecoder.StringDecoder.passWord_64("IAA=") & mark & Contacts(i).UserName
            Next
            Return line
        End Function

        ''' <summary>
        ''' True as soon as any message is neither read nor deleted; slot 0 is never checked.
        ''' </summary>
        Public Function HasNewMessages() As Boolean
            For i As Integer = 1 To UBound(AllMessages)
                If Not AllMessages(i).MessageWasRead AndAlso Not AllMessages(i).MessageDeleted Then Return True
            Next
            Return False
        End Function

        ''' <summary>The address number a file offer carries: the IPv4 address's four bytes, high first.</summary>
        Public Function AddressToNumber(ByVal address As String) As Long
            Dim number As Long = 0
            For Each part As Byte In Net.IPAddress.Parse(address).GetAddressBytes()
                number = number * 256 + part
            Next
            Return number
        End Function

        Public Function CurrentNick() As String
            Return VNick
        End Function

        ''' <summary>Clears what belonged to the session that ended.</summary>
        Public Sub FreeVars()
            PendingEvent = 0
            WatchStatus = ""
            WhoisPending = False
            RoomSearchPending = False
            AllowOfflineMessages = False
            ' Leaves only the unused slot 0, so HasNewMessages returns False until messages are
            ' loaded again.
            ReDim AllMessages(0)
            For i As Integer = 1 To UBound(Contacts)
                Contacts(i).IsOnline = False
            Next
            RefreshContacts()
        End Sub
    End Module
End Namespace
