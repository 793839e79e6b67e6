Imports Entelechy
Imports System.Reflection

' The main window's tab order, Help ▸ Chat and Profile ▸ History, on frmMain as the program starts it.
<Collection("Program")>
Public Class MainWindowTests

    Private Shared Function Profile(ByVal Id As Integer, ByVal Name As String) As String
        Return "<PROFILE ID=""" & Id & """ NAME=""" & Name & """><BNET><ACCOUNT><ACCOUNT>" & Name.ToLower & "</ACCOUNT></ACCOUNT>" &
               "<CONNECTION><PRODUCT SPAWN=""false"">STAR</PRODUCT><SERVER>127.0.0.1</SERVER></CONNECTION></BNET></PROFILE>"
    End Function

    Private Shared Function StartMain() As String
        Dim dir As String = NewAppData()
        File.WriteAllText(Path.Combine(dir, "Settings.xml"), "<SETTINGS><GENERAL/><PROFILES>" & Profile(0, "One") & Profile(1, "Two") & Profile(2, "Three") & "</PROFILES></SETTINGS>")
        StartupTests.QuietStart()
        Global.Entelechy.My.MyProject.Forms.frmMain.Show()
        Return dir
    End Function

    Private Shared ReadOnly Property Main As frmMain
        Get
            Return Global.Entelechy.My.MyProject.Forms.frmMain
        End Get
    End Property

    ''' <summary>A mouse button pressed and let go on the tab strip, as the user does it.</summary>
    Private Shared Sub Mouse(ByVal Button As MouseButtons, ByVal Down As Point, ByVal Up As Point)
        Dim strip As TabControl = Main.tbsProfiles
        For Each ev In {("OnMouseDown", Down), ("OnMouseMove", Up), ("OnMouseUp", Up)}
            GetType(Control).GetMethod(ev.Item1, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(strip, {New MouseEventArgs(Button, 1, ev.Item2.X, ev.Item2.Y, 0)})
        Next
    End Sub

    Private Shared Function Middle(ByVal Tab As Integer) As Point
        Dim r As Rectangle = Main.tbsProfiles.GetTabRect(Tab)
        Return New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Function

    <Fact>
    Public Sub TabDragChangesTheSavedOrderTheProfilesAndEachIndex()
        Dim dir As String = StartMain()
        Try
            Mouse(MouseButtons.Left, Middle(0), Middle(2))
            Dim tabs As TabPage() = Main.tbsProfiles.TabPages.Cast(Of TabPage).ToArray
            Assert.Equal({"Two", "Three", "One"}, tabs.Select(Function(t) t.Text).ToArray)
            Assert.Equal({0, 1, 2}, tabs.Select(Function(t) CType(t.Tag, BnetClient).Index).ToArray)
            Assert.Equal(tabs.Select(Function(t) CType(t.Tag, BnetClient).Config).ToArray, Enumerable.Range(0, 3).Select(Function(i) Main.myProfile(i)).ToArray)
            Dim saved = XElement.Load(Path.Combine(dir, "Settings.xml")).Descendants("PROFILE").OrderBy(Function(p) CInt(p.Attribute("ID").Value))
            Assert.Equal({"Two", "Three", "One"}, saved.Select(Function(p) p.Attribute("NAME").Value).ToArray)

            ' A right click beside the tabs opens nothing and throws nothing; a removed tab leaves the others' Index in step.
            Dim last As Rectangle = Main.tbsProfiles.GetTabRect(2)
            Mouse(MouseButtons.Right, New Point(last.Right + 40, last.Y + 5), New Point(last.Right + 40, last.Y + 5))
            Assert.Equal(-1, Main.selProfile)
            Main.RemoveProfile(0)
            Assert.Equal({1, 0}, {CType(Main.tbsProfiles.TabPages(1).Tag, BnetClient).Index, CType(Main.tbsProfiles.TabPages(0).Tag, BnetClient).Index})
            Assert.Same(CType(Main.tbsProfiles.TabPages(1).Tag, BnetClient).Config, Main.myProfile(1))
        Finally
            Main.Close()
        End Try
    End Sub

    ' Help ▸ Chat lists every command the server takes; a page past the last says so. The tabs show their tooltips.
    <Fact>
    Public Sub HelpChatListsEveryCommandAndTheTabsShowTheirTooltips()
        StartMain()
        Try
            Dim c As BnetClient = CType(Main.tbsProfiles.SelectedTab.Tag, BnetClient)
            Assert.True(WaitFor(Function() c.gChat.IsLoaded))
            Main.mnuHelpChat.PerformClick()
            For Each cmd As String In {"/join", "/w ", "/me ", "/whois", "/whoami", "/time", "/f add/remove/list name (/friends; a, r, l): the friends list", "/away", "/ignore", "/unignore"}
                Assert.Contains(cmd, ChatText(c.gChat))
            Next
            ShowHelp(c, 1)
            Assert.Contains("There is no help page 2", ChatText(c.gChat))
            Assert.True(Main.tbsProfiles.ShowToolTips)
            Assert.True(WaitFor(Function() Main.tbsProfiles.TabPages(0).ToolTipText = "Offline"))
        Finally
            Main.Close()
        End Try
    End Sub

    <Fact>
    Public Sub HistoryListsTheProfilesLogDaysAndShowsOne()
        Dim dir As String = StartMain()
        Dim logs As String = Path.Combine(dir, "Logs", "One")
        Directory.CreateDirectory(logs)
        File.WriteAllText(Path.Combine(logs, "2026-12-01.html"), "<html><body>" & vbLf & "  <table class=""chat"">" & vbLf & "   <tr><td>[10:00]</td><td>old day</td></tr>" & vbLf & "  </table>" & vbLf & "</body></html>")
        File.WriteAllText(Path.Combine(logs, "2026-12-03.html"), "<html><body>" & vbLf & "  <table class=""chat"">" & vbLf & "   <tr><td>[11:00]</td><td>&lt;bob&gt; hello</td></tr>" & vbLf & "  </table>" & vbLf & "</body></html>")
        Try
            Main.tbsProfiles.SelectedIndex = 0
            Main.mnuProfileHistory.PerformClick()
            Dim h As frmHistory = Global.Entelechy.My.MyProject.Forms.frmHistory
            Assert.Equal("One", h.cmbProfile.SelectedItem)
            Assert.Equal({"2026-12-03", "2026-12-01"}, h.lstDays.Items.Cast(Of String).ToArray)
            Assert.Equal("[11:00] <bob> hello", h.txtLog.Text)
            h.Close()
        Finally
            Main.Close()
        End Try
    End Sub

End Class

' Profile ▸ Refresher against the Battle.net stand-in.
<Collection("Program")>
Public Class RefresherTests
    Inherits StandInHost

    Public Sub New()
        MyBase.New(BnetClient.GameType.STAR, {"Starcraft.exe", "Storm.dll", "Battle.snp"}, "alice", "secret1")
    End Sub

    <Fact>
    Public Sub RefresherLogsEachListedAccountOnAndOffAndReportsIt()
        Dim f As New frmRefresher
        Try
            f.Show()
            For Each a In {("alice", "secret1", "127.0.0.1:" & Port), ("bob", "x", "127.0.0.1:1")}
                f.txtAccount.Text = a.Item1
                f.txtPassword.Text = a.Item2
                f.cmbGateway.Text = a.Item3
                f.cmdAdd.PerformClick()
            Next
            Dim saved As XElement = XElement.Load(Path.Combine(AppData, "Settings.xml"))
            Assert.Equal({"alice", "bob"}, saved.Descendants("USERNAME").Select(Function(x) x.Value).ToArray)
            ' The passwords are stored encrypted, as a profile's are.
            Assert.Empty(saved.Descendants("PASSWORD"))
            Assert.Equal("secret1", StoredPassword.Decrypt(saved.Descendants("PASSCRYPT").First.Value))
            f.cmdRefresh.PerformClick()
            Assert.True(WaitFor(Function() f.lvAccounts.Items.Cast(Of ListViewItem).All(Function(i) i.SubItems(3).Text.StartsWith("Refreshed") OrElse i.SubItems(3).Text.StartsWith("Failed")), 20000))
            Assert.StartsWith("Refreshed: logged on as alice", f.lvAccounts.Items(0).SubItems(3).Text)
            Assert.Equal("Failed: could not connect to 127.0.0.1:1", f.lvAccounts.Items(1).SubItems(3).Text)
            Assert.True(Logged("enter chat alice"))
            Dim alice As BnetClient = f.pnlClients.Controls.OfType(Of BnetClient).First(Function(c) c.Config.Account.Username = "alice")
            Assert.True(alice.Status <= 1)
            f.lvAccounts.Items(1).Selected = True
            f.cmdRemove.PerformClick()
            Assert.Equal({"alice"}, XElement.Load(Path.Combine(AppData, "Settings.xml")).Descendants("USERNAME").Select(Function(x) x.Value).ToArray)
            ' The remove read the list back, password included.
            f.cmdRefresh.PerformClick()
            Assert.True(WaitFor(Function() f.lvAccounts.Items(0).SubItems(3).Text.StartsWith("Refreshed"), 20000))
        Finally
            f.Close()
        End Try
    End Sub

End Class
