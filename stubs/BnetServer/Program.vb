' Stand-in for the Battle.net chat server: the program. Listens on 127.0.0.1 only and serves each
' connection on its own thread (ClientSession). Usage:
'   BnetServer.exe [port] [accounts-file] [realm-port] [files-folder]  serve (port 6112, ./accounts.txt; the realm on a
'                                                   free port by default or with 0; files: ClientSession.Files.vb)
'   BnetServer.exe --add name password [accounts-file]  add an account, or set its password (hash and SRP verifier)
'   BnetServer.exe --char name character [accounts-file] add a Diablo II realm character to an account
'   BnetServer.exe --set name key value [accounts-file] set a profile, record or clan value (UserData.vb)

Module Program

    Public Const DefaultPort As Integer = 6112
    Public Const DefaultAccounts As String = "accounts.txt"

    Function Main(ByVal args As String()) As Integer
        If args.Length > 0 AndAlso args(0) = "--add" Then Return AddAccount(args)
        If args.Length > 2 AndAlso args(0) = "--char" Then
            Realm.AddCharacter(If(args.Length > 3, args(3), DefaultAccounts), args(1), args(2))
            Return 0
        End If
        If args.Length > 0 AndAlso args(0) = "--set" Then Return UserDataStore.SetFromArgs(args)

        Dim port As Integer = DefaultPort
        Dim accountsFile As String = DefaultAccounts
        If args.Length > 0 AndAlso Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: BnetServer.exe [port] [accounts-file] [realm-port] [files-folder]" & vbLf &
                                    "       BnetServer.exe --add name password [accounts-file]")
            Return 2
        End If
        If args.Length > 1 Then accountsFile = args(1)
        Dim realmPort As Integer = 0
        If args.Length > 2 Then Integer.TryParse(args(2), realmPort)

        Dim state As New ServerState(New AccountStore(accountsFile))
        state.Realm = New Realm(realmPort, accountsFile)
        Log("realm " & state.Realm.Title & " on 127.0.0.1:" & state.Realm.Port)
        state.UserData = New UserDataStore(accountsFile & ".data")
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        If args.Length > 3 Then ClientSession.ServeFiles(state, args(3), port)
        Log("listening on 127.0.0.1:" & port & " (" & state.Accounts.Count & " accounts in " & accountsFile & ")")
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New ClientSession(state, client)
            Dim t As New Thread(AddressOf session.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    Private Function AddAccount(ByVal args As String()) As Integer
        If args.Length < 3 Then
            Console.Error.WriteLine("usage: BnetServer.exe --add name password [accounts-file]")
            Return 2
        End If
        Dim store As New AccountStore(If(args.Length > 3, args(3), DefaultAccounts))
        Dim hash As Byte() = XSHA.HashPassword(args(2))
        Dim salt As Byte() = SrpSession.RandomBytes()
        Dim srp As Byte()() = {salt, SrpSession.MakeVerifier(args(1), args(2), salt)}
        If store.Find(args(1)) IsNot Nothing Then
            store.SetHash(args(1), hash, srp)
            Console.WriteLine("password changed for " & store.Find(args(1)))
            Return 0
        End If
        Select Case store.Create(args(1), hash, srp)
            Case AccountStore.CREATE_OK
                Console.WriteLine("account created: " & args(1))
                Return 0
            Case AccountStore.CREATE_TOOSHORT
                Console.Error.WriteLine("name too short (2 characters at least)")
            Case Else
                Console.Error.WriteLine("name may only hold letters, digits and -_.[]")
        End Select
        Return 1
    End Function

    ''' <summary>One line per event on stdout, so a test can wait for it.</summary>
    Public Sub Log(ByVal text As String)
        Console.WriteLine(text)
    End Sub

End Module

''' <summary>
''' What the connections share: the accounts, the users in chat and the channels. Everything but
''' Accounts is used under SyncRoot; chat events are sent while holding it, so every user sees them in
''' the same order.
''' </summary>
Public Class ServerState
    Public ReadOnly Accounts As AccountStore
    Public Realm As Realm
    ''' <summary>The accounts' profiles, records and clans (UserData.vb).</summary>
    Public UserData As UserDataStore
    Public ReadOnly SyncRoot As New Object
    ''' <summary>The sessions that entered chat (have a unique name).</summary>
    Public ReadOnly Users As New List(Of ClientSession)
    Public ReadOnly Channels As New Dictionary(Of String, Channel)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>Offered by 0x0B besides the channels that have users.</summary>
    Public ReadOnly DefaultChannels As String() = {"Chat", "Public Chat 1", "Test"}

    Private ReadOnly m_Random As New Random

    Public Sub New(ByVal Store As AccountStore)
        Accounts = Store
    End Sub

    Public Function NextRandom() As UInteger
        Dim b(3) As Byte
        SyncLock m_Random
            m_Random.NextBytes(b)
        End SyncLock
        Return BitConverter.ToUInt32(b, 0)
    End Function

    Public Function NextRandom(ByVal max As Integer) As Integer
        SyncLock m_Random
            Return m_Random.Next(max)
        End SyncLock
    End Function

    ''' <summary>The user in chat with this unique name, else with this account (a leading * is dropped); Nothing if none. Call under SyncRoot.</summary>
    Public Function FindUser(ByVal Name As String) As ClientSession
        If Name.StartsWith("*") Then Name = Name.Substring(1)
        For Each u As ClientSession In Users
            If String.Equals(u.UniqueName, Name, StringComparison.OrdinalIgnoreCase) Then Return u
        Next
        For Each u As ClientSession In Users
            If String.Equals(u.Account, Name, StringComparison.OrdinalIgnoreCase) Then Return u
        Next
        Return Nothing
    End Function

    ''' <summary>The account name, or name#2, name#3… when it is already in chat. Call under SyncRoot.</summary>
    Public Function MakeUniqueName(ByVal Account As String) As String
        Dim name As String = Account
        Dim n As Integer = 1
        Do While Users.Exists(Function(u) String.Equals(u.UniqueName, name, StringComparison.OrdinalIgnoreCase))
            n += 1
            name = Account & "#" & n
        Loop
        Return name
    End Function
End Class

''' <summary>A chat channel and its users in the order they joined.</summary>
Public Class Channel
    Public ReadOnly Name As String
    Public ReadOnly Flags As UInteger
    Public ReadOnly Members As New List(Of ClientSession)

    Public Sub New(ByVal Name As String)
        Me.Name = Name
    End Sub
End Class
