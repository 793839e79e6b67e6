''' <summary>
''' Profiles: GetUIProfile opens BNProfile (the classic products) or W3Profile (WAR3/W3XP, by the user's statstring) in
''' a window whose Tag is the client, and feeds it from READUSERDATA (0x26, one request per block, routed by its request
''' id), PROFILE (0x35), WARCRAFTGENERAL (0x44) and CLANMEMBERINFORMATION (0x82), routed by their cookies. One's own
''' profile opens editable and is saved with WRITEUSERDATA (0x27). Also the W3 icon list and set-icon, and the account
''' information shown after log-on.
''' </summary>
Partial Public Class BnetClient

    Private Shared ReadOnly ProfileKeys() As String = {"profile\sex", "profile\age", "profile\location", "profile\description"}
    Private Shared ReadOnly RecordProducts() As String = {"STAR", "SEXP", "JSTR", "SSHR", "W2BN"}
    Private Shared ReadOnly SystemKeys() As String = {"System\Account Created", "System\Last Logon", "System\Last Logoff", "System\Time Logged"}

    Private LastCookie As UInteger
    ' What to do with each awaited answer, by its request id or cookie.
    Private ReadOnly Awaited As New Dictionary(Of UInteger, Action(Of BNCSReader))

    Private Function Await(ByVal Handler As Action(Of BNCSReader)) As UInteger
        LastCookie += 1UI
        Awaited(LastCookie) = Handler
        Return LastCookie
    End Function

    Private Sub Answered(ByVal Cookie As UInteger, ByVal r As BNCSReader)
        Dim Handler As Action(Of BNCSReader) = Nothing
        If Not Awaited.TryGetValue(Cookie, Handler) Then Exit Sub
        Awaited.Remove(Cookie)
        Handler(r)
    End Sub

    ''' <summary>0x26: DWORD 1, DWORD key count, DWORD request id, values.</summary>
    Private Sub OnReadUserData(ByVal r As BNCSReader)
        r.ReadUInt32()
        r.ReadUInt32()
        Answered(r.ReadUInt32, r)
    End Sub

    ''' <summary>0x44: routed by the cookie after the sub-command; the handler reads the message from the sub-command on.</summary>
    Private Sub OnWarcraftGeneral(ByVal Data As Byte())
        Dim r As New BNCSReader(Data)
        r.ReadByte()
        Answered(r.ReadUInt32, New BNCSReader(Data))
    End Sub

    ''' <summary>A four-letter code from its DWORD ('W3H1' is sent as the bytes 1H3W); "" for 0.</summary>
    Friend Shared Function CodeString(ByVal Value As UInteger) As String
        Return System.Text.Encoding.ASCII.GetString(BitConverter.GetBytes(Value).Reverse.ToArray).TrimStart(ChrW(0))
    End Function

    Private Sub InsertChatString(ByVal p As BNCSPacket, ByVal Value As String)
        p.InsertByteArray(ChatEncoding.GetBytes(Value))
        p.InsertByte(0)
    End Sub

    ''' <summary>0x26 for one account's keys; Handler gets the values in key order ("" when unset).</summary>
    Private Sub ReadUserData(ByVal Account As String, ByVal Keys() As String, ByVal Handler As Action(Of String()))
        Dim p As New BNCSPacket(BNCS_READUSERDATA)
        p.InsertUInt32(1)
        p.InsertUInt32(CUInt(Keys.Length))
        p.InsertUInt32(Await(Sub(r)
                                 Dim Values(Keys.Length - 1) As String
                                 For i As Integer = 0 To Keys.Length - 1
                                     Values(i) = ReadChatString(r)
                                 Next
                                 Handler(Values)
                             End Sub))
        InsertChatString(p, Account)
        For Each k As String In Keys
            p.InsertCString(k)
        Next
        Send(p)
    End Sub

    ''' <summary>0x27 for one's own account.</summary>
    Private Sub WriteUserData(ByVal Keys() As String, ByVal Values() As String)
        Dim p As New BNCSPacket(BNCS_WRITEUSERDATA)
        p.InsertUInt32(1)
        p.InsertUInt32(CUInt(Keys.Length))
        InsertChatString(p, _Config.Account.Username)
        For Each k As String In Keys
            p.InsertCString(k)
        Next
        For Each v As String In Values
            InsertChatString(p, v)
        Next
        Send(p)
    End Sub

    ''' <summary>The record keys of a product: normal (0) and ladder (1), for W2BN also iron man (3), as BNProfile's Load*Info read them.</summary>
    Private Shared Function RecordKeys(ByVal Product As String) As String()
        Dim Keys As New List(Of String)
        For Each Ladder As String In If(Product = "W2BN", {"0", "1", "3"}, {"0", "1"})
            Dim k As String = "record\" & Product & "\" & Ladder & "\"
            Keys.AddRange({k & "wins", k & "losses", k & "disconnects", k & "last game result", k & "last game"})
            If Ladder <> "0" Then Keys.AddRange({k & "rating", k & "high rating", "DynKey\" & Product & "\" & Ladder & "\rank"})
        Next
        Return Keys.ToArray
    End Function

    Private Sub ShowProfile(ByVal Username As String, ByVal Container As Object)
        If Stream Is Nothing OrElse String.IsNullOrEmpty(Username) Then Exit Sub
        Dim Account As String = Username.TrimStart("*"c)
        Dim Own As Boolean = String.Equals(Account, BNetData.UniqueName, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(Account, _Config.Account.Username, StringComparison.OrdinalIgnoreCase)
        Dim Item As ListViewItem = lvUsers.Items(Username)
        Dim Product As String = If(Own OrElse Item Is Nothing OrElse Item.Tag Is Nothing, _Config.Account.Client.Product.ToString, ProductOf(CStr(Item.Tag)))
        If Container Is Nothing Then Container = New Form With {.Text = Username, .Size = New Size(660, 580), .BackColor = Color.Black, .ForeColor = Color.White}
        Container.Tag = Me
        Dim Viewer As Control = If(Product = "WAR3" OrElse Product = "W3XP", CType(New W3Profile, Control), New BNProfile)
        Viewer.Dock = DockStyle.Fill
        Container.Controls.Add(Viewer)
        If Own Then
            Dim Save As New Button With {.Text = "Save", .Dock = DockStyle.Bottom, .FlatStyle = FlatStyle.Flat}
            AddHandler Save.Click, Sub() SaveProfile(Viewer)
            Container.Controls.Add(Save)
        End If
        If TypeOf Container Is Form Then CType(Container, Form).Show(FindForm)
        If TypeOf Viewer Is W3Profile Then
            FillW3Profile(CType(Viewer, W3Profile), Account, Own, If(Product = "W3XP", GameType.W3XP, GameType.WAR3))
            Exit Sub
        End If
        Dim v As BNProfile = CType(Viewer, BNProfile)
        ReadUserData(Account, ProfileKeys, Sub(s) v.LoadProfileInfo(Not Own, s))
        For Each p As String In RecordProducts
            Dim Loader As String = "Load" & p & "Info"
            ReadUserData(Account, RecordKeys(p), Sub(s) CallByName(v, Loader, CallType.Method, Not Own, s))
        Next
    End Sub

    Private Sub FillW3Profile(ByVal v As W3Profile, ByVal Account As String, ByVal Own As Boolean, ByVal Product As GameType)
        v.lblUserName.Text = Account
        v.cmdIcon.Visible = Own
        Dim p As New BNCSPacket(BNCS_PROFILE)
        p.InsertUInt32(Await(Sub(r)
                                 If r.ReadByte <> 0 Then Exit Sub
                                 Dim Description As String = ReadChatString(r)
                                 v.LoadProfileInfo(Not Own, {ReadChatString(r), Description})
                                 Dim Tag As UInteger = r.ReadUInt32
                                 If Tag <> 0 Then RequestClan(v, Account, Tag, Product)
                             End Sub))
        InsertChatString(p, Account)
        Send(p)
        Dim u As New BNCSPacket(BNCS_WARCRAFTGENERAL)
        u.InsertByte(WID_USERRECORD)
        u.InsertUInt32(Await(AddressOf v.LoadRecordPacket))
        InsertChatString(u, Account)
        u.InsertUInt32(Product)
        Send(u)
        If Own Then
            Dim i As New BNCSPacket(BNCS_WARCRAFTGENERAL)
            i.InsertByte(WID_ICONLIST)
            i.InsertUInt32(Await(AddressOf OnIconList))
            Send(i)
        End If
    End Sub

    ''' <summary>The clan's record (0x44) and the member's clan name, rank and join date (0x82).</summary>
    Private Sub RequestClan(ByVal v As W3Profile, ByVal Account As String, ByVal Tag As UInteger, ByVal Product As GameType)
        Dim c As New BNCSPacket(BNCS_WARCRAFTGENERAL)
        c.InsertByte(WID_CLANRECORD)
        c.InsertUInt32(Await(AddressOf v.LoadRecordPacket))
        c.InsertUInt32(Tag)
        c.InsertUInt32(Product)
        Send(c)
        Dim m As New BNCSPacket(BNCS_CLANMEMBERINFORMATION)
        m.InsertUInt32(Await(Sub(r)
                                 If r.ReadByte = 0 Then v.LoadClanInfo({ReadChatString(r), CodeString(Tag), r.ReadByte.ToString, UInt64ToDate(r.ReadUInt64).ToLocalTime.ToString("M/dd/yyyy")})
                             End Sub))
        m.InsertUInt32(Tag)
        InsertChatString(m, Account)
        Send(m)
    End Sub

    ''' <summary>WID_ICONLIST: DWORD 0, BYTE tiers, BYTE count × (DWORD icon, DWORD name, BYTE race, WORD wins, BYTE enabled).</summary>
    Private Sub OnIconList(ByVal r As BNCSReader)
        r.ReadByte() : r.ReadUInt32() : r.ReadUInt32() : r.ReadByte()
        Dim Icons(r.ReadByte - 1) As W3IconList
        For i As Integer = 0 To Icons.Length - 1
            Icons(i).Icon = CodeString(r.ReadUInt32)
            Icons(i).Name = CodeString(r.ReadUInt32)
            r.ReadByte()
            Icons(i).Wins = r.ReadUInt16
            Icons(i).Enabled = r.ReadByte
        Next
        W3Icons = Icons
    End Sub

    Private Sub SaveProfile(ByVal Viewer As Control)
        If TypeOf Viewer Is BNProfile Then
            With CType(Viewer, BNProfile)
                WriteUserData(ProfileKeys, {.sSex, .sAge, .sLocation, .sDescription})
            End With
        Else
            With CType(Viewer, W3Profile)
                WriteUserData({ProfileKeys(2), ProfileKeys(3)}, {.txtHomepage.Text, .txtAdditionalInformation.Text})
            End With
        End If
        gChat.AddChat(GeckoChat.ChatType.ServiceSuccess, My.Resources.PROTOCOL_BNCS, "Profile saved.")
    End Sub

    ''' <summary>Display.AccountInfo: the own account's System keys, read after log-on and shown in chat.</summary>
    Private Sub ShowAccountInfo()
        If Not _Config.Display.AccountInfo Then Exit Sub
        ReadUserData(_Config.Account.Username, SystemKeys, Sub(s)
                                                               Dim Names() As String = {"Account created", "Last logon", "Last logoff"}
                                                               For i As Integer = 0 To 2
                                                                   Dim d As Date = FTStrToDate(s(i))
                                                                   gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, Names(i) & ": " & If(d = Date.MinValue, "never", d.ToString("g")))
                                                               Next
                                                               gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Time logged: " & ConvertTime(CULng(Val(s(3))) * 1000UL))
                                                           End Sub)
    End Sub

End Class
