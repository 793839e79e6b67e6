' Stand-in for the Battle.net chat server: the chat part of a connection. 0x0A ENTERCHAT, 0x0B
' GETCHANNELLIST, 0x0C JOINCHANNEL, 0x0E CHATCOMMAND (talk and the slash commands the client uses),
' 0x10 LEAVECHAT, all answered with 0x0F chat events. Shared state is changed and events are sent under
' ServerState.SyncRoot.

Partial Public Class ClientSession
    Public Const MaxChatBytes As Integer = 223
    Private Const NotLoggedOn As String = "That user is not logged on."
    Private Const InvalidCommand As String = "That is not a valid command. Type /help or /? for more info."

    Private Shared ReadOnly ProductTitles As New Dictionary(Of String, String) From {
        {"DRTL", "Diablo"}, {"DSHR", "Diablo Shareware"}, {"D2DV", "Diablo II"},
        {"D2XP", "Diablo II Lord of Destruction"}, {"STAR", "Starcraft"}, {"SEXP", "Starcraft Brood War"},
        {"SSHR", "Starcraft Shareware"}, {"JSTR", "Starcraft Japanese"}, {"W2BN", "Warcraft II BNE"},
        {"WAR3", "Warcraft III"}, {"W3XP", "Warcraft III The Frozen Throne"}, {"CHAT", "a Chat Client"}}

    ' Chat state; read by other sessions under ServerState.SyncRoot.
    Private m_UniqueName As String = String.Empty
    Private m_StatString As String = String.Empty
    Private m_Ping As UInteger
    Private m_Flags As UInteger
    Private m_Channel As Channel

    ''' <summary>The name in chat (account, or account#2… when it is in chat more than once); "" before 0x0A.</summary>
    Public ReadOnly Property UniqueName As String
        Get
            Return m_UniqueName
        End Get
    End Property

    ''' <summary>The product's name for /whois.</summary>
    Public ReadOnly Property ProductTitle As String
        Get
            Dim code As String = CodeText(m_Product)
            If ProductTitles.ContainsKey(code) Then Return ProductTitles(code)
            Return code
        End Get
    End Property

    ''' <summary>0x0F: id, flags, ping, three zero DWORDs, user, text.</summary>
    Public Shared Function ChatEvent(ByVal EventID As UInteger, ByVal Flags As UInteger, ByVal Ping As UInteger,
                                     ByVal User As String, ByVal Text As String) As PacketWriter
        Dim p As New PacketWriter(BNCS_CHATEVENT)
        p.WriteUInt32(EventID)
        p.WriteUInt32(Flags)
        p.WriteUInt32(Ping)
        p.WriteUInt32(0)
        p.WriteUInt32(0)
        p.WriteUInt32(0)
        p.WriteString(User)
        p.WriteString(Text)
        Return p
    End Function

    ''' <summary>An event about this user (its flags and ping) with the given text.</summary>
    Private Function EventFrom(ByVal EventID As UInteger, ByVal Text As String) As PacketWriter
        Return ChatEvent(EventID, m_Flags, m_Ping, m_UniqueName, Text)
    End Function

    Private Sub SendInfo(ByVal Text As String)
        Send(ChatEvent(EID_INFO, 0, 0, String.Empty, Text))
    End Sub

    Private Sub SendError(ByVal Text As String)
        Send(ChatEvent(EID_ERROR, 0, 0, String.Empty, Text))
    End Sub

    ''' <summary>0x0A: unique name, statstring (the product code's bytes when none was sent), account.</summary>
    Private Sub OnEnterChat(ByVal r As PacketReader)
        r.ReadString() ' account name as the client knows it: the logged-on one is used
        Dim statString As String = RealmChecked(r.ReadString)
        If statString.Length = 0 Then statString = StrReverse(CodeText(m_Product))
        SyncLock m_State.SyncRoot
            If m_UniqueName.Length = 0 Then
                m_UniqueName = m_State.MakeUniqueName(m_Account)
                m_State.Users.Add(Me)
            End If
            m_StatString = statString
            If Not m_Udp Then m_Flags = m_Flags Or FLAG_NOUDP
        End SyncLock
        Log("enter chat " & m_UniqueName & " (" & CodeText(m_Product) & ")")
        m_State.UserData.LoggedOn(m_Account)
        Dim p As New PacketWriter(BNCS_ENTERCHAT)
        p.WriteString(m_UniqueName)
        p.WriteString(m_StatString)
        p.WriteString(m_Account)
        Send(p)
    End Sub

    ''' <summary>0x0B: the default channels and those with users, then "".</summary>
    Private Sub OnGetChannelList(ByVal r As PacketReader)
        Dim names As New List(Of String)(m_State.DefaultChannels)
        SyncLock m_State.SyncRoot
            For Each name As String In m_State.Channels.Keys
                If Not names.Contains(name, StringComparer.OrdinalIgnoreCase) Then names.Add(m_State.Channels(name).Name)
            Next
        End SyncLock
        Dim p As New PacketWriter(BNCS_GETCHANNELLIST)
        For Each name As String In names
            p.WriteString(name)
        Next
        p.WriteString(String.Empty)
        Send(p)
    End Sub

    ''' <summary>0x0C: DWORD flags (1 first join, 2 forced), STRING channel.</summary>
    Private Sub OnJoinChannel(ByVal r As PacketReader)
        r.ReadUInt32() ' flags
        Dim name As String = r.ReadString
        If name.Trim.Length = 0 Then name = m_State.DefaultChannels(0)
        JoinChannel(name)
    End Sub

    ''' <summary>
    ''' Leaves the old channel, then: CHANNEL and SHOWUSER for oneself and each user there to the joiner,
    ''' JOIN to the others.
    ''' </summary>
    Private Sub JoinChannel(ByVal Name As String)
        If m_UniqueName.Length = 0 Then Exit Sub ' not in chat yet
        Dim channelName As String
        SyncLock m_State.SyncRoot
            LeaveChannel()
            Dim ch As Channel = Nothing
            If Not m_State.Channels.TryGetValue(Name, ch) Then
                ch = New Channel(Name)
                m_State.Channels.Add(Name, ch)
            End If
            channelName = ch.Name
            Send(ChatEvent(EID_CHANNEL, ch.Flags, 0, m_UniqueName, ch.Name))
            Send(EventFrom(EID_SHOWUSER, m_StatString))
            For Each other As ClientSession In ch.Members
                Send(other.EventFrom(EID_SHOWUSER, other.m_StatString))
                other.Send(EventFrom(EID_JOIN, m_StatString))
            Next
            ch.Members.Add(Me)
            m_Channel = ch
            SendFriendUpdates(m_Account)
        End SyncLock
        Log("join " & m_UniqueName & " " & channelName)
    End Sub

    ''' <summary>Leaves the channel, if any: LEAVE to those still there; an empty channel goes away.</summary>
    Private Sub LeaveChannel()
        Dim left As String = Nothing
        SyncLock m_State.SyncRoot
            If m_Channel Is Nothing Then Exit Sub
            Dim ch As Channel = m_Channel
            m_Channel = Nothing
            ch.Members.Remove(Me)
            For Each other As ClientSession In ch.Members
                other.Send(EventFrom(EID_LEAVE, String.Empty))
            Next
            If ch.Members.Count = 0 Then m_State.Channels.Remove(ch.Name)
            left = ch.Name
        End SyncLock
        Log("leave " & m_UniqueName & " " & left)
    End Sub

    ''' <summary>Connection closed: leave the channel and the chat.</summary>
    Private Sub LeaveChat()
        LeaveChannel()
        SyncLock m_State.SyncRoot
            m_State.Users.Remove(Me)
            SendFriendUpdates(m_Account)
        End SyncLock
    End Sub

    ''' <summary>0x0E: talk, or a slash command. Text is cut at 223 bytes.</summary>
    Private Sub OnChatCommand(ByVal r As PacketReader)
        Dim text As String = r.ReadString
        If text.Length > MaxChatBytes Then text = text.Substring(0, MaxChatBytes) ' Latin-1: one character per byte
        If text.Length = 0 Then Exit Sub
        If Not text.StartsWith("/") Then
            SyncLock m_State.SyncRoot
                If m_Channel Is Nothing Then Exit Sub
                For Each other As ClientSession In m_Channel.Members
                    If other IsNot Me Then other.Send(EventFrom(EID_TALK, text))
                Next
            End SyncLock
            Exit Sub
        End If

        Dim command As String = text.Substring(1)
        Dim rest As String = String.Empty
        Dim sp As Integer = command.IndexOf(" "c)
        If sp >= 0 Then
            rest = command.Substring(sp + 1)
            command = command.Substring(0, sp)
        End If
        Select Case command.ToLowerInvariant
            Case "me", "emote"
                SyncLock m_State.SyncRoot
                    If m_Channel Is Nothing Then Exit Sub
                    For Each member As ClientSession In m_Channel.Members
                        member.Send(EventFrom(EID_EMOTE, rest))
                    Next
                End SyncLock
            Case "w", "m", "whisper", "msg"
                Whisper(rest)
            Case "whois", "where", "whereis"
                Whois(FirstWord(rest))
            Case "whoami"
                SyncLock m_State.SyncRoot
                    SendInfo("You are " & m_UniqueName & ", using " & ProductTitle &
                             If(m_Channel Is Nothing, ".", " in the channel " & m_Channel.Name & "."))
                End SyncLock
            Case "time"
                SendInfo("Battle.net time: " & DateTime.Now.ToString("ddd MMM d  h:mm tt", Globalization.CultureInfo.InvariantCulture))
            Case "f", "friends"
                FriendsCommand(rest)
            Case "ignore", "squelch"
                Ignore(FirstWord(rest), True)
            Case "unignore", "unsquelch"
                Ignore(FirstWord(rest), False)
            Case "away"
                Away(rest)
            Case "join", "j"
                If rest.Trim.Length = 0 Then
                    SendError("What channel do you want to join?")
                Else
                    JoinChannel(rest.Trim)
                End If
            Case Else
                SendError(InvalidCommand)
        End Select
    End Sub

    Private Shared Function FirstWord(ByVal text As String) As String
        text = text.TrimStart(" "c)
        Dim sp As Integer = text.IndexOf(" "c)
        Return If(sp >= 0, text.Substring(0, sp), text)
    End Function

    ''' <summary>/w name text: WHISPER to the target, WHISPERSENT to the sender.</summary>
    Private Sub Whisper(ByVal args As String)
        Dim target As String = FirstWord(args)
        Dim message As String = args.TrimStart(" "c).Substring(target.Length)
        If message.StartsWith(" ") Then message = message.Substring(1)
        SyncLock m_State.SyncRoot
            Dim u As ClientSession = If(target.Length > 0, m_State.FindUser(target), Nothing)
            If u Is Nothing Then
                SendError(NotLoggedOn)
            ElseIf message.Length = 0 Then
                SendError("What do you want to say?")
            Else
                u.Send(EventFrom(EID_WHISPER, message))
                Send(u.EventFrom(EID_WHISPERSENT, message))
                TellAway(u)
            End If
        End SyncLock
    End Sub

    ''' <summary>/whois name: where the user is, or ERROR when not in chat.</summary>
    Private Sub Whois(ByVal target As String)
        SyncLock m_State.SyncRoot
            Dim u As ClientSession = If(target.Length > 0, m_State.FindUser(target), Nothing)
            If u Is Nothing Then
                SendError(NotLoggedOn)
            ElseIf u.m_Channel Is Nothing Then
                SendInfo(u.m_UniqueName & " is using " & u.ProductTitle & ".")
            Else
                SendInfo(u.m_UniqueName & " is using " & u.ProductTitle & " in the channel " & u.m_Channel.Name & ".")
            End If
            TellAway(u)
        End SyncLock
    End Sub
End Class
