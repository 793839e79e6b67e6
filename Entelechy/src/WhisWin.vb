''' <summary>
''' Runs a whisper conversation with one account, whose name is kept in Me.Tag; every action goes
''' through the BnetClient at Parent.Tag(0), so the form must sit in a parent whose Tag holds that
''' client before any handler runs. Typed text goes out as a "/w" command, and the gWhisper view
''' raises link, name and mouse events that open context menus. Each menu keeps its target (account
''' or URL) in its own Tag for the item handlers to read. Display toggles flip the shared Config,
''' apply the new value to the views, then save settings under the client's Index.
''' </summary>
Public Class WhisWin
    Public ToBottomAfterResize As Boolean
#Region " Text "
    Private Sub txtSend_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSend.KeyDown
        ' Uses the parameterless ToggleTimestamps, which leaves Config.Display.TimeStampEnabled
        ' unchanged, unlike the menu handler below.
        If e.KeyCode = Keys.F2 Then
            gWhisper.ToggleTimestamps()
        End If
    End Sub

    Private Sub txtSend_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSend.KeyPress
        ' Enter goes through the button so both paths share one send routine; marking it handled
        ' keeps the carriage return out of the box.
        If e.KeyChar = (ControlChars.Cr) Then
            cmdSend.PerformClick()
            e.Handled = True
        End If
    End Sub

    Private Sub cmdSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        ' Empty input sends nothing, but the text is not trimmed, so whitespace alone is still
        ' sent.
        If Not String.IsNullOrEmpty(txtSend.Text) Then
            ' For Tag "Bob" and text "hi" the command becomes "/w Bob hi".
            CType(Me.Parent.Tag(0), BnetClient).SendMessage("/w " & Me.Tag & " " & txtSend.Text)
            txtSend.Text = String.Empty
        End If
    End Sub
#End Region

#Region " Chat Box "
    Private Sub gWhisper_HyperlinkClick(ByVal sender As Object, ByVal e As Entelechy.GeckoChat.LinkClickEventArgs) Handles gWhisper.HyperlinkClick
        txtSend.Focus()
        ' A link event with no mouse button opens the address at once; button value 2 opens the
        ' address menu instead.
        If e.Mouse.Button = MouseButtons.None Then
            OpenAddress(e.URL)
        ElseIf e.Mouse.Button = CType(2, MouseButtons) Then
            ' The URL is parked in the menu's Tag so mnuOpenURL and mnuCopyURL can read it after
            ' the click.
            mnuAddress.Tag = e.URL
            mnuAddress.Show(gWhisper, e.Mouse.Location)
        End If
    End Sub

    Private Sub gWhisper_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles gWhisper.Load
        ' Display settings come from the owning client's Config, and font and back colour from its
        ' main input box, so this window matches the main chat.
        gWhisper.TimeStampFormat = CType(Me.Parent.Tag(0), BnetClient).Config.Display.TimeStamp
        gWhisper.Emoticons = CType(Me.Parent.Tag(0), BnetClient).Config.Display.Emoticons
        gWhisper.ToggleTimestamps(CType(Me.Parent.Tag(0), BnetClient).Config.Display.TimeStampEnabled)
        gWhisper.RichText = CType(Me.Parent.Tag(0), BnetClient).Config.Display.RichText
        gWhisper.SetCSS(CType(Me.Parent.Tag(0), BnetClient).Config.Display.UI.CustomCSS)
        Me.Font = CType(Me.Parent.Tag(0), BnetClient).txtSend.Font
        txtSend.BackColor = CType(Me.Parent.Tag(0), BnetClient).txtSend.BackColor
    End Sub

    Private Sub gWhisper_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles gWhisper.MouseUp
        txtSend.Focus()

        ' The check marks are refreshed from Config each time the menu opens, so they show changes
        ' made by other handlers.
        If e.Button = CType(2, MouseButtons) Then
            mnuTimeStamp.Checked = CType(Me.Parent.Tag(0), BnetClient).Config.Display.TimeStampEnabled
            mnuRichText.Checked = CType(Me.Parent.Tag(0), BnetClient).Config.Display.RichText
            mnuEmoticons.Checked = CType(Me.Parent.Tag(0), BnetClient).Config.Display.Emoticons
            mnuUTF8.Checked = CType(Me.Parent.Tag(0), BnetClient).Config.UTF8

            mnuChatBox.Show(Me.gWhisper, e.Location)
        End If
    End Sub

    Private Sub gWhisper_UserNameClick(ByVal sender As Object, ByVal e As GeckoChat.NameClickEventArgs) Handles gWhisper.UserNameClick
        txtSend.Focus()

        If e.Mouse.Button = CType(2, MouseButtons) Then
            ' The account is stored for the User Menu handlers, which all read mnuUser.Tag.
            mnuUser.Tag = e.Account
            ' This check state decides later whether mnuFriend adds or removes the account.
            mnuFriend.Checked = CType(Me.Parent.Tag(0), BnetClient).IsFriend(e.Account)
            mnuUser.Show(gWhisper, e.Mouse.Location)
        End If
    End Sub

    Private Sub txtSend_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSend.MouseWheel
        ' Passes the raw wheel delta so scrolling over the input box moves the chat view.
        gWhisper.ScrollTo(e.Delta)
    End Sub
