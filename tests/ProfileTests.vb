Imports Entelechy

''' <summary>Profiles opened through BnetClient.GetUIProfile against the Battle.net stand-in and its user data.</summary>
Public Module ProfileHelpers
    ''' <summary>A line of the stand-in's user data file (its key's backslashes escaped).</summary>
    Function UserLine(account As String, key As String, value As String) As String
        Return account & vbTab & key.Replace("\", "\\") & vbTab & value
    End Function

    ''' <summary>Opens the user's profile as the user menus do and gives the viewer in its window.</summary>
    Function OpenProfile(Of T As Control)(c As BnetClient, user As String) As T
        c.GetUIProfile(user, Nothing)
        Dim f As Form = Application.OpenForms.Cast(Of Form).Last(Function(x) x.Tag Is c)
        Return f.Controls.OfType(Of T).Single
    End Function

    Function GoOnline(c As BnetClient) As BnetClient
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() c.IsOnline), ChatText(c.gChat))
        Return c
    End Function
End Module

<Collection("Program")>
Public Class ProfileTests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.STAR, {"Starcraft.exe", "Storm.dll", "Battle.snp"}, "alice", "secret1", "bob", "secret2")
    End Sub

    Protected Overrides ReadOnly Property UserData As String()
        Get
            Return {UserLine("bob", "profile\location", "Paris"), UserLine("bob", "profile\description", "line one\r\nline two"),
                    UserLine("bob", "record\STAR\0\wins", "12"), UserLine("bob", "record\STAR\0\losses", "3"),
                    UserLine("bob", "record\STAR\0\last game result", "WIN"), UserLine("bob", "record\STAR\0\last game", "30000000 0"),
                    UserLine("bob", "record\STAR\1\rating", "1500"), UserLine("bob", "DynKey\STAR\1\rank", "7")}
        End Get
    End Property

    <Fact>
    Public Sub AnotherUsersProfileFillsTheViewerAndItsProductTab()
        Dim a As BnetClient = GoOnline(NewClient("alice", "secret1"))
        Dim v As BNProfile = OpenProfile(Of BNProfile)(a, "bob")
        Assert.True(WaitFor(Function() ChatText(v.gwDescription).Contains("line two") AndAlso v.tbsRecord.TabPages.Contains(v.tabSTAR)))
        Assert.Contains("Paris", ChatText(v.gwLocation))
        Assert.False(v.pnlProfile.Controls.Contains(v.txtLocation))
        Assert.Equal("Record: 12-3", v.lblSTARNormalRecord.Text)
        Assert.Contains("WIN on ", v.lblSTARNormalLastGame.Text)
        Assert.Equal("#7", v.lblSTARLadderRankValue.Text)
        Assert.False(v.tbsRecord.TabPages.Contains(v.tabSEXP))
    End Sub

    ' Display.AccountInfo after log-on; one's own profile opens editable and what Save writes is read back.
    <Fact>
    Public Sub OwnProfileSavedIsWhatTheNextReadGives()
        Dim a As BnetClient = GoOnline(NewClient("alice", "secret1"))
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("Account created:") AndAlso ChatText(a.gChat).Contains("Time logged:")))
        Dim v As BNProfile = OpenProfile(Of BNProfile)(a, "alice")
        Assert.True(WaitFor(Function() v.pnlProfile.Controls.Contains(v.txtLocation) AndAlso v.tbsRecord.TabCount = 0))
        v.sLocation = "Berlin"
        v.sDescription = "about me"
        v.Parent.Controls.OfType(Of Button).Single.PerformClick()
        Dim w As BNProfile = OpenProfile(Of BNProfile)(a, "alice")
        Assert.True(WaitFor(Function() w.sLocation = "Berlin"))
        Assert.Equal("about me", w.sDescription)
    End Sub

End Class

<Collection("Program")>
Public Class W3ProfileTests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.WAR3, {"war3.exe", "Storm.dll", "game.dll"}, "alice", "secret1")
    End Sub

    Protected Overrides ReadOnly Property UserData As String()
        Get
            Return {UserLine("alice", "profile\location", "home.example"), UserLine("alice", "W3\WAR3\ladder\SOLO", "10 5 3 2 150 42"),
                    UserLine("alice", "W3\WAR3\races", "30 10 5 5 0 0 0 0 3 1 0 0"), UserLine("alice", "clan\tag", "ABC"),
                    UserLine("alice", "clan\rank", "2"), UserLine("alice", "clan\joined", "30000000 0"),
                    UserLine("Clan ABC", "name", "Alpha Clan"), UserLine("Clan ABC", "W3\WAR3\ladder\CLNS", "20 4 2 1 30000 3")}
        End Get
    End Property

    ''' <summary>Clicks the icon button; while the picker is open, Act runs on it.</summary>
    Private Shared Sub PickIcon(v As W3Profile, act As Action(Of frmW3IconSelection))
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f As frmW3IconSelection = Application.OpenForms.OfType(Of frmW3IconSelection).FirstOrDefault
                               If f Is Nothing OrElse Not f.Visible Then Exit Sub
                               t.Stop()
                               act(f)
                           End Sub
        t.Start()
        v.cmdIcon.PerformClick()
        t.Dispose()
    End Sub

    <Fact>
    Public Sub AWar3RecordFillsW3ProfileAndChoosingAnIconChangesIt()
        Dim a As BnetClient = GoOnline(NewClient("alice", "secret1"))
        Dim v As W3Profile = OpenProfile(Of W3Profile)(a, "alice")
        Assert.True(WaitFor(Function() v.lblClanName.Text = "Alpha Clan" AndAlso v.pnlWAR3LadderClan.Controls.Count > 0 AndAlso a.W3Icons IsNot Nothing))
        Assert.Equal("ABC", v.lblClanName.Tag)
        Assert.Equal("Grunt", v.lblClanRanking.Text)
        Assert.Equal("home.example", v.txtHomepage.Text)
        Assert.Equal("alice", v.lblUserName.Text)
        Assert.Equal({"30", "10", "75%"}, {v.lblWAR3PlayPersonalHumanWins.Text, v.lblWAR3PlayPersonalHumanLosses.Text, v.lblWAR3PlayPersonalHumanPercent.Text})
        Assert.Equal({"38", "16"}, {v.lblWAR3PlayPersonalTotalWins.Text, v.lblWAR3PlayPersonalTotalLosses.Text})
        Assert.StartsWith("SOLO: level 3, 10-5, rank #42", v.pnlWAR3LadderPersonal.Controls.OfType(Of Label).Single.Text)
        Assert.StartsWith("CLNS: level 2, 20-4, rank #3", v.pnlWAR3LadderClan.Controls.OfType(Of Label).Single.Text)

        ' The chosen icon's portrait is taken from the cache, so nothing is downloaded.
        IO.Directory.CreateDirectory(Icons_Temp & "WAR3\Portrait")
        Using ms As New IO.MemoryStream, b As New Bitmap(8, 8)
            b.Save(ms, Imaging.ImageFormat.Gif)
            IO.File.WriteAllBytes(Icons_Temp & "WAR3\Portrait\WAR3_W3H2.gif", ms.ToArray)
        End Using
        PickIcon(v, Sub(f)
                        f.cmbIcons.SelectedIndex = Array.FindIndex(a.W3Icons, Function(i) i.Icon = "W3H2")
                        f.cmdSet.PerformClick()
                    End Sub)
        Dim w As W3Profile = OpenProfile(Of W3Profile)(a, "alice")
        Assert.True(WaitFor(Function() CStr(w.cmdIcon.Tag) = "W3H2"))
        Dim Preselected As String = Nothing
        PickIcon(w, Sub(f)
                        Preselected = CType(f.cmbIcons.SelectedItem, BnetClient.W3IconList).Icon
                        f.cmdClose.PerformClick()
                    End Sub)
        Assert.Equal("W3H2", Preselected)
    End Sub

End Class
