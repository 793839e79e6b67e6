Imports Entelechy
Imports System.Net.Sockets
Imports System.Numerics

''' <summary>
''' J04: WAR3 profiles log on to the Battle.net stand-in (started here on a free loopback port) with SRP (logon type 2),
''' and the client's SRP numbers against the formulas.
''' </summary>
<Collection("Program")>
Public Class SrpTests
    Implements IDisposable

    Private ReadOnly Server As Process
    Private ReadOnly Port As Integer
    Private ReadOnly Hashes As String
    Private ReadOnly Forms As New List(Of Form)
    Private ReadOnly ServerLog As New List(Of String)

    Public Sub New()
        Dim dir As String = NewAppData()
        Dim engine As String = Path.Combine(dir, "engine")
        Using zip As New Ionic.Zip.ZipFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gecko.zip"))
            zip.ExtractAll(engine)
        End Using
        Gecko.Xpcom.Initialize(engine)
        Hashes = Path.Combine(dir, "Hashes")
        Directory.CreateDirectory(Path.Combine(Hashes, "WAR3"))
        For Each f As String In {"war3.exe", "Storm.dll", "game.dll"}
            File.WriteAllBytes(Path.Combine(Hashes, "WAR3", f), Enumerable.Range(0, 1500).Select(Function(i) CByte((i * 7 + f.Length) And 255)).ToArray)
        Next
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim accounts As String = Path.Combine(dir, "accounts.txt")
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BnetServer.exe")
        Process.Start(New ProcessStartInfo("mono", $"""{exe}"" --add alice secret1 ""{accounts}""") With {.UseShellExecute = False}).WaitForExit()
        Server = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" {Port} ""{accounts}""") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim ready As New Threading.ManualResetEvent(False)
        AddHandler Server.OutputDataReceived, Sub(sender, e)
                                                  If e.Data Is Nothing Then Exit Sub
                                                  SyncLock ServerLog
                                                      ServerLog.Add(e.Data)
                                                  End SyncLock
                                                  If e.Data.StartsWith("listening") Then ready.Set()
                                              End Sub
        Server.BeginOutputReadLine()
        Server.BeginErrorReadLine()
        Assert.True(ready.WaitOne(20000))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Forms
            f.Dispose()
        Next
        If Not Server.HasExited Then Server.Kill()
    End Sub

    ''' <summary>A client on its own window, as a tab holds it, with a WAR3 profile (empty CD key) on the stand-in.</summary>
    Private Function NewClient(account As String, password As String) As BnetClient
        Dim f As New Form With {.Size = New Size(700, 500)}
        Dim c As New BnetClient With {.Dock = DockStyle.Fill}
        f.Controls.Add(c)
        Forms.Add(f)
        f.Show()
        Dim cfg As New BnetClient.cConfig
        cfg.Server = "127.0.0.1:" & Port
        cfg.HashPath = Hashes
        cfg.AutoReconnect = False
        cfg.Account.Username = account
        cfg.Account.Password = password
        cfg.Account.HomeChannel = "Test"
        cfg.Account.Client.Product = BnetClient.GameType.WAR3
        c.Config = cfg
        Assert.True(WaitFor(Function() c.gChat.IsLoaded))
        Return c
    End Function

    Private Function Logged(text As String) As Boolean
        SyncLock ServerLog
            Return ServerLog.Any(Function(l) l.Contains(text))
        End SyncLock
    End Function

    <Fact>
    Public Sub War3ProfileLogsOnWithSrpAndEntersChat()
        Dim a As BnetClient = NewClient("Alice", "SECRET1")
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() a.IsOnline), ChatText(a.gChat))
        Assert.Equal("Test", a.Channel)
        Assert.True(Logged("SRP proof from alice: ok"))
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedWithTheServersAnswer()
        Dim a As BnetClient = NewClient("alice", "nope")
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Wrong password for alice")))
        Assert.False(a.IsOnline)
        Assert.True(Logged("wrong password"))
    End Sub

    <Fact>
    Public Sub UnknownAccountIsCreatedFromThePromptWithSrpAndLogsOn()
        Dim c As BnetClient = NewClient("carol", "pw3")
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(c.gChat).Contains("does not exist")))
        c.gChat.EndBadPass(1)
        Assert.True(WaitFor(Function() c.IsOnline), ChatText(c.gChat))
        Assert.True(Logged("create SRP account carol from"))
    End Sub

    Private Shared Function H(ParamArray parts As Byte()()) As Byte()
        Return Security.Cryptography.SHA1.Create.ComputeHash(parts.SelectMany(Function(p) p).ToArray)
    End Function

    Private Shared Function LE(n As BigInteger) As Byte()
        Dim b As Byte() = n.ToByteArray
        Array.Resize(b, 32)
        Return b
    End Function

    <Fact>
    Public Sub SrpNumbersFollowTheFormulas()
        ' a = 5, b = 7: A = 47^5, and B - v = 47^7.
        Dim N As BigInteger = BigInteger.Parse("0F8FF1A8B619918032186B68CA092B5557E976C78C73212D91216F6658523C787", Globalization.NumberStyles.HexNumber)
        Dim salt As Byte() = Enumerable.Range(1, 32).Select(Function(i) CByte(i)).ToArray
        Dim client As New SRP("Alice", "Secret", {5})
        Assert.Equal(LE(229345007), client.PublicKey)
        Dim x As New BigInteger(H(salt, H(Text.Encoding.ASCII.GetBytes("ALICE:SECRET"))).Concat({CByte(0)}).ToArray)
        Dim v As BigInteger = BigInteger.ModPow(47, x, N)
        Assert.Equal(LE(v), client.Verifier(salt))
        Dim B As Byte() = LE((v + BigInteger.Pow(47, 7)) Mod N)
        Dim hb As Byte() = H(B)
        Dim u As Long = CLng(hb(0)) << 24 Or CLng(hb(1)) << 16 Or CLng(hb(2)) << 8 Or hb(3)
        Dim S As Byte() = LE(BigInteger.ModPow(BigInteger.Pow(47, 7), 5 + u * x, N))
        Dim even As Byte() = H(Enumerable.Range(0, 16).Select(Function(i) S(2 * i)).ToArray)
        Dim odd As Byte() = H(Enumerable.Range(0, 16).Select(Function(i) S(2 * i + 1)).ToArray)
        Dim K As Byte() = Enumerable.Range(0, 40).Select(Function(i) If(i Mod 2 = 0, even(i \ 2), odd(i \ 2))).ToArray
        Dim gn As Byte() = H(New Byte() {47}).Zip(H(LE(N)), Function(p, q) CByte(p Xor q)).ToArray
        Dim M1 As Byte() = H(gn, H(Text.Encoding.ASCII.GetBytes("ALICE")), salt, LE(229345007), B, K)
        Assert.Equal(M1, client.Proof(salt, B))
        Assert.False(client.CheckServerProof(New Byte(19) {}))
        Assert.True(client.CheckServerProof(H(LE(229345007), M1, K)))
    End Sub

End Class
