Imports Entelechy

' J01: start-up through frmMain_Load, as the program's own start runs it.
Public Class StartupTests

    Private Shared Sub QuietStart()
        EnsureEngine()
        Global.Entelechy.My.MySettings.Default.Splash = False
        Global.Entelechy.My.MySettings.Default.StartupUpdates = False
    End Sub

    <Fact>
    Public Sub TwoProfilesGiveTwoTabsWithTheirConfigAndChatPage()
        Dim dir As String = NewAppData()
        File.WriteAllText(Path.Combine(dir, "Settings.xml"),
            "<SETTINGS><GENERAL/><PROFILES>" &
            "<PROFILE ID=""0"" NAME=""One""><BNET><ACCOUNT><ACCOUNT>alice</ACCOUNT><PASSWORD>pw1</PASSWORD></ACCOUNT>" &
            "<CONNECTION><PRODUCT SPAWN=""false"">STAR</PRODUCT><HOMECHANNEL>Test</HOMECHANNEL><SERVER>127.0.0.1</SERVER></CONNECTION></BNET></PROFILE>" &
            "<PROFILE ID=""1"" NAME=""Two""><BNET><ACCOUNT><ACCOUNT>bob</ACCOUNT><PASSWORD>pw2</PASSWORD></ACCOUNT>" &
            "<CONNECTION><PRODUCT SPAWN=""false"">W2BN</PRODUCT><SERVER>127.0.0.1</SERVER></CONNECTION></BNET></PROFILE>" &
            "</PROFILES></SETTINGS>")
        QuietStart()
        Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
        Try
            main.Show()
            Assert.Equal(2, main.tbsProfiles.TabCount)
            Dim one As BnetClient = CType(main.tbsProfiles.TabPages(0).Tag, BnetClient)
            Dim two As BnetClient = CType(main.tbsProfiles.TabPages(1).Tag, BnetClient)
            Assert.Equal("One", main.tbsProfiles.TabPages(0).Text)
            Assert.Equal("alice", one.Config.Account.Username)
            Assert.Equal("pw1", one.Config.Account.Password)
            Assert.Equal(BnetClient.GameType.W2BN, two.Config.Account.Client.Product)
            Assert.True(WaitFor(Function() one.gChat.IsLoaded AndAlso two.gChat.IsLoaded))
        Finally
            main.Close()
            main.Dispose()
        End Try
    End Sub

End Class
