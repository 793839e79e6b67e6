' Stand-in for the Diablo II realm server (MCP) beside the Battle.net chat server: one realm on its own port on
' 127.0.0.1. Its characters are kept per account in characters.txt beside the accounts file, one line each:
' account, a tab, character name, a tab, the character's statstring (an account may have none; added with
' --char). A chat session's 0x3E LOGONREALMEX gives a ticket (cookie) that the realm connection's STARTUP must
' show; CHARLOGON records the character's realm statstring, which ENTERCHAT then accepts. MCP frame: len16 id
' payload (len counts the 3-byte header); the first byte of a connection is 0x01.

''' <summary>The realm: its listener, tickets, characters and the characters logged on.</summary>
Public Class Realm
    Public Const MCP_STARTUP As Byte = &H1
    Public Const MCP_CHARLOGON As Byte = &H7
    Public Const MCP_MOTD As Byte = &H12
    Public Const MCP_CHARLIST2 As Byte = &H19

    Public ReadOnly Title As String = "Local"
    Public ReadOnly Description As String = "the stand-in's realm"
    Public ReadOnly Port As Integer
    Private ReadOnly m_Characters As String
    Private ReadOnly m_Listener As TcpListener
    Private ReadOnly m_Lock As New Object
    ' Cookie -> {account, product code text} given by 0x3E; account -> realm statstring after CHARLOGON.
    Private ReadOnly m_Tickets As New Dictionary(Of UInteger, String())
    Private ReadOnly m_LoggedOn As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Listens on 127.0.0.1:Port (a free port when 0); characters.txt lies beside the accounts file.</summary>
    Public Sub New(ByVal Port As Integer, ByVal AccountsFile As String)
        m_Characters = CharactersFile(AccountsFile)
        m_Listener = New TcpListener(IPAddress.Loopback, Port)
        m_Listener.Start()
        Me.Port = CType(m_Listener.LocalEndpoint, IPEndPoint).Port
        Dim t As New Thread(AddressOf Accept) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Shared Function CharactersFile(ByVal AccountsFile As String) As String
        Return Path.Combine(Path.GetDirectoryName(Path.GetFullPath(AccountsFile)), "characters.txt")
    End Function

    ''' <summary>--char: adds a character to an account.</summary>
    Public Shared Sub AddCharacter(ByVal AccountsFile As String, ByVal Account As String, ByVal Name As String)
        File.AppendAllText(CharactersFile(AccountsFile), Account & ControlChars.Tab & Name & ControlChars.Tab & "level 1" & ControlChars.Lf)
    End Sub

    ''' <summary>The account's characters as {name, statstring}, in the order made.</summary>
    Public Function Characters(ByVal Account As String) As List(Of String())
        Dim list As New List(Of String())
        If Not File.Exists(m_Characters) Then Return list
        For Each line As String In File.ReadAllLines(m_Characters)
            Dim parts As String() = line.Split(ControlChars.Tab)
            If parts.Length >= 3 AndAlso String.Equals(parts(0), Account, StringComparison.OrdinalIgnoreCase) Then list.Add({parts(1), parts(2)})
        Next
        Return list
    End Function

    Public Sub AddTicket(ByVal Cookie As UInteger, ByVal Account As String, ByVal Product As String)
        SyncLock m_Lock
            m_Tickets(Cookie) = {Account, Product}
        End SyncLock
    End Sub

    ''' <summary>The realm statstring of the account's character logged on, or "" when none.</summary>
    Public Function StatString(ByVal Account As String) As String
        SyncLock m_Lock
            If m_LoggedOn.ContainsKey(Account) Then Return m_LoggedOn(Account)
            Return String.Empty
        End SyncLock
    End Function

    Private Sub Accept()
        Do
            Dim c As TcpClient = m_Listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(c)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>One realm connection: STARTUP with a known cookie first, then the character list, log-on and MOTD.</summary>
    Private Sub Serve(ByVal c As TcpClient)
        Dim ticket As String() = Nothing
        Try
            Dim s As NetworkStream = c.GetStream
            If s.ReadByte <> 1 Then Exit Sub
            Do
                Dim header(2) As Byte
                If Not ReadExactly(s, header) Then Exit Do
                Dim payload(Math.Max(header(0) Or (CInt(header(1)) << 8), 3) - 4) As Byte
                If Not ReadExactly(s, payload) Then Exit Do
                Dim r As New PacketReader(payload)
                Dim p As New PacketWriter(header(2))
                If header(2) = MCP_STARTUP Then
                    Dim cookie As UInteger = r.ReadUInt32
                    SyncLock m_Lock
                        If m_Tickets.ContainsKey(cookie) Then ticket = m_Tickets(cookie)
                        m_Tickets.Remove(cookie)
                    End SyncLock
                    Log("realm startup " & If(ticket Is Nothing, "with an unknown cookie: refused", ticket(0)))
                    p.WriteUInt32(If(ticket Is Nothing, 2UI, 0UI))
                ElseIf ticket Is Nothing Then
                    Log("realm message 0x" & header(2).ToString("X2") & " before startup, closing")
                    Exit Do
                Else
                    Select Case header(2)
                        Case MCP_CHARLIST2
                            Dim asked As Integer = CInt(Math.Min(r.ReadUInt32, 8UI))
                            Dim chars As List(Of String()) = Characters(ticket(0))
                            Dim n As Integer = Math.Min(asked, chars.Count)
                            Log("realm character list of " & ticket(0) & ": " & chars.Count)
                            p.WriteByte(CByte(asked And 255)) : p.WriteByte(CByte(asked >> 8))
                            p.WriteUInt32(CUInt(chars.Count))
                            p.WriteByte(CByte(n And 255)) : p.WriteByte(CByte(n >> 8))
                            For i As Integer = 0 To n - 1
                                p.WriteUInt32(CUInt(DateTimeOffset.UtcNow.AddDays(90).ToUnixTimeSeconds))
                                p.WriteString(chars(i)(0))
                                p.WriteString(chars(i)(1))
                            Next
                        Case MCP_CHARLOGON
                            Dim name As String = r.ReadString
                            Dim found As String() = Characters(ticket(0)).FirstOrDefault(Function(ch) String.Equals(ch(0), name, StringComparison.OrdinalIgnoreCase))
                            If found IsNot Nothing Then
                                SyncLock m_Lock
                                    m_LoggedOn(ticket(0)) = StrReverse(ticket(1)) & Title & "," & found(0) & "," & found(1)
                                End SyncLock
                            End If
                            Log("realm character logon " & ticket(0) & " " & name & ": " & If(found Is Nothing, "no such character", "ok"))
                            p.WriteUInt32(If(found Is Nothing, &H46UI, 0UI))
                        Case MCP_MOTD
                            p.WriteByte(0)
                            p.WriteString("Welcome to the realm " & Title & ".")
                        Case Else
                            Log("realm message 0x" & header(2).ToString("X2") & " from " & ticket(0) & " not handled, ignored")
                            Continue Do
                    End Select
                End If
                Dim body As Byte() = p.GetFrame.Skip(4).ToArray
                Dim frame As New List(Of Byte)({CByte((body.Length + 3) And 255), CByte((body.Length + 3) >> 8), header(2)})
                frame.AddRange(body)
                s.Write(frame.ToArray, 0, frame.Count)
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException OrElse TypeOf ex Is EndOfStreamException
        Finally
            c.Close()
        End Try
    End Sub

    Private Shared Function ReadExactly(ByVal s As Stream, ByVal buffer As Byte()) As Boolean
        Dim got As Integer = 0
        Do While got < buffer.Length
            Dim n As Integer = s.Read(buffer, got, buffer.Length - got)
            If n <= 0 Then Return False
            got += n
        Loop
        Return True
    End Function
End Class
