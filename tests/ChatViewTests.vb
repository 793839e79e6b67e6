Imports System.Reflection
Imports Entelechy
Imports Gecko
Imports ChatType = Entelechy.GeckoChat.ChatType

' The chat view in use: it follows new lines, the wheel scrolls back, clicks reach names, join lines show.
Public Class ChatViewTests

    Private Shared Function Browser(ByVal Chat As GeckoChat) As GeckoWebBrowser
        Return GetType(GeckoChat).GetProperty("gwBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Chat)
    End Function

    ''' <summary>A small form holding the control, shown, once the engine is started on the package beside the tests.</summary>
    Private Shared Function Open(ByVal View As Control, ByVal Chat As Func(Of GeckoChat)) As Form
        Dim engine As String = Path.Combine(Path.GetTempPath(), "ent-gecko-" & Guid.NewGuid().ToString("N"))
        Using zip As New Ionic.Zip.ZipFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gecko.zip"))
            zip.ExtractAll(engine)
        End Using
        Xpcom.Initialize(engine)
        Dim frm As New Form With {.Size = New Size(320, 160)}
        View.Dock = DockStyle.Fill
        frm.Controls.Add(View)
        frm.Show()
        Assert.True(WaitFor(Function() Chat().IsLoaded AndAlso Not Browser(Chat()).IsBusy AndAlso Browser(Chat()).Document.Head.InnerHtml.Contains("table.chat")))
        Return frm
    End Function

    ''' <summary>Raises one of the browser control's own mouse handlers, as the window system does.</summary>
    Private Shared Sub Mouse(ByVal Chat As GeckoChat, ByVal Handler As String, ByVal e As MouseEventArgs)
        GetType(Control).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Browser(Chat), {e})
    End Sub

    ''' <summary>Whether the painted view shows a pixel of the colour.</summary>
    Private Shared Function Shows(ByVal Chat As GeckoChat, ByVal Wanted As Func(Of Color, Boolean)) As Boolean
        Dim b = Browser(Chat)
        Using bmp As New Bitmap(b.Width, b.Height)
            b.DrawToBitmap(bmp, New Rectangle(0, 0, b.Width, b.Height))
            For x As Integer = 0 To bmp.Width - 1
                For y As Integer = 0 To bmp.Height - 1
                    If Wanted(bmp.GetPixel(x, y)) Then Return True
                Next
            Next
        End Using
        Return False
    End Function

    Private Shared ReadOnly Green As Func(Of Color, Boolean) = Function(p) p.G > 150 AndAlso p.R < 80 AndAlso p.B < 80
    Private Shared ReadOnly Red As Func(Of Color, Boolean) = Function(p) p.R > 150 AndAlso p.G < 80 AndAlso p.B < 80

    <Fact>
    Public Sub ALongChatStaysAtItsNewestLineAndTheWheelBringsTheFirstBack()
        Dim c As New GeckoChat
        Using frm = Open(c, Function() c)
            c.AddChat(ChatType.ServiceSuccess, "BNCS", "first line")
            For i As Integer = 1 To 30
                c.AddChat(ChatType.UserChat, "al", "line " & i & " of a chat long enough to wrap in a narrow view")
            Next
            c.AddChat(ChatType.ServiceError, "BNCS", "newest line")
            Dim root = Browser(c).Document.DocumentElement
            Assert.True(root.ScrollHeight > 4 * root.OffsetHeight)
            Assert.Equal(root.ScrollHeight - root.OffsetHeight, root.ScrollTop)
            Assert.True(c.AtBottom)
            Assert.True(Shows(c, Red))
            Assert.False(Shows(c, Green))
            For i As Integer = 1 To 40
                Mouse(c, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 10, 10, 120))
            Next
            Assert.Equal(0, root.ScrollTop)
            Assert.False(c.AtBottom)
            Assert.True(Shows(c, Green))
            Assert.False(Shows(c, Red))
        End Using
    End Sub

    <Fact>
    Public Sub AClickOnANameInAPaintedLineRaisesTheNameEvent()
        Dim c As New GeckoChat
        Using frm = Open(c, Function() c)
            c.AddChat(ChatType.UserChat, "Clan: bob", "hello")
            Dim names As New List(Of String)
            Dim ups As Integer = 0
            AddHandler c.UserNameClick, Sub(s, e) names.Add(e.Account)
            AddHandler c.MouseUp, Sub(s, e) ups += 1
            ' the line starts 2 pixels down with "<Clan: bob>"; its text ends well before the right edge
            Mouse(c, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 8, 6, 0))
            Assert.Equal({"bob"}, names)
            Mouse(c, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 300, 6, 0))
            Assert.Equal(1, names.Count)
            Assert.Equal(1, ups)
        End Using
    End Sub

    <Fact>
    Public Sub AnInChatFormTakesTheRoomOfItsMessageNotOfItsStyleSheet()
        Dim c As New GeckoChat
        Using frm = Open(c, Function() c)
            c.AddChat(ChatType.ServiceSuccess, "BNCS", "first line")
            c.ShowChangePassword(ChatType.ServiceError, "BNCS", "Change password", "pw")
            Dim root = Browser(c).Document.DocumentElement
            Assert.True(root.ScrollHeight <= root.OffsetHeight, root.ScrollHeight & " > " & root.OffsetHeight)
            Assert.True(Shows(c, Green))
        End Using
    End Sub

    <Fact>
    Public Sub AProfileWithJoinLeaveOnShowsJoinLinesFromItsFirstJoin()
        NewAppData()
        Dim client As New BnetClient
        Dim cfg As New BnetClient.cConfig
        Assert.True(cfg.Display.JoinLeave)
        client.Config = cfg
        Using frm = Open(client, Function() client.gChat)
            client.gChat.AddChat(ChatType.JoinLeave_Join, "jo", "has joined the channel.")
            Assert.True(Shows(client.gChat, Green))
        End Using
    End Sub

End Class
