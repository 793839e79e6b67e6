Imports Entelechy

''' <summary>
''' A D2DV profile with Realm on logs on to the stand-in's realm (MCP) after the chat log-on and enters chat as
''' its character; an account without characters is told so.
''' </summary>
<Collection("Program")>
Public Class RealmTests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.D2DV, {"Game.exe", "Bnclient.dll", "D2Client.dll"}, "alice", "secret1", "bob", "secret2")
    End Sub

    Private Function RealmClient(account As String, password As String) As BnetClient
        Dim c As BnetClient = NewClient(account, password)
        c.Config.Account.Client.D2Realm = True
        Return c
    End Function

    <Fact>
    Public Sub RealmProfileEntersChatAsTheCharacterItNames()
        For Each name As String In {"AliceSorc", "AliceBarb"}
            Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BnetServer.exe")}"" --char alice {name} ""{AccountsPath}""") With {.UseShellExecute = False}).WaitForExit()
        Next
        Dim b As BnetClient = NewClient("bob", "secret2")
        b.BNCS_Connect()
        Assert.True(WaitFor(Function() b.IsOnline), ChatText(b.gChat))
        Dim a As BnetClient = RealmClient("alice", "secret1")
        a.Config.Account.StatString = "AliceBarb"
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() b.lvUsers.Items.ContainsKey("alice")), ChatText(a.gChat))
        Assert.Equal("VD2DLocal,AliceBarb,level 1", CStr(b.lvUsers.Items("alice").Tag))
        Assert.Contains("Characters: AliceSorc, AliceBarb.", ChatText(a.gChat))
        Assert.True(Logged("realm character logon alice AliceBarb: ok"))
    End Sub

    <Fact>
    Public Sub AccountWithoutCharactersReportsIt()
        Dim c As BnetClient = RealmClient("bob", "secret2")
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(c.gChat).Contains("The account bob has no characters on this realm.") AndAlso c.IsOnline), ChatText(c.gChat))
        Assert.True(Logged("realm character list of bob: 0"))
    End Sub

End Class
