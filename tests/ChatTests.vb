Imports Entelechy

''' <summary>
''' Profiles log on to the Battle.net stand-in (started here on a free loopback port) and chat with each
''' other through BnetClient as frmMain hosts it.
''' </summary>
<Collection("Program")>
Public Class ChatTests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.STAR, {"Starcraft.exe", "Storm.dll", "Battle.snp"}, "alice", "secret1", "bob", "secret2")
    End Sub

    Private Function Online(c As BnetClient) As BnetClient
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() c.IsOnline), ChatText(c.gChat))
        Return c
    End Function

    <Fact>
    Public Sub LogsOnAndEntersItsHomeChannel()
        Dim a As BnetClient = Online(NewClient("alice", "secret1"))
        Assert.Equal("Test", a.Channel)
        Assert.Equal("alice", a.BNetData.UniqueName)
        Assert.True(a.Status > 1)
        Assert.True(WaitFor(Function() a.lvUsers.Items.ContainsKey("alice")))
        a.BNCS_Disconnect(False)
        Assert.True(a.Status <= 1)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedWithTheServersAnswer()
        Dim a As BnetClient = NewClient("alice", "nope")
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Wrong password for alice")))
        Assert.False(a.IsOnline)
    End Sub

    <Fact>
    Public Sub TwoClientsTalkEmoteWhisperAndLeave()
        Dim a As BnetClient = Online(NewClient("alice", "secret1"))
        Dim b As BnetClient = Online(NewClient("bob", "secret2"))
        Assert.True(WaitFor(Function() a.lvUsers.Items.ContainsKey("bob") AndAlso ChatText(a.gChat).Contains("has joined")))
        b.SendMessage("hello alice")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("<bob>") AndAlso ChatText(a.gChat).Contains("hello alice")))
        Assert.Contains("hello alice", ChatText(b.gChat))
        a.SendMessage("/me waves")
        Assert.True(WaitFor(Function() ChatText(b.gChat).Contains("waves")))
        b.SendMessage("/w alice just for you")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("just for you")))
        Assert.True(WaitFor(Function() ChatText(b.gChat).Contains("just for you")))
        Dim third As BnetClient = Online(NewClient("alice", "secret1"))
        b.SendMessage("/w alice second secret")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("second secret")))
        Assert.DoesNotContain("second secret", ChatText(third.gChat))
        b.BNCS_Disconnect(False)
        Assert.True(WaitFor(Function() Not a.lvUsers.Items.ContainsKey("bob") AndAlso ChatText(a.gChat).Contains("has left")))
    End Sub

    ' A whisper opens the contact's whisper window; typing there whispers back.
    <Fact>
    Public Sub AWhisperOpensTheContactsWindowWhichWhispersBack()
        Dim a As BnetClient = Online(NewClient("alice", "secret1"))
        Dim b As BnetClient = NewClient("bob", "secret2")
        b.Config.Display.WhisWin = 1
        Online(b)
        a.SendMessage("/w bob are you there")
        Assert.True(WaitFor(Function() b.pnlWhispers.Controls.OfType(Of WhisWin).Any(Function(w) CStr(w.Tag) = "alice")))
        Dim win As WhisWin = b.pnlWhispers.Controls.OfType(Of WhisWin).First
        Assert.True(WaitFor(Function() ChatText(win.gWhisper).Contains("are you there")))
        win.txtSend.Text = "yes I am"
        win.cmdSend.PerformClick()
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("yes I am")))
    End Sub

    <Fact>
    Public Sub LongLinesArriveSplitAndUtf8SurvivesTheRoundTrip()
        Dim a As BnetClient = Online(NewClient("alice", "secret1", True))
        Dim b As BnetClient = Online(NewClient("bob", "secret2", True))
        Dim text As String = String.Join(" ", Enumerable.Range(1, 60).Select(Function(i) "w" & i)) & " end"
        b.SendMessage(text)
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("end"), 15000))
        Assert.Contains(text.Substring(0, 200), ChatText(a.gChat))
        b.SendMessage("Grüße ☺")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Grüße ☺"), 15000))
    End Sub

    <Fact>
    Public Sub ADroppedConnectionStartsTheReconnectCountdown()
        Dim a As BnetClient = NewClient("alice", "secret1")
        a.Config.AutoReconnect = True
        a.Config.DefaultReconnect = 30
        Online(a)
        Server.Kill()
        Assert.True(WaitFor(Function() a.Status = BnetClient.STATUS_DISCONNECTED AndAlso ChatText(a.gChat).Contains("Connection lost")))
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Reconnect")))
    End Sub

End Class
