' Stand-in for the Battle.net chat server: one client connection. The first byte picks the protocol
' (0x01 chat, 0x02 file transfer); chat messages go through HandleMessage's Select Case, one handler
' per message id. Log-on: 0x50 AUTH_INFO, 0x51 AUTH_CHECK (accepted unchecked), 0x3A LOGONRESPONSE2
' (password hash, logon type 0) or 0x53/0x54 (SRP, logon type 2, WAR3/W3XP), account creation (0x3D,
' 0x52) and password change (0x31; the SRP change and e-mail are in ClientSession.Account.vb). Chat is in
' ClientSession.Chat.vb.

Partial Public Class ClientSession
    Private ReadOnly m_State As ServerState
    Private ReadOnly m_Client As TcpClient
    Private ReadOnly m_Stream As NetworkStream
    Private ReadOnly m_SendLock As New Object
    Private ReadOnly m_Peer As String

    ' Log-on state of this connection.
    Private m_ServerToken As UInteger
    Private m_ClientToken As UInteger
    Private m_HaveClientToken As Boolean
    Private m_Platform As UInteger
    Private m_Product As UInteger
    Private m_PingCookie As UInteger
    Private m_PingSent As Stopwatch
    Private m_Account As String = String.Empty
    ' The SRP log-on under way (between 0x53 and 0x54) and its account.
    Private m_Srp As SrpSession
    Private m_SrpAccount As String

    Public Sub New(ByVal State As ServerState, ByVal Client As TcpClient)
        m_State = State
        m_Client = Client
        m_Client.NoDelay = True
        m_Client.SendTimeout = 5000
        m_Stream = Client.GetStream
        m_Peer = Client.Client.RemoteEndPoint.ToString
    End Sub

    ''' <summary>The logged-on account, or "" before log-on.</summary>
    Public ReadOnly Property Account As String
        Get
            Return m_Account
        End Get
    End Property

    ''' <summary>The product code from 0x50 as a number ('STAR' = &amp;H53544152).</summary>
    Public ReadOnly Property Product As UInteger
        Get
            Return m_Product
        End Get
    End Property

    Private ReadOnly Property Who As String
        Get
            Return If(m_Account.Length > 0, m_Account, m_Peer)
        End Get
    End Property

    ''' <summary>The connection's thread: reads the protocol byte, then messages until the client goes.</summary>
    Public Sub Run()
        Log("connect " & m_Peer)
        Try
            Select Case m_Stream.ReadByte
                Case PROTOCOL_BNCS
                    ReadMessages()
                Case PROTOCOL_BNFTP
                    OnFileRequest()
                Case -1
                Case Else
                    Log("unknown protocol from " & m_Peer & ", closing")
            End Select
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
        Catch ex As Exception
            Log("error with " & Who & ": " & ex.ToString)
        Finally
            LeaveChat()
            If m_Account.Length > 0 Then m_State.UserData.LoggedOff(m_Account, CLng(m_Started.Elapsed.TotalSeconds))
            m_Client.Close()
            Log("disconnect " & Who)
        End Try
    End Sub

    Private Sub ReadMessages()
        Dim header(3) As Byte
        Do
            If Not ReadExactly(header) Then Exit Do
            If header(0) <> &HFF Then
                Log("bad frame from " & Who & ", closing")
                Exit Do
            End If
            Dim length As Integer = header(2) Or (CInt(header(3)) << 8)
            If length < 4 Then
                Log("bad frame length from " & Who & ", closing")
                Exit Do
            End If
            Dim payload(length - 5) As Byte
            If Not ReadExactly(payload) Then Exit Do
            Try
                HandleMessage(header(1), New PacketReader(payload))
            Catch ex As EndOfStreamException
                Log("message 0x" & header(1).ToString("X2") & " from " & Who & " too short, closing")
                Exit Do
            End Try
        Loop
    End Sub

    Private Function ReadExactly(ByVal buffer As Byte()) As Boolean
        Dim got As Integer = 0
        Do While got < buffer.Length
            Dim n As Integer = m_Stream.Read(buffer, got, buffer.Length - got)
            If n <= 0 Then Return False
            got += n
        Loop
        Return True
    End Function

    ''' <summary>
    ''' One message from the client. Chat messages need a logged-on account.
    ''' </summary>
    Private Sub HandleMessage(ByVal ID As Byte, ByVal r As PacketReader)
        Select Case ID
            Case BNCS_NULL
            Case BNCS_READUSERDATA, BNCS_WRITEUSERDATA, BNCS_PROFILE, BNCS_WARCRAFTGENERAL, BNCS_CLANMEMBERINFORMATION : OnProfileMessage(ID, r)
            Case BNCS_PING
                OnPing(r)
            Case BNCS_AUTH_INFO
                OnAuthInfo(r)
            Case BNCS_AUTH_CHECK
                OnAuthCheck(r)
            Case BNCS_LOGONRESPONSE2
                OnLogonResponse2(r)
            Case BNCS_CREATEACCOUNT2
                OnCreateAccount2(r)
            Case BNCS_AUTH_ACCOUNTCREATE
                OnAuthAccountCreate(r)
            Case BNCS_AUTH_ACCOUNTLOGON
                OnAuthAccountLogon(r)
            Case BNCS_AUTH_ACCOUNTLOGONPROOF
                OnAuthAccountLogonProof(r)
            Case BNCS_CHANGEPASSWORD
                OnChangePassword(r)
            Case BNCS_AUTH_ACCOUNTCHANGE
                OnAuthAccountChange(r)
            Case BNCS_AUTH_ACCOUNTCHANGEPROOF
                OnAuthAccountChangeProof(r)
            Case BNCS_RESETPASSWORD
                OnResetPassword(r)
            Case BNCS_SETEMAIL
                OnSetEMail(r)
            Case BNCS_CHANGEEMAIL
                OnChangeEMail(r)
            Case BNCS_QUERYREALMS2
                OnQueryRealms2()
            Case BNCS_LOGONREALMEX
                OnLogonRealmEx(r)
            Case BNCS_UDPPINGRESPONSE
                m_Udp = True
            Case BNCS_FRIENDSLIST
                OnFriendsList()
            Case BNCS_ENTERCHAT, BNCS_GETCHANNELLIST, BNCS_JOINCHANNEL, BNCS_CHATCOMMAND, BNCS_LEAVECHAT
                If m_Account.Length = 0 Then
                    Log("message 0x" & ID.ToString("X2") & " from " & m_Peer & " before log-on, ignored")
                    Exit Sub
                End If
                Select Case ID
                    Case BNCS_ENTERCHAT
                        OnEnterChat(r)
                    Case BNCS_GETCHANNELLIST
                        OnGetChannelList(r)
                    Case BNCS_JOINCHANNEL
                        OnJoinChannel(r)
                    Case BNCS_CHATCOMMAND
                        OnChatCommand(r)
                    Case BNCS_LEAVECHAT
                        LeaveChannel()
                End Select
            Case BNCS_GETICONDATA : OnGetIconData()
            Case BNCS_CHECKAD : OnCheckAd(r)
            Case BNCS_DISPLAYAD, BNCS_CLICKAD : OnAdSeen(ID, r)
            Case BNCS_READCOOKIE : OnReadCookie(r)
            Case Else
                Log("message 0x" & ID.ToString("X2") & " from " & Who & " not handled, ignored")
        End Select
    End Sub

    ''' <summary>Sends one message. A failed send closes the connection; its thread then cleans up.</summary>
    Public Sub Send(ByVal p As PacketWriter)
        Dim frame As Byte() = p.GetFrame
        SyncLock m_SendLock
            Try
                m_Stream.Write(frame, 0, frame.Length)
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is ObjectDisposedException
                m_Client.Close()
            End Try
        End SyncLock
    End Sub

    ''' <summary>Four ASCII letters of a product or platform code ('STAR' read big-endian).</summary>
    Public Shared Function CodeText(ByVal code As UInteger) As String
        Dim b As Byte() = BitConverter.GetBytes(code)
        Array.Reverse(b)
        Return Encoding.ASCII.GetString(b)
    End Function

    ' --- Log-on -------------------------------------------------------------------------------------

    ''' <summary>The echo of our 0x25 gives the user's ping (ms); any other cookie is ignored.</summary>
    Private Sub OnPing(ByVal r As PacketReader)
        Dim cookie As UInteger = r.ReadUInt32
        If m_PingSent Is Nothing OrElse cookie <> m_PingCookie Then Exit Sub
        SyncLock m_State.SyncRoot
            m_Ping = CUInt(m_PingSent.ElapsedMilliseconds)
        End SyncLock
        m_PingSent = Nothing
    End Sub

    ''' <summary>0x50: PING, then logon type, server token, UDP value, archive time and name, formula (and for SRP a 128-byte server signature, zeros here).</summary>
    Private Sub OnAuthInfo(ByVal r As PacketReader)
        r.ReadUInt32() ' protocol
        m_Platform = r.ReadUInt32
        m_Product = r.ReadUInt32
        Dim verByte As UInteger = r.ReadUInt32
        Log("auth info from " & m_Peer & ": " & CodeText(m_Platform) & " " & CodeText(m_Product) & " version byte 0x" & verByte.ToString("X2"))

        m_PingCookie = m_State.NextRandom
        m_PingSent = Stopwatch.StartNew
        Dim ping As New PacketWriter(BNCS_PING)
        ping.WriteUInt32(m_PingCookie)
        Send(ping)

        m_ServerToken = m_State.NextRandom
        Dim p As New PacketWriter(BNCS_AUTH_INFO)
        p.WriteUInt32(LogonType)
        p.WriteUInt32(m_ServerToken)
        p.WriteUInt32(m_State.NextRandom) ' UDP value
        p.WriteUInt64(CULng(DateTime.UtcNow.ToFileTimeUtc))
        p.WriteString("ver-IX86-" & m_State.NextRandom(8) & ".mpq")
        p.WriteString("A=" & m_State.NextRandom & " B=" & m_State.NextRandom & " C=" & m_State.NextRandom &
                      " 4 A=A^S B=B-C C=C^A A=A+B")
        If LogonType = 2 Then p.WriteBytes(New Byte(127) {})
        Send(p)
    End Sub

    ''' <summary>
    ''' The logon type offered in 0x50: 2 (SRP) for WAR3/W3XP, 0 (password hash) for every other product.
    ''' </summary>
    Private ReadOnly Property LogonType As UInteger
        Get
            Return If(CodeText(m_Product) = "WAR3" OrElse CodeText(m_Product) = "W3XP", 2UI, 0UI)
        End Get
    End Property

    ''' <summary>0x51: read and accepted; the version checksum and keys are not checked.</summary>
    Private Sub OnAuthCheck(ByVal r As PacketReader)
        m_ClientToken = r.ReadUInt32
        m_HaveClientToken = True
        Dim exeVersion As UInteger = r.ReadUInt32
        Dim checksum As UInteger = r.ReadUInt32
        Dim keyCount As UInteger = r.ReadUInt32
        r.ReadUInt32() ' spawn
        For i As UInteger = 1 To keyCount
            r.ReadBytes(36) ' length, product, public value, 0, 20-byte hash
        Next
        Dim exeInfo As String = r.ReadString
        Dim keyOwner As String = r.ReadString
        Log("auth check from " & m_Peer & ": version 0x" & exeVersion.ToString("X8") & ", checksum 0x" &
            checksum.ToString("X8") & ", " & keyCount & " key(s), owner " & keyOwner & ": accepted")
        Dim p As New PacketWriter(BNCS_AUTH_CHECK)
        p.WriteUInt32(0)
        p.WriteString(String.Empty)
        Send(p)
    End Sub

    ''' <summary>
    ''' Checks a double hash against the account's stored hash with this connection's tokens: our
    ''' server token and the client token of 0x51 (the one in the message when 0x51 was not sent).
    ''' </summary>
    Private Function PasswordMatches(ByVal Account As String, ByVal ClientToken As UInteger, ByVal Hash As Byte()) As Boolean
        Dim stored As Byte() = m_State.Accounts.GetHash(Account)
        If stored Is Nothing Then Return False
        Dim ct As UInteger = If(m_HaveClientToken, m_ClientToken, ClientToken)
        Return AccountStore.DoubleHash(ct, m_ServerToken, stored).SequenceEqual(Hash)
    End Function

    ''' <summary>0x3A: 0 ok, 1 no such account, 2 wrong password.</summary>
    Private Sub OnLogonResponse2(ByVal r As PacketReader)
        Dim clientToken As UInteger = r.ReadUInt32
        r.ReadUInt32() ' server token: ours is used
        Dim hash As Byte() = r.ReadBytes(20)
        Dim name As String = r.ReadString
        Dim account As String = m_State.Accounts.Find(name)
        Dim status As UInteger
        If account Is Nothing Then
            status = 1
        ElseIf Not PasswordMatches(account, clientToken, hash) Then
            status = 2
        Else
            status = 0
            m_Account = account
        End If
        Log("logon " & name & " from " & m_Peer & ": " & Choose(status + 1, "ok", "no such account", "wrong password"))
        Dim p As New PacketWriter(BNCS_LOGONRESPONSE2)
        p.WriteUInt32(status)
        Send(p)
        If status = 0 Then AskEMail()
    End Sub

    ''' <summary>0x3D: 0 created, 2 bad characters, 4 exists, 6 too short; suggestion "".</summary>
    Private Sub OnCreateAccount2(ByVal r As PacketReader)
        Dim hash As Byte() = r.ReadBytes(20)
        Dim name As String = r.ReadString
        Dim status As UInteger = m_State.Accounts.Create(name, hash)
        Log("create account " & name & " from " & m_Peer & ": " &
            If(status = AccountStore.CREATE_OK, "created", "refused (" & status & ")"))
        Dim p As New PacketWriter(BNCS_CREATEACCOUNT2)
        p.WriteUInt32(status)
        p.WriteString(String.Empty)
        Send(p)
    End Sub

    ''' <summary>0x31: 1 changed when the old password's double hash matches, else 0.</summary>
    Private Sub OnChangePassword(ByVal r As PacketReader)
        Dim clientToken As UInteger = r.ReadUInt32
        r.ReadUInt32() ' server token: ours is used
        Dim oldHash As Byte() = r.ReadBytes(20)
        Dim newHash As Byte() = r.ReadBytes(20)
        Dim name As String = r.ReadString
        Dim account As String = m_State.Accounts.Find(name)
        Dim changed As Boolean = account IsNot Nothing AndAlso PasswordMatches(account, clientToken, oldHash) AndAlso
                                 m_State.Accounts.SetHash(account, newHash)
        Log("change password " & name & " from " & m_Peer & ": " & If(changed, "changed", "failed"))
        Dim p As New PacketWriter(BNCS_CHANGEPASSWORD)
        p.WriteUInt32(If(changed, 1UI, 0UI))
        Send(p)
    End Sub

    ''' <summary>0x52: 0 created, 4 exists, 7 bad characters (or too short).</summary>
    Private Sub OnAuthAccountCreate(ByVal r As PacketReader)
        Dim salt As Byte() = r.ReadBytes(32)
        Dim verifier As Byte() = r.ReadBytes(32)
        Dim name As String = r.ReadString
        Dim status As UInteger = m_State.Accounts.Create(name, Nothing, {salt, verifier})
        If status <> AccountStore.CREATE_OK AndAlso status <> AccountStore.CREATE_EXISTS Then status = 7
        Log("create SRP account " & name & " from " & m_Peer & ": " & If(status = 0, "created", "refused (" & status & ")"))
        Dim p As New PacketWriter(BNCS_AUTH_ACCOUNTCREATE)
        p.WriteUInt32(status)
        Send(p)
    End Sub

    ''' <summary>0x53: A and the name; 0 with salt and B, or 1 when the account has no SRP verifier.</summary>
    Private Sub OnAuthAccountLogon(ByVal r As PacketReader)
        Dim clientKey As Byte() = r.ReadBytes(32)
        Dim name As String = r.ReadString
        m_SrpAccount = m_State.Accounts.Find(name)
        Dim srp As Byte()() = If(m_SrpAccount Is Nothing, Nothing, m_State.Accounts.GetSrp(m_SrpAccount))
        m_Srp = If(srp Is Nothing, Nothing, New SrpSession(name, srp(0), srp(1), clientKey))
        Log("SRP logon " & name & " from " & m_Peer & ": " & If(m_Srp Is Nothing, "no such account", "proof asked"))
        Dim p As New PacketWriter(BNCS_AUTH_ACCOUNTLOGON)
        p.WriteUInt32(If(m_Srp Is Nothing, 1UI, 0UI))
        p.WriteBytes(If(m_Srp Is Nothing, New Byte(31) {}, srp(0)))
        p.WriteBytes(If(m_Srp Is Nothing, New Byte(31) {}, m_Srp.ServerKey))
        Send(p)
    End Sub

    ''' <summary>0x54: M1; 0 and M2 when it proves the password, else 2 (wrong password).</summary>
    Private Sub OnAuthAccountLogonProof(ByVal r As PacketReader)
        Dim m1 As Byte() = r.ReadBytes(20)
        Dim m2 As Byte() = If(m_Srp Is Nothing, Nothing, m_Srp.Check(m1))
        If m2 IsNot Nothing Then m_Account = m_SrpAccount
        Log("SRP proof from " & Who & ": " & If(m2 Is Nothing, "wrong password", "ok"))
        m_Srp = Nothing
        Dim p As New PacketWriter(BNCS_AUTH_ACCOUNTLOGONPROOF)
        p.WriteUInt32(If(m2 Is Nothing, 2UI, 0UI))
        p.WriteBytes(If(m2, New Byte(19) {}))
        p.WriteString(String.Empty)
        Send(p)
        If m2 IsNot Nothing Then AskEMail()
    End Sub
End Class
