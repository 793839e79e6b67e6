' Keeps the custom stylesheet text of the account options form and its point-and-click style
' controls in step in both directions. A control handler parses txtCSS into a clsCSS, rewrites the
' body rule's background properties and writes the text back. That assignment raises
' txtCSS_TextChanged, which stores the text in the selected profile when SaveValues is set and,
' through ParseCSS, reads the rules back into the controls. tabCSS.Tag is the shared guard: a
' non-empty value marks a bulk update in progress, and every handler here that checks it then
' leaves the text and the controls alone. tmrChooseProfile_Tick fills the option controls from the
' selected profile with SaveValues cleared, and cmdApply_Click writes the in-memory profiles to
' storage.
Imports System.IO

Partial Public Class frmAccountOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Switches the background section to gradient mode and, outside a guarded update, rewrites the
    ''' body rule to a gradient built from the current alignment and the two gradient colours.
    ''' </summary>
    Private Sub optCSSBGGradient_CheckedChanged(sender As Object, e As System.EventArgs) Handles optCSSBGGradient.CheckedChanged

        ' Only the newly checked option acts; unchecking does nothing here, so the other mode's
        ' handler sets its own enabled states.
        If optCSSBGGradient.Checked Then
            txtCSSBGColor.Enabled = False
            cmdCSSBGImage.Enabled = False
            cmbCSSBGGradientAlign.Enabled = True
            txtCSSBGGradientColor1.Enabled = True
            txtCSSBGGradientColor2.Enabled = True

            ' Skipped while tabCSS.Tag is set or the form is hidden, so ParseCSS checking this
            ' option does not rewrite the text it is reading.
            If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then

                Dim CSS As New clsCSS(txtCSS.Text)
                Dim Element As clsCSS.ElementList.Element = CSS.Elements.Find("body")

                ' Find is treated as returning an element with an empty Name when no body rule
                ' exists, and a new empty body rule is then appended.
                If String.IsNullOrEmpty(Element.Name) Then
                    Element = New clsCSS.ElementList.Element("body", New clsCSS.StyleList)
                    CSS.Elements.Add(Element)
                End If

                ' These two come from image mode (cmdCSSBGImage_Click) and would otherwise stay on
                ' the body rule next to the gradient.
                Element.Styles.Remove("background-position")
                Element.Styles.Remove("background-size")
                ' Black is written as the plain background colour under the gradient image.
                Element.Styles.Add("background-color", "black")
                ' Alignment index 0 gives "top", any other index gives "left". Example: index 1
                ' with Red and a colour of ARGB (128,10,20,30) gives "-moz-linear-gradient(left,
                ' Red, rgba(10,20,30,128))".
                Element.Styles.Add("background-image", "-moz-linear-gradient(" & IIf(cmbCSSBGGradientAlign.SelectedIndex = 0, "top", "left") & ", " & ColorToRGBA(txtCSSBGGradientColor1.SelectedColor) & ", " & ColorToRGBA(txtCSSBGGradientColor2.SelectedColor) & ")")
                Element.Styles.Add("background-repeat", "no-repeat")
                Element.Styles.Add("background-attachment", "fixed")
                ' This assignment raises txtCSS_TextChanged, which saves the text to the profile
                ' and reparses it into the controls.
                txtCSS.Text = CSS.ToString()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Turns a colour into CSS text: the name of the first non-system known colour with the same
    ''' ARGB value, else an rgba() string.
    ''' </summary>
    Private Function ColorToRGBA(cColor As Color) As String
        Dim CArray = [Enum].GetValues(GetType(KnownColor))
        Dim arrElements(CArray.Length - 1) As KnownColor
        ' Copied into a KnownColor array so the loop variable is typed as KnownColor.
        Array.Copy(CArray, arrElements, CArray.Length)

        Dim CCArray As Color
        For Each KnownCol In arrElements
            CCArray = Color.FromKnownColor(KnownCol)
            ' Comparison is by ARGB value, so Color.FromArgb(255,255,0,0) still returns "Red".
            ' System colours are skipped because their values follow the current Windows theme.
            ' Where two known colours share a value, the one earlier in the enum wins.
            If CCArray.ToArgb = cColor.ToArgb And CCArray.IsNamedColor And CCArray.IsSystemColor = False Then
                Return CCArray.Name
            End If
        Next
        ' The alpha channel is written as its byte value. Example: ARGB (128,10,20,30) gives
        ' "rgba(10,20,30,128)".
        Return "rgba(" & cColor.R & "," & cColor.G & "," & cColor.B & "," & cColor.A & ")"
    End Function

    ''' <summary>
    ''' Lets the user pick a background image file and writes a full-window, centred, non-repeating
    ''' image onto the body rule.
    ''' </summary>
    Private Sub cmdCSSBGImage_Click(sender As Object, e As System.EventArgs) Handles cmdCSSBGImage.Click

        Dim OFD As New OpenFileDialog
        With OFD
            .Filter = "All Image Types (*.jpg; *.png; *.gif; *.bmp)|*.jpg;*.jpeg;*.jpe;*.png;*.gif;*.bmp|All Files (*.*)|*.*"
            ' Only an existing file can be accepted, so the path written into the url() names a
            ' file that was present when chosen.
            .CheckFileExists = True
        End With

        If OFD.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The button's Tag holds the image path; ParseCSS also sets it when it reads a url()
            ' from the text.
            cmdCSSBGImage.Tag = OFD.FileName
            If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then

                Dim CSS As New clsCSS(txtCSS.Text)
                Dim Element As clsCSS.ElementList.Element = CSS.Elements.Find("body")

                If String.IsNullOrEmpty(Element.Name) Then
                    Element = New clsCSS.ElementList.Element("body", New clsCSS.StyleList)
                    CSS.Elements.Add(Element)
                End If

                Element.Styles.Add("background-color", "black")
                Element.Styles.Add("background-image", "url(" & Chr(34) & "file://" & Replace(cmdCSSBGImage.Tag, "\", "/") & Chr(34) & ")")
                Element.Styles.Add("background-position", "center center")
                Element.Styles.Add("background-repeat", "no-repeat")
                Element.Styles.Add("background-attachment", "fixed")
                Element.Styles.Add("background-size", "cover")
                ' No image option is set here; the reparse raised by this assignment finds a url()
                ' background and checks optCSSBGImage.
                txtCSS.Text = CSS.ToString()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Resets the stylesheet text and every style control to built-in defaults in one guarded pass.
    ''' </summary>
    Private Sub cmdCSSDefault_Click(sender As Object, e As System.EventArgs) Handles cmdCSSDefault.Click
        ' While the tag is set, the text and control changes below neither rewrite txtCSS nor
        ' reparse it; the controls are given their values directly.
        tabCSS.Tag = "Defaulting"
        ' The save in txtCSS_TextChanged is not guarded by the tag, so this text reaches the
        ' profile whenever SaveValues is set.
        txtCSS.Text = DefaultCSS
        optCSSBGGradient.Checked = True
        cmbCSSBGGradientAlign.SelectedIndex = 0
        txtCSSBGGradientColor1.SelectedColor = Color.FromArgb(255, 20, 20, 20)
        txtCSSBGGradientColor2.SelectedColor = Color.Black
        ' Falls back to the generic sans-serif family's name when that font is not in the list.
        If cmbCSSFontFamily.Items.Contains("Microsoft Sans Serif") Then
            cmbCSSFontFamily.Text = "Microsoft Sans Serif"
        Else
            cmbCSSFontFamily.Text = FontFamily.GenericSansSerif.Name
        End If
        cmbCSSFontSize.Text = "11pt"
        txtCSSTimestamp.SelectedColor = Color.White
        txtCSSUserColor.SelectedColor = Color.Yellow
        txtCSSSelfColor.SelectedColor = Color.Aqua
        txtCSSFriendColor.SelectedColor = Color.Lime
        txtCSSD2EmoteColor.SelectedColor = Color.Gray
        txtCSSTextColor.SelectedColor = Color.White
        txtCSSEmoteColor.SelectedColor = Color.Yellow
        txtCSSInfoColor.SelectedColor = Color.Yellow
        txtCSSErrorColor.SelectedColor = Color.Red
        txtCSSSuccessColor.SelectedColor = Color.Lime
        txtCSSWhisperColor.SelectedColor = Color.Gray
        txtCSSBroadcastColor.SelectedColor = Color.Orange
        txtCSSUserJoinColor.SelectedColor = Color.Lime
        txtCSSUserLeaveColor.SelectedColor = Color.Red
        ' Clearing the tag restores the normal two-way syncing for later edits.
        tabCSS.Tag = Nothing

    End Sub

    ''' <summary>
    ''' Every edit of the stylesheet text lands here, whether typed or written by a control handler.
    ''' </summary>
    Private Sub txtCSS_TextChanged(sender As Object, e As System.EventArgs) Handles txtCSS.TextChanged

        If SaveValues Then
            ' Line breaks are stored as the two characters backslash and n. Example: "a{}" CRLF
            ' "b{}" is stored as "a{}\nb{}"; tmrChooseProfile_Tick reverses this on load.
            Profiles(cmbProfile.SelectedIndex).Display.UI.CustomCSS = Replace(txtCSS.Text, vbCrLf, "\n")
        End If

        ' The reparse is skipped during guarded updates and while the form is hidden, which stops
        ' a control handler's rewrite from looping back into it.
        If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then
            ParseCSS()
        End If

    End Sub

    ''' <summary>
    ''' Reads the body rule and the text-colour rules from txtCSS and sets the matching controls;
    ''' properties that are absent leave their control unchanged.
    ''' </summary>
    Private Sub ParseCSS()
        ' Set for the whole parse so option and colour changes made here do not write back into
        ' txtCSS.
        tabCSS.Tag = "Parsing"

        Dim CSS As New clsCSS(txtCSS.Text)
        Dim Element As clsCSS.ElementList.Element = CSS.Elements.Find("body")

        ' Without a body rule the background and font controls are left as they are, but the text
        ' colours below are still read.
        If Not String.IsNullOrEmpty(Element.Name) Then

            Dim BGColor As String = Element.Styles.Find("background-color").Value
            Dim BGImage As String = Element.Styles.Find("background-image").Value
            Dim FontFam As String = Element.Styles.Find("font-family").Value
            Dim FontSize As String = Element.Styles.Find("font-size").Value

            If Not String.IsNullOrEmpty(BGColor) Then
                ' Read even in gradient mode, where the handlers here write black as the plain
                ' colour.
                txtCSSBGColor.SelectedColor = ColorStrToColor(BGColor)
            End If

            If Not String.IsNullOrEmpty(BGImage) Then

                If BGImage.StartsWith("-moz-linear-gradient") Then
                    optCSSBGGradient.Checked = True

                    ' Keeps the text after the first "(" and, on the next step, before the last
                    ' ")", leaving the gradient's arguments.
                    BGImage = BGImage.Substring(BGImage.IndexOf("("c) + 1)
                    Dim Params() As String = Nothing

                    BGImage = BGImage.Substring(0, BGImage.LastIndexOf(")"c))
                    ' "rgba(" does not contain "rgb(", so this branch handles only rgb() colours
                    ' and rgba() goes to the next one.
                    If BGImage.Contains("rgb(") Then
                        ReDim Params(2)
                        Params(0) = BGImage.Substring(0, BGImage.IndexOf(","))
                        BGImage = BGImage.Substring(BGImage.IndexOf(",") + 1).Trim()
                        ' A "),"; marks a functional first colour. Otherwise the first colour is a
                        ' name and ends at the next comma. Example: "top, Red, rgb(5,6,7)" gives
                        ' "Red", leaving "rgb(5,6,7)".
                        If BGImage.Contains("),") Then
                            Params(1) = BGImage.Substring(BGImage.IndexOf("rgb("))
                            Params(1) = Params(1).Substring(0, Params(1).IndexOf("),") + 1)
                            BGImage = BGImage.Substring(BGImage.IndexOf("),") + 2).Trim()
                        Else
                            Params(1) = BGImage.Substring(0, BGImage.IndexOf(","))
                            BGImage = BGImage.Substring(BGImage.IndexOf(",") + 1).Trim()
                        End If
                        If BGImage.Contains("))") Then
                            Params(2) = BGImage.Substring(BGImage.IndexOf("rgb("))
                            Params(2) = Params(2).Substring(0, Params(2).IndexOf(")"))
                        ElseIf BGImage.Contains(")") Then
                            Params(2) = BGImage.Substring(0, BGImage.LastIndexOf(")") + 1)
                        Else
                            Params(2) = BGImage
                        End If
                    Else
                        ' Example with the form this file writes: "left, rgba(10,20,30,128),
                        ' Black" splits into "left", "rgba(10,20,30,128)" and "Black".
                        If BGImage.Contains("rgba(") Then
                            ReDim Params(2)
                            Params(0) = BGImage.Substring(0, BGImage.IndexOf(","))
                            BGImage = BGImage.Substring(BGImage.IndexOf(",") + 1).Trim()
                            ' The first colour runs from "rgba(" through the ")" of the "),"; the
                            ' text after that pair is the second colour.
                            If BGImage.Contains("),") Then
                                Params(1) = BGImage.Substring(BGImage.IndexOf("rgba("))
                                Params(1) = Params(1).Substring(0, Params(1).IndexOf("),") + 1)
                                BGImage = BGImage.Substring(BGImage.IndexOf("),") + 2).Trim()
                            Else
                                Params(1) = BGImage.Substring(0, BGImage.IndexOf(","))
                                BGImage = BGImage.Substring(BGImage.IndexOf(",") + 1).Trim()
                            End If
                            If BGImage.Contains("))") Then
                                Params(2) = BGImage.Substring(BGImage.IndexOf("rgba("))
                                Params(2) = Params(2).Substring(0, Params(2).IndexOf(")"))
                            ElseIf BGImage.Contains(")") Then
                                ' A second colour such as "rgba(5,6,7,8)" ends at the last ")",
                                ' which is kept.
                                Params(2) = BGImage.Substring(0, BGImage.LastIndexOf(")") + 1)
                            Else
                                Params(2) = BGImage
                            End If
                        Else
                            ' Named colours only: at most three comma parts. Example: "top, Red,
                            ' Black" gives "top", "Red" and "Black".
                            Params = Split(BGImage, ",", 3)
                            ' Two parts mean the direction was left out, and "top" is assumed.
                            If Params.Length = 2 Then Params = New String() {"top", Params(0), Params(1)}
                        End If
                    End If

                    Params(0) = Params(0).Trim()
                    Params(1) = Params(1).Trim()
                    Params(2) = Params(2).Trim()

                    ' Vertical directions select alignment index 0 and horizontal ones index 1.
                    ' For "bottom" and "right" the colours are swapped so that colour 1 stays at
                    ' the top or left. Any other direction leaves the gradient controls unchanged.
                    Select Case Params(0).Trim.ToLower()
                        Case "top", "center top"
                            cmbCSSBGGradientAlign.SelectedIndex = 0
                            txtCSSBGGradientColor1.SelectedColor = ColorStrToColor(Params(1))
                            txtCSSBGGradientColor2.SelectedColor = ColorStrToColor(Params(2))

                        Case "bottom", "center bottom"
                            cmbCSSBGGradientAlign.SelectedIndex = 0
                            txtCSSBGGradientColor1.SelectedColor = ColorStrToColor(Params(2))
                            txtCSSBGGradientColor2.SelectedColor = ColorStrToColor(Params(1))

                        Case "left", "left center"
                            cmbCSSBGGradientAlign.SelectedIndex = 1
                            txtCSSBGGradientColor1.SelectedColor = ColorStrToColor(Params(1))
                            txtCSSBGGradientColor2.SelectedColor = ColorStrToColor(Params(2))

                        Case "right", "right center"
                            cmbCSSBGGradientAlign.SelectedIndex = 1
                            txtCSSBGGradientColor1.SelectedColor = ColorStrToColor(Params(2))
                            txtCSSBGGradientColor2.SelectedColor = ColorStrToColor(Params(1))
                    End Select
                Else
                    If BGImage.StartsWith("url") Then
                        optCSSBGImage.Checked = True
                        ' This accepts url(...) with or without quotes and with or without a scheme,
                        ' including the form written by cmdCSSBGImage_Click.
                        BGImage = BGImage.Substring(BGImage.IndexOf("(") + 1)
                        BGImage = BGImage.Substring(0, BGImage.LastIndexOf(")")).Trim().Trim(Chr(34), "'"c)
                        If BGImage.Contains("://") Then BGImage = BGImage.Substring(BGImage.IndexOf("://") + 3)
                        cmdCSSBGImage.Tag = BGImage
                    Else
                        ' A background image that is neither a gradient nor a url() falls back to
                        ' solid-colour mode.
                        optCSSBGColor.Checked = True
                    End If
                End If
            Else
                optCSSBGColor.Checked = True
            End If

            If Not String.IsNullOrEmpty(FontFam) Then
                ' Matched case-insensitively, and the item's own spelling is shown. A value with
                ' no exact item text match, such as a family list, leaves the box unchanged.
                For Each Item In cmbCSSFontFamily.Items
                    If String.Compare(Item, FontFam, True) = 0 Then
                        cmbCSSFontFamily.Text = Item
                        Exit For
                    End If
                Next
            End If

            If Not String.IsNullOrEmpty(FontSize) Then
                ' Copied as written, with no unit check.
                cmbCSSFontSize.Text = FontSize
            End If

        End If

        ' Each selector must match a rule name exactly; a missing rule or colour keeps whatever
        ' colour the box already shows.
        LoadTextColor(CSS, "td.timestamp", txtCSSTimestamp)
        LoadTextColor(CSS, "a.user", txtCSSUserColor)
        LoadTextColor(CSS, "a.self", txtCSSSelfColor)
        LoadTextColor(CSS, "a.friend", txtCSSFriendColor)
        LoadTextColor(CSS, "a.d2emote", txtCSSD2EmoteColor)
        LoadTextColor(CSS, "span.text", txtCSSTextColor)
        LoadTextColor(CSS, "span.emote", txtCSSEmoteColor)
        LoadTextColor(CSS, "span.info", txtCSSInfoColor)
        LoadTextColor(CSS, "span.error", txtCSSErrorColor)
        LoadTextColor(CSS, "span.success", txtCSSSuccessColor)
        LoadTextColor(CSS, "span.whisper", txtCSSWhisperColor)
        LoadTextColor(CSS, "span.broadcast", txtCSSBroadcastColor)
        LoadTextColor(CSS, ".joinleave .success", txtCSSUserJoinColor)
        LoadTextColor(CSS, ".joinleave .error", txtCSSUserLeaveColor)
        tabCSS.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Sets a colour box from the "color" property of the rule with the given selector.
    ''' </summary>
    Private Sub LoadTextColor(cCSS As clsCSS, Name As String, TextBox As ColorSelectorBox)
        Dim Element As clsCSS.ElementList.Element = cCSS.Elements.Find(Name)
        ' Here the missing-rule test is a null Styles list rather than an empty Name.
        If Element.Styles IsNot Nothing Then
            Dim ColorStr As String = Element.Styles.Find("color").Value
            If Not String.IsNullOrEmpty(ColorStr) Then
                TextBox.SelectedColor = ColorStrToColor(ColorStr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected profile into every control on the form in one pass.
    ''' </summary>
    Private Sub tmrChooseProfile_Tick(sender As Object, e As System.EventArgs) Handles tmrChooseProfile.Tick

        ' Stopped first so the load runs once per start of the timer.
        tmrChooseProfile.Stop()
        ' Cleared so control events during the load do not write partly loaded values back into
        ' the profile; set again at the end.
        SaveValues = False

        Dim Objects As BnetClient.cConfig = Profiles(cmbProfile.SelectedIndex)

        txtProfile.Text = Objects.Account.ProfileName
        txtAccount.Text = Objects.Account.Username
        txtPassword.Text = Objects.Account.Password
        txtEMail.Text = Objects.Account.EMail

        ' These indexes must follow the item order of cmbProduct. An unlisted product (a new
        ' profile has none) clears the selection, so no other profile's game is shown.
        Select Case Objects.Account.Client.Product
            Case BnetClient.GameType.DRTL : cmbProduct.SelectedIndex = 0
            Case BnetClient.GameType.DSHR : cmbProduct.SelectedIndex = 1
            Case BnetClient.GameType.D2DV : cmbProduct.SelectedIndex = 2
            Case BnetClient.GameType.D2XP : cmbProduct.SelectedIndex = 3
            Case BnetClient.GameType.DIII : cmbProduct.SelectedIndex = 4
            Case BnetClient.GameType.STAR : cmbProduct.SelectedIndex = 5
            Case BnetClient.GameType.SEXP : cmbProduct.SelectedIndex = 6
            Case BnetClient.GameType.SSHR : cmbProduct.SelectedIndex = 7
            Case BnetClient.GameType.JSTR : cmbProduct.SelectedIndex = 8
            Case BnetClient.GameType.SCII : cmbProduct.SelectedIndex = 9
            Case BnetClient.GameType.W2BN : cmbProduct.SelectedIndex = 10
            Case BnetClient.GameType.WAR3 : cmbProduct.SelectedIndex = 11
            Case BnetClient.GameType.W3XP : cmbProduct.SelectedIndex = 12
            Case BnetClient.GameType.WOW : cmbProduct.SelectedIndex = 13
            Case Else : cmbProduct.SelectedIndex = -1
        End Select
        ' SelectedIndexChanged fires only on a change. Called directly so that a profile of the same
        ' game as the previous one still gets its own key layout (the WAR3 expansion key box).
        cmbProduct_SelectedIndexChanged(sender, e)

        txtStatString.Text = Objects.Account.StatString
        chkSpawn.Checked = Objects.Account.Client.Spawn

        LoadKeys()

        txtHomeChannel.Text = Objects.Account.HomeChannel

        ' The second flag is true only for WAR3 and W3XP, which use their own gateway naming.
        LoadGateways(GameIsBN2(Objects.Account.Client.Product), (Objects.Account.Client.Product = BnetClient.GameType.WAR3 Or Objects.Account.Client.Product = BnetClient.GameType.W3XP))
        ' BN2 games, or no gateway list, show the raw server; otherwise the stored server is shown
        ' by its gateway name.
        If GameIsBN2(Objects.Account.Client.Product) OrElse BNServerNames.GetGateways Is Nothing Then
            cmbServer.Text = Objects.Server
        Else
            cmbServer.Text = BNServerNames.GetGatewayName(Objects.Server, (Objects.Account.Client.Product = BnetClient.GameType.WAR3 Or Objects.Account.Client.Product = BnetClient.GameType.W3XP))
        End If

        ' An empty gateway lookup falls back to the raw server text.
        If String.IsNullOrEmpty(cmbServer.Text) Then cmbServer.Text = Objects.Server
        If GameIsBN2(Objects.Account.Client.Product) Then
            ' Checked when the profile name matches the generated form. Example: user "bob" on
            ' server "eu1" matches "bob@eu".
            chkProfileName.Checked = (Objects.Account.ProfileName = Objects.Account.Username & "@" & Objects.Server.Substring(0, 2))
        Else
            chkProfileName.Checked = (Objects.Account.ProfileName = Objects.Account.Username & "@" & BNServerNames.GetGatewayName(Objects.Server, (Objects.Account.Client.Product = BnetClient.GameType.WAR3 Or Objects.Account.Client.Product = BnetClient.GameType.W3XP)))
        End If
        chkProfileName_CheckedChanged(sender, e)

        chkRealm.Checked = Objects.Account.Client.D2Realm

        chkPubAway.Checked = Objects.Display.PubAway
        ' An AutoAway of 0 means off; the minutes box then shows 20 as a starting value.
        chkAway.Checked = (Objects.AutoAway <> 0)
        If chkAway.Checked Then
            cmbAway.Value = Objects.AutoAway
        Else
            cmbAway.Value = 20
        End If
        chkAway_CheckedChanged(sender, e)

        chkUTF8.Checked = Objects.UTF8
        txtWhisFwd.Text = Objects.WhisFwd

        ' Clamped to 10 through 50000. Example: 5 shows 10 and 90000 shows 50000.
        If Objects.Display.MaxLines < 10 Then
            cmbLines.Value = 10
        ElseIf Objects.Display.MaxLines > 50000 Then
            cmbLines.Value = 50000
        Else
            cmbLines.Value = Objects.Display.MaxLines
        End If
        chkD2Emote.Checked = Objects.Display.D2Emote
        chkJoinLeave.Checked = Objects.Display.JoinLeave
        chkLog.Checked = Objects.LogChat
        chkSpam.Checked = Objects.Display.PreventSpam
        chkEmoticons.Checked = Objects.Display.Emoticons
        txtTimeStamp.Text = Objects.Display.TimeStamp
        cmbWhisWin.SelectedIndex = Objects.Display.WhisWin
        chkRichText.Checked = Objects.Display.RichText
        chkAccountInfo.Checked = Objects.Display.AccountInfo
        chkUDP.Checked = Objects.Account.Client.UDPPlug
        chkAutoConnect.Checked = Objects.AutoConnect
        chkAds.Checked = Objects.Display.GetAds

        ' Values 0 to 3 select that list index; anything higher selects index 4 and puts the
        ' number in txtPing. Example: 250 selects index 4 and shows "250"; 2 selects index 2 with
        ' txtPing disabled at "1".
        cmbPing.SelectedIndex = IIf(Objects.PingSpoof < 4, Objects.PingSpoof, 4)
        txtPing.Enabled = (Objects.PingSpoof > 3)
        If Objects.PingSpoof > 3 Then
            txtPing.Text = Objects.PingSpoof
        Else
            txtPing.Text = 1
        End If

        chkReconnect.Checked = Objects.AutoReconnect
        ' A stored value of 2 or less counts as unset, and 3, 7200 and 1800 are shown instead.
        If Objects.DefaultReconnect > 2 Then
            cmbDefaultReconnect.Value = Objects.DefaultReconnect
        Else
            cmbDefaultReconnect.Value = 3
        End If
        If Objects.RefusedReconnect > 2 Then
            cmbRefusedReconnect.Value = Objects.RefusedReconnect
        Else
            cmbRefusedReconnect.Value = 7200
        End If
        If Objects.ResetReconnect > 2 Then
            cmbResetReconnect.Value = Objects.ResetReconnect
        Else
            cmbResetReconnect.Value = 1800
        End If
        chkReconnect_CheckedChanged(chkReconnect, e)

        chkProxy.Checked = Objects.Proxy.Use
        ' Anything that does not split into four dotted parts shows 127.0.0.1.
        If Split(Objects.Proxy.IP.ToString, ".").Length = 4 Then
            txtProxyIP1.Text = Split(Objects.Proxy.IP.ToString, ".")(0)
            txtProxyIP2.Text = Split(Objects.Proxy.IP.ToString, ".")(1)
            txtProxyIP3.Text = Split(Objects.Proxy.IP.ToString, ".")(2)
            txtProxyIP4.Text = Split(Objects.Proxy.IP.ToString, ".")(3)
        Else
            txtProxyIP1.Text = "127"
            txtProxyIP2.Text = "0"
            txtProxyIP3.Text = "0"
            txtProxyIP4.Text = "1"
        End If
        If Objects.Proxy.Port > 0 Then
            cmbProxyPort.Value = Objects.Proxy.Port
        Else
            cmbProxyPort.Value = 1080
        End If
        ' An unlisted proxy type leaves the proxy option buttons as they were.
        Select Case Objects.Proxy.Ver
            Case BnetClient.ProxyType.SOCKS4 : optSOCKS4.Checked = True
            Case BnetClient.ProxyType.SOCKS5 : optSOCKS5.Checked = True
            Case BnetClient.ProxyType.HTTP : optHTTP.Checked = True
        End Select
        chkProxy_CheckedChanged(sender, e)

        ' An idle time of 0 or less shows 1.
        cmbIdleTime.Value = IIf(Objects.Idle.IdleTime > 0, Objects.Idle.IdleTime, 1)
        chkIdleSongChange.Checked = Objects.Idle.IdleOnSong
        ' The three preset texts map to their option buttons; any other text, empty included, is
        ' shown as custom idle text.
        Select Case Objects.Idle.IdleText
            Case "/me Uptime [Sys: %u][Bot: %b][Net: %o]"
                optIdleUptime.Checked = True
                optIdleVer.Checked = False
                optIdleSong.Checked = False
                optIdleText.Checked = False
                txtIdleText.Text = String.Empty
            Case "/me is running %v"
                optIdleVer.Checked = True
                optIdleSong.Checked = False
                optIdleText.Checked = False
                optIdleUptime.Checked = False
                txtIdleText.Text = String.Empty
            Case "/me is listening to %s"
                optIdleText.Checked = False
                optIdleUptime.Checked = False
                optIdleVer.Checked = False
                optIdleSong.Checked = True
                txtIdleText.Text = String.Empty
            Case Else
                optIdleText.Checked = True
                optIdleUptime.Checked = False
                optIdleVer.Checked = False
                optIdleSong.Checked = False
                txtIdleText.Text = Objects.Idle.IdleText
        End Select
        chkIdle.Checked = Objects.Idle.IdleOn
        chkIdle_CheckedChanged(sender, e)

        If String.IsNullOrEmpty(Objects.Display.UI.CustomCSS) Then
            ' Runs while SaveValues is still cleared, so the defaults are shown but the profile's
            ' custom CSS stays empty until it is edited.
            cmdCSSDefault_Click(sender, e)  'Use default, no custom CSS has been selected
        Else
            ' Guarded so the assignment does not reparse; the parse is made explicitly once the
            ' tag is cleared, even while the form is hidden.
            tabCSS.Tag = "Loading"
            txtCSS.Text = Replace(Objects.Display.UI.CustomCSS, "\n", vbCrLf)
            tabCSS.Tag = Nothing
            ParseCSS()
        End If

        'Release access object
        Objects = Nothing

        ' From here on, edits are written into the selected profile.
        SaveValues = True

    End Sub

    ''' <summary>
    ''' Persists every in-memory profile, then has the main form reload its profile list.
    ''' </summary>
    Private Sub cmdApply_Click(sender As Object, e As System.EventArgs) Handles cmdApply.Click

        ' Disabled so no edits land during the save.
        Me.Enabled = False

        ' Stored profiles beyond the in-memory array are removed. Example: with 5 stored and 3 in
        ' memory, indexes 4 and then 3 are removed.
        If UBound(Profiles) < ProfileCount() - 1 Then
            For i = ProfileCount() - 1 To UBound(Profiles) + 1 Step -1
                RemoveSettings(i)
            Next
        End If

        ' Profiles are stored by array index, so index i in memory replaces stored profile i.
        For i = 0 To UBound(Profiles)
            SaveSettings(i, Profiles(i))
        Next

        frmMain.LoadProfiles(False)

        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Solid-colour mode: strips every image and gradient property from the body rule and writes
    ''' the chosen colour as the background.
    ''' </summary>
    Private Sub txtCSSBGColor_SelectColor(sender As Object, e As EventArgs) Handles txtCSSBGColor.SelectColor

        If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then

            Dim CSS As New clsCSS(txtCSS.Text)
            Dim Element As clsCSS.ElementList.Element = CSS.Elements.Find("body")

            If String.IsNullOrEmpty(Element.Name) Then
                Element = New clsCSS.ElementList.Element("body", New clsCSS.StyleList)
                CSS.Elements.Add(Element)
            End If

            Element.Styles.Remove("background-image")
            Element.Styles.Remove("background-position")
            Element.Styles.Remove("background-repeat")
            Element.Styles.Remove("background-attachment")
            Element.Styles.Remove("background-size")
            ' Written through ColorToRGBA, so a value that matches a known colour is stored by its
            ' name.
            Element.Styles.Add("background-color", ColorToRGBA(txtCSSBGColor.SelectedColor))
            txtCSS.Text = CSS.ToString()

        End If

    End Sub

    ''' <summary>
    ''' Rewrites the gradient exactly as optCSSBGGradient_CheckedChanged does, with the newly chosen
    ''' first colour.
    ''' </summary>
    Private Sub txtCSSBGGradientColor1_SelectColor(sender As Object, e As EventArgs) Handles txtCSSBGGradientColor1.SelectColor

        If String.IsNullOrEmpty(tabCSS.Tag) And Me.Visible Then

            Dim CSS As New clsCSS(txtCSS.Text)
            Dim Element As clsCSS.ElementList.Element = CSS.Elements.Find("body")

            If String.IsNullOrEmpty(Element.Name) Then
                Element = New clsCSS.ElementList.Element("body", New clsCSS.StyleList)
                CSS.Elements.Add(Element)
            End If

            Element.Styles.Remove("background-position")
            Element.Styles.Remove("background-size")
            Element.Styles.Add("background-color", "black")
            Element.Styles.Add("background-image", "-moz-linear-gradient(" & IIf(cmbCSSBGGradientAlign.SelectedIndex = 0, "top", "left") & ", " & ColorToRGBA(txtCSSBGGradientColor1.SelectedColor) & ", " & ColorToRGBA(txtCSSBGGradientColor2.SelectedColor) & ")")
            Element.Styles.Add("background-repeat", "no-repeat")
            Element.Styles.Add("background-attachment", "fixed")
            txtCSS.Text = CSS.ToString()

        End If

    End Sub

End Class
