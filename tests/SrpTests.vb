Imports Entelechy
Imports System.Numerics

''' <summary>
''' WAR3 profiles log on to the Battle.net stand-in (started here on a free loopback port) with SRP (logon type 2),
''' and the client's SRP numbers against the formulas.
''' </summary>
<Collection("Program")>
Public Class SrpTests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.WAR3, {"war3.exe", "Storm.dll", "game.dll"}, "alice", "secret1")
    End Sub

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
