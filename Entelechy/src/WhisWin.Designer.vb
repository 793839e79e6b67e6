<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WhisWin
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WhisWin))
        Me.pnlWhisper = New System.Windows.Forms.TableLayoutPanel
        Me.cmdSend = New System.Windows.Forms.Button
        Me.txtSend = New System.Windows.Forms.TextBox
        Me.gWhisper = New Entelechy.GeckoChat
        Me.mnuUser = New System.Windows.Forms.ContextMenu
        Me.mnuName = New System.Windows.Forms.MenuItem
        Me.mnuWhois = New System.Windows.Forms.MenuItem
        Me.mnuInfo = New System.Windows.Forms.MenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuFriend = New System.Windows.Forms.MenuItem
        Me.mnuProfile = New System.Windows.Forms.MenuItem
        Me.mnuChess = New System.Windows.Forms.MenuItem
        Me.mnuChatBox = New System.Windows.Forms.ContextMenu
        Me.mnuClearChat = New System.Windows.Forms.MenuItem
        Me.mnuAdvanced = New System.Windows.Forms.MenuItem
        Me.mnuTimeStamp = New System.Windows.Forms.MenuItem
        Me.mnuRichText = New System.Windows.Forms.MenuItem
        Me.mnuUTF8 = New System.Windows.Forms.MenuItem
        Me.mnuEmoticons = New System.Windows.Forms.MenuItem
        Me.mnuAddress = New System.Windows.Forms.ContextMenu
        Me.mnuOpenURL = New System.Windows.Forms.MenuItem
        Me.mnuCopyURL = New System.Windows.Forms.MenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.MenuItem
        Me.pnlWhisper.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlWhisper
        '
        Me.pnlWhisper.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlWhisper, "pnlWhisper")
        Me.pnlWhisper.Controls.Add(Me.cmdSend, 1, 1)
        Me.pnlWhisper.Controls.Add(Me.txtSend, 0, 1)
        Me.pnlWhisper.Controls.Add(Me.gWhisper, 0, 0)
        Me.pnlWhisper.ForeColor = System.Drawing.Color.White
        Me.pnlWhisper.Name = "pnlWhisper"
        '
        'cmdSend
        '
        resources.ApplyResources(Me.cmdSend, "cmdSend")
        Me.cmdSend.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdSend.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdSend.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSend.Name = "cmdSend"
        '
        'txtSend
        '
        resources.ApplyResources(Me.txtSend, "txtSend")
        Me.txtSend.BackColor = System.Drawing.Color.Black
        Me.txtSend.BorderStyle = Entelechy.TextBoxBorder
        Me.txtSend.ForeColor = System.Drawing.Color.White
        Me.txtSend.Name = "txtSend"
        '
        'gWhisper
        '
        Me.gWhisper.BackColor = System.Drawing.Color.Black
        Me.gWhisper.BorderStyle = Entelechy.TextBoxBorder
        Me.pnlWhisper.SetColumnSpan(Me.gWhisper, 2)
        resources.ApplyResources(Me.gWhisper, "gWhisper")
        Me.gWhisper.Emoticons = False
        Me.gWhisper.ForeColor = System.Drawing.Color.White
        Me.gWhisper.LogFile = Nothing
        Me.gWhisper.MaxLines = CType(0, UInteger)
        Me.gWhisper.Name = "gWhisper"
        Me.gWhisper.RichText = False
        Me.gWhisper.TimeStampFormat = Nothing
        '
        'mnuUser
        '
        Me.mnuUser.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuName, Me.mnuWhois, Me.mnuInfo, Me.ToolStripSeparator1, Me.mnuFriend, Me.ToolStripSeparator3, Me.mnuProfile, Me.mnuChess})
        '
        'mnuName
        '
        Me.mnuName.Index = 0
        resources.ApplyResources(Me.mnuName, "mnuName")
        '
        'mnuWhois
        '
        Me.mnuWhois.Index = 1
        resources.ApplyResources(Me.mnuWhois, "mnuWhois")
        '
        'mnuInfo
        '
        Me.mnuInfo.Index = 2
        resources.ApplyResources(Me.mnuInfo, "mnuInfo")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Index = 3
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'mnuFriend
        '
        Me.mnuFriend.Index = 4
        resources.ApplyResources(Me.mnuFriend, "mnuFriend")
        '
        'mnuProfile
        '
        Me.mnuProfile.Index = 6
        resources.ApplyResources(Me.mnuProfile, "mnuProfile")
        '
        'mnuChess
        '
        Me.mnuChess.Index = 7
        resources.ApplyResources(Me.mnuChess, "mnuChess")
        '
        'mnuChatBox
        '
        Me.mnuChatBox.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClearChat, Me.mnuAdvanced})
        '
        'mnuClearChat
        '
        Me.mnuClearChat.Index = 0
        resources.ApplyResources(Me.mnuClearChat, "mnuClearChat")
        '
        'mnuAdvanced
        '
        Me.mnuAdvanced.Index = 1
        Me.mnuAdvanced.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTimeStamp, Me.mnuRichText, Me.mnuUTF8, Me.mnuEmoticons})
        resources.ApplyResources(Me.mnuAdvanced, "mnuAdvanced")
        '
        'mnuTimeStamp
        '
        Me.mnuTimeStamp.Index = 0
        resources.ApplyResources(Me.mnuTimeStamp, "mnuTimeStamp")
        '
        'mnuRichText
        '
        Me.mnuRichText.Index = 1
        resources.ApplyResources(Me.mnuRichText, "mnuRichText")
        '
        'mnuUTF8
        '
        Me.mnuUTF8.Index = 2
        resources.ApplyResources(Me.mnuUTF8, "mnuUTF8")
        '
        'mnuEmoticons
        '
        Me.mnuEmoticons.Index = 3
        resources.ApplyResources(Me.mnuEmoticons, "mnuEmoticons")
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
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Index = 5
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'WhisWin
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlWhisper)
        Me.Name = "WhisWin"
        Me.pnlWhisper.ResumeLayout(False)
        Me.pnlWhisper.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlWhisper As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdSend As System.Windows.Forms.Button
    Friend WithEvents txtSend As System.Windows.Forms.TextBox
    Friend WithEvents gWhisper As Entelechy.GeckoChat
    Friend WithEvents mnuUser As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserSpace1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuWhois As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFriend As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserSpace2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuProfile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChess As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChatBox As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuClearChat As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAdvanced As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTimeStamp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRichText As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEmoticons As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddress As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuOpenURL As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopyURL As System.Windows.Forms.MenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUTF8 As System.Windows.Forms.MenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.MenuItem
End Class
