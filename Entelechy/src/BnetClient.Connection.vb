Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' The Battle.net (BNCS) connection of a client: connecting (directly or through the profile's proxy), the version
''' check, the keys, the account log-on, entering chat, and the chat itself. Reading runs on its own thread and hands
''' each packet over to the UI thread.
''' </summary>
Partial Public Class BnetClient

    ' Status values, the index of the tab icon in frmMain.imlStatus.
    Public Const STATUS_OFFLINE As Integer = 0
    Public Const STATUS_DISCONNECTED As Integer = 1
    Public Const STATUS_CONNECTING As Integer = 2
    Public Const STATUS_AUTHENTICATING As Integer = 3
    Public Const STATUS_LOGGINGON As Integer = 4
    Public Const STATUS_ENTERING As Integer = 5
    Public Const STATUS_ONLINE As Integer = 6
    Public Const STATUS_UNREAD As Integer = 7

    ' The longest chat line the server takes, in bytes.
    Private Const MAX_LINE As Integer = 223
    ' The version check's seeds, picked by the digit in the archive name (ver-IX86-N.mpq).
    Private Shared ReadOnly VersionSeeds() As UInteger = {&HE7F4CB62UI, &HF6A14FFCUI, &HAA5504AFUI, &H871FCDC2UI, &H11BF6A18UI, &HC57292E6UI, &H7927D27EUI, &H2FEC8733UI}

    Private Client As TcpClient
    Private Stream As NetworkStream
    Private Reader As Threading.Thread
    Private UserClosed As Boolean
    Private ClientToken As UInteger
    Private ServerToken As UInteger
    Private LogonType As UInteger
    Private SrpLogon As SRP
    Private ConnectedAt As Integer
    Private ReadOnly SendQueue As New Queue(Of String)
    Private NextSend As Date = Date.MinValue
    Private WithEvents tmrSend As New Windows.Forms.Timer With {.Interval = 50}
    Private WithEvents tmrKeepAlive As New Windows.Forms.Timer With {.Interval = 480000}

    Private Delegate Sub PacketCallback(ByVal Data As Byte())

    ''' <summary>The text encoding of chat lines: UTF-8 or Latin-1, as the profile says.</summary>
    Private ReadOnly Property ChatEncoding As Encoding
        Get
            Return Encoding.GetEncoding(If(_Config.UTF8, UTF_8, LATIN_1))
        End Get
    End Property

    ''' <summary>Opens the connection from any state: an open one is closed first.</summary>
    Public Sub BNCS_Connect()
        Reader = Nothing ' the reader of a connection closed here reports nothing
        If Client IsNot Nothing Then CloseSocket()
        UserClosed = False
        _Channel = String.Empty
        BNetData.UniqueName = String.Empty
        lvUsers.Items.Clear()
        SetStatus(STATUS_CONNECTING)
        Dim Host As String = _Config.Server
        Dim Port As Integer = 6112
        If Host.Contains(":") Then
            Port = CInt(Host.Substring(Host.LastIndexOf(":"c) + 1))
            Host = Host.Substring(0, Host.LastIndexOf(":"c))
        End If
        gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Connecting to " & Host & ":" & Port & If(_Config.Proxy.Use, " through the " & _Config.Proxy.Ver.ToString & " proxy " & _Config.Proxy.IP.ToString & ":" & _Config.Proxy.Port, "") & "...")
        Reader = New Threading.Thread(Sub() ConnectAndRead(Host, Port))
        Reader.IsBackground = True
        Reader.Start()
    End Sub

    ''' <summary>Closes the connection. Reconnect: let the profile's reconnect countdown start, as after a drop.</summary>
    Public Sub BNCS_Disconnect(ByVal Reconnect As Boolean)
        UserClosed = Not Reconnect
        gChat.EndReconnect(False)
        If Client Is Nothing Then
            SetStatus(STATUS_OFFLINE)
            Exit Sub
        End If
        CloseSocket()
        Dropped("Disconnected.")
    End Sub

    Public Sub Terminate()
        UserClosed = True
        gChat.EndReconnect(False)
        CloseSocket()
        tmrSend.Stop()
        tmrKeepAlive.Stop()
    End Sub

    Private Sub CloseSocket()
        Dim c As TcpClient = Client
        Client = Nothing
        Stream = Nothing
        If c IsNot Nothing Then c.Close()
        CloseRealm()
        tmrKeepAlive.Stop()
        SendQueue.Clear()
    End Sub

    Private Sub SetStatus(ByVal Value As Integer)
        _Status = Value
    End Sub

    ''' <summary>Marks the waiting lines read (the tab is being looked at).</summary>
    Public Sub ReadMessages()
        If _Status = STATUS_UNREAD Then _Status = STATUS_ONLINE
    End Sub

#Region "Socket"

    Private Sub ConnectAndRead(ByVal Host As String, ByVal Port As Integer)
        Dim c As New TcpClient
        Try
            If _Config.Proxy.Use Then
                c.Connect(_Config.Proxy.IP, _Config.Proxy.Port)
                ProxyHandshake(c.GetStream, Host, Port)
            Else
                c.Connect(Host, Port)
            End If
            Client = c
            Stream = c.GetStream
            Stream.WriteByte(1) ' protocol byte: chat
            BeginInvoke(New MethodInvoker(AddressOf SendAuthInfo))
            Dim Header(3) As Byte
            Do
                ReadExactly(c.GetStream, Header, 4)
                Dim Length As Integer = BitConverter.ToUInt16(Header, 2)
                Dim Data(Math.Max(Length, 4) - 1) As Byte
                Array.Copy(Header, Data, 4)
                If Length > 4 Then ReadExactly(c.GetStream, Data, Length - 4, 4)
                BeginInvoke(New PacketCallback(AddressOf HandlePacket), Data)
            Loop
        Catch ex As Exception
            If Reader Is Threading.Thread.CurrentThread AndAlso (Client Is c OrElse Client Is Nothing AndAlso Not UserClosed) Then
                NoteLost(ex)
                If IsHandleCreated Then BeginInvoke(New Action(Of String)(AddressOf Lost), ex.Message)
            End If
        End Try
    End Sub

    Private Shared Sub ReadExactly(ByVal s As IO.Stream, ByVal Buffer As Byte(), ByVal Count As Integer, Optional ByVal Offset As Integer = 0)
        Dim Done As Integer = 0
        Do While Done < Count
            Dim n As Integer = s.Read(Buffer, Offset + Done, Count - Done)
            If n <= 0 Then Throw New IO.IOException("The server closed the connection.")
            Done += n
        Loop
    End Sub

    ''' <summary>Opens the tunnel to Host:Port through the profile's HTTP, SOCKS4 or SOCKS5 proxy.</summary>
    Private Sub ProxyHandshake(ByVal s As NetworkStream, ByVal Host As String, ByVal Port As Integer)
        Dim Target As Net.IPAddress = Net.Dns.GetHostAddresses(Host).First(Function(a) a.AddressFamily = AddressFamily.InterNetwork)
        Dim PortBytes() As Byte = {CByte(Port >> 8), CByte(Port And 255)}
        Select Case _Config.Proxy.Ver
            Case ProxyType.SOCKS4
                Dim Request As New List(Of Byte)({4, 1})
                Request.AddRange(PortBytes)
                Request.AddRange(Target.GetAddressBytes)
                Request.AddRange(Encoding.ASCII.GetBytes(_Config.Proxy.User))
                Request.Add(0)
                s.Write(Request.ToArray, 0, Request.Count)
                Dim Reply(7) As Byte
                ReadExactly(s, Reply, 8)
                If Reply(1) <> 90 Then Throw New IO.IOException("The SOCKS4 proxy refused the connection (" & Reply(1) & ").")
            Case ProxyType.SOCKS5
                s.Write({5, 2, 0, 2}, 0, 4)
                Dim Method(1) As Byte
                ReadExactly(s, Method, 2)
                If Method(1) = 2 Then
                    Dim Login As New List(Of Byte)({1, CByte(_Config.Proxy.User.Length)})
                    Login.AddRange(Encoding.ASCII.GetBytes(_Config.Proxy.User))
                    Login.Add(CByte(_Config.Proxy.Pass.Length))
                    Login.AddRange(Encoding.ASCII.GetBytes(_Config.Proxy.Pass))
                    s.Write(Login.ToArray, 0, Login.Count)
                    ReadExactly(s, Method, 2)
                    If Method(1) <> 0 Then Throw New IO.IOException("The SOCKS5 proxy refused the user name or password.")
                ElseIf Method(1) <> 0 Then
                    Throw New IO.IOException("The SOCKS5 proxy accepts none of our log-on methods.")
                End If
                Dim Request As New List(Of Byte)({5, 1, 0, 1})
                Request.AddRange(Target.GetAddressBytes)
                Request.AddRange(PortBytes)
                s.Write(Request.ToArray, 0, Request.Count)
                Dim Reply(9) As Byte
                ReadExactly(s, Reply, 10)
                If Reply(1) <> 0 Then Throw New IO.IOException("The SOCKS5 proxy refused the connection (" & Reply(1) & ").")
            Case Else
                Dim Request() As Byte = Encoding.ASCII.GetBytes("CONNECT " & Target.ToString & ":" & Port & " HTTP/1.0" & vbCrLf & "User-agent: " & UserAgent & vbCrLf & vbCrLf)
                s.Write(Request, 0, Request.Length)
                Dim Answer As New StringBuilder
                Do Until Answer.ToString.Contains(vbCrLf & vbCrLf)
                    Dim b As Integer = s.ReadByte
                    If b < 0 Then Throw New IO.IOException("The HTTP proxy closed the connection.")
                    Answer.Append(ChrW(b))
                Loop
                If Not Answer.ToString.Split(" "c)(1).StartsWith("200") Then Throw New IO.IOException("The HTTP proxy refused the connection: " & Answer.ToString.Split(CChar(vbCr))(0))
        End Select
    End Sub

    Private Sub Send(ByVal Packet As BNCSPacket)
        If Stream Is Nothing Then Exit Sub
        Try
            Dim Data() As Byte = Packet.GetData
            Stream.Write(Data, 0, Data.Length)
        Catch ex As Exception
            NoteLost(ex)
            Lost(ex.Message)
        Finally
            Packet.Dispose()
        End Try
    End Sub

    ''' <summary>The connection broke (not by the user).</summary>
    Private Sub Lost(ByVal Reason As String)
        If Client Is Nothing AndAlso _Status < STATUS_CONNECTING Then Exit Sub
        CloseSocket()
        gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "Connection lost: " & Reason)
        Dropped("Connection lost.")
    End Sub

    ''' <summary>After any end of the connection: offline, and the reconnect countdown when it is on.</summary>
    Private Sub Dropped(ByVal Message As String)
        _Channel = String.Empty
        lvUsers.Items.Clear()
        HideAd()
        SetStatus(STATUS_DISCONNECTED)
        If UserClosed Then
            gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, Message)
        ElseIf _Config.AutoReconnect Then
            gChat.ReconnectAlert(Message, ReconnectWait())
        End If
    End Sub

    Private Sub gChat_ReconnectResult(ByVal sender As Object, ByVal e As Boolean) Handles gChat.ReconnectResult
        If e Then BNCS_Connect()
    End Sub

    Private Sub tmrKeepAlive_Tick(sender As Object, e As EventArgs) Handles tmrKeepAlive.Tick
        Send(New BNCSPacket(BNCS_NULL))
    End Sub

