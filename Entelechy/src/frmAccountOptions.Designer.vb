Partial Class frmAccountOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAccountOptions))
        Me.pnlCSS = New System.Windows.Forms.SplitContainer()
        Me.pnlCustomStyle = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlCSSFont = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbCSSFontFamily = New System.Windows.Forms.ComboBox()
        Me.cmbCSSFontSize = New System.Windows.Forms.ComboBox()
        Me.lblCSSTimestamp = New System.Windows.Forms.Label()
        Me.txtCSSTimestamp = New Entelechy.ColorSelectorBox()
        Me.lblCSSUser = New System.Windows.Forms.Label()
        Me.txtCSSUserColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSSelf = New System.Windows.Forms.Label()
        Me.txtCSSSelfColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSFriend = New System.Windows.Forms.Label()
        Me.txtCSSFriendColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSD2Emote = New System.Windows.Forms.Label()
        Me.txtCSSD2EmoteColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSText = New System.Windows.Forms.Label()
        Me.txtCSSTextColor = New Entelechy.ColorSelectorBox()
        Me.cmdCSSDefault = New System.Windows.Forms.Button()
        Me.txtCSSEmoteColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSEmote = New System.Windows.Forms.Label()
        Me.txtCSSInfoColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSInfo = New System.Windows.Forms.Label()
        Me.txtCSSErrorColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSError = New System.Windows.Forms.Label()
        Me.txtCSSSuccessColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSSuccess = New System.Windows.Forms.Label()
        Me.txtCSSWhisperColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSWhisper = New System.Windows.Forms.Label()
        Me.txtCSSBroadcastColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSBroadcast = New System.Windows.Forms.Label()
        Me.lblCSSFont = New System.Windows.Forms.Label()
        Me.grpBackground = New System.Windows.Forms.GroupBox()
        Me.pnlCSSBG = New System.Windows.Forms.TableLayoutPanel()
        Me.optCSSBGColor = New System.Windows.Forms.RadioButton()
        Me.txtCSSBGColor = New Entelechy.ColorSelectorBox()
        Me.optCSSBGImage = New System.Windows.Forms.RadioButton()
        Me.cmdCSSBGImage = New System.Windows.Forms.Button()
        Me.optCSSBGGradient = New System.Windows.Forms.RadioButton()
        Me.pnlCSSBGGradient = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbCSSBGGradientAlign = New System.Windows.Forms.ComboBox()
        Me.txtCSSBGGradientColor1 = New Entelechy.ColorSelectorBox()
        Me.txtCSSBGGradientColor2 = New Entelechy.ColorSelectorBox()
        Me.lblCSSUserJoin = New System.Windows.Forms.Label()
        Me.txtCSSUserJoinColor = New Entelechy.ColorSelectorBox()
        Me.lblCSSUserLeave = New System.Windows.Forms.Label()
        Me.txtCSSUserLeaveColor = New Entelechy.ColorSelectorBox()
        Me.txtCSS = New System.Windows.Forms.TextBox()
        Me.cmbProfile = New System.Windows.Forms.ComboBox()
        Me.fraAccount = New System.Windows.Forms.GroupBox()
        Me.pnlAccount = New System.Windows.Forms.TableLayoutPanel()
        Me.txtEMail = New System.Windows.Forms.TextBox()
        Me.lblEMail = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtHomeChannel = New System.Windows.Forms.TextBox()
        Me.pnlPassword = New System.Windows.Forms.TableLayoutPanel()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.cmdPassToggle = New System.Windows.Forms.Button()
        Me.txtAccount = New System.Windows.Forms.TextBox()
        Me.lblAccount = New System.Windows.Forms.Label()
        Me.lblProfile = New System.Windows.Forms.Label()
        Me.pnlProfileName = New System.Windows.Forms.TableLayoutPanel()
        Me.txtProfile = New System.Windows.Forms.TextBox()
        Me.chkProfileName = New System.Windows.Forms.CheckBox()
        Me.lblHome = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdNewProfile = New System.Windows.Forms.Button()
        Me.cmdRemProfile = New System.Windows.Forms.Button()
        Me.chkUDP = New System.Windows.Forms.CheckBox()
        Me.chkUTF8 = New System.Windows.Forms.CheckBox()
        Me.tbsOptions = New System.Windows.Forms.TabControl()
        Me.tabBNet = New System.Windows.Forms.TabPage()
        Me.pnlBNet = New System.Windows.Forms.TableLayoutPanel()
        Me.fraConnection = New System.Windows.Forms.GroupBox()
        Me.pnlConnection = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlEXPKey = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdDelExp = New System.Windows.Forms.Button()
        Me.cmdNewExp = New System.Windows.Forms.Button()
        Me.cmbEXPKey = New System.Windows.Forms.ComboBox()
        Me.cmbServer = New System.Windows.Forms.ComboBox()
        Me.pnlCDKey = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdDelKey = New System.Windows.Forms.Button()
        Me.cmdNewKey = New System.Windows.Forms.Button()
        Me.cmbCDKey = New System.Windows.Forms.ComboBox()
        Me.pnlProduct = New System.Windows.Forms.TableLayoutPanel()
        Me.chkSpawn = New System.Windows.Forms.CheckBox()
        Me.cmbProduct = New System.Windows.Forms.ComboBox()
        Me.chkRealm = New System.Windows.Forms.CheckBox()
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.lblStatString = New System.Windows.Forms.Label()
        Me.lblCDKey = New System.Windows.Forms.Label()
        Me.lblEXPKey = New System.Windows.Forms.Label()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.pnlStatstring = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdEditStatstring = New System.Windows.Forms.Button()
        Me.txtStatString = New System.Windows.Forms.TextBox()
        Me.pctProduct = New System.Windows.Forms.PictureBox()
        Me.tabConfig = New System.Windows.Forms.TabPage()
        Me.pnlConfig = New System.Windows.Forms.TableLayoutPanel()
        Me.fraChat = New System.Windows.Forms.GroupBox()
        Me.pnlChat = New System.Windows.Forms.TableLayoutPanel()
        Me.chkPubAway = New System.Windows.Forms.CheckBox()
        Me.txtWhisFwd = New System.Windows.Forms.TextBox()
        Me.lblWhisFwd = New System.Windows.Forms.Label()
        Me.chkJoinLeave = New System.Windows.Forms.CheckBox()
        Me.chkD2Emote = New System.Windows.Forms.CheckBox()
        Me.pnlAway = New System.Windows.Forms.TableLayoutPanel()
        Me.chkAway = New System.Windows.Forms.CheckBox()
        Me.cmbAway = New System.Windows.Forms.NumericUpDown()
        Me.lblAway = New System.Windows.Forms.Label()
        Me.pnlLines = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbLines = New System.Windows.Forms.NumericUpDown()
        Me.lblLines = New System.Windows.Forms.Label()
        Me.chkEmoticons = New System.Windows.Forms.CheckBox()
        Me.chkSpam = New System.Windows.Forms.CheckBox()
        Me.chkLog = New System.Windows.Forms.CheckBox()
        Me.fraNetwork = New System.Windows.Forms.GroupBox()
        Me.pnlNetwork = New System.Windows.Forms.TableLayoutPanel()
        Me.grpPing = New System.Windows.Forms.GroupBox()
        Me.pnlPing = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbPing = New System.Windows.Forms.ComboBox()
        Me.txtPing = New System.Windows.Forms.NumericUpDown()
        Me.chkAds = New System.Windows.Forms.CheckBox()
        Me.chkAutoConnect = New System.Windows.Forms.CheckBox()
        Me.fraProxy = New System.Windows.Forms.GroupBox()
        Me.pnlProxy = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlProxyIP = New System.Windows.Forms.TableLayoutPanel()
        Me.lblProxyIP = New System.Windows.Forms.Label()
        Me.pnlProxyIPBox = New System.Windows.Forms.TableLayoutPanel()
        Me.txtProxyIP4 = New System.Windows.Forms.TextBox()
        Me.txtProxyIP3 = New System.Windows.Forms.TextBox()
        Me.txtProxyIP2 = New System.Windows.Forms.TextBox()
        Me.txtProxyIP1 = New System.Windows.Forms.TextBox()
        Me.optSOCKS5 = New System.Windows.Forms.RadioButton()
        Me.optSOCKS4 = New System.Windows.Forms.RadioButton()
        Me.optHTTP = New System.Windows.Forms.RadioButton()
        Me.pnlProxyPort = New System.Windows.Forms.TableLayoutPanel()
        Me.lblProxyPort = New System.Windows.Forms.Label()
        Me.cmbProxyPort = New System.Windows.Forms.NumericUpDown()
        Me.pnlProxyLogin = New System.Windows.Forms.TableLayoutPanel()
        Me.lblProxyUser = New System.Windows.Forms.Label()
        Me.txtProxyUser = New System.Windows.Forms.TextBox()
        Me.lblProxyPass = New System.Windows.Forms.Label()
        Me.txtProxyPass = New System.Windows.Forms.TextBox()
        Me.chkProxy = New System.Windows.Forms.CheckBox()
        Me.grpReconnect = New System.Windows.Forms.GroupBox()
        Me.chkReconnect = New System.Windows.Forms.CheckBox()
        Me.pnlReconnect = New System.Windows.Forms.TableLayoutPanel()
        Me.lblRefusedReconnectS = New System.Windows.Forms.Label()
        Me.cmbRefusedReconnect = New System.Windows.Forms.NumericUpDown()
        Me.lblRefusedReconnect = New System.Windows.Forms.Label()
        Me.lblDefaultReconnectS = New System.Windows.Forms.Label()
        Me.cmbDefaultReconnect = New System.Windows.Forms.NumericUpDown()
        Me.lblDefaultReconnect = New System.Windows.Forms.Label()
        Me.lblResetReconnect = New System.Windows.Forms.Label()
        Me.cmbResetReconnect = New System.Windows.Forms.NumericUpDown()
        Me.lblResetReconnectS = New System.Windows.Forms.Label()
        Me.fraUI = New System.Windows.Forms.GroupBox()
        Me.pnlUI = New System.Windows.Forms.TableLayoutPanel()
        Me.chkAccountInfo = New System.Windows.Forms.CheckBox()
        Me.chkRichText = New System.Windows.Forms.CheckBox()
        Me.cmbWhisWin = New System.Windows.Forms.ComboBox()
        Me.lblTimeStamp = New System.Windows.Forms.Label()
        Me.txtTimeStamp = New System.Windows.Forms.TextBox()
        Me.lblWhisWin = New System.Windows.Forms.Label()
        Me.tabIdle = New System.Windows.Forms.TabPage()
        Me.fraIdle = New System.Windows.Forms.GroupBox()
        Me.pnlIdle = New System.Windows.Forms.TableLayoutPanel()
        Me.lstVars2 = New System.Windows.Forms.ListBox()
        Me.pnlIdleText = New System.Windows.Forms.TableLayoutPanel()
        Me.optIdleText = New System.Windows.Forms.RadioButton()
        Me.txtIdleText = New System.Windows.Forms.TextBox()
        Me.lblIdleText = New System.Windows.Forms.Label()
        Me.optIdleSong = New System.Windows.Forms.RadioButton()
        Me.lblIdleSong = New System.Windows.Forms.Label()
        Me.optIdleVer = New System.Windows.Forms.RadioButton()
        Me.lblIdleVer = New System.Windows.Forms.Label()
        Me.optIdleUptime = New System.Windows.Forms.RadioButton()
        Me.lblIdleUptime = New System.Windows.Forms.Label()
        Me.lstVars = New System.Windows.Forms.ListBox()
        Me.chkIdleSongChange = New System.Windows.Forms.CheckBox()
        Me.pnlIdleTime = New System.Windows.Forms.TableLayoutPanel()
        Me.lblIdleTime = New System.Windows.Forms.Label()
        Me.cmbIdleTime = New System.Windows.Forms.NumericUpDown()
        Me.lblIdleTimeMin = New System.Windows.Forms.Label()
        Me.chkIdle = New System.Windows.Forms.CheckBox()
        Me.tabCSS = New System.Windows.Forms.TabPage()
        Me.tmrIdleExample = New System.Windows.Forms.Timer(Me.components)
        Me.chkEXPKey = New System.Windows.Forms.CheckBox()
        Me.pnlOptions = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlOKCancel = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.pnlProfile = New System.Windows.Forms.TableLayoutPanel()
        Me.tmrChooseProfile = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pnlCSS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCSS.Panel1.SuspendLayout()
        Me.pnlCSS.Panel2.SuspendLayout()
        Me.pnlCSS.SuspendLayout()
        Me.pnlCustomStyle.SuspendLayout()
        Me.pnlCSSFont.SuspendLayout()
        Me.grpBackground.SuspendLayout()
        Me.pnlCSSBG.SuspendLayout()
        Me.pnlCSSBGGradient.SuspendLayout()
        Me.fraAccount.SuspendLayout()
        Me.pnlAccount.SuspendLayout()
        Me.pnlPassword.SuspendLayout()
        Me.pnlProfileName.SuspendLayout()
        Me.tbsOptions.SuspendLayout()
        Me.tabBNet.SuspendLayout()
        Me.pnlBNet.SuspendLayout()
        Me.fraConnection.SuspendLayout()
        Me.pnlConnection.SuspendLayout()
        Me.pnlEXPKey.SuspendLayout()
        Me.pnlCDKey.SuspendLayout()
        Me.pnlProduct.SuspendLayout()
        Me.pnlStatstring.SuspendLayout()
        CType(Me.pctProduct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabConfig.SuspendLayout()
        Me.pnlConfig.SuspendLayout()
        Me.fraChat.SuspendLayout()
        Me.pnlChat.SuspendLayout()
        Me.pnlAway.SuspendLayout()
        CType(Me.cmbAway, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLines.SuspendLayout()
        CType(Me.cmbLines, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraNetwork.SuspendLayout()
        Me.pnlNetwork.SuspendLayout()
        Me.grpPing.SuspendLayout()
        Me.pnlPing.SuspendLayout()
        CType(Me.txtPing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraProxy.SuspendLayout()
        Me.pnlProxy.SuspendLayout()
        Me.pnlProxyIP.SuspendLayout()
        Me.pnlProxyIPBox.SuspendLayout()
        Me.pnlProxyPort.SuspendLayout()
        CType(Me.cmbProxyPort, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProxyLogin.SuspendLayout()
        Me.grpReconnect.SuspendLayout()
        Me.pnlReconnect.SuspendLayout()
        CType(Me.cmbRefusedReconnect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbDefaultReconnect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbResetReconnect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraUI.SuspendLayout()
        Me.pnlUI.SuspendLayout()
        Me.tabIdle.SuspendLayout()
        Me.fraIdle.SuspendLayout()
        Me.pnlIdle.SuspendLayout()
        Me.pnlIdleText.SuspendLayout()
        Me.pnlIdleTime.SuspendLayout()
        CType(Me.cmbIdleTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCSS.SuspendLayout()
        Me.pnlOptions.SuspendLayout()
        Me.pnlOKCancel.SuspendLayout()
        Me.pnlProfile.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCSS
        '
        resources.ApplyResources(Me.pnlCSS, "pnlCSS")
        Me.pnlCSS.Name = "pnlCSS"
        '
        'pnlCSS.Panel1
        '
        resources.ApplyResources(Me.pnlCSS.Panel1, "pnlCSS.Panel1")
        Me.pnlCSS.Panel1.Controls.Add(Me.pnlCustomStyle)
        '
        'pnlCSS.Panel2
        '
        Me.pnlCSS.Panel2.Controls.Add(Me.txtCSS)
        '
        'pnlCustomStyle
        '
        resources.ApplyResources(Me.pnlCustomStyle, "pnlCustomStyle")
        Me.pnlCustomStyle.Controls.Add(Me.pnlCSSFont, 1, 2)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSTimestamp, 0, 3)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSTimestamp, 1, 3)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSUser, 0, 4)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSUserColor, 1, 4)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSSelf, 0, 5)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSSelfColor, 1, 5)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSFriend, 0, 6)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSFriendColor, 1, 6)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSD2Emote, 0, 7)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSD2EmoteColor, 1, 7)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSText, 0, 8)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSTextColor, 1, 8)
        Me.pnlCustomStyle.Controls.Add(Me.cmdCSSDefault, 0, 0)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSEmoteColor, 3, 3)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSEmote, 2, 3)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSInfoColor, 3, 4)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSInfo, 2, 4)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSErrorColor, 3, 5)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSError, 2, 5)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSSuccessColor, 3, 6)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSSuccess, 2, 6)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSWhisperColor, 3, 7)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSWhisper, 2, 7)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSBroadcastColor, 3, 8)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSBroadcast, 2, 8)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSFont, 0, 2)
        Me.pnlCustomStyle.Controls.Add(Me.grpBackground, 0, 1)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSUserJoin, 0, 9)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSUserJoinColor, 1, 9)
        Me.pnlCustomStyle.Controls.Add(Me.lblCSSUserLeave, 2, 9)
        Me.pnlCustomStyle.Controls.Add(Me.txtCSSUserLeaveColor, 3, 9)
        Me.pnlCustomStyle.Name = "pnlCustomStyle"
        '
        'pnlCSSFont
        '
        resources.ApplyResources(Me.pnlCSSFont, "pnlCSSFont")
        Me.pnlCustomStyle.SetColumnSpan(Me.pnlCSSFont, 3)
        Me.pnlCSSFont.Controls.Add(Me.cmbCSSFontFamily, 0, 0)
        Me.pnlCSSFont.Controls.Add(Me.cmbCSSFontSize, 1, 0)
        Me.pnlCSSFont.Name = "pnlCSSFont"
        '
        'cmbCSSFontFamily
        '
        Me.cmbCSSFontFamily.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.cmbCSSFontFamily, "cmbCSSFontFamily")
        Me.cmbCSSFontFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCSSFontFamily.ForeColor = System.Drawing.Color.White
        Me.cmbCSSFontFamily.FormattingEnabled = True
        Me.cmbCSSFontFamily.Name = "cmbCSSFontFamily"
        '
        'cmbCSSFontSize
        '
        Me.cmbCSSFontSize.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.cmbCSSFontSize, "cmbCSSFontSize")
        Me.cmbCSSFontSize.ForeColor = System.Drawing.Color.White
        Me.cmbCSSFontSize.FormattingEnabled = True
        Me.cmbCSSFontSize.Items.AddRange(New Object() {resources.GetString("cmbCSSFontSize.Items"), resources.GetString("cmbCSSFontSize.Items1"), resources.GetString("cmbCSSFontSize.Items2"), resources.GetString("cmbCSSFontSize.Items3"), resources.GetString("cmbCSSFontSize.Items4"), resources.GetString("cmbCSSFontSize.Items5"), resources.GetString("cmbCSSFontSize.Items6"), resources.GetString("cmbCSSFontSize.Items7"), resources.GetString("cmbCSSFontSize.Items8"), resources.GetString("cmbCSSFontSize.Items9"), resources.GetString("cmbCSSFontSize.Items10"), resources.GetString("cmbCSSFontSize.Items11")})
        Me.cmbCSSFontSize.Name = "cmbCSSFontSize"
        '
        'lblCSSTimestamp
        '
        resources.ApplyResources(Me.lblCSSTimestamp, "lblCSSTimestamp")
        Me.lblCSSTimestamp.Name = "lblCSSTimestamp"
        '
        'txtCSSTimestamp
        '
        resources.ApplyResources(Me.txtCSSTimestamp, "txtCSSTimestamp")
        Me.txtCSSTimestamp.BackColor = System.Drawing.Color.White
        Me.txtCSSTimestamp.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSTimestamp.ForeColor = System.Drawing.Color.Black
        Me.txtCSSTimestamp.Name = "txtCSSTimestamp"
        Me.txtCSSTimestamp.SelectedColor = System.Drawing.Color.White
        '
        'lblCSSUser
        '
        resources.ApplyResources(Me.lblCSSUser, "lblCSSUser")
        Me.lblCSSUser.Name = "lblCSSUser"
        '
        'txtCSSUserColor
        '
        resources.ApplyResources(Me.txtCSSUserColor, "txtCSSUserColor")
        Me.txtCSSUserColor.BackColor = System.Drawing.Color.Yellow
        Me.txtCSSUserColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSUserColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSUserColor.Name = "txtCSSUserColor"
        Me.txtCSSUserColor.SelectedColor = System.Drawing.Color.Yellow
        '
        'lblCSSSelf
        '
        resources.ApplyResources(Me.lblCSSSelf, "lblCSSSelf")
        Me.lblCSSSelf.Name = "lblCSSSelf"
        '
        'txtCSSSelfColor
        '
        resources.ApplyResources(Me.txtCSSSelfColor, "txtCSSSelfColor")
        Me.txtCSSSelfColor.BackColor = System.Drawing.Color.Aqua
        Me.txtCSSSelfColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSSelfColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSSelfColor.Name = "txtCSSSelfColor"
        Me.txtCSSSelfColor.SelectedColor = System.Drawing.Color.Aqua
        '
        'lblCSSFriend
        '
        resources.ApplyResources(Me.lblCSSFriend, "lblCSSFriend")
        Me.lblCSSFriend.Name = "lblCSSFriend"
        '
        'txtCSSFriendColor
        '
        resources.ApplyResources(Me.txtCSSFriendColor, "txtCSSFriendColor")
        Me.txtCSSFriendColor.BackColor = System.Drawing.Color.Lime
        Me.txtCSSFriendColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSFriendColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSFriendColor.Name = "txtCSSFriendColor"
        Me.txtCSSFriendColor.SelectedColor = System.Drawing.Color.Lime
        '
        'lblCSSD2Emote
        '
        resources.ApplyResources(Me.lblCSSD2Emote, "lblCSSD2Emote")
        Me.lblCSSD2Emote.Name = "lblCSSD2Emote"
        '
        'txtCSSD2EmoteColor
        '
        resources.ApplyResources(Me.txtCSSD2EmoteColor, "txtCSSD2EmoteColor")
        Me.txtCSSD2EmoteColor.BackColor = System.Drawing.Color.Gray
        Me.txtCSSD2EmoteColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSD2EmoteColor.ForeColor = System.Drawing.Color.White
        Me.txtCSSD2EmoteColor.Name = "txtCSSD2EmoteColor"
        Me.txtCSSD2EmoteColor.SelectedColor = System.Drawing.Color.Gray
        '
        'lblCSSText
        '
        resources.ApplyResources(Me.lblCSSText, "lblCSSText")
        Me.lblCSSText.Name = "lblCSSText"
        '
        'txtCSSTextColor
        '
        resources.ApplyResources(Me.txtCSSTextColor, "txtCSSTextColor")
        Me.txtCSSTextColor.BackColor = System.Drawing.Color.White
        Me.txtCSSTextColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSTextColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSTextColor.Name = "txtCSSTextColor"
        Me.txtCSSTextColor.SelectedColor = System.Drawing.Color.White
        '
        'cmdCSSDefault
        '
        resources.ApplyResources(Me.cmdCSSDefault, "cmdCSSDefault")
        Me.pnlCustomStyle.SetColumnSpan(Me.cmdCSSDefault, 2)
        Me.cmdCSSDefault.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdCSSDefault.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdCSSDefault.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCSSDefault.Name = "cmdCSSDefault"
        Me.cmdCSSDefault.UseVisualStyleBackColor = True
        '
        'txtCSSEmoteColor
        '
        resources.ApplyResources(Me.txtCSSEmoteColor, "txtCSSEmoteColor")
        Me.txtCSSEmoteColor.BackColor = System.Drawing.Color.Yellow
        Me.txtCSSEmoteColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSEmoteColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSEmoteColor.Name = "txtCSSEmoteColor"
        Me.txtCSSEmoteColor.SelectedColor = System.Drawing.Color.Yellow
        '
        'lblCSSEmote
        '
        resources.ApplyResources(Me.lblCSSEmote, "lblCSSEmote")
        Me.lblCSSEmote.Name = "lblCSSEmote"
        '
        'txtCSSInfoColor
        '
        resources.ApplyResources(Me.txtCSSInfoColor, "txtCSSInfoColor")
        Me.txtCSSInfoColor.BackColor = System.Drawing.Color.Yellow
        Me.txtCSSInfoColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSInfoColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSInfoColor.Name = "txtCSSInfoColor"
        Me.txtCSSInfoColor.SelectedColor = System.Drawing.Color.Yellow
        '
        'lblCSSInfo
        '
        resources.ApplyResources(Me.lblCSSInfo, "lblCSSInfo")
        Me.lblCSSInfo.Name = "lblCSSInfo"
        '
        'txtCSSErrorColor
        '
        resources.ApplyResources(Me.txtCSSErrorColor, "txtCSSErrorColor")
        Me.txtCSSErrorColor.BackColor = System.Drawing.Color.Red
        Me.txtCSSErrorColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSErrorColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSErrorColor.Name = "txtCSSErrorColor"
        Me.txtCSSErrorColor.SelectedColor = System.Drawing.Color.Red
        '
        'lblCSSError
        '
        resources.ApplyResources(Me.lblCSSError, "lblCSSError")
        Me.lblCSSError.Name = "lblCSSError"
        '
        'txtCSSSuccessColor
        '
        resources.ApplyResources(Me.txtCSSSuccessColor, "txtCSSSuccessColor")
        Me.txtCSSSuccessColor.BackColor = System.Drawing.Color.Lime
        Me.txtCSSSuccessColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSSuccessColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSSuccessColor.Name = "txtCSSSuccessColor"
        Me.txtCSSSuccessColor.SelectedColor = System.Drawing.Color.Lime
        '
        'lblCSSSuccess
        '
        resources.ApplyResources(Me.lblCSSSuccess, "lblCSSSuccess")
        Me.lblCSSSuccess.Name = "lblCSSSuccess"
        '
        'txtCSSWhisperColor
        '
        resources.ApplyResources(Me.txtCSSWhisperColor, "txtCSSWhisperColor")
        Me.txtCSSWhisperColor.BackColor = System.Drawing.Color.Gray
        Me.txtCSSWhisperColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSWhisperColor.ForeColor = System.Drawing.Color.White
        Me.txtCSSWhisperColor.Name = "txtCSSWhisperColor"
        Me.txtCSSWhisperColor.SelectedColor = System.Drawing.Color.Gray
        '
        'lblCSSWhisper
        '
        resources.ApplyResources(Me.lblCSSWhisper, "lblCSSWhisper")
        Me.lblCSSWhisper.Name = "lblCSSWhisper"
        '
        'txtCSSBroadcastColor
        '
        resources.ApplyResources(Me.txtCSSBroadcastColor, "txtCSSBroadcastColor")
        Me.txtCSSBroadcastColor.BackColor = System.Drawing.Color.Orange
        Me.txtCSSBroadcastColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSBroadcastColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSBroadcastColor.Name = "txtCSSBroadcastColor"
        Me.txtCSSBroadcastColor.SelectedColor = System.Drawing.Color.Orange
        '
        'lblCSSBroadcast
        '
        resources.ApplyResources(Me.lblCSSBroadcast, "lblCSSBroadcast")
        Me.lblCSSBroadcast.Name = "lblCSSBroadcast"
        '
        'lblCSSFont
        '
        resources.ApplyResources(Me.lblCSSFont, "lblCSSFont")
        Me.lblCSSFont.Name = "lblCSSFont"
        '
        'grpBackground
        '
        resources.ApplyResources(Me.grpBackground, "grpBackground")
        Me.pnlCustomStyle.SetColumnSpan(Me.grpBackground, 4)
        Me.grpBackground.Controls.Add(Me.pnlCSSBG)
        Me.grpBackground.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpBackground.ForeColor = System.Drawing.Color.White
        Me.grpBackground.Name = "grpBackground"
        Me.grpBackground.TabStop = False
        '
        'pnlCSSBG
        '
        resources.ApplyResources(Me.pnlCSSBG, "pnlCSSBG")
        Me.pnlCSSBG.Controls.Add(Me.optCSSBGColor, 0, 0)
        Me.pnlCSSBG.Controls.Add(Me.txtCSSBGColor, 1, 0)
        Me.pnlCSSBG.Controls.Add(Me.optCSSBGImage, 0, 1)
        Me.pnlCSSBG.Controls.Add(Me.cmdCSSBGImage, 1, 1)
        Me.pnlCSSBG.Controls.Add(Me.optCSSBGGradient, 0, 2)
        Me.pnlCSSBG.Controls.Add(Me.pnlCSSBGGradient, 1, 2)
        Me.pnlCSSBG.Name = "pnlCSSBG"
        '
        'optCSSBGColor
        '
        resources.ApplyResources(Me.optCSSBGColor, "optCSSBGColor")
        Me.optCSSBGColor.Name = "optCSSBGColor"
        Me.optCSSBGColor.TabStop = True
        Me.optCSSBGColor.UseVisualStyleBackColor = True
        '
        'txtCSSBGColor
        '
        resources.ApplyResources(Me.txtCSSBGColor, "txtCSSBGColor")
        Me.txtCSSBGColor.BackColor = System.Drawing.Color.Black
        Me.txtCSSBGColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSBGColor.ForeColor = System.Drawing.Color.White
        Me.txtCSSBGColor.Name = "txtCSSBGColor"
        Me.txtCSSBGColor.SelectedColor = System.Drawing.Color.Black
        '
        'optCSSBGImage
        '
        resources.ApplyResources(Me.optCSSBGImage, "optCSSBGImage")
        Me.optCSSBGImage.Name = "optCSSBGImage"
        Me.optCSSBGImage.TabStop = True
        Me.optCSSBGImage.UseVisualStyleBackColor = True
        '
        'cmdCSSBGImage
        '
        resources.ApplyResources(Me.cmdCSSBGImage, "cmdCSSBGImage")
        Me.cmdCSSBGImage.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdCSSBGImage.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdCSSBGImage.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCSSBGImage.Name = "cmdCSSBGImage"
        '
        'optCSSBGGradient
        '
        resources.ApplyResources(Me.optCSSBGGradient, "optCSSBGGradient")
        Me.optCSSBGGradient.Name = "optCSSBGGradient"
        Me.optCSSBGGradient.TabStop = True
        Me.optCSSBGGradient.UseVisualStyleBackColor = True
        '
        'pnlCSSBGGradient
        '
        resources.ApplyResources(Me.pnlCSSBGGradient, "pnlCSSBGGradient")
        Me.pnlCSSBGGradient.Controls.Add(Me.cmbCSSBGGradientAlign, 0, 0)
        Me.pnlCSSBGGradient.Controls.Add(Me.txtCSSBGGradientColor1, 0, 1)
        Me.pnlCSSBGGradient.Controls.Add(Me.txtCSSBGGradientColor2, 1, 1)
        Me.pnlCSSBGGradient.Name = "pnlCSSBGGradient"
        '
        'cmbCSSBGGradientAlign
        '
        resources.ApplyResources(Me.cmbCSSBGGradientAlign, "cmbCSSBGGradientAlign")
        Me.cmbCSSBGGradientAlign.BackColor = System.Drawing.Color.Black
        Me.pnlCSSBGGradient.SetColumnSpan(Me.cmbCSSBGGradientAlign, 2)
        Me.cmbCSSBGGradientAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCSSBGGradientAlign.ForeColor = System.Drawing.Color.White
        Me.cmbCSSBGGradientAlign.FormattingEnabled = True
        Me.cmbCSSBGGradientAlign.Items.AddRange(New Object() {resources.GetString("cmbCSSBGGradientAlign.Items"), resources.GetString("cmbCSSBGGradientAlign.Items1")})
        Me.cmbCSSBGGradientAlign.Name = "cmbCSSBGGradientAlign"
        '
        'txtCSSBGGradientColor1
        '
        resources.ApplyResources(Me.txtCSSBGGradientColor1, "txtCSSBGGradientColor1")
        Me.txtCSSBGGradientColor1.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.txtCSSBGGradientColor1.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSBGGradientColor1.ForeColor = System.Drawing.Color.White
        Me.txtCSSBGGradientColor1.Name = "txtCSSBGGradientColor1"
        Me.txtCSSBGGradientColor1.SelectedColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer), CType(CType(20, Byte), Integer))
        '
        'txtCSSBGGradientColor2
        '
        resources.ApplyResources(Me.txtCSSBGGradientColor2, "txtCSSBGGradientColor2")
        Me.txtCSSBGGradientColor2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCSSBGGradientColor2.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSBGGradientColor2.ForeColor = System.Drawing.Color.White
        Me.txtCSSBGGradientColor2.Name = "txtCSSBGGradientColor2"
        Me.txtCSSBGGradientColor2.SelectedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'lblCSSUserJoin
        '
        resources.ApplyResources(Me.lblCSSUserJoin, "lblCSSUserJoin")
        Me.lblCSSUserJoin.Name = "lblCSSUserJoin"
        '
        'txtCSSUserJoinColor
        '
        resources.ApplyResources(Me.txtCSSUserJoinColor, "txtCSSUserJoinColor")
        Me.txtCSSUserJoinColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCSSUserJoinColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSUserJoinColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSUserJoinColor.Name = "txtCSSUserJoinColor"
        Me.txtCSSUserJoinColor.SelectedColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'lblCSSUserLeave
        '
        resources.ApplyResources(Me.lblCSSUserLeave, "lblCSSUserLeave")
        Me.lblCSSUserLeave.Name = "lblCSSUserLeave"
        '
        'txtCSSUserLeaveColor
        '
        resources.ApplyResources(Me.txtCSSUserLeaveColor, "txtCSSUserLeaveColor")
        Me.txtCSSUserLeaveColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtCSSUserLeaveColor.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtCSSUserLeaveColor.ForeColor = System.Drawing.Color.Black
        Me.txtCSSUserLeaveColor.Name = "txtCSSUserLeaveColor"
        Me.txtCSSUserLeaveColor.SelectedColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'txtCSS
        '
        Me.txtCSS.BackColor = System.Drawing.Color.Black
        Me.txtCSS.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        resources.ApplyResources(Me.txtCSS, "txtCSS")
        Me.txtCSS.ForeColor = System.Drawing.Color.White
        Me.txtCSS.Name = "txtCSS"
        '
        'cmbProfile
        '
        resources.ApplyResources(Me.cmbProfile, "cmbProfile")
        Me.cmbProfile.BackColor = System.Drawing.Color.Black
        Me.cmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfile.ForeColor = System.Drawing.Color.White
        Me.cmbProfile.FormattingEnabled = True
        Me.cmbProfile.Name = "cmbProfile"
        '
        'fraAccount
        '
        Me.fraAccount.BackColor = System.Drawing.Color.Transparent
        Me.fraAccount.Controls.Add(Me.pnlAccount)
        resources.ApplyResources(Me.fraAccount, "fraAccount")
        Me.fraAccount.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fraAccount.ForeColor = System.Drawing.Color.White
        Me.fraAccount.Name = "fraAccount"
        Me.pnlBNet.SetRowSpan(Me.fraAccount, 2)
        Me.fraAccount.TabStop = False
        '
        'pnlAccount
        '
        resources.ApplyResources(Me.pnlAccount, "pnlAccount")
        Me.pnlAccount.Controls.Add(Me.txtEMail, 1, 3)
        Me.pnlAccount.Controls.Add(Me.lblEMail, 0, 3)
        Me.pnlAccount.Controls.Add(Me.lblPassword, 0, 2)
        Me.pnlAccount.Controls.Add(Me.txtHomeChannel, 1, 4)
        Me.pnlAccount.Controls.Add(Me.pnlPassword, 1, 2)
        Me.pnlAccount.Controls.Add(Me.txtAccount, 1, 1)
        Me.pnlAccount.Controls.Add(Me.lblAccount, 0, 1)
        Me.pnlAccount.Controls.Add(Me.lblProfile, 0, 0)
        Me.pnlAccount.Controls.Add(Me.pnlProfileName, 1, 0)
        Me.pnlAccount.Controls.Add(Me.lblHome, 0, 4)
        Me.pnlAccount.Name = "pnlAccount"
        '
        'txtEMail
        '
        resources.ApplyResources(Me.txtEMail, "txtEMail")
        Me.txtEMail.BackColor = System.Drawing.Color.Black
        Me.txtEMail.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtEMail.ForeColor = System.Drawing.Color.White
        Me.txtEMail.Name = "txtEMail"
        '
        'lblEMail
        '
        resources.ApplyResources(Me.lblEMail, "lblEMail")
        Me.lblEMail.Name = "lblEMail"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'txtHomeChannel
        '
        resources.ApplyResources(Me.txtHomeChannel, "txtHomeChannel")
        Me.txtHomeChannel.BackColor = System.Drawing.Color.Black
        Me.txtHomeChannel.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtHomeChannel.ForeColor = System.Drawing.Color.White
        Me.txtHomeChannel.Name = "txtHomeChannel"
        '
        'pnlPassword
        '
        resources.ApplyResources(Me.pnlPassword, "pnlPassword")
        Me.pnlPassword.Controls.Add(Me.txtPassword, 0, 0)
        Me.pnlPassword.Controls.Add(Me.cmdPassToggle, 1, 0)
        Me.pnlPassword.Name = "pnlPassword"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.BackColor = System.Drawing.Color.Black
        Me.txtPassword.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtPassword.ForeColor = System.Drawing.Color.White
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'cmdPassToggle
        '
        resources.ApplyResources(Me.cmdPassToggle, "cmdPassToggle")
        Me.cmdPassToggle.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdPassToggle.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdPassToggle.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdPassToggle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdPassToggle.Name = "cmdPassToggle"
        '
        'txtAccount
        '
        resources.ApplyResources(Me.txtAccount, "txtAccount")
        Me.txtAccount.BackColor = System.Drawing.Color.Black
        Me.txtAccount.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtAccount.ForeColor = System.Drawing.Color.White
        Me.txtAccount.Name = "txtAccount"
        '
        'lblAccount
        '
        resources.ApplyResources(Me.lblAccount, "lblAccount")
        Me.lblAccount.Name = "lblAccount"
        '
        'lblProfile
        '
        resources.ApplyResources(Me.lblProfile, "lblProfile")
        Me.lblProfile.Name = "lblProfile"
        '
        'pnlProfileName
        '
        resources.ApplyResources(Me.pnlProfileName, "pnlProfileName")
        Me.pnlProfileName.Controls.Add(Me.txtProfile, 0, 0)
        Me.pnlProfileName.Controls.Add(Me.chkProfileName, 1, 0)
        Me.pnlProfileName.Name = "pnlProfileName"
        '
        'txtProfile
        '
        resources.ApplyResources(Me.txtProfile, "txtProfile")
        Me.txtProfile.BackColor = System.Drawing.Color.Black
        Me.txtProfile.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtProfile.ForeColor = System.Drawing.Color.White
        Me.txtProfile.Name = "txtProfile"
        '
        'chkProfileName
        '
        resources.ApplyResources(Me.chkProfileName, "chkProfileName")
        Me.chkProfileName.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkProfileName.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkProfileName.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chkProfileName.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkProfileName.Name = "chkProfileName"
        '
        'lblHome
        '
        resources.ApplyResources(Me.lblHome, "lblHome")
        Me.lblHome.Name = "lblHome"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdOK.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdCancel.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdNewProfile
        '
        resources.ApplyResources(Me.cmdNewProfile, "cmdNewProfile")
        Me.cmdNewProfile.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdNewProfile.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdNewProfile.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdNewProfile.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdNewProfile.Name = "cmdNewProfile"
        '
        'cmdRemProfile
        '
        resources.ApplyResources(Me.cmdRemProfile, "cmdRemProfile")
        Me.cmdRemProfile.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdRemProfile.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdRemProfile.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdRemProfile.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdRemProfile.Name = "cmdRemProfile"
        '
        'chkUDP
        '
        resources.ApplyResources(Me.chkUDP, "chkUDP")
        Me.chkUDP.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkUDP.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkUDP.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkUDP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkUDP.Name = "chkUDP"
        '
        'chkUTF8
        '
        resources.ApplyResources(Me.chkUTF8, "chkUTF8")
        Me.chkUTF8.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkUTF8.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkUTF8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkUTF8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkUTF8.Name = "chkUTF8"
        '
        'tbsOptions
        '
        Me.tbsOptions.Controls.Add(Me.tabBNet)
        Me.tbsOptions.Controls.Add(Me.tabConfig)
        Me.tbsOptions.Controls.Add(Me.tabIdle)
        Me.tbsOptions.Controls.Add(Me.tabCSS)
        resources.ApplyResources(Me.tbsOptions, "tbsOptions")
        Me.tbsOptions.Name = "tbsOptions"
        Me.tbsOptions.SelectedIndex = 0
        '
        'tabBNet
        '
        Me.tabBNet.BackColor = System.Drawing.Color.Black
        Me.tabBNet.Controls.Add(Me.pnlBNet)
        Me.tabBNet.ForeColor = System.Drawing.Color.White
        resources.ApplyResources(Me.tabBNet, "tabBNet")
        Me.tabBNet.Name = "tabBNet"
        '
        'pnlBNet
        '
        resources.ApplyResources(Me.pnlBNet, "pnlBNet")
        Me.pnlBNet.Controls.Add(Me.fraAccount, 0, 0)
        Me.pnlBNet.Controls.Add(Me.fraConnection, 1, 1)
        Me.pnlBNet.Controls.Add(Me.pctProduct, 1, 0)
        Me.pnlBNet.Name = "pnlBNet"
        '
        'fraConnection
        '
        Me.fraConnection.Controls.Add(Me.pnlConnection)
        resources.ApplyResources(Me.fraConnection, "fraConnection")
        Me.fraConnection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fraConnection.ForeColor = System.Drawing.Color.White
        Me.fraConnection.Name = "fraConnection"
        Me.fraConnection.TabStop = False
        '
        'pnlConnection
        '
        resources.ApplyResources(Me.pnlConnection, "pnlConnection")
        Me.pnlConnection.Controls.Add(Me.pnlEXPKey, 1, 3)
        Me.pnlConnection.Controls.Add(Me.cmbServer, 1, 4)
        Me.pnlConnection.Controls.Add(Me.pnlCDKey, 1, 2)
        Me.pnlConnection.Controls.Add(Me.pnlProduct, 1, 0)
        Me.pnlConnection.Controls.Add(Me.chkRealm, 1, 5)
        Me.pnlConnection.Controls.Add(Me.lblProduct, 0, 0)
        Me.pnlConnection.Controls.Add(Me.lblStatString, 0, 1)
        Me.pnlConnection.Controls.Add(Me.lblCDKey, 0, 2)
        Me.pnlConnection.Controls.Add(Me.lblEXPKey, 0, 3)
        Me.pnlConnection.Controls.Add(Me.lblServer, 0, 4)
        Me.pnlConnection.Controls.Add(Me.pnlStatstring, 1, 1)
        Me.pnlConnection.Name = "pnlConnection"
        '
        'pnlEXPKey
        '
        resources.ApplyResources(Me.pnlEXPKey, "pnlEXPKey")
        Me.pnlEXPKey.Controls.Add(Me.cmdDelExp, 2, 0)
        Me.pnlEXPKey.Controls.Add(Me.cmdNewExp, 1, 0)
        Me.pnlEXPKey.Controls.Add(Me.cmbEXPKey, 0, 0)
        Me.pnlEXPKey.Name = "pnlEXPKey"
        '
        'cmdDelExp
        '
        resources.ApplyResources(Me.cmdDelExp, "cmdDelExp")
        Me.cmdDelExp.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdDelExp.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdDelExp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdDelExp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdDelExp.Name = "cmdDelExp"
        '
        'cmdNewExp
        '
        resources.ApplyResources(Me.cmdNewExp, "cmdNewExp")
        Me.cmdNewExp.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdNewExp.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdNewExp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdNewExp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdNewExp.Name = "cmdNewExp"
        '
        'cmbEXPKey
        '
        resources.ApplyResources(Me.cmbEXPKey, "cmbEXPKey")
        Me.cmbEXPKey.BackColor = System.Drawing.Color.Black
        Me.cmbEXPKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEXPKey.ForeColor = System.Drawing.Color.White
        Me.cmbEXPKey.FormattingEnabled = True
        Me.cmbEXPKey.Name = "cmbEXPKey"
        '
        'cmbServer
        '
        resources.ApplyResources(Me.cmbServer, "cmbServer")
        Me.cmbServer.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbServer.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbServer.BackColor = System.Drawing.Color.Black
        Me.cmbServer.ForeColor = System.Drawing.Color.White
        Me.cmbServer.FormattingEnabled = True
        Me.cmbServer.Items.AddRange(New Object() {resources.GetString("cmbServer.Items"), resources.GetString("cmbServer.Items1"), resources.GetString("cmbServer.Items2"), resources.GetString("cmbServer.Items3")})
        Me.cmbServer.Name = "cmbServer"
        '
        'pnlCDKey
        '
        resources.ApplyResources(Me.pnlCDKey, "pnlCDKey")
        Me.pnlCDKey.Controls.Add(Me.cmdDelKey, 2, 0)
        Me.pnlCDKey.Controls.Add(Me.cmdNewKey, 1, 0)
        Me.pnlCDKey.Controls.Add(Me.cmbCDKey, 0, 0)
        Me.pnlCDKey.Name = "pnlCDKey"
        '
        'cmdDelKey
        '
        resources.ApplyResources(Me.cmdDelKey, "cmdDelKey")
        Me.cmdDelKey.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdDelKey.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdDelKey.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdDelKey.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdDelKey.Name = "cmdDelKey"
        '
        'cmdNewKey
        '
        resources.ApplyResources(Me.cmdNewKey, "cmdNewKey")
        Me.cmdNewKey.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdNewKey.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdNewKey.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdNewKey.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdNewKey.Name = "cmdNewKey"
        '
        'cmbCDKey
        '
        resources.ApplyResources(Me.cmbCDKey, "cmbCDKey")
        Me.cmbCDKey.BackColor = System.Drawing.Color.Black
        Me.cmbCDKey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCDKey.ForeColor = System.Drawing.Color.White
        Me.cmbCDKey.FormattingEnabled = True
        Me.cmbCDKey.Name = "cmbCDKey"
        '
        'pnlProduct
        '
        resources.ApplyResources(Me.pnlProduct, "pnlProduct")
        Me.pnlProduct.Controls.Add(Me.chkSpawn, 1, 0)
        Me.pnlProduct.Controls.Add(Me.cmbProduct, 0, 0)
        Me.pnlProduct.Name = "pnlProduct"
        '
        'chkSpawn
        '
        resources.ApplyResources(Me.chkSpawn, "chkSpawn")
        Me.chkSpawn.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkSpawn.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkSpawn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkSpawn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkSpawn.Name = "chkSpawn"
        '
        'cmbProduct
        '
        resources.ApplyResources(Me.cmbProduct, "cmbProduct")
        Me.cmbProduct.BackColor = System.Drawing.Color.Black
        Me.cmbProduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProduct.ForeColor = System.Drawing.Color.White
        Me.cmbProduct.FormattingEnabled = True
        Me.cmbProduct.Items.AddRange(New Object() {resources.GetString("cmbProduct.Items"), resources.GetString("cmbProduct.Items1"), resources.GetString("cmbProduct.Items2"), resources.GetString("cmbProduct.Items3"), resources.GetString("cmbProduct.Items4"), resources.GetString("cmbProduct.Items5"), resources.GetString("cmbProduct.Items6"), resources.GetString("cmbProduct.Items7"), resources.GetString("cmbProduct.Items8"), resources.GetString("cmbProduct.Items9"), resources.GetString("cmbProduct.Items10"), resources.GetString("cmbProduct.Items11"), resources.GetString("cmbProduct.Items12"), resources.GetString("cmbProduct.Items13")})
        Me.cmbProduct.Name = "cmbProduct"
        '
        'chkRealm
        '
        resources.ApplyResources(Me.chkRealm, "chkRealm")
        Me.chkRealm.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkRealm.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkRealm.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkRealm.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkRealm.Name = "chkRealm"
        '
        'lblProduct
        '
        resources.ApplyResources(Me.lblProduct, "lblProduct")
        Me.lblProduct.Name = "lblProduct"
        '
        'lblStatString
        '
        resources.ApplyResources(Me.lblStatString, "lblStatString")
        Me.lblStatString.Name = "lblStatString"
        '
        'lblCDKey
        '
        resources.ApplyResources(Me.lblCDKey, "lblCDKey")
        Me.lblCDKey.Name = "lblCDKey"
        '
        'lblEXPKey
        '
        resources.ApplyResources(Me.lblEXPKey, "lblEXPKey")
        Me.lblEXPKey.Name = "lblEXPKey"
        '
        'lblServer
        '
        resources.ApplyResources(Me.lblServer, "lblServer")
        Me.lblServer.Name = "lblServer"
        '
        'pnlStatstring
        '
        resources.ApplyResources(Me.pnlStatstring, "pnlStatstring")
        Me.pnlStatstring.Controls.Add(Me.cmdEditStatstring, 1, 0)
        Me.pnlStatstring.Controls.Add(Me.txtStatString, 0, 0)
        Me.pnlStatstring.Name = "pnlStatstring"
        '
        'cmdEditStatstring
        '
        resources.ApplyResources(Me.cmdEditStatstring, "cmdEditStatstring")
        Me.cmdEditStatstring.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdEditStatstring.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdEditStatstring.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdEditStatstring.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdEditStatstring.Name = "cmdEditStatstring"
        '
        'txtStatString
        '
        resources.ApplyResources(Me.txtStatString, "txtStatString")
        Me.txtStatString.BackColor = System.Drawing.Color.Black
        Me.txtStatString.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtStatString.ForeColor = System.Drawing.Color.White
        Me.txtStatString.Name = "txtStatString"
        '
        'pctProduct
        '
        resources.ApplyResources(Me.pctProduct, "pctProduct")
        Me.pctProduct.Image = My.Resources.Resources.LOGO_STAR
        Me.pctProduct.Name = "pctProduct"
        Me.pctProduct.TabStop = False
        '
        'tabConfig
        '
        Me.tabConfig.BackColor = System.Drawing.Color.Black
        Me.tabConfig.Controls.Add(Me.pnlConfig)
        resources.ApplyResources(Me.tabConfig, "tabConfig")
        Me.tabConfig.Name = "tabConfig"
        '
        'pnlConfig
        '
        resources.ApplyResources(Me.pnlConfig, "pnlConfig")
        Me.pnlConfig.Controls.Add(Me.fraChat, 0, 0)
        Me.pnlConfig.Controls.Add(Me.fraNetwork, 1, 0)
        Me.pnlConfig.Controls.Add(Me.fraUI, 0, 1)
        Me.pnlConfig.Name = "pnlConfig"
        '
        'fraChat
        '
        Me.fraChat.Controls.Add(Me.pnlChat)
        resources.ApplyResources(Me.fraChat, "fraChat")
        Me.fraChat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fraChat.ForeColor = System.Drawing.Color.White
        Me.fraChat.Name = "fraChat"
        Me.fraChat.TabStop = False
        '
        'pnlChat
        '
        resources.ApplyResources(Me.pnlChat, "pnlChat")
        Me.pnlChat.Controls.Add(Me.chkPubAway, 0, 0)
        Me.pnlChat.Controls.Add(Me.txtWhisFwd, 1, 5)
        Me.pnlChat.Controls.Add(Me.lblWhisFwd, 0, 5)
        Me.pnlChat.Controls.Add(Me.chkJoinLeave, 0, 1)
        Me.pnlChat.Controls.Add(Me.chkD2Emote, 0, 2)
        Me.pnlChat.Controls.Add(Me.pnlAway, 1, 0)
        Me.pnlChat.Controls.Add(Me.pnlLines, 1, 1)
        Me.pnlChat.Controls.Add(Me.chkEmoticons, 1, 2)
        Me.pnlChat.Controls.Add(Me.chkSpam, 0, 4)
        Me.pnlChat.Controls.Add(Me.chkUTF8, 0, 3)
        Me.pnlChat.Controls.Add(Me.chkLog, 1, 3)
        Me.pnlChat.Name = "pnlChat"
        '
        'chkPubAway
        '
        resources.ApplyResources(Me.chkPubAway, "chkPubAway")
        Me.chkPubAway.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkPubAway.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkPubAway.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkPubAway.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkPubAway.Name = "chkPubAway"
        '
        'txtWhisFwd
        '
        resources.ApplyResources(Me.txtWhisFwd, "txtWhisFwd")
        Me.txtWhisFwd.BackColor = System.Drawing.Color.Black
        Me.txtWhisFwd.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtWhisFwd.ForeColor = System.Drawing.Color.White
        Me.txtWhisFwd.Name = "txtWhisFwd"
        '
        'lblWhisFwd
        '
        resources.ApplyResources(Me.lblWhisFwd, "lblWhisFwd")
        Me.lblWhisFwd.Name = "lblWhisFwd"
        '
        'chkJoinLeave
        '
        resources.ApplyResources(Me.chkJoinLeave, "chkJoinLeave")
        Me.chkJoinLeave.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkJoinLeave.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkJoinLeave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkJoinLeave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkJoinLeave.Name = "chkJoinLeave"
        '
        'chkD2Emote
        '
        resources.ApplyResources(Me.chkD2Emote, "chkD2Emote")
        Me.chkD2Emote.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkD2Emote.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkD2Emote.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkD2Emote.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkD2Emote.Name = "chkD2Emote"
        '
        'pnlAway
        '
        resources.ApplyResources(Me.pnlAway, "pnlAway")
        Me.pnlAway.Controls.Add(Me.chkAway, 0, 0)
        Me.pnlAway.Controls.Add(Me.cmbAway, 1, 0)
        Me.pnlAway.Controls.Add(Me.lblAway, 2, 0)
        Me.pnlAway.Name = "pnlAway"
        '
        'chkAway
        '
        resources.ApplyResources(Me.chkAway, "chkAway")
        Me.chkAway.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkAway.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkAway.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkAway.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkAway.Name = "chkAway"
        '
        'cmbAway
        '
        resources.ApplyResources(Me.cmbAway, "cmbAway")
        Me.cmbAway.BackColor = System.Drawing.Color.Black
        Me.cmbAway.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.cmbAway.ForeColor = System.Drawing.Color.White
        Me.cmbAway.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.cmbAway.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cmbAway.Name = "cmbAway"
        Me.cmbAway.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'lblAway
        '
        resources.ApplyResources(Me.lblAway, "lblAway")
        Me.lblAway.Name = "lblAway"
        '
        'pnlLines
        '
        resources.ApplyResources(Me.pnlLines, "pnlLines")
        Me.pnlLines.Controls.Add(Me.cmbLines, 1, 0)
        Me.pnlLines.Controls.Add(Me.lblLines, 0, 0)
        Me.pnlLines.Name = "pnlLines"
        '
        'cmbLines
        '
        resources.ApplyResources(Me.cmbLines, "cmbLines")
        Me.cmbLines.BackColor = System.Drawing.Color.Black
        Me.cmbLines.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.cmbLines.ForeColor = System.Drawing.Color.White
        Me.cmbLines.Maximum = New Decimal(New Integer() {50000, 0, 0, 0})
        Me.cmbLines.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.cmbLines.Name = "cmbLines"
        Me.cmbLines.Value = New Decimal(New Integer() {250, 0, 0, 0})
        '
        'lblLines
        '
        resources.ApplyResources(Me.lblLines, "lblLines")
        Me.lblLines.Name = "lblLines"
        '
        'chkEmoticons
        '
        resources.ApplyResources(Me.chkEmoticons, "chkEmoticons")
        Me.chkEmoticons.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkEmoticons.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkEmoticons.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkEmoticons.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkEmoticons.Name = "chkEmoticons"
        '
        'chkSpam
        '
        resources.ApplyResources(Me.chkSpam, "chkSpam")
        Me.chkSpam.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkSpam.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkSpam.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkSpam.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkSpam.Name = "chkSpam"
        '
        'chkLog
        '
        resources.ApplyResources(Me.chkLog, "chkLog")
        Me.chkLog.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkLog.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkLog.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkLog.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkLog.Name = "chkLog"
        '
        'fraNetwork
        '
        Me.fraNetwork.Controls.Add(Me.pnlNetwork)
        resources.ApplyResources(Me.fraNetwork, "fraNetwork")
        Me.fraNetwork.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fraNetwork.ForeColor = System.Drawing.Color.White
        Me.fraNetwork.Name = "fraNetwork"
        Me.pnlConfig.SetRowSpan(Me.fraNetwork, 2)
        Me.fraNetwork.TabStop = False
        '
        'pnlNetwork
        '
        resources.ApplyResources(Me.pnlNetwork, "pnlNetwork")
        Me.pnlNetwork.Controls.Add(Me.grpPing, 0, 3)
        Me.pnlNetwork.Controls.Add(Me.chkAds, 0, 2)
        Me.pnlNetwork.Controls.Add(Me.chkUDP, 0, 1)
        Me.pnlNetwork.Controls.Add(Me.chkAutoConnect, 0, 0)
        Me.pnlNetwork.Controls.Add(Me.fraProxy, 0, 4)
        Me.pnlNetwork.Controls.Add(Me.grpReconnect, 1, 0)
        Me.pnlNetwork.Name = "pnlNetwork"
        '
        'grpPing
        '
        resources.ApplyResources(Me.grpPing, "grpPing")
        Me.grpPing.Controls.Add(Me.pnlPing)
        Me.grpPing.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.grpPing.ForeColor = System.Drawing.Color.White
        Me.grpPing.Name = "grpPing"
        Me.grpPing.TabStop = False
        '
        'pnlPing
        '
        resources.ApplyResources(Me.pnlPing, "pnlPing")
        Me.pnlPing.Controls.Add(Me.cmbPing, 0, 0)
        Me.pnlPing.Controls.Add(Me.txtPing, 0, 1)
        Me.pnlPing.Name = "pnlPing"
        '
        'cmbPing
        '
        resources.ApplyResources(Me.cmbPing, "cmbPing")
        Me.cmbPing.BackColor = System.Drawing.Color.Black
        Me.cmbPing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPing.ForeColor = System.Drawing.Color.White
        Me.cmbPing.FormattingEnabled = True
        Me.cmbPing.Items.AddRange(New Object() {resources.GetString("cmbPing.Items"), resources.GetString("cmbPing.Items1"), resources.GetString("cmbPing.Items2"), resources.GetString("cmbPing.Items3"), resources.GetString("cmbPing.Items4")})
        Me.cmbPing.Name = "cmbPing"
        '
        'txtPing
        '
        resources.ApplyResources(Me.txtPing, "txtPing")
        Me.txtPing.BackColor = System.Drawing.Color.Black
        Me.txtPing.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtPing.ForeColor = System.Drawing.Color.White
        Me.txtPing.Maximum = New Decimal(New Integer() {-1, 0, 0, 0})
        Me.txtPing.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtPing.Name = "txtPing"
        Me.txtPing.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkAds
        '
        resources.ApplyResources(Me.chkAds, "chkAds")
        Me.chkAds.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkAds.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkAds.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkAds.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkAds.Name = "chkAds"
        '
        'chkAutoConnect
        '
        resources.ApplyResources(Me.chkAutoConnect, "chkAutoConnect")
        Me.chkAutoConnect.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkAutoConnect.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkAutoConnect.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkAutoConnect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkAutoConnect.Name = "chkAutoConnect"
        '
        'fraProxy
        '
        Me.pnlNetwork.SetColumnSpan(Me.fraProxy, 2)
        Me.fraProxy.Controls.Add(Me.pnlProxy)
        Me.fraProxy.Controls.Add(Me.chkProxy)
        resources.ApplyResources(Me.fraProxy, "fraProxy")
        Me.fraProxy.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fraProxy.ForeColor = System.Drawing.Color.White
        Me.fraProxy.Name = "fraProxy"
        Me.fraProxy.TabStop = False
        '
        'pnlProxy
        '
        resources.ApplyResources(Me.pnlProxy, "pnlProxy")
        Me.pnlProxy.Controls.Add(Me.pnlProxyIP, 0, 0)
        Me.pnlProxy.Controls.Add(Me.optSOCKS5, 1, 2)
        Me.pnlProxy.Controls.Add(Me.optSOCKS4, 1, 1)
        Me.pnlProxy.Controls.Add(Me.optHTTP, 1, 0)
        Me.pnlProxy.Controls.Add(Me.pnlProxyPort, 0, 1)
        Me.pnlProxy.Controls.Add(Me.pnlProxyLogin, 0, 2)
        Me.pnlProxy.Name = "pnlProxy"
        '
        'pnlProxyIP
        '
        resources.ApplyResources(Me.pnlProxyIP, "pnlProxyIP")
        Me.pnlProxyIP.Controls.Add(Me.lblProxyIP, 0, 0)
        Me.pnlProxyIP.Controls.Add(Me.pnlProxyIPBox, 1, 0)
        Me.pnlProxyIP.Name = "pnlProxyIP"
        '
        'lblProxyIP
        '
        resources.ApplyResources(Me.lblProxyIP, "lblProxyIP")
        Me.lblProxyIP.Name = "lblProxyIP"
        '
        'pnlProxyIPBox
        '
        resources.ApplyResources(Me.pnlProxyIPBox, "pnlProxyIPBox")
        Me.pnlProxyIPBox.Controls.Add(Me.txtProxyIP4, 3, 0)
        Me.pnlProxyIPBox.Controls.Add(Me.txtProxyIP3, 2, 0)
        Me.pnlProxyIPBox.Controls.Add(Me.txtProxyIP2, 1, 0)
        Me.pnlProxyIPBox.Controls.Add(Me.txtProxyIP1, 0, 0)
        Me.pnlProxyIPBox.Name = "pnlProxyIPBox"
        '
        'txtProxyIP4
        '
        resources.ApplyResources(Me.txtProxyIP4, "txtProxyIP4")
        Me.txtProxyIP4.BackColor = System.Drawing.Color.Black
        Me.txtProxyIP4.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtProxyIP4.ForeColor = System.Drawing.Color.White
        Me.txtProxyIP4.Name = "txtProxyIP4"
        '
        'txtProxyIP3
        '
        resources.ApplyResources(Me.txtProxyIP3, "txtProxyIP3")
        Me.txtProxyIP3.BackColor = System.Drawing.Color.Black
        Me.txtProxyIP3.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtProxyIP3.ForeColor = System.Drawing.Color.White
        Me.txtProxyIP3.Name = "txtProxyIP3"
        '
        'txtProxyIP2
        '
        resources.ApplyResources(Me.txtProxyIP2, "txtProxyIP2")
        Me.txtProxyIP2.BackColor = System.Drawing.Color.Black
        Me.txtProxyIP2.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtProxyIP2.ForeColor = System.Drawing.Color.White
        Me.txtProxyIP2.Name = "txtProxyIP2"
        '
        'txtProxyIP1
        '
        resources.ApplyResources(Me.txtProxyIP1, "txtProxyIP1")
        Me.txtProxyIP1.BackColor = System.Drawing.Color.Black
        Me.txtProxyIP1.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtProxyIP1.ForeColor = System.Drawing.Color.White
        Me.txtProxyIP1.Name = "txtProxyIP1"
        '
        'optSOCKS5
        '
        resources.ApplyResources(Me.optSOCKS5, "optSOCKS5")
        Me.optSOCKS5.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.optSOCKS5.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.optSOCKS5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optSOCKS5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.optSOCKS5.Name = "optSOCKS5"
        Me.optSOCKS5.TabStop = True
        '
        'optSOCKS4
        '
        resources.ApplyResources(Me.optSOCKS4, "optSOCKS4")
        Me.optSOCKS4.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.optSOCKS4.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.optSOCKS4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optSOCKS4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.optSOCKS4.Name = "optSOCKS4"
        Me.optSOCKS4.TabStop = True
        '
        'optHTTP
        '
        resources.ApplyResources(Me.optHTTP, "optHTTP")
        Me.optHTTP.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.optHTTP.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.optHTTP.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optHTTP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.optHTTP.Name = "optHTTP"
        Me.optHTTP.TabStop = True
        '
        'pnlProxyPort
        '
        resources.ApplyResources(Me.pnlProxyPort, "pnlProxyPort")
        Me.pnlProxyPort.Controls.Add(Me.lblProxyPort, 0, 0)
        Me.pnlProxyPort.Controls.Add(Me.cmbProxyPort, 1, 0)
        Me.pnlProxyPort.Name = "pnlProxyPort"
        '
        'lblProxyPort
        '
        resources.ApplyResources(Me.lblProxyPort, "lblProxyPort")
        Me.lblProxyPort.Name = "lblProxyPort"
        '
        'cmbProxyPort
        '
        resources.ApplyResources(Me.cmbProxyPort, "cmbProxyPort")
        Me.cmbProxyPort.BackColor = System.Drawing.Color.Black
        Me.cmbProxyPort.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.cmbProxyPort.ForeColor = System.Drawing.Color.White
        Me.cmbProxyPort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.cmbProxyPort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cmbProxyPort.Name = "cmbProxyPort"
        Me.cmbProxyPort.Value = New Decimal(New Integer() {1080, 0, 0, 0})
        '
        'pnlProxyLogin
        '
        Me.pnlProxyLogin.Controls.Add(Me.lblProxyUser, 0, 0)
        Me.pnlProxyLogin.Controls.Add(Me.txtProxyUser, 1, 0)
        Me.pnlProxyLogin.Controls.Add(Me.lblProxyPass, 2, 0)
        Me.pnlProxyLogin.Controls.Add(Me.txtProxyPass, 3, 0)
        resources.ApplyResources(Me.pnlProxyLogin, "pnlProxyLogin")
        Me.pnlProxyLogin.Name = "pnlProxyLogin"
        '
        'lblProxyUser
        '
        resources.ApplyResources(Me.lblProxyUser, "lblProxyUser")
        Me.lblProxyUser.Name = "lblProxyUser"
        '
        'txtProxyUser
        '
        resources.ApplyResources(Me.txtProxyUser, "txtProxyUser")
        Me.txtProxyUser.BackColor = System.Drawing.Color.Black
        Me.txtProxyUser.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtProxyUser.ForeColor = System.Drawing.Color.White
        Me.txtProxyUser.Name = "txtProxyUser"
        '
        'lblProxyPass
        '
        resources.ApplyResources(Me.lblProxyPass, "lblProxyPass")
        Me.lblProxyPass.Name = "lblProxyPass"
        '
        'txtProxyPass
        '
        resources.ApplyResources(Me.txtProxyPass, "txtProxyPass")
        Me.txtProxyPass.BackColor = System.Drawing.Color.Black
        Me.txtProxyPass.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtProxyPass.Name = "txtProxyPass"
        Me.txtProxyPass.UseSystemPasswordChar = True
        '
        'chkProxy
        '
        resources.ApplyResources(Me.chkProxy, "chkProxy")
        Me.chkProxy.BackColor = System.Drawing.Color.Black
        Me.chkProxy.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkProxy.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkProxy.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkProxy.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.UseVisualStyleBackColor = False
        '
        'grpReconnect
        '
        Me.grpReconnect.Controls.Add(Me.chkReconnect)
        Me.grpReconnect.Controls.Add(Me.pnlReconnect)
        resources.ApplyResources(Me.grpReconnect, "grpReconnect")
        Me.grpReconnect.Name = "grpReconnect"
        Me.pnlNetwork.SetRowSpan(Me.grpReconnect, 4)
        Me.grpReconnect.TabStop = False
        '
        'chkReconnect
        '
        resources.ApplyResources(Me.chkReconnect, "chkReconnect")
        Me.chkReconnect.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkReconnect.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkReconnect.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkReconnect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkReconnect.Name = "chkReconnect"
        '
        'pnlReconnect
        '
        resources.ApplyResources(Me.pnlReconnect, "pnlReconnect")
        Me.pnlReconnect.Controls.Add(Me.lblRefusedReconnectS, 2, 0)
        Me.pnlReconnect.Controls.Add(Me.cmbRefusedReconnect, 1, 0)
        Me.pnlReconnect.Controls.Add(Me.lblRefusedReconnect, 0, 0)
        Me.pnlReconnect.Controls.Add(Me.lblDefaultReconnectS, 2, 2)
        Me.pnlReconnect.Controls.Add(Me.cmbDefaultReconnect, 1, 2)
        Me.pnlReconnect.Controls.Add(Me.lblDefaultReconnect, 0, 2)
        Me.pnlReconnect.Controls.Add(Me.lblResetReconnect, 0, 1)
        Me.pnlReconnect.Controls.Add(Me.cmbResetReconnect, 1, 1)
        Me.pnlReconnect.Controls.Add(Me.lblResetReconnectS, 2, 1)
        Me.pnlReconnect.Name = "pnlReconnect"
        '
        'lblRefusedReconnectS
        '
        resources.ApplyResources(Me.lblRefusedReconnectS, "lblRefusedReconnectS")
        Me.lblRefusedReconnectS.Name = "lblRefusedReconnectS"
        '
        'cmbRefusedReconnect
        '
        resources.ApplyResources(Me.cmbRefusedReconnect, "cmbRefusedReconnect")
        Me.cmbRefusedReconnect.BackColor = System.Drawing.Color.Black
        Me.cmbRefusedReconnect.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.cmbRefusedReconnect.ForeColor = System.Drawing.Color.White
        Me.cmbRefusedReconnect.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.cmbRefusedReconnect.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.cmbRefusedReconnect.Name = "cmbRefusedReconnect"
        Me.cmbRefusedReconnect.Value = New Decimal(New Integer() {7200, 0, 0, 0})
        '
        'lblRefusedReconnect
        '
        resources.ApplyResources(Me.lblRefusedReconnect, "lblRefusedReconnect")
        Me.lblRefusedReconnect.Name = "lblRefusedReconnect"
        '
        'lblDefaultReconnectS
        '
        resources.ApplyResources(Me.lblDefaultReconnectS, "lblDefaultReconnectS")
        Me.lblDefaultReconnectS.Name = "lblDefaultReconnectS"
        '
        'cmbDefaultReconnect
        '
        resources.ApplyResources(Me.cmbDefaultReconnect, "cmbDefaultReconnect")
        Me.cmbDefaultReconnect.BackColor = System.Drawing.Color.Black
        Me.cmbDefaultReconnect.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.cmbDefaultReconnect.ForeColor = System.Drawing.Color.White
        Me.cmbDefaultReconnect.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.cmbDefaultReconnect.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.cmbDefaultReconnect.Name = "cmbDefaultReconnect"
        Me.cmbDefaultReconnect.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'lblDefaultReconnect
        '
        resources.ApplyResources(Me.lblDefaultReconnect, "lblDefaultReconnect")
        Me.lblDefaultReconnect.Name = "lblDefaultReconnect"
        '
        'lblResetReconnect
        '
        resources.ApplyResources(Me.lblResetReconnect, "lblResetReconnect")
        Me.lblResetReconnect.Name = "lblResetReconnect"
        '
        'cmbResetReconnect
        '
        resources.ApplyResources(Me.cmbResetReconnect, "cmbResetReconnect")
        Me.cmbResetReconnect.BackColor = System.Drawing.Color.Black
        Me.cmbResetReconnect.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.cmbResetReconnect.ForeColor = System.Drawing.Color.White
        Me.cmbResetReconnect.Maximum = New Decimal(New Integer() {43200, 0, 0, 0})
        Me.cmbResetReconnect.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.cmbResetReconnect.Name = "cmbResetReconnect"
        Me.cmbResetReconnect.Value = New Decimal(New Integer() {1800, 0, 0, 0})
        '
        'lblResetReconnectS
        '
        resources.ApplyResources(Me.lblResetReconnectS, "lblResetReconnectS")
        Me.lblResetReconnectS.Name = "lblResetReconnectS"
        '
        'fraUI
        '
        Me.fraUI.Controls.Add(Me.pnlUI)
        resources.ApplyResources(Me.fraUI, "fraUI")
        Me.fraUI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.fraUI.ForeColor = System.Drawing.Color.White
        Me.fraUI.Name = "fraUI"
        Me.fraUI.TabStop = False
        '
        'pnlUI
        '
        resources.ApplyResources(Me.pnlUI, "pnlUI")
        Me.pnlUI.Controls.Add(Me.chkAccountInfo, 1, 2)
        Me.pnlUI.Controls.Add(Me.chkRichText, 0, 2)
        Me.pnlUI.Controls.Add(Me.cmbWhisWin, 1, 1)
        Me.pnlUI.Controls.Add(Me.lblTimeStamp, 0, 0)
        Me.pnlUI.Controls.Add(Me.txtTimeStamp, 1, 0)
        Me.pnlUI.Controls.Add(Me.lblWhisWin, 0, 1)
        Me.pnlUI.Name = "pnlUI"
        '
        'chkAccountInfo
        '
        resources.ApplyResources(Me.chkAccountInfo, "chkAccountInfo")
        Me.chkAccountInfo.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkAccountInfo.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkAccountInfo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkAccountInfo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkAccountInfo.Name = "chkAccountInfo"
        '
        'chkRichText
        '
        resources.ApplyResources(Me.chkRichText, "chkRichText")
        Me.chkRichText.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkRichText.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkRichText.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkRichText.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkRichText.Name = "chkRichText"
        '
        'cmbWhisWin
        '
        resources.ApplyResources(Me.cmbWhisWin, "cmbWhisWin")
        Me.cmbWhisWin.BackColor = System.Drawing.Color.Black
        Me.cmbWhisWin.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWhisWin.ForeColor = System.Drawing.Color.White
        Me.cmbWhisWin.FormattingEnabled = True
        Me.cmbWhisWin.Items.AddRange(New Object() {resources.GetString("cmbWhisWin.Items"), resources.GetString("cmbWhisWin.Items1"), resources.GetString("cmbWhisWin.Items2")})
        Me.cmbWhisWin.Name = "cmbWhisWin"
        '
        'lblTimeStamp
        '
        resources.ApplyResources(Me.lblTimeStamp, "lblTimeStamp")
        Me.lblTimeStamp.Name = "lblTimeStamp"
        '
        'txtTimeStamp
        '
        resources.ApplyResources(Me.txtTimeStamp, "txtTimeStamp")
        Me.txtTimeStamp.BackColor = System.Drawing.Color.Black
        Me.txtTimeStamp.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtTimeStamp.ForeColor = System.Drawing.Color.White
        Me.txtTimeStamp.Name = "txtTimeStamp"
        '
        'lblWhisWin
        '
        resources.ApplyResources(Me.lblWhisWin, "lblWhisWin")
        Me.lblWhisWin.Name = "lblWhisWin"
        '
        'tabIdle
        '
        Me.tabIdle.BackColor = System.Drawing.Color.Black
        Me.tabIdle.Controls.Add(Me.fraIdle)
        resources.ApplyResources(Me.tabIdle, "tabIdle")
        Me.tabIdle.Name = "tabIdle"
        '
        'fraIdle
        '
        Me.fraIdle.Controls.Add(Me.pnlIdle)
        Me.fraIdle.Controls.Add(Me.chkIdle)
        resources.ApplyResources(Me.fraIdle, "fraIdle")
        Me.fraIdle.Name = "fraIdle"
        Me.fraIdle.TabStop = False
        '
        'pnlIdle
        '
        resources.ApplyResources(Me.pnlIdle, "pnlIdle")
        Me.pnlIdle.Controls.Add(Me.lstVars2, 1, 5)
        Me.pnlIdle.Controls.Add(Me.pnlIdleText, 0, 1)
        Me.pnlIdle.Controls.Add(Me.lblIdleText, 0, 2)
        Me.pnlIdle.Controls.Add(Me.optIdleSong, 0, 3)
        Me.pnlIdle.Controls.Add(Me.lblIdleSong, 0, 4)
        Me.pnlIdle.Controls.Add(Me.optIdleVer, 1, 1)
        Me.pnlIdle.Controls.Add(Me.lblIdleVer, 1, 2)
        Me.pnlIdle.Controls.Add(Me.optIdleUptime, 1, 3)
        Me.pnlIdle.Controls.Add(Me.lblIdleUptime, 1, 4)
        Me.pnlIdle.Controls.Add(Me.lstVars, 0, 5)
        Me.pnlIdle.Controls.Add(Me.chkIdleSongChange, 1, 0)
        Me.pnlIdle.Controls.Add(Me.pnlIdleTime, 0, 0)
        Me.pnlIdle.Name = "pnlIdle"
        '
        'lstVars2
        '
        Me.lstVars2.BackColor = System.Drawing.Color.Black
        Me.lstVars2.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        resources.ApplyResources(Me.lstVars2, "lstVars2")
        Me.lstVars2.ForeColor = System.Drawing.Color.White
        Me.lstVars2.FormattingEnabled = True
        Me.lstVars2.Items.AddRange(New Object() {resources.GetString("lstVars2.Items"), resources.GetString("lstVars2.Items1"), resources.GetString("lstVars2.Items2"), resources.GetString("lstVars2.Items3"), resources.GetString("lstVars2.Items4"), resources.GetString("lstVars2.Items5"), resources.GetString("lstVars2.Items6")})
        Me.lstVars2.Name = "lstVars2"
        '
        'pnlIdleText
        '
        resources.ApplyResources(Me.pnlIdleText, "pnlIdleText")
        Me.pnlIdleText.Controls.Add(Me.optIdleText, 0, 0)
        Me.pnlIdleText.Controls.Add(Me.txtIdleText, 1, 0)
        Me.pnlIdleText.Name = "pnlIdleText"
        '
        'optIdleText
        '
        resources.ApplyResources(Me.optIdleText, "optIdleText")
        Me.optIdleText.AutoCheck = False
        Me.optIdleText.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.optIdleText.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.optIdleText.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optIdleText.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.optIdleText.Name = "optIdleText"
        '
        'txtIdleText
        '
        resources.ApplyResources(Me.txtIdleText, "txtIdleText")
        Me.txtIdleText.BackColor = System.Drawing.Color.Black
        Me.txtIdleText.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.txtIdleText.ForeColor = System.Drawing.Color.White
        Me.txtIdleText.Name = "txtIdleText"
        '
        'lblIdleText
        '
        resources.ApplyResources(Me.lblIdleText, "lblIdleText")
        Me.lblIdleText.Name = "lblIdleText"
        '
        'optIdleSong
        '
        resources.ApplyResources(Me.optIdleSong, "optIdleSong")
        Me.optIdleSong.AutoCheck = False
        Me.optIdleSong.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.optIdleSong.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.optIdleSong.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optIdleSong.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.optIdleSong.Name = "optIdleSong"
        Me.optIdleSong.Tag = "/me is listening to %s"
        '
        'lblIdleSong
        '
        resources.ApplyResources(Me.lblIdleSong, "lblIdleSong")
        Me.lblIdleSong.Name = "lblIdleSong"
        '
        'optIdleVer
        '
        resources.ApplyResources(Me.optIdleVer, "optIdleVer")
        Me.optIdleVer.AutoCheck = False
        Me.optIdleVer.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.optIdleVer.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.optIdleVer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optIdleVer.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.optIdleVer.Name = "optIdleVer"
        Me.optIdleVer.Tag = "/me is running %v"
        '
        'lblIdleVer
        '
        resources.ApplyResources(Me.lblIdleVer, "lblIdleVer")
        Me.lblIdleVer.Name = "lblIdleVer"
        '
        'optIdleUptime
        '
        resources.ApplyResources(Me.optIdleUptime, "optIdleUptime")
        Me.optIdleUptime.AutoCheck = False
        Me.optIdleUptime.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.optIdleUptime.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.optIdleUptime.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optIdleUptime.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.optIdleUptime.Name = "optIdleUptime"
        Me.optIdleUptime.Tag = "/me Uptime [Sys: %u][Bot: %b][Net: %o]"
        '
        'lblIdleUptime
        '
        resources.ApplyResources(Me.lblIdleUptime, "lblIdleUptime")
        Me.lblIdleUptime.Name = "lblIdleUptime"
        '
        'lstVars
        '
        Me.lstVars.BackColor = System.Drawing.Color.Black
        Me.lstVars.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        resources.ApplyResources(Me.lstVars, "lstVars")
        Me.lstVars.ForeColor = System.Drawing.Color.White
        Me.lstVars.FormattingEnabled = True
        Me.lstVars.Items.AddRange(New Object() {resources.GetString("lstVars.Items"), resources.GetString("lstVars.Items1"), resources.GetString("lstVars.Items2"), resources.GetString("lstVars.Items3"), resources.GetString("lstVars.Items4"), resources.GetString("lstVars.Items5"), resources.GetString("lstVars.Items6")})
        Me.lstVars.Name = "lstVars"
        '
        'chkIdleSongChange
        '
        resources.ApplyResources(Me.chkIdleSongChange, "chkIdleSongChange")
        Me.chkIdleSongChange.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkIdleSongChange.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkIdleSongChange.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkIdleSongChange.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkIdleSongChange.Name = "chkIdleSongChange"
        '
        'pnlIdleTime
        '
        resources.ApplyResources(Me.pnlIdleTime, "pnlIdleTime")
        Me.pnlIdleTime.Controls.Add(Me.lblIdleTime, 0, 0)
        Me.pnlIdleTime.Controls.Add(Me.cmbIdleTime, 1, 0)
        Me.pnlIdleTime.Controls.Add(Me.lblIdleTimeMin, 2, 0)
        Me.pnlIdleTime.Name = "pnlIdleTime"
        '
        'lblIdleTime
        '
        resources.ApplyResources(Me.lblIdleTime, "lblIdleTime")
        Me.lblIdleTime.Name = "lblIdleTime"
        '
        'cmbIdleTime
        '
        resources.ApplyResources(Me.cmbIdleTime, "cmbIdleTime")
        Me.cmbIdleTime.BackColor = System.Drawing.Color.Black
        Me.cmbIdleTime.BorderStyle = Global.Entelechy.modConstants.TextBoxBorder
        Me.cmbIdleTime.ForeColor = System.Drawing.Color.White
        Me.cmbIdleTime.Maximum = New Decimal(New Integer() {10080, 0, 0, 0})
        Me.cmbIdleTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.cmbIdleTime.Name = "cmbIdleTime"
        Me.cmbIdleTime.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblIdleTimeMin
        '
        resources.ApplyResources(Me.lblIdleTimeMin, "lblIdleTimeMin")
        Me.lblIdleTimeMin.Name = "lblIdleTimeMin"
        '
        'chkIdle
        '
        resources.ApplyResources(Me.chkIdle, "chkIdle")
        Me.chkIdle.BackColor = System.Drawing.Color.Black
        Me.chkIdle.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkIdle.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.chkIdle.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkIdle.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.chkIdle.Name = "chkIdle"
        Me.chkIdle.UseVisualStyleBackColor = False
        '
        'tabCSS
        '
        Me.tabCSS.BackColor = System.Drawing.Color.Black
        Me.tabCSS.Controls.Add(Me.pnlCSS)
        resources.ApplyResources(Me.tabCSS, "tabCSS")
        Me.tabCSS.Name = "tabCSS"
        '
        'tmrIdleExample
        '
        Me.tmrIdleExample.Enabled = True
        Me.tmrIdleExample.Interval = 500
        '
        'chkEXPKey
        '
        resources.ApplyResources(Me.chkEXPKey, "chkEXPKey")
        Me.chkEXPKey.Name = "chkEXPKey"
        Me.chkEXPKey.UseVisualStyleBackColor = True
        '
        'pnlOptions
        '
        resources.ApplyResources(Me.pnlOptions, "pnlOptions")
        Me.pnlOptions.Controls.Add(Me.pnlOKCancel, 0, 2)
        Me.pnlOptions.Controls.Add(Me.tbsOptions, 0, 1)
        Me.pnlOptions.Controls.Add(Me.pnlProfile, 0, 0)
        Me.pnlOptions.Name = "pnlOptions"
        '
        'pnlOKCancel
        '
        resources.ApplyResources(Me.pnlOKCancel, "pnlOKCancel")
        Me.pnlOKCancel.Controls.Add(Me.cmdCancel, 2, 0)
        Me.pnlOKCancel.Controls.Add(Me.cmdOK, 1, 0)
        Me.pnlOKCancel.Controls.Add(Me.cmdApply, 3, 0)
        Me.pnlOKCancel.Name = "pnlOKCancel"
        '
        'cmdApply
        '
        resources.ApplyResources(Me.cmdApply, "cmdApply")
        Me.cmdApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdApply.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdApply.FlatAppearance.CheckedBackColor = System.Drawing.Color.Gray
        Me.cmdApply.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdApply.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdApply.Name = "cmdApply"
        '
        'pnlProfile
        '
        resources.ApplyResources(Me.pnlProfile, "pnlProfile")
        Me.pnlProfile.Controls.Add(Me.cmdRemProfile, 2, 0)
        Me.pnlProfile.Controls.Add(Me.cmdNewProfile, 1, 0)
        Me.pnlProfile.Controls.Add(Me.cmbProfile, 0, 0)
        Me.pnlProfile.Name = "pnlProfile"
        '
        'frmAccountOptions
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.cmdCancel
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlOptions)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = My.Resources.Resources.Icon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAccountOptions"
        Me.pnlCSS.Panel1.ResumeLayout(False)
        Me.pnlCSS.Panel1.PerformLayout()
        Me.pnlCSS.Panel2.ResumeLayout(False)
        Me.pnlCSS.Panel2.PerformLayout()
        CType(Me.pnlCSS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCSS.ResumeLayout(False)
        Me.pnlCustomStyle.ResumeLayout(False)
        Me.pnlCustomStyle.PerformLayout()
        Me.pnlCSSFont.ResumeLayout(False)
        Me.grpBackground.ResumeLayout(False)
        Me.grpBackground.PerformLayout()
        Me.pnlCSSBG.ResumeLayout(False)
        Me.pnlCSSBG.PerformLayout()
        Me.pnlCSSBGGradient.ResumeLayout(False)
        Me.pnlCSSBGGradient.PerformLayout()
        Me.fraAccount.ResumeLayout(False)
        Me.pnlAccount.ResumeLayout(False)
        Me.pnlAccount.PerformLayout()
        Me.pnlPassword.ResumeLayout(False)
        Me.pnlPassword.PerformLayout()
        Me.pnlProfileName.ResumeLayout(False)
        Me.pnlProfileName.PerformLayout()
        Me.tbsOptions.ResumeLayout(False)
        Me.tabBNet.ResumeLayout(False)
        Me.pnlBNet.ResumeLayout(False)
        Me.fraConnection.ResumeLayout(False)
        Me.pnlConnection.ResumeLayout(False)
        Me.pnlConnection.PerformLayout()
        Me.pnlEXPKey.ResumeLayout(False)
        Me.pnlCDKey.ResumeLayout(False)
        Me.pnlProduct.ResumeLayout(False)
        Me.pnlProduct.PerformLayout()
        Me.pnlStatstring.ResumeLayout(False)
        Me.pnlStatstring.PerformLayout()
        CType(Me.pctProduct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabConfig.ResumeLayout(False)
        Me.pnlConfig.ResumeLayout(False)
        Me.fraChat.ResumeLayout(False)
        Me.pnlChat.ResumeLayout(False)
        Me.pnlChat.PerformLayout()
        Me.pnlAway.ResumeLayout(False)
        Me.pnlAway.PerformLayout()
        CType(Me.cmbAway, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLines.ResumeLayout(False)
        Me.pnlLines.PerformLayout()
        CType(Me.cmbLines, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraNetwork.ResumeLayout(False)
        Me.pnlNetwork.ResumeLayout(False)
        Me.pnlNetwork.PerformLayout()
        Me.grpPing.ResumeLayout(False)
        Me.pnlPing.ResumeLayout(False)
        CType(Me.txtPing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraProxy.ResumeLayout(False)
        Me.fraProxy.PerformLayout()
        Me.pnlProxy.ResumeLayout(False)
        Me.pnlProxy.PerformLayout()
        Me.pnlProxyIP.ResumeLayout(False)
        Me.pnlProxyIP.PerformLayout()
        Me.pnlProxyIPBox.ResumeLayout(False)
        Me.pnlProxyIPBox.PerformLayout()
        Me.pnlProxyPort.ResumeLayout(False)
        Me.pnlProxyPort.PerformLayout()
        CType(Me.cmbProxyPort, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProxyLogin.ResumeLayout(False)
        Me.pnlProxyLogin.PerformLayout()
        Me.grpReconnect.ResumeLayout(False)
        Me.grpReconnect.PerformLayout()
        Me.pnlReconnect.ResumeLayout(False)
        Me.pnlReconnect.PerformLayout()
        CType(Me.cmbRefusedReconnect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbDefaultReconnect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbResetReconnect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraUI.ResumeLayout(False)
        Me.pnlUI.ResumeLayout(False)
        Me.pnlUI.PerformLayout()
        Me.tabIdle.ResumeLayout(False)
        Me.fraIdle.ResumeLayout(False)
        Me.fraIdle.PerformLayout()
        Me.pnlIdle.ResumeLayout(False)
        Me.pnlIdle.PerformLayout()
        Me.pnlIdleText.ResumeLayout(False)
        Me.pnlIdleText.PerformLayout()
        Me.pnlIdleTime.ResumeLayout(False)
        Me.pnlIdleTime.PerformLayout()
        CType(Me.cmbIdleTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCSS.ResumeLayout(False)
        Me.pnlOptions.ResumeLayout(False)
        Me.pnlOKCancel.ResumeLayout(False)
        Me.pnlProfile.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
