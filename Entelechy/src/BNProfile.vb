Partial Public Class BNProfile
    Inherits UserControl

#Region "Designer"

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(BNProfile))
        Me.txtDescription = New System.Windows.Forms.RichTextBox()
        Me.gwDescription = New Entelechy.GeckoChat()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtLocation = New System.Windows.Forms.RichTextBox()
        Me.gwLocation = New Entelechy.GeckoChat()
        Me.lblLocation = New System.Windows.Forms.Label()
        Me.txtSex = New System.Windows.Forms.RichTextBox()
        Me.gwSex = New Entelechy.GeckoChat()
        Me.lblSex = New System.Windows.Forms.Label()
        Me.pnlProfile = New System.Windows.Forms.TableLayoutPanel()
        Me.txtAge = New System.Windows.Forms.RichTextBox()
        Me.lblAge = New System.Windows.Forms.Label()
        Me.gwAge = New Entelechy.GeckoChat()
        Me.pnlInfo = New System.Windows.Forms.TableLayoutPanel()
        Me.tbsRecord = New System.Windows.Forms.TabControl()
        Me.tabSTAR = New System.Windows.Forms.TabPage()
        Me.pnlSTARNormal = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSTARNormalTitle = New System.Windows.Forms.Label()
        Me.lblSTARNormalRecord = New System.Windows.Forms.Label()
        Me.lblSTARNormalDisconnects = New System.Windows.Forms.Label()
        Me.lblSTARNormalLastGame = New System.Windows.Forms.Label()
        Me.pnlSTARLadder = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSTARLadderRankValue = New System.Windows.Forms.Label()
        Me.lblSTARLadderRank = New System.Windows.Forms.Label()
        Me.lblSTARLadderTitle = New System.Windows.Forms.Label()
        Me.lblSTARLadderRating = New System.Windows.Forms.Label()
        Me.lblSTARLadderRatingValue = New System.Windows.Forms.Label()
        Me.lblSTARLadderRatingHigh = New System.Windows.Forms.Label()
        Me.lblSTARLadderRecord = New System.Windows.Forms.Label()
        Me.lblSTARLadderDisconnects = New System.Windows.Forms.Label()
        Me.lblSTARLadderLastGame = New System.Windows.Forms.Label()
        Me.tabSEXP = New System.Windows.Forms.TabPage()
        Me.pnlSEXPNormal = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSEXPNormalTitle = New System.Windows.Forms.Label()
        Me.lblSEXPNormalRecord = New System.Windows.Forms.Label()
        Me.lblSEXPNormalDisconnects = New System.Windows.Forms.Label()
        Me.lblSEXPNormalLastGame = New System.Windows.Forms.Label()
        Me.pnlSEXPLadder = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSEXPLadderRankValue = New System.Windows.Forms.Label()
        Me.lblSEXPLadderRank = New System.Windows.Forms.Label()
        Me.lblSEXPLadderTitle = New System.Windows.Forms.Label()
        Me.lblSEXPLadderRating = New System.Windows.Forms.Label()
        Me.lblSEXPLadderRatingValue = New System.Windows.Forms.Label()
        Me.lblSEXPLadderRatingHigh = New System.Windows.Forms.Label()
        Me.lblSEXPLadderRecord = New System.Windows.Forms.Label()
        Me.lblSEXPLadderDisconnects = New System.Windows.Forms.Label()
        Me.lblSEXPLadderLastGame = New System.Windows.Forms.Label()
        Me.tabJSTR = New System.Windows.Forms.TabPage()
        Me.pnlJSTRNormal = New System.Windows.Forms.TableLayoutPanel()
        Me.lblJSTRNormal = New System.Windows.Forms.Label()
        Me.lblJSTRNormalRecord = New System.Windows.Forms.Label()
        Me.lblJSTRNormalDisconnects = New System.Windows.Forms.Label()
        Me.lblJSTRNormalLastGame = New System.Windows.Forms.Label()
        Me.pnlJSTRLadder = New System.Windows.Forms.TableLayoutPanel()
        Me.lblJSTRLadderRankValue = New System.Windows.Forms.Label()
        Me.lblJSTRLadderRank = New System.Windows.Forms.Label()
        Me.lblJSTRLadderTitle = New System.Windows.Forms.Label()
        Me.lblJSTRLadderRating = New System.Windows.Forms.Label()
        Me.lblJSTRLadderRatingValue = New System.Windows.Forms.Label()
        Me.lblJSTRLadderRatingHigh = New System.Windows.Forms.Label()
        Me.lblJSTRLadderRecord = New System.Windows.Forms.Label()
        Me.lblJSTRLadderDisconnects = New System.Windows.Forms.Label()
        Me.lblJSTRLadderLastGame = New System.Windows.Forms.Label()
        Me.tabSSHR = New System.Windows.Forms.TabPage()
        Me.pnlSSHRNormal = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSSHRNormalTitle = New System.Windows.Forms.Label()
        Me.lblSSHRNormalRecord = New System.Windows.Forms.Label()
        Me.lblSSHRNormalDisconnects = New System.Windows.Forms.Label()
        Me.lblSSHRNormalLastGame = New System.Windows.Forms.Label()
        Me.pnlSSHRLadder = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSSHRLadderRankValue = New System.Windows.Forms.Label()
        Me.lblSSHRLadderRank = New System.Windows.Forms.Label()
        Me.lblSSHRLadderTitle = New System.Windows.Forms.Label()
        Me.lblSSHRLadderRating = New System.Windows.Forms.Label()
        Me.lblSSHRLadderRatingValue = New System.Windows.Forms.Label()
        Me.lblSSHRLadderRatingHigh = New System.Windows.Forms.Label()
        Me.lblSSHRLadderRecord = New System.Windows.Forms.Label()
        Me.lblSSHRLadderDisconnects = New System.Windows.Forms.Label()
        Me.lblSSHRLadderLastGame = New System.Windows.Forms.Label()
        Me.tabW2BN = New System.Windows.Forms.TabPage()
        Me.pnlW2BNNormal = New System.Windows.Forms.TableLayoutPanel()
        Me.lblW2BNNormalTitle = New System.Windows.Forms.Label()
        Me.lblW2BNNormalRecord = New System.Windows.Forms.Label()
        Me.lblW2BNNormalDisconnects = New System.Windows.Forms.Label()
        Me.lblW2BNNormalLastGame = New System.Windows.Forms.Label()
        Me.pnlW2BNLadder = New System.Windows.Forms.TableLayoutPanel()
        Me.lblW2BNLadderRankValue = New System.Windows.Forms.Label()
        Me.lblW2BNLadderRank = New System.Windows.Forms.Label()
        Me.lblW2BNLadderTitle = New System.Windows.Forms.Label()
        Me.lblW2BNLadderRating = New System.Windows.Forms.Label()
        Me.lblW2BNLadderRatingValue = New System.Windows.Forms.Label()
        Me.lblW2BNLadderRatingHigh = New System.Windows.Forms.Label()
        Me.lblW2BNLadderRecord = New System.Windows.Forms.Label()
        Me.lblW2BNLadderDisconnects = New System.Windows.Forms.Label()
        Me.lblW2BNLadderLastGame = New System.Windows.Forms.Label()
        Me.tabW2BNIRON = New System.Windows.Forms.TabPage()
        Me.pnllW2BNIRONLadder = New System.Windows.Forms.TableLayoutPanel()
        Me.lblW2BNIRONLadderRankValue = New System.Windows.Forms.Label()
        Me.lblW2BNIRONLadderTitle = New System.Windows.Forms.Label()
        Me.lblW2BNIRONLadderRatingValue = New System.Windows.Forms.Label()
        Me.lblW2BNIRONLadderRatingHigh = New System.Windows.Forms.Label()
        Me.lblW2BNIRONLadderRecord = New System.Windows.Forms.Label()
        Me.lblW2BNIRONLadderDisconnects = New System.Windows.Forms.Label()
        Me.lblW2BNIRONLadderLastGame = New System.Windows.Forms.Label()
        Me.pnlW2BNIRONNormal = New System.Windows.Forms.TableLayoutPanel()
        Me.lblW2BNIRONNormalTitle = New System.Windows.Forms.Label()
        Me.lblW2BNIRONNormalRecord = New System.Windows.Forms.Label()
        Me.lblW2BNIRONNormalDisconnects = New System.Windows.Forms.Label()
        Me.lblW2BNIRONNormalLastGame = New System.Windows.Forms.Label()
        Me.pnlW2BNIRON = New System.Windows.Forms.TableLayoutPanel()
        Me.lblW2BNIRONRankValue = New System.Windows.Forms.Label()
        Me.lblW2BNIRONRank = New System.Windows.Forms.Label()
        Me.lblW2BNIRONTitle = New System.Windows.Forms.Label()
        Me.lblW2BNIRONRating = New System.Windows.Forms.Label()
        Me.lblW2BNIRONRatingValue = New System.Windows.Forms.Label()
        Me.lblW2BNIRONRatingHigh = New System.Windows.Forms.Label()
        Me.lblW2BNIRONRecord = New System.Windows.Forms.Label()
        Me.lblW2BNIRONDisconnects = New System.Windows.Forms.Label()
        Me.lblW2BNIRONLastGame = New System.Windows.Forms.Label()
        Me.imlProducts = New System.Windows.Forms.ImageList(Me.components)
        Me.mnuAddress = New System.Windows.Forms.ContextMenu()
        Me.mnuOpenURL = New System.Windows.Forms.MenuItem()
        Me.mnuCopyURL = New System.Windows.Forms.MenuItem()
        Me.mnuChatBox = New System.Windows.Forms.ContextMenu()
        Me.mnuRichText = New System.Windows.Forms.MenuItem()
        Me.mnuEmoticons = New System.Windows.Forms.MenuItem()
        Me.pnlProfile.SuspendLayout()
        Me.pnlInfo.SuspendLayout()
        Me.tbsRecord.SuspendLayout()
        Me.tabSTAR.SuspendLayout()
        Me.pnlSTARNormal.SuspendLayout()
        Me.pnlSTARLadder.SuspendLayout()
        Me.tabSEXP.SuspendLayout()
        Me.pnlSEXPNormal.SuspendLayout()
        Me.pnlSEXPLadder.SuspendLayout()
        Me.tabJSTR.SuspendLayout()
        Me.pnlJSTRNormal.SuspendLayout()
        Me.pnlJSTRLadder.SuspendLayout()
        Me.tabSSHR.SuspendLayout()
        Me.pnlSSHRNormal.SuspendLayout()
        Me.pnlSSHRLadder.SuspendLayout()
        Me.tabW2BN.SuspendLayout()
        Me.pnlW2BNNormal.SuspendLayout()
        Me.pnlW2BNLadder.SuspendLayout()
        Me.tabW2BNIRON.SuspendLayout()
        Me.pnllW2BNIRONLadder.SuspendLayout()
        Me.pnlW2BNIRONNormal.SuspendLayout()
        Me.pnlW2BNIRON.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtDescription
        '
        Me.txtDescription.BackColor = System.Drawing.Color.Black
        Me.pnlProfile.SetColumnSpan(Me.txtDescription, 3)
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.ForeColor = System.Drawing.Color.White
        Me.txtDescription.Name = "txtDescription"
        '
        'gwDescription
        '
        Me.gwDescription.BackColor = System.Drawing.Color.Black
        Me.gwDescription.BorderStyle = Entelechy.modConstants.TextBoxBorder
        Me.gwDescription.Emoticons = False
        resources.ApplyResources(Me.gwDescription, "gwDescription")
        Me.gwDescription.ForeColor = System.Drawing.Color.White
        Me.gwDescription.LogFile = Nothing
        Me.gwDescription.MaxLines = CType(0UI, UInteger)
        Me.gwDescription.Name = "gwDescription"
        Me.gwDescription.RichText = False
        Me.gwDescription.TimeStampFormat = Nothing
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.ForeColor = System.Drawing.Color.White
        Me.lblDescription.Name = "lblDescription"
        '
        'txtLocation
        '
        Me.txtLocation.BackColor = System.Drawing.Color.Black
        Me.pnlProfile.SetColumnSpan(Me.txtLocation, 3)
        resources.ApplyResources(Me.txtLocation, "txtLocation")
        Me.txtLocation.ForeColor = System.Drawing.Color.White
        Me.txtLocation.Name = "txtLocation"
        '
        'gwLocation
        '
        Me.gwLocation.BackColor = System.Drawing.Color.Black
        Me.gwLocation.BorderStyle = Entelechy.modConstants.TextBoxBorder
        Me.gwLocation.Emoticons = False
        resources.ApplyResources(Me.gwLocation, "gwLocation")
        Me.gwLocation.ForeColor = System.Drawing.Color.White
        Me.gwLocation.LogFile = Nothing
        Me.gwLocation.MaxLines = CType(0UI, UInteger)
        Me.gwLocation.Name = "gwLocation"
        Me.gwLocation.RichText = False
        Me.gwLocation.TimeStampFormat = Nothing
        '
        'lblLocation
        '
        resources.ApplyResources(Me.lblLocation, "lblLocation")
        Me.lblLocation.ForeColor = System.Drawing.Color.White
        Me.lblLocation.Name = "lblLocation"
        '
        'txtSex
        '
        Me.txtSex.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txtSex, "txtSex")
        Me.txtSex.ForeColor = System.Drawing.Color.White
        Me.txtSex.Name = "txtSex"
        '
        'gwSex
        '
        Me.gwSex.BackColor = System.Drawing.Color.Black
        Me.gwSex.BorderStyle = Entelechy.modConstants.TextBoxBorder
        Me.gwSex.Emoticons = False
        resources.ApplyResources(Me.gwSex, "gwSex")
        Me.gwSex.ForeColor = System.Drawing.Color.White
        Me.gwSex.LogFile = Nothing
        Me.gwSex.MaxLines = CType(0UI, UInteger)
        Me.gwSex.Name = "gwSex"
        Me.gwSex.RichText = False
        Me.gwSex.TimeStampFormat = Nothing
        '
        'lblSex
        '
        resources.ApplyResources(Me.lblSex, "lblSex")
        Me.lblSex.ForeColor = System.Drawing.Color.White
        Me.lblSex.Name = "lblSex"
        '
        'pnlProfile
        '
        resources.ApplyResources(Me.pnlProfile, "pnlProfile")
        Me.pnlProfile.Controls.Add(Me.txtAge, 3, 0)
        Me.pnlProfile.Controls.Add(Me.txtDescription, 1, 2)
        Me.pnlProfile.Controls.Add(Me.txtSex, 1, 0)
        Me.pnlProfile.Controls.Add(Me.txtLocation, 1, 1)
        Me.pnlProfile.Controls.Add(Me.lblDescription, 0, 2)
        Me.pnlProfile.Controls.Add(Me.lblLocation, 0, 1)
        Me.pnlProfile.Controls.Add(Me.lblSex, 0, 0)
        Me.pnlProfile.Controls.Add(Me.lblAge, 2, 0)
        Me.pnlProfile.Name = "pnlProfile"
        '
        'txtAge
        '
        Me.txtAge.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txtAge, "txtAge")
        Me.txtAge.ForeColor = System.Drawing.Color.White
        Me.txtAge.Name = "txtAge"
        '
        'lblAge
        '
        resources.ApplyResources(Me.lblAge, "lblAge")
        Me.lblAge.ForeColor = System.Drawing.Color.White
        Me.lblAge.Name = "lblAge"
        '
        'gwAge
        '
        Me.gwAge.BackColor = System.Drawing.Color.Black
        Me.gwAge.BorderStyle = Entelechy.modConstants.TextBoxBorder
        Me.gwAge.Emoticons = False
        resources.ApplyResources(Me.gwAge, "gwAge")
        Me.gwAge.ForeColor = System.Drawing.Color.White
        Me.gwAge.LogFile = Nothing
        Me.gwAge.MaxLines = CType(0UI, UInteger)
        Me.gwAge.Name = "gwAge"
        Me.gwAge.RichText = False
        Me.gwAge.TimeStampFormat = Nothing
        '
        'pnlInfo
        '
        resources.ApplyResources(Me.pnlInfo, "pnlInfo")
        Me.pnlInfo.Controls.Add(Me.pnlProfile, 0, 0)
        Me.pnlInfo.Controls.Add(Me.tbsRecord, 1, 0)
        Me.pnlInfo.Name = "pnlInfo"
        '
        'tbsRecord
        '
        Me.tbsRecord.Controls.Add(Me.tabSTAR)
        Me.tbsRecord.Controls.Add(Me.tabSEXP)
        Me.tbsRecord.Controls.Add(Me.tabJSTR)
        Me.tbsRecord.Controls.Add(Me.tabSSHR)
        Me.tbsRecord.Controls.Add(Me.tabW2BN)
        Me.tbsRecord.Controls.Add(Me.tabW2BNIRON)
        resources.ApplyResources(Me.tbsRecord, "tbsRecord")
        Me.tbsRecord.ForeColor = System.Drawing.Color.White
        Me.tbsRecord.HotTrack = True
        Me.tbsRecord.ImageList = Me.imlProducts
        Me.tbsRecord.Name = "tbsRecord"
        Me.tbsRecord.SelectedIndex = 0
        Me.tbsRecord.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        '
        'tabSTAR
        '
        Me.tabSTAR.BackColor = System.Drawing.Color.Black
        Me.tabSTAR.BackgroundImage = My.Resources.Resources.RECORD_STAR
        resources.ApplyResources(Me.tabSTAR, "tabSTAR")
        Me.tabSTAR.Controls.Add(Me.pnlSTARNormal)
        Me.tabSTAR.Controls.Add(Me.pnlSTARLadder)
        Me.tabSTAR.ForeColor = System.Drawing.Color.White
        Me.tabSTAR.Name = "tabSTAR"
        '
        'pnlSTARNormal
        '
        Me.pnlSTARNormal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlSTARNormal, "pnlSTARNormal")
        Me.pnlSTARNormal.Controls.Add(Me.lblSTARNormalTitle, 0, 0)
        Me.pnlSTARNormal.Controls.Add(Me.lblSTARNormalRecord, 0, 1)
        Me.pnlSTARNormal.Controls.Add(Me.lblSTARNormalDisconnects, 1, 1)
        Me.pnlSTARNormal.Controls.Add(Me.lblSTARNormalLastGame, 0, 2)
        Me.pnlSTARNormal.Name = "pnlSTARNormal"
        '
        'lblSTARNormalTitle
        '
        resources.ApplyResources(Me.lblSTARNormalTitle, "lblSTARNormalTitle")
        Me.lblSTARNormalTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlSTARNormal.SetColumnSpan(Me.lblSTARNormalTitle, 2)
        Me.lblSTARNormalTitle.Name = "lblSTARNormalTitle"
        '
        'lblSTARNormalRecord
        '
        resources.ApplyResources(Me.lblSTARNormalRecord, "lblSTARNormalRecord")
        Me.lblSTARNormalRecord.Name = "lblSTARNormalRecord"
        '
        'lblSTARNormalDisconnects
        '
        resources.ApplyResources(Me.lblSTARNormalDisconnects, "lblSTARNormalDisconnects")
        Me.lblSTARNormalDisconnects.Name = "lblSTARNormalDisconnects"
        '
        'lblSTARNormalLastGame
        '
        resources.ApplyResources(Me.lblSTARNormalLastGame, "lblSTARNormalLastGame")
        Me.pnlSTARNormal.SetColumnSpan(Me.lblSTARNormalLastGame, 2)
        Me.lblSTARNormalLastGame.Name = "lblSTARNormalLastGame"
        '
        'pnlSTARLadder
        '
        Me.pnlSTARLadder.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlSTARLadder, "pnlSTARLadder")
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderRankValue, 1, 2)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderRank, 1, 1)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderTitle, 0, 0)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderRating, 0, 1)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderRatingValue, 0, 2)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderRatingHigh, 0, 3)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderRecord, 0, 4)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderDisconnects, 1, 4)
        Me.pnlSTARLadder.Controls.Add(Me.lblSTARLadderLastGame, 0, 5)
        Me.pnlSTARLadder.Name = "pnlSTARLadder"
        '
        'lblSTARLadderRankValue
        '
        resources.ApplyResources(Me.lblSTARLadderRankValue, "lblSTARLadderRankValue")
        Me.lblSTARLadderRankValue.Name = "lblSTARLadderRankValue"
        '
        'lblSTARLadderRank
        '
        resources.ApplyResources(Me.lblSTARLadderRank, "lblSTARLadderRank")
        Me.lblSTARLadderRank.Name = "lblSTARLadderRank"
        '
        'lblSTARLadderTitle
        '
        resources.ApplyResources(Me.lblSTARLadderTitle, "lblSTARLadderTitle")
        Me.lblSTARLadderTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlSTARLadder.SetColumnSpan(Me.lblSTARLadderTitle, 2)
        Me.lblSTARLadderTitle.Name = "lblSTARLadderTitle"
        '
        'lblSTARLadderRating
        '
        resources.ApplyResources(Me.lblSTARLadderRating, "lblSTARLadderRating")
        Me.lblSTARLadderRating.Name = "lblSTARLadderRating"
        '
        'lblSTARLadderRatingValue
        '
        resources.ApplyResources(Me.lblSTARLadderRatingValue, "lblSTARLadderRatingValue")
        Me.lblSTARLadderRatingValue.Name = "lblSTARLadderRatingValue"
        '
        'lblSTARLadderRatingHigh
        '
        resources.ApplyResources(Me.lblSTARLadderRatingHigh, "lblSTARLadderRatingHigh")
        Me.lblSTARLadderRatingHigh.Name = "lblSTARLadderRatingHigh"
        '
        'lblSTARLadderRecord
        '
        resources.ApplyResources(Me.lblSTARLadderRecord, "lblSTARLadderRecord")
        Me.lblSTARLadderRecord.Name = "lblSTARLadderRecord"
        '
        'lblSTARLadderDisconnects
        '
        resources.ApplyResources(Me.lblSTARLadderDisconnects, "lblSTARLadderDisconnects")
        Me.lblSTARLadderDisconnects.Name = "lblSTARLadderDisconnects"
        '
        'lblSTARLadderLastGame
        '
        resources.ApplyResources(Me.lblSTARLadderLastGame, "lblSTARLadderLastGame")
        Me.pnlSTARLadder.SetColumnSpan(Me.lblSTARLadderLastGame, 2)
        Me.lblSTARLadderLastGame.Name = "lblSTARLadderLastGame"
        '
        'tabSEXP
        '
        Me.tabSEXP.BackColor = System.Drawing.Color.Black
        Me.tabSEXP.BackgroundImage = My.Resources.Resources.RECORD_SEXP
        resources.ApplyResources(Me.tabSEXP, "tabSEXP")
        Me.tabSEXP.Controls.Add(Me.pnlSEXPNormal)
        Me.tabSEXP.Controls.Add(Me.pnlSEXPLadder)
        Me.tabSEXP.Name = "tabSEXP"
        '
        'pnlSEXPNormal
        '
        Me.pnlSEXPNormal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlSEXPNormal, "pnlSEXPNormal")
        Me.pnlSEXPNormal.Controls.Add(Me.lblSEXPNormalTitle, 0, 0)
        Me.pnlSEXPNormal.Controls.Add(Me.lblSEXPNormalRecord, 0, 1)
        Me.pnlSEXPNormal.Controls.Add(Me.lblSEXPNormalDisconnects, 1, 1)
        Me.pnlSEXPNormal.Controls.Add(Me.lblSEXPNormalLastGame, 0, 2)
        Me.pnlSEXPNormal.ForeColor = System.Drawing.Color.White
        Me.pnlSEXPNormal.Name = "pnlSEXPNormal"
        '
        'lblSEXPNormalTitle
        '
        resources.ApplyResources(Me.lblSEXPNormalTitle, "lblSEXPNormalTitle")
        Me.lblSEXPNormalTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlSEXPNormal.SetColumnSpan(Me.lblSEXPNormalTitle, 2)
        Me.lblSEXPNormalTitle.Name = "lblSEXPNormalTitle"
        '
        'lblSEXPNormalRecord
        '
        resources.ApplyResources(Me.lblSEXPNormalRecord, "lblSEXPNormalRecord")
        Me.lblSEXPNormalRecord.Name = "lblSEXPNormalRecord"
        '
        'lblSEXPNormalDisconnects
        '
        resources.ApplyResources(Me.lblSEXPNormalDisconnects, "lblSEXPNormalDisconnects")
        Me.lblSEXPNormalDisconnects.Name = "lblSEXPNormalDisconnects"
        '
        'lblSEXPNormalLastGame
        '
        resources.ApplyResources(Me.lblSEXPNormalLastGame, "lblSEXPNormalLastGame")
        Me.pnlSEXPNormal.SetColumnSpan(Me.lblSEXPNormalLastGame, 2)
        Me.lblSEXPNormalLastGame.Name = "lblSEXPNormalLastGame"
        '
        'pnlSEXPLadder
        '
        Me.pnlSEXPLadder.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlSEXPLadder, "pnlSEXPLadder")
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderRankValue, 1, 2)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderRank, 1, 1)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderTitle, 0, 0)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderRating, 0, 1)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderRatingValue, 0, 2)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderRatingHigh, 0, 3)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderRecord, 0, 4)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderDisconnects, 1, 4)
        Me.pnlSEXPLadder.Controls.Add(Me.lblSEXPLadderLastGame, 0, 5)
        Me.pnlSEXPLadder.ForeColor = System.Drawing.Color.White
        Me.pnlSEXPLadder.Name = "pnlSEXPLadder"
        '
        'lblSEXPLadderRankValue
        '
        resources.ApplyResources(Me.lblSEXPLadderRankValue, "lblSEXPLadderRankValue")
        Me.lblSEXPLadderRankValue.Name = "lblSEXPLadderRankValue"
        '
        'lblSEXPLadderRank
        '
        resources.ApplyResources(Me.lblSEXPLadderRank, "lblSEXPLadderRank")
        Me.lblSEXPLadderRank.Name = "lblSEXPLadderRank"
        '
        'lblSEXPLadderTitle
        '
        resources.ApplyResources(Me.lblSEXPLadderTitle, "lblSEXPLadderTitle")
        Me.lblSEXPLadderTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlSEXPLadder.SetColumnSpan(Me.lblSEXPLadderTitle, 2)
        Me.lblSEXPLadderTitle.Name = "lblSEXPLadderTitle"
        '
        'lblSEXPLadderRating
        '
        resources.ApplyResources(Me.lblSEXPLadderRating, "lblSEXPLadderRating")
        Me.lblSEXPLadderRating.Name = "lblSEXPLadderRating"
        '
        'lblSEXPLadderRatingValue
        '
        resources.ApplyResources(Me.lblSEXPLadderRatingValue, "lblSEXPLadderRatingValue")
        Me.lblSEXPLadderRatingValue.Name = "lblSEXPLadderRatingValue"
        '
        'lblSEXPLadderRatingHigh
        '
        resources.ApplyResources(Me.lblSEXPLadderRatingHigh, "lblSEXPLadderRatingHigh")
        Me.lblSEXPLadderRatingHigh.Name = "lblSEXPLadderRatingHigh"
        '
        'lblSEXPLadderRecord
        '
        resources.ApplyResources(Me.lblSEXPLadderRecord, "lblSEXPLadderRecord")
        Me.lblSEXPLadderRecord.Name = "lblSEXPLadderRecord"
        '
        'lblSEXPLadderDisconnects
        '
        resources.ApplyResources(Me.lblSEXPLadderDisconnects, "lblSEXPLadderDisconnects")
        Me.lblSEXPLadderDisconnects.Name = "lblSEXPLadderDisconnects"
        '
        'lblSEXPLadderLastGame
        '
        resources.ApplyResources(Me.lblSEXPLadderLastGame, "lblSEXPLadderLastGame")
        Me.pnlSEXPLadder.SetColumnSpan(Me.lblSEXPLadderLastGame, 2)
        Me.lblSEXPLadderLastGame.Name = "lblSEXPLadderLastGame"
        '
        'tabJSTR
        '
        Me.tabJSTR.BackColor = System.Drawing.Color.Black
        Me.tabJSTR.BackgroundImage = My.Resources.Resources.RECORD_STAR
        resources.ApplyResources(Me.tabJSTR, "tabJSTR")
        Me.tabJSTR.Controls.Add(Me.pnlJSTRNormal)
        Me.tabJSTR.Controls.Add(Me.pnlJSTRLadder)
        Me.tabJSTR.Name = "tabJSTR"
        '
        'pnlJSTRNormal
        '
        Me.pnlJSTRNormal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlJSTRNormal, "pnlJSTRNormal")
        Me.pnlJSTRNormal.Controls.Add(Me.lblJSTRNormal, 0, 0)
        Me.pnlJSTRNormal.Controls.Add(Me.lblJSTRNormalRecord, 0, 1)
        Me.pnlJSTRNormal.Controls.Add(Me.lblJSTRNormalDisconnects, 1, 1)
        Me.pnlJSTRNormal.Controls.Add(Me.lblJSTRNormalLastGame, 0, 2)
        Me.pnlJSTRNormal.ForeColor = System.Drawing.Color.White
        Me.pnlJSTRNormal.Name = "pnlJSTRNormal"
        '
        'lblJSTRNormal
        '
        resources.ApplyResources(Me.lblJSTRNormal, "lblJSTRNormal")
        Me.lblJSTRNormal.BackColor = System.Drawing.Color.Transparent
        Me.pnlJSTRNormal.SetColumnSpan(Me.lblJSTRNormal, 2)
        Me.lblJSTRNormal.Name = "lblJSTRNormal"
        '
        'lblJSTRNormalRecord
        '
        resources.ApplyResources(Me.lblJSTRNormalRecord, "lblJSTRNormalRecord")
        Me.lblJSTRNormalRecord.Name = "lblJSTRNormalRecord"
        '
        'lblJSTRNormalDisconnects
        '
        resources.ApplyResources(Me.lblJSTRNormalDisconnects, "lblJSTRNormalDisconnects")
        Me.lblJSTRNormalDisconnects.Name = "lblJSTRNormalDisconnects"
        '
        'lblJSTRNormalLastGame
        '
        resources.ApplyResources(Me.lblJSTRNormalLastGame, "lblJSTRNormalLastGame")
        Me.pnlJSTRNormal.SetColumnSpan(Me.lblJSTRNormalLastGame, 2)
        Me.lblJSTRNormalLastGame.Name = "lblJSTRNormalLastGame"
        '
        'pnlJSTRLadder
        '
        Me.pnlJSTRLadder.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlJSTRLadder, "pnlJSTRLadder")
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderRankValue, 1, 2)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderRank, 1, 1)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderTitle, 0, 0)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderRating, 0, 1)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderRatingValue, 0, 2)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderRatingHigh, 0, 3)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderRecord, 0, 4)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderDisconnects, 1, 4)
        Me.pnlJSTRLadder.Controls.Add(Me.lblJSTRLadderLastGame, 0, 5)
        Me.pnlJSTRLadder.ForeColor = System.Drawing.Color.White
        Me.pnlJSTRLadder.Name = "pnlJSTRLadder"
        '
        'lblJSTRLadderRankValue
        '
        resources.ApplyResources(Me.lblJSTRLadderRankValue, "lblJSTRLadderRankValue")
        Me.lblJSTRLadderRankValue.Name = "lblJSTRLadderRankValue"
        '
        'lblJSTRLadderRank
        '
        resources.ApplyResources(Me.lblJSTRLadderRank, "lblJSTRLadderRank")
        Me.lblJSTRLadderRank.Name = "lblJSTRLadderRank"
        '
        'lblJSTRLadderTitle
        '
        resources.ApplyResources(Me.lblJSTRLadderTitle, "lblJSTRLadderTitle")
        Me.lblJSTRLadderTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlJSTRLadder.SetColumnSpan(Me.lblJSTRLadderTitle, 2)
        Me.lblJSTRLadderTitle.Name = "lblJSTRLadderTitle"
        '
        'lblJSTRLadderRating
        '
        resources.ApplyResources(Me.lblJSTRLadderRating, "lblJSTRLadderRating")
        Me.lblJSTRLadderRating.Name = "lblJSTRLadderRating"
        '
        'lblJSTRLadderRatingValue
        '
        resources.ApplyResources(Me.lblJSTRLadderRatingValue, "lblJSTRLadderRatingValue")
        Me.lblJSTRLadderRatingValue.Name = "lblJSTRLadderRatingValue"
        '
        'lblJSTRLadderRatingHigh
        '
        resources.ApplyResources(Me.lblJSTRLadderRatingHigh, "lblJSTRLadderRatingHigh")
        Me.lblJSTRLadderRatingHigh.Name = "lblJSTRLadderRatingHigh"
        '
        'lblJSTRLadderRecord
        '
        resources.ApplyResources(Me.lblJSTRLadderRecord, "lblJSTRLadderRecord")
        Me.lblJSTRLadderRecord.Name = "lblJSTRLadderRecord"
        '
        'lblJSTRLadderDisconnects
        '
        resources.ApplyResources(Me.lblJSTRLadderDisconnects, "lblJSTRLadderDisconnects")
        Me.lblJSTRLadderDisconnects.Name = "lblJSTRLadderDisconnects"
        '
        'lblJSTRLadderLastGame
        '
        resources.ApplyResources(Me.lblJSTRLadderLastGame, "lblJSTRLadderLastGame")
        Me.pnlJSTRLadder.SetColumnSpan(Me.lblJSTRLadderLastGame, 2)
        Me.lblJSTRLadderLastGame.Name = "lblJSTRLadderLastGame"
        '
        'tabSSHR
        '
        Me.tabSSHR.BackColor = System.Drawing.Color.Black
        Me.tabSSHR.BackgroundImage = My.Resources.Resources.RECORD_STAR
        resources.ApplyResources(Me.tabSSHR, "tabSSHR")
        Me.tabSSHR.Controls.Add(Me.pnlSSHRNormal)
        Me.tabSSHR.Controls.Add(Me.pnlSSHRLadder)
        Me.tabSSHR.Name = "tabSSHR"
        '
        'pnlSSHRNormal
        '
        Me.pnlSSHRNormal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlSSHRNormal, "pnlSSHRNormal")
        Me.pnlSSHRNormal.Controls.Add(Me.lblSSHRNormalTitle, 0, 0)
        Me.pnlSSHRNormal.Controls.Add(Me.lblSSHRNormalRecord, 0, 1)
        Me.pnlSSHRNormal.Controls.Add(Me.lblSSHRNormalDisconnects, 1, 1)
        Me.pnlSSHRNormal.Controls.Add(Me.lblSSHRNormalLastGame, 0, 2)
        Me.pnlSSHRNormal.ForeColor = System.Drawing.Color.White
        Me.pnlSSHRNormal.Name = "pnlSSHRNormal"
        '
        'lblSSHRNormalTitle
        '
        resources.ApplyResources(Me.lblSSHRNormalTitle, "lblSSHRNormalTitle")
        Me.lblSSHRNormalTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlSSHRNormal.SetColumnSpan(Me.lblSSHRNormalTitle, 2)
        Me.lblSSHRNormalTitle.Name = "lblSSHRNormalTitle"
        '
        'lblSSHRNormalRecord
        '
        resources.ApplyResources(Me.lblSSHRNormalRecord, "lblSSHRNormalRecord")
        Me.lblSSHRNormalRecord.Name = "lblSSHRNormalRecord"
        '
        'lblSSHRNormalDisconnects
        '
        resources.ApplyResources(Me.lblSSHRNormalDisconnects, "lblSSHRNormalDisconnects")
        Me.lblSSHRNormalDisconnects.Name = "lblSSHRNormalDisconnects"
        '
        'lblSSHRNormalLastGame
        '
        resources.ApplyResources(Me.lblSSHRNormalLastGame, "lblSSHRNormalLastGame")
        Me.pnlSSHRNormal.SetColumnSpan(Me.lblSSHRNormalLastGame, 2)
        Me.lblSSHRNormalLastGame.Name = "lblSSHRNormalLastGame"
        '
        'pnlSSHRLadder
        '
        Me.pnlSSHRLadder.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlSSHRLadder, "pnlSSHRLadder")
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderRankValue, 1, 2)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderRank, 1, 1)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderTitle, 0, 0)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderRating, 0, 1)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderRatingValue, 0, 2)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderRatingHigh, 0, 3)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderRecord, 0, 4)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderDisconnects, 1, 4)
        Me.pnlSSHRLadder.Controls.Add(Me.lblSSHRLadderLastGame, 0, 5)
        Me.pnlSSHRLadder.ForeColor = System.Drawing.Color.White
        Me.pnlSSHRLadder.Name = "pnlSSHRLadder"
        '
        'lblSSHRLadderRankValue
        '
        resources.ApplyResources(Me.lblSSHRLadderRankValue, "lblSSHRLadderRankValue")
        Me.lblSSHRLadderRankValue.Name = "lblSSHRLadderRankValue"
        '
        'lblSSHRLadderRank
        '
        resources.ApplyResources(Me.lblSSHRLadderRank, "lblSSHRLadderRank")
        Me.lblSSHRLadderRank.Name = "lblSSHRLadderRank"
        '
        'lblSSHRLadderTitle
        '
        resources.ApplyResources(Me.lblSSHRLadderTitle, "lblSSHRLadderTitle")
        Me.lblSSHRLadderTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlSSHRLadder.SetColumnSpan(Me.lblSSHRLadderTitle, 2)
        Me.lblSSHRLadderTitle.Name = "lblSSHRLadderTitle"
        '
        'lblSSHRLadderRating
        '
        resources.ApplyResources(Me.lblSSHRLadderRating, "lblSSHRLadderRating")
        Me.lblSSHRLadderRating.Name = "lblSSHRLadderRating"
        '
        'lblSSHRLadderRatingValue
        '
        resources.ApplyResources(Me.lblSSHRLadderRatingValue, "lblSSHRLadderRatingValue")
        Me.lblSSHRLadderRatingValue.Name = "lblSSHRLadderRatingValue"
        '
        'lblSSHRLadderRatingHigh
        '
        resources.ApplyResources(Me.lblSSHRLadderRatingHigh, "lblSSHRLadderRatingHigh")
        Me.lblSSHRLadderRatingHigh.Name = "lblSSHRLadderRatingHigh"
        '
        'lblSSHRLadderRecord
        '
        resources.ApplyResources(Me.lblSSHRLadderRecord, "lblSSHRLadderRecord")
        Me.lblSSHRLadderRecord.Name = "lblSSHRLadderRecord"
        '
        'lblSSHRLadderDisconnects
        '
        resources.ApplyResources(Me.lblSSHRLadderDisconnects, "lblSSHRLadderDisconnects")
        Me.lblSSHRLadderDisconnects.Name = "lblSSHRLadderDisconnects"
        '
        'lblSSHRLadderLastGame
        '
        resources.ApplyResources(Me.lblSSHRLadderLastGame, "lblSSHRLadderLastGame")
        Me.pnlSSHRLadder.SetColumnSpan(Me.lblSSHRLadderLastGame, 2)
        Me.lblSSHRLadderLastGame.Name = "lblSSHRLadderLastGame"
        '
        'tabW2BN
        '
        Me.tabW2BN.BackColor = System.Drawing.Color.Black
        Me.tabW2BN.BackgroundImage = My.Resources.Resources.RECORD_W2BN
        resources.ApplyResources(Me.tabW2BN, "tabW2BN")
        Me.tabW2BN.Controls.Add(Me.pnlW2BNNormal)
        Me.tabW2BN.Controls.Add(Me.pnlW2BNLadder)
        Me.tabW2BN.Name = "tabW2BN"
        '
        'pnlW2BNNormal
        '
        Me.pnlW2BNNormal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlW2BNNormal, "pnlW2BNNormal")
        Me.pnlW2BNNormal.Controls.Add(Me.lblW2BNNormalTitle, 0, 0)
        Me.pnlW2BNNormal.Controls.Add(Me.lblW2BNNormalRecord, 0, 1)
        Me.pnlW2BNNormal.Controls.Add(Me.lblW2BNNormalDisconnects, 1, 1)
        Me.pnlW2BNNormal.Controls.Add(Me.lblW2BNNormalLastGame, 0, 2)
        Me.pnlW2BNNormal.ForeColor = System.Drawing.Color.White
        Me.pnlW2BNNormal.Name = "pnlW2BNNormal"
        '
        'lblW2BNNormalTitle
        '
        resources.ApplyResources(Me.lblW2BNNormalTitle, "lblW2BNNormalTitle")
        Me.lblW2BNNormalTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlW2BNNormal.SetColumnSpan(Me.lblW2BNNormalTitle, 2)
        Me.lblW2BNNormalTitle.Name = "lblW2BNNormalTitle"
        '
        'lblW2BNNormalRecord
        '
        resources.ApplyResources(Me.lblW2BNNormalRecord, "lblW2BNNormalRecord")
        Me.lblW2BNNormalRecord.Name = "lblW2BNNormalRecord"
        '
        'lblW2BNNormalDisconnects
        '
        resources.ApplyResources(Me.lblW2BNNormalDisconnects, "lblW2BNNormalDisconnects")
        Me.lblW2BNNormalDisconnects.Name = "lblW2BNNormalDisconnects"
        '
        'lblW2BNNormalLastGame
        '
        resources.ApplyResources(Me.lblW2BNNormalLastGame, "lblW2BNNormalLastGame")
        Me.pnlW2BNNormal.SetColumnSpan(Me.lblW2BNNormalLastGame, 2)
        Me.lblW2BNNormalLastGame.Name = "lblW2BNNormalLastGame"
        '
        'pnlW2BNLadder
        '
        Me.pnlW2BNLadder.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlW2BNLadder, "pnlW2BNLadder")
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderRankValue, 1, 2)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderRank, 1, 1)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderTitle, 0, 0)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderRating, 0, 1)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderRatingValue, 0, 2)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderRatingHigh, 0, 3)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderRecord, 0, 4)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderDisconnects, 1, 4)
        Me.pnlW2BNLadder.Controls.Add(Me.lblW2BNLadderLastGame, 0, 5)
        Me.pnlW2BNLadder.ForeColor = System.Drawing.Color.White
        Me.pnlW2BNLadder.Name = "pnlW2BNLadder"
        '
        'lblW2BNLadderRankValue
        '
        resources.ApplyResources(Me.lblW2BNLadderRankValue, "lblW2BNLadderRankValue")
        Me.lblW2BNLadderRankValue.Name = "lblW2BNLadderRankValue"
        '
        'lblW2BNLadderRank
        '
        resources.ApplyResources(Me.lblW2BNLadderRank, "lblW2BNLadderRank")
        Me.lblW2BNLadderRank.Name = "lblW2BNLadderRank"
        '
        'lblW2BNLadderTitle
        '
        resources.ApplyResources(Me.lblW2BNLadderTitle, "lblW2BNLadderTitle")
        Me.lblW2BNLadderTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlW2BNLadder.SetColumnSpan(Me.lblW2BNLadderTitle, 2)
        Me.lblW2BNLadderTitle.Name = "lblW2BNLadderTitle"
        '
        'lblW2BNLadderRating
        '
        resources.ApplyResources(Me.lblW2BNLadderRating, "lblW2BNLadderRating")
        Me.lblW2BNLadderRating.Name = "lblW2BNLadderRating"
        '
        'lblW2BNLadderRatingValue
        '
        resources.ApplyResources(Me.lblW2BNLadderRatingValue, "lblW2BNLadderRatingValue")
        Me.lblW2BNLadderRatingValue.Name = "lblW2BNLadderRatingValue"
        '
        'lblW2BNLadderRatingHigh
        '
        resources.ApplyResources(Me.lblW2BNLadderRatingHigh, "lblW2BNLadderRatingHigh")
        Me.lblW2BNLadderRatingHigh.Name = "lblW2BNLadderRatingHigh"
        '
        'lblW2BNLadderRecord
        '
        resources.ApplyResources(Me.lblW2BNLadderRecord, "lblW2BNLadderRecord")
        Me.lblW2BNLadderRecord.Name = "lblW2BNLadderRecord"
        '
        'lblW2BNLadderDisconnects
        '
        resources.ApplyResources(Me.lblW2BNLadderDisconnects, "lblW2BNLadderDisconnects")
        Me.lblW2BNLadderDisconnects.Name = "lblW2BNLadderDisconnects"
        '
        'lblW2BNLadderLastGame
        '
        resources.ApplyResources(Me.lblW2BNLadderLastGame, "lblW2BNLadderLastGame")
        Me.pnlW2BNLadder.SetColumnSpan(Me.lblW2BNLadderLastGame, 2)
        Me.lblW2BNLadderLastGame.Name = "lblW2BNLadderLastGame"
        '
        'tabW2BNIRON
        '
        Me.tabW2BNIRON.BackColor = System.Drawing.Color.Black
        Me.tabW2BNIRON.BackgroundImage = My.Resources.Resources.RECORD_W2BN_IRON
        resources.ApplyResources(Me.tabW2BNIRON, "tabW2BNIRON")
        Me.tabW2BNIRON.Controls.Add(Me.pnllW2BNIRONLadder)
        Me.tabW2BNIRON.Controls.Add(Me.pnlW2BNIRONNormal)
        Me.tabW2BNIRON.Controls.Add(Me.pnlW2BNIRON)
        Me.tabW2BNIRON.Name = "tabW2BNIRON"
        '
        'pnllW2BNIRONLadder
        '
        Me.pnllW2BNIRONLadder.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnllW2BNIRONLadder, "pnllW2BNIRONLadder")
        Me.pnllW2BNIRONLadder.Controls.Add(Me.lblW2BNIRONLadderRankValue, 1, 1)
        Me.pnllW2BNIRONLadder.Controls.Add(Me.lblW2BNIRONLadderTitle, 0, 0)
        Me.pnllW2BNIRONLadder.Controls.Add(Me.lblW2BNIRONLadderRatingValue, 0, 1)
        Me.pnllW2BNIRONLadder.Controls.Add(Me.lblW2BNIRONLadderRatingHigh, 0, 2)
        Me.pnllW2BNIRONLadder.Controls.Add(Me.lblW2BNIRONLadderRecord, 0, 3)
        Me.pnllW2BNIRONLadder.Controls.Add(Me.lblW2BNIRONLadderDisconnects, 1, 3)
        Me.pnllW2BNIRONLadder.Controls.Add(Me.lblW2BNIRONLadderLastGame, 0, 4)
        Me.pnllW2BNIRONLadder.ForeColor = System.Drawing.Color.White
        Me.pnllW2BNIRONLadder.Name = "pnllW2BNIRONLadder"
        '
        'lblW2BNIRONLadderRankValue
        '
        resources.ApplyResources(Me.lblW2BNIRONLadderRankValue, "lblW2BNIRONLadderRankValue")
        Me.lblW2BNIRONLadderRankValue.Name = "lblW2BNIRONLadderRankValue"
        Me.lblW2BNIRONLadderRankValue.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONLadderTitle
        '
        resources.ApplyResources(Me.lblW2BNIRONLadderTitle, "lblW2BNIRONLadderTitle")
        Me.lblW2BNIRONLadderTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnllW2BNIRONLadder.SetColumnSpan(Me.lblW2BNIRONLadderTitle, 2)
        Me.lblW2BNIRONLadderTitle.Name = "lblW2BNIRONLadderTitle"
        Me.lblW2BNIRONLadderTitle.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONLadderRatingValue
        '
        resources.ApplyResources(Me.lblW2BNIRONLadderRatingValue, "lblW2BNIRONLadderRatingValue")
        Me.lblW2BNIRONLadderRatingValue.Name = "lblW2BNIRONLadderRatingValue"
        Me.lblW2BNIRONLadderRatingValue.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONLadderRatingHigh
        '
        resources.ApplyResources(Me.lblW2BNIRONLadderRatingHigh, "lblW2BNIRONLadderRatingHigh")
        Me.lblW2BNIRONLadderRatingHigh.Name = "lblW2BNIRONLadderRatingHigh"
        Me.lblW2BNIRONLadderRatingHigh.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONLadderRecord
        '
        resources.ApplyResources(Me.lblW2BNIRONLadderRecord, "lblW2BNIRONLadderRecord")
        Me.lblW2BNIRONLadderRecord.Name = "lblW2BNIRONLadderRecord"
        Me.lblW2BNIRONLadderRecord.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONLadderDisconnects
        '
        resources.ApplyResources(Me.lblW2BNIRONLadderDisconnects, "lblW2BNIRONLadderDisconnects")
        Me.lblW2BNIRONLadderDisconnects.Name = "lblW2BNIRONLadderDisconnects"
        Me.lblW2BNIRONLadderDisconnects.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONLadderLastGame
        '
        resources.ApplyResources(Me.lblW2BNIRONLadderLastGame, "lblW2BNIRONLadderLastGame")
        Me.pnllW2BNIRONLadder.SetColumnSpan(Me.lblW2BNIRONLadderLastGame, 2)
        Me.lblW2BNIRONLadderLastGame.Name = "lblW2BNIRONLadderLastGame"
        Me.lblW2BNIRONLadderLastGame.UseCompatibleTextRendering = True
        '
        'pnlW2BNIRONNormal
        '
        Me.pnlW2BNIRONNormal.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlW2BNIRONNormal, "pnlW2BNIRONNormal")
        Me.pnlW2BNIRONNormal.Controls.Add(Me.lblW2BNIRONNormalTitle, 0, 0)
        Me.pnlW2BNIRONNormal.Controls.Add(Me.lblW2BNIRONNormalRecord, 0, 1)
        Me.pnlW2BNIRONNormal.Controls.Add(Me.lblW2BNIRONNormalDisconnects, 1, 1)
        Me.pnlW2BNIRONNormal.Controls.Add(Me.lblW2BNIRONNormalLastGame, 0, 2)
        Me.pnlW2BNIRONNormal.ForeColor = System.Drawing.Color.White
        Me.pnlW2BNIRONNormal.Name = "pnlW2BNIRONNormal"
        '
        'lblW2BNIRONNormalTitle
        '
        resources.ApplyResources(Me.lblW2BNIRONNormalTitle, "lblW2BNIRONNormalTitle")
        Me.lblW2BNIRONNormalTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlW2BNIRONNormal.SetColumnSpan(Me.lblW2BNIRONNormalTitle, 2)
        Me.lblW2BNIRONNormalTitle.Name = "lblW2BNIRONNormalTitle"
        Me.lblW2BNIRONNormalTitle.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONNormalRecord
        '
        resources.ApplyResources(Me.lblW2BNIRONNormalRecord, "lblW2BNIRONNormalRecord")
        Me.lblW2BNIRONNormalRecord.Name = "lblW2BNIRONNormalRecord"
        Me.lblW2BNIRONNormalRecord.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONNormalDisconnects
        '
        resources.ApplyResources(Me.lblW2BNIRONNormalDisconnects, "lblW2BNIRONNormalDisconnects")
        Me.lblW2BNIRONNormalDisconnects.Name = "lblW2BNIRONNormalDisconnects"
        Me.lblW2BNIRONNormalDisconnects.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONNormalLastGame
        '
        resources.ApplyResources(Me.lblW2BNIRONNormalLastGame, "lblW2BNIRONNormalLastGame")
        Me.pnlW2BNIRONNormal.SetColumnSpan(Me.lblW2BNIRONNormalLastGame, 2)
        Me.lblW2BNIRONNormalLastGame.Name = "lblW2BNIRONNormalLastGame"
        Me.lblW2BNIRONNormalLastGame.UseCompatibleTextRendering = True
        '
        'pnlW2BNIRON
        '
        Me.pnlW2BNIRON.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pnlW2BNIRON, "pnlW2BNIRON")
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONRankValue, 1, 2)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONRank, 1, 1)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONTitle, 0, 0)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONRating, 0, 1)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONRatingValue, 0, 2)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONRatingHigh, 0, 3)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONRecord, 0, 4)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONDisconnects, 1, 4)
        Me.pnlW2BNIRON.Controls.Add(Me.lblW2BNIRONLastGame, 0, 5)
        Me.pnlW2BNIRON.ForeColor = System.Drawing.Color.White
        Me.pnlW2BNIRON.Name = "pnlW2BNIRON"
        '
        'lblW2BNIRONRankValue
        '
        resources.ApplyResources(Me.lblW2BNIRONRankValue, "lblW2BNIRONRankValue")
        Me.lblW2BNIRONRankValue.Name = "lblW2BNIRONRankValue"
        Me.lblW2BNIRONRankValue.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONRank
        '
        resources.ApplyResources(Me.lblW2BNIRONRank, "lblW2BNIRONRank")
        Me.lblW2BNIRONRank.Name = "lblW2BNIRONRank"
        Me.lblW2BNIRONRank.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONTitle
        '
        resources.ApplyResources(Me.lblW2BNIRONTitle, "lblW2BNIRONTitle")
        Me.lblW2BNIRONTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlW2BNIRON.SetColumnSpan(Me.lblW2BNIRONTitle, 2)
        Me.lblW2BNIRONTitle.Name = "lblW2BNIRONTitle"
        Me.lblW2BNIRONTitle.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONRating
        '
        resources.ApplyResources(Me.lblW2BNIRONRating, "lblW2BNIRONRating")
        Me.lblW2BNIRONRating.Name = "lblW2BNIRONRating"
        Me.lblW2BNIRONRating.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONRatingValue
        '
        resources.ApplyResources(Me.lblW2BNIRONRatingValue, "lblW2BNIRONRatingValue")
        Me.lblW2BNIRONRatingValue.Name = "lblW2BNIRONRatingValue"
        Me.lblW2BNIRONRatingValue.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONRatingHigh
        '
        resources.ApplyResources(Me.lblW2BNIRONRatingHigh, "lblW2BNIRONRatingHigh")
        Me.lblW2BNIRONRatingHigh.Name = "lblW2BNIRONRatingHigh"
        Me.lblW2BNIRONRatingHigh.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONRecord
        '
        resources.ApplyResources(Me.lblW2BNIRONRecord, "lblW2BNIRONRecord")
        Me.lblW2BNIRONRecord.Name = "lblW2BNIRONRecord"
        Me.lblW2BNIRONRecord.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONDisconnects
        '
        resources.ApplyResources(Me.lblW2BNIRONDisconnects, "lblW2BNIRONDisconnects")
        Me.lblW2BNIRONDisconnects.Name = "lblW2BNIRONDisconnects"
        Me.lblW2BNIRONDisconnects.UseCompatibleTextRendering = True
        '
        'lblW2BNIRONLastGame
        '
        resources.ApplyResources(Me.lblW2BNIRONLastGame, "lblW2BNIRONLastGame")
        Me.pnlW2BNIRON.SetColumnSpan(Me.lblW2BNIRONLastGame, 2)
        Me.lblW2BNIRONLastGame.Name = "lblW2BNIRONLastGame"
        Me.lblW2BNIRONLastGame.UseCompatibleTextRendering = True
        '
        'imlProducts
        '
        Me.imlProducts.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        resources.ApplyResources(Me.imlProducts, "imlProducts")
        Me.imlProducts.TransparentColor = System.Drawing.Color.Transparent
        '
        'mnuAddress
        '
        Me.mnuAddress.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpenURL, Me.mnuCopyURL})
        '
        'mnuOpenURL
        '
        Me.mnuOpenURL.Index = 0
        resources.ApplyResources(Me.mnuOpenURL, "mnuOpenURL")
        '
        'mnuCopyURL
        '
        Me.mnuCopyURL.Index = 1
        resources.ApplyResources(Me.mnuCopyURL, "mnuCopyURL")
        '
        'mnuChatBox
        '
        Me.mnuChatBox.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuRichText, Me.mnuEmoticons})
        '
        'mnuRichText
        '
        Me.mnuRichText.Index = 0
        resources.ApplyResources(Me.mnuRichText, "mnuRichText")
        '
        'mnuEmoticons
        '
        Me.mnuEmoticons.Index = 1
        resources.ApplyResources(Me.mnuEmoticons, "mnuEmoticons")
        '
        'BNProfile
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.pnlInfo)
        Me.Name = "BNProfile"
        Me.pnlProfile.ResumeLayout(False)
        Me.pnlProfile.PerformLayout()
        Me.pnlInfo.ResumeLayout(False)
        Me.tbsRecord.ResumeLayout(False)
        Me.tabSTAR.ResumeLayout(False)
        Me.pnlSTARNormal.ResumeLayout(False)
        Me.pnlSTARNormal.PerformLayout()
        Me.pnlSTARLadder.ResumeLayout(False)
        Me.pnlSTARLadder.PerformLayout()
        Me.tabSEXP.ResumeLayout(False)
        Me.pnlSEXPNormal.ResumeLayout(False)
        Me.pnlSEXPNormal.PerformLayout()
        Me.pnlSEXPLadder.ResumeLayout(False)
        Me.pnlSEXPLadder.PerformLayout()
        Me.tabJSTR.ResumeLayout(False)
        Me.pnlJSTRNormal.ResumeLayout(False)
        Me.pnlJSTRNormal.PerformLayout()
        Me.pnlJSTRLadder.ResumeLayout(False)
        Me.pnlJSTRLadder.PerformLayout()
        Me.tabSSHR.ResumeLayout(False)
        Me.pnlSSHRNormal.ResumeLayout(False)
        Me.pnlSSHRNormal.PerformLayout()
        Me.pnlSSHRLadder.ResumeLayout(False)
        Me.pnlSSHRLadder.PerformLayout()
        Me.tabW2BN.ResumeLayout(False)
        Me.pnlW2BNNormal.ResumeLayout(False)
        Me.pnlW2BNNormal.PerformLayout()
        Me.pnlW2BNLadder.ResumeLayout(False)
        Me.pnlW2BNLadder.PerformLayout()
        Me.tabW2BNIRON.ResumeLayout(False)
        Me.pnllW2BNIRONLadder.ResumeLayout(False)
        Me.pnllW2BNIRONLadder.PerformLayout()
        Me.pnlW2BNIRONNormal.ResumeLayout(False)
        Me.pnlW2BNIRONNormal.PerformLayout()
        Me.pnlW2BNIRON.ResumeLayout(False)
        Me.pnlW2BNIRON.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
