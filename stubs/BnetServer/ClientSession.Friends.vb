' Stand-in for the Battle.net chat server: friends, squelch and away. Friends per account (kept while the server
' runs): 0x65 FRIENDSLIST, /f add|remove|list with 0x67 FRIENDSADD and 0x68 FRIENDSREMOVE to the owner, 0x66
' FRIENDSUPDATE to each owner in chat when a friend comes, goes, changes channel or away state. /ignore and /unignore
' send that user's USERFLAGS with or without the squelch flag to the asker; /away sets, changes or clears the away
' message, told to whisperers and by /whois. 0x14 UDPPINGRESPONSE: a client that sends none gets the no-UDP flag.

Partial Public Class ClientSession
    Private Const BNCS_UDPPINGRESPONSE As Byte = &H14
    Private Const BNCS_FRIENDSLIST As Byte = &H65
    Private Const BNCS_FRIENDSUPDATE As Byte = &H66
    Private Const BNCS_FRIENDSADD As Byte = &H67
    Private Const BNCS_FRIENDSREMOVE As Byte = &H68
    Private Const EID_USERFLAGS As UInteger = &H9
    Private Const FLAG_NOUDP As UInteger = &H10
    Private Const FLAG_SQUELCHED As UInteger = &H20

    ' Friends lists by account; used under ServerState.SyncRoot.
    Private Shared ReadOnly s_Friends As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)

    Private m_Udp As Boolean
    ' The away message, Nothing when not away.
    Private m_Away As String

    ''' <summary>The account's friends list (created when asked for). Call under SyncRoot.</summary>
    Private Shared Function FriendsOf(ByVal Account As String) As List(Of String)
        Dim list As List(Of String) = Nothing
        If Not s_Friends.TryGetValue(Account, list) Then
            list = New List(Of String)
            s_Friends(Account) = list
        End If
        Return list
    End Function

    ''' <summary>
    ''' Where a friend is as its owner sees it: status (1 mutual, 4 away) and location (0 offline, 2 in chat), in the
    ''' order the message wants, then product and channel. Call under SyncRoot.
    ''' </summary>
    Private Sub WriteFriendState(ByVal p As PacketWriter, ByVal Owner As String, ByVal Buddy As String, ByVal StatusFirst As Boolean)
        Dim u As ClientSession = m_State.Users.FirstOrDefault(Function(x) String.Equals(x.m_Account, Buddy, StringComparison.OrdinalIgnoreCase))
        Dim location As Byte = If(u Is Nothing, CByte(0), CByte(2))
        Dim status As Byte = CByte(If(FriendsOf(Buddy).Contains(Owner, StringComparer.OrdinalIgnoreCase), 1, 0) Or If(u IsNot Nothing AndAlso u.m_Away IsNot Nothing, 4, 0))
        p.WriteByte(If(StatusFirst, status, location))
        p.WriteByte(If(StatusFirst, location, status))
        p.WriteUInt32(If(u Is Nothing, 0UI, u.m_Product))
        p.WriteString(If(u Is Nothing OrElse u.m_Channel Is Nothing, String.Empty, u.m_Channel.Name))
    End Sub

    ''' <summary>0x66 to each user in chat whose list holds the account: its index and state now. Call under SyncRoot.</summary>
    Private Sub SendFriendUpdates(ByVal Account As String)
        If Account.Length = 0 Then Exit Sub
        For Each u As ClientSession In m_State.Users
            Dim i As Integer = FriendsOf(u.m_Account).FindIndex(Function(a) String.Equals(a, Account, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Continue For
            Dim p As New PacketWriter(BNCS_FRIENDSUPDATE)
            p.WriteByte(CByte(i))
            WriteFriendState(p, u.m_Account, Account, False)
            u.Send(p)
        Next
    End Sub

    ''' <summary>0x65: count, then per friend account, status, location, product, channel.</summary>
    Private Sub OnFriendsList()
        If m_Account.Length = 0 Then Exit Sub
        Dim p As New PacketWriter(BNCS_FRIENDSLIST)
        SyncLock m_State.SyncRoot
            Dim list As List(Of String) = FriendsOf(m_Account)
            p.WriteByte(CByte(list.Count))
            For Each a As String In list
                p.WriteString(a)
                WriteFriendState(p, m_Account, a, True)
            Next
        End SyncLock
        Send(p)
    End Sub

    ''' <summary>/f add NAME, /f remove NAME, /f list (a, r, l for short).</summary>
    Private Sub FriendsCommand(ByVal Args As String)
        Dim verb As String = FirstWord(Args)
        Dim name As String = FirstWord(Args.TrimStart(" "c).Substring(verb.Length))
        SyncLock m_State.SyncRoot
            Dim u As ClientSession = If(name.Length > 0, m_State.FindUser(name), Nothing)
            Dim account As String = If(u IsNot Nothing, u.m_Account, m_State.Accounts.Find(name.TrimStart("*"c)))
            Dim list As List(Of String) = FriendsOf(m_Account)
            Dim i As Integer = If(account Is Nothing, -1, list.FindIndex(Function(a) String.Equals(a, account, StringComparison.OrdinalIgnoreCase)))
            Select Case verb.ToLowerInvariant
                Case "a", "add"
                    If account Is Nothing Then
                        SendError("That account does not exist.")
                    ElseIf String.Equals(account, m_Account, StringComparison.OrdinalIgnoreCase) Then
                        SendError("You can't add yourself to your friends list.")
                    ElseIf i >= 0 Then
                        SendError(account & " is already on your friends list.")
                    Else
                        list.Add(account)
                        SendInfo("Added " & account & " to your friends list.")
                        Dim p As New PacketWriter(BNCS_FRIENDSADD)
                        p.WriteString(account)
                        WriteFriendState(p, m_Account, account, False)
                        Send(p)
                        SendFriendUpdates(m_Account)
                    End If
                Case "r", "rem", "remove", "d", "del"
                    If i < 0 Then
                        SendError(name & " was not on your friends list.")
                    Else
                        list.RemoveAt(i)
                        SendInfo("Removed " & account & " from your friends list.")
                        Dim p As New PacketWriter(BNCS_FRIENDSREMOVE)
                        p.WriteByte(CByte(i))
                        Send(p)
                        SendFriendUpdates(m_Account)
                    End If
                Case "l", "list"
                    SendInfo(If(list.Count = 0, "Your friends list is empty.", "Your friends are:"))
                    For n As Integer = 0 To list.Count - 1
                        Dim buddy As String = list(n)
                        Dim f As ClientSession = m_State.Users.FirstOrDefault(Function(x) String.Equals(x.m_Account, buddy, StringComparison.OrdinalIgnoreCase))
                        SendInfo((n + 1) & ": " & list(n) & If(f Is Nothing, ", offline", ", using " & f.ProductTitle & If(f.m_Channel Is Nothing, "", " in the channel " & f.m_Channel.Name)) & ".")
                    Next
                Case Else
                    SendError("Use /f add NAME, /f remove NAME or /f list.")
            End Select
        End SyncLock
    End Sub

    ''' <summary>/ignore NAME, /unignore NAME: that user's flags with or without the squelch flag, to the asker only.</summary>
    Private Sub Ignore(ByVal Name As String, ByVal Squelch As Boolean)
        SyncLock m_State.SyncRoot
            Dim u As ClientSession = If(Name.Length > 0, m_State.FindUser(Name), Nothing)
            If u Is Nothing Then
                SendError(NotLoggedOn)
                Exit Sub
            End If
            SendInfo(u.m_UniqueName & If(Squelch, " has been squelched.", " has been unsquelched."))
            Send(ChatEvent(EID_USERFLAGS, If(Squelch, u.m_Flags Or FLAG_SQUELCHED, u.m_Flags), u.m_Ping, u.m_UniqueName, u.m_StatString))
        End SyncLock
    End Sub

    ''' <summary>/away [message]: marks away (or changes the message); without a message while away, back.</summary>
    Private Sub Away(ByVal Message As String)
        Message = Message.Trim
        SyncLock m_State.SyncRoot
            If m_Away IsNot Nothing AndAlso Message.Length = 0 Then
                m_Away = Nothing
                SendInfo("You are no longer marked as away.")
            Else
                SendInfo(If(m_Away Is Nothing, "You are now marked as being away.", "You are still marked as away."))
                m_Away = If(Message.Length > 0, Message, "Not available")
            End If
            SendFriendUpdates(m_Account)
        End SyncLock
    End Sub

    ''' <summary>Tells this user that the other is away, with the message. Call under SyncRoot.</summary>
    Private Sub TellAway(ByVal u As ClientSession)
        If u IsNot Nothing AndAlso u.m_Away IsNot Nothing Then SendInfo(u.m_UniqueName & " is away (" & u.m_Away & ")")
    End Sub
End Class
