' Handles the proxy, idle-message, profile-name, expansion-key and CSS-background controls of the
' account options form, copying each edit into the profile at cmbProfile.SelectedIndex in Profiles
' whenever SaveValues is True. The four proxy IP boxes work together as one dotted address: a
' shared KeyDown handler spreads pasted text across them, moves focus between boxes and blocks
' unwanted keys, and a shared TextChanged handler rebuilds the address through StrToIP. The idle
' checkboxes enable or disable the controls that depend on them and, when saving, re-run the
' related handlers so the stored profile matches the screen. A timer refreshes preview labels by
' filling the idle templates with live or sample values. The CSS option handlers rewrite the body
' background styles in txtCSS, but only while tabCSS.Tag is empty and the form is visible.
Partial Public Class frmAccountOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by all four octet boxes, so sender is whichever box has focus; it is used late-bound
    ''' (sender.Text, sender.Name, sender.MaxLength), so the Name strings below must match the
    ''' designer names exactly. Whenever a key is kept out of the box, both Handled and
    ''' SuppressKeyPress are set so no character is inserted.
    ''' </summary>
    Private Sub txtProxyIP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProxyIP1.KeyDown, txtProxyIP2.KeyDown, txtProxyIP3.KeyDown, txtProxyIP4.KeyDown

        ' Ctrl+V is intercepted so that a whole address pasted into any box is split over all four
        ' boxes instead of landing in one of them.
        If e.KeyValue = Keys.V And e.Control = True Then
            If Len(Clipboard.GetText) > 0 Then
                Dim cliptext As String = Clipboard.GetText
                If Split(cliptext, ".").Length = 4 Then

                    Dim clipparts As String() = Split(cliptext, ".")
                    ' Each part has CR and LF removed and goes through Val, which reads leading
                    ' digits and gives 0 when there are none, so '192' stays '192' and 'abc'
                    ' becomes '0'.
                    Me.txtProxyIP1.Text = Val(clipparts(0).Trim.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)).ToString.Trim
                    Me.txtProxyIP2.Text = Val(clipparts(1).Trim.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)).ToString.Trim
                    Me.txtProxyIP3.Text = Val(clipparts(2).Trim.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)).ToString.Trim

                    ' A port may follow the last octet after a colon: '1:8080' puts '1' in the
                    ' fourth box and 8080 into cmbProxyPort, which raises
                    ' cmbProxyPort_ValueChanged when the value changes.
                    If InStr(clipparts(3), ":") > 0 Then
                        Me.txtProxyIP4.Text = Val(Split(clipparts(3), ":")(0).Trim.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)).ToString.Trim
                        Me.cmbProxyPort.Value = CDec(Val(Split(clipparts(3), ":")(1).Trim.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)).ToString.Trim)
                    Else
                        Me.txtProxyIP4.Text = Val(clipparts(3).Trim.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty)).ToString.Trim
                    End If
                    e.Handled = True
                    e.SuppressKeyPress = True
                Else
                    ' Text that is not a four-part address replaces the content of the box that
                    ' had focus, as-is; the key is still suppressed so the default paste does not
                    ' also run.
                    sender.text = cliptext
                    e.Handled = True
                    e.SuppressKeyPress = True
                End If
            End If
        ElseIf e.KeyValue >= Keys.D0 And e.KeyValue <= Keys.D9 Then
            ' A digit typed into a box that already holds MaxLength characters, with nothing
            ' selected, is forwarded: focus moves to the next box, SendKeys replays the digit
            ' there, and the original key is suppressed. The fourth box beeps instead.
            ' Chr(e.KeyValue) works because the D0 to D9 key codes equal the character codes of
            ' '0' to '9', e.g. D7 is 55, which is '7'.
            If sender.Text.Length = sender.MaxLength And sender.SelectionLength = 0 Then
                Select Case sender.Name
                    Case "txtProxyIP1"
                        Me.txtProxyIP2.Focus()
                        SendKeys.Send(Chr(e.KeyValue))
                    Case "txtProxyIP2"
                        Me.txtProxyIP3.Focus()
                        SendKeys.Send(Chr(e.KeyValue))
                    Case "txtProxyIP3"
                        Me.txtProxyIP4.Focus()
                        SendKeys.Send(Chr(e.KeyValue))
                    Case "txtProxyIP4"
                        Beep()
                End Select
                e.SuppressKeyPress = True
                e.Handled = True
            End If

        ElseIf e.KeyCode = Keys.Back Or e.KeyCode = Keys.Delete Or (e.KeyCode = Keys.X And e.Control = True) Or (e.KeyCode = Keys.C And e.Control = True) Or e.KeyCode = Keys.Home Or e.KeyCode = Keys.End Or e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Tab Then
            ' Editing, copy, cut, navigation and Tab keys reach the box unchanged; the one extra
            ' step is Backspace in an empty box, which moves to the previous box so deleting can
            ' continue across octets, and which only beeps in the first box.
            If e.KeyCode = Keys.Back And String.IsNullOrEmpty(sender.text) Then
                Select Case sender.Name
                    Case "txtProxyIP1"
                        Beep()
                        e.SuppressKeyPress = True
                        e.Handled = True
                    Case "txtProxyIP2"
                        Me.txtProxyIP1.Focus()
                        ' Putting the caret after the last character with no selection means
                        ' further Backspaces remove that box's digits from the end.
                        Me.txtProxyIP1.SelectionStart = Me.txtProxyIP1.Text.Length
                        Me.txtProxyIP1.SelectionLength = 0
                    Case "txtProxyIP3"
                        Me.txtProxyIP2.Focus()
                        Me.txtProxyIP2.SelectionStart = Me.txtProxyIP2.Text.Length
                        Me.txtProxyIP2.SelectionLength = 0
                    Case "txtProxyIP4"
                        Me.txtProxyIP3.Focus()
                        Me.txtProxyIP3.SelectionStart = Me.txtProxyIP3.Text.Length
                        Me.txtProxyIP3.SelectionLength = 0
                End Select
            End If

        ElseIf e.KeyCode = Keys.OemPeriod Then
            ' A period moves focus to the next octet box instead of being inserted, which keeps
            ' the boxes digits-only; the period is suppressed in all four boxes.
            Select Case sender.Name
                Case "txtProxyIP1"
                    Me.txtProxyIP2.Focus()
                Case "txtProxyIP2"
                    Me.txtProxyIP3.Focus()
                Case "txtProxyIP3"
                    Me.txtProxyIP4.Focus()
                Case "txtProxyIP4"
                    Beep()
            End Select
            e.Handled = True
            e.SuppressKeyPress = True
        Else
            ' suppress any other key
            e.SuppressKeyPress = True
            ' This also catches letters and keypad digits, because only the D0 to D9 codes and
            ' OemPeriod are accepted above.
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' On the first box, Ctrl+V is marked handled on KeyUp too; the paste itself is carried out by
    ''' the shared KeyDown handler.
    ''' </summary>
    Private Sub txtProxyIP1_KeyUp(ByVal sender As System.Object, ByVal e As KeyEventArgs) Handles txtProxyIP1.KeyUp
        If e.Control = True And e.KeyCode = Keys.V Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' Any octet edit rebuilds the dotted string from all four boxes, empty ones included, so each
    ''' keystroke stores an address built from the current contents, e.g. '10...' when only the
    ''' first box is filled.
    ''' </summary>
    Private Sub txtProxyIP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProxyIP1.TextChanged, txtProxyIP2.TextChanged, txtProxyIP3.TextChanged, txtProxyIP4.TextChanged
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.IP = StrToIP(Me.txtProxyIP1.Text & "." & Me.txtProxyIP2.Text & "." & Me.txtProxyIP3.Text & "." & Me.txtProxyIP4.Text)
    End Sub

    ''' <summary>
    ''' Idling on song change replaces the fixed interval, so the idle-time controls are disabled
    ''' while this is checked. chkIdle_CheckedChanged calls this handler again to write the current
    ''' state into the profile.
    ''' </summary>
    Private Sub chkIdleSongChange_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIdleSongChange.CheckedChanged
        If Me.chkIdleSongChange.Checked Then
            If SaveValues Then Profiles(cmbProfile.SelectedIndex).Idle.IdleOnSong = True
            Me.lblIdleTime.Enabled = False
            Me.cmbIdleTime.Enabled = False
            Me.lblIdleTimeMin.Enabled = False
        Else
            If SaveValues Then Profiles(cmbProfile.SelectedIndex).Idle.IdleOnSong = False
            Me.lblIdleTime.Enabled = True
            Me.cmbIdleTime.Enabled = True
            Me.lblIdleTimeMin.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Turns the whole idle group on or off; when on, the time controls follow the same rule as
    ''' chkIdleSongChange_CheckedChanged and stay disabled while song-change idling is checked.
    ''' </summary>
    Private Sub chkIdle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkIdle.CheckedChanged
        If chkIdle.Checked Then
            chkIdleSongChange.Enabled = True
            lblIdleTime.Enabled = Not chkIdleSongChange.Checked
            cmbIdleTime.Enabled = Not chkIdleSongChange.Checked
            lblIdleTimeMin.Enabled = Not chkIdleSongChange.Checked
            optIdleText.Enabled = True
            txtIdleText.Enabled = True
            lblIdleText.Enabled = True
            optIdleSong.Enabled = True
            lblIdleSong.Enabled = True
            optIdleVer.Enabled = True
            lblIdleVer.Enabled = True
            optIdleUptime.Enabled = True
            lblIdleUptime.Enabled = True
            lstVars.Enabled = True
            lstVars2.Enabled = True
            ' When saving, the song-change handler and the click handler for the checked idle
            ' option are re-run so the profile's song flag and idle type are written from the
            ' current screen; if none of text, version or song is checked, the uptime option is
            ' passed.
            If SaveValues Then
                Profiles(cmbProfile.SelectedIndex).Idle.IdleOn = True
                chkIdleSongChange_CheckedChanged(sender, e)
                If optIdleText.Checked Then
                    optIdle_Click(optIdleText, e)
                ElseIf optIdleVer.Checked Then
                    optIdle_Click(optIdleVer, e)
                ElseIf optIdleSong.Checked Then
                    optIdle_Click(optIdleSong, e)
                Else
                    optIdle_Click(optIdleUptime, e)
                End If
            End If
        Else
            chkIdleSongChange.Enabled = False
            lblIdleTime.Enabled = False
            cmbIdleTime.Enabled = False
            lblIdleTimeMin.Enabled = False
            optIdleText.Enabled = False
            txtIdleText.Enabled = False
            lblIdleText.Enabled = False
            optIdleSong.Enabled = False
            lblIdleSong.Enabled = False
            optIdleVer.Enabled = False
            lblIdleVer.Enabled = False
            optIdleUptime.Enabled = False
            lblIdleUptime.Enabled = False
            lstVars.Enabled = False
            lstVars2.Enabled = False
            If SaveValues Then Profiles(cmbProfile.SelectedIndex).Idle.IdleOn = False
        End If
    End Sub

    Private Sub txtIdleText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIdleText.TextChanged
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Idle.IdleText = txtIdleText.Text
    End Sub

    Private Sub cmbIdleTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbIdleTime.ValueChanged
        ' CUShort rounds the control's decimal value to a whole number and needs it to fit 0 to
        ' 65535.
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Idle.IdleTime = CUShort(cmbIdleTime.Value)
    End Sub

    Private Sub cmdPassToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPassToggle.Click
        ' Flips between masked and visible password text on each click.
        Me.txtPassword.UseSystemPasswordChar = Not Me.txtPassword.UseSystemPasswordChar
    End Sub

    ''' <summary>
    ''' Builds a preview for each idle type from the current form values. Each label has its own
    ''' Try, so a failing format or song lookup shows '&lt;Error&gt;' and the message on that label
    ''' alone while the other previews still update.
    ''' </summary>
    Private Sub tmrIdleExample_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrIdleExample.Tick
        Try
            Me.lblIdleVer.Text = ResString(My.Resources.ACCOUNTOPTIONS_IDLE_VER, txtAccount.Text, Version)
        Catch ex As Exception
            Me.lblIdleVer.Text = "<Error> " & ex.Message
        End Try
        Try
            ' Uptime comes from Environment.TickCount, the milliseconds since the system started,
            ' and from its difference from StartTime; '15s' is a fixed sample value for the
            ' preview.
            Me.lblIdleUptime.Text = ResString(My.Resources.ACCOUNTOPTIONS_IDLE_UPTIME, txtAccount.Text, ConvertTime(System.Environment.TickCount, True), ConvertTime(CULng(System.Environment.TickCount) - StartTime, True), "15s")
        Catch ex As Exception
            Me.lblIdleUptime.Text = "<Error> " & ex.Message
        End Try
        Try
            Me.lblIdleSong.Text = ResString(My.Resources.ACCOUNTOPTIONS_IDLE_SONG, txtAccount.Text, MPControls.GetSong)
        Catch ex As Exception
            Me.lblIdleSong.Text = "<Error> " & ex.Message
        End Try
        Try
            If Me.txtIdleText.Text.Length > 0 Then
                Dim IdleText As String = String.Empty
                Dim IdleEmote As Boolean = False
                ' Text starting with '/me ' or '/emote ' in any letter case is previewed as an
                ' emote with the prefix removed, e.g. '/ME waves' becomes 'waves'.
                If Me.txtIdleText.Text.Length >= 4 AndAlso Me.txtIdleText.Text.Substring(0, 4).ToLower = "/me " Then IdleEmote = True
                If Me.txtIdleText.Text.Length >= 7 AndAlso Me.txtIdleText.Text.Substring(0, 7).ToLower = "/emote " Then IdleEmote = True

                If IdleEmote Then
                    If Me.txtIdleText.Text.Substring(0, 4).ToLower = "/me " Then
                        IdleText = Me.txtIdleText.Text.Substring(4)
                    ElseIf Me.txtIdleText.Text.Substring(0, 7).ToLower = "/emote " Then
                        IdleText = Me.txtIdleText.Text.Substring(7)
                    Else : IdleText = Me.txtIdleText.Text
                    End If
                Else
                    IdleText = Me.txtIdleText.Text
                End If

                Dim QuoteTWO, QuoteTXT As String
                ' A quote comes from Quotes.txt in AppData, split into lines on CRLF; a new index
                ' is drawn as Int(Rnd() * QuoteSplit.Length), which gives 0 to 4 for five lines.
                ' Without the file, the resource message is used instead.
                If My.Computer.FileSystem.FileExists(AppData & "\Quotes.txt") Then
                    QuoteTXT = My.Computer.FileSystem.ReadAllText(AppData & "\Quotes.txt")
                    Dim QuoteSplit As String() = Split(QuoteTXT, vbCrLf)
                    If ez = 0 Then ez = Int(Rnd() * QuoteSplit.Length)
                    QuoteTWO = QuoteSplit(ez)
                Else
                    QuoteTWO = My.Resources.ERR_QUOTES_NONE
                End If
                ' Placeholders are filled in this order, with live values where the form has them
                ' (%1, %b, %c, %s, %t, %u) and fixed samples otherwise (%l, %o, %p, %r). Each
                ' Replace works on the previous result, so a value that itself contains a later
                ' placeholder, such as a quote holding '%s', is expanded again.
                IdleText = Replace(IdleText, "%1", txtAccount.Text)
                IdleText = Replace(IdleText, "%a", My.Resources.INFO_AWAY_AVAILABLE)
                IdleText = Replace(IdleText, "%b", Functions.ConvertTime(CULng(System.Environment.TickCount) - StartTime, True))
                ' An empty home channel shows a fixed label instead of a blank.
                IdleText = Replace(IdleText, "%c", IIf(Me.txtHomeChannel.Text = String.Empty, "Default Home Channel", Me.txtHomeChannel.Text))
                ' Month/day/year, built without zero padding.
                IdleText = Replace(IdleText, "%d", Now.Month & "/" & Now.Day & "/" & Now.Year)
                IdleText = Replace(IdleText, "%l", "1d 1h 1m 1s")
                IdleText = Replace(IdleText, "%o", "15s")
                IdleText = Replace(IdleText, "%p", "223ms")
                IdleText = Replace(IdleText, "%q", QuoteTWO)
                IdleText = Replace(IdleText, "%r", "Elegia")
                IdleText = Replace(IdleText, "%s", Functions.MPControls.GetSong())
                ' txtTimeStamp is used as a custom format string; if that format is invalid, the
                ' exception is caught below and shown on lblIdleText.
                IdleText = Replace(IdleText, "%t", TimeOfDay.ToString(Me.txtTimeStamp.Text))
                IdleText = Replace(IdleText, "%u", Functions.ConvertTime(System.Environment.TickCount, True))
                IdleText = Replace(IdleText, "%v", "Entelechy " & Version)

                ' Emotes and plain messages are previewed through different resource templates.
                If IdleEmote Then
                    Me.lblIdleText.Text = ResString(My.Resources.ACCOUNTOPTIONS_IDLE_TEXT_EMOTE, txtAccount.Text, IdleText)
                Else
                    Me.lblIdleText.Text = ResString(My.Resources.ACCOUNTOPTIONS_IDLE_TEXT, txtAccount.Text, IdleText)
                End If
            Else
                ' An empty idle text previews with '...?' in place of a message.
                Me.lblIdleText.Text = ResString(My.Resources.ACCOUNTOPTIONS_IDLE_TEXT, txtAccount.Text, "...?")
            End If
        Catch ex As Exception
            Me.lblIdleText.Text = "<Error> " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Renames the matching entry in cmbProfile in place, at the same index, so the combo list
    ''' stays aligned with Profiles. Tag holds 'Changing...' only while that item is replaced and
    ''' returns to Nothing afterwards.
    ''' </summary>
    Private Sub txtProfile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProfile.TextChanged
        If SaveValues Then
            Profiles(cmbProfile.SelectedIndex).Account.ProfileName = txtProfile.Text
            cmbProfile.Tag = "Changing..."
            cmbProfile.Items(cmbProfile.SelectedIndex) = Profiles(cmbProfile.SelectedIndex).Account.ProfileName
            cmbProfile.Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' When checked, the name is generated and the box is locked: username, '@', then either the
    ''' first two characters of Server for products GameIsBN2 accepts, or the BNServerNames gateway
    ''' name, or the raw Server when GetGateways is Nothing. For example, Username 'user' with
    ''' Server 'xyz' gives 'user@xy' in the first case.
    ''' </summary>
    Private Sub chkProfileName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkProfileName.CheckedChanged
        If chkProfileName.Checked Then
            Me.txtProfile.Enabled = False
            If GameIsBN2(Profiles(cmbProfile.SelectedIndex).Account.Client.Product) Then
                txtProfile.Text = Profiles(cmbProfile.SelectedIndex).Account.Username & "@" & Profiles(cmbProfile.SelectedIndex).Server.Substring(0, 2)
            Else
                If BNServerNames.GetGateways Is Nothing Then
                    txtProfile.Text = Profiles(cmbProfile.SelectedIndex).Account.Username & "@" & Profiles(cmbProfile.SelectedIndex).Server
                Else
                    ' The second argument is True only for WAR3 and W3XP products.
                    txtProfile.Text = Profiles(cmbProfile.SelectedIndex).Account.Username & "@" & BNServerNames.GetGatewayName(Profiles(cmbProfile.SelectedIndex).Server, Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.WAR3 Or Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.W3XP)
                End If
            End If
            ' Called directly because TextChanged does not fire when the generated name equals the
            ' current text, and the profile must still receive it.
            txtProfile_TextChanged(sender, e)
        Else
            Me.txtProfile.Enabled = True
        End If
    End Sub

    Private Sub cmbProxyPort_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles cmbProxyPort.Scroll
        ' Scroll and ValueChanged both store the port, so the profile follows the control
        ' whichever way it moves.
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.Port = CUShort(cmbProxyPort.Value)
    End Sub
    Private Sub cmbProxyPort_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProxyPort.ValueChanged
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.Port = CUShort(cmbProxyPort.Value)
    End Sub

    Private Sub optHTTP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optHTTP.CheckedChanged
        ' CheckedChanged also fires on the option being unchecked, so the work is done only for
        ' the newly checked one. HTTP takes no proxy credentials, so the user and password fields
        ' are disabled.
        If optHTTP.Checked Then
            If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.Ver = BnetClient.ProxyType.HTTP
            lblProxyUser.Enabled = False
            txtProxyUser.Enabled = False
            lblProxyPass.Enabled = False
            txtProxyPass.Enabled = False
        End If
    End Sub

    Private Sub optSOCKS4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSOCKS4.CheckedChanged
        ' Same as HTTP: SOCKS4 gets no user or password, so those fields are disabled.
        If optSOCKS4.Checked Then
            If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.Ver = BnetClient.ProxyType.SOCKS4
            lblProxyUser.Enabled = False
            txtProxyUser.Enabled = False
            lblProxyPass.Enabled = False
            txtProxyPass.Enabled = False
        End If
    End Sub

    Private Sub optSOCKS5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSOCKS5.CheckedChanged
        ' SOCKS5 is the only proxy type here that enables the user and password fields.
        If optSOCKS5.Checked Then
            If SaveValues AndAlso optSOCKS5.Checked Then Profiles(cmbProfile.SelectedIndex).Proxy.Ver = BnetClient.ProxyType.SOCKS5
            lblProxyUser.Enabled = True
            txtProxyUser.Enabled = True
            lblProxyPass.Enabled = True
            txtProxyPass.Enabled = True
        End If
    End Sub

    Private Sub txtProxyUser_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProxyUser.TextChanged
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.User = txtProxyUser.Text
    End Sub

    Private Sub txtProxyPass_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProxyPass.TextChanged
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.Pass = txtProxyPass.Text
    End Sub

    Private Sub chkEXPKey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkEXPKey.CheckedChanged
        ' Nothing happens when SaveValues is False: neither the controls nor the profile change.
        ' Checking loads the key list with LoadKeys and copies the fields parsed from
        ' cmbEXPKey.Text into the profile; unchecking empties the list and zeroes the stored key
        ' fields.
        If SaveValues Then
            If chkEXPKey.Checked Then
                Me.cmbEXPKey.Enabled = True
                Me.cmdNewExp.Enabled = True
                Me.cmdDelExp.Enabled = True
                LoadKeys()
                Dim tmpKey As New clsKey(Me.cmbEXPKey.Text)
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.ProductVal = tmpKey.Product
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PublicVal = tmpKey.PublicVal
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PrivateVal = tmpKey.PrivateVal
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PrivateVal26 = tmpKey.PrivateVal26
            Else
                Me.cmbEXPKey.Enabled = False
                Me.cmbEXPKey.Items.Clear()
                Me.cmdNewExp.Enabled = False
                Me.cmdDelExp.Enabled = False
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.ProductVal = 0
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PublicVal = 0
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PrivateVal = 0
                Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PrivateVal26 = Nothing
            End If
        End If
    End Sub

    Private Sub cmdEditStatstring_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditStatstring.Click
        ' The editor opens with the current stat string, and its text is copied back only on OK.
        ' The dialog is disposed either way, because a form shown with ShowDialog is not disposed
        ' when it closes.
        Dim frmNew As New frmStatString(txtStatString.Text)
        If frmNew.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtStatString.Text = frmNew.txtStatstring.Text
        End If
        frmNew.Dispose()
    End Sub

    Private Sub optCSSBGColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCSSBGColor.CheckedChanged
        ' Switching to a solid color enables only the color picker. The body rule is parsed, and
        ' created when Find returns an element with an empty Name. Its image properties are then
        ' removed and background-color is taken from the picker, and the result is written back to
        ' txtCSS.
        If optCSSBGColor.Checked Then
            Me.txtCSSBGColor.Enabled = True
            Me.cmdCSSBGImage.Enabled = False
            Me.cmbCSSBGGradientAlign.Enabled = False
            Me.txtCSSBGGradientColor1.Enabled = False
            Me.txtCSSBGGradientColor2.Enabled = False
            ' The CSS rewrite is skipped while tabCSS.Tag is non-empty or the form is hidden, so
            ' only the control states change in those cases.
            If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then


                Dim CSS As New clsCSS(Me.txtCSS.Text)
                Dim Body As clsCSS.ElementList.Element = CSS.Elements.Find("body")
                If String.IsNullOrEmpty(Body.Name) Then
                    Body = New clsCSS.ElementList.Element("body", New Entelechy.clsCSS.StyleList)
                    CSS.Elements.Add(Body)
                End If
                Body.Styles.Remove("background-image")
                Body.Styles.Remove("background-position")
                Body.Styles.Remove("background-repeat")
                Body.Styles.Remove("background-attachment")
                Body.Styles.Remove("background-size")
                Body.Styles.Add("background-color", ColorToRGBA(Me.txtCSSBGColor.SelectedColor))

                Me.txtCSS.Text = CSS.ToString

            End If
        End If
    End Sub

    Private Sub optCSSBGImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCSSBGImage.CheckedChanged
        ' Switching to an image enables only the image button and writes a full set of background
        ' properties onto the body rule, creating that rule first if it is missing.
        If optCSSBGImage.Checked Then
            Me.txtCSSBGColor.Enabled = False
            Me.cmdCSSBGImage.Enabled = True
            Me.cmbCSSBGGradientAlign.Enabled = False
            Me.txtCSSBGGradientColor1.Enabled = False
            Me.txtCSSBGGradientColor2.Enabled = False
            If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
                Dim CSS As New clsCSS(Me.txtCSS.Text)
                Dim Body As clsCSS.ElementList.Element = CSS.Elements.Find("body")
                If String.IsNullOrEmpty(Body.Name) Then
                    Body = New clsCSS.ElementList.Element("body", New Entelechy.clsCSS.StyleList)
                    CSS.Elements.Add(Body)
                End If

                Body.Styles.Add("background-color", "black") ' set a default color in case the image does not load
                Body.Styles.Add("background-image", "url(""file://" & Replace(Me.cmdCSSBGImage.Tag, "\", "/") & """)")
                Body.Styles.Add("background-position", "center center")
                Body.Styles.Add("background-repeat", "no-repeat")
                Body.Styles.Add("background-attachment", "fixed")
                ' 'cover' with a fixed, centered, non-repeating position scales the image to fill
                ' the view.
                Body.Styles.Add("background-size", "cover")

                Me.txtCSS.Text = CSS.ToString
            End If
        End If
    End Sub

End Class
