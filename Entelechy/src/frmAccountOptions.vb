' Part of the account options form: it declares controls for colour, reconnect and background
' settings, and handles a change in the product list by rebuilding the connection panel for the
' chosen product. The handler maps the selected list index to a client game type, a banner image
' and a key-type code. That code decides which of the stat string, CD key and expansion key inputs
' can be used. When the shared SaveValues flag is True, the handler also writes the product into
' the profile selected in cmbProfile and reloads its keys; otherwise it changes only the controls.
' It then refills the gateway list and server text from that profile's stored product, so
' cmbProfile must have a valid selection whenever this handler runs.
Partial Public Class frmAccountOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control is declared WithEvents so that Handles clauses in this class can bind to its
    ''' events. Every ColorSelectorBox sits next to the label declared just before it.
    ''' </summary>
    Friend WithEvents lblCSSSuccess As System.Windows.Forms.Label
    Friend WithEvents txtCSSSuccessColor As Entelechy.ColorSelectorBox
    Friend WithEvents lblCSSWhisper As System.Windows.Forms.Label
    Friend WithEvents txtCSSWhisperColor As Entelechy.ColorSelectorBox
    Friend WithEvents lblCSSBroadcast As System.Windows.Forms.Label
    Friend WithEvents txtCSSBroadcastColor As Entelechy.ColorSelectorBox
    Friend WithEvents cmdCSSDefault As System.Windows.Forms.Button
    Friend WithEvents tmrChooseProfile As System.Windows.Forms.Timer
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents grpPing As System.Windows.Forms.GroupBox
    Friend WithEvents grpReconnect As System.Windows.Forms.GroupBox
    Friend WithEvents lblDefaultReconnect As System.Windows.Forms.Label
    Friend WithEvents lblRefusedReconnectS As System.Windows.Forms.Label
    ''' <summary>
    ''' These are NumericUpDown spin boxes despite the cmb prefix, so code that reads them uses
    ''' Value rather than a list selection; each one sits between a leading label and a trailing
    ''' label.
    ''' </summary>
    Friend WithEvents cmbRefusedReconnect As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRefusedReconnect As System.Windows.Forms.Label
    Friend WithEvents lblResetReconnect As System.Windows.Forms.Label
    Friend WithEvents cmbResetReconnect As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblResetReconnectS As System.Windows.Forms.Label
    Friend WithEvents grpBackground As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' The radio button goes with a table panel that groups an alignment combo and two colour boxes
    ''' for the two ends of the gradient.
    ''' </summary>
    Friend WithEvents optCSSBGGradient As System.Windows.Forms.RadioButton
    Friend WithEvents pnlCSSBGGradient As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbCSSBGGradientAlign As System.Windows.Forms.ComboBox
    Friend WithEvents txtCSSBGGradientColor1 As Entelechy.ColorSelectorBox
    Friend WithEvents txtCSSBGGradientColor2 As Entelechy.ColorSelectorBox
    Friend WithEvents lblCSSUserJoin As System.Windows.Forms.Label
    Friend WithEvents txtCSSUserJoinColor As Entelechy.ColorSelectorBox
    Friend WithEvents lblCSSUserLeave As System.Windows.Forms.Label
    Friend WithEvents txtCSSUserLeaveColor As Entelechy.ColorSelectorBox

    ''' <summary>
    ''' Runs on every product change, including changes made by code. It first sets the product and
    ''' banner, then enables or disables inputs by key type, optionally reloads keys, syncs the
    ''' buttons and labels, and finally reloads the gateways.
    ''' </summary>
    Private Sub cmbProduct_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbProduct.SelectedIndexChanged
        ' Both checkboxes are turned off before the Select so that only the cases that re-enable
        ' them leave them on. For example, moving from index 5 to index 6 turns chkSpawn off.
        chkRealm.Enabled = False
        chkSpawn.Enabled = False
        Dim iKeyType As Byte

        Select Case cmbProduct.SelectedIndex
            Case 0 'Diablo
                ' The profile is written only while SaveValues is True. The index comes from
                ' cmbProfile, so a selection of -1 would fail here and in every later Profiles
                ' lookup.
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.DRTL
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.BANNER_DIABLO
                iKeyType = 1
            Case 1 'Diablo Shareware
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.DSHR
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.BANNER_DIABLO
                iKeyType = 1
            Case 2 'Diablo 2
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.D2DV
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_D2DV
                ' Index 2 and index 10 share key type 4, but only index 2 enables the realm
                ' checkbox.
                iKeyType = 4
                chkRealm.Enabled = True
            Case 3 'Diablo 2 Lord of Destruction
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.D2XP
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_D2XP
                iKeyType = 5
                chkRealm.Enabled = True
            Case 4 'Diablo 3
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.DIII
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_DIII
                iKeyType = 0
            Case 5 'Starcraft
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.STAR
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_STAR
                iKeyType = 2
                chkSpawn.Enabled = True
            Case 6 'Starcraft Broodwar
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.SEXP
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_SEXP
                iKeyType = 2
            Case 7 'Starcraft Shareware
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.SSHR
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_SSHR
                iKeyType = 0
            Case 8 'Starcraft Japanese
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.JSTR
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_JSTR
                iKeyType = 2
                chkSpawn.Enabled = True
            Case 9 'Starcraft 2
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.SCII
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_SCII
                iKeyType = 0
            Case 10 'Warcraft 2
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.W2BN
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_W2BN
                iKeyType = 4
                chkSpawn.Enabled = True
            Case 11 'Warcraft 3
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.WAR3
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_WAR3
                iKeyType = 6
            Case 12 'Warcraft 3: The Frozen Throne
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.W3XP
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_W3XP
                iKeyType = 7
            Case 13 'World of Warcraft
                If SaveValues = True Then Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.WOW
                pctProduct.SizeMode = PictureBoxSizeMode.Zoom
                pctProduct.Image = My.Resources.LOGO_WOW
                iKeyType = 0
            ' Indexes outside 0 to 13 change only the picture. The profile keeps its earlier
            ' product, and the gateway lookup at the end of the method uses that earlier product.
            Case Else 'Other games
                ' CenterImage is used instead of Zoom, so this banner is shown at its own size
                ' rather than scaled to fit.
                pctProduct.SizeMode = PictureBoxSizeMode.CenterImage
                pctProduct.Image = My.Resources.BANNER_BATTLENET
                iKeyType = 0
        End Select

        ' Each key-type code sets the stat string, CD key and expansion key inputs. For example,
        ' index 3 yields type 5: the stat string is off, the CD key is on, row 3 holds the label,
        ' and the expansion field is on.
        Select Case iKeyType
            Case 0 'CD key is not required (Example: Diablo 3)
                'Disable CD Key
                txtStatString.Enabled = False
                cmbCDKey.Enabled = False

                ' Types 0 and 1 blank the CD key text, but the types that enable the CD key leave
                ' its text as it is.
                cmbCDKey.Text = String.Empty
                'Disable Expansion Key
                If pnlConnection.Controls.Contains(chkEXPKey) = True Then
                    pnlConnection.Controls.Remove(chkEXPKey)
                    pnlConnection.Controls.Add(lblEXPKey, 0, 3)
                End If
                cmbEXPKey.Enabled = False

                ' Clearing both the list and the text stops a disabled expansion field from still
                ' showing a key from the previous product.
                cmbEXPKey.Items.Clear()
                cmbEXPKey.Text = String.Empty
            Case 1 'Classic Diablo stat string (Example: Diablo Shareware)
                'Enable Stat String, Disable CD Key
                txtStatString.Enabled = True
                cmbCDKey.Enabled = False

                cmbCDKey.Text = String.Empty
                'Disable Expansion Key
                If pnlConnection.Controls.Contains(chkEXPKey) = True Then
                    pnlConnection.Controls.Remove(chkEXPKey)
                    pnlConnection.Controls.Add(lblEXPKey, 0, 3)
                End If
                cmbEXPKey.Enabled = False

                cmbEXPKey.Items.Clear()
                cmbEXPKey.Text = String.Empty
            Case 2 'Requires only CD key (Example: Starcraft)
                'Disable Stat String, Enable CD Key
                txtStatString.Enabled = False
                ' The CD key text is not cleared here, so a key typed for the previous product
                ' stays visible.
                cmbCDKey.Enabled = True

                'Disable Expansion Key
                If pnlConnection.Controls.Contains(chkEXPKey) = True Then
                    pnlConnection.Controls.Remove(chkEXPKey)
                    pnlConnection.Controls.Add(lblEXPKey, 0, 3)
                End If
                cmbEXPKey.Enabled = False

                cmbEXPKey.Items.Clear()
                cmbEXPKey.Text = String.Empty
            Case 3 'Requires CD key followed by expansion key
                'Disable Stat String, Enable CD Key, Enable Expansion Key
                txtStatString.Enabled = False
                cmbCDKey.Enabled = True

                'Enable Expansion Key
                If pnlConnection.Controls.Contains(chkEXPKey) = True Then
                    pnlConnection.Controls.Remove(chkEXPKey)
                    pnlConnection.Controls.Add(lblEXPKey, 0, 3)
                End If
                ' In this case the items and text of the expansion field are kept, because the
                ' field stays in use.
                cmbEXPKey.Enabled = True
            Case 4 'Requires only CD key (Example: Warcraft 2)
                'Disable Stat String, Enable CD Key
                txtStatString.Enabled = False
                cmbCDKey.Enabled = True

                'Disable Expansion Key
                If pnlConnection.Controls.Contains(chkEXPKey) = True Then
                    pnlConnection.Controls.Remove(chkEXPKey)
                    pnlConnection.Controls.Add(lblEXPKey, 0, 3)
                End If
                cmbEXPKey.Enabled = False

                cmbEXPKey.Items.Clear()
                cmbEXPKey.Text = String.Empty
            Case 5 'Requires CD key followed by expansion key (Example: Diablo 2 Lord of Destruction)
                'Disable Stat String, Enable CD Key
                txtStatString.Enabled = False
                cmbCDKey.Enabled = True

                'Enable Expansion Key
                If pnlConnection.Controls.Contains(chkEXPKey) = True Then
                    pnlConnection.Controls.Remove(chkEXPKey)
                    pnlConnection.Controls.Add(lblEXPKey, 0, 3)
                End If
                cmbEXPKey.Enabled = True
            Case 6 'Requires CD key and optional expansion key (Example: Warcraft 3)
                'Disable Stat String, Enable CD Key, Optional Expansion Key
                txtStatString.Enabled = False
                cmbCDKey.Enabled = True

                'Enable Expansion Key
                If pnlConnection.Controls.Contains(lblEXPKey) = True Then
                    pnlConnection.Controls.Remove(lblEXPKey)
                    pnlConnection.Controls.Add(chkEXPKey, 0, 3)
                End If
                ' A ProductVal of 0 in the stored expansion key clears the box and leaves the field
                ' disabled and empty. Any other value checks the box and enables the field.
                If Profiles(cmbProfile.SelectedIndex).Account.Client.EXPKey.ProductVal = 0 Then
                    chkEXPKey.Checked = False
                    cmbEXPKey.Enabled = False
                    cmbEXPKey.Items.Clear()
                    cmbEXPKey.Text = String.Empty
                Else
                    chkEXPKey.Checked = True
                    cmbEXPKey.Enabled = True
                End If
            Case 7 'Requires CD key followed by expansion key (Example: Warcraft 3 The Frozen Throne)
                'Disable Stat String, Enable CD Key, Enable Expansion Key
                txtStatString.Enabled = False
                cmbCDKey.Enabled = True

                'Enable Expansion Key
                If pnlConnection.Controls.Contains(chkEXPKey) = True Then
                    pnlConnection.Controls.Remove(chkEXPKey)
                    pnlConnection.Controls.Add(lblEXPKey, 0, 3)
                End If
                ' Type 7 makes the expansion key required: row 3 gets the plain label and the
                ' field stays enabled without a checkbox.
                cmbEXPKey.Enabled = True
        End Select

        ' LoadKeys runs after the enabled states are set and only when profile values are being
        ' saved, so loading a profile into the form does not reload keys in the middle of that
        ' load.
        If SaveValues = True Then
            LoadKeys()
        End If

        ' The add and delete buttons copy the enabled state of their fields, so a product with no
        ' CD key also has no usable key buttons.
        cmdNewKey.Enabled = cmbCDKey.Enabled
        cmdDelKey.Enabled = cmbCDKey.Enabled
        cmdNewExp.Enabled = cmbEXPKey.Enabled
        cmdDelExp.Enabled = cmbEXPKey.Enabled

        ' The labels and the stat-string edit button follow their inputs too, so a disabled field
        ' never sits beside an active label.
        lblCDKey.Enabled = cmbCDKey.Enabled
        lblEXPKey.Enabled = cmbEXPKey.Enabled
        lblStatString.Enabled = txtStatString.Enabled
        cmdEditStatstring.Enabled = txtStatString.Enabled

        ' Both arguments come from the product stored in the profile, not from the list index. For
        ' example, a profile with WAR3 passes True as the second argument, and any product other
        ' than WAR3 or W3XP passes False.
        LoadGateways(Functions.GameIsBN2(Profiles(cmbProfile.SelectedIndex).Account.Client.Product), Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.WAR3 Or Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.W3XP)
        ' OrElse skips the gateway check when GameIsBN2 is True. In that case, and when
        ' GetGateways returns Nothing, the stored server string is shown exactly as saved.
        If Functions.GameIsBN2(Profiles(cmbProfile.SelectedIndex).Account.Client.Product) = True OrElse BNServerNames.GetGateways() Is Nothing Then
            cmbServer.Text = Profiles(cmbProfile.SelectedIndex).Server
        Else
            ' Otherwise the stored server is turned into a gateway name through GetGatewayName,
            ' which receives the same WAR3/W3XP flag that was passed to LoadGateways.
            cmbServer.Text = BNServerNames.GetGatewayName(Profiles(cmbProfile.SelectedIndex).Server, Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.WAR3 Or Profiles(cmbProfile.SelectedIndex).Account.Client.Product = BnetClient.GameType.W3XP)
        End If
    End Sub
End Class
