''' <summary>
''' The main chat's menus, as the whisper window has them: the user menu on a name in the chat view or in the user
''' list (insert name, whisper, /whois, friend, squelch, profile, chess), the chat-box menu (clear, timestamps, rich text,
''' UTF-8, emoticons, join/leave, each saved to the profile) and the link menu; a hovered name is picked in the user
''' list; a full channel is retried until joined or cancelled.
''' </summary>
Partial Public Class BnetClient

#Region " Chat Box "
    Private Sub gChat_HyperlinkClick(ByVal sender As Object, ByVal e As GeckoChat.LinkClickEventArgs) Handles gChat.HyperlinkClick
        txtSend.Focus()
        If e.Mouse.Button = MouseButtons.None Then
            WhisWin.OpenAddress(e.URL)
        ElseIf e.Mouse.Button = CType(2, MouseButtons) Then
            mnuAddress.Tag = e.URL
            mnuAddress.Show(gChat, e.Mouse.Location)
        End If
    End Sub

    Private Sub gChat_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles gChat.MouseUp
        txtSend.Focus()
        If e.Button = CType(2, MouseButtons) Then
            mnuTimeStamp.Checked = _Config.Display.TimeStampEnabled
            mnuRichText.Checked = _Config.Display.RichText
            mnuUTF8.Checked = _Config.UTF8
            mnuEmoticons.Checked = _Config.Display.Emoticons
            mnuJoinLeave.Checked = _Config.Display.JoinLeave
            mnuChatBox.Show(gChat, e.Location)
        End If
    End Sub

    Private Sub gChat_UserNameClick(ByVal sender As Object, ByVal e As GeckoChat.NameClickEventArgs) Handles gChat.UserNameClick
        txtSend.Focus()
        If e.Mouse.Button = CType(2, MouseButtons) Then
            ShowUserMenu(e.Account, gChat, e.Mouse.Location)
        Else
            gChat.SelectUser(e.Account)
        End If
    End Sub

    Private Sub gChat_UserNameHover(ByVal sender As Object, ByVal e As GeckoChat.NameClickEventArgs) Handles gChat.UserNameHover
        Dim Item As ListViewItem = lvUsers.Items(e.Account)
        If Item Is Nothing OrElse Item.Selected Then Exit Sub
        lvUsers.SelectedItems.Clear()
        Item.Selected = True
        Item.EnsureVisible()
    End Sub

    Private Sub txtSend_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles txtSend.MouseWheel
        gChat.ScrollTo(e.Delta)
    End Sub

    Private Sub lvUsers_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lvUsers.MouseUp
        If e.Button <> MouseButtons.Right Then Exit Sub
        Dim Item As ListViewItem = lvUsers.GetItemAt(e.X, e.Y)
        If Item IsNot Nothing Then ShowUserMenu(Item.Text, lvUsers, e.Location)
    End Sub
#End Region