#End Region

#Region " User Menu "
    Private Sub mnuName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuName.Click
        ' Zero selection length makes the name insert at the caret instead of replacing selected
        ' text.
        txtSend.SelectionLength = 0
        txtSend.SelectedText = mnuUser.Tag
    End Sub

    Private Sub mnuInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInfo.Click
        CType(Me.Parent.Tag(0), BnetClient).SendMessage("/info " & mnuUser.Tag)
    End Sub

    Private Sub mnuWhois_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWhois.Click
        CType(Me.Parent.Tag(0), BnetClient).SendMessage("/whois " & mnuUser.Tag)
    End Sub

    Private Sub mnuFriend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuFriend.Click
        ' Checked was set from IsFriend when the menu opened: a friend gets "/f r", anyone else
        ' "/f a".
        If mnuFriend.Checked Then
            CType(Me.Parent.Tag(0), BnetClient).SendMessage("/f r " & mnuUser.Tag)
        Else
            CType(Me.Parent.Tag(0), BnetClient).SendMessage("/f a " & mnuUser.Tag)
        End If
    End Sub

    Private Sub mnuProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuProfile.Click
        CType(Me.Parent.Tag(0), BnetClient).GetUIProfile(CStr(mnuUser.Tag), Nothing)
    End Sub

    Private Sub mnuChess_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuChess.Click
        CType(Me.Parent.Tag(0), BnetClient).StartChess(CStr(mnuUser.Tag))
    End Sub
#End Region

#Region " Advanced "
    Private Sub ClearChatToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClearChat.Click
        gWhisper.Clear()
    End Sub

    Private Sub TimestampToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTimeStamp.Click
        ' Config is flipped first so the view and the saved settings both receive the new value.
        CType(Me.Parent.Tag(0), BnetClient).Config.Display.TimeStampEnabled = Not CType(Me.Parent.Tag(0), BnetClient).Config.Display.TimeStampEnabled
        gWhisper.ToggleTimestamps(CType(Me.Parent.Tag(0), BnetClient).Config.Display.TimeStampEnabled)
        SaveSettings(CType(Me.Parent.Tag(0), BnetClient).Index, CType(Me.Parent.Tag(0), BnetClient).Config)
    End Sub

    Private Sub RichTextToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRichText.Click
        CType(Me.Parent.Tag(0), BnetClient).Config.Display.RichText = Not CType(Me.Parent.Tag(0), BnetClient).Config.Display.RichText
        ' The value is pushed to the main chat's gChat as well as to this view, because both share
        ' the client's Config.
        CType(Me.Parent.Tag(0), BnetClient).gChat.RichText = CType(Me.Parent.Tag(0), BnetClient).Config.Display.RichText
        gWhisper.RichText = CType(Me.Parent.Tag(0), BnetClient).Config.Display.RichText
        SaveSettings(CType(Me.Parent.Tag(0), BnetClient).Index, CType(Me.Parent.Tag(0), BnetClient).Config)
    End Sub

    Private Sub EmoticonsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEmoticons.Click
        CType(Me.Parent.Tag(0), BnetClient).Config.Display.Emoticons = Not CType(Me.Parent.Tag(0), BnetClient).Config.Display.Emoticons
        CType(Me.Parent.Tag(0), BnetClient).gChat.Emoticons = CType(Me.Parent.Tag(0), BnetClient).Config.Display.Emoticons
        gWhisper.Emoticons = CType(Me.Parent.Tag(0), BnetClient).Config.Display.Emoticons
        SaveSettings(CType(Me.Parent.Tag(0), BnetClient).Index, CType(Me.Parent.Tag(0), BnetClient).Config)
    End Sub

    Private Sub mnuUTF8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUTF8.Click
        ' Only stored and saved; neither chat view is changed here.
        CType(Me.Parent.Tag(0), BnetClient).Config.UTF8 = Not CType(Me.Parent.Tag(0), BnetClient).Config.UTF8
        SaveSettings(CType(Me.Parent.Tag(0), BnetClient).Index, CType(Me.Parent.Tag(0), BnetClient).Config)
    End Sub
#End Region

#Region " Address Menu "
    Private Sub mnuOpenURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuOpenURL.Click
        OpenAddress(CStr(mnuAddress.Tag))
    End Sub

    Friend Shared Sub OpenAddress(ByVal address As String)
        If String.IsNullOrEmpty(address) Then Return
        Dim target As Uri = Nothing
        If Not Uri.TryCreate(address, UriKind.Absolute, target) Then
            Uri.TryCreate(Uri.UriSchemeHttp & Uri.SchemeDelimiter & address, UriKind.Absolute, target)
        End If
        If target IsNot Nothing AndAlso (target.Scheme = Uri.UriSchemeHttp OrElse target.Scheme = Uri.UriSchemeHttps) Then
            OpenShell(target.AbsoluteUri)
        End If
    End Sub

    Private Sub mnuCopyURL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCopyURL.Click
        ' Copies the stored text as-is, without the scheme handling done by OpenAddress.
        Clipboard.SetText(mnuAddress.Tag)
    End Sub
#End Region

End Class
