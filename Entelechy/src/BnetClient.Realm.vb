Imports System.Net.Sockets

''' <summary>
''' The Diablo II realm of a D2DV/D2XP profile with Realm on: after the account log-on, QUERYREALMS2 (0x40) and
''' LOGONREALMEX (0x3E) on the chat connection, then the realm's own MCP connection (STARTUP, CHARLIST2, CHARLOGON,
''' MOTD) on a thread of its own; chat is entered with the realm statstring of the character. A failure is shown in
''' the chat, and chat is entered without a character.
''' </summary>
Partial Public Class BnetClient

    Private Realm As TcpClient
    ' The chat connection the realm was asked for, and the realm statstring got for it ("" when none).
    Private RealmFor As Object
    Private RealmStat As String = String.Empty
    Private RealmTitle As String

    ''' <summary>Before entering chat: asks for the realms once per connection of a realm profile (True).</summary>
    Private Function JoinRealm() As Boolean
        If Not _Config.Account.Client.D2Realm OrElse (_Config.Account.Client.Product <> GameType.D2DV AndAlso _Config.Account.Client.Product <> GameType.D2XP) Then Return False
        If RealmFor Is Stream Then Return False
        RealmFor = Stream
        RealmStat = String.Empty
        Send(New BNCSPacket(BNCS_QUERYREALMS2))
        Return True
    End Function

    ''' <summary>0x40: the first realm listed is logged on to with 0x3E.</summary>
    Private Sub OnQueryRealms2(ByVal r As BNCSReader)
        r.ReadUInt32()
        If r.ReadUInt32 = 0 Then
            RealmFailed("The server lists no realm.")
            Exit Sub
        End If
        r.ReadUInt32()
        RealmTitle = r.ReadCString
        gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Realm " & RealmTitle & ": " & r.ReadCString)
        Dim p As New BNCSPacket(BNCS_LOGONREALMEX)
        p.InsertUInt32(ClientToken)
        p.InsertByteArray(XSHA.DoubleHashPassword("password", ClientToken, ServerToken))
        p.InsertCString(RealmTitle)
        Send(p)
    End Sub

    ''' <summary>0x3E: the realm's address and what its STARTUP takes (cookie, status, the two chunks, unique name).</summary>
    Private Sub OnLogonRealmEx(ByVal r As BNCSReader)
        Dim Cookie() As Byte = r.ReadByteArray(4)
        Dim Status As UInteger = r.ReadUInt32
        If Status <> 0 Then
            RealmFailed("The realm log-on failed (0x" & Hex(Status) & ").")
            Exit Sub
        End If
        Dim Chunk1() As Byte = r.ReadByteArray(8)
        Dim Address As New Net.IPAddress(r.ReadByteArray(4))
        Dim PortBytes() As Byte = r.ReadByteArray(4)
        Dim Chunk2() As Byte = r.ReadByteArray(48)
        Dim Startup As New MCPPacket(MCP_STARTUP)
        Startup.InsertByteArray(Cookie)
        Startup.InsertUInt32(Status)
        Startup.InsertByteArray(Chunk1)
        Startup.InsertByteArray(Chunk2)
        Startup.InsertCString(r.ReadCString)
        Dim Port As Integer = PortBytes(0) * 256 + PortBytes(1)
        gChat.AddChat(GeckoChat.ChatType.ServiceInfo, "MCP", "Connecting to the realm at " & Address.ToString & ":" & Port & "...")
        Dim Conversation As Object = Stream
        Dim t As New Threading.Thread(Sub() RealmSession(Address, Port, Startup, Conversation)) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>The MCP conversation, on its own thread; its lines and the end are handed to the UI thread.</summary>
    Private Sub RealmSession(ByVal Address As Net.IPAddress, ByVal Port As Integer, ByVal Startup As MCPPacket, ByVal Conversation As Object)
        Try
            Dim c As New TcpClient
            c.Connect(Address, Port)
            Realm = c
            Dim s As NetworkStream = c.GetStream
            s.WriteByte(1)
            Dim Result As UInteger = RealmAsk(s, Startup).ReadUInt32
            If Result <> 0 Then Throw New IO.IOException("The realm refused the connection (0x" & Hex(Result) & ").")
            Dim List As New MCPPacket(MCP_CHARLIST2)
            List.InsertUInt32(8)
            Dim r As MCPReader = RealmAsk(s, List)
            r.ReadUInt16() : r.ReadUInt32()
            Dim Names As New List(Of String), Stats As New List(Of String)
            For i As Integer = 1 To r.ReadUInt16
                r.ReadUInt32()
                Names.Add(r.ReadCString)
                Stats.Add(r.ReadCString)
            Next
            If Names.Count = 0 Then Throw New IO.IOException("The account " & _Config.Account.Username & " has no characters on this realm.")
            RealmChat(GeckoChat.ChatType.ServiceInfo, "Characters: " & String.Join(", ", Names) & ".")
            Dim Wanted As String = _Config.Account.StatString
            If Wanted.Contains(",") Then Wanted = Wanted.Split(","c)(1)
            Dim Index As Integer = Math.Max(Names.FindIndex(Function(n) String.Equals(n, Wanted.Trim, StringComparison.OrdinalIgnoreCase)), 0)
            Dim Logon As New MCPPacket(MCP_CHARLOGON)
            Logon.InsertCString(Names(Index))
            Result = RealmAsk(s, Logon).ReadUInt32
            If Result <> 0 Then Throw New IO.IOException("The character " & Names(Index) & " could not log on (0x" & Hex(Result) & ").")
            r = RealmAsk(s, New MCPPacket(MCP_MOTD))
            r.ReadByte()
            RealmChat(GeckoChat.ChatType.ServiceSuccess, "Logged on as " & Names(Index) & ". " & r.ReadCString)
            Dim Stat As String = StrReverse(_Config.Account.Client.Product.ToString) & RealmTitle & "," & Names(Index) & "," & Stats(Index)
            BeginInvoke(New MethodInvoker(Sub() RealmEntered(Conversation, Stat)))
        Catch ex As Exception
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(Sub() If RealmFor Is Conversation Then RealmFailed(ex.Message)))
        End Try
    End Sub

    ''' <summary>Sends one MCP request and reads the answer with the same id.</summary>
    Private Shared Function RealmAsk(ByVal s As NetworkStream, ByVal Packet As MCPPacket) As MCPReader
        Dim Data() As Byte = Packet.GetData
        s.Write(Data, 0, Data.Length)
        Dim Header(2) As Byte
        ReadExactly(s, Header, 3)
        Dim Frame(Math.Max(BitConverter.ToUInt16(Header, 0), 3) - 1) As Byte
        Array.Copy(Header, Frame, 3)
        ReadExactly(s, Frame, Frame.Length - 3, 3)
        If Header(2) <> Packet.PacketID Then Throw New IO.IOException("The realm answered 0x" & Hex(Header(2)) & " to 0x" & Hex(Packet.PacketID) & ".")
        Return New MCPReader(Frame)
    End Function

    Private Sub RealmChat(ByVal ctType As GeckoChat.ChatType, ByVal Text As String)
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(Sub() gChat.AddChat(ctType, "MCP", Text)))
    End Sub

    Private Sub RealmEntered(ByVal Conversation As Object, ByVal Stat As String)
        If RealmFor IsNot Conversation OrElse Stream Is Nothing Then Exit Sub
        RealmStat = Stat
        EnterChat()
    End Sub

    ''' <summary>A realm step failed: shown, the realm connection closed, and chat entered without a character.</summary>
    Private Sub RealmFailed(ByVal Message As String)
        gChat.AddChat(GeckoChat.ChatType.ServiceError, "MCP", Message)
        CloseRealm()
        If Stream IsNot Nothing Then EnterChat()
    End Sub

    Private Sub CloseRealm()
        Dim c As TcpClient = Realm
        Realm = Nothing
        If c IsNot Nothing Then c.Close()
    End Sub

End Class
