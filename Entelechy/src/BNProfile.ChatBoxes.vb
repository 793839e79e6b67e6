' Manages the profile control's record-tab layout and the chat boxes that display profile text.
' Each box is configured when it loads. A right-click on a box opens a shared menu and records the
' box in mnuChatBox.Tag. A hyperlink click either opens the address or stores it in mnuAddress.Tag
' for the address menu. The menu item handlers read those Tag values back, so a menu must be shown
' before its items can act on the right box or address.
Partial Public Class BNProfile
    Inherits System.Windows.Forms.UserControl

    Private Delegate Sub LoadAccountPacketCallback(bReadOnly As Boolean, pktRead As BNCSReader)
    Public Delegate Sub LoadAccountInfoCallback(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)

    Private Sub tabRecord_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tbsRecord.SelectedIndexChanged
        ' The layout changes only outside the loading state and only when a tab is selected; a tab
        ' name not listed below leaves the layout as it was.
        If Tag IsNot "Loading" And tbsRecord.SelectedTab IsNot Nothing Then
            Select Case tbsRecord.SelectedTab.Name
                Case "tabSTAR", "tabSEXP", "tabJSTR", "tabSSHR"
                    ' Every listed tab fixes column 1 at 283 pixels and turns docking off so the
                    ' explicit Size takes effect; the groups differ only in height (227, 228 or
                    ' 276).
                    pnlInfo.ColumnStyles(0).Width = 100
                    pnlInfo.ColumnStyles(1).SizeType = SizeType.Absolute
                    pnlInfo.ColumnStyles(1).Width = 283
                    tbsRecord.Dock = DockStyle.None
                    tbsRecord.Size = New Size(277, 227)
                Case "tabW2BN"
                    pnlInfo.ColumnStyles(0).Width = 100
                    pnlInfo.ColumnStyles(1).SizeType = SizeType.Absolute
                    pnlInfo.ColumnStyles(1).Width = 283
                    tbsRecord.Dock = DockStyle.None
                    tbsRecord.Size = New Size(277, 228)
                Case "tabW2BNIRON"
                    pnlInfo.ColumnStyles(0).Width = 100
                    pnlInfo.ColumnStyles(1).SizeType = SizeType.Absolute
                    pnlInfo.ColumnStyles(1).Width = 283
                    tbsRecord.Dock = DockStyle.None
                    tbsRecord.Size = New Size(277, 276)
            End Select
        End If
    End Sub

    'Gecko Box Event Handlers
    Private Sub gwBox_HyperlinkClick(sender As Object, e As GeckoChat.LinkClickEventArgs) Handles gwLocation.HyperlinkClick, gwSex.HyperlinkClick, gwAge.HyperlinkClick, gwDescription.HyperlinkClick
        Dim gb As GeckoChat = sender
        ' A rejected address is thrown as an exception so that it and a failing OpenShell end in
        ' the same error dialog.
        If e.Mouse.Button = Windows.Forms.MouseButtons.None Then   'Normal open
            Try
                If Not IsExternalAddress(e.URL) Then Throw New InvalidOperationException(e.URL)
                OpenShell(e.URL)
            Catch ex As Exception
                Using mb As New MessageFrame
                    mb.MsgBox(Me, ResString(My.Resources.ADDRESS_UNABLE_TO_HANDLE, e.URL), MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
                End Using
            End Try
        ElseIf e.Mouse.Button = CType(2, MouseButtons) Then   'Show address context menu (the chat view passes the raw button value, 2 = right)
            ' The address menu's items read the URL back from this Tag, so it must be set before
            ' the menu is shown.
            mnuAddress.Tag = e.URL
            mnuAddress.Show(gb, e.Mouse.Location)
        End If
    End Sub

    Private Sub gwBox_Load(sender As Object, e As EventArgs) Handles gwLocation.Load, gwSex.Load, gwAge.Load, gwDescription.Load
        Dim gwBox As GeckoChat = sender

        ' Profile boxes show no timestamps or join and leave lines; rich text and emoticons start
        ' on, and each box can toggle them from its context menu.
        gwBox.TimeStampFormat = ""
        gwBox.ToggleTimestamps(False)
        gwBox.ToggleJoinLeave(False)
        gwBox.MaxLines = 800
        gwBox.Emoticons = True
        gwBox.RichText = True
    End Sub

    Private Sub gwBox_MouseUp(sender As Object, e As MouseEventArgs) Handles gwSex.MouseUp, gwAge.MouseUp, gwDescription.MouseUp, gwLocation.MouseUp
        Dim gwBox As GeckoChat = sender
        If e.Button = CType(2, MouseButtons) Then
            ' The checks are synced to this box's current settings before the menu appears. Hidden
            ' boxes get no menu, so their Tag entry is never recorded.
            mnuRichText.Checked = gwBox.RichText
            mnuEmoticons.Checked = gwBox.Emoticons
            If gwBox.Visible Then
                mnuChatBox.Tag = gwBox
                mnuChatBox.Show(gwBox, e.Location)
            End If
        End If
    End Sub

    'Context Menuitem Subs
    Private Sub mnuCopyURL_Click(sender As Object, e As EventArgs) Handles mnuCopyURL.Click
        Clipboard.SetText(mnuAddress.Tag)
    End Sub

    Private Sub mnuOpenURL_Click(sender As Object, e As EventArgs) Handles mnuOpenURL.Click
        Dim url As String = CStr(mnuAddress.Tag)
        ' The stored address is checked again, and anything rejected gets the same error dialog as
        ' a direct click.
        If IsExternalAddress(url) Then
            OpenShell(url)
        Else
            Using mb As New MessageFrame
                mb.MsgBox(Me, ResString(My.Resources.ADDRESS_UNABLE_TO_HANDLE, url), MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub

    Private Shared Function IsExternalAddress(url As String) As Boolean
        Dim address As Uri = Nothing
        ' Only absolute http and https URIs that are not file paths or UNC shares pass. "C:\x" parses as a file
        ' URI and is rejected, and relative text fails TryCreate.
        Return Uri.TryCreate(url, UriKind.Absolute, address) AndAlso Not address.IsFile AndAlso Not address.IsUnc AndAlso
            (address.Scheme = Uri.UriSchemeHttp OrElse address.Scheme = Uri.UriSchemeHttps)
    End Function

    Private Sub mnuRichText_Click(sender As Object, e As EventArgs) Handles mnuRichText.Click
        ' The check is flipped first and then copied to the box recorded by the MouseUp handler,
        ' so the menu and the box always agree.
        mnuRichText.Checked = Not mnuRichText.Checked
        Dim chatbox As GeckoChat = mnuChatBox.Tag
        chatbox.RichText = mnuRichText.Checked
    End Sub

    Private Sub mnuEmoticons_Click(sender As Object, e As EventArgs) Handles mnuEmoticons.Click
        ' The emoticon toggle follows the same flip-then-apply order as the rich-text item.
        mnuEmoticons.Checked = Not mnuEmoticons.Checked
        Dim chatbox As GeckoChat = mnuChatBox.Tag
        chatbox.Emoticons = mnuEmoticons.Checked
    End Sub

End Class
