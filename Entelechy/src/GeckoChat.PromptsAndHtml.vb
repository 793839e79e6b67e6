Imports System.Net
Imports System.Text.RegularExpressions

Partial Public Class GeckoChat
    Inherits UserControl


    Public Sub ShowChangeEMail(ByVal ctType As ChatType, ByVal sName As String,
                   ByVal sMessage As String, ByVal sDefault As String)
        If Not IsLoaded Then Exit Sub

        AddChat(ctType, sName, sMessage, "CHANGE_E", Nothing, Nothing)

        Dim sStyle As clsCSS
        Dim tBody As Gecko.GeckoHtmlElement
        Dim tTable As Gecko.GeckoHtmlElement
        Dim sBuffer As String
        Dim bScroll As Boolean

        tTable = gwBrowse.Document.GetHtmlElementById("CHANGE_E")
        tBody = tTable.LastChild.LastChild.LastChild.LastChild.LastChild.LastChild

        If gwBrowse.Document.DocumentElement.ScrollHeight - gwBrowse.Document.DocumentElement.ScrollTop < gwBrowse.Document.DocumentElement.OffsetHeight + ScrollGive Then
            bScroll = True
        End If

        sStyle = New clsCSS
        With sStyle.Elements
            .Add(".promptTable", New clsCSS.StyleList(New clsCSS.StyleList.Style("display", "inline-block"), New clsCSS.StyleList.Style("vertical-align", "middle"),
                                                      New clsCSS.StyleList.Style("font-size", "11px"), New clsCSS.StyleList.Style("color", "white")))

            .Add(".promptText", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"), New clsCSS.StyleList.Style("border", "1px solid white"),
                                                     New clsCSS.StyleList.Style("color", "white"), New clsCSS.StyleList.Style("font-size", "10px")))
            .Add(".promptText:hover, .promptText:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#202020")))

            .Add(".promptButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"), New clsCSS.StyleList.Style("border", "1px solid white"),
                                                       New clsCSS.StyleList.Style("border-radius", "2px"), New clsCSS.StyleList.Style("color", "white"),
                                                       New clsCSS.StyleList.Style("font-size", "10px")))
            .Add(".promptButton:hover", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#404040")))
            .Add(".promptButton:hover:active", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"), New clsCSS.StyleList.Style("outline", "none")))
            .Add(".promptButton:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("outline", "dotted thin white")))

            .Add(".passButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "20px")))
            .Add("#txtEMail", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "150px"), New clsCSS.StyleList.Style("margin-right", "2px")))
            .Add("#cmdSetEMail, #cmdNoEMail", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "50px")))
        End With

        sBuffer = "<input type=""text"" class=""promptText"" id=""txtEMail"" value=""" & WebUtility.HtmlEncode(sDefault) & """ /><span id=""spanEButtons"" class=""promptTable""><input type=""submit"" class=""promptButton"" id=""cmdSetEMail"" value=""" & ResMan.GetString("CMD_CHANGE") & """ /><br><input type=""submit"" class=""promptButton"" id=""cmdNoEMail"" value=""" & ResMan.GetString("CMD_CANCEL") & """ /></span>"

        With tBody
            .InnerHtml &= "<style type=""text/css"">" & ControlChars.CrLf & sStyle.ToString & ControlChars.CrLf & "</style>" & ControlChars.CrLf & sBuffer
        End With

        If bScroll AndAlso gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then
            gwBrowse.Document.GetElementsByTagName("tr").Last.ScrollIntoView(False)
        End If

    End Sub

    Public Sub ShowChangePassword(ByVal ctType As ChatType, ByVal sName As String,
                   ByVal sMessage As String, ByVal sDefault As String)
        If Not IsLoaded Then Exit Sub

        AddChat(ctType, sName, sMessage, "CHANGE_P", Nothing, Nothing)

        Dim sStyle As clsCSS
        Dim tBody As Gecko.GeckoHtmlElement
        Dim tTable As Gecko.GeckoHtmlElement
        Dim sBuffer As String
        Dim bScroll As Boolean

        tTable = gwBrowse.Document.GetHtmlElementById("CHANGE_P")
        tBody = tTable.LastChild.LastChild.LastChild.LastChild.LastChild.LastChild

        sStyle = New clsCSS
        With sStyle.Elements
            .Add(".promptTable", New clsCSS.StyleList(New clsCSS.StyleList.Style("display", "inline-block"), New clsCSS.StyleList.Style("vertical-align", "middle"),
                                                      New clsCSS.StyleList.Style("font-size", "11px"), New clsCSS.StyleList.Style("color", "white")))

            .Add(".promptText", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"), New clsCSS.StyleList.Style("border", "1px solid white"),
                                                      New clsCSS.StyleList.Style("color", "white"), New clsCSS.StyleList.Style("font-size", "10px")))
            .Add(".promptText:hover, .promptText:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#202020")))

            .Add(".promptButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"), New clsCSS.StyleList.Style("border", "1px solid white"),
                                                       New clsCSS.StyleList.Style("border-radius", "2px"), New clsCSS.StyleList.Style("color", "white"),
                                                       New clsCSS.StyleList.Style("font-size", "10px")))
            .Add(".promptButton:hover", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "#404040")))
            .Add(".promptButton:hover:active", New clsCSS.StyleList(New clsCSS.StyleList.Style("background-color", "black"), New clsCSS.StyleList.Style("outline", "none")))
            .Add(".promptButton:focus", New clsCSS.StyleList(New clsCSS.StyleList.Style("outline", "dotted thin white")))

            .Add(".passButton", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "20px")))
            .Add("#txtPassword", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "80px"), New clsCSS.StyleList.Style("margin-right", "2px")))
            .Add("#cmdSetPassword, #cmdNoPassword", New clsCSS.StyleList(New clsCSS.StyleList.Style("width", "50px")))
        End With

        If gwBrowse.Document.DocumentElement.ScrollHeight - gwBrowse.Document.DocumentElement.ScrollTop < gwBrowse.Document.DocumentElement.OffsetHeight + ScrollGive Then
            bScroll = True
        End If

        sBuffer = "<input type=""password"" class=""promptText"" id=""txtPassword"" value=""" & WebUtility.HtmlEncode(sDefault) & """ /><span id=""spanPButtons"" class=""promptTable""><input type=""submit"" class=""promptButton"" id=""cmdSetPassword"" value=""" & ResMan.GetString("CMD_CHANGE") & """ /><br><input type=""submit"" class=""promptButton"" id=""cmdNoPassword"" value=""" & ResMan.GetString("CMD_CANCEL") & """ /></span>"

        With tBody
            .InnerHtml &= "<style type=""text/css"">" & ControlChars.CrLf & sStyle.ToString & ControlChars.CrLf & "</style>" & ControlChars.CrLf & sBuffer
        End With

        If bScroll AndAlso gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then
            gwBrowse.Document.GetElementsByTagName("tr").Last.ScrollIntoView(False)
        End If
    End Sub

    Private Sub HTMLizeMessage(ByRef sMessage As String)
        If String.IsNullOrEmpty(sMessage) Then Exit Sub

        sMessage = Replace(sMessage, "&", "&amp;")

        'Prepare URL's for links and titles
        Dim rxURL As New Regex("(aaa://|aaas://|acap://|cap://|cid:|crid://|data:|dav:|dict://|dns:|dns://|fax:|file://|ftp://|geo:|go:|go://|gopher://|h323:|http://|https://|iax:|icap://|im:|imap://|info://|ipp://|iris\.|ldap://|urn:lsid:|mailto:|mid:|modem:|msrp://|msrps://|mtqp://|mupdate://|news:|nfs://|nntp://|opaquelocktoken:|pop://|pres:|prospero://|rstp://|service:|shttp://|sieve://|sip:|sips:|sms:|snmp://|soap\.|tag:|tel:|telnet://|tftp://|thismessage:/|tip://|tv:|urn:|vemmi://|wais://|xmlrpc\.|xmpp:|z39.50r://|z39.50s://|about:|adiumxtra://|aim:|apt:|apf://|aw://|bolo://|callto:|chrome:|content://|cvs://|doi:10\.|ed2k://|facetime://|feed:|finger://|fish://|gg:|gizmoproject://call\?id=|gtalk:chat\?jid=|irc://|ircs://|irc6://|itms:|jar:|javascript:|keyparc://|lastfm://|ldaps://|magnet:|maps:q=|mms://|msnim:|mumble://|mvn:|notes://|palm:|paparazzi:|psyc:|psyc://|rmi://|rsync://|rmtp://|secondlife://|sgn://|skype:|spotify:|ssh://|sftp://|smb://|soldat://|steam:|steam://|svn://|svn\+ssh://|teamspeak://|unreal://|ut2004://|ventrilo://|view-source:|webcal://|ws:|wtai://|wyciwyg://|xfire:|xri://|ymsgr:sendIM\?|bnftp://|www\.)([\w+?\.\w+])+([a-zA-Z0-9\~\!\@\#\$\%\^\&amp;\*\(\)_\-\=\+\\\/\?\.\:\;\'\,]*)?([a-zA-Z0-9/\?])", RegexOptions.IgnoreCase)
        Dim matURL As MatchCollection = rxURL.Matches(sMessage)
        Dim colUrls As IEnumerable(Of String)

        sMessage = sMessage.Replace("<", "&lt;")
        sMessage = sMessage.Replace(">", "&gt;")

        colUrls = (From m As Match In matURL Select m.Value).Distinct()
        For Each sUrl As String In colUrls
            sMessage = sMessage.Replace(sUrl, "<a href=""#" & sUrl & """ name=""URL"" title=""" & WebUtility.HtmlEncode(titleGrabber.GetHTMLTitle(sUrl)) & """>" & sUrl & "</a>")
        Next

        If bEmoticons Then
            sMessage = AddEmotes(sMessage)
        End If

        While InStr(sMessage, "  ") > 0
            sMessage = sMessage.Replace("  ", "&nbsp;&nbsp;")
        End While

        If bRichText Then
            'Replace any old mIRC codes with modern use
            If sMessage.Contains("Á") Then
                sMessage = sMessage.Replace("ÁQ", "ÿc5")  'Purple
                sMessage = sMessage.Replace("ÁR", "ÿc:")  'Green
                sMessage = sMessage.Replace("ÁS", "ÿc9")  'Yellow
                sMessage = sMessage.Replace("ÁX", "ÿc9")  'Yellow
                sMessage = sMessage.Replace("ÁZ", "ÿc9")  'Yellow
                sMessage = sMessage.Replace("ÁT", "ÿc.")  'Blue
                sMessage = sMessage.Replace("ÁU", "ÿc.")  'Blue
                sMessage = sMessage.Replace("ÁV", "ÿc.")  'Blue
                sMessage = sMessage.Replace("ÁW", "ÿc/")  'White
                sMessage = sMessage.Replace("ÁP", "ÿc/")  'White
                sMessage = sMessage.Replace("ÁY", "ÿc1")  'Red
            End If

            'Handle escape sequences to create HTML tags and display colorful texts
            If sMessage.Contains("ÿc") Then
                Dim bBold As Boolean
                Dim bItalic As Boolean
                Dim bUnderline As Boolean
                Dim bStrikeout As Boolean
                Dim bColor As Boolean
                Dim sBuffer As String = String.Empty
                Dim i As Integer
                Dim cColor As Color

                For i = 0 To sMessage.Length - 1
                    If sMessage(i) = "ÿ"c Then
                        If i < sMessage.Length - 1 AndAlso sMessage(i + 1) = "c"c Then
                            i += 1

                            If i < sMessage.Length - 1 Then
                                cColor = Color.Transparent

                                Select Case sMessage(i + 1)
                                    Case "0"c, "/"c                    'White
                                        cColor = Color.White

                                    Case "1"c                          'Red
                                        cColor = Color.Red

                                    Case "2"c, "<"c                    'Green
                                        cColor = Color.Lime

                                    Case "3"c
                                        cColor = Color.FromArgb(&HFFAC00FF)

                                    Case "4"c, "7"c
                                        cColor = Color.FromArgb(&HFFD5AC00)

                                    Case "5"c, "&"c
                                        cColor = Color.Gray

                                    Case "6"c                          'Black
                                        cColor = Color.Black

                                    Case "8"c
                                        cColor = Color.FromArgb(&HFFFF7F00)

                                    Case "9"c, "%"c                    'Yellow
                                        cColor = Color.Yellow

                                    Case """"c, "*"c                   'Blue
                                        cColor = Color.Blue

                                    Case "("c                          'Silver
                                        cColor = Color.Silver

                                    Case ")"c, "."c                    'Aqua
                                        cColor = Color.Aqua

                                    Case "+"c
                                        cColor = Color.FromArgb(&HFFB2FFFF)

                                    Case ":"c                          'DarkGreen
                                        cColor = Color.FromArgb(&HFF00C000)

                                    Case ";"c                          'Magenta
                                        cColor = Color.Fuchsia

                                    Case "b"c                          'Bold
                                        bBold = Not bBold
                                        If bBold Then
                                            sBuffer &= "<span style=""font-weight: bold;"">"
                                        Else
                                            sBuffer &= "</span>"
                                        End If

                                        i += 1

                                    Case "i"c                          'Italics
                                        bItalic = Not bItalic
                                        If bItalic Then
                                            sBuffer &= "<span style=""font-style: italic;"">"
                                        Else
                                            sBuffer &= "</span>"
                                        End If

                                        i += 1

                                    Case "u"c                          'Underline
                                        bUnderline = Not bUnderline
                                        If bUnderline Then
                                            sBuffer &= "<span style=""text-decoration: underline;"">"
                                        Else
                                            sBuffer &= "</span>"
                                        End If

                                        i += 1

                                    Case "s"c                          'Strikeout
                                        bStrikeout = Not bStrikeout
                                        If bStrikeout Then
                                            sBuffer &= "<span style=""text-decoration: line-through;"">"
                                        Else
                                            sBuffer &= "</span>"
                                        End If

                                        i += 1
                                    Case Else
                                        sBuffer &= "ÿc"
                                End Select

                                If cColor <> Color.Transparent Then
                                    If bBold Then sBuffer &= "</span>"
                                    If bItalic Then sBuffer &= "</span>"
                                    If bStrikeout Then sBuffer &= "</span>"
                                    If bUnderline Then sBuffer &= "</span>"
                                    If bColor Then sBuffer &= "</span>"

                                    sBuffer &= "<span style=""color: #" & ProductKeyCodec.PadHex(CUInt(cColor.ToArgb And &HFFFFFF), 6) & ";"">"

                                    If bBold Then sBuffer &= "<span style=""font-weight: bold;"">"
                                    If bItalic Then sBuffer &= "<span style=""font-style: italic;"">"
                                    If bStrikeout Then sBuffer &= "<span style=""text-decoration: line-through;"">"
                                    If bUnderline Then sBuffer &= "<span style=""text-decoration: underline;"">"

                                    bColor = True
                                    i += 1
                                End If
                            Else
                                sBuffer &= "ÿc"
                            End If
                        Else
                            sBuffer &= sMessage(i)
                        End If
                    Else
                        sBuffer &= sMessage(i)
                    End If
                Next

                If bBold Then sBuffer &= "</span>"
                If bItalic Then sBuffer &= "</span>"
                If bStrikeout Then sBuffer &= "</span>"
                If bUnderline Then sBuffer &= "</span>"
                If bColor Then sBuffer &= "</span>"

                sMessage = sBuffer
            End If
        End If
    End Sub

    Private Function GetRows(ByVal tTable As Gecko.GeckoHtmlElement) As Integer
        Return tTable.ChildNodes.Where(Function(n) n.NodeType = Gecko.NodeType.Element).Count
    End Function

    Private Function TraverseTextContent(ByRef Node As Gecko.GeckoNode) As Gecko.GeckoNode()
        'Need to traverse all children too in case we get something like:
        '<div><a href="site">client is awesome</a></div>

        Dim arrNodes As New ArrayList()

        For Each n As Gecko.GeckoNode In Node.ChildNodes
            If n.NodeType = Gecko.NodeType.Text Then
                arrNodes.Add(n)
            Else
                arrNodes.AddRange(TraverseTextContent(n))
            End If
        Next

        Return arrNodes.ToArray(GetType(Gecko.GeckoNode))
    End Function

End Class
