<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tscMain = New System.Windows.Forms.ToolStripContainer()
        Me.tbsProfiles = New System.Windows.Forms.TabControl()
        Me.imlStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.lblNoProfiles = New System.Windows.Forms.Label()
        Me.mmMenu = New System.Windows.Forms.MenuStrip()
        Me.mnuProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileOptionsPasswordChange = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileOptionsPasswordReset = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileOptionsEMail = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileDisconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileAllConnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileAllDisconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileSpace1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuProfileRefresher = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuProfileSpace2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuProfileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsAccounts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpChat = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpConfig = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpSpace = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuHelpTrouble = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelpAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.mnuTab = New System.Windows.Forms.ContextMenu()
        Me.mnuTabConnect = New System.Windows.Forms.MenuItem()
        Me.mnuTabDisconnect = New System.Windows.Forms.MenuItem()
        Me.mnuTabSpacer = New System.Windows.Forms.MenuItem()
        Me.mnuTabOptions = New System.Windows.Forms.MenuItem()
        Me.mnuTabDelete = New System.Windows.Forms.MenuItem()
        Me.tmrMouse = New System.Windows.Forms.Timer(Me.components)
        Me.tmrInit = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTrayRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.trayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTrayShow = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTrayProfiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTrayProfilesAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTrayProfilesSpace = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTraySpacer = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTrayAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTraySpacer2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuTrayExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrPreviews = New System.Windows.Forms.Timer(Me.components)
        Me.tscMain.ContentPanel.SuspendLayout()
        Me.tscMain.TopToolStripPanel.SuspendLayout()
        Me.tscMain.SuspendLayout()
        Me.mmMenu.SuspendLayout()
        Me.mnuTray.SuspendLayout()
        Me.SuspendLayout()
        '
        'tscMain
        '
        Me.tscMain.BottomToolStripPanelVisible = False
        '
        'tscMain.ContentPanel
        '
        Me.tscMain.ContentPanel.Controls.Add(Me.tbsProfiles)
        Me.tscMain.ContentPanel.Controls.Add(Me.lblNoProfiles)
        resources.ApplyResources(Me.tscMain.ContentPanel, "tscMain.ContentPanel")
        resources.ApplyResources(Me.tscMain, "tscMain")
        Me.tscMain.LeftToolStripPanelVisible = False
        Me.tscMain.Name = "tscMain"
        Me.tscMain.RightToolStripPanelVisible = False
        '
        'tscMain.TopToolStripPanel
        '
        Me.tscMain.TopToolStripPanel.Controls.Add(Me.mmMenu)
        '
        'tbsProfiles
        '
        resources.ApplyResources(Me.tbsProfiles, "tbsProfiles")
        Me.tbsProfiles.ForeColor = System.Drawing.Color.White
        Me.tbsProfiles.ImageList = Me.imlStatus
        Me.tbsProfiles.Multiline = True
        Me.tbsProfiles.Name = "tbsProfiles"
        Me.tbsProfiles.SelectedIndex = 0
        Me.tbsProfiles.TabStop = False
        '
        'imlStatus
        '
        Me.imlStatus.ImageStream = CType(resources.GetObject("imlStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlStatus.TransparentColor = System.Drawing.Color.Transparent
        Me.imlStatus.Images.SetKeyName(0, "0")
        Me.imlStatus.Images.SetKeyName(1, "1")
        Me.imlStatus.Images.SetKeyName(2, "2")
        Me.imlStatus.Images.SetKeyName(3, "3")
        Me.imlStatus.Images.SetKeyName(4, "4")
        Me.imlStatus.Images.SetKeyName(5, "5")
        Me.imlStatus.Images.SetKeyName(6, "6")
        Me.imlStatus.Images.SetKeyName(7, "7")
        Me.imlStatus.Images.SetKeyName(8, "8")
        Me.imlStatus.Images.SetKeyName(9, "9")
        Me.imlStatus.Images.SetKeyName(10, "10")
        Me.imlStatus.Images.SetKeyName(11, "11")
        Me.imlStatus.Images.SetKeyName(12, "12")
        '
        'lblNoProfiles
        '
        resources.ApplyResources(Me.lblNoProfiles, "lblNoProfiles")
        Me.lblNoProfiles.ForeColor = System.Drawing.Color.White
        Me.lblNoProfiles.Name = "lblNoProfiles"
        Me.lblNoProfiles.UseMnemonic = False
        '
        'mmMenu
        '
        resources.ApplyResources(Me.mmMenu, "mmMenu")
        Me.mmMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProfile, Me.mnuOptions, Me.mnuHelp})
        Me.mmMenu.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.mmMenu.Name = "mmMenu"
        '
        'mnuProfile
        '
        Me.mnuProfile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProfileConnect, Me.mnuProfileOptions, Me.mnuProfileDisconnect, Me.mnuProfileAll, Me.mnuProfileSpace1, Me.mnuProfileRefresher, Me.mnuProfileHistory, Me.mnuProfileSpace2, Me.mnuProfileExit})
        Me.mnuProfile.Name = "mnuProfile"
        resources.ApplyResources(Me.mnuProfile, "mnuProfile")
        '
        'mnuProfileConnect
        '
        Me.mnuProfileConnect.Name = "mnuProfileConnect"
        resources.ApplyResources(Me.mnuProfileConnect, "mnuProfileConnect")
        '
        'mnuProfileOptions
        '
        Me.mnuProfileOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProfileOptionsPasswordChange, Me.mnuProfileOptionsPasswordReset, Me.mnuProfileOptionsEMail})
        Me.mnuProfileOptions.Name = "mnuProfileOptions"
        resources.ApplyResources(Me.mnuProfileOptions, "mnuProfileOptions")
        '
        'mnuProfileOptionsPasswordChange
        '
        Me.mnuProfileOptionsPasswordChange.Name = "mnuProfileOptionsPasswordChange"
        resources.ApplyResources(Me.mnuProfileOptionsPasswordChange, "mnuProfileOptionsPasswordChange")
        '
        'mnuProfileOptionsPasswordReset
        '
        Me.mnuProfileOptionsPasswordReset.Name = "mnuProfileOptionsPasswordReset"
        resources.ApplyResources(Me.mnuProfileOptionsPasswordReset, "mnuProfileOptionsPasswordReset")
        '
        'mnuProfileOptionsEMail
        '
        Me.mnuProfileOptionsEMail.Name = "mnuProfileOptionsEMail"
        resources.ApplyResources(Me.mnuProfileOptionsEMail, "mnuProfileOptionsEMail")
        '
        'mnuProfileDisconnect
        '
        Me.mnuProfileDisconnect.Name = "mnuProfileDisconnect"
        resources.ApplyResources(Me.mnuProfileDisconnect, "mnuProfileDisconnect")
        '
        'mnuProfileAll
        '
        Me.mnuProfileAll.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuProfileAllConnect, Me.mnuProfileAllDisconnect})
        Me.mnuProfileAll.Name = "mnuProfileAll"
        resources.ApplyResources(Me.mnuProfileAll, "mnuProfileAll")
        '
        'mnuProfileAllConnect
        '
        Me.mnuProfileAllConnect.Name = "mnuProfileAllConnect"
        resources.ApplyResources(Me.mnuProfileAllConnect, "mnuProfileAllConnect")
        '
        'mnuProfileAllDisconnect
        '
        Me.mnuProfileAllDisconnect.Name = "mnuProfileAllDisconnect"
        resources.ApplyResources(Me.mnuProfileAllDisconnect, "mnuProfileAllDisconnect")
        '
        'mnuProfileSpace1
        '
        Me.mnuProfileSpace1.Name = "mnuProfileSpace1"
        resources.ApplyResources(Me.mnuProfileSpace1, "mnuProfileSpace1")
        '
        'mnuProfileRefresher
        '
        Me.mnuProfileRefresher.Name = "mnuProfileRefresher"
        resources.ApplyResources(Me.mnuProfileRefresher, "mnuProfileRefresher")
        '
        'mnuProfileHistory
        '
        Me.mnuProfileHistory.Name = "mnuProfileHistory"
        resources.ApplyResources(Me.mnuProfileHistory, "mnuProfileHistory")
        '
        'mnuProfileSpace2
        '
        Me.mnuProfileSpace2.Name = "mnuProfileSpace2"
        resources.ApplyResources(Me.mnuProfileSpace2, "mnuProfileSpace2")
        '
        'mnuProfileExit
        '
        Me.mnuProfileExit.Name = "mnuProfileExit"
        resources.ApplyResources(Me.mnuProfileExit, "mnuProfileExit")
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptionsAccounts, Me.mnuOptionsSettings})
        Me.mnuOptions.Name = "mnuOptions"
        resources.ApplyResources(Me.mnuOptions, "mnuOptions")
        '
        'mnuOptionsAccounts
        '
        Me.mnuOptionsAccounts.Name = "mnuOptionsAccounts"
        resources.ApplyResources(Me.mnuOptionsAccounts, "mnuOptionsAccounts")
        '
        'mnuOptionsSettings
        '
        Me.mnuOptionsSettings.Name = "mnuOptionsSettings"
        resources.ApplyResources(Me.mnuOptionsSettings, "mnuOptionsSettings")
        '
        'mnuHelp
        '
        Me.mnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHelpChat, Me.mnuHelpConfig, Me.mnuHelpComment, Me.mnuHelpSpace, Me.mnuHelpTrouble, Me.mnuHelpAbout})
        Me.mnuHelp.Name = "mnuHelp"
        resources.ApplyResources(Me.mnuHelp, "mnuHelp")
        '
        'mnuHelpChat
        '
        Me.mnuHelpChat.Name = "mnuHelpChat"
        resources.ApplyResources(Me.mnuHelpChat, "mnuHelpChat")
        '
        'mnuHelpConfig
        '
        Me.mnuHelpConfig.Name = "mnuHelpConfig"
        resources.ApplyResources(Me.mnuHelpConfig, "mnuHelpConfig")
        '
        'mnuHelpComment
        '
        Me.mnuHelpComment.Name = "mnuHelpComment"
        resources.ApplyResources(Me.mnuHelpComment, "mnuHelpComment")
        '
        'mnuHelpSpace
        '
        Me.mnuHelpSpace.Name = "mnuHelpSpace"
        resources.ApplyResources(Me.mnuHelpSpace, "mnuHelpSpace")
        '
        'mnuHelpTrouble
        '
        Me.mnuHelpTrouble.Name = "mnuHelpTrouble"
        resources.ApplyResources(Me.mnuHelpTrouble, "mnuHelpTrouble")
        '
        'mnuHelpAbout
        '
        Me.mnuHelpAbout.Name = "mnuHelpAbout"
        resources.ApplyResources(Me.mnuHelpAbout, "mnuHelpAbout")
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Interval = 250
        '
        'mnuTab
        '
        Me.mnuTab.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTabConnect, Me.mnuTabDisconnect, Me.mnuTabSpacer, Me.mnuTabOptions, Me.mnuTabDelete})
        '
        'mnuTabConnect
        '
        Me.mnuTabConnect.Index = 0
        resources.ApplyResources(Me.mnuTabConnect, "mnuTabConnect")
        '
        'mnuTabDisconnect
        '
        Me.mnuTabDisconnect.Index = 1
        resources.ApplyResources(Me.mnuTabDisconnect, "mnuTabDisconnect")
        '
        'mnuTabSpacer
        '
        Me.mnuTabSpacer.Index = 2
        resources.ApplyResources(Me.mnuTabSpacer, "mnuTabSpacer")
        '
        'mnuTabOptions
        '
        Me.mnuTabOptions.Index = 3
        resources.ApplyResources(Me.mnuTabOptions, "mnuTabOptions")
        '
        'mnuTabDelete
        '
        Me.mnuTabDelete.Index = 4
        resources.ApplyResources(Me.mnuTabDelete, "mnuTabDelete")
        '
        'tmrMouse
        '
        Me.tmrMouse.Interval = 10
        '
        'tmrInit
        '
        Me.tmrInit.Interval = 2000
        '
        'trayIcon
        '
        Me.trayIcon.ContextMenuStrip = Me.mnuTray
        resources.ApplyResources(Me.trayIcon, "trayIcon")
        '
        'mnuTray
        '
        Me.mnuTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTrayShow, Me.mnuTrayProfiles, Me.mnuTraySpacer, Me.mnuTrayAbout, Me.mnuTraySpacer2, Me.mnuTrayExit})
        Me.mnuTray.Name = "mnuTray"
        Me.mnuTray.ShowImageMargin = False
        resources.ApplyResources(Me.mnuTray, "mnuTray")
        '
        'mnuTrayShow
        '
        Me.mnuTrayShow.Name = "mnuTrayShow"
        resources.ApplyResources(Me.mnuTrayShow, "mnuTrayShow")
        '
        'mnuTrayProfiles
        '
        Me.mnuTrayProfiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTrayProfilesAdd, Me.mnuTrayProfilesSpace})
        Me.mnuTrayProfiles.Name = "mnuTrayProfiles"
        resources.ApplyResources(Me.mnuTrayProfiles, "mnuTrayProfiles")
        '
        'mnuTrayProfilesAdd
        '
        Me.mnuTrayProfilesAdd.Name = "mnuTrayProfilesAdd"
        resources.ApplyResources(Me.mnuTrayProfilesAdd, "mnuTrayProfilesAdd")
        '
        'mnuTrayProfilesSpace
        '
        Me.mnuTrayProfilesSpace.Name = "mnuTrayProfilesSpace"
        resources.ApplyResources(Me.mnuTrayProfilesSpace, "mnuTrayProfilesSpace")
        '
        'mnuTraySpacer
        '
        Me.mnuTraySpacer.Name = "mnuTraySpacer"
        resources.ApplyResources(Me.mnuTraySpacer, "mnuTraySpacer")
        '
        'mnuTrayAbout
        '
        Me.mnuTrayAbout.Name = "mnuTrayAbout"
        resources.ApplyResources(Me.mnuTrayAbout, "mnuTrayAbout")
        '
        'mnuTraySpacer2
        '
        Me.mnuTraySpacer2.Name = "mnuTraySpacer2"
        resources.ApplyResources(Me.mnuTraySpacer2, "mnuTraySpacer2")
        '
        'mnuTrayExit
        '
        Me.mnuTrayExit.Name = "mnuTrayExit"
        resources.ApplyResources(Me.mnuTrayExit, "mnuTrayExit")
        '
        'tmrPreviews
        '
        Me.tmrPreviews.Interval = 1000
        '
        'frmMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.tscMain)
        Me.DoubleBuffered = True
        Me.Icon = My.Resources.Icon
        Me.MainMenuStrip = Me.mmMenu
        Me.Name = "frmMain"
        Me.tscMain.ContentPanel.ResumeLayout(False)
        Me.tscMain.TopToolStripPanel.ResumeLayout(False)
        Me.tscMain.TopToolStripPanel.PerformLayout()
        Me.tscMain.ResumeLayout(False)
        Me.tscMain.PerformLayout()
        Me.mmMenu.ResumeLayout(False)
        Me.mmMenu.PerformLayout()
        Me.mnuTray.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mmMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileOptionsPasswordChange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileOptionsPasswordReset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileOptionsEMail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileDisconnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileSpace1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuProfileAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileSpace2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuProfileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileAllConnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileAllDisconnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsAccounts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpChat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpComment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpSpace As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuHelpConfig As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelpAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbsProfiles As System.Windows.Forms.TabControl
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents mnuTab As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuTabConnect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTabDisconnect As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTabSpacer As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTabOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTabDelete As System.Windows.Forms.MenuItem
    Friend WithEvents imlStatus As System.Windows.Forms.ImageList
    Friend WithEvents tmrMouse As System.Windows.Forms.Timer
    Friend WithEvents tmrInit As System.Windows.Forms.Timer
    Friend WithEvents tmrTrayRefresh As System.Windows.Forms.Timer
    Friend WithEvents trayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTrayShow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrayProfiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrayProfilesAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTrayProfilesSpace As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTraySpacer As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTrayAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTraySpacer2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTrayExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tscMain As System.Windows.Forms.ToolStripContainer
    Friend WithEvents tmrPreviews As System.Windows.Forms.Timer
    Friend WithEvents mnuHelpTrouble As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuProfileRefresher As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblNoProfiles As System.Windows.Forms.Label

End Class
