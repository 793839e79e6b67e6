Imports System.Net.Sockets
Imports Entelechy

''' <summary>
''' Files over BNFTP from the stand-in (serving a folder; BannerFileDownloader always connects to port 6112,
''' so the stand-in also listens on 127.0.0.1:6112 and these tests run one after another), the icons file, the
''' Help ▸ Trouble ban helper and the cookie jar.
''' </summary>
<Collection("Program")>
Public Class FileTransferTests
    Inherits StandInHost

    Private Shared s_Folder As DirectoryInfo
    Private ReadOnly Folder As String
    Private Shared ReadOnly ServedTime As New Date(2020, 5, 6, 7, 8, 9, DateTimeKind.Utc)

    Public Sub New()
        MyBase.New(BnetClient.GameType.STAR, {"Starcraft.exe", "Storm.dll", "Battle.snp"}, MakeFolder(), "alice", "secret1")
        Folder = s_Folder.FullName
    End Sub

    ''' <summary>The served folder: icons.bni whose STAR icon is red, a binary file and an empty one.</summary>
    Private Shared Function MakeFolder() As DirectoryInfo
        s_Folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "bnftp-" & Guid.NewGuid().ToString("N")))
        File.WriteAllBytes(Path.Combine(s_Folder.FullName, "icons.bni"), IconTests.MakeBni((0UI, {"STAR"}, Color.Red, Color.Red)))
        File.WriteAllBytes(Path.Combine(s_Folder.FullName, "ad.bin"), Enumerable.Range(0, 70000).Select(Function(i) CByte(i * 13 And 255)).ToArray())
        File.WriteAllBytes(Path.Combine(s_Folder.FullName, "empty.bin"), New Byte() {})
        For Each f In s_Folder.GetFiles()
            f.LastWriteTimeUtc = ServedTime
        Next
        Return s_Folder
    End Function

    Private Function Download(Name As String, Proxy As BnetClient.cConfig.cProxy) As String
        Dim local As String = NewAppData() & "\got\" & Name
        Using d As New BannerFileDownloader(BnetClient.GameArch.IX86, BnetClient.GameType.STAR, local, Nothing) With {.Server = Net.IPAddress.Loopback, .Proxy = Proxy}
            Assert.True(d.ExecuteRequest())
            Assert.Equal(ServedTime, d.FileTime)
        End Using
        Assert.Equal(File.ReadAllBytes(Path.Combine(Folder, Name)), File.ReadAllBytes(local))
        Assert.Equal(ServedTime, File.GetLastWriteTimeUtc(local))
        Return local
    End Function

    <Fact>
    Public Sub FilesArriveAsServedWithTheirTimeDirectAndThroughASocks5Proxy()
        Download("ad.bin", New BnetClient.cConfig.cProxy)
        Download("empty.bin", New BnetClient.cConfig.cProxy)

        ' A SOCKS5 proxy without log-on that relays one connection to the address it is asked for.
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Dim target As String = Nothing
        Dim relay = Threading.Tasks.Task.Run(
            Sub()
                Using c As TcpClient = listener.AcceptTcpClient(), s As NetworkStream = c.GetStream()
                    Dim hello(3) As Byte, req(9) As Byte
                    s.Read(hello, 0, 4)
                    s.Write({5, 0}, 0, 2)
                    s.Read(req, 0, 10)
                    target = $"{req(4)}.{req(5)}.{req(6)}.{req(7)}:{req(8) * 256 + req(9)}"
                    Using t As New TcpClient(New Net.IPAddress(req.Skip(4).Take(4).ToArray()).ToString(), req(8) * 256 + req(9)), ts As NetworkStream = t.GetStream()
                        s.Write({5, 0, 0, 1, 0, 0, 0, 0, 0, 0}, 0, 10)
                        Threading.Tasks.Task.WaitAny(s.CopyToAsync(ts), ts.CopyToAsync(s))
                    End Using
                End Using
            End Sub)
        Dim port As Integer = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        Download("ad.bin", New BnetClient.cConfig.cProxy With {.Use = True, .Ver = BnetClient.ProxyType.SOCKS5, .IP = Net.IPAddress.Loopback, .Port = CUShort(port)})
        listener.Stop()
        Assert.Equal("127.0.0.1:6112", target)
    End Sub

    <Fact>
    Public Sub ANewerIconsFileFromTheServerReplacesTheCachedIcons()
        Dim dir As String = IconTests.FreshAppData()
        Dim stored As String = Path.Combine(dir, "Store", "icons", "icons.bni")
        File.WriteAllBytes(stored, IconTests.MakeBni((0UI, {"STAR"}, Color.Blue, Color.Blue)))
        File.SetLastWriteTimeUtc(stored, ServedTime.AddDays(-1))
        modIconHandler.ParseIconsDefault()
        Dim png As String = Path.Combine(dir, "Temp", "icons", "icons", "STAR.png")
        Assert.Equal(Color.Blue.ToArgb(), IconTests.Pixel(New Bitmap(New MemoryStream(File.ReadAllBytes(png))), 5, 5))

        Dim a As BnetClient = NewClient("alice", "secret1")
        ' The client in a tab beside another whose user list still shows the old icon: both lists follow the rebuilt cache.
        Dim b As New BnetClient
        b.lvUsers.SmallImageList = New ImageList With {.ImageSize = New Size(28, 14), .ColorDepth = ColorDepth.Depth32Bit}
        b.lvUsers.SmallImageList.Images.Add("STAR", New Bitmap(New MemoryStream(File.ReadAllBytes(png))))
        b.lvUsers.Items.Add("bob", "bob", "STAR")
        Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
        a.Parent.Controls.Add(tabs)
        For Each c As BnetClient In {a, b}
            tabs.TabPages.Add(New TabPage With {.Tag = c})
            tabs.TabPages(tabs.TabPages.Count - 1).Controls.Add(c)
        Next
        a.BNCS_Connect()
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("icons are rebuilt") AndAlso a.lvUsers.SmallImageList IsNot Nothing AndAlso a.lvUsers.SmallImageList.Images.ContainsKey("STAR")), ChatText(a.gChat))
        Assert.True(WaitFor(Function() Color.FromArgb(IconTests.Pixel(b.lvUsers.SmallImageList.Images("STAR"), 5, 5)).R > 200))
        Assert.Equal(ServedTime, File.GetLastWriteTimeUtc(stored))
        Assert.Equal(Color.Red.ToArgb(), IconTests.Pixel(New Bitmap(New MemoryStream(File.ReadAllBytes(png))), 5, 5))
        Assert.Equal(Color.Red.ToArgb(), IconTests.Pixel(a.lvUsers.SmallImageList.Images("STAR"), 5, 5))
        Assert.Equal("STAR", a.lvUsers.Items("alice").ImageKey)
    End Sub

    <Fact>
    Public Sub TheAdShowsAndIsHiddenWhenTheProfileGoesOffline()
        Using banner As New Bitmap(40, 10)
            banner.Save(Path.Combine(Folder, "ad.png"), Imaging.ImageFormat.Png)
        End Using
        File.WriteAllText(Path.Combine(Folder, "ads.txt"), "ad.png http://ads.example/")
        Dim a As BnetClient = NewClient("alice", "secret1")
        a.Config.Display.GetAds = True
        a.BNCS_Connect()
        Dim ad As Func(Of PictureBox) = Function() a.Controls.OfType(Of PictureBox).FirstOrDefault
        Assert.True(WaitFor(Function() ad() IsNot Nothing AndAlso ad().Visible), ChatText(a.gChat))
        a.BNCS_Disconnect(False)
        Assert.False(ad().Visible)
    End Sub

    <Fact>
    Public Sub TheBanHelperAsksForFilesUntilTheServerRefuses()
        Dim a As BnetClient = NewClient("alice", "secret1")
        a.ReadyBan()
        Assert.True(a.IsReadyForBan)
        a.GetBanned()
        Assert.False(a.IsReadyForBan)
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("refused"), 15000), ChatText(a.gChat))
        Assert.Contains("File request " & BnetServer.ClientSession.FileRequestLimit & ": icons.bni received", ChatText(a.gChat))
        Assert.Contains("File request " & (BnetServer.ClientSession.FileRequestLimit + 1) & " refused", ChatText(a.gChat))
        Assert.True(Logged("refused: too many requests"))
    End Sub

    <Fact>
    Public Sub TheCookieJarAnswersTheServerAcrossConnections()
        NewAppData()
        For Each visit In {"""""", """1"""}
            Dim a As BnetClient = NewClient("alice", "secret1")
            a.BNCS_Connect()
            Assert.True(WaitFor(Function() Logged("cookie visits of alice: " & visit)))
            Assert.True(WaitFor(Function() File.Exists(AppData & "\CookieJar.xml") AndAlso File.ReadAllText(AppData & "\CookieJar.xml").Contains("VALUE=""" & (Val(visit.Trim(""""c)) + 1) & """")))
            a.BNCS_Disconnect(False)
        Next
        Dim id As UInteger, time As UInteger, value As String = Nothing
        CookieJar.BakeCookie(&HFFFFFFF0UI, 7, "big", "v")
        CookieJar.EatCookie(id, time, "big", value)
        Assert.Equal((&HFFFFFFF0UI, 7UI, "v"), (id, time, value))
    End Sub

End Class
