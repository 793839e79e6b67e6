Imports Entelechy
Imports System.Reflection

''' <summary>
''' The account tools through the chat view's own forms and handlers against the Battle.net stand-in: password
''' change for a classic (0x31) and a WAR3 (0x55/0x56) account, a refused change from the bad-logon prompt, the e-mail
''' asked for, changed and used for a password reset.
''' </summary>
<Collection("Program")>
Public Class AccountToolsTests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.STAR, {"Starcraft.exe", "Storm.dll", "Battle.snp"}, "alice", "secret1")
    End Sub

    ''' <summary>Fills the page's fields (a try may fill them through the DOM), then clicks the element as the chat view's mouse-up would.</summary>
    ''' <summary>A client whose profile has a name, as every saved profile has.</summary>
    Friend Shared Function Named(c As BnetClient) As BnetClient
        c.Config.Account.ProfileName = c.Config.Account.Username
        Return c
    End Function

    Friend Shared Sub Submit(chat As GeckoChat, target As String, ParamArray fields As String())
        Dim browser = GetType(GeckoChat).GetField("_gwBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chat)
        For i As Integer = 0 To fields.Length - 2 Step 2
            browser.Document.GetHtmlElementById(fields(i)).SetAttribute("value", fields(i + 1))
        Next
        Dim element As Gecko.GeckoHtmlElement = If(target.StartsWith("#"), CType(browser.Document.GetElementsByTagName("a"), IEnumerable(Of Gecko.GeckoHtmlElement)).Last(Function(a) a.GetAttribute("href") = target), browser.Document.GetHtmlElementById(target))
        Dim args = Activator.CreateInstance(GetType(Gecko.DomMouseEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {element, Gecko.GeckoMouseButton.Left, 0, 0}, Nothing)
        GetType(GeckoChat).GetMethod("gwBrowse_DomMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(chat, {browser, args})
    End Sub

    <Fact>
    Public Sub ChangedPasswordLogsOnNextTimeAndTheOldOneIsRefused()
        Dim a As BnetClient = AccountToolsTests.Named(NewClient("alice", "secret1"))
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() a.IsOnline), ChatText(a.gChat))
        a.gChat.ShowChangePassword(GeckoChat.ChatType.ServiceInfo, "BNCS", "Change password", a.Config.Account.Password)
        Submit(a.gChat, "cmdSetPassword", "txtPassword", "newpw1")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Password of alice changed.") AndAlso a.IsOnline), ChatText(a.gChat))
        Dim saved As New BnetClient.cConfig
        LoadSettings(0, saved)
        Assert.Equal("newpw1", saved.Account.Password)
        Dim b As BnetClient = NewClient("alice", "newpw1")
        b.BNCS_Connect()
        Assert.True(WaitFor(Function() b.IsOnline), ChatText(b.gChat))
        Dim c As BnetClient = NewClient("alice", "secret1")
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(c.gChat).Contains("Wrong password for alice")))
    End Sub

    <Fact>
    Public Sub RefusedChangeFromThePromptLeavesTheProfilesPassword()
        Dim a As BnetClient = AccountToolsTests.Named(NewClient("alice", "nope"))
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Wrong password for alice")))
        a.gChat.ShowChangePassword(GeckoChat.ChatType.ServiceInfo, "BNCS", "Change password", a.Config.Account.Password)
        Submit(a.gChat, "cmdSetPassword", "txtPassword", "newpw2")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("The password could not be changed. [Reset")), ChatText(a.gChat))
        Assert.Equal("nope", a.Config.Account.Password)
        Assert.True(Logged("change password alice from"))
        Assert.True(Logged(": failed"))
        ' The refusal's prompt offers the change again, with the current and the new password.
        Submit(a.gChat, "#CHANGEP")
        Submit(a.gChat, "savePass", "oldpassword", "secret1", "newpassword", "newpw2")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Password of alice changed.") AndAlso a.IsOnline), ChatText(a.gChat))
        Assert.Equal("newpw2", a.Config.Account.Password)
    End Sub

    <Fact>
    Public Sub EMailIsAskedForChangedAndUsedForAReset()
        Dim a As BnetClient = AccountToolsTests.Named(NewClient("alice", "secret1"))
        a.Config.Account.EMail = "old@example.org"
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() Logged("set e-mail of alice to old@example.org: kept")))
        a.gChat.ShowChangeEMail(GeckoChat.ChatType.ServiceInfo, "BNCS", "Change e-mail", a.Config.Account.EMail)
        Submit(a.gChat, "cmdSetEMail", "txtEMail", "new@example.org")
        Assert.True(WaitFor(Function() Logged("change e-mail of alice to new@example.org: changed")))
        Assert.Equal("new@example.org", a.Config.Account.EMail)
        Assert.EndsWith(vbTab & "new@example.org", File.ReadAllText(AccountsPath).TrimEnd())
        a.Config.Account.Change.PassReset = True
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() Logged("password reset alice (new@example.org) from")))
        Assert.True(Logged(": mail to new@example.org"))
    End Sub

End Class

''' <summary>The SRP password change of a WAR3 account (0x55/0x56) from the chat view's form.</summary>
<Collection("Program")>
Public Class AccountToolsWar3Tests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.WAR3, {"war3.exe", "Storm.dll", "game.dll"}, "alice", "secret1")
    End Sub

    <Fact>
    Public Sub ChangedSrpPasswordLogsOnNextTimeAndTheOldOneIsRefused()
        Dim a As BnetClient = AccountToolsTests.Named(NewClient("alice", "secret1"))
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() a.IsOnline), ChatText(a.gChat))
        a.gChat.ShowChangePassword(GeckoChat.ChatType.ServiceInfo, "BNCS", "Change password", a.Config.Account.Password)
        AccountToolsTests.Submit(a.gChat, "cmdSetPassword", "txtPassword", "newpw3")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Password of alice changed.") AndAlso a.IsOnline), ChatText(a.gChat))
        Assert.True(Logged("SRP change password alice: changed"))
        Dim c As BnetClient = NewClient("alice", "secret1")
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(c.gChat).Contains("Wrong password for alice")))
    End Sub

End Class
