' Turns mouse-up events from the embedded Gecko browser into chat-control events, clipboard copies
' and inline login prompts. The single handler first records whether the view sits at the bottom,
' resets the page if its title is not the chat page, and copies any selected text to the
' clipboard. It then dispatches on the clicked element: a named anchor, an element inside a named
' anchor, a YouTube frame, or an input button from a prompt this handler injected. The BADPASS
' anchors build login or password-change forms inside the anchor's parent. The buttons of those
' forms read their fields back into BadPassUser, BadPassOldPass and BadPassPass before calling
' EndBadPass, so a form has to be injected before its buttons can act. Each path that does not
' exit early ends by raising the control's own MouseUp.
Option Strict On
Option Explicit On

Imports Gecko
Imports Gecko.DOM
Imports FreeImageAPI

Partial Public Class GeckoChat
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Runs on every mouse-up in gwBrowse. Anchor clicks set e.Handled and are routed by their name
    ''' attribute and href. Input clicks are routed by element id. The WinForms MouseEventArgs built
    ''' throughout reuse the Gecko button value cast straight to MouseButtons, a click count of 1,
    ''' the client coordinates and a wheel delta of 0.
    ''' </summary>
    Private Sub gwBrowse_DomMouseUp(sender As Object, e As Gecko.DomMouseEventArgs) Handles gwBrowse.DomMouseUp
        ' Captured before the IsLoaded check, so GoDownOnFocus is refreshed on every mouse-up,
        ' even before the page has loaded.
        GoDownOnFocus = isAtBottom()
        If IsLoaded = False Then Exit Sub

        ' If the browser shows any page other than the chat page, Clear() runs, and handling then
        ' continues with the same event target.
        If gwBrowse.DocumentTitle <> "Entelechy ChatBox" Then
            Clear()
        End If

        If Me.InvokeRequired Then Debug.Print("INVOKE THIS SHIT")

        ' Copy-on-select: any selection is copied, the selection is dropped, and the clipboard is
        ' rewritten so each tab plus CRLF pair becomes one space. For example, "a" & vbTab &
        ' vbCrLf & "b" becomes "a b". An empty clipboard result leaves both the selection and the
        ' clipboard untouched.
        If gwBrowse.CanCopySelection Then
            gwBrowse.CopySelection()
            Dim objClipText = Clipboard.GetText
            If Not String.IsNullOrEmpty(objClipText) Then
                gwBrowse.SelectNone()
                Clipboard.SetText(Replace(objClipText, vbTab & vbCrLf, " "))
            End If
        End If

        ' A null target skips all dispatching but still reaches the MouseUp raised at the end.
        If e.Target IsNot Nothing Then
            ' The branch is chosen by the target's lower-cased tag: the anchor itself, then a
            ' parent anchor, then a YouTube frame, then an input.
            If CType(e.Target, GeckoElement).TagName.ToLower = "a" Then
                ' Marked handled for every anchor, including anchors with no name attribute. Those
                ' unnamed anchors fall through to the final MouseUp.
                e.Handled = True
                If Not String.IsNullOrEmpty(CType(e.Target, GeckoElement).GetAttribute("name")) Then
                    Select Case CType(e.Target, GeckoElement).GetAttribute("name")
                        ' For URL anchors the href carries a leading "#" marker that is stripped
                        ' before HyperlinkClick is raised.
                        Case "URL"
                            If e.Button = GeckoMouseButton.Left Then
                                If Not String.IsNullOrEmpty(CType(e.Target, GeckoElement).GetAttribute("href")) AndAlso Not CType(e.Target, GeckoElement).GetAttribute("href") = "#" AndAlso Not CType(e.Target, GeckoElement).GetAttribute("href").StartsWith("##") Then
                                    RaiseEvent HyperlinkClick(Me, New LinkClickEventArgs(CType(e.Target, GeckoElement).GetAttribute("href").Substring(1), New System.Windows.Forms.MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0)))
                                    Exit Sub
                                End If
                            Else
                                ' Any other button also accepts "##" links, which lose both marks.
                                ' For example, "##abc" gives "abc", while "#abc" gives "abc" by
                                ' dropping one.
                                If Not String.IsNullOrEmpty(CType(e.Target, GeckoElement).GetAttribute("href")) AndAlso Not CType(e.Target, GeckoElement).GetAttribute("href") = "#" Then
                                    Dim strLink As String = CType(e.Target, GeckoElement).GetAttribute("href")
                                    If strLink.StartsWith("##") Then
                                        RaiseEvent HyperlinkClick(Me, New LinkClickEventArgs(CType(e.Target, GeckoElement).GetAttribute("href").Substring(2), New System.Windows.Forms.MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0))) '   URIs that start with a double "#" are sent without both "#"
                                    Else
                                        RaiseEvent HyperlinkClick(Me, New LinkClickEventArgs(CType(e.Target, GeckoElement).GetAttribute("href").Substring(1), New System.Windows.Forms.MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0))) '   Regular URIs only have 1 "#" removed
                                    End If
                                End If
                            End If
                            ' Every URL click leaves here, whether or not HyperlinkClick fired, so
                            ' these clicks never raise MouseUp.
                            Exit Sub

                        ' CONRET maps "#OK" to EndReconnect(True) and "#CANCEL" to
                        ' EndReconnect(False). Any other href does nothing, and the MouseUp at the
                        ' end is still raised.
                        Case "CONRET"
                            Select Case CType(e.Target, GeckoElement).GetAttribute("href")
                                Case "#OK"
                                    EndReconnect(True)
                                Case "#CANCEL"
                                    EndReconnect(False)
                            End Select

                        Case "FULL"
                            ' FULL ignores the href entirely and continues on to the final
                            ' MouseUp.
                            RaiseEvent EndJoinRetry()

                        ' The href picks the outcome code for EndBadPass: #CREATE is 1, #RESET is
                        ' 2, #LOGIN is 3 and #CANCEL is 4. The saveLogin and savePass buttons
                        ' below reuse 3 and add 5. #CHANGE and #CHANGEP build inline forms instead
                        ' of calling EndBadPass.
                        Case "BADPASS"
                            Select Case CType(e.Target, GeckoElement).GetAttribute("href")
                                Case "#CREATE"
                                    EndBadPass(1)
                                Case "#CHANGE"
                                    ' Before the form is shown, the timer is stopped and
                                    ' BadPassLeft is set to -1. DontFocus stays True while the
                                    ' form is open; the login, change and cancel buttons set it
                                    ' back to False, while the show/hide toggles leave it alone.
                                    tmrBadPass.Enabled = False
                                    BadPassLeft = -1
                                    DontFocus = True
                                    ' The stylesheet selectors must match the class and id
                                    ' attributes in the HTML built below (promptTable, promptText,
                                    ' promptButton, passButton, username, password, saveLogin,
                                    ' noSaveLogin). Otherwise the form renders unstyled.
                                    Dim objCSS As New clsCSS
                                    objCSS.Elements.Add(".promptTable", New clsCSS.StyleList(New clsCSS.StyleList.Style("display", "inline-block"),
                                                                                                       New clsCSS.StyleList.Style("vertical-align", "middle"),
                                                                                                       New clsCSS.StyleList.Style("font-size", "11px"),
                                                                                                       New clsCSS.StyleList.Style("color", "white")))

                                    objCSS.Elements.Add(".promptText", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"),
                                                                                                      New clsCSS.StyleList.Style("border", "1px solid white"),
                                                                                                      New clsCSS.StyleList.Style("color", "white"),
                                                                                                      New clsCSS.StyleList.Style("font-size", "10px")))

                                    objCSS.Elements.Add(".promptText:hover, .promptText:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#202020")))

                                    objCSS.Elements.Add(".promptButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"),
                                                                                                        New clsCSS.StyleList.Style("border", "1px solid white"),
                                                                                                        New clsCSS.StyleList.Style("border-radius", "2px"),
                                                                                                        New clsCSS.StyleList.Style("color", "white"),
                                                                                                        New clsCSS.StyleList.Style("font-size", "10px")))

                                    objCSS.Elements.Add(".promptButton:hover", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#404040")))

                                    objCSS.Elements.Add(".promptButton:hover:active", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"),
                                                                                                        New clsCSS.StyleList.Style("outline", "none")))

                                    objCSS.Elements.Add(".promptButton:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("outline", "dotted thin white")))

                                    objCSS.Elements.Add(".passButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "20px")))

                                    objCSS.Elements.Add("#username", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "100px")))

                                    objCSS.Elements.Add("#password", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "78px")))

                                    objCSS.Elements.Add("#saveLogin, #noSaveLogin", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "100%")))

                                    ' This is measured before the HTML is replaced, because the
                                    ' form changes the page height. It is True when the space
                                    ' below the scroll top is less than the visible height plus
                                    ' ScrollGive. For example, with ScrollHeight 1000, ScrollTop
                                    ' 700, OffsetHeight 290 and ScrollGive 20, 300 < 310 gives
                                    ' True.
                                    Dim bolBottomScroll As Boolean = CType(Me.gwBrowse.Document, GeckoDomDocument).DocumentElement.ScrollHeight - CType(Me.gwBrowse.Document, GeckoDomDocument).DocumentElement.ScrollTop < CType(Me.gwBrowse.Document, GeckoDomDocument).DocumentElement.OffsetHeight + ScrollGive

                                    ' The parent's whole content is replaced, so the clicked
                                    ' anchor and any sibling text in that parent disappear.
                                    Dim objElement As GeckoHtmlElement = CType(CType(e.Target, GeckoNode).ParentElement, GeckoHtmlElement) '    Grab the parent of the <a> element that was clicked
                                    ' BadPassUser and BadPassOldPass are HTML-encoded into the
                                    ' value attributes so quotes cannot end the attribute.
                                    ' BadPassMessage and the resource strings are inserted as they
                                    ' are.
                                    objElement.InnerHtml = "<style type=""text/css"">" & vbCrLf &
                                                           objCSS.ToString & vbCrLf &
                                                           "</style>" & vbCrLf &
                                                           BadPassMessage & " [" &
                                                           "<table id=""passTable"" class=""promptTable""><tr><td>" &                    '    Surrouned in some table HTML
                                                                "<table>" &
                                                                "<tr><td><label for=""username"">" & ResMan.GetString("LBL_USERNAME") & "</label></td><td colspan=""2""><input type=""text"" class=""promptText"" id=""username"" value=""" & System.Net.WebUtility.HtmlEncode(BadPassUser) & """ title=""" & ResMan.GetString("TXT_USERNAME_TT") & """ /></tr>" &
                                                                "<tr><td><label for=""password"">" & ResMan.GetString("LBL_PASSWORD") & "</label></td><td><input type=""password"" class=""promptText"" id=""password"" value=""" & System.Net.WebUtility.HtmlEncode(BadPassOldPass) & """ title=""" & ResMan.GetString("TXT_PASSWORD_TT") & """ /></td><td style=""text-align: right;""><input type=""submit"" class=""promptButton passButton"" value=""*"" id=""togglePass"" title=""" & ResMan.GetString("TT_TOGGLEPASS") & """ /></td></tr>" &
                                                                "</table>" &
                                                           "</td><td>" &
                                                                "<table>" &
                                                                "<tr><td><input type=""submit"" class=""promptButton"" value=""" & ResMan.GetString("CMD_LOGIN") & """ id=""saveLogin"" title=""" & ResMan.GetString("CMD_LOGIN_TT") & """ /></td></tr>" &
                                                                "<tr><td style=""text-align: right;""><input type=""submit"" class=""promptButton"" value=""" & ResMan.GetString("CMD_CANCEL") & """ id=""noSaveLogin"" title=""" & ResMan.GetString("CMD_CANCELLOGIN_TT") & """ /></td></tr>" &
                                                                "</table>" &
                                                           "</td></tr></table>]"                            '    Add in the username box and cancel/login buttons

                                    ' If the view was at the bottom, the last tr in the document
                                    ' is scrolled into view with alignToTop False, so its lower
                                    ' edge meets the bottom of the view. The form's own rows count
                                    ' among these tr elements.
                                    If bolBottomScroll AndAlso CType(gwBrowse.Document, GeckoDomDocument).GetElementsByTagName("tr").Count > 0 Then CType(gwBrowse.Document, GeckoDomDocument).GetElementsByTagName("tr").Last.ScrollIntoView(False)


                                ' Same steps as #CHANGE, but the form has current and new password
                                ' fields. Here .promptText sets a fixed 80px width rather than
                                ' per-id widths, and the buttons are savePass and noSavePass.
                                Case "#CHANGEP"
                                    tmrBadPass.Enabled = False
                                    BadPassLeft = -1
                                    DontFocus = True
                                    Dim objCSS As New clsCSS
                                    objCSS.Elements.Add(".promptTable", New clsCSS.StyleList(New clsCSS.StyleList.Style("display", "inline-block"),
                                                                                                       New clsCSS.StyleList.Style("vertical-align", "middle"),
                                                                                                       New clsCSS.StyleList.Style("font-size", "11px"),
                                                                                                       New clsCSS.StyleList.Style("color", "white")))

                                    objCSS.Elements.Add(".promptText", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"),
                                                                                                      New clsCSS.StyleList.Style("border", "1px solid white"),
                                                                                                      New clsCSS.StyleList.Style("color", "white"),
                                                                                                      New clsCSS.StyleList.Style("font-size", "10px"),
                                                                                                      New clsCSS.StyleList.Style("width", "80px")))

                                    objCSS.Elements.Add(".promptText:hover, .promptText:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#202020")))

                                    objCSS.Elements.Add(".promptButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"),
                                                                                                        New clsCSS.StyleList.Style("border", "1px solid white"),
                                                                                                        New clsCSS.StyleList.Style("border-radius", "2px"),
                                                                                                        New clsCSS.StyleList.Style("color", "white"),
                                                                                                        New clsCSS.StyleList.Style("font-size", "10px")))

                                    objCSS.Elements.Add(".promptButton:hover", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#404040")))

                                    objCSS.Elements.Add(".promptButton:hover:active", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"),
                                                                                                        New clsCSS.StyleList.Style("outline", "none")))

                                    objCSS.Elements.Add(".promptButton:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("outline", "dotted thin white")))

                                    objCSS.Elements.Add(".passButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "20px")))

                                    objCSS.Elements.Add("#savePass, #noSavePass", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "100%")))

                                    ' Measured before the form is inserted, for the same reason as
                                    ' in the #CHANGE branch.
                                    Dim bolBottomScroll As Boolean = CType(Me.gwBrowse.Document, GeckoDomDocument).DocumentElement.ScrollHeight - CType(Me.gwBrowse.Document, GeckoDomDocument).DocumentElement.ScrollTop < CType(Me.gwBrowse.Document, GeckoDomDocument).DocumentElement.OffsetHeight + ScrollGive

                                    Dim objElement As GeckoHtmlElement = CType(CType(e.Target, GeckoNode).ParentElement, GeckoHtmlElement) '    Grab the parent of the <a> element that was clicked
                                    ' BadPassOldPass prefills the current password and BadPassPass
                                    ' the new one, both HTML-encoded into their value attributes.
                                    objElement.InnerHtml = "<style type=""text/css"">" & vbCrLf &
                                                           objCSS.ToString & vbCrLf &
                                                           "</style>" & vbCrLf &
                                                           BadPassMessage & " [" &
                                                           "<table id=""passTable"" class=""promptTable""><tr><td>" &                    '    Surrouned in some table HTML
                                                                "<table>" &
                                                                "<tr><td><label for=""oldpassword"">" & ResMan.GetString("LBL_PASSWORD_CUR") & "</label></td><td><input type=""password"" class=""promptText"" id=""oldpassword"" value=""" & System.Net.WebUtility.HtmlEncode(BadPassOldPass) & """ title=""" & ResMan.GetString("TXT_PASSWORD_CUR_TT") & """ /><td><input type=""submit"" class=""promptButton passButton"" value=""*"" id=""toggleOldPass"" title=""" & ResMan.GetString("CMD_TOGGLEPASS_CUR") & """ /></td></tr>" &
                                                                "<tr><td><label for=""newpassword"">" & ResMan.GetString("LBL_PASSWORD_NEW") & "</label></td><td><input type=""password"" class=""promptText"" id=""newpassword"" value=""" & System.Net.WebUtility.HtmlEncode(BadPassPass) & """ title=""" & ResMan.GetString("TXT_PASSWORD_NEW_TT") & """ /></td><td><input type=""submit"" class=""promptButton passButton"" value=""*"" id=""toggleNewPass"" title=""" & ResMan.GetString("CMD_TOGGLEPASS_NEW_TT") & """ /></td></tr>" &
                                                                "</table>" &
                                                           "</td><td>" &
                                                                "<table>" &
                                                                "<tr><td><input type=""submit"" class=""promptButton"" value=""" & ResMan.GetString("CMD_CHANGE") & """ id=""savePass"" title=""" & ResMan.GetString("CMD_CHANGEPASS_TT") & """ /></td></tr>" &
                                                                "<tr><td style=""text-align: right;""><input type=""submit"" class=""promptButton"" value=""" & ResMan.GetString("CMD_CANCEL") & """ id=""noSavePass"" title=""" & ResMan.GetString("CMD_CANCELPASS_TT") & """ /></td></tr>" &
                                                                "</table>" &
                                                           "</td></tr></table>]"                            '    Add in the password boxes and change/cancel buttons

                                    ' Keeps the view pinned to the bottom after the password form
                                    ' grows the page, as in the #CHANGE branch.
                                    If bolBottomScroll AndAlso CType(gwBrowse.Document, GeckoDomDocument).GetElementsByTagName("tr").Count > 0 Then CType(gwBrowse.Document, GeckoDomDocument).GetElementsByTagName("tr").Last.ScrollIntoView(False)


                                Case "#RESET"
                                    EndBadPass(2)

                                Case "#LOGIN"
                                    EndBadPass(3)

                                Case "#CANCEL"
                                    EndBadPass(4)

                            End Select

                        ' Any other non-empty name is treated as a user name and passed on
                        ' unchanged in NameClickEventArgs. The handler then exits without MouseUp.
                        Case Else
                            RaiseEvent UserNameClick(Me, New NameClickEventArgs(CType(e.Target, GeckoElement).GetAttribute("name"), New System.Windows.Forms.MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0)))
                            Exit Sub
                    End Select
                End If

            ElseIf e.Target.Parent IsNot Nothing AndAlso CType(e.Target.Parent, GeckoElement).TagName.ToLower = "a" Then
                ' Clicks on a child of an anchor, such as an image thumbnail, are routed through
                ' the parent anchor's name and href.
                e.Handled = True
                If Not String.IsNullOrEmpty(CType(e.Target.Parent, GeckoElement).GetAttribute("name")) Then
                    Select Case CType(e.Target.Parent, GeckoElement).GetAttribute("name")
                        ' THUMBURL behaves like a left-click URL for every button: "##" links and
                        ' "#" are ignored and one leading character is stripped. With no Exit Sub
                        ' here, MouseUp is still raised afterwards, unlike URL clicks.
                        Case "THUMBURL"
                            If Not String.IsNullOrEmpty(CType(e.Target.Parent, GeckoElement).GetAttribute("href")) AndAlso Not CType(e.Target.Parent, GeckoElement).GetAttribute("href") = "#" AndAlso Not CType(e.Target.Parent, GeckoElement).GetAttribute("href").StartsWith("##") Then
                                RaiseEvent HyperlinkClick(Me, New LinkClickEventArgs(CType(e.Target.Parent, GeckoElement).GetAttribute("href").Substring(1), New System.Windows.Forms.MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0)))
                            End If

                        Case Else
                            ' Any other parent name is handed on as a user-name click, and the
                            ' handler exits before MouseUp.
                            RaiseEvent UserNameClick(Me, New NameClickEventArgs(CType(e.Target.Parent, GeckoElement).GetAttribute("name"), New System.Windows.Forms.MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0)))
                            Exit Sub
                    End Select
                End If

            ElseIf (CType(e.Target, GeckoElement).TagName.ToLower = "iframe" AndAlso CType(e.Target, GeckoElement).GetAttribute("class") = "youtube-player") Or CType(e.Target, GeckoNode).OwnerDocument.Url.Host = "www.youtube.com" Then
                Exit Sub

            ElseIf CType(e.Target, GeckoElement).TagName.ToLower = "input" Then
                ' These ids belong to the prompt forms injected above, or to the e-mail and
                ' password prompts that use the CHANGE_E and CHANGE_P spans.
                Select Case e.Target.Id
                    ' The typed values are stored before EndBadPass(3), so the login uses the
                    ' edited user name and password rather than the prefilled ones. Code 3 is the
                    ' same one the #LOGIN link uses.
                    Case "saveLogin"
                        Dim objUser As GeckoInputElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("username"), GeckoInputElement)
                        Dim objPass As GeckoInputElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("password"), GeckoInputElement)

                        BadPassUser = objUser.Value
                        BadPassOldPass = objPass.Value

                        DontFocus = False

                        EndBadPass(3)

                    ' The current and new passwords are stored first, then outcome 5 is reported.
                    Case "savePass"
                        Dim objOldPass As GeckoInputElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("oldpassword"), GeckoInputElement)
                        Dim objNewPass As GeckoInputElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("newpassword"), GeckoInputElement)

                        BadPassOldPass = objOldPass.Value
                        BadPassPass = objNewPass.Value

                        DontFocus = False

                        EndBadPass(5)

                    ' Cancelling either form goes through UpdateBadPass rather than EndBadPass, so
                    ' no outcome code is reported.
                    Case "noSaveLogin", "noSavePass"
                        DontFocus = False

                        UpdateBadPass()

                    ' Flips the input type between password and text, which shows or hides the
                    ' typed characters. Any type other than "password" switches back to
                    ' "password".
                    Case "togglePass"
                        Dim objToggle As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("password")

                        If objToggle.GetAttribute("type") = "password" Then
                            objToggle.SetAttribute("type", "text")
                        Else
                            objToggle.SetAttribute("type", "password")
                        End If

                    ' Same show/hide flip for the current-password field of the #CHANGEP form.
                    Case "toggleOldPass"
                        Dim objToggle As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("oldpassword")

                        If objToggle.GetAttribute("type") = "password" Then
                            objToggle.SetAttribute("type", "text")
                        Else
                            objToggle.SetAttribute("type", "password")
                        End If

                    ' Same show/hide flip for the new-password field of the #CHANGEP form.
                    Case "toggleNewPass"
                        Dim objToggle As GeckoElement = CType(gwBrowse.Document, GeckoDomDocument).GetElementById("newpassword")

                        If objToggle.GetAttribute("type") = "password" Then
                            objToggle.SetAttribute("type", "text")
                        Else
                            objToggle.SetAttribute("type", "password")
                        End If

                    ' The address is read before the CHANGE_E span is removed from its parent,
                    ' which takes the prompt off the page. EMailChange is then raised with the
                    ' value read.
                    Case "cmdSetEMail"
                        Dim objTxt As GeckoInputElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("txtEMail"), GeckoInputElement)
                        Dim strMail As String = objTxt.Value
                        Dim objSpan As GeckoHtmlElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("CHANGE_E"), GeckoHtmlElement)

                        objSpan.Parent.RemoveChild(objSpan)
                        DontFocus = False
                        RaiseEvent EMailChange(strMail)

                    ' Removes the e-mail prompt without raising EMailChange.
                    Case "cmdNoEMail"
                        Dim objSpan As GeckoHtmlElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("CHANGE_E"), GeckoHtmlElement)

                        objSpan.Parent.RemoveChild(objSpan)
                        DontFocus = False

                    ' Mirrors cmdSetEMail: the value is read from txtPassword first, the CHANGE_P
                    ' span is removed, then PassChange is raised.
                    Case "cmdSetPassword"
                        Dim objTxt As GeckoInputElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("txtPassword"), GeckoInputElement)
                        Dim strPass As String = objTxt.Value
                        Dim objSpan As GeckoHtmlElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("CHANGE_P"), GeckoHtmlElement)

                        objSpan.Parent.RemoveChild(objSpan)
                        DontFocus = False
                        RaiseEvent PassChange(strPass)

                    ' Removes the password prompt without raising PassChange.
                    Case "cmdNoPassword"
                        Dim objSpan As GeckoHtmlElement = CType(CType(gwBrowse.Document, GeckoDomDocument).GetElementById("CHANGE_P"), GeckoHtmlElement)

                        objSpan.Parent.RemoveChild(objSpan)
                        DontFocus = False

                End Select

            End If
        End If

        ' Raised for every click that reaches here: non-anchor targets, unnamed anchors, CONRET,
        ' FULL, BADPASS, THUMBURL and all input buttons.
        RaiseEvent MouseUp(Me, New System.Windows.Forms.MouseEventArgs(CType(CInt(e.Button), MouseButtons), 1, e.ClientX, e.ClientY, 0))

    End Sub

End Class
