Imports Entelechy

' Options ▸ Accounts (frmAccountOptions), opened as the program opens it, its buttons clicked.
Public Class AccountOptionsTests

    Private Shared Function StartMain(Optional ByVal SettingsXml As String = Nothing) As String
        Dim dir As String = NewAppData()
        If SettingsXml IsNot Nothing Then File.WriteAllText(Path.Combine(dir, "Settings.xml"), SettingsXml)
        EnsureEngine()
        Global.Entelechy.My.MySettings.Default.Splash = False
        Global.Entelechy.My.MySettings.Default.StartupUpdates = False
        Global.Entelechy.My.MyProject.Forms.frmMain.Show()
        Return dir
    End Function

    ''' <summary>Options ▸ Accounts; waits until the selected profile is in the controls.</summary>
    Private Shared Function OpenOptions() As frmAccountOptions
        Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
        If Not Global.Entelechy.My.MyProject.Forms.frmAccountOptions.Visible Then main.mnuOptionsAccounts.PerformClick()
        Dim ao As frmAccountOptions = Global.Entelechy.My.MyProject.Forms.frmAccountOptions
        Assert.True(WaitFor(Function() ao.Visible AndAlso ao.txtProfile.Text = CStr(ao.cmbProfile.SelectedItem)))
        Return ao
    End Function

    Private Shared Sub SelectProfile(ByVal ao As frmAccountOptions, ByVal Index As Integer)
        ao.cmbProfile.SelectedIndex = Index
        Assert.True(WaitFor(Function() ao.txtProfile.Text = CStr(ao.cmbProfile.SelectedItem)))
    End Sub

    ''' <summary>
    ''' Answers the next MessageFrame shown on the form with the named button (cmdYes, cmdOK …) after a few layout
    ''' passes, in which the box must stay within the form.
    ''' </summary>
    Private Shared Sub Answer(ByVal Host As Form, ByVal ButtonName As String)
        Dim t As New Timer With {.Interval = 50}
        Dim ticks As Integer = 0
        AddHandler t.Tick, Sub()
                               Dim box = Host.Controls.Find("msgFrame", False).FirstOrDefault
                               Dim b = If(box Is Nothing, Nothing, TryCast(box.Controls.Find(ButtonName, True).FirstOrDefault, Button))
                               If b Is Nothing Then Exit Sub
                               ticks += 1
                               If ticks < 6 Then Exit Sub
                               t.Dispose()
                               Assert.InRange(box.Height, 1, Host.ClientSize.Height)
                               b.PerformClick()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Types a key into the next frmCDKey and clicks OK; gives whether the dialog took it (else Cancel).</summary>
    Private Shared Function TypeKey(ByVal Key As String) As Func(Of Boolean)
        Dim taken As Boolean? = Nothing
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.OfType(Of frmCDKey).FirstOrDefault
                               If f Is Nothing OrElse Not f.Visible Then Exit Sub
                               t.Dispose()
                               f.Controls.OfType(Of TextBox).First.Text = Key
                               f.AcceptButton.PerformClick()
                               taken = f.DialogResult = DialogResult.OK
                               If Not taken Then CType(f.CancelButton, Button).PerformClick()
                           End Sub
        t.Start()
        Return Function() taken.Value
    End Function

    Private Shared Function Profiles(ByVal Dir As String) As List(Of XElement)
        Return XElement.Load(Path.Combine(Dir, "Settings.xml")).Element("PROFILES").Elements("PROFILE").ToList
    End Function

    Private Shared Function StoredProfile(ByVal Id As Integer, ByVal Account As String, ByVal Product As String) As String
        Return "<PROFILE ID=""" & Id & """ NAME=""P" & Id & """><BNET><ACCOUNT><ACCOUNT>" & Account & "</ACCOUNT></ACCOUNT>" &
               "<CONNECTION><PRODUCT SPAWN=""false"">" & Product & "</PRODUCT><SERVER>127.0.0.1</SERVER></CONNECTION></BNET></PROFILE>"
    End Function

    Private Shared Sub CloseMain()
        Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
        main.Close()
        main.Dispose()
    End Sub

    <Fact>
    Public Sub NewProfileOkWritesSettingsAndAddsItsTab()
        Dim dir As String = StartMain()
        Try
            ' No Settings.xml: frmMain opens the dialog itself and the dialog makes "Profile 1".
            Dim ao As frmAccountOptions = OpenOptions()
            Assert.Equal("Profile 1", ao.txtProfile.Text)
            ao.txtAccount.Text = "alice"
            ao.txtPassword.Text = "secret"
            ao.txtHomeChannel.Text = "Lobby"
            ao.cmbProduct.SelectedIndex = 5 ' STAR
            ao.cmbServer.Text = "U.S. East"
            ao.cmdApply.PerformClick()
            Assert.Equal("useast.battle.net", Profiles(dir)(0).Descendants("SERVER").Single.Value)
            ao.cmbServer.Text = "127.0.0.1"
            ao.cmdOK.PerformClick()

            Dim p As XElement = Profiles(dir).Single
            Assert.Equal("0", p.Attribute("ID").Value)
            Assert.Equal("Profile 1", p.Attribute("NAME").Value)
            Assert.Equal("alice", p.Descendants("ACCOUNT").Last.Value)
            Assert.Empty(p.Descendants("PASSWORD"))
            Assert.Equal("secret", StoredPassword.Decrypt(p.Descendants("PASSCRYPT").Single.Value))
            Assert.Equal("STAR", p.Descendants("PRODUCT").First.Value)
            Assert.Equal("127.0.0.1", p.Descendants("SERVER").Single.Value)
            Assert.Equal("Lobby", p.Descendants("HOMECHANNEL").Single.Value)

            Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
            Assert.Equal(1, main.tbsProfiles.TabCount)
            Assert.Equal("Profile 1", main.tbsProfiles.TabPages(0).Text)
            Assert.Equal("127.0.0.1", CType(main.tbsProfiles.TabPages(0).Tag, BnetClient).Config.Server)
        Finally
            CloseMain()
        End Try
    End Sub

    <Fact>
    Public Sub RemoveAndOkDropsProfilesAndKeepsIdsConsecutive()
        Dim dir As String = StartMain("<SETTINGS><GENERAL/><PROFILES>" & StoredProfile(0, "a", "STAR") & StoredProfile(1, "b", "STAR") &
                                      StoredProfile(2, "c", "W2BN") & StoredProfile(3, "d", "W2BN") & "</PROFILES></SETTINGS>")
        Try
            Dim ao As frmAccountOptions = OpenOptions()
            For i As Integer = 1 To 2
                SelectProfile(ao, 1)
                Answer(ao, "cmdYes")
                ao.cmdRemProfile.PerformClick()
            Next
            Assert.Equal({"P0", "P3"}, ao.cmbProfile.Items.Cast(Of String).ToArray)
            ao.cmdOK.PerformClick()

            Dim p As List(Of XElement) = Profiles(dir)
            Assert.Equal({"0", "1"}, p.Select(Function(x) x.Attribute("ID").Value).ToArray)
            Assert.Equal({"a", "d"}, p.Select(Function(x) x.Descendants("ACCOUNT").Last.Value).ToArray)
            Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
            Assert.Equal({"P0", "P3"}, main.tbsProfiles.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray)
        Finally
            CloseMain()
        End Try
    End Sub

    <Fact>
    Public Sub RemoveSettingsRenumbersEveryLaterProfile()
        Dim dir As String = NewAppData()
        File.WriteAllText(Path.Combine(dir, "Settings.xml"), "<SETTINGS><GENERAL/><PROFILES>" & StoredProfile(0, "a", "STAR") &
                          StoredProfile(1, "b", "STAR") & StoredProfile(2, "c", "STAR") & StoredProfile(3, "d", "STAR") & "</PROFILES></SETTINGS>")
        RemoveSettings(1)
        Assert.Equal({"0", "1", "2"}, Profiles(dir).Select(Function(x) x.Attribute("ID").Value).ToArray)
        Dim cfg As BnetClient.cConfig = Nothing
        LoadSettings(2, cfg)
        Assert.Equal("d", cfg.Account.Username)
    End Sub

    <Fact>
    Public Sub CancelDropsEditsAndTheDialogSizeIsKept()
        Dim dir As String = StartMain("<SETTINGS><GENERAL/><PROFILES>" & StoredProfile(0, "a", "STAR") & "</PROFILES></SETTINGS>")
        Dim before As Size = Global.Entelechy.My.MySettings.Default.Options_Size
        Try
            Dim ao As frmAccountOptions = OpenOptions()
            ao.txtAccount.Text = "changed"
            ao.Size = New Size(ao.Width + 40, ao.Height + 30)
            Dim wanted As Size = ao.Size
            ao.cmdCancel.PerformClick()
            Assert.Equal("a", Profiles(dir).Single.Descendants("ACCOUNT").Last.Value)

            ao = OpenOptions()
            Assert.Equal("a", ao.txtAccount.Text)
            Assert.Equal(wanted, ao.Size)
        Finally
            Global.Entelechy.My.MySettings.Default.Options_Size = before
            CloseMain()
        End Try
    End Sub

    <Fact>
    Public Sub KeyStoreValidatesRefusesDuplicatesAndListsKeysAgain()
        Dim dir As String = StartMain("<SETTINGS><GENERAL/><PROFILES>" & StoredProfile(0, "a", "STAR") & StoredProfile(1, "b", "D2XP") & "</PROFILES></SETTINGS>")
        Dim star As String = "2642972311958"
        Dim d2 As String = ProductKeyCodec.Encode16DigitKey(6, &H123456UI, &H89ABCDEFUI)
        Dim lod As String = ProductKeyCodec.Encode16DigitKey(&HA, &H654321UI, &H1234567UI)
        Try
            Dim ao As frmAccountOptions = OpenOptions()
            SelectProfile(ao, 0)
            Dim taken As Func(Of Boolean) = TypeKey("2642972311957") ' wrong check digit
            ao.cmdNewKey.PerformClick()
            Assert.False(taken())
            Assert.Empty(ao.cmbCDKey.Items)
            taken = TypeKey("2642-97231-1958")
            ao.cmdNewKey.PerformClick()
            Assert.True(taken())
            Assert.Equal({star}, ao.cmbCDKey.Items.Cast(Of String).ToArray)
            TypeKey(star)
            Answer(ao, "cmdOK")
            ao.cmdNewKey.PerformClick()
            Assert.Equal({star}, ao.cmbCDKey.Items.Cast(Of String).ToArray)

            SelectProfile(ao, 1)
            TypeKey(d2)
            ao.cmdNewKey.PerformClick()
            TypeKey(lod)
            ao.cmdNewExp.PerformClick()
            ao.cmdOK.PerformClick()
            Dim saved As XElement = Profiles(dir)(1)
            Assert.Equal("10", saved.Element("BNET").Descendants("EXPKEY").Single.Element("PRODUCT").Value)

            ao = OpenOptions()
            SelectProfile(ao, 1)
            Assert.Equal(lod, ao.cmbEXPKey.Text)
            SelectProfile(ao, 0)
            Assert.Equal(star, ao.cmbCDKey.Text)
            ' A new profile of the same game is offered both stored keys.
            ao.cmdNewProfile.PerformClick()
            Assert.True(WaitFor(Function() ao.txtProfile.Text = "Profile 3"))
            ao.cmbProduct.SelectedIndex = 3 ' D2XP
            Assert.Equal({d2}, ao.cmbCDKey.Items.Cast(Of String).ToArray)
            Assert.Equal({lod}, ao.cmbEXPKey.Items.Cast(Of String).ToArray)
            ao.cmdCancel.PerformClick()
        Finally
            CloseMain()
        End Try
    End Sub

    <Fact>
    Public Sub StylesheetFollowsColoursAndFontAndTypedCssSetsTheControls()
        Dim dir As String = StartMain("<SETTINGS><GENERAL/><PROFILES>" & StoredProfile(0, "a", "STAR") & "</PROFILES></SETTINGS>")
        Try
            Dim ao As frmAccountOptions = OpenOptions()
            ao.txtCSSErrorColor.SelectedColor = Color.Blue
            ao.txtCSSBGGradientColor1.SelectedColor = Color.FromArgb(30, 40, 50)
            ao.cmbCSSFontSize.Text = "14pt"
            Dim css As New clsCSS(ao.txtCSS.Text)
            Assert.Equal("Blue", css.Elements.Find("span.error").Styles.Find("color").Value)
            Assert.Equal("-moz-linear-gradient(top, rgba(30,40,50,255), Black)", css.Elements.Find("body").Styles.Find("background-image").Value)
            Assert.Equal("14pt", css.Elements.Find("body").Styles.Find("font-size").Value)
            Assert.Equal("16pt", css.Elements.Find("img.emoticon").Styles.Find("height").Value)
            Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(ao.txtCSS.Text, "(?m)^body \{").Count)

            ao.txtCSS.Text = "body { background-image: url(bg.png); }"
            Assert.True(ao.optCSSBGImage.Checked)
            Assert.Equal("bg.png", ao.cmdCSSBGImage.Tag)
            ao.txtCSS.Text = "body { background-image: -moz-linear-gradient(Red, Blue); }"
            Assert.Equal(Color.Blue.ToArgb, ao.txtCSSBGGradientColor2.SelectedColor.ToArgb)
            ao.txtCSS.Text = "body { font-size: 9pt; background-color: rgba(1,2,3,255); }" & vbCrLf & "a.user { color: red !important; }"
            Assert.Equal("9pt", ao.cmbCSSFontSize.Text)
            Assert.True(ao.optCSSBGColor.Checked)
            Assert.Equal(Color.FromArgb(1, 2, 3).ToArgb, ao.txtCSSBGColor.SelectedColor.ToArgb)
            Assert.Equal(Color.Red.ToArgb, ao.txtCSSUserColor.SelectedColor.ToArgb)
            ao.cmdOK.PerformClick()
            Assert.Equal("body { font-size: 9pt; background-color: rgba(1,2,3,255); }\na.user { color: red !important; }",
                         Profiles(dir).Single.Descendants("STYLESHEET").Single.Value)
        Finally
            CloseMain()
        End Try
    End Sub

    <Fact>
    Public Sub StatStringEditorParsesAndBuildsTheDiabloStatString()
        StartMain("<SETTINGS><GENERAL/><PROFILES>" & StoredProfile(0, "a", "DRTL") & "</PROFILES></SETTINGS>")
        Try
            Dim ao As frmAccountOptions = OpenOptions()
            ao.txtStatString.Text = "LTRD 5 1 3 10 20 30 40 100 0"
            Dim seen As String = Nothing
            Dim t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of frmStatString).FirstOrDefault
                                   If f Is Nothing OrElse Not f.Visible Then Exit Sub
                                   t.Dispose()
                                   seen = f.txtLevel.Text & "/" & f.cmbClass.SelectedIndex & "/" & f.txtGold.Text
                                   f.txtLevel.Text = "12"
                                   f.cmdOK.PerformClick()
                               End Sub
            t.Start()
            ao.cmdEditStatstring.PerformClick()
            Assert.Equal("5/1/100", seen)
            Assert.Equal("LTRD 12 1 3 10 20 30 40 100 0", ao.txtStatString.Text)
            ao.cmdCancel.PerformClick()
        Finally
            CloseMain()
        End Try
    End Sub

    <Fact>
    Public Sub IdlePreviewExpandsThePlaceholders()
        Dim dir As String = StartMain("<SETTINGS><GENERAL/><PROFILES>" & StoredProfile(0, "a", "STAR") & "</PROFILES></SETTINGS>")
        File.WriteAllText(Path.Combine(dir, "Quotes.txt"), "Carpe diem")
        Try
            Dim ao As frmAccountOptions = OpenOptions()
            ao.txtHomeChannel.Text = "Lobby"
            ao.chkIdle.Checked = True
            ao.txtIdleText.Text = "/me %c %q %v %p"
            Dim expected As String = ResString(Global.Entelechy.My.Resources.ACCOUNTOPTIONS_IDLE_TEXT_EMOTE, "a", "Lobby Carpe diem Entelechy " & Version & " 223ms")
            Assert.True(WaitFor(Function() ao.lblIdleText.Text = expected, 3000), ao.lblIdleText.Text)
            ao.cmdCancel.PerformClick()
        Finally
            CloseMain()
        End Try
    End Sub

End Class
