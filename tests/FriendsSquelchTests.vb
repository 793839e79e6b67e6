Imports System.Reflection
Imports Entelechy

''' <summary>
''' The main chat's user menu (opened by a right click in the user list) for friends and squelch, the phrase
''' filter, the idle message and the chat log, between two clients on the Battle.net stand-in.
''' </summary>
<Collection("Program")>
Public Class FriendsSquelchTests
    Inherits StandInHost

    Private ReadOnly Dir As String

    Public Sub New()
        MyBase.New(BnetClient.GameType.STAR, {"Starcraft.exe", "Storm.dll", "Battle.snp"}, "alice", "secret1", "bob", "secret2")
        Dir = AppData
    End Sub

    Private Function Online(c As BnetClient, profile As String) As BnetClient
        c.Config.Account.ProfileName = profile
        c.Config = c.Config
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() c.IsOnline), ChatText(c.gChat))
        Return c
    End Function

    ''' <summary>
    ''' A right click on the user in the user list, handed to the list as the mouse hands it; picks the item from the
    ''' menu that opens (the menu runs its own message loop until it is closed, as after a click on an item).
    ''' </summary>
    Private Sub PickFromUserList(c As BnetClient, user As String, item As MenuItem)
        Assert.True(WaitFor(Function() c.lvUsers.Items.ContainsKey(user)))
        Dim popped As Boolean = False, returned As Boolean = False
        Dim onPopup As EventHandler = Sub() popped = True
        AddHandler c.mnuUser.Popup, onPopup
        Dim pick As Action = Nothing
        pick = Sub()
                   If returned Then Exit Sub
                   If Not popped Then
                       c.BeginInvoke(pick)
                       Exit Sub
                   End If
                   item.PerformClick()
                   GetType(ContextMenu).GetMethod("Hide", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(c.mnuUser, Nothing)
               End Sub
        c.BeginInvoke(pick)
        Dim b As Rectangle = c.lvUsers.Items(user).Bounds
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c.lvUsers, {New MouseEventArgs(MouseButtons.Right, 1, b.X + 4, b.Y + b.Height \ 2, 0)})
        returned = True
        RemoveHandler c.mnuUser.Popup, onPopup
        Assert.True(popped)
    End Sub

    ''' <summary>The text of the rows the view hides.</summary>
    Private Shared Function HiddenText(chat As GeckoChat) As String
        Dim browser = GetType(GeckoChat).GetProperty("gwBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chat)
        Return String.Join("|", CType(browser.Document.GetElementsByTagName("tr"), IEnumerable).Cast(Of Gecko.GeckoHtmlElement).Where(Function(r) ("" & r.GetAttribute("style")).Contains("none")).Select(Function(r) r.TextContent))
    End Function

    <Fact>
    Public Sub AFriendAddedFromTheUserMenuIsAFriendUntilRemoved()
        Dim a As BnetClient = Online(NewClient("alice", "secret1"), "A")
        Dim b As BnetClient = NewClient("bob", "secret2")
        b.Config.Account.Client.UDPPlug = True
        Online(b, "B")
        ' bob's plug (no UDP answer) shows in alice's list; alice answered.
        Assert.True(WaitFor(Function() a.lvUsers.Items.ContainsKey("bob") AndAlso a.lvUsers.Items("bob").ImageKey = "FLAG_10"))
        Assert.Equal("STAR", a.lvUsers.Items("alice").ImageKey)
        PickFromUserList(a, "bob", a.mnuFriend)
        Assert.True(WaitFor(Function() a.IsFriend("bob")))
        a.SendMessage("/f l")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("1: bob, using Starcraft in the channel Test.")))
        PickFromUserList(a, "bob", a.mnuFriend)
        Assert.True(WaitFor(Function() Not a.IsFriend("bob") AndAlso ChatText(a.gChat).Contains("Removed bob")))
    End Sub

    <Fact>
    Public Sub SquelchHidesAUsersLinesLettingGoShowsThemAndTheFilterHidesAPhrase()
        Dim a As BnetClient = Online(NewClient("alice", "secret1"), "A")
        Dim b As BnetClient = Online(NewClient("bob", "secret2"), "B")
        a.Config.FilterList.Add("forbidden")
        b.SendMessage("line before")
        b.SendMessage("a forbidden word")
        b.SendMessage("plain line")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("plain line")))
        Assert.DoesNotContain("forbidden", ChatText(a.gChat))

        PickFromUserList(a, "bob", a.mnuSquelch)
        Assert.Contains("line before", HiddenText(a.gChat))
        Assert.True(WaitFor(Function() a.lvUsers.Items("bob").ImageKey = "FLAG_20" AndAlso ChatText(a.gChat).Contains("bob has been squelched.")))
        b.SendMessage("while squelched")
        ' The line has reached alice's connection once her own later question is answered.
        b.SendMessage("/whoami")
        Assert.True(WaitFor(Function() ChatText(b.gChat).Contains("You are bob")))
        a.SendMessage("/whoami")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("You are alice")))
        Dim saved As New BnetClient.cConfig
        LoadSettings(a.Index, saved)
        Assert.Equal({"bob"}, saved.SquelchList.Cast(Of String))

        PickFromUserList(a, "bob", a.mnuSquelch)
        Assert.DoesNotContain("line before", HiddenText(a.gChat))
        b.SendMessage("after letting go")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("after letting go")))
        Assert.DoesNotContain("while squelched", ChatText(a.gChat))
        LoadSettings(a.Index, saved)
        Assert.Empty(saved.SquelchList)
    End Sub

    <Fact>
    Public Sub TheIdleMessageGoesOutWithEveryPlaceholderFilled()
        Dim a As BnetClient = NewClient("alice", "secret1")
        a.Config.Idle.IdleOn = True
        a.Config.Idle.IdleTime = 1
        a.Config.Idle.IdleText = "idle %1 %a %b %c %d %l %o %p %q %r %s %t %u %v end"
        Online(a, "A")
        Dim b As BnetClient = Online(NewClient("bob", "secret2"), "B")
        ' The shortest idle interval is a minute: the last idle message is put that far back.
        GetType(BnetClient).GetField("LastIdle", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(a, Now.AddMinutes(-1))
        Assert.True(WaitFor(Function() ChatText(b.gChat).Contains("idle alice")))
        Dim line As String = ChatText(b.gChat).Substring(ChatText(b.gChat).IndexOf("idle alice")).Replace(ChrW(160), " ")
        Assert.True(Text.RegularExpressions.Regex.IsMatch(line, "^idle alice \S+ .* Test .* alice .*Entelechy .+ end", Text.RegularExpressions.RegexOptions.Singleline), line)
        Assert.DoesNotMatch("%[1abcdlopqrstuv]", line)
    End Sub

    <Fact>
    Public Sub EachProfilesChatLogHoldsItsOwnLines()
        Dim a As BnetClient = NewClient("alice", "secret1")
        Dim b As BnetClient = NewClient("bob", "secret2")
        a.Config.LogChat = True
        b.Config.LogChat = True
        Online(a, "A")
        Online(b, "B")
        b.SendMessage("/w alice only for alice")
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("only for alice")))
        Dim day As String = Now.ToString("yyyy-MM-dd") & ".html"
        Dim logA As String = File.ReadAllText(Path.Combine(Dir, "Logs", "A", day))
        Dim logB As String = File.ReadAllText(Path.Combine(Dir, "Logs", "B", day))
        Assert.Contains("Logged on as alice", logA)
        Assert.Contains("only for alice", logA)
        Assert.DoesNotContain(vbCr & vbCr, logA)
        Assert.DoesNotContain("Logged on as alice", logB)
        Assert.Contains("Logged on as bob", logB)
        Assert.Empty(Directory.GetFiles(Path.Combine(Dir, "Logs")))
    End Sub

End Class