#End Region

#Region "Log-on"

    Private Sub SendAuthInfo()
        If Stream Is Nothing Then Exit Sub
        SetStatus(STATUS_AUTHENTICATING)
        ConnectedAt = Environment.TickCount
        Dim p As New BNCSPacket(BNCS_AUTH_INFO)
        p.InsertUInt32(0)
        p.InsertUInt32(GameArch.IX86)
        p.InsertUInt32(_Config.Account.Client.Product)
        p.InsertUInt32(_Config.VerByte)
        p.InsertUInt32(0)
        p.InsertByteArray(CType(Client.Client.LocalEndPoint, Net.IPEndPoint).Address.MapToIPv4.GetAddressBytes)
        p.InsertUInt32(CUInt(CInt(-TimeZoneInfo.Local.GetUtcOffset(Now).TotalMinutes) And &HFFFFFFFFL))
        p.InsertUInt32(CUInt(Globalization.CultureInfo.CurrentCulture.LCID))
        p.InsertUInt32(CUInt(Globalization.CultureInfo.CurrentUICulture.LCID))
        p.InsertCString(Globalization.RegionInfo.CurrentRegion.ThreeLetterISORegionName)
        p.InsertCString(Globalization.RegionInfo.CurrentRegion.EnglishName)
        Send(p)
    End Sub

    ''' <summary>The files the version check hashes, per product, in Config.HashPath\PRODUCT\.</summary>
    Private Function HashFiles() As String()
        Select Case _Config.Account.Client.Product
            Case GameType.STAR, GameType.SEXP, GameType.SSHR, GameType.JSTR
                Return {"Starcraft.exe", "Storm.dll", "Battle.snp"}
            Case GameType.W2BN
                Return {"Warcraft II BNE.exe", "Storm.dll", "Battle.snp"}
            Case GameType.DRTL, GameType.DSHR
                Return {"Diablo.exe", "Storm.dll", "Battle.snp"}
            Case GameType.D2DV, GameType.D2XP
                Return {"Game.exe", "Bnclient.dll", "D2Client.dll"}
            Case GameType.WAR3, GameType.W3XP
                Return {"war3.exe", "Storm.dll", "game.dll"}
            Case Else
                Return New String() {}
        End Select
    End Function

    ''' <summary>
    ''' The version check: the server's formula (A=n B=n C=n 4 A=A^S …) run over every 32-bit word of each file,
    ''' padded to 1 KB with 0xFF, 0xFE, …; A starts XORed with the seed the archive number picks. Gives C.
    ''' </summary>
    Public Shared Function CheckRevision(ByVal Formula As String, ByVal ArchiveNumber As Integer, ByVal Files() As String) As UInteger
        Dim v As New Dictionary(Of Char, UInteger)
        Dim Ops As New List(Of String)
        For Each Token As String In Formula.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Token.Length > 2 AndAlso Token(1) = "="c AndAlso Char.IsDigit(Token(2)) Then
                v(Token(0)) = UInteger.Parse(Token.Substring(2))
            ElseIf Token.Length = 5 AndAlso Token(1) = "="c Then
                Ops.Add(Token)
            End If
        Next
        v("A"c) = v("A"c) Xor VersionSeeds(ArchiveNumber)
        For Each File As String In Files
            Dim Data() As Byte = My.Computer.FileSystem.ReadAllBytes(File)
            Dim Padded((((Data.Length + 1023) \ 1024) * 1024) - 1) As Byte
            Array.Copy(Data, Padded, Data.Length)
            Dim Pad As Byte = &HFF
            For i As Integer = Data.Length To Padded.Length - 1
                Padded(i) = Pad
                Pad = CByte((Pad - 1) And &HFF)
            Next
            For i As Integer = 0 To Padded.Length - 4 Step 4
                v("S"c) = BitConverter.ToUInt32(Padded, i)
                For Each Op As String In Ops
                    Dim x As UInteger = v(Op(2)), y As UInteger = v(Op(4))
                    Select Case Op(3)
                        Case "+"c : v(Op(0)) = CUInt((CULng(x) + y) And &HFFFFFFFFUL)
                        Case "-"c : v(Op(0)) = CUInt((CULng(x) - y) And &HFFFFFFFFUL)
                        Case "^"c : v(Op(0)) = x Xor y
                        Case "*"c : v(Op(0)) = CUInt((CULng(x) * y) And &HFFFFFFFFUL)
                    End Select
                Next
            Next
        Next
        Return v("C"c)
    End Function

    ''' <summary>The hash AUTH_CHECK sends for a 13- or 16-character key.</summary>
    Public Shared Function HashKey(ByVal Key As ProductKey, ByVal ClientToken As UInteger, ByVal ServerToken As UInteger) As Byte()
        Using ms As New IO.MemoryStream, bw As New IO.BinaryWriter(ms)
            bw.Write(ClientToken)
            bw.Write(ServerToken)
            bw.Write(Key.ProductVal)
            bw.Write(Key.PublicVal)
            bw.Write(0UI)
            bw.Write(Key.PrivateVal)
            Return XSHA.CalculateHash(ms.ToArray)
        End Using
    End Function

    Private Function KeysOfProduct() As ProductKey()
        Select Case _Config.Account.Client.Product
            Case GameType.D2XP, GameType.W3XP
                Return {_Config.Account.Client.CDKey, _Config.Account.Client.EXPKey}
            Case GameType.STAR, GameType.SEXP, GameType.JSTR, GameType.W2BN, GameType.D2DV, GameType.WAR3
                Return {_Config.Account.Client.CDKey}
            Case Else
                Return New ProductKey() {}
        End Select
    End Function

    Private Sub OnAuthInfo(ByVal r As BNCSReader)
        LogonType = r.ReadUInt32
        ServerToken = r.ReadUInt32
        r.ReadUInt32()
        r.ReadUInt64()
        Dim Archive As String = r.ReadCString
        Dim Formula As String = r.ReadCString
        ClientToken = CUInt(Environment.TickCount And &H7FFFFFFF)
        Dim Folder As String = _Config.HashPath & If(_Config.HashPath.EndsWith("\"), "", "\") & _Config.Account.Client.Product.ToString & "\"
        Dim Files As New List(Of String)
        For Each f As String In HashFiles()
            If Not My.Computer.FileSystem.FileExists(Folder & f) Then
                gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "Version check: " & Folder & f & " is missing. Put the game's files in " & Folder & ".")
                BNCS_Disconnect(False)
                Exit Sub
            End If
            Files.Add(Folder & f)
        Next
        Dim Number As Integer = 0
        Dim m = System.Text.RegularExpressions.Regex.Match(Archive, "ver-IX86-(\d)\.mpq", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then Number = CInt(m.Groups(1).Value)
        Dim Checksum As UInteger = CheckRevision(Formula, Number, Files.ToArray)
        Dim ExeVersion As UInteger = 0
        Dim ExeInfo As String = String.Empty
        If Files.Count > 0 Then
            Dim fvi = FileVersionInfo.GetVersionInfo(Files(0))
            ExeVersion = CUInt(((fvi.FileMajorPart And 255) << 24) Or ((fvi.FileMinorPart And 255) << 16) Or ((fvi.FileBuildPart And 255) << 8) Or (fvi.FilePrivatePart And 255))
            Dim fi = My.Computer.FileSystem.GetFileInfo(Files(0))
            ExeInfo = fi.Name & " " & fi.LastWriteTime.ToString("MM/dd/yy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & " " & fi.Length
        End If
        If Not _Config.Account.Client.UDPPlug Then SendUdpPingResponse()
        Dim Keys() As ProductKey = KeysOfProduct()
        Dim p As New BNCSPacket(BNCS_AUTH_CHECK)
        p.InsertUInt32(ClientToken)
        p.InsertUInt32(ExeVersion)
        p.InsertUInt32(Checksum)
        p.InsertUInt32(CUInt(Keys.Length))
        p.InsertUInt32(If(_Config.Account.Client.Spawn, 1UI, 0UI))
        For Each k As ProductKey In Keys
            Dim Hash() As Byte
            Dim KeyLength As UInteger
            If k.PrivateVal26 IsNot Nothing Then
                KeyLength = 26
                Using ms As New IO.MemoryStream, bw As New IO.BinaryWriter(ms)
                    bw.Write(ClientToken) : bw.Write(ServerToken) : bw.Write(k.ProductVal) : bw.Write(k.PublicVal) : bw.Write(k.PrivateVal26)
                    Hash = New Security.Cryptography.SHA1Managed().ComputeHash(ms.ToArray)
                End Using
            Else
                KeyLength = If(k.ProductVal = 1 OrElse k.ProductVal = 2 OrElse k.ProductVal = &H17, 13UI, 16UI)
                Hash = HashKey(k, ClientToken, ServerToken)
            End If
            p.InsertUInt32(KeyLength)
            p.InsertUInt32(k.ProductVal)
            p.InsertUInt32(k.PublicVal)
            p.InsertUInt32(0)
            p.InsertByteArray(Hash)
        Next
        p.InsertCString(ExeInfo)
        p.InsertCString(_Config.Account.Username)
        Send(p)
    End Sub

    Private Sub OnAuthCheck(ByVal r As BNCSReader)
        Dim Result As UInteger = r.ReadUInt32
        Dim Info As String = r.ReadCString
        Select Case Result
            Case 0
                gChat.AddChat(GeckoChat.ChatType.ServiceSuccess, My.Resources.PROTOCOL_BNCS, "Version and keys accepted.")
                Logon(_Config.Account.Password)
            Case Else
                Dim Reasons As New Dictionary(Of UInteger, String) From {
                    {&H100UI, "Old game version"}, {&H101UI, "Invalid game version"}, {&H102UI, "Game version must be downgraded"},
                    {&H200UI, "Invalid CD key"}, {&H201UI, "CD key in use"}, {&H202UI, "Banned CD key"}, {&H203UI, "CD key for another product"},
                    {&H210UI, "Invalid expansion key"}, {&H211UI, "Expansion key in use"}, {&H212UI, "Banned expansion key"}, {&H213UI, "Expansion key for another product"}}
                Dim Reason As String = If(Reasons.ContainsKey(Result), Reasons(Result), "Refused (0x" & Hex(Result) & ")")
                If Result = &H201UI OrElse Result = &H211UI Then Reason &= " by " & Info Else If Info.Length > 0 Then Reason &= ": " & Info
                gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, Reason & ".")
                BNCS_Disconnect(False)
        End Select
    End Sub

    ''' <summary>Logs the account on (or, when asked for, requests a password reset instead).</summary>
    Private Sub Logon(ByVal Password As String)
        If _Config.Account.Change.PassReset Then
            _Config.Account.Change.PassReset = False
            Dim r As New BNCSPacket(BNCS_RESETPASSWORD)
            r.InsertCString(_Config.Account.Username)
            r.InsertCString(_Config.Account.EMail)
            Send(r)
            gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Password reset requested for " & _Config.Account.Username & " (" & _Config.Account.EMail & ").")
            BNCS_Disconnect(False)
            Exit Sub
        End If
        SetStatus(STATUS_LOGGINGON)
        If SendChanges() Then Exit Sub
        If LogonType = 2 Then
            SrpLogon = New SRP(_Config.Account.Username, Password)
            Dim a As New BNCSPacket(BNCS_AUTH_ACCOUNTLOGON)
            a.InsertByteArray(SrpLogon.PublicKey)
            a.InsertCString(_Config.Account.Username)
            Send(a)
            Exit Sub
        End If
        Dim p As New BNCSPacket(BNCS_LOGONRESPONSE2)
        p.InsertUInt32(ClientToken)
        p.InsertUInt32(ServerToken)
        p.InsertByteArray(XSHA.DoubleHashPassword(Password, ClientToken, ServerToken))
        p.InsertCString(_Config.Account.Username)
        Send(p)
    End Sub

    Private Sub OnLogonResponse2(ByVal r As BNCSReader)
        Dim Result As UInteger = r.ReadUInt32
        Select Case Result
            Case 0
                gChat.AddChat(GeckoChat.ChatType.ServiceSuccess, My.Resources.PROTOCOL_BNCS, "Logged on as " & _Config.Account.Username & ".")
                EnterChat()
            Case 1
                gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The account " & _Config.Account.Username & " does not exist.", 10, _Config.Account.Username, _Config.Account.Password, String.Empty)
            Case 2
                gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "Wrong password for " & _Config.Account.Username & ".", 21, _Config.Account.Username, _Config.Account.Password, String.Empty)
            Case Else
                Dim Why As String = String.Empty
                Try
                    Why = r.ReadCString
                Catch
                End Try
                gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The account " & _Config.Account.Username & " is closed" & If(Why.Length > 0, ": " & Why, "") & ".", 22, _Config.Account.Username, _Config.Account.Password, String.Empty)
        End Select
    End Sub

    ''' <summary>0x53: the salt and B, answered with M1 in 0x54.</summary>
    Private Sub OnAuthAccountLogon(ByVal r As BNCSReader)
        Select Case r.ReadUInt32
            Case 0
                Dim Salt() As Byte = r.ReadByteArray(32)
                Dim p As New BNCSPacket(BNCS_AUTH_ACCOUNTLOGONPROOF)
                p.InsertByteArray(SrpLogon.Proof(Salt, r.ReadByteArray(32)))
                Send(p)
            Case 1
                gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The account " & _Config.Account.Username & " does not exist.", 20, _Config.Account.Username, _Config.Account.Password, String.Empty)
            Case Else
                gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The account " & _Config.Account.Username & " must be upgraded before it can log on.")
                BNCS_Disconnect(False)
        End Select
    End Sub

    ''' <summary>0x54: the server's M2 proves it knows the verifier; then as after 0x3A.</summary>
    Private Sub OnAuthAccountLogonProof(ByVal r As BNCSReader)
        Dim Result As UInteger = r.ReadUInt32
        Dim M2() As Byte = r.ReadByteArray(20)
        Select Case Result
            Case 0, &HE
                If Not SrpLogon.CheckServerProof(M2) Then
                    gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The server's password proof is wrong.")
                    BNCS_Disconnect(False)
                    Exit Sub
                End If
                gChat.AddChat(GeckoChat.ChatType.ServiceSuccess, My.Resources.PROTOCOL_BNCS, "Logged on as " & _Config.Account.Username & ".")
                If Result = &HE Then OnSetEmail()
                EnterChat()
            Case 2
                gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "Wrong password for " & _Config.Account.Username & ".", 50, _Config.Account.Username, _Config.Account.Password, String.Empty)
            Case Else
                gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The account " & _Config.Account.Username & " was refused: " & r.ReadCString, 51, _Config.Account.Username, _Config.Account.Password, String.Empty)
        End Select
    End Sub

    Private Sub OnCreateAccount2(ByVal r As BNCSReader)
        Dim Result As UInteger = r.ReadUInt32
        Select Case Result
            Case 0
                gChat.AddChat(GeckoChat.ChatType.ServiceSuccess, My.Resources.PROTOCOL_BNCS, "Account " & _Config.Account.Username & " created.")
                Logon(_Config.Account.Password)
            Case Else
                Dim Reasons As New Dictionary(Of UInteger, String) From {{2UI, "contains characters that are not allowed"}, {3UI, "contains a banned word"}, {4UI, "already exists"}, {6UI, "is too short"}, {7UI, "contains characters that are not allowed"}}
                gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The account " & _Config.Account.Username & " could not be created: it " & If(Reasons.ContainsKey(Result), Reasons(Result), "was refused (" & Result & ")") & ".", 31, _Config.Account.Username, _Config.Account.Password, String.Empty)
        End Select
    End Sub

    ''' <summary>What the user chose at the bad-logon prompt.</summary>
    Private Sub gChat_BadPassResult(ByVal sender As Object, ByVal e As GeckoChat.BadPassEventArgs) Handles gChat.BadPassResult
        If Stream Is Nothing Then Exit Sub
        If Not String.IsNullOrEmpty(e.Username) AndAlso e.Username <> _Config.Account.Username Then
            _Config.Account.Username = e.Username
            SaveSettings(Index, _Config)
        End If
        Select Case e.Response
            Case 1
                If LogonType = 2 Then
                    Dim Salt() As Byte = SRP.NewSalt
                    Dim c As New BNCSPacket(BNCS_AUTH_ACCOUNTCREATE)
                    c.InsertByteArray(Salt)
                    c.InsertByteArray(New SRP(_Config.Account.Username, _Config.Account.Password).Verifier(Salt))
                    c.InsertCString(_Config.Account.Username)
                    Send(c)
                    Exit Sub
                End If
                Dim p As New BNCSPacket(BNCS_CREATEACCOUNT2)
                p.InsertByteArray(XSHA.HashPassword(_Config.Account.Password))
                p.InsertCString(_Config.Account.Username)
                Send(p)
            Case 2
                _Config.Account.Change.PassReset = True
                Logon(_Config.Account.Password)
            Case 3
                If Not String.IsNullOrEmpty(e.OldPassword) Then _Config.Account.Password = e.OldPassword
                SaveSettings(Index, _Config)
                Logon(_Config.Account.Password)
            Case 5
                ChangePassword(e.OldPassword, e.Password)
            Case 4
                BNCS_Disconnect(False)
        End Select
    End Sub

    Private Sub OnChangePassword(ByVal r As BNCSReader)
        PasswordChanged(r.ReadUInt32 = 1, String.Empty)
    End Sub

    Private Sub EnterChat()
        If JoinRealm() Then Exit Sub
        SetStatus(STATUS_ENTERING)
        Dim p As New BNCSPacket(BNCS_ENTERCHAT)
        p.InsertCString(_Config.Account.Username)
        p.InsertCString(If(RealmStat.Length > 0, RealmStat, If(_Config.Account.Client.Product = GameType.DRTL OrElse _Config.Account.Client.Product = GameType.DSHR, _Config.Account.StatString, String.Empty)))
        Send(p)
    End Sub

    Private Sub OnEnterChat(ByVal r As BNCSReader)
        BNetData.UniqueName = r.ReadCString
        gChat.AddChat(GeckoChat.ChatType.ServiceSuccess, My.Resources.PROTOCOL_BNCS, "Entered chat as " & BNetData.UniqueName & ".")
        ShowAccountInfo()
        Dim l As New BNCSPacket(BNCS_GETCHANNELLIST)
        l.InsertUInt32(_Config.Account.Client.Product)
        Send(l)
        Dim j As New BNCSPacket(BNCS_JOINCHANNEL)
        j.InsertUInt32(1)
        j.InsertCString(If(String.IsNullOrEmpty(_Config.Account.HomeChannel), GameStringToName(_Config.Account.Client.Product.ToString), _Config.Account.HomeChannel))
        Send(j)
        Send(New BNCSPacket(BNCS_FRIENDSLIST))
        RequestFiles()
        tmrKeepAlive.Start()
        tmrIdle.Start()
        LastIdle = Now
    End Sub

#End Region

#Region "Packets"

    Private Sub HandlePacket(ByVal Data As Byte())
        If Stream Is Nothing Then Exit Sub
        Dim r As New BNCSReader(Data)
        Try
            Select Case r.PacketID
                Case BNCS_PING
                    Dim Cookie As UInteger = r.ReadUInt32
                    Select Case _Config.PingSpoof
                        Case 0 : SendPing(Cookie)
                        Case 1 : SendPing(0)
                        Case 2 ' no answer
                        Case 3 : AnswerPingLater(Cookie, 1000)
                        Case Else : AnswerPingLater(Cookie, CInt(Math.Min(_Config.PingSpoof, 60000UI)))
                    End Select
                Case BNCS_AUTH_INFO : OnAuthInfo(r)
                Case BNCS_AUTH_CHECK : OnAuthCheck(r)
                Case BNCS_LOGONRESPONSE2 : OnLogonResponse2(r)
                Case BNCS_READUSERDATA : OnReadUserData(r)
                Case BNCS_PROFILE, BNCS_CLANMEMBERINFORMATION : Answered(r.ReadUInt32, r)
                Case BNCS_WARCRAFTGENERAL : OnWarcraftGeneral(Data)
                Case BNCS_CREATEACCOUNT2, BNCS_AUTH_ACCOUNTCREATE : OnCreateAccount2(r)
                Case BNCS_AUTH_ACCOUNTLOGON : OnAuthAccountLogon(r)
                Case BNCS_AUTH_ACCOUNTLOGONPROOF : OnAuthAccountLogonProof(r)
                Case BNCS_CHANGEPASSWORD : OnChangePassword(r)
                Case BNCS_AUTH_ACCOUNTCHANGE : OnAuthAccountChange(r)
                Case BNCS_QUERYREALMS2 : OnQueryRealms2(r)
                Case BNCS_LOGONREALMEX : OnLogonRealmEx(r)
                Case BNCS_AUTH_ACCOUNTCHANGEPROOF : OnAuthAccountChangeProof(r)
                Case BNCS_ENTERCHAT : OnEnterChat(r)
                Case BNCS_CHATEVENT : OnChatEvent(r)
                Case BNCS_SETEMAIL : OnSetEmail()
                Case BNCS_GETICONDATA : OnIconData(r)
                Case BNCS_CHECKAD : OnCheckAd(r)
                Case BNCS_WRITECOOKIE : OnWriteCookie(r)
                Case BNCS_READCOOKIE : OnReadCookie(r)
                Case BNCS_FRIENDSLIST : OnFriendsList(r)
                Case BNCS_FRIENDSUPDATE : OnFriendsUpdate(r)
                Case BNCS_FRIENDSADD : OnFriendsAdd(r)
                Case BNCS_FRIENDSREMOVE : OnFriendsRemove(r)
                Case BNCS_FRIENDSPOSITION : OnFriendsPosition(r)
            End Select
        Catch ex As IO.EndOfStreamException
            gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "Packet 0x" & Hex(r.PacketID) & " was too short.")
        End Try
    End Sub

    ''' <summary>The server asks for an e-mail address (0x59, or 0x54 status &amp;HE).</summary>
    Private Sub OnSetEmail()
        If Not String.IsNullOrEmpty(_Config.Account.EMail) Then
            Dim p As New BNCSPacket(BNCS_SETEMAIL)
            p.InsertCString(_Config.Account.EMail)
            Send(p)
        Else
            gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "The server asks for an e-mail address for this account: Profile > Account > Change e-mail.")
        End If
    End Sub

    Private Sub SendPing(ByVal Cookie As UInteger)
        Dim p As New BNCSPacket(BNCS_PING)
        p.InsertUInt32(Cookie)
        Send(p)
    End Sub

    Private Sub AnswerPingLater(ByVal Cookie As UInteger, ByVal Milliseconds As Integer)
        Dim t As New Windows.Forms.Timer With {.Interval = Math.Max(Milliseconds, 1)}
        AddHandler t.Tick, Sub()
                               t.Dispose()
                               SendPing(Cookie)
                           End Sub
        t.Start()
    End Sub

    ''' <summary>A null-terminated string read as bytes and decoded with the chat encoding.</summary>
    Private Function ReadChatString(ByVal r As BNCSReader) As String
        Dim Bytes As New List(Of Byte)
        Do
            Dim b As Byte = r.ReadByte
            If b = 0 Then Exit Do
            Bytes.Add(b)
        Loop
        Return ChatEncoding.GetString(Bytes.ToArray)
    End Function

    Private Sub OnChatEvent(ByVal r As BNCSReader)
        Dim EventID As UInteger = r.ReadUInt32
        Dim Flags As UInteger = r.ReadUInt32
        Dim Ping As UInteger = r.ReadUInt32
        r.ReadUInt32() : r.ReadUInt32() : r.ReadUInt32()
        Dim User As String = ReadChatString(r)
        Dim Text As String = ReadChatString(r)
        Dim Squelched As Boolean = IsSquelched(User, Flags)
        Select Case EventID
            Case EID_SHOWUSER, EID_USERFLAGS
                ShowUser(User, Flags, Ping, Text)
                If Squelched Then gChat.HideMessages(User, True)
            Case EID_JOIN
                ShowUser(User, Flags, Ping, Text)
                If Not Squelched Then gChat.AddChat(GeckoChat.ChatType.JoinLeave_Join, User, "has joined the channel using " & GameStringToName(ProductOf(Text)) & ".")
            Case EID_LEAVE
                Dim Item As ListViewItem = lvUsers.Items(User)
                If Item IsNot Nothing Then lvUsers.Items.Remove(Item)
                If Not Squelched Then gChat.AddChat(GeckoChat.ChatType.JoinLeave_Leave, User, "has left the channel.")
            Case EID_TALK
                If Squelched OrElse IsFiltered(Text) OrElse IsSpam(User, Text) Then Exit Sub
                gChat.AddChat(If(IsFriend(User), GeckoChat.ChatType.FriendChat, GeckoChat.ChatType.UserChat), User, Text)
                Unread()
            Case EID_EMOTE
                If Squelched OrElse IsFiltered(Text) Then Exit Sub
                gChat.AddChat(If(_Config.Display.D2Emote, GeckoChat.ChatType.D2Emote, GeckoChat.ChatType.Emote), User, Text)
                Unread()
            Case EID_WHISPER
                If Squelched OrElse IsFiltered(Text) Then Exit Sub
                If ChessWhisper(User, Text) Then Exit Sub
                If _Config.Display.WhisWin <> 2 Then gChat.AddChat(GeckoChat.ChatType.UserWhisper, User, Text)
                ShowWhisper(User, User, Text, GeckoChat.ChatType.UserWhisper)
                If _Config.WhisFwd.Length > 0 AndAlso Not String.Equals(_Config.WhisFwd, User, StringComparison.OrdinalIgnoreCase) Then SendMessage("/w " & _Config.WhisFwd & " <" & User & "> " & Text)
                Unread()
            Case EID_WHISPERSENT
                If _Config.Display.WhisWin <> 2 Then gChat.AddChat(GeckoChat.ChatType.UserWhisper, "To " & User, Text)
                ShowWhisper(User, BNetData.UniqueName, Text, GeckoChat.ChatType.SelfChat)
            Case EID_BROADCAST
                gChat.AddChat(GeckoChat.ChatType.ServiceBroadcast, User, Text)
                Unread()
            Case EID_CHANNEL
                _Channel = Text
                lvUsers.Items.Clear()
                SetStatus(STATUS_ONLINE)
                gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Joined channel: " & Text)
            Case EID_CHANNELFULL : OnChannelFull(Text)
            Case EID_CHANNELDOESNOTEXIST
                gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The channel does not exist.")
            Case EID_CHANNELRESTRICTED
                gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The channel is restricted.")
            Case EID_INFO
                gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, Text)
            Case EID_ERROR
                gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, Text)
        End Select
    End Sub

    ''' <summary>Display.WhisWin 1 or 2: the whisper also goes to the contact's whisper window, opened when needed.</summary>
    Private Sub ShowWhisper(ByVal Contact As String, ByVal From As String, ByVal Text As String, ByVal ctType As GeckoChat.ChatType)
        If _Config.Display.WhisWin = 0 Then Exit Sub
        Dim w As WhisWin = Nothing
        For Each c As Control In pnlWhispers.Controls
            If TypeOf c Is WhisWin AndAlso String.Equals(CStr(c.Tag), Contact, StringComparison.OrdinalIgnoreCase) Then w = CType(c, WhisWin)
        Next
        If w Is Nothing Then
            w = New WhisWin With {.Tag = Contact, .Size = New Size(CInt(Math.Max(_Config.Display.UI.WhisperWidth, 120UI)), 200)}
            pnlWhispers.Controls.Add(w)
            pnlWhispers.Visible = True
        End If
        w.gWhisper.AddChat(ctType, From, Text)
    End Sub

    Private Sub Unread()
        If _Status = STATUS_ONLINE Then SetStatus(STATUS_UNREAD)
    End Sub

    ''' <summary>The product code of a statstring (its first four characters, reversed).</summary>
    Private Shared Function ProductOf(ByVal StatString As String) As String
        If StatString Is Nothing OrElse StatString.Length < 4 Then Return "CHAT"
        Return StrReverse(StatString.Substring(0, 4))
    End Function

    ''' <summary>Adds or updates a user in the list, with the flag or product icon from the icon cache.</summary>
    Private Sub ShowUser(ByVal User As String, ByVal Flags As UInteger, ByVal Ping As UInteger, ByVal StatString As String)
        Dim Item As ListViewItem = lvUsers.Items(User)
        If Item Is Nothing Then
            Item = lvUsers.Items.Add(User, User, String.Empty)
            Item.SubItems.Add(String.Empty)
        End If
        Item.SubItems(1).Text = If(Ping = UInteger.MaxValue, "-1", Ping.ToString)
        If User = BNetData.UniqueName Then LastPing = Ping
        If Not String.IsNullOrEmpty(StatString) Then Item.Tag = StatString
        Dim Icon As String = If((Flags And (UserFlags.BlizzardRepresentative Or UserFlags.ChannelOperator Or UserFlags.Speaker Or UserFlags.Administrator Or UserFlags.Squelched)) <> 0,
                                "FLAG_" & Hex(Flags And (UserFlags.BlizzardRepresentative Or UserFlags.ChannelOperator Or UserFlags.Speaker Or UserFlags.Administrator Or UserFlags.Squelched)),
                                If((Flags And UserFlags.NoUDP) <> 0, "FLAG_10", ProductOf(CStr(Item.Tag))))
        If lvUsers.SmallImageList Is Nothing Then lvUsers.SmallImageList = New ImageList With {.ImageSize = New Size(28, 14), .ColorDepth = ColorDepth.Depth32Bit}
        LoadUserIcon(Icon)
        Item.ImageKey = Icon
    End Sub

    Private Function IsSquelched(ByVal User As String, ByVal Flags As UInteger) As Boolean
        If (Flags And UserFlags.Squelched) <> 0 Then Return True
        For Each s As String In _Config.SquelchList
            If String.Equals(s, User, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        For Each t As String In _Config.TagSquelchList
            If User.StartsWith("[" & t & "]", StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Private Function IsFiltered(ByVal Text As String) As Boolean
        For Each f As String In _Config.FilterList
            If f.Length > 0 AndAlso Text.IndexOf(f, StringComparison.OrdinalIgnoreCase) >= 0 Then Return True
        Next
        Return False
    End Function

    Private LastLines As New Dictionary(Of String, KeyValuePair(Of String, Integer))

    ''' <summary>With spam prevention on: the same line from the same user within 5 seconds.</summary>
    Private Function IsSpam(ByVal User As String, ByVal Text As String) As Boolean
        If Not _Config.Display.PreventSpam Then Return False
        Dim Last As KeyValuePair(Of String, Integer) = Nothing
        Dim Spam As Boolean = LastLines.TryGetValue(User, Last) AndAlso Last.Key = Text AndAlso Environment.TickCount - Last.Value < 5000
        LastLines(User) = New KeyValuePair(Of String, Integer)(Text, Environment.TickCount)
        Return Spam
    End Function

