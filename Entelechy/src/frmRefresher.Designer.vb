<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRefresher

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lvAccounts = New System.Windows.Forms.ListView()
        Me.colAccount = New System.Windows.Forms.ColumnHeader()
        Me.colProduct = New System.Windows.Forms.ColumnHeader()
        Me.colGateway = New System.Windows.Forms.ColumnHeader()
        Me.colResult = New System.Windows.Forms.ColumnHeader()
        Me.pnlAdd = New System.Windows.Forms.FlowLayoutPanel()
        Me.txtAccount = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.cmbProduct = New System.Windows.Forms.ComboBox()
        Me.cmbGateway = New System.Windows.Forms.ComboBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.cmdRefresh = New System.Windows.Forms.Button()
        Me.pnlClients = New System.Windows.Forms.Panel()
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.pnlAdd.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvAccounts
        '
        Me.lvAccounts.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAccount, Me.colProduct, Me.colGateway, Me.colResult})
        Me.lvAccounts.Dock = System.Windows.Forms.DockStyle.Top
        Me.lvAccounts.FullRowSelect = True
        Me.lvAccounts.HideSelection = False
        Me.lvAccounts.Height = 150
        Me.lvAccounts.Name = "lvAccounts"
        Me.lvAccounts.View = System.Windows.Forms.View.Details
        Me.colAccount.Text = "Account"
        Me.colAccount.Width = 110
        Me.colProduct.Text = "Product"
        Me.colProduct.Width = 60
        Me.colGateway.Text = "Gateway"
        Me.colGateway.Width = 120
        Me.colResult.Text = "Result"
        Me.colResult.Width = 260
        '
        'pnlAdd
        '
        Me.pnlAdd.AutoSize = True
        Me.pnlAdd.Controls.AddRange(New System.Windows.Forms.Control() {Label("Account"), Me.txtAccount, Label("Password"), Me.txtPassword, Label("Product"), Me.cmbProduct, Label("Gateway"), Me.cmbGateway, Me.cmdAdd, Me.cmdRemove, Me.cmdRefresh})
        Me.pnlAdd.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAdd.Name = "pnlAdd"
        Me.txtAccount.Name = "txtAccount"
        Me.txtAccount.Width = 100
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.UseSystemPasswordChar = True
        Me.txtPassword.Width = 90
        Me.cmbProduct.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProduct.Name = "cmbProduct"
        Me.cmbProduct.Width = 70
        Me.cmbGateway.Name = "cmbGateway"
        Me.cmbGateway.Width = 130
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Text = "Add"
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Text = "Remove"
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.cmdRefresh.Text = "Refresh"
        '
        'pnlClients (the clients logging on, the selected account's on top; shown only: a refresher account is no
        'profile, so its chat's prompts are not answered here)
        '
        Me.pnlClients.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlClients.Enabled = False
        Me.pnlClients.Name = "pnlClients"
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 250
        '
        'frmRefresher
        '
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.pnlClients)
        Me.Controls.Add(Me.lvAccounts)
        Me.Controls.Add(Me.pnlAdd)
        Me.Name = "frmRefresher"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Account Refresher"
        Me.pnlAdd.ResumeLayout(False)
        Me.pnlAdd.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Shared Function Label(ByVal Text As String) As System.Windows.Forms.Label
        Return New System.Windows.Forms.Label With {.Text = Text, .AutoSize = True, .Margin = New System.Windows.Forms.Padding(3, 7, 0, 0)}
    End Function

    Friend WithEvents lvAccounts As System.Windows.Forms.ListView
    Friend WithEvents colAccount As System.Windows.Forms.ColumnHeader
    Friend WithEvents colProduct As System.Windows.Forms.ColumnHeader
    Friend WithEvents colGateway As System.Windows.Forms.ColumnHeader
    Friend WithEvents colResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlAdd As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents txtAccount As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents cmbProduct As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGateway As System.Windows.Forms.ComboBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlClients As System.Windows.Forms.Panel
    Friend WithEvents tmrRefresh As System.Windows.Forms.Timer
End Class
