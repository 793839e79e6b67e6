Imports Entelechy

' Start-up through frmMain_Load, as the program's own start runs it.
<Collection("Program")>
Public Class StartupTests

    Friend Const TwoProfiles As String =
        "<SETTINGS><GENERAL/><PROFILES>" &
        "<PROFILE ID=""0"" NAME=""One""><BNET><ACCOUNT><ACCOUNT>alice</ACCOUNT><PASSWORD>pw1</PASSWORD><EMAIL>a@b.c</EMAIL></ACCOUNT>" &
        "<CONNECTION><PRODUCT SPAWN=""true"">STAR</PRODUCT><HOMECHANNEL>Test</HOMECHANNEL><SERVER>127.0.0.1</SERVER></CONNECTION></BNET>" &
        "<CONFIGURATION><CHAT><UTF8>true</UTF8><MAXLINES>300</MAXLINES></CHAT><UI><TIMESTAMP ENABLED=""false"">HH:mm</TIMESTAMP></UI>" &
        "<NETWORK><PROXY ENABLED=""true""><IP>10.1.2.3</IP><PORT>1081</PORT><VER>SOCKS5</VER><USER>u</USER><PASS>p</PASS></PROXY></NETWORK>" &
        "<SQUELCH><USER>spammer</USER></SQUELCH></CONFIGURATION>" &
        "<IDLE ENABLED=""true""><TIME SONG=""false"">5</TIME><TEXT>/me is idle</TEXT></IDLE></PROFILE>" &
        "<PROFILE ID=""1"" NAME=""Two""><BNET><ACCOUNT><ACCOUNT>bob</ACCOUNT><PASSWORD>pw2</PASSWORD></ACCOUNT>" &
        "<CONNECTION><PRODUCT SPAWN=""false"">W2BN</PRODUCT><SERVER>127.0.0.1</SERVER></CONNECTION></BNET></PROFILE>" &
        "</PROFILES></SETTINGS>"

    Friend Shared Sub QuietStart()
        EnsureEngine()
        Global.Entelechy.My.MySettings.Default.Splash = False
        Global.Entelechy.My.MySettings.Default.StartupUpdates = False
    End Sub

    <Fact>
    Public Sub TwoProfilesGiveTwoTabsAndClosingSavesThemBack()
        Dim dir As String = NewAppData()
        File.WriteAllText(Path.Combine(dir, "Settings.xml"), TwoProfiles)
        QuietStart()
        Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
        Try
            main.Show()
            Assert.Equal(2, main.tbsProfiles.TabCount)
            Dim one As BnetClient = CType(main.tbsProfiles.TabPages(0).Tag, BnetClient)
            Dim two As BnetClient = CType(main.tbsProfiles.TabPages(1).Tag, BnetClient)
            Assert.Equal("One", main.tbsProfiles.TabPages(0).Text)
            Assert.Equal("alice", one.Config.Account.Username)
            Assert.Equal(BnetClient.GameType.W2BN, two.Config.Account.Client.Product)
            Assert.True(WaitFor(Function() one.gChat.IsLoaded AndAlso two.gChat.IsLoaded))
        Finally
            main.Close()
        End Try
        ' Closing wrote every profile back (the password encrypted); reading it again gives the same values.
        Dim saved As XElement = XElement.Load(Path.Combine(dir, "Settings.xml"))
        Assert.Null(saved.Descendants("PASSWORD").FirstOrDefault)
        Assert.NotEqual("pw1", saved.Descendants("PASSCRYPT").First.Value)
        Assert.False(File.Exists(Path.Combine(dir, "Settings.bak")))
        Dim c As New BnetClient.cConfig
        modSettings.LoadSettings(0, c)
        Assert.Equal("pw1", c.Account.Password)
        Assert.Equal("a@b.c", c.Account.EMail)
        Assert.Equal("Test", c.Account.HomeChannel)
        Assert.True(c.Account.Client.Spawn)
        Assert.True(c.UTF8)
        Assert.Equal(300UI, c.Display.MaxLines)
        Assert.False(c.Display.TimeStampEnabled)
        Assert.Equal("HH:mm", c.Display.TimeStamp)
        Assert.True(c.Proxy.Use)
        Assert.Equal("10.1.2.3", c.Proxy.IP.ToString)
        Assert.Equal(CUShort(1081), c.Proxy.Port)
        Assert.Equal(BnetClient.ProxyType.SOCKS5, c.Proxy.Ver)
        Assert.Equal("p", c.Proxy.Pass)
        Assert.Equal({"spammer"}, c.SquelchList.Cast(Of String).ToArray)
        Assert.True(c.Idle.IdleOn)
        Assert.Equal(CUShort(5), c.Idle.IdleTime)
        Assert.Equal("/me is idle", c.Idle.IdleText)
        ' A profile whose CONNECTION has no PRODUCT still loads.
        saved.Descendants("CONNECTION").Last.Element("PRODUCT").Remove()
        saved.Save(Path.Combine(dir, "Settings.xml"))
        modSettings.LoadSettings(1, c)
        Assert.Equal("bob", c.Account.Username)
        ' The binary, decimal and hex conversions answer input without digits with their message.
        Assert.Equal(Global.Entelechy.My.Resources.CONVERT_BINARY_LENGTH_ERR, NumericConversions.BtoD("none"))
        Assert.Equal(Global.Entelechy.My.Resources.CONVERT_DECIMAL_LENGTH_ERR, NumericConversions.DtoB(""))
        Assert.Equal(Global.Entelechy.My.Resources.CONVERT_HEXADECIMAL_LENGTH_ERR, NumericConversions.HtoD("xyz"))
    End Sub

    <Fact>
    Public Sub WithoutProfilesTheAccountOptionsOpen()
        NewAppData()
        QuietStart()
        Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
        Try
            main.Show()
            Assert.Equal(0, main.tbsProfiles.TabCount)
            Assert.True(Global.Entelechy.My.MyProject.Forms.frmAccountOptions.Visible)
        Finally
            Global.Entelechy.My.MyProject.Forms.frmAccountOptions.Close()
            main.Close()
        End Try
    End Sub

    ' The program's own start (mono Entelechy.exe): a Settings.bak left by an interrupted save replaces Settings.xml,
    ' and Temp\old (what an update replaced) is removed.
    <Fact>
    Public Sub StartRestoresTheBackupAndRemovesOldUpdateFiles()
        Dim app As String = Path.Combine(Path.GetTempPath(), "ent-app-" & Guid.NewGuid().ToString("N"))
        Dim built As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)
        Directory.CreateDirectory(app)
        For Each f As String In Directory.GetFiles(built)
            File.Copy(f, Path.Combine(app, Path.GetFileName(f)))
        Next
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gecko.zip"), Path.Combine(app, "gecko.zip"), True)
        File.WriteAllText(Path.Combine(app, "Settings.xml"), "<SETTINGS><PROFILES/></SETTINGS>")
        File.WriteAllText(Path.Combine(app, "Settings.bak"), TwoProfiles)
        Directory.CreateDirectory(Path.Combine(app, "Temp", "old"))
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(app, "Entelechy.exe") & """ /offline")
        psi.UseShellExecute = False
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(psi)
            Try
                Assert.True(WaitFor(Function() Not File.Exists(Path.Combine(app, "Settings.bak")) AndAlso
                                               Not Directory.Exists(Path.Combine(app, "Temp", "old")), 30000))
                Assert.Contains("alice", File.ReadAllText(Path.Combine(app, "Settings.xml")))
            Finally
                p.Kill()
            End Try
        End Using
    End Sub

End Class
