<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BnetClient
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'The chat view sits four levels below the client: gChat > splChat.Panel1 > splChat > tlpMain > BnetClient.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.splChat = New System.Windows.Forms.SplitContainer()
        Me.gChat = New Entelechy.GeckoChat()
        Me.lvUsers = New Entelechy.ListViewWithIcons()
        Me.colUser = New System.Windows.Forms.ColumnHeader()
        Me.colPing = New System.Windows.Forms.ColumnHeader()
        Me.pnlWhispers = New System.Windows.Forms.FlowLayoutPanel()
        Me.txtSend = New System.Windows.Forms.TextBox()
        Me.mnuUser = New System.Windows.Forms.ContextMenu()
        Me.mnuName = New System.Windows.Forms.MenuItem()
        Me.mnuWhisper = New System.Windows.Forms.MenuItem()
        Me.mnuWhois = New System.Windows.Forms.MenuItem()
        Me.mnuUserSpace1 = New System.Windows.Forms.MenuItem()
        Me.mnuFriend = New System.Windows.Forms.MenuItem()
        Me.mnuSquelch = New System.Windows.Forms.MenuItem()
        Me.mnuUserSpace2 = New System.Windows.Forms.MenuItem()
        Me.mnuProfile = New System.Windows.Forms.MenuItem()
        Me.mnuChess = New System.Windows.Forms.MenuItem()
        Me.mnuChatBox = New System.Windows.Forms.ContextMenu()
        Me.mnuClearChat = New System.Windows.Forms.MenuItem()
        Me.mnuAdvanced = New System.Windows.Forms.MenuItem()
        Me.mnuTimeStamp = New System.Windows.Forms.MenuItem()
        Me.mnuRichText = New System.Windows.Forms.MenuItem()
        Me.mnuUTF8 = New System.Windows.Forms.MenuItem()
        Me.mnuEmoticons = New System.Windows.Forms.MenuItem()
        Me.mnuJoinLeave = New System.Windows.Forms.MenuItem()
        Me.mnuAddress = New System.Windows.Forms.ContextMenu()
        Me.mnuOpenURL = New System.Windows.Forms.MenuItem()
        Me.mnuCopyURL = New System.Windows.Forms.MenuItem()
        Me.tlpMain.SuspendLayout()
        CType(Me.splChat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splChat.Panel1.SuspendLayout()
        Me.splChat.Panel2.SuspendLayout()
        Me.splChat.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpMain
        '
        Me.tlpMain.ColumnCount = 2
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpMain.RowCount = 2
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.AutoSize))
        Me.tlpMain.Controls.Add(Me.splChat, 0, 0)
        Me.tlpMain.Controls.Add(Me.pnlWhispers, 1, 0)
        Me.tlpMain.Controls.Add(Me.txtSend, 0, 1)
        Me.tlpMain.SetColumnSpan(Me.txtSend, 2)
        Me.tlpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpMain.Margin = New System.Windows.Forms.Padding(0)
        Me.tlpMain.Name = "tlpMain"
        '
        'splChat
        '
        Me.splChat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splChat.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.splChat.Margin = New System.Windows.Forms.Padding(0)
        Me.splChat.Name = "splChat"
        Me.splChat.Panel1.Controls.Add(Me.gChat)
        Me.splChat.Panel2.Controls.Add(Me.lvUsers)
        Me.splChat.Size = New System.Drawing.Size(600, 400)
        Me.splChat.SplitterDistance = 420
        '
        'gChat
        '
        Me.gChat.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gChat.Name = "gChat"
        '
        'lvUsers
        '
        Me.lvUsers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUser, Me.colPing})
        Me.lvUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvUsers.FullRowSelect = True
        Me.lvUsers.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvUsers.Name = "lvUsers"
        Me.lvUsers.UseCompatibleStateImageBehavior = False
        Me.lvUsers.View = System.Windows.Forms.View.Details
        Me.colUser.Width = 130
        Me.colPing.Width = 40
        '
        'pnlWhispers
        '
        Me.pnlWhispers.AutoSize = True
        Me.pnlWhispers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWhispers.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.pnlWhispers.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlWhispers.Name = "pnlWhispers"
        Me.pnlWhispers.Visible = False
        '
        'txtSend
        '
        Me.txtSend.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSend.Margin = New System.Windows.Forms.Padding(0)
        Me.txtSend.Name = "txtSend"
        '
        'mnuUser
        '
        Me.mnuUser.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuName, Me.mnuWhisper, Me.mnuWhois, Me.mnuUserSpace1, Me.mnuFriend, Me.mnuSquelch, Me.mnuUserSpace2, Me.mnuProfile, Me.mnuChess})
        Me.mnuName.Index = 0
        Me.mnuName.Text = "Insert Name"
        Me.mnuWhisper.Index = 1
        Me.mnuWhisper.Text = "Whisper"
        Me.mnuWhois.Index = 2
        Me.mnuWhois.Text = "Whois"
        Me.mnuUserSpace1.Index = 3
        Me.mnuUserSpace1.Text = "-"
        Me.mnuFriend.Index = 4
        Me.mnuFriend.Text = "Friend"
        Me.mnuSquelch.Index = 5
        Me.mnuSquelch.Text = "Squelch"
        Me.mnuUserSpace2.Index = 6
        Me.mnuUserSpace2.Text = "-"
        Me.mnuProfile.Index = 7
        Me.mnuProfile.Text = "Profile"
        Me.mnuChess.Index = 8
        Me.mnuChess.Text = "Play &Chess"
        '
        'mnuChatBox
        '
        Me.mnuChatBox.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClearChat, Me.mnuAdvanced})
        Me.mnuClearChat.Index = 0
        Me.mnuClearChat.Text = "Clear Chat"
        Me.mnuAdvanced.Index = 1
        Me.mnuAdvanced.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTimeStamp, Me.mnuRichText, Me.mnuUTF8, Me.mnuEmoticons, Me.mnuJoinLeave})
        Me.mnuAdvanced.Text = "Advanced"
        Me.mnuTimeStamp.Index = 0
        Me.mnuTimeStamp.Text = "Timestamps"
        Me.mnuRichText.Index = 1
        Me.mnuRichText.Text = "Rich Text"
        Me.mnuUTF8.Index = 2
        Me.mnuUTF8.Text = "UTF-8"
        Me.mnuEmoticons.Index = 3
        Me.mnuEmoticons.Text = "Emoticons"
        Me.mnuJoinLeave.Index = 4
        Me.mnuJoinLeave.Text = "Join/Leave"
        '
        'mnuAddress
        '
        Me.mnuAddress.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpenURL, Me.mnuCopyURL})
        Me.mnuOpenURL.Index = 0
        Me.mnuOpenURL.Text = "Open Link"
        Me.mnuCopyURL.Index = 1
        Me.mnuCopyURL.Text = "Copy Link"
        '
        'BnetClient
        '
        Me.Controls.Add(Me.tlpMain)
        Me.Size = New System.Drawing.Size(600, 420)
        Me.splChat.Panel1.ResumeLayout(False)
        Me.splChat.Panel2.ResumeLayout(False)
        CType(Me.splChat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splChat.ResumeLayout(False)
        Me.tlpMain.ResumeLayout(False)
        Me.tlpMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents splChat As System.Windows.Forms.SplitContainer
    Friend WithEvents gChat As Entelechy.GeckoChat
    Friend WithEvents lvUsers As Entelechy.ListViewWithIcons
    Friend WithEvents colUser As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPing As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlWhispers As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents txtSend As System.Windows.Forms.TextBox
    Friend WithEvents mnuUser As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWhisper As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWhois As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserSpace1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFriend As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSquelch As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserSpace2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProfile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChess As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChatBox As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuClearChat As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdvanced As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTimeStamp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRichText As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUTF8 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEmoticons As System.Windows.Forms.MenuItem
    Friend WithEvents mnuJoinLeave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddress As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuOpenURL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyURL As System.Windows.Forms.MenuItem

End Class