#End Region

#Region "Sending"

    ''' <summary>
    ''' Sends a chat line or a /command as typed. Lines longer than the server takes are split (a whisper or emote
    ''' keeps its command on each part); lines are sent no faster than the flood limit allows; one's own talk is shown.
    ''' </summary>
    Public Sub SendMessage(ByVal Text As String)
        If String.IsNullOrEmpty(Text) OrElse Stream Is Nothing Then Exit Sub
        Dim Prefix As String = String.Empty
        Dim m = System.Text.RegularExpressions.Regex.Match(Text, "^(/(w|m|whisper|msg) \S+ |/(me|emote) )", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        If m.Success Then Prefix = m.Value
        Dim Body As String = Text.Substring(Prefix.Length)
        Do
            Dim Part As String = Body
            Do While ChatEncoding.GetByteCount(Prefix & Part) > MAX_LINE
                Part = Part.Substring(0, Part.Length - 1)
            Loop
            If Part.Length = 0 Then Exit Do
            SendQueue.Enqueue(Prefix & Part)
            If Not Text.StartsWith("/") Then gChat.AddChat(GeckoChat.ChatType.SelfChat, BNetData.UniqueName, Part)
            Body = Body.Substring(Part.Length)
        Loop While Body.Length > 0
        tmrSend.Start()
        tmrSend_Tick(tmrSend, EventArgs.Empty)
    End Sub

    Private Sub tmrSend_Tick(sender As Object, e As EventArgs) Handles tmrSend.Tick
        If SendQueue.Count = 0 Then
            tmrSend.Stop()
            Exit Sub
        End If
        If Now < NextSend Then Exit Sub
        Dim Line As String = SendQueue.Dequeue
        Dim Bytes() As Byte = ChatEncoding.GetBytes(Line)
        ' The flood limit: about a line a second, longer lines a little more.
        NextSend = Now.AddMilliseconds(If(SendQueue.Count > 0 OrElse Now < NextSend.AddSeconds(2), 900 + Bytes.Length * 5, 0))
        Dim p As New BNCSPacket(BNCS_CHATCOMMAND)
        p.InsertByteArray(Bytes)
        p.InsertByte(0)
        Send(p)
    End Sub

    Private Sub txtSend_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSend.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            SendMessage(txtSend.Text)
            txtSend.Clear()
        End If
    End Sub

#End Region

#Region "Idle and away"

    Private WithEvents tmrIdle As New Windows.Forms.Timer With {.Interval = 1000}
    Private LastTyped As Date = Now
    Private LastIdle As Date = Now
    Private LastSong As String = String.Empty
    Private IsAway As Boolean
    Private LastPing As UInteger

    ''' <summary>
    ''' Each second while in chat: away after Config.AutoAway minutes without typing (back on the next line typed), and
    ''' the idle message every Idle.IdleTime minutes, or on a song change when Idle.IdleOnSong is set.
    ''' </summary>
    Private Sub tmrIdle_Tick(sender As Object, e As EventArgs) Handles tmrIdle.Tick
        If Not IsOnline Then Exit Sub
        If _Config.AutoAway > 0 AndAlso Not IsAway AndAlso (Now - LastTyped).TotalMinutes >= _Config.AutoAway Then
            IsAway = True
            SendQueue.Enqueue("/away")
            If _Config.Display.PubAway Then SendQueue.Enqueue("/me is away.")
            tmrSend.Start()
        End If
        If Not _Config.Idle.IdleOn OrElse String.IsNullOrEmpty(_Config.Idle.IdleText) Then Exit Sub
        If _Config.Idle.IdleOnSong Then
            Dim Song As String = If(MPControls Is Nothing, String.Empty, MPControls.GetSong)
            If Song.Length = 0 OrElse Song = LastSong Then Exit Sub
            LastSong = Song
        ElseIf (Now - LastIdle).TotalMinutes < Math.Max(_Config.Idle.IdleTime, 1US) Then
            Exit Sub
        End If
        LastIdle = Now
        SendMessage(IdleText())
    End Sub

    ''' <summary>The idle message with its placeholders filled in.</summary>
    Private Function IdleText() As String
        Dim Quote As String = My.Resources.ERR_QUOTES_NONE
        If My.Computer.FileSystem.FileExists(AppData & "\Quotes.txt") Then
            Dim Quotes() As String = Split(My.Computer.FileSystem.ReadAllText(AppData & "\Quotes.txt"), vbCrLf)
            Quote = Quotes(CInt(Int(Rnd() * Quotes.Length)))
        End If
        Dim t As String = _Config.Idle.IdleText
        t = Replace(t, "%1", _Config.Account.Username)
        t = Replace(t, "%a", If(IsAway, "away", My.Resources.INFO_AWAY_AVAILABLE))
        t = Replace(t, "%b", ConvertTime(CULng(Math.Max(Environment.TickCount - StartTime, 0)), True))
        t = Replace(t, "%c", _Config.Account.HomeChannel)
        t = Replace(t, "%d", Now.Month & "/" & Now.Day & "/" & Now.Year)
        t = Replace(t, "%l", ConvertTime(CULng(Math.Max((Now - LastTyped).TotalMilliseconds, 0)), True))
        t = Replace(t, "%o", ConvertTime(CULng(Math.Max(Environment.TickCount - ConnectedAt, 0)), True))
        t = Replace(t, "%p", LastPing & "ms")
        t = Replace(t, "%q", Quote)
        t = Replace(t, "%r", BNetData.UniqueName)
        t = Replace(t, "%s", If(MPControls Is Nothing, String.Empty, MPControls.GetSong))
        t = Replace(t, "%t", TimeOfDay.ToString(_Config.Display.TimeStamp))
        t = Replace(t, "%u", ConvertTime(CULng(Environment.TickCount And Integer.MaxValue), True))
        t = Replace(t, "%v", "Entelechy " & Version)
        Return t
    End Function

    Private Sub txtSend_TextChanged(sender As Object, e As EventArgs) Handles txtSend.TextChanged
        LastTyped = Now
        If IsAway Then
            IsAway = False
            SendQueue.Enqueue("/away")
            tmrSend.Start()
        End If
    End Sub

#End Region

End Class