#Region " User Menu "
    Private Sub ShowUserMenu(ByVal Account As String, ByVal Owner As Control, ByVal Location As Point)
        ' The account stays on the menu for the user-menu handlers.
        mnuUser.Tag = Account
        mnuFriend.Checked = IsFriend(Account)
        mnuSquelch.Checked = IsSquelchListed(Account)
        mnuUser.Show(Owner, Location)
    End Sub

    Private Sub mnuName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuName.Click
        txtSend.SelectionLength = 0
        txtSend.SelectedText = CStr(mnuUser.Tag)
    End Sub

    Private Sub mnuWhisper_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWhisper.Click
        txtSend.Text = "/w " & CStr(mnuUser.Tag) & " "
        txtSend.SelectionStart = txtSend.TextLength
        txtSend.Focus()
    End Sub

    Private Sub mnuWhois_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuWhois.Click
        SendMessage("/whois " & CStr(mnuUser.Tag))
    End Sub

    Private Sub mnuFriend_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFriend.Click
        SendMessage(If(mnuFriend.Checked, "/f r ", "/f a ") & CStr(mnuUser.Tag))
    End Sub

    Private Sub mnuSquelch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuSquelch.Click
        SetSquelch(CStr(mnuUser.Tag), Not mnuSquelch.Checked)
    End Sub

    Private Sub mnuProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuProfile.Click
        GetUIProfile(CStr(mnuUser.Tag), Nothing)
    End Sub

    Private Sub mnuChess_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuChess.Click
        StartChess(CStr(mnuUser.Tag))
    End Sub

    Private Function IsSquelchListed(ByVal User As String) As Boolean
        For Each s As String In _Config.SquelchList
            If String.Equals(s, User, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Squelches or lets go a user: the profile's list (saved), the server (/ignore, /unignore) and the user's lines in view.</summary>
    Private Sub SetSquelch(ByVal User As String, ByVal Squelch As Boolean)
        For i As Integer = _Config.SquelchList.Count - 1 To 0 Step -1
            If String.Equals(CStr(_Config.SquelchList(i)), User, StringComparison.OrdinalIgnoreCase) Then _Config.SquelchList.RemoveAt(i)
        Next
        If Squelch Then _Config.SquelchList.Add(User)
        SaveSettings(Index, _Config)
        SendMessage(If(Squelch, "/ignore ", "/unignore ") & User)
        gChat.HideMessages(User, Squelch)
    End Sub
#End Region

#Region " Advanced "
    Private Sub mnuClearChat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuClearChat.Click
        gChat.Clear()
    End Sub

    Private Sub mnuTimeStamp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuTimeStamp.Click
        _Config.Display.TimeStampEnabled = Not _Config.Display.TimeStampEnabled
        gChat.ToggleTimestamps(_Config.Display.TimeStampEnabled)
        SaveSettings(Index, _Config)
    End Sub

    Private Sub mnuRichText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRichText.Click
        _Config.Display.RichText = Not _Config.Display.RichText
        gChat.RichText = _Config.Display.RichText
        SaveSettings(Index, _Config)
    End Sub

    Private Sub mnuUTF8_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuUTF8.Click
        _Config.UTF8 = Not _Config.UTF8
        SaveSettings(Index, _Config)
    End Sub

    Private Sub mnuEmoticons_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEmoticons.Click
        _Config.Display.Emoticons = Not _Config.Display.Emoticons
        gChat.Emoticons = _Config.Display.Emoticons
        SaveSettings(Index, _Config)
    End Sub

    Private Sub mnuJoinLeave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuJoinLeave.Click
        _Config.Display.JoinLeave = Not _Config.Display.JoinLeave
        gChat.ToggleJoinLeave(_Config.Display.JoinLeave)
        SaveSettings(Index, _Config)
    End Sub
#End Region

#Region " Address Menu "
    Private Sub mnuOpenURL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuOpenURL.Click
        WhisWin.OpenAddress(CStr(mnuAddress.Tag))
    End Sub

    Private Sub mnuCopyURL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuCopyURL.Click
        Clipboard.SetText(CStr(mnuAddress.Tag))
    End Sub
#End Region

#Region " Channel full "
    Private WithEvents tmrJoinRetry As New Windows.Forms.Timer With {.Interval = 5000}
    Private JoinRetryChannel As String

    ''' <summary>CHANNELFULL: a line with [Cancel] (id FULL), and a join every 5 seconds until in or cancelled.</summary>
    Private Sub OnChannelFull(ByVal Channel As String)
        If Not tmrJoinRetry.Enabled Then gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The channel " & Channel & " is full.", "FULL")
        JoinRetryChannel = Channel
        gChat.UpdateProgress("FULL", "The channel " & Channel & " is full. Trying again every 5 seconds.")
        tmrJoinRetry.Start()
    End Sub

    Private Sub tmrJoinRetry_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrJoinRetry.Tick
        If Stream Is Nothing OrElse String.Equals(_Channel, JoinRetryChannel, StringComparison.OrdinalIgnoreCase) Then
            tmrJoinRetry.Stop()
            gChat.TerminateProgress("FULL")
            Exit Sub
        End If
        Dim j As New BNCSPacket(BNCS_JOINCHANNEL)
        j.InsertUInt32(2)
        j.InsertCString(JoinRetryChannel)
        Send(j)
    End Sub

    Private Sub gChat_EndJoinRetry() Handles gChat.EndJoinRetry
        tmrJoinRetry.Stop()
        gChat.TerminateProgress("FULL", "Stopped trying to join " & JoinRetryChannel & ".")
    End Sub
#End Region

End Class
