' Stand-in for the Battle.net chat server: the Diablo II realm messages of a chat connection (0x40 QUERYREALMS2,
' 0x3E LOGONREALMEX) and the realm statstring ENTERCHAT may carry. The realm itself is in Realm.vb.

Partial Public Class ClientSession
    Private Const BNCS_LOGONREALMEX As Byte = &H3E
    Private Const BNCS_QUERYREALMS2 As Byte = &H40

    ''' <summary>0x40: the one realm, with its title and description.</summary>
    Private Sub OnQueryRealms2()
        Dim p As New PacketWriter(BNCS_QUERYREALMS2)
        p.WriteUInt32(0)
        p.WriteUInt32(1)
        p.WriteUInt32(1)
        p.WriteString(m_State.Realm.Title)
        p.WriteString(m_State.Realm.Description)
        Send(p)
    End Sub

    ''' <summary>
    ''' 0x3E: client token, the double hash of "password" with this connection's tokens, realm title. Logged-on
    ''' accounts get a cookie, status 0, the realm's address and port (big-endian in the first two bytes) and the
    ''' chunks STARTUP shows back; else cookie and status &amp;H80000001 (no such realm) or &amp;H80000002 (log-on failed).
    ''' </summary>
    Private Sub OnLogonRealmEx(ByVal r As PacketReader)
        Dim clientToken As UInteger = r.ReadUInt32
        Dim hash As Byte() = r.ReadBytes(20)
        Dim title As String = r.ReadString
        Dim ct As UInteger = If(m_HaveClientToken, m_ClientToken, clientToken)
        Dim status As UInteger = 0
        If Not String.Equals(title, m_State.Realm.Title, StringComparison.OrdinalIgnoreCase) Then
            status = &H80000001UI
        ElseIf m_Account.Length = 0 OrElse Not AccountStore.DoubleHash(ct, m_ServerToken, XSHA.HashPassword("password")).SequenceEqual(hash) Then
            status = &H80000002UI
        End If
        Dim cookie As UInteger = m_State.NextRandom
        Log("realm logon " & Who & " to " & title & ": " & If(status = 0, "ok", "refused (0x" & status.ToString("X") & ")"))
        Dim p As New PacketWriter(BNCS_LOGONREALMEX)
        p.WriteUInt32(cookie)
        p.WriteUInt32(status)
        If status = 0 Then
            m_State.Realm.AddTicket(cookie, m_Account, CodeText(m_Product))
            p.WriteUInt32(m_State.NextRandom) : p.WriteUInt32(m_State.NextRandom)
            p.WriteBytes(IPAddress.Loopback.GetAddressBytes)
            p.WriteBytes({CByte(m_State.Realm.Port >> 8), CByte(m_State.Realm.Port And 255), 0, 0})
            For i As Integer = 1 To 12
                p.WriteUInt32(m_State.NextRandom)
            Next
            p.WriteString(m_Account)
        End If
        Send(p)
    End Sub

    ''' <summary>A realm statstring (one with commas) is kept only when it is the one of the account's character on the realm.</summary>
    Private Function RealmChecked(ByVal StatString As String) As String
        If Not StatString.Contains(",") OrElse StatString = m_State.Realm.StatString(m_Account) Then Return StatString
        Log("realm statstring of " & m_Account & " not from the realm, ignored")
        Return String.Empty
    End Function
End Class
