' Edits connection profiles in an in-memory array of cConfig, one entry per item of cmbProfile,
' with the array index and the combo index kept aligned. Load reads each stored profile with
' LoadSettings and fills the profile combo. It sets SaveValues to True only at the end, so the
' control events it raises do not write into the array; after that, each change handler writes its
' control's value into Profiles(cmbProfile.SelectedIndex). Adding or removing a profile changes
' only the array. OK removes surplus stored slots, writes every profile back with SaveSettings,
' and then calls frmMain.LoadProfiles; Cancel just closes. The CD and expansion key lists are
' filled by LoadKeys from the key store, and the key buttons call AddCDKey or RemCDKey when
' clicked rather than on OK.
Imports Entelechy.BnetClient

Partial Public Class frmAccountOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working copies of every profile, in the same order as cmbProfile's items. Each handler edits
    ''' Profiles(cmbProfile.SelectedIndex), so adding or removing an entry must change the array and
    ''' the combo together. Nothing here reaches the settings store until cmdOK_Click.
    ''' </summary>
    Private Profiles() As BnetClient.cConfig
    ''' <summary>
    ''' Gate for the change handlers. It is False while Load fills the controls, so the events it
    ''' raises do not overwrite profile fields, and True once loading is done. Layout-only effects,
    ''' such as enabling controls or recolouring the password box, run either way.
    ''' </summary>
    Private SaveValues As Boolean
    Private ez As Integer

    ''' <summary>
    ''' Loads the keys.
    ''' </summary>
    Private Sub LoadKeys()

        ' Product of the selected profile. It is used with ProdMatch to test each stored key; the
        ' third argument is False for the CD list and True for the expansion list.
        Dim Prod As GameType = Profiles(cmbProfile.SelectedIndex).Account.Client.Product

        Dim tmpCD, tmpExp As clsKey

        If cmbCDKey.Enabled Then

            cmbCDKey.Items.Clear()
            ' Returning here when there is no product also skips the expansion block below, so
            ' cmbEXPKey keeps whatever items it already held.
            If Profiles(cmbProfile.SelectedIndex).Account.Client.Product = GameType.None Then Exit Sub
            ' Expansion keys are kept apart in EXP_KEYS, so this list reads CD_KEYS only.
            Dim keyElements() As XElement = Array.FindAll(GetCDKeys(False).ToArray, Function(Key) Not Key.Name.LocalName = "exp")

            If keyElements.Count > 0 Then
                For i As Integer = 0 To keyElements.Count - 1
                    ' Each stored element is first read as a parsed ProductKey. If that is not
                    ' valid, the element's raw text is passed through CDLegal and parsed again; in
                    ' that case the raw text, not the parsed Key, is what gets listed.
                    Dim keyInfo As BnetClient.ProductKey = GrabKeyStruct(keyElements(i))
                    tmpCD = New clsKey(keyInfo)
                    If tmpCD.IsValid Then
                        If ProdMatch(Prod, tmpCD.Product, False) Then cmbCDKey.Items.Add(tmpCD.Key)
                    Else
                        tmpCD = New clsKey(CDLegal(keyElements(i).Value))
                        If tmpCD.IsValid And ProdMatch(Prod, tmpCD.Product, False) Then cmbCDKey.Items.Add(keyElements(i).Value)
                    End If
                Next
            End If

            ' The profile's own key is then matched against the list. When it belongs to this
            ' product, its text is shown. An empty text falls back to the first listed key; if the
            ' list is empty and the stored key has a non-zero product value, that key is added and
            ' selected instead.
            tmpCD = New clsKey(Profiles(cmbProfile.SelectedIndex).Account.Client.CDKey)
            If ProdMatch(Prod, tmpCD.Product, False) Then
                cmbCDKey.Text = tmpCD.Key
                If String.IsNullOrEmpty(cmbCDKey.Text) Then
                    If cmbCDKey.Items.Count > 0 Then
                        cmbCDKey.SelectedIndex = 0
                    Else
                        ' Both statements after the colon belong to the single-line If, so the key
                        ' is added and selected only when ProductVal is non-zero.
                        If Not Profiles(cmbProfile.SelectedIndex).Account.Client.CDKey.ProductVal = 0 Then cmbCDKey.Items.Add(tmpCD.Key) : cmbCDKey.SelectedIndex = cmbCDKey.Items.Count - 1
                    End If
                End If
            ElseIf cmbCDKey.Items.Count > 0 Then
                ' The profile's key belongs to another product, so the first listed key is
                ' preselected instead.
                cmbCDKey.SelectedIndex = 0
            End If

        End If

        If cmbEXPKey.Enabled Then

            cmbEXPKey.Items.Clear()

            ' WAR3 profiles read keys stored under W3XP, and every other product uses its own
            ' name; for example, a D2XP profile reads elements named D2XP. cmdNewExp and cmdDelExp
            ' apply the same mapping, so the three must be changed together.
            Dim ProdEx As GameType = Profiles(cmbProfile.SelectedIndex).Account.Client.Product
            If Profiles(cmbProfile.SelectedIndex).Account.Client.Product = GameType.WAR3 Then ProdEx = GameType.W3XP

            ' AddCDKey stores expansion keys under the expansion's name (D2XP, W3XP), so those
            ' elements are listed. Product matching below uses Prod with the expansion flag set.
            Dim keyElements() As XElement = Array.FindAll(GetCDKeys(True).ToArray, Function(Key) Key.Name.LocalName = ProdEx.ToString)
            If keyElements.Count > 0 Then
                For i As Integer = 0 To keyElements.Count - 1
                    Dim keyInfo As BnetClient.ProductKey = GrabKeyStruct(keyElements(i))
                    tmpExp = New clsKey(keyInfo)
                    If tmpExp.IsValid Then
                        If ProdMatch(Prod, tmpExp.Product, True) Then cmbEXPKey.Items.Add(tmpExp.Key)
                    Else
                        tmpExp = New clsKey(CDLegal(keyElements(i).Value))
                        If tmpExp.IsValid And ProdMatch(Prod, tmpExp.Product, True) Then cmbEXPKey.Items.Add(keyElements(i).Value)
                    End If
                Next
            End If

            ' The profile's EXPKey goes through the same selection rules as the CD key above.
            tmpExp = New clsKey(Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey)
            If ProdMatch(Prod, tmpExp.Product, True) Then
                cmbEXPKey.Text = tmpExp.Key
                If String.IsNullOrEmpty(cmbEXPKey.Text) Then
                    If cmbEXPKey.Items.Count > 0 Then
                        cmbEXPKey.SelectedIndex = 0
                    Else
                        If Not Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.ProductVal = 0 Then cmbEXPKey.Items.Add(tmpExp.Key) : cmbEXPKey.SelectedIndex = cmbEXPKey.Items.Count - 1
                    End If
                End If
            ElseIf cmbEXPKey.Items.Count > 0 Then
                cmbEXPKey.SelectedIndex = 0
            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles the Click event of the cmdOK control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click

        Dim i As Integer

        ' Removes stored profile slots beyond the array's upper bound, so the store ends up
        ' holding as many profiles as the array. For example, with 5 stored and 3 left in the
        ' array, slots 4 and then 3 are removed (from the top, as RemoveSettings shifts later IDs
        ' down). Removing a profile in this dialog only reaches the store here, when OK is clicked.
        If UBound(Profiles) < ProfileCount() - 1 Then
            For i = ProfileCount() - 1 To UBound(Profiles) + 1 Step -1
                RemoveSettings(i)
            Next i
        End If

        ' Profiles are written in array order to IDs 0 to UBound, so a removal in the middle is
        ' stored by shifting later profiles down one ID. If every profile was removed, UBound is
        ' -1: the block above removes all stored slots and this loop saves nothing.
        For i = 0 To UBound(Profiles)
            Call SaveSettings(i, Profiles(i))
        Next i

        ' Close raises FormClosing, which stores the window size, before
        ' frmMain.LoadProfiles(False) runs.
        Me.Close()
        frmMain.LoadProfiles(False)

    End Sub

    ''' <summary>
    ''' Handles the Click event of the cmdCancel control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click

        ' Only closes the dialog, dropping the Profiles array and its edits. Key-store changes
        ' made by the key buttons were already passed to AddCDKey or RemCDKey and are not reverted
        ' here.
        Me.Close()

    End Sub

    Private Sub frmAccountOptions_FormClosing(sender As System.Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Runs on every close path: OK, Cancel or the window's close box. Load applies this stored
        ' size back as its last step.
        My.Settings.Options_Size = Me.Size

    End Sub

    ''' <summary>
    ''' Refills cmbServer with display names. BNet2 gives four fixed logon hosts. Otherwise the
    ''' names come from BNServerNames, or from four fixed classic hosts when it has no gateway
    ''' table. W3 is passed to GetGatewayName to pick the WAR3 naming; cmbServer_TextChanged uses
    ''' the same call in reverse, so the two must agree.
    ''' </summary>
    Private Sub LoadGateways(Optional BNet2 As Boolean = False, Optional W3 As Boolean = False)

        cmbServer.Items.Clear()

        If BNet2 Then

            cmbServer.Items.Add("US.Logon.Battle.net")
            cmbServer.Items.Add("EU.Logon.Battle.net")
            cmbServer.Items.Add("CN.Logon.Battle.net")
            cmbServer.Items.Add("KR.Logon.Battle.net")

        Else

            If BNServerNames.GetGateways() Is Nothing Then

                cmbServer.Items.Add("USWest.Battle.net")
                cmbServer.Items.Add("USEast.Battle.net")
                cmbServer.Items.Add("Asia.Battle.net")
                cmbServer.Items.Add("Europe.Battle.net")

            Else

                For Each Gateway As String In BNServerNames.GetGateways()
                    cmbServer.Items.Add(BNServerNames.GetGatewayName(Gateway, W3))
                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Handles the Load event of the frmAccountOptions control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Public Sub frmAccountOptions_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' The server list starts in its classic, non-WAR3 form.
        LoadGateways(False, False)

        SaveValues = False

        ' Profile to preselect, in order of preference: a one-shot request left in
        ' frmMain.selProfile (reset to -1 once read), else the active profile tab, else 0.
        Dim PrevProfile As Integer
        If frmMain.selProfile = -1 Then
            If frmMain.tbsProfiles.TabCount > 0 Then
                PrevProfile = frmMain.tbsProfiles.SelectedIndex
            Else
                PrevProfile = 0
            End If
        Else
            PrevProfile = frmMain.selProfile
            frmMain.selProfile = -1
        End If

        ' tabCSS.Tag holds "Loading" only while the installed font family names are being listed.
        tabCSS.Tag = "Loading"

        cmbCSSFontFamily.Items.Clear()
        For Each ff As FontFamily In FontFamily.Families
            cmbCSSFontFamily.Items.Add(ff.Name)
        Next

        tabCSS.Tag = Nothing

        cmbProfile.Items.Clear()

        ' With no stored profile, the new-profile button creates Profiles(0) and selects it;
        ' SaveValues is still False at this point.
        If ProfileCount() = 0 Then

            'no profile exists, add a new one
            cmdNewProfile.PerformClick()

        Else
            ' One array slot per stored profile, so stored ID i maps to array index i and to combo
            ' index i.
            ReDim Profiles(ProfileCount() - 1)

            Dim i As Integer

            For i = 0 To ProfileCount() - 1
                LoadSettings(i, Profiles(i))
                ' A stored profile without a name gets one built as username@server, kept only in
                ' memory until OK saves it. For BN2 products the first two characters of the
                ' server are used, so EU.Logon.Battle.net gives "@EU". Otherwise the raw server is
                ' used, or its gateway display name (WAR3 style for WAR3 and W3XP) when
                ' BNServerNames has a table.
                If Profiles(i).Account.ProfileName Is Nothing Then
                    If GameIsBN2(Profiles(i).Account.Client.Product) Then
                        Profiles(i).Account.ProfileName = Profiles(i).Account.Username & "@" & Profiles(i).Server.Substring(0, 2)
                    ElseIf BNServerNames.GetGateways() Is Nothing Then
                        Profiles(i).Account.ProfileName = Profiles(i).Account.Username & "@" & Profiles(i).Server
                    Else
                        Profiles(i).Account.ProfileName = Profiles(i).Account.Username & "@" & BNServerNames.GetGatewayName(Profiles(i).Server, Profiles(i).Account.Client.Product = GameType.WAR3 Or Profiles(i).Account.Client.Product = GameType.W3XP)
                    End If
                End If

                cmbProfile.Items.Add(Profiles(i).Account.ProfileName)

            Next i

            ' Selecting raises cmbProfile_SelectedIndexChanged, which starts tmrChooseProfile
            ' rather than filling the controls directly.
            cmbProfile.SelectedIndex = PrevProfile

        End If

        Me.Tag = Nothing

        ' Centres the dialog over frmMain, with each coordinate clamped at 0. For example, frmMain
        ' at Top 100 with Height 600 and this form 400 high gives Top = 100 + 300 - 200 = 200.
        Me.Top = frmMain.Top + (frmMain.Height / 2) - (Me.Height / 2)

        If Me.Top < 0 Then Me.Top = 0

        Me.Left = frmMain.Left + (frmMain.Width / 2) - (Me.Width / 2)

        If Me.Left < 0 Then Me.Left = 0

        ' From here on, the change handlers write into Profiles.
        SaveValues = True

        ' The saved size is applied after centring, so the position above is computed from the
        ' form's size before this line.
        Me.Size = My.Settings.Options_Size

    End Sub

    ''' <summary>
    ''' Appends a slot, fills it through LoadSettings at the new index, and names it from the
    ''' ACCOUNTOPTIONS_PROFILE_DEFAULT resource with the next number; with 2 existing entries the
    ''' number is 3. Nothing is stored until OK.
    ''' </summary>
    Private Sub cmdNewProfile_Click(sender As System.Object, e As System.EventArgs) Handles cmdNewProfile.Click

        If Profiles Is Nothing Then
            ReDim Profiles(0)
        Else
            ReDim Preserve Profiles(UBound(Profiles) + 1)
        End If

        LoadSettings(UBound(Profiles), Profiles(UBound(Profiles)))
        Profiles(UBound(Profiles)).Account.ProfileName = ResString(My.Resources.ACCOUNTOPTIONS_PROFILE_DEFAULT, cmbProfile.Items.Count + 1)
        cmbProfile.Items.Add(Profiles(UBound(Profiles)).Account.ProfileName)
        cmbProfile.SelectedIndex = cmbProfile.Items.Count - 1
        ' Also called directly, which restarts tmrChooseProfile once more after the SelectedIndex
        ' change above.
        cmbProfile_SelectedIndexChanged(sender, e)

    End Sub

    Private Sub cmdRemProfile_Click(sender As System.Object, e As System.EventArgs) Handles cmdRemProfile.Click

        If cmbProfile.SelectedIndex > -1 Then

            Using frm As New MessageFrame
                If frm.MsgBox(Me, ResString(My.Resources.DELETE_CONFIRM, cmbProfile.SelectedItem), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then

                    Dim i As Integer

                    ' Shifts every later profile down one slot and shrinks the array by one,
                    ' keeping the array and combo indexes aligned. For example, with 4 profiles
                    ' and index 1 removed, 2 moves to 1 and 3 moves to 2, leaving UBound 2. The
                    ' stored copy changes only in cmdOK_Click.
                    For i = cmbProfile.SelectedIndex + 1 To UBound(Profiles)
                        Profiles(i - 1) = Profiles(i)
                    Next i

                    ReDim Preserve Profiles(UBound(Profiles) - 1)
                    cmbProfile.Items.RemoveAt(cmbProfile.SelectedIndex)
                    ' The first remaining profile is selected; with none left, the combo stays
                    ' unselected.
                    If cmbProfile.Items.Count > 0 Then cmbProfile.SelectedIndex = 0

                End If
            End Using

        End If
    End Sub

    Private Sub txtAccount_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtAccount.TextChanged

        If SaveValues Then
            Profiles(cmbProfile.SelectedIndex).Account.Username = txtAccount.Text
            ' With chkProfileName checked, its handler and txtProfile_TextChanged are run again so
            ' the profile name follows the new username. cmbServer_TextChanged does the same after
            ' a server change.
            If chkProfileName.Checked Then
                chkProfileName_CheckedChanged(sender, e)
                txtProfile_TextChanged(sender, e)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collapses an expansion product to its base game: SEXP and JSTR give STAR, D2XP gives D2DV
    ''' and W3XP gives WAR3, while other products pass through. CD keys are added and removed under
    ''' this base product, so a W3XP profile stores its CD key under WAR3.
    ''' </summary>
    Private Function GetProd() As GameType

        Dim p As GameType = Profiles(cmbProfile.SelectedIndex).Account.Client.Product
        If p = GameType.SEXP Or p = GameType.JSTR Then p = GameType.STAR
        If p = GameType.D2XP Then p = GameType.D2DV
        If p = GameType.W3XP Then p = GameType.WAR3

        Return p

    End Function

    ''' <summary>
    ''' Handles the SelectedIndexChanged event of the cmbProfile control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
    Private Sub cmbProfile_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged

        ' Stop followed by Start restarts the timer's interval, so several quick selection changes
        ' lead to one tick after the last. No selection, or a non-empty cmbProfile.Tag, leaves the
        ' timer alone.
        If Not cmbProfile.SelectedIndex = -1 And String.IsNullOrEmpty(cmbProfile.Tag) Then

            tmrChooseProfile.Stop()
            tmrChooseProfile.Start()

        End If

    End Sub

    Private Sub txtPassword_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPassword.TextChanged

        ' Text longer than 12 characters turns the box dark red; the colour updates even while
        ' SaveValues is False.
        txtPassword.BackColor = IIf(txtPassword.TextLength > 12, Drawing.Color.DarkRed, Drawing.Color.Black)

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Account.Password = txtPassword.Text

    End Sub

    Private Sub txtEMail_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtEMail.TextChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Account.EMail = txtEMail.Text

    End Sub

    Private Sub txtHomeChannel_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtHomeChannel.TextChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Account.HomeChannel = txtHomeChannel.Text

    End Sub

    Private Sub cmbServer_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbServer.TextChanged

        If SaveValues Then
            ' For BN2 products, or when there is no gateway table, the text is stored as typed.
            ' Otherwise the display name is mapped back to the gateway whose GetGatewayName
            ' returns the same text, using the same WAR3 naming choice as Load.
            If GameIsBN2(Profiles(cmbProfile.SelectedIndex).Account.Client.Product) OrElse BNServerNames.GetGateways() Is Nothing Then
                Profiles(cmbProfile.SelectedIndex).Server = cmbServer.Text
            Else

                Profiles(cmbProfile.SelectedIndex).Server = Array.Find(BNServerNames.GetGateways(), Function(Gateway) BNServerNames.GetGatewayName(Gateway, Profiles(cmbProfile.SelectedIndex).Account.Client.Product = GameType.WAR3 Or Profiles(cmbProfile.SelectedIndex).Account.Client.Product = GameType.W3XP) = cmbServer.Text)

            End If

            ' Array.Find returns Nothing when no gateway name matches, for example a typed host,
            ' and the typed text is then stored instead.
            If String.IsNullOrEmpty(Profiles(cmbProfile.SelectedIndex).Server) Then Profiles(cmbProfile.SelectedIndex).Server = cmbServer.Text

            If chkProfileName.Checked Then
                chkProfileName_CheckedChanged(sender, e)
                txtProfile_TextChanged(sender, e)
            End If

        End If

    End Sub

    Private Sub chkSpawn_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSpawn.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Account.Client.Spawn = chkSpawn.Checked

    End Sub

    Private Sub cmdNewKey_Click(sender As System.Object, e As System.EventArgs) Handles cmdNewKey.Click

        ' The key dialog is opened for the profile's own product, which may be an expansion.
        Using frm As New frmCDKey(Profiles(cmbProfile.SelectedIndex).Account.Client.Product)
            frm.ShowDialog(Me)

            If frm.DialogResult = DialogResult.OK Then

                ' A key already in the list is refused with a message, and nothing is written to
                ' the key store.
                If cmbCDKey.Items.Contains(frm.CDKey) Then

                    Using msg As New MessageFrame
                        msg.MsgBox(Me, ResString(My.Resources.ACCOUNTOPTIONS_CDKEY_DUPLICATE, frm.CDKey), MsgBoxStyle.Exclamation, Nothing, Nothing, Nothing, Nothing)
                    End Using

                Else
                    ' The key is stored under the base product from GetProd. Selecting it then
                    ' raises cmbCDKey_SelectedIndexChanged, which copies its parts into the
                    ' profile while SaveValues is True.
                    AddCDKey(frm.CDKey, GetProd())

                    cmbCDKey.Items.Add(frm.CDKey)
                    cmbCDKey.SelectedIndex = cmbCDKey.Items.Count - 1
                End If

            End If

        End Using

    End Sub

    Private Sub cmbCDKey_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbCDKey.KeyDown

        ' Ctrl+C is swallowed on key down and handled on key up, where the combo's whole text is
        ' copied regardless of any partial selection.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub cmbCDKey_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbCDKey.KeyUp

        If e.Control And e.KeyCode = Keys.C Then
            Clipboard.SetText(cmbCDKey.Text)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub cmbCDKey_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbCDKey.SelectedIndexChanged

        If SaveValues Then

            ' The selected key text is parsed into its product, public and private values
            ' (PrivateVal26 as well), which are copied into the profile's CDKey. Only a list
            ' selection does this; typing in the box raises no handler here.
            Dim key As New clsKey(cmbCDKey.Text)
            Profiles(cmbProfile.SelectedIndex).Account.Client.CDKey.ProductVal = key.Product
            Profiles(cmbProfile.SelectedIndex).Account.Client.CDKey.PublicVal = key.PublicVal
            Profiles(cmbProfile.SelectedIndex).Account.Client.CDKey.PrivateVal = key.PrivateVal
            Profiles(cmbProfile.SelectedIndex).Account.Client.CDKey.PrivateVal26 = key.PrivateVal26

        End If

    End Sub

    Private Sub cmbEXPKey_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbEXPKey.KeyDown

        ' Same copy behaviour as the CD key box.
        If e.Control And e.KeyCode = Keys.C Then
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub cmbEXPKey_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles cmbEXPKey.KeyUp

        If e.Control And e.KeyCode = Keys.C Then
            Clipboard.SetText(cmbEXPKey.Text)
            e.Handled = True
            e.SuppressKeyPress = True
        End If

    End Sub

    Private Sub cmbEXPKey_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbEXPKey.SelectedIndexChanged

        If SaveValues Then

            ' Same parsing as cmbCDKey_SelectedIndexChanged, written to EXPKey instead.
            Dim key As New clsKey(cmbEXPKey.Text)
            Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.ProductVal = key.Product
            Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PublicVal = key.PublicVal
            Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PrivateVal = key.PrivateVal
            Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.PrivateVal26 = key.PrivateVal26

        End If

    End Sub

    Private Sub cmdDelKey_Click(sender As System.Object, e As System.EventArgs) Handles cmdDelKey.Click

        ' Removes the shown text from the key store under the base product, and the selected item
        ' from the list; the profile's own CDKey fields are not changed.
        RemCDKey(cmbCDKey.Text, GetProd())
        cmbCDKey.Items.Remove(cmbCDKey.SelectedItem)

    End Sub

    Private Sub cmdNewExp_Click(sender As System.Object, e As System.EventArgs) Handles cmdNewExp.Click

        ' Expansion keys are stored under the product itself, except that WAR3 maps to W3XP,
        ' matching the filter in LoadKeys; GetProd is not used here.
        Dim Prod As GameType = Profiles(cmbProfile.SelectedIndex).Account.Client.Product
        If Profiles(cmbProfile.SelectedIndex).Account.Client.Product = GameType.WAR3 Then Prod = GameType.W3XP

        Using frm As New frmCDKey(Prod)
            frm.ShowDialog(Me)

            If frm.DialogResult = DialogResult.OK Then

                If cmbEXPKey.Items.Contains(frm.CDKey) Then

                    Using msg As New MessageFrame
                        msg.MsgBox(Me, ResString(My.Resources.ACCOUNTOPTIONS_EXPKEY_DUPLICATE, frm.CDKey), MsgBoxStyle.Exclamation, Nothing, Nothing, Nothing, Nothing)
                    End Using

                Else

                    AddCDKey(frm.CDKey, Prod)

                    cmbEXPKey.Items.Add(frm.CDKey)
                    cmbEXPKey.SelectedIndex = cmbEXPKey.Items.Count - 1

                End If

            End If

        End Using

    End Sub

    Private Sub cmdDelExp_Click(sender As System.Object, e As System.EventArgs) Handles cmdDelExp.Click

        Dim Prod As GameType = Profiles(cmbProfile.SelectedIndex).Account.Client.Product
        ' Same product mapping as cmdNewExp, so the removal targets the product the key was added
        ' under.
        If Profiles(cmbProfile.SelectedIndex).Account.Client.Product = GameType.WAR3 Then Prod = GameType.W3XP

        RemCDKey(cmbEXPKey.Text, Prod)
        cmbEXPKey.Items.Remove(cmbEXPKey.SelectedItem)

    End Sub

    Private Sub chkUTF8_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUTF8.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).UTF8 = chkUTF8.Checked

    End Sub

    Private Sub chkUDP_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkUDP.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Account.Client.UDPPlug = chkUDP.Checked

    End Sub

    Private Sub txtStatString_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtStatString.TextChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Account.StatString = txtStatString.Text

    End Sub

    Private Sub optIdle_Click(sender As System.Object, e As System.EventArgs) Handles optIdleText.Click, optIdleSong.Click, optIdleVer.Click, optIdleUptime.Click

        ' The four idle options are made exclusive by hand: all are cleared, then the clicked one,
        ' reached late-bound through sender, is checked.
        optIdleText.Checked = False
        optIdleSong.Checked = False
        optIdleVer.Checked = False
        optIdleUptime.Checked = False

        sender.checked = True

        If SaveValues Then
            ' The text option stores the current contents of txtIdleText; each other option stores
            ' its own Tag.
            If sender.Name.ToString = "optIdleText" Then
                Profiles(cmbProfile.SelectedIndex).Idle.IdleText = txtIdleText.Text
            Else
                Profiles(cmbProfile.SelectedIndex).Idle.IdleText = sender.Tag ' set to the Idle Type text of the object
            End If
        End If

    End Sub

    Private Sub chkRealm_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRealm.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Account.Client.D2Realm = chkRealm.Checked

    End Sub

    Private Sub chkPubAway_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkPubAway.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.PubAway = chkPubAway.Checked

    End Sub

    Private Sub chkAway_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAway.CheckedChanged

        ' An unchecked box stores 0, and a checked one stores the current cmbAway value. cmbAway
        ' is disabled while unchecked, so the user cannot replace that 0 through it.
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).AutoAway = IIf(chkAway.Checked, cmbAway.Value, 0)

        cmbAway.Enabled = chkAway.Checked

    End Sub

    Private Sub txtWhisFwd_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtWhisFwd.TextChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).WhisFwd = txtWhisFwd.Text

    End Sub

    Private Sub cmbLines_ValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbLines.ValueChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.MaxLines = CUInt(cmbLines.Value)

    End Sub

    Private Sub chkD2Emote_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkD2Emote.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.D2Emote = chkD2Emote.Checked

    End Sub

    Private Sub chkJoinLeave_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkJoinLeave.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.JoinLeave = chkJoinLeave.Checked

    End Sub


    Private Sub chkLog_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkLog.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).LogChat = chkLog.Checked

    End Sub

    Private Sub chkSpam_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSpam.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.PreventSpam = chkSpam.Checked

    End Sub

    Private Sub chkEmoticons_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkEmoticons.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.Emoticons = chkEmoticons.Checked

    End Sub

    Private Sub txtTimeStamp_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtTimeStamp.TextChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.TimeStamp = txtTimeStamp.Text

    End Sub

    Private Sub cmbWhisWin_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbWhisWin.SelectedIndexChanged

        ' The list position, not its text, is stored.
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.WhisWin = CByte(cmbWhisWin.SelectedIndex)

    End Sub

    Private Sub chkRichText_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkRichText.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.RichText = chkRichText.Checked

    End Sub

    Private Sub chkAccountInfo_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAccountInfo.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.AccountInfo = chkAccountInfo.Checked

    End Sub

    Private Sub chkAutoConnect_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAutoConnect.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).AutoConnect = chkAutoConnect.Checked

    End Sub

    Private Sub chkAds_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkAds.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Display.GetAds = chkAds.Checked

    End Sub

    Private Sub cmbPing_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbPing.SelectedIndexChanged

        ' The list position itself is stored. Only position 4 enables txtPing, whose value then
        ' overwrites PingSpoof. For example, position 2 stores 2; position 4 stores 4 until a
        ' value such as 300 is entered, which stores 300.
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).PingSpoof = CUInt(cmbPing.SelectedIndex)

        txtPing.Enabled = cmbPing.SelectedIndex = 4

    End Sub

    Private Sub txtPing_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtPing.ValueChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).PingSpoof = CUInt(txtPing.Value)

    End Sub

    Private Sub chkReconnect_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkReconnect.CheckedChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).AutoReconnect = chkReconnect.Checked

        ' The three reconnect delays and their labels can be used only while auto-reconnect is on;
        ' their stored values are kept either way.
        Dim dc As Boolean = chkReconnect.Checked
        lblDefaultReconnect.Enabled = dc
        cmbDefaultReconnect.Enabled = dc
        lblDefaultReconnectS.Enabled = dc
        lblRefusedReconnect.Enabled = dc
        cmbRefusedReconnect.Enabled = dc
        lblRefusedReconnectS.Enabled = dc
        lblResetReconnect.Enabled = dc
        cmbResetReconnect.Enabled = dc
        lblResetReconnectS.Enabled = dc

    End Sub

    Private Sub cmbAway_ValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbAway.ValueChanged

        ' Writes the delay while the box is enabled; chkAway_CheckedChanged stores 0 instead when
        ' it is unchecked.
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).AutoAway = CByte(cmbAway.Value)

    End Sub

    Private Sub cmbDefaultReconnect_ValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbDefaultReconnect.ValueChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).DefaultReconnect = CUInt(cmbDefaultReconnect.Value)

    End Sub

    Private Sub cmbRefusedReconnect_ValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbRefusedReconnect.ValueChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).RefusedReconnect = CUInt(cmbRefusedReconnect.Value)

    End Sub

    Private Sub cmbResetReconnect_ValueChanged(sender As System.Object, e As System.EventArgs) Handles cmbResetReconnect.ValueChanged

        If SaveValues Then Profiles(cmbProfile.SelectedIndex).ResetReconnect = CUInt(cmbResetReconnect.Value)

    End Sub

    Private Sub chkProxy_CheckedChanged(sender As Object, e As System.EventArgs) Handles chkProxy.CheckedChanged

        ' Only the on/off flag is stored here; the address, port and type controls are enabled or
        ' disabled to match.
        If SaveValues Then Profiles(cmbProfile.SelectedIndex).Proxy.Use = chkProxy.Checked

        If chkProxy.Checked Then
            lblProxyIP.Enabled = True
            txtProxyIP1.Enabled = True
            txtProxyIP2.Enabled = True
            txtProxyIP3.Enabled = True
            txtProxyIP4.Enabled = True
            lblProxyPort.Enabled = True
            cmbProxyPort.Enabled = True
            optHTTP.Enabled = True
            optSOCKS4.Enabled = True
            optSOCKS5.Enabled = True
        Else
            lblProxyIP.Enabled = False
            txtProxyIP1.Enabled = False
            txtProxyIP2.Enabled = False
            txtProxyIP3.Enabled = False
            txtProxyIP4.Enabled = False
            lblProxyPort.Enabled = False
            cmbProxyPort.Enabled = False
            optHTTP.Enabled = False
            optSOCKS4.Enabled = False
            optSOCKS5.Enabled = False
        End If

    End Sub

End Class
