Imports System.Reflection
Imports Entelechy
Imports Gecko
Imports Ionic.Zip
Imports ChatType = Entelechy.GeckoChat.ChatType

' The chat view (GeckoChat) on a form, over the engine package unpacked as frmMain_Load unpacks it.
Public Class GeckoChatTests

    Private Shared EngineDir As String

    ''' <summary>A form holding a chat view, as the program's forms hold one.</summary>
    Private Class ChatForm
        Inherits Form
        Public ReadOnly Chat As New GeckoChat With {.Dock = DockStyle.Fill}
        Public Sub New()
            Controls.Add(Chat)
        End Sub
    End Class

    ''' <summary>Unpacks gecko.zip once and starts the engine on it (frmMain_Load), then shows a form with a loaded chat view.</summary>
    Private Shared Function Open() As ChatForm
        If EngineDir Is Nothing Then
            EngineDir = Path.Combine(Path.GetTempPath(), "ent-gecko-" & Guid.NewGuid().ToString("N"))
            Using zReader As New ZipFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gecko.zip"))
                zReader.ExtractAll(EngineDir, ExtractExistingFileAction.OverwriteSilently)
            End Using
            Xpcom.Initialize(EngineDir)
        End If
        Dim frm As New ChatForm
        frm.Show()
        Assert.True(WaitFor(Function() frm.Chat.IsLoaded AndAlso Not Browser(frm.Chat).IsBusy))
        Return frm
    End Function

    Private Shared Function Browser(ByVal Chat As GeckoChat) As GeckoWebBrowser
        Return GetType(GeckoChat).GetProperty("gwBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Chat)
    End Function

    ''' <summary>The rows of the chat table (its own children).</summary>
    Private Shared Function Rows(ByVal Chat As GeckoChat) As List(Of GeckoHtmlElement)
        Return Browser(Chat).Document.Body.GetElementsByTagName("table")(0).ChildNodes.Cast(Of GeckoHtmlElement).ToList()
    End Function

    Private Shared Function Head(ByVal Chat As GeckoChat) As String
        Return Browser(Chat).Document.Head.InnerHtml
    End Function

    <Fact>
    Public Sub AddChatAppendsOneRowPerChatType()
        Using frm = Open()
            Dim c = frm.Chat
            Assert.Equal("Entelechy ChatBox", Browser(c).DocumentTitle)
            c.TimeStampFormat = "[HH:mm]"
            ' type, name, message -> the row's text and the classes of the name and of the text
            Dim cases As Object()() = {
                New Object() {ChatType.None, "", "plain", "plain", Nothing, Nothing},
                New Object() {ChatType.UserChat, "Clan: al", "hi", "<Clan: al> hi", "user", "text usertext"},
                New Object() {ChatType.UserWhisper, "al", "psst", "<al> psst", "user", "whisper usertext"},
                New Object() {ChatType.SelfChat, "me", "yo", "<me> yo", "self", "text usertext"},
                New Object() {ChatType.FriendChat, "fr", "hey", "<fr> hey", "friend", "text usertext"},
                New Object() {ChatType.StatChat, "st", "x", "<st (StatChat)> x", "user", "whisper usertext"},
                New Object() {ChatType.Emote, "al", "waves", "<al waves>", "user", "emote usertext"},
                New Object() {ChatType.D2Emote, "al", "bows", "*al bows*", "d2emote", "d2emote usertext"},
                New Object() {ChatType.ServiceInfo, "BNCS", "info", "[BNCS] info", "protocol", "info"},
                New Object() {ChatType.ServiceError, "BNCS", "err", "[BNCS] err", "protocol", "error"},
                New Object() {ChatType.ServiceSuccess, "BNCS", "ok", "[BNCS] ok", "protocol", "success"},
                New Object() {ChatType.ServiceBroadcast, "BNCS", "all", "[BNCS] all", "protocol", "broadcast"},
                New Object() {ChatType.HelpInfo, "/who", "List|/who x", "/who - List/who x", "info", "whisper"},
                New Object() {ChatType.VerboseInfo, "v", "more", "{v} more", "protocol", "whisper"},
                New Object() {ChatType.JoinLeave_Join, "jo", "joined.", "jo joined.", "user success", "success"},
                New Object() {ChatType.JoinLeave_Leave, "jo", "left.", "jo left.", "user error", "error"}}
            For Each t In cases
                c.AddChat(t(0), t(1), t(2))
            Next
            Dim stamp As String = Now.ToString("[HH:mm]") & ChrW(160)
            Dim r = Rows(c)
            Assert.Equal(cases.Length, r.Count)
            For i As Integer = 0 To cases.Length - 1
                Dim cells = r(i).ChildNodes.Cast(Of GeckoHtmlElement).ToArray()
                Assert.Equal({"timestamp", "chat"}, cells.Select(Function(x) x.ClassName).ToArray())
                Assert.Equal(stamp, cells(0).TextContent)
                Dim contents = cells(1).GetElementsByTagName("div")(0)
                Assert.Equal("contents", contents.ClassName)
                Assert.Equal(cases(i)(3), contents.TextContent.Replace(ChrW(160), " "))
                If cases(i)(4) IsNot Nothing Then
                    Dim parts = contents.ChildNodes.Cast(Of GeckoHtmlElement).ToArray()
                    Assert.Equal(cases(i)(4), parts.First.ClassName)
                    Assert.Equal(cases(i)(5), parts.Last.ClassName)
                End If
                Assert.Equal(cases(i)(0) = ChatType.JoinLeave_Join OrElse cases(i)(0) = ChatType.JoinLeave_Leave, r(i).ClassName = "joinleave")
            Next
            ' the account name without the clan is what the user's name anchor answers to
            Assert.Equal("al", r(1).GetElementsByTagName("a")(0).GetAttribute("name"))
        End Using
    End Sub

    <Fact>
    Public Sub HTMLizeMessageEscapesLinksAndTurnsEmoticonsIntoImages()
        Using frm = Open()
            Dim c = frm.Chat
            c.Emoticons = True
            c.AddChat(ChatType.UserChat, "al", "<b>a & b</b> see http://127.0.0.1:1/page :) ok")
            Dim span = Rows(c)(0).GetElementsByTagName("span")(0)
            Dim html As String = span.InnerHtml
            Assert.Contains("&lt;b&gt;a &amp; b&lt;/b&gt;", html)
            Assert.Equal(0, span.GetElementsByTagName("b").Count)
            Dim link = span.GetElementsByTagName("a")(0)
            Assert.Equal("#http://127.0.0.1:1/page", link.GetAttribute("href"))
            Assert.Equal("URL", link.GetAttribute("name"))
            Dim img = span.GetElementsByTagName("img")(0)
            Assert.Equal("chrome://entelechy/skin/emote/smile.svg", img.GetAttribute("src"))
            Assert.Equal(":)", img.GetAttribute("alt"))
            Assert.True(File.Exists(Path.Combine(EngineDir, "chrome", "skin", "emote", "smile.svg")))
        End Using
    End Sub

    <Fact>
    Public Sub MaxLinesCountsTheChatRowsAndTrimsToNinetyPercent()
        Using frm = Open()
            Dim c = frm.Chat
            c.MaxLines = 10
            For i As Integer = 1 To 10
                c.AddChat(ChatType.UserChat, "al", "m" & i)
            Next
            Assert.Equal(10, Rows(c).Count)
            c.AddChat(ChatType.UserChat, "al", "m11")
            Dim r = Rows(c)
            Assert.Equal(9, r.Count)
            Assert.Contains("m3", r(0).TextContent)
            ' Hidden join/leave rows making up more than a third go first, oldest first.
            c.Clear()
            Assert.True(WaitFor(Function() Not Browser(c).IsBusy))
            c.AddChat(ChatType.UserChat, "al", "first")
            For i As Integer = 1 To 4
                c.AddChat(ChatType.JoinLeave_Join, "j" & i, "joined.")
            Next
            For i As Integer = 1 To 6
                c.AddChat(ChatType.UserChat, "al", "m" & i)
            Next
            r = Rows(c)
            Assert.Equal(9, r.Count)
            Assert.Equal({"j2", "j3", "j4"}, r.Where(Function(x) x.ClassName = "joinleave").Select(Function(x) x.GetElementsByTagName("a")(0).TextContent).ToArray())
            Assert.DoesNotContain(r, Function(x) x.TextContent.Contains("first"))
        End Using
    End Sub

    <Fact>
    Public Sub HideMessagesAndSelectUserActOnOneUsersRows()
        Using frm = Open()
            Dim c = frm.Chat
            c.AddChat(ChatType.UserChat, "al", "one")
            c.AddChat(ChatType.UserChat, "bo", "two")
            c.AddChat(ChatType.JoinLeave_Join, "al", "joined.")
            c.AddChat(ChatType.UserChat, "al", "three")
            c.HideMessages("AL", True)
            Assert.Equal({"display: none;", Nothing, Nothing, "display: none;"}, Rows(c).Select(Function(x) x.GetAttribute("style")).ToArray())
            c.HideMessages("al", False)
            Assert.Equal({"display: table-row;", Nothing, Nothing, "display: table-row;"}, Rows(c).Select(Function(x) x.GetAttribute("style")).ToArray())
            c.SelectUser("bo")
            Dim styles = Rows(c).Select(Function(x) x.GetElementsByTagName("a")(0).GetAttribute("style")).ToArray()
            Assert.Equal({Nothing, "outline: thin dotted white; outline-offset: -3px;", Nothing, Nothing}, styles)
            ' the selection follows new lines
            c.AddChat(ChatType.UserChat, "bo", "four")
            Assert.NotNull(Rows(c)(4).GetElementsByTagName("a")(0).GetAttribute("style"))
        End Using
    End Sub

    <Fact>
    Public Sub TogglesAndSetCSSRewriteTheHead()
        Using frm = Open()
            Dim c = frm.Chat
            Assert.Contains("<title>Entelechy ChatBox</title>", Head(c))
            Assert.Contains("table.chat", Head(c))
            Assert.Matches("\.timestamp\s*\{\s*display: none;", Head(c))
            Assert.Matches("\.joinleave\s*\{\s*display: none;", Head(c))
            c.ToggleTimestamps()
            Assert.DoesNotMatch("\.timestamp\s*\{\s*display: none;", Head(c))
            c.ToggleJoinLeave()
            Assert.DoesNotMatch("\.joinleave\s*\{\s*display: none;", Head(c))
            c.ToggleTimestamps(False)
            Assert.Matches("\.timestamp\s*\{\s*display: none;", Head(c))
            c.ToggleJoinLeave(False)
            Assert.Matches("\.joinleave\s*\{\s*display: none;", Head(c))
            c.SetCSS("body\n{\n color: red;\n}")
            Dim css As String = Browser(c).Document.Head.GetElementsByTagName("style")(0).TextContent
            Assert.Contains("color: red;", css)
            Assert.DoesNotContain("table.chat", css)
            Assert.Equal(1, Browser(c).Document.StyleSheets.Count)
            Assert.Equal("Entelechy ChatBox", Browser(c).DocumentTitle)
        End Using
    End Sub

    <Fact>
    Public Sub ReconnectAlertCountsDownAndRaisesItsResult()
        Using frm = Open()
            Dim c = frm.Chat
            Dim result As Boolean? = Nothing
            AddHandler c.ReconnectResult, Sub(s, e) result = e
            c.ReconnectAlert("Lost <link> & more", 1)
            Dim span = Function() Browser(c).Document.GetHtmlElementById("CONRET")?.GetElementsByTagName("span").Last
            Assert.True(WaitFor(Function() span() IsNot Nothing AndAlso span().TextContent.Contains("Reconnect (1s)")))
            Assert.StartsWith(ChrW(160) & "Lost <link> & more [Reconnect (1s)] [Cancel]", span().TextContent)
            Dim row = Rows(c).Last
            Assert.True(WaitFor(Function() result.HasValue, 5000))
            Assert.True(result.Value)
            ' the message is put back as it was, without the links, and the line is no longer the notice
            Assert.Equal(ChrW(160) & "Lost <link> & more", row.GetElementsByTagName("span").Last.TextContent)
            Assert.Null(Browser(c).Document.GetHtmlElementById("CONRET"))
        End Using
    End Sub

    <Fact>
    Public Sub BadPassAlertCountsDownAndRaisesItsResult()
        Using frm = Open()
            Dim c = frm.Chat
            ' the countdown runs 30 ticks; tick every 20 ms instead of every second
            CType(GetType(GeckoChat).GetProperty("tmrBadPass", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(c), Timers.Timer).Interval = 20
            Dim result As GeckoChat.BadPassEventArgs = Nothing
            AddHandler c.BadPassResult, Sub(s, e) result = e
            c.BadPassAlert(ChatType.ServiceError, "BNCS", "Bad <password> & more", 41, "al", "old", "new")
            Dim span = Function() Browser(c).Document.GetHtmlElementById("BADPASS")?.GetElementsByTagName("span").Last
            Assert.True(WaitFor(Function() span() IsNot Nothing AndAlso span().TextContent.Contains("(")))
            Assert.Matches("^\u00A0Bad <password> & more \[Continue \(\d+s\)\] \[", span().TextContent)
            Dim row = Rows(c).Last
            Assert.True(WaitFor(Function() result IsNot Nothing, 5000))
            Assert.Equal({41, 3}, {result.ID, result.Response})
            Assert.Equal({"al", "new", "old"}, {result.Username, result.Password, result.OldPassword})
            Assert.Equal(ChrW(160) & "Bad <password> & more", row.GetElementsByTagName("span").Last.TextContent)
            ' A prompt counting down on Cancel (the wrong-password one of the SRP log-on) ends in Cancel.
            result = Nothing
            c.BadPassAlert(ChatType.ServiceError, "BNCS", "Wrong password", 50, "al", "old", "")
            Assert.True(WaitFor(Function() span() IsNot Nothing AndAlso span().TextContent.Contains("Cancel (")))
            Assert.True(WaitFor(Function() result IsNot Nothing, 5000))
            Assert.Equal({50, 4}, {result.ID, result.Response})
        End Using
    End Sub

    <Fact>
    Public Sub PainterSkipsHiddenJoinLeaveRows()
        Using frm = Open()
            Dim c = frm.Chat
            c.AddChat(ChatType.UserChat, "al", "hello there")
            c.AddChat(ChatType.JoinLeave_Join, "jo", "has joined the channel.")
            ' success lines are painted green, chat lines white
            Dim green = Function()
                            Dim b = Browser(c)
                            Using bmp As New Bitmap(b.Width, b.Height)
                                b.DrawToBitmap(bmp, New Rectangle(0, 0, b.Width, b.Height))
                                For x As Integer = 0 To bmp.Width - 1
                                    For y As Integer = 0 To bmp.Height - 1
                                        Dim p = bmp.GetPixel(x, y)
                                        If p.G > 150 AndAlso p.R < 80 AndAlso p.B < 80 Then Return True
                                    Next
                                Next
                            End Using
                            Return False
                        End Function
            Assert.False(green())
            c.ToggleJoinLeave(True)
            Assert.True(green())
            ' a keyword font size is painted at the default size
            c.SetCSS("body { font-size: large; }")
            Assert.True(green())
        End Using
    End Sub

End Class
