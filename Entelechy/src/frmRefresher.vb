''' <summary>
''' Profile ▸ Refresher: the accounts kept alive (REFRESH_ACCOUNTS in Settings.xml). Refresh logs each listed account
''' on and off through its own BnetClient and shows the result per account; the selected account's chat is shown below.
''' An account's product is stored as one letter, its place in Products ("A" = DRTL, "E" = STAR …).
''' </summary>
Public Class frmRefresher
    Inherits Form

    Private Shared ReadOnly Products() As BnetClient.GameType = {BnetClient.GameType.DRTL, BnetClient.GameType.DSHR, BnetClient.GameType.D2DV, BnetClient.GameType.D2XP,
                                                                 BnetClient.GameType.STAR, BnetClient.GameType.SEXP, BnetClient.GameType.SSHR, BnetClient.GameType.JSTR,
                                                                 BnetClient.GameType.W2BN, BnetClient.GameType.WAR3, BnetClient.GameType.W3XP}
    ' How long an account may take to reach chat before its refresh counts as failed.
    Private Const REFRESH_TIMEOUT As Integer = 30000

    Private Usernames() As String, Passwords() As String, Prods() As Char, Gateways() As String
    Private Clients As New List(Of BnetClient)
    Private HighStatus As New List(Of Integer)
    Private Started As New List(Of Integer)
    Private Finished As New List(Of Boolean)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub frmRefresher_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbProduct.Items.AddRange(Products.Select(Function(p) CObj(p.ToString)).ToArray)
        cmbProduct.SelectedIndex = Array.IndexOf(Products, BnetClient.GameType.STAR)
        Dim gw() As String = GetGateways()
        If gw IsNot Nothing Then cmbGateway.Items.AddRange(gw)
        LoadRefreshers(Usernames, Passwords, Prods, Gateways)
        ListAccounts()
    End Sub

    Private Sub ListAccounts()
        lvAccounts.Items.Clear()
        If Usernames Is Nothing Then Exit Sub
        For i As Integer = 0 To Usernames.Length - 1
            lvAccounts.Items.Add(New ListViewItem({Usernames(i), ProductOf(Prods(i)).ToString, Gateways(i), String.Empty}))
        Next
    End Sub

    Private Shared Function ProductOf(ByVal Code As Char) As BnetClient.GameType
        Dim i As Integer = AscW(Code) - AscW("A"c)
        Return If(i >= 0 AndAlso i < Products.Length, Products(i), BnetClient.GameType.NONE)
    End Function

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        If txtAccount.Text.Trim.Length = 0 OrElse cmbGateway.Text.Trim.Length = 0 Then Exit Sub
        Dim n As Integer = If(Usernames Is Nothing, 0, Usernames.Length)
        ReDim Preserve Usernames(n), Passwords(n), Prods(n), Gateways(n)
        Usernames(n) = txtAccount.Text.Trim
        Passwords(n) = txtPassword.Text
        Prods(n) = ChrW(AscW("A"c) + cmbProduct.SelectedIndex)
        Gateways(n) = cmbGateway.Text.Trim
        SaveRefreshers(Usernames, Passwords, Prods, Gateways)
        txtAccount.Clear()
        txtPassword.Clear()
        ListAccounts()
    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As EventArgs) Handles cmdRemove.Click
        If lvAccounts.SelectedIndices.Count = 0 Then Exit Sub
        Dim i As Integer = lvAccounts.SelectedIndices(0)
        EndClients()
        Usernames = Without(Usernames, i)
        Passwords = Without(Passwords, i)
        Prods = Without(Prods, i)
        Gateways = Without(Gateways, i)
        SaveRefreshers(Usernames, Passwords, Prods, Gateways)
        LoadRefreshers(Usernames, Passwords, Prods, Gateways)
        ListAccounts()
    End Sub

    Private Shared Function Without(Of T)(ByVal Items() As T, ByVal Index As Integer) As T()
        Return Items.Where(Function(x, k) k <> Index).ToArray
    End Function

    Private Sub cmdRefresh_Click(sender As Object, e As EventArgs) Handles cmdRefresh.Click
        EndClients()
        For i As Integer = 0 To lvAccounts.Items.Count - 1
            Dim cfg As BnetClient.cConfig = Nothing
            LoadSettings(-1, cfg)
            If String.IsNullOrEmpty(cfg.HashPath) Then cfg.HashPath = AppData() & "\Hashes\"
            cfg.Account.Username = Usernames(i)
            cfg.Account.Password = If(Passwords(i), String.Empty)
            cfg.Account.Client.Product = ProductOf(Prods(i))
            cfg.VerByte = ReadVerbyte(cfg.Account.Client.Product)
            cfg.Server = FindGatewayURL(Gateways(i))
            cfg.AutoReconnect = False
            ' Not a profile: Index -1 matches no PROFILE ID.
            Dim c As New BnetClient With {.Dock = DockStyle.Fill, .Index = -1}
            pnlClients.Controls.Add(c)
            c.Config = cfg
            Clients.Add(c)
            HighStatus.Add(0)
            Started.Add(0)
            Finished.Add(False)
            lvAccounts.Items(i).SubItems(3).Text = "Waiting..."
        Next
        tmrRefresh.Start()
    End Sub

    Private Sub tmrRefresh_Tick(sender As Object, e As EventArgs) Handles tmrRefresh.Tick
        Dim Busy As Boolean = False
        For i As Integer = 0 To Clients.Count - 1
            Dim c As BnetClient = Clients(i)
            If Finished(i) Then Continue For
            Busy = True
            If Started(i) = 0 Then
                If c.gChat.IsLoaded Then
                    Started(i) = Environment.TickCount
                    c.BNCS_Connect()
                    lvAccounts.Items(i).SubItems(3).Text = "Connecting..."
                End If
                Continue For
            End If
            HighStatus(i) = Math.Max(HighStatus(i), c.Status)
            Dim Result As String = Nothing
            If c.IsOnline Then
                Result = "Refreshed: logged on as " & c.BNetData.UniqueName & " at " & Now.ToShortTimeString
                c.BNCS_Disconnect(False)
            ElseIf c.Status <= BnetClient.STATUS_DISCONNECTED OrElse Environment.TickCount - Started(i) > REFRESH_TIMEOUT Then
                Select Case HighStatus(i)
                    Case BnetClient.STATUS_AUTHENTICATING : Result = "Failed: version check or keys refused"
                    Case BnetClient.STATUS_LOGGINGON : Result = "Failed: log-on refused"
                    Case Is >= BnetClient.STATUS_ENTERING : Result = "Failed: could not enter chat"
                    Case Else : Result = "Failed: could not connect to " & c.Config.Server
                End Select
                c.Terminate()
            End If
            If Result IsNot Nothing Then
                lvAccounts.Items(i).SubItems(3).Text = Result
                Finished(i) = True
            End If
        Next
        If Not Busy Then tmrRefresh.Stop()
    End Sub

    Private Sub lvAccounts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvAccounts.SelectedIndexChanged
        If lvAccounts.SelectedIndices.Count = 0 Then Exit Sub
        Dim i As Integer = lvAccounts.SelectedIndices(0)
        If i < Clients.Count Then Clients(i).BringToFront()
    End Sub

    ''' <summary>Closes and drops the clients of the last refresh.</summary>
    Private Sub EndClients()
        tmrRefresh.Stop()
        For Each c As BnetClient In Clients
            c.Terminate()
            pnlClients.Controls.Remove(c)
            c.Dispose()
        Next
        Clients.Clear()
        HighStatus.Clear()
        Started.Clear()
        Finished.Clear()
    End Sub

    Private Sub frmRefresher_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        EndClients()
    End Sub
End Class
