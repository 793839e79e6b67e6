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

End Class
