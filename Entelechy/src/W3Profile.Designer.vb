Partial Class W3Profile
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(W3Profile))
        Me.txtAdditionalInformation = New System.Windows.Forms.RichTextBox()
        Me.lblAdditionalInformation = New System.Windows.Forms.Label()
        Me.txtHomepage = New System.Windows.Forms.RichTextBox()
        Me.lblHomepage = New System.Windows.Forms.Label()
        Me.pnlInfo = New System.Windows.Forms.TableLayoutPanel()
        Me.grpWAR3Ladder = New System.Windows.Forms.GroupBox()
        Me.tabWAR3Ladder = New System.Windows.Forms.TabControl()
        Me.tabWAR3LadderPersonal = New System.Windows.Forms.TabPage()
        Me.pnlWAR3LadderPersonal = New System.Windows.Forms.TableLayoutPanel()
        Me.tabWAR3LadderTeam = New System.Windows.Forms.TabPage()
        Me.pnlWAR3LadderTeam = New System.Windows.Forms.TableLayoutPanel()
        Me.tabWAR3LadderClan = New System.Windows.Forms.TabPage()
        Me.pnlWAR3LadderClan = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlProfile = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlUserInfo = New System.Windows.Forms.TableLayoutPanel()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblJoinDate = New System.Windows.Forms.Label()
        Me.lblJoin = New System.Windows.Forms.Label()
        Me.lblClanRanking = New System.Windows.Forms.Label()
        Me.lblClanRank = New System.Windows.Forms.Label()
        Me.lblClanName = New System.Windows.Forms.Label()
        Me.lblClan = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.pctClanRank = New System.Windows.Forms.PictureBox()
        Me.pctClanInfo = New System.Windows.Forms.PictureBox()
        Me.pctWebProfile = New System.Windows.Forms.PictureBox()
        Me.grpWAR3Play = New System.Windows.Forms.GroupBox()
        Me.tabWAR3Play = New System.Windows.Forms.TabControl()
        Me.tabWAR3PlayPersonal = New System.Windows.Forms.TabPage()
        Me.pnlWAR3PlayPersonal = New System.Windows.Forms.TableLayoutPanel()
        Me.lblWAR3PlayPersonalTournamentLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalTournamentWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalTotalPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalTotalLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalTotalWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalTotal = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalNightElfPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalNightElfLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalNightElfWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalNightElf = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalUndeadPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalUndeadWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalUndead = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalOrcPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalUndeadLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalOrcWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalOrc = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalHumanPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalOrcLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalHumanLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalHumanWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalHuman = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalRandomPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalRandomLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalRandomWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalRandom = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalTournamentPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayPersonalTournament = New System.Windows.Forms.Label()
        Me.tabWAR3PlayClan = New System.Windows.Forms.TabPage()
        Me.pnlWAR3PlayClan = New System.Windows.Forms.TableLayoutPanel()
        Me.lblWAR3PlayClanTournamentWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanTotalPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanTotalLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanTotalWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanTotal = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanNightElfPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanNightElfLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanNightElfWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanNightElf = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanUndeadPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanUndeadWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanUndead = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanOrcPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanUndeadLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanOrcWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanOrc = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanHumanPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanOrcLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanHumanLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanHumanWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanHuman = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanRandomPercent = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanRandomLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanRandomWins = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanRandom = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanTournamentLosses = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanTournament = New System.Windows.Forms.Label()
        Me.lblWAR3PlayClanTournamentPercent = New System.Windows.Forms.Label()
        Me.pnlIcon = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdIcon = New System.Windows.Forms.Button()
        Me.pctIcon = New System.Windows.Forms.PictureBox()
        Me.ttUI = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlInfo.SuspendLayout()
        Me.grpWAR3Ladder.SuspendLayout()
        Me.tabWAR3Ladder.SuspendLayout()
        Me.tabWAR3LadderPersonal.SuspendLayout()
        Me.tabWAR3LadderTeam.SuspendLayout()
        Me.tabWAR3LadderClan.SuspendLayout()
        Me.pnlProfile.SuspendLayout()
        Me.pnlUserInfo.SuspendLayout()
        CType(Me.pctClanRank, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctClanInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctWebProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpWAR3Play.SuspendLayout()
        Me.tabWAR3Play.SuspendLayout()
        Me.tabWAR3PlayPersonal.SuspendLayout()
        Me.pnlWAR3PlayPersonal.SuspendLayout()
        Me.tabWAR3PlayClan.SuspendLayout()
        Me.pnlWAR3PlayClan.SuspendLayout()
        Me.pnlIcon.SuspendLayout()
        CType(Me.pctIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtAdditionalInformation
        '
        Me.txtAdditionalInformation.BackColor = System.Drawing.Color.Black
        Me.pnlProfile.SetColumnSpan(Me.txtAdditionalInformation, 2)
        resources.ApplyResources(Me.txtAdditionalInformation, "txtAdditionalInformation")
        Me.txtAdditionalInformation.ForeColor = System.Drawing.Color.White
        Me.txtAdditionalInformation.Name = "txtAdditionalInformation"
        '
        'lblAdditionalInformation
        '
        resources.ApplyResources(Me.lblAdditionalInformation, "lblAdditionalInformation")
        Me.pnlProfile.SetColumnSpan(Me.lblAdditionalInformation, 2)
        Me.lblAdditionalInformation.ForeColor = System.Drawing.Color.White
        Me.lblAdditionalInformation.Name = "lblAdditionalInformation"
        '
        'txtHomepage
        '
        Me.txtHomepage.BackColor = System.Drawing.Color.Black
        Me.pnlProfile.SetColumnSpan(Me.txtHomepage, 2)
        resources.ApplyResources(Me.txtHomepage, "txtHomepage")
        Me.txtHomepage.ForeColor = System.Drawing.Color.White
        Me.txtHomepage.Name = "txtHomepage"
        '
        'lblHomepage
        '
        resources.ApplyResources(Me.lblHomepage, "lblHomepage")
        Me.pnlProfile.SetColumnSpan(Me.lblHomepage, 2)
        Me.lblHomepage.ForeColor = System.Drawing.Color.White
        Me.lblHomepage.Name = "lblHomepage"
        '
        'pnlInfo
        '
        resources.ApplyResources(Me.pnlInfo, "pnlInfo")
        Me.pnlInfo.Controls.Add(Me.grpWAR3Ladder, 1, 0)
        Me.pnlInfo.Controls.Add(Me.pnlProfile, 0, 0)
        Me.pnlInfo.Name = "pnlInfo"
        '
        'grpWAR3Ladder
        '
        Me.grpWAR3Ladder.Controls.Add(Me.tabWAR3Ladder)
        resources.ApplyResources(Me.grpWAR3Ladder, "grpWAR3Ladder")
        Me.grpWAR3Ladder.ForeColor = System.Drawing.Color.White
        Me.grpWAR3Ladder.Name = "grpWAR3Ladder"
        Me.grpWAR3Ladder.TabStop = False
        '
        'tabWAR3Ladder
        '
        Me.tabWAR3Ladder.Controls.Add(Me.tabWAR3LadderPersonal)
        Me.tabWAR3Ladder.Controls.Add(Me.tabWAR3LadderTeam)
        Me.tabWAR3Ladder.Controls.Add(Me.tabWAR3LadderClan)
        resources.ApplyResources(Me.tabWAR3Ladder, "tabWAR3Ladder")
        Me.tabWAR3Ladder.Name = "tabWAR3Ladder"
        Me.tabWAR3Ladder.SelectedIndex = 0
        '
        'tabWAR3LadderPersonal
        '
        Me.tabWAR3LadderPersonal.BackColor = System.Drawing.Color.Black
        Me.tabWAR3LadderPersonal.Controls.Add(Me.pnlWAR3LadderPersonal)
        resources.ApplyResources(Me.tabWAR3LadderPersonal, "tabWAR3LadderPersonal")
        Me.tabWAR3LadderPersonal.Name = "tabWAR3LadderPersonal"
        '
        'pnlWAR3LadderPersonal
        '
        resources.ApplyResources(Me.pnlWAR3LadderPersonal, "pnlWAR3LadderPersonal")
        Me.pnlWAR3LadderPersonal.Name = "pnlWAR3LadderPersonal"
        '
        'tabWAR3LadderTeam
        '
        Me.tabWAR3LadderTeam.BackColor = System.Drawing.Color.Black
        Me.tabWAR3LadderTeam.Controls.Add(Me.pnlWAR3LadderTeam)
        resources.ApplyResources(Me.tabWAR3LadderTeam, "tabWAR3LadderTeam")
        Me.tabWAR3LadderTeam.Name = "tabWAR3LadderTeam"
        '
        'pnlWAR3LadderTeam
        '
        resources.ApplyResources(Me.pnlWAR3LadderTeam, "pnlWAR3LadderTeam")
        Me.pnlWAR3LadderTeam.Name = "pnlWAR3LadderTeam"
        '
        'tabWAR3LadderClan
        '
        Me.tabWAR3LadderClan.BackColor = System.Drawing.Color.Black
        Me.tabWAR3LadderClan.Controls.Add(Me.pnlWAR3LadderClan)
        resources.ApplyResources(Me.tabWAR3LadderClan, "tabWAR3LadderClan")
        Me.tabWAR3LadderClan.Name = "tabWAR3LadderClan"
        '
        'pnlWAR3LadderClan
        '
        resources.ApplyResources(Me.pnlWAR3LadderClan, "pnlWAR3LadderClan")
        Me.pnlWAR3LadderClan.Name = "pnlWAR3LadderClan"
        '
        'pnlProfile
        '
        resources.ApplyResources(Me.pnlProfile, "pnlProfile")
        Me.pnlProfile.Controls.Add(Me.lblAdditionalInformation, 0, 3)
        Me.pnlProfile.Controls.Add(Me.lblHomepage, 0, 1)
        Me.pnlProfile.Controls.Add(Me.txtAdditionalInformation, 0, 4)
        Me.pnlProfile.Controls.Add(Me.txtHomepage, 0, 2)
        Me.pnlProfile.Controls.Add(Me.pnlUserInfo, 1, 0)
        Me.pnlProfile.Controls.Add(Me.grpWAR3Play, 0, 5)
        Me.pnlProfile.Controls.Add(Me.pnlIcon, 0, 0)
        Me.pnlProfile.Name = "pnlProfile"
        '
        'pnlUserInfo
        '
        resources.ApplyResources(Me.pnlUserInfo, "pnlUserInfo")
        Me.pnlUserInfo.Controls.Add(Me.lblName, 0, 0)
        Me.pnlUserInfo.Controls.Add(Me.lblJoinDate, 0, 7)
        Me.pnlUserInfo.Controls.Add(Me.lblJoin, 0, 6)
        Me.pnlUserInfo.Controls.Add(Me.lblClanRanking, 1, 5)
        Me.pnlUserInfo.Controls.Add(Me.lblClanRank, 0, 4)
        Me.pnlUserInfo.Controls.Add(Me.lblClanName, 1, 3)
        Me.pnlUserInfo.Controls.Add(Me.lblClan, 0, 2)
        Me.pnlUserInfo.Controls.Add(Me.lblUserName, 1, 1)
        Me.pnlUserInfo.Controls.Add(Me.pctClanRank, 0, 5)
        Me.pnlUserInfo.Controls.Add(Me.pctClanInfo, 0, 3)
        Me.pnlUserInfo.Controls.Add(Me.pctWebProfile, 0, 1)
        Me.pnlUserInfo.Name = "pnlUserInfo"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.pnlUserInfo.SetColumnSpan(Me.lblName, 2)
        Me.lblName.ForeColor = System.Drawing.Color.Gold
        Me.lblName.Name = "lblName"
        '
        'lblJoinDate
        '
        resources.ApplyResources(Me.lblJoinDate, "lblJoinDate")
        Me.lblJoinDate.AutoEllipsis = True
        Me.pnlUserInfo.SetColumnSpan(Me.lblJoinDate, 2)
        Me.lblJoinDate.Name = "lblJoinDate"
        '
        'lblJoin
        '
        resources.ApplyResources(Me.lblJoin, "lblJoin")
        Me.pnlUserInfo.SetColumnSpan(Me.lblJoin, 2)
        Me.lblJoin.ForeColor = System.Drawing.Color.Gold
        Me.lblJoin.Name = "lblJoin"
        '
        'lblClanRanking
        '
        resources.ApplyResources(Me.lblClanRanking, "lblClanRanking")
        Me.lblClanRanking.AutoEllipsis = True
        Me.lblClanRanking.Name = "lblClanRanking"
        '
        'lblClanRank
        '
        resources.ApplyResources(Me.lblClanRank, "lblClanRank")
        Me.pnlUserInfo.SetColumnSpan(Me.lblClanRank, 2)
        Me.lblClanRank.ForeColor = System.Drawing.Color.Gold
        Me.lblClanRank.Name = "lblClanRank"
        '
        'lblClanName
        '
        resources.ApplyResources(Me.lblClanName, "lblClanName")
        Me.lblClanName.AutoEllipsis = True
        Me.lblClanName.Name = "lblClanName"
        Me.lblClanName.UseMnemonic = False
        '
        'lblClan
        '
        resources.ApplyResources(Me.lblClan, "lblClan")
        Me.pnlUserInfo.SetColumnSpan(Me.lblClan, 2)
        Me.lblClan.ForeColor = System.Drawing.Color.Gold
        Me.lblClan.Name = "lblClan"
        '
        'lblUserName
        '
        resources.ApplyResources(Me.lblUserName, "lblUserName")
        Me.lblUserName.AutoEllipsis = True
        Me.lblUserName.Name = "lblUserName"
        '
        'pctClanRank
        '
        resources.ApplyResources(Me.pctClanRank, "pctClanRank")
        Me.pctClanRank.Name = "pctClanRank"
        Me.pctClanRank.TabStop = False
        '
        'pctClanInfo
        '
        Me.pctClanInfo.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.pctClanInfo, "pctClanInfo")
        Me.pctClanInfo.Image = My.Resources.Resources.claninfo
        Me.pctClanInfo.Name = "pctClanInfo"
        Me.pctClanInfo.TabStop = False
        '
        'pctWebProfile
        '
        Me.pctWebProfile.Cursor = System.Windows.Forms.Cursors.Hand
        resources.ApplyResources(Me.pctWebProfile, "pctWebProfile")
        Me.pctWebProfile.Image = My.Resources.Resources.webprofile
        Me.pctWebProfile.Name = "pctWebProfile"
        Me.pctWebProfile.TabStop = False
        '
        'grpWAR3Play
        '
        Me.pnlProfile.SetColumnSpan(Me.grpWAR3Play, 2)
        Me.grpWAR3Play.Controls.Add(Me.tabWAR3Play)
        resources.ApplyResources(Me.grpWAR3Play, "grpWAR3Play")
        Me.grpWAR3Play.ForeColor = System.Drawing.Color.White
        Me.grpWAR3Play.Name = "grpWAR3Play"
        Me.grpWAR3Play.TabStop = False
        '
        'tabWAR3Play
        '
        Me.tabWAR3Play.Controls.Add(Me.tabWAR3PlayPersonal)
        Me.tabWAR3Play.Controls.Add(Me.tabWAR3PlayClan)
        resources.ApplyResources(Me.tabWAR3Play, "tabWAR3Play")
        Me.tabWAR3Play.Multiline = True
        Me.tabWAR3Play.Name = "tabWAR3Play"
        Me.tabWAR3Play.SelectedIndex = 0
        '
        'tabWAR3PlayPersonal
        '
        Me.tabWAR3PlayPersonal.BackColor = System.Drawing.Color.Black
        Me.tabWAR3PlayPersonal.Controls.Add(Me.pnlWAR3PlayPersonal)
        resources.ApplyResources(Me.tabWAR3PlayPersonal, "tabWAR3PlayPersonal")
        Me.tabWAR3PlayPersonal.Name = "tabWAR3PlayPersonal"
        '
        'pnlWAR3PlayPersonal
        '
        Me.pnlWAR3PlayPersonal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlWAR3PlayPersonal, "pnlWAR3PlayPersonal")
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTournamentLosses, 2, 9)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTournamentWins, 1, 9)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTotalPercent, 3, 7)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTotalLosses, 2, 7)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTotalWins, 1, 7)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTotal, 0, 7)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalNightElfPercent, 3, 4)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalNightElfLosses, 2, 4)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalNightElfWins, 1, 4)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalNightElf, 0, 4)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalUndeadPercent, 3, 3)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalUndeadWins, 1, 3)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalUndead, 0, 3)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalOrcPercent, 3, 2)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalUndeadLosses, 2, 3)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalOrcWins, 1, 2)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalOrc, 0, 2)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalHumanPercent, 3, 1)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalOrcLosses, 2, 2)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalHumanLosses, 2, 1)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalHumanWins, 1, 1)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalHuman, 0, 1)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalPercent, 3, 0)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalLosses, 2, 0)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalWins, 1, 0)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalRandomPercent, 3, 5)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalRandomLosses, 2, 5)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalRandomWins, 1, 5)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalRandom, 0, 5)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTournamentPercent, 3, 9)
        Me.pnlWAR3PlayPersonal.Controls.Add(Me.lblWAR3PlayPersonalTournament, 0, 9)
        Me.pnlWAR3PlayPersonal.Name = "pnlWAR3PlayPersonal"
        '
        'lblWAR3PlayPersonalTournamentLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTournamentLosses, "lblWAR3PlayPersonalTournamentLosses")
        Me.lblWAR3PlayPersonalTournamentLosses.Name = "lblWAR3PlayPersonalTournamentLosses"
        '
        'lblWAR3PlayPersonalTournamentWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTournamentWins, "lblWAR3PlayPersonalTournamentWins")
        Me.lblWAR3PlayPersonalTournamentWins.Name = "lblWAR3PlayPersonalTournamentWins"
        '
        'lblWAR3PlayPersonalTotalPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTotalPercent, "lblWAR3PlayPersonalTotalPercent")
        Me.lblWAR3PlayPersonalTotalPercent.Name = "lblWAR3PlayPersonalTotalPercent"
        '
        'lblWAR3PlayPersonalTotalLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTotalLosses, "lblWAR3PlayPersonalTotalLosses")
        Me.lblWAR3PlayPersonalTotalLosses.Name = "lblWAR3PlayPersonalTotalLosses"
        '
        'lblWAR3PlayPersonalTotalWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTotalWins, "lblWAR3PlayPersonalTotalWins")
        Me.lblWAR3PlayPersonalTotalWins.Name = "lblWAR3PlayPersonalTotalWins"
        '
        'lblWAR3PlayPersonalTotal
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTotal, "lblWAR3PlayPersonalTotal")
        Me.lblWAR3PlayPersonalTotal.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalTotal.Name = "lblWAR3PlayPersonalTotal"
        '
        'lblWAR3PlayPersonalNightElfPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalNightElfPercent, "lblWAR3PlayPersonalNightElfPercent")
        Me.lblWAR3PlayPersonalNightElfPercent.Name = "lblWAR3PlayPersonalNightElfPercent"
        '
        'lblWAR3PlayPersonalNightElfLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalNightElfLosses, "lblWAR3PlayPersonalNightElfLosses")
        Me.lblWAR3PlayPersonalNightElfLosses.Name = "lblWAR3PlayPersonalNightElfLosses"
        '
        'lblWAR3PlayPersonalNightElfWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalNightElfWins, "lblWAR3PlayPersonalNightElfWins")
        Me.lblWAR3PlayPersonalNightElfWins.Name = "lblWAR3PlayPersonalNightElfWins"
        '
        'lblWAR3PlayPersonalNightElf
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalNightElf, "lblWAR3PlayPersonalNightElf")
        Me.lblWAR3PlayPersonalNightElf.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalNightElf.Name = "lblWAR3PlayPersonalNightElf"
        '
        'lblWAR3PlayPersonalUndeadPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalUndeadPercent, "lblWAR3PlayPersonalUndeadPercent")
        Me.lblWAR3PlayPersonalUndeadPercent.Name = "lblWAR3PlayPersonalUndeadPercent"
        '
        'lblWAR3PlayPersonalUndeadWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalUndeadWins, "lblWAR3PlayPersonalUndeadWins")
        Me.lblWAR3PlayPersonalUndeadWins.Name = "lblWAR3PlayPersonalUndeadWins"
        '
        'lblWAR3PlayPersonalUndead
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalUndead, "lblWAR3PlayPersonalUndead")
        Me.lblWAR3PlayPersonalUndead.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalUndead.Name = "lblWAR3PlayPersonalUndead"
        '
        'lblWAR3PlayPersonalOrcPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalOrcPercent, "lblWAR3PlayPersonalOrcPercent")
        Me.lblWAR3PlayPersonalOrcPercent.Name = "lblWAR3PlayPersonalOrcPercent"
        '
        'lblWAR3PlayPersonalUndeadLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalUndeadLosses, "lblWAR3PlayPersonalUndeadLosses")
        Me.lblWAR3PlayPersonalUndeadLosses.Name = "lblWAR3PlayPersonalUndeadLosses"
        '
        'lblWAR3PlayPersonalOrcWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalOrcWins, "lblWAR3PlayPersonalOrcWins")
        Me.lblWAR3PlayPersonalOrcWins.Name = "lblWAR3PlayPersonalOrcWins"
        '
        'lblWAR3PlayPersonalOrc
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalOrc, "lblWAR3PlayPersonalOrc")
        Me.lblWAR3PlayPersonalOrc.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalOrc.Name = "lblWAR3PlayPersonalOrc"
        '
        'lblWAR3PlayPersonalHumanPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalHumanPercent, "lblWAR3PlayPersonalHumanPercent")
        Me.lblWAR3PlayPersonalHumanPercent.Name = "lblWAR3PlayPersonalHumanPercent"
        '
        'lblWAR3PlayPersonalOrcLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalOrcLosses, "lblWAR3PlayPersonalOrcLosses")
        Me.lblWAR3PlayPersonalOrcLosses.Name = "lblWAR3PlayPersonalOrcLosses"
        '
        'lblWAR3PlayPersonalHumanLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalHumanLosses, "lblWAR3PlayPersonalHumanLosses")
        Me.lblWAR3PlayPersonalHumanLosses.Name = "lblWAR3PlayPersonalHumanLosses"
        '
        'lblWAR3PlayPersonalHumanWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalHumanWins, "lblWAR3PlayPersonalHumanWins")
        Me.lblWAR3PlayPersonalHumanWins.Name = "lblWAR3PlayPersonalHumanWins"
        '
        'lblWAR3PlayPersonalHuman
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalHuman, "lblWAR3PlayPersonalHuman")
        Me.lblWAR3PlayPersonalHuman.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalHuman.Name = "lblWAR3PlayPersonalHuman"
        '
        'lblWAR3PlayPersonalPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalPercent, "lblWAR3PlayPersonalPercent")
        Me.lblWAR3PlayPersonalPercent.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalPercent.Name = "lblWAR3PlayPersonalPercent"
        '
        'lblWAR3PlayPersonalLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalLosses, "lblWAR3PlayPersonalLosses")
        Me.lblWAR3PlayPersonalLosses.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalLosses.Name = "lblWAR3PlayPersonalLosses"
        '
        'lblWAR3PlayPersonalWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalWins, "lblWAR3PlayPersonalWins")
        Me.lblWAR3PlayPersonalWins.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalWins.Name = "lblWAR3PlayPersonalWins"
        '
        'lblWAR3PlayPersonalRandomPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalRandomPercent, "lblWAR3PlayPersonalRandomPercent")
        Me.lblWAR3PlayPersonalRandomPercent.Name = "lblWAR3PlayPersonalRandomPercent"
        '
        'lblWAR3PlayPersonalRandomLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalRandomLosses, "lblWAR3PlayPersonalRandomLosses")
        Me.lblWAR3PlayPersonalRandomLosses.Name = "lblWAR3PlayPersonalRandomLosses"
        '
        'lblWAR3PlayPersonalRandomWins
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalRandomWins, "lblWAR3PlayPersonalRandomWins")
        Me.lblWAR3PlayPersonalRandomWins.Name = "lblWAR3PlayPersonalRandomWins"
        '
        'lblWAR3PlayPersonalRandom
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalRandom, "lblWAR3PlayPersonalRandom")
        Me.lblWAR3PlayPersonalRandom.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalRandom.Name = "lblWAR3PlayPersonalRandom"
        '
        'lblWAR3PlayPersonalTournamentPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTournamentPercent, "lblWAR3PlayPersonalTournamentPercent")
        Me.lblWAR3PlayPersonalTournamentPercent.Name = "lblWAR3PlayPersonalTournamentPercent"
        '
        'lblWAR3PlayPersonalTournament
        '
        resources.ApplyResources(Me.lblWAR3PlayPersonalTournament, "lblWAR3PlayPersonalTournament")
        Me.lblWAR3PlayPersonalTournament.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayPersonalTournament.Name = "lblWAR3PlayPersonalTournament"
        '
        'tabWAR3PlayClan
        '
        Me.tabWAR3PlayClan.BackColor = System.Drawing.Color.Black
        Me.tabWAR3PlayClan.Controls.Add(Me.pnlWAR3PlayClan)
        resources.ApplyResources(Me.tabWAR3PlayClan, "tabWAR3PlayClan")
        Me.tabWAR3PlayClan.Name = "tabWAR3PlayClan"
        '
        'pnlWAR3PlayClan
        '
        Me.pnlWAR3PlayClan.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlWAR3PlayClan, "pnlWAR3PlayClan")
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTournamentWins, 1, 9)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTotalPercent, 3, 7)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTotalLosses, 2, 7)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTotalWins, 1, 7)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTotal, 0, 7)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanNightElfPercent, 3, 4)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanNightElfLosses, 2, 4)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanNightElfWins, 1, 4)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanNightElf, 0, 4)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanUndeadPercent, 3, 3)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanUndeadWins, 1, 3)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanUndead, 0, 3)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanOrcPercent, 3, 2)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanUndeadLosses, 2, 3)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanOrcWins, 1, 2)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanOrc, 0, 2)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanHumanPercent, 3, 1)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanOrcLosses, 2, 2)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanHumanLosses, 2, 1)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanHumanWins, 1, 1)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanHuman, 0, 1)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanPercent, 3, 0)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanLosses, 2, 0)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanWins, 1, 0)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanRandomPercent, 3, 5)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanRandomLosses, 2, 5)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanRandomWins, 1, 5)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanRandom, 0, 5)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTournamentLosses, 2, 9)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTournament, 0, 9)
        Me.pnlWAR3PlayClan.Controls.Add(Me.lblWAR3PlayClanTournamentPercent, 3, 9)
        Me.pnlWAR3PlayClan.Name = "pnlWAR3PlayClan"
        '
        'lblWAR3PlayClanTournamentWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTournamentWins, "lblWAR3PlayClanTournamentWins")
        Me.lblWAR3PlayClanTournamentWins.Name = "lblWAR3PlayClanTournamentWins"
        '
        'lblWAR3PlayClanTotalPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTotalPercent, "lblWAR3PlayClanTotalPercent")
        Me.lblWAR3PlayClanTotalPercent.Name = "lblWAR3PlayClanTotalPercent"
        '
        'lblWAR3PlayClanTotalLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTotalLosses, "lblWAR3PlayClanTotalLosses")
        Me.lblWAR3PlayClanTotalLosses.Name = "lblWAR3PlayClanTotalLosses"
        '
        'lblWAR3PlayClanTotalWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTotalWins, "lblWAR3PlayClanTotalWins")
        Me.lblWAR3PlayClanTotalWins.Name = "lblWAR3PlayClanTotalWins"
        '
        'lblWAR3PlayClanTotal
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTotal, "lblWAR3PlayClanTotal")
        Me.lblWAR3PlayClanTotal.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanTotal.Name = "lblWAR3PlayClanTotal"
        '
        'lblWAR3PlayClanNightElfPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanNightElfPercent, "lblWAR3PlayClanNightElfPercent")
        Me.lblWAR3PlayClanNightElfPercent.Name = "lblWAR3PlayClanNightElfPercent"
        '
        'lblWAR3PlayClanNightElfLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanNightElfLosses, "lblWAR3PlayClanNightElfLosses")
        Me.lblWAR3PlayClanNightElfLosses.Name = "lblWAR3PlayClanNightElfLosses"
        '
        'lblWAR3PlayClanNightElfWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanNightElfWins, "lblWAR3PlayClanNightElfWins")
        Me.lblWAR3PlayClanNightElfWins.Name = "lblWAR3PlayClanNightElfWins"
        '
        'lblWAR3PlayClanNightElf
        '
        resources.ApplyResources(Me.lblWAR3PlayClanNightElf, "lblWAR3PlayClanNightElf")
        Me.lblWAR3PlayClanNightElf.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanNightElf.Name = "lblWAR3PlayClanNightElf"
        '
        'lblWAR3PlayClanUndeadPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanUndeadPercent, "lblWAR3PlayClanUndeadPercent")
        Me.lblWAR3PlayClanUndeadPercent.Name = "lblWAR3PlayClanUndeadPercent"
        '
        'lblWAR3PlayClanUndeadWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanUndeadWins, "lblWAR3PlayClanUndeadWins")
        Me.lblWAR3PlayClanUndeadWins.Name = "lblWAR3PlayClanUndeadWins"
        '
        'lblWAR3PlayClanUndead
        '
        resources.ApplyResources(Me.lblWAR3PlayClanUndead, "lblWAR3PlayClanUndead")
        Me.lblWAR3PlayClanUndead.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanUndead.Name = "lblWAR3PlayClanUndead"
        '
        'lblWAR3PlayClanOrcPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanOrcPercent, "lblWAR3PlayClanOrcPercent")
        Me.lblWAR3PlayClanOrcPercent.Name = "lblWAR3PlayClanOrcPercent"
        '
        'lblWAR3PlayClanUndeadLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanUndeadLosses, "lblWAR3PlayClanUndeadLosses")
        Me.lblWAR3PlayClanUndeadLosses.Name = "lblWAR3PlayClanUndeadLosses"
        '
        'lblWAR3PlayClanOrcWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanOrcWins, "lblWAR3PlayClanOrcWins")
        Me.lblWAR3PlayClanOrcWins.Name = "lblWAR3PlayClanOrcWins"
        '
        'lblWAR3PlayClanOrc
        '
        resources.ApplyResources(Me.lblWAR3PlayClanOrc, "lblWAR3PlayClanOrc")
        Me.lblWAR3PlayClanOrc.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanOrc.Name = "lblWAR3PlayClanOrc"
        '
        'lblWAR3PlayClanHumanPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanHumanPercent, "lblWAR3PlayClanHumanPercent")
        Me.lblWAR3PlayClanHumanPercent.Name = "lblWAR3PlayClanHumanPercent"
        '
        'lblWAR3PlayClanOrcLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanOrcLosses, "lblWAR3PlayClanOrcLosses")
        Me.lblWAR3PlayClanOrcLosses.Name = "lblWAR3PlayClanOrcLosses"
        '
        'lblWAR3PlayClanHumanLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanHumanLosses, "lblWAR3PlayClanHumanLosses")
        Me.lblWAR3PlayClanHumanLosses.Name = "lblWAR3PlayClanHumanLosses"
        '
        'lblWAR3PlayClanHumanWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanHumanWins, "lblWAR3PlayClanHumanWins")
        Me.lblWAR3PlayClanHumanWins.Name = "lblWAR3PlayClanHumanWins"
        '
        'lblWAR3PlayClanHuman
        '
        resources.ApplyResources(Me.lblWAR3PlayClanHuman, "lblWAR3PlayClanHuman")
        Me.lblWAR3PlayClanHuman.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanHuman.Name = "lblWAR3PlayClanHuman"
        '
        'lblWAR3PlayClanPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanPercent, "lblWAR3PlayClanPercent")
        Me.lblWAR3PlayClanPercent.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanPercent.Name = "lblWAR3PlayClanPercent"
        '
        'lblWAR3PlayClanLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanLosses, "lblWAR3PlayClanLosses")
        Me.lblWAR3PlayClanLosses.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanLosses.Name = "lblWAR3PlayClanLosses"
        '
        'lblWAR3PlayClanWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanWins, "lblWAR3PlayClanWins")
        Me.lblWAR3PlayClanWins.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanWins.Name = "lblWAR3PlayClanWins"
        '
        'lblWAR3PlayClanRandomPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanRandomPercent, "lblWAR3PlayClanRandomPercent")
        Me.lblWAR3PlayClanRandomPercent.Name = "lblWAR3PlayClanRandomPercent"
        '
        'lblWAR3PlayClanRandomLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanRandomLosses, "lblWAR3PlayClanRandomLosses")
        Me.lblWAR3PlayClanRandomLosses.Name = "lblWAR3PlayClanRandomLosses"
        '
        'lblWAR3PlayClanRandomWins
        '
        resources.ApplyResources(Me.lblWAR3PlayClanRandomWins, "lblWAR3PlayClanRandomWins")
        Me.lblWAR3PlayClanRandomWins.Name = "lblWAR3PlayClanRandomWins"
        '
        'lblWAR3PlayClanRandom
        '
        resources.ApplyResources(Me.lblWAR3PlayClanRandom, "lblWAR3PlayClanRandom")
        Me.lblWAR3PlayClanRandom.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanRandom.Name = "lblWAR3PlayClanRandom"
        '
        'lblWAR3PlayClanTournamentLosses
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTournamentLosses, "lblWAR3PlayClanTournamentLosses")
        Me.lblWAR3PlayClanTournamentLosses.Name = "lblWAR3PlayClanTournamentLosses"
        '
        'lblWAR3PlayClanTournament
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTournament, "lblWAR3PlayClanTournament")
        Me.lblWAR3PlayClanTournament.ForeColor = System.Drawing.Color.Gold
        Me.lblWAR3PlayClanTournament.Name = "lblWAR3PlayClanTournament"
        '
        'lblWAR3PlayClanTournamentPercent
        '
        resources.ApplyResources(Me.lblWAR3PlayClanTournamentPercent, "lblWAR3PlayClanTournamentPercent")
        Me.lblWAR3PlayClanTournamentPercent.Name = "lblWAR3PlayClanTournamentPercent"
        '
        'pnlIcon
        '
        resources.ApplyResources(Me.pnlIcon, "pnlIcon")
        Me.pnlIcon.Controls.Add(Me.cmdIcon, 0, 1)
        Me.pnlIcon.Controls.Add(Me.pctIcon, 0, 0)
        Me.pnlIcon.Name = "pnlIcon"
        '
        'cmdIcon
        '
        resources.ApplyResources(Me.cmdIcon, "cmdIcon")
        Me.cmdIcon.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdIcon.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdIcon.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdIcon.Name = "cmdIcon"
        '
        'pctIcon
        '
        resources.ApplyResources(Me.pctIcon, "pctIcon")
        Me.pctIcon.ErrorImage = My.Resources.Resources.W3ERR
        Me.pctIcon.InitialImage = My.Resources.Resources.W3UNK
        Me.pctIcon.Name = "pctIcon"
        Me.pctIcon.TabStop = False
        '
        'ttUI
        '
        Me.ttUI.AutoPopDelay = 10000
        Me.ttUI.InitialDelay = 50
        Me.ttUI.ReshowDelay = 50
        Me.ttUI.ShowAlways = True
        '
        'W3Profile
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.pnlInfo)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "W3Profile"
        Me.pnlInfo.ResumeLayout(False)
        Me.grpWAR3Ladder.ResumeLayout(False)
        Me.tabWAR3Ladder.ResumeLayout(False)
        Me.tabWAR3LadderPersonal.ResumeLayout(False)
        Me.tabWAR3LadderTeam.ResumeLayout(False)
        Me.tabWAR3LadderClan.ResumeLayout(False)
        Me.pnlProfile.ResumeLayout(False)
        Me.pnlProfile.PerformLayout()
        Me.pnlUserInfo.ResumeLayout(False)
        Me.pnlUserInfo.PerformLayout()
        CType(Me.pctClanRank, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctClanInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctWebProfile, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpWAR3Play.ResumeLayout(False)
        Me.tabWAR3Play.ResumeLayout(False)
        Me.tabWAR3PlayPersonal.ResumeLayout(False)
        Me.pnlWAR3PlayPersonal.ResumeLayout(False)
        Me.pnlWAR3PlayPersonal.PerformLayout()
        Me.tabWAR3PlayClan.ResumeLayout(False)
        Me.pnlWAR3PlayClan.ResumeLayout(False)
        Me.pnlWAR3PlayClan.PerformLayout()
        Me.pnlIcon.ResumeLayout(False)
        CType(Me.pctIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend WithEvents txtAdditionalInformation As System.Windows.Forms.RichTextBox
    Friend WithEvents lblAdditionalInformation As System.Windows.Forms.Label
    Friend WithEvents txtHomepage As System.Windows.Forms.RichTextBox
    Friend WithEvents lblHomepage As System.Windows.Forms.Label
    Friend WithEvents pnlInfo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpWAR3Ladder As System.Windows.Forms.GroupBox
    Friend WithEvents tabWAR3Ladder As System.Windows.Forms.TabControl
    Friend WithEvents tabWAR3LadderPersonal As System.Windows.Forms.TabPage
    Friend WithEvents pnlWAR3LadderPersonal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents tabWAR3LadderTeam As System.Windows.Forms.TabPage
    Friend WithEvents tabWAR3LadderClan As System.Windows.Forms.TabPage
    Friend WithEvents pnlWAR3LadderClan As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlProfile As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlUserInfo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblJoinDate As System.Windows.Forms.Label
    Friend WithEvents lblJoin As System.Windows.Forms.Label
    Friend WithEvents lblClanRanking As System.Windows.Forms.Label
    Friend WithEvents lblClanRank As System.Windows.Forms.Label
    Friend WithEvents lblClan As System.Windows.Forms.Label
    Friend WithEvents pctClanRank As System.Windows.Forms.PictureBox
    Friend WithEvents pctClanInfo As System.Windows.Forms.PictureBox
    Friend WithEvents pctWebProfile As System.Windows.Forms.PictureBox
    Friend WithEvents grpWAR3Play As System.Windows.Forms.GroupBox
    Friend WithEvents tabWAR3Play As System.Windows.Forms.TabControl
    Friend WithEvents tabWAR3PlayPersonal As System.Windows.Forms.TabPage
    Friend WithEvents pnlWAR3PlayPersonal As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblWAR3PlayPersonalTournamentLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalTournamentWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalTotalPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalTotalLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalTotalWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalTotal As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalNightElfPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalNightElfLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalNightElfWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalNightElf As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalUndeadPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalUndeadWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalUndead As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalOrcPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalUndeadLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalOrcWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalOrc As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalHumanPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalOrcLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalHumanLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalHumanWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalHuman As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalRandomPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalRandomLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalRandomWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalRandom As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalTournamentPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayPersonalTournament As System.Windows.Forms.Label
    Friend WithEvents tabWAR3PlayClan As System.Windows.Forms.TabPage
    Friend WithEvents pnlWAR3PlayClan As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblWAR3PlayClanTournamentWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanTotalPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanTotalLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanTotalWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanTotal As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanNightElfPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanNightElfLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanNightElfWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanNightElf As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanUndeadPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanUndeadWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanUndead As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanOrcPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanUndeadLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanOrcWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanOrc As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanHumanPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanOrcLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanHumanLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanHumanWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanHuman As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanRandomPercent As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanRandomLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanRandomWins As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanRandom As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanTournamentLosses As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanTournament As System.Windows.Forms.Label
    Friend WithEvents lblWAR3PlayClanTournamentPercent As System.Windows.Forms.Label
    Friend WithEvents pnlIcon As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ttUI As System.Windows.Forms.ToolTip

End Class
