' Keeps a Gecko-hosted chat page in step with background results and display settings. When a
' grabber reports a URL's title or content type, anchors named "URL" whose href points at that URL
' get a tooltip and a hidden preview block that the anchor's onclick toggles. The timestamp,
' join/leave and emoticon settings are stored in fields and then applied to rows already on the
' page. Most members marshal onto the UI thread through InvokeRequired and return early until
' IsLoaded is true. Before rewriting the page, they note whether the view is near the bottom and,
' if so, scroll the last table row back into view afterwards.
Imports Gecko
Imports Gecko.DOM
Partial Public Class GeckoChat
    Inherits UserControl

#Region "ExtendedFunctions"
    ''' <summary>
    ''' Handles a content-type report for URL. For each anchor named "URL" whose href matches URL
    ''' ignoring case, it retags the anchor, appends a hidden preview div to the anchor's parent and
    ''' points onclick at toggleObject with that div's id. Any exception is swallowed, which ends
    ''' the pass over the remaining anchors.
    ''' </summary>
    Private Sub titleGrabber_UpdateHTMLObject(ByVal URL As String, ByVal ContentType As String, ByVal ContentLength As ULong) Handles titleGrabber.UpdateHTMLObject
        If InvokeRequired Then
            ' BeginInvoke returns at once, and the handler runs again on the thread that owns the
            ' Gecko document, reaching the Else branch there.
            BeginInvoke(New titleGrabber_UpdateHTMLObjectCallBack(AddressOf titleGrabber_UpdateHTMLObject), URL, ContentType, ContentLength)
        Else
            If Not IsLoaded Then Return
            Try
                Dim aH As GeckoHtmlElement
                Using e As IEnumerator(Of GeckoHtmlElement) = gwBrowse.Document.GetElementsByName("URL").GetEnumerator
                    While e.MoveNext
                        aH = e.Current
                        If String.IsNullOrEmpty(aH.GetAttribute("href")) Then Continue While
                        Dim N As String = aH.GetAttribute("href")
                        N = N.Substring(1)
                        If Not N.Contains("://") Then N = "http://" & N
                        If String.Compare(N, URL, True) = 0 Then
                            Dim tN As String
                            Do
                                tN = String.Empty
                                Dim S As Integer
                                ' The bound Int(Rnd() * 4) + 8 is 8 to 11 and the loop starts at
                                ' 0, so the id has 9 to 12 uppercase letters. It is redrawn until
                                ' no element in the document already has that id.
                                For S = 0 To Int(Rnd() * 4) + 8
                                    tN &= Chr(Int(Rnd() * 26) + 65)
                                Next
                            Loop Until gwBrowse.Document.GetHtmlElementById(tN) Is Nothing
                            ' With the "##" prefix, Substring(1) later leaves "#...", so a
                            ' repeated content-type report for the same URL no longer matches this
                            ' anchor. The title handler's TrimStart still matches it.
                            aH.SetAttribute("href", "##" & URL)
                            aH.SetAttribute("name", "URL")
                            ' A length of 0 gives a title of just the type, such as "image/png"; a
                            ' nonzero length appends ByteSize's text in parentheses.
                            If ContentLength > 0 Then
                                aH.SetAttribute("title", ContentType & " (" & ByteSize(ContentLength) & ")")
                            Else
                                aH.SetAttribute("title", ContentType)
                            End If
                            ' Clicking the anchor calls the page's toggleObject with the random
                            ' id, which names the preview div built below.
                            aH.SetAttribute("onclick", "toggleObject('" & tN & "');")
                            Dim sH As GeckoHtmlElement = aH.Parent
                            ' Encoded because both values are written into attribute values, where
                            ' a quote or "&" in the URL would otherwise end or alter the
                            ' attribute.
                            Dim hURL As String = System.Net.WebUtility.HtmlEncode(URL)
                            Dim hType As String = System.Net.WebUtility.HtmlEncode(ContentType)
                            Select Case ContentType
                                Case "image/gif", "image/jpeg", "image/png", "image/svg+xml", "image/tiff", "image/vnd.microsoft.icon", "image/*"
                                    sH.InnerHtml &= "<div id=""" & tN & """ style=""display: none; width: 100%; text-align: center;"">" &
                                                    "<br><a href=""#" & hURL & """ name=""THUMBURL""><img src=""http://thumbnails.example/thumbs/upload.php?url=" & System.Net.WebUtility.HtmlEncode(CStr(IIf(URL.Contains("://"), URL.Replace("&", "%26"), "http://" & URL.Replace("&", "%26")))) & """ title=""" & hType & " (" & ByteSize(ContentLength) & ")"" alt=""" & hURL & """ style=""border: 0px;""></a></div>"
                                ' Audio types get a native audio player sourced directly from the
                                ' link. preload="metadata" fetches only the header until it is
                                ' played.
                                Case "audio/wave", "audio/wav", "audio/x-wav", "audio/x-pn-wav", "audio/webm", "audio/ogg", "audio/*"
                                    sH.InnerHtml += "<div id=""" & tN & """ style=""display: none; width: 100%; text-align: center;"">" &
                                                    "<br><audio src=""" & hURL & """ controls=""controls"" preload=""metadata"">Unable to load!</audio></div>"
                                ' Video types get a native video player whose source element also
                                ' carries the reported type.
                                Case "video/webm", "video/ogg", "application/ogg", "video/*"
                                    sH.InnerHtml += "<div id=""" & tN & """ style=""display: none; width: 100%; text-align: center;"">" &
                                                    "<br><video controls=""controls""><source src=""" & hURL & """ type=""" & hType & """>Unable to load!</video></div>"
                                ' Any other type is parsed as a Uri, with a scheme added when
                                ' missing. A URL that Uri rejects throws, so the outer Catch ends
                                ' the handler.
                                Case Else
                                    Dim Num As Uri
                                    If URL.Contains("://") Then
                                        Num = New Uri(URL)
                                    Else
                                        Num = New Uri("http://" & URL)
                                    End If
                                    ' A content type containing "youtube" in any case switches to
                                    ' extracting a video id for an embedded player.
                                    If ContentType.ToLower.Contains("youtube") Then
                                        Dim Qs As String = String.Empty
                                        If Not String.IsNullOrEmpty(Num.Query) Then
                                            ' The query loses its leading "?" and is split on "&".
                                            ' The first parameter starting with "v=" supplies the
                                            ' id, so "?a=1&v=abc" yields "abc".
                                            Dim Pars() As String = Split(Num.Query.Substring(1), "&")
                                            Dim qI As Integer
                                            For qI = 0 To Pars.Length - 1
                                                If Pars(qI).ToLower.StartsWith("v=", True, Nothing) Then
                                                    Qs = Pars(qI).Substring(2)
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        ' With no v parameter, the id comes from the path:
                                        ' "/embed/abc" and "/v/abc" give "abc", and a host ending
                                        ' in "youtu.be" with path "/abc" gives "abc".
                                        If String.IsNullOrEmpty(Qs) Then
                                            If Num.AbsolutePath.StartsWith("/embed/", True, Nothing) Then
                                                Qs = Num.AbsolutePath.Substring(7)
                                            ElseIf Num.AbsolutePath.StartsWith("/v/", True, Nothing) Then
                                                Qs = Num.AbsolutePath.Substring(3)
                                            ElseIf Num.Host.EndsWith("youtu.be", True, Nothing) Then
                                                Qs = Num.AbsolutePath.Substring(1)
                                            End If
                                        End If
                                        ' When no id is found, the generic object embed is used,
                                        ' the same one other types get.
                                        If String.IsNullOrEmpty(Qs) Then
                                            sH.InnerHtml += "<div id=""" & tN & """ style=""display: none; width: 100%; text-align: center;"">" &
                                                            "<br><a href=""#" & hURL & """><object data=""" & hURL & """ type=""" & hType & """ style=""border: 0px;""></a></div>"
                                        Else
                                            ' Cuts anything after the id, so "abc/extra" or
                                            ' "abc?t=5" becomes "abc".
                                            If Qs.Contains("/") Then Qs = Qs.Substring(0, Qs.IndexOf("/"))
                                            If Qs.Contains("?") Then Qs = Qs.Substring(0, Qs.IndexOf("?"))
                                            Dim dataUrl As String = ContentType.Replace("""", "&quot;")
                                            ' The "&amp;" separators are needed because the URL is
                                            ' written into an HTML attribute.
                                            Dim dataSnd As String = "http://www.youtube.com/embed/" & System.Net.WebUtility.HtmlEncode(Qs) & "?modestbranding=1&amp;html5=1&amp;showinfo=0&amp;showsearch=0&amp;rel=0&amp;iv_load_policy=3&amp;hd=0"
                                            ' The embed iframe uses the HTML-encoded id, so the id
                                            ' cannot break out of the src attribute.
                                            sH.InnerHtml += "<div id=""" & tN & """ style=""display: none; width: 100%; text-align: center;"">" &
                                                            "<br><iframe class=""youtube-player"" style=""background-color: black;"" type=""text/html"" src=""" & dataSnd & """ frameborder=""0""></iframe></div>"
                                        End If
                                    Else
                                        sH.InnerHtml += "<div id=""" & tN & """ style=""display: none; width: 100%; text-align: center;"">" &
                                                        "<br><a href=""#" & hURL & """><object data=""" & hURL & """ type=""" & hType & """ style=""border: 0px;""></a></div>"
                                    End If
                            End Select
                        Else
                            Continue While
                        End If
                    End While
                End Using
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Handles a title report. It uses the same matching as the content-type handler, but TrimStart
    ''' removes every leading "#", so anchors already retagged with "##" still match. It has no Try
    ''' block, so DOM exceptions reach the caller.
    ''' </summary>
    Private Sub titleGrabber_UpdateHTMLTitle(ByVal URL As String, ByVal Title As String) Handles titleGrabber.UpdateHTMLTitle
        If InvokeRequired Then
            BeginInvoke(New titleGrabber_UpdateHTMLTitleCallBack(AddressOf titleGrabber_UpdateHTMLTitle), URL, Title)
        Else
            If Not IsLoaded Then Return
            Dim aH As GeckoHtmlElement
            Using e As IEnumerator(Of GeckoHtmlElement) = gwBrowse.Document.GetElementsByName("URL").GetEnumerator
                While e.MoveNext
                    aH = e.Current
                    If String.IsNullOrEmpty(aH.GetAttribute("href")) Then Continue While
                    Dim N As String = aH.GetAttribute("href")
                    N = N.TrimStart("#"c)
                    If Not N.Contains("://") Then N = "http://" & N
                    If String.Compare(N, URL, True) = 0 Then
                        ' An empty title still sets a tooltip: "[No Title] " followed by the URL.
                        If String.IsNullOrEmpty(Title) Then
                            aH.SetAttribute("title", "[No Title] " & URL)
                        Else
                            aH.SetAttribute("title", Title)
                        End If
                    End If
                End While
            End Using
        End If
    End Sub
#End Region
#Region "TimeStamp"
    ''' <summary>
    ''' Setting the format re-renders every timestamp at once; before the page loads, only the field
    ''' changes.
    ''' </summary>
    Public Property TimeStampFormat As String
        Get
            Return sTimeStampFormat
        End Get
        Set(value As String)
            sTimeStampFormat = value
            Me.RedoTimestamps()
        End Set
    End Property
    ''' <summary>
    ''' Flips the stored flag and applies it through the overload below. Exceptions are swallowed.
    ''' </summary>
    Public Sub ToggleTimestamps()
        Try
            bTimeStampEnabled = Not bTimeStampEnabled
            Me.ToggleTimestamps(bTimeStampEnabled)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The flag is stored before the IsLoaded check. The page is then restyled through SetCSS(sCSS)
    ''' rather than by editing individual rows.
    ''' </summary>
    Public Sub ToggleTimestamps(ByVal Enable As Boolean)
        Try
            bTimeStampEnabled = Enable
            If Not IsLoaded Then Return
            ' Taken before restyling, because restyling can change heights. It is true when the
            ' unscrolled remainder is under the visible height plus ScrollGive: with ScrollHeight
            ' 2000, ScrollTop 1400, OffsetHeight 600 and ScrollGive 20, 600 < 620 gives True.
            Dim aTB As Boolean = DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop < DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).OffsetHeight + ScrollGive
            SetCSS(sCSS)
            If aTB Then
                ' The count check keeps Last from running on an empty row list.
                ' ScrollIntoView(False) aligns the last row with the bottom edge.
                If gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then gwBrowse.Document.GetElementsByTagName("tr").Last.ScrollIntoView(False)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each element named "timestamp" keeps its instant in a "time" attribute and shows text
    ''' rendered from it, so a format change can always re-render from the source. An empty format
    ''' blanks the text instead.
    ''' </summary>
    Private Sub RedoTimestamps()
        Try
            If Not IsLoaded Then Return
            Dim aTB As Boolean = DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop < DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).OffsetHeight + ScrollGive
            If String.IsNullOrEmpty(sTimeStampFormat) Then
                Using e As IEnumerator(Of GeckoHtmlElement) = gwBrowse.Document.GetElementsByName("timestamp").GetEnumerator
                    Dim x As GeckoHtmlElement
                    While e.MoveNext
                        x = e.Current
                        x.TextContent = String.Empty
                    End While
                End Using
            Else
                Using e As IEnumerator(Of GeckoHtmlElement) = gwBrowse.Document.GetElementsByName("timestamp").GetEnumerator
                    Dim x As GeckoHtmlElement
                    While e.MoveNext
                        x = e.Current
                        ' CDate parses the attribute with the current culture. A value it cannot
                        ' parse throws, and the Catch ends the pass, leaving later timestamps in
                        ' the old format.
                        x.TextContent = CDate(x.GetAttribute("time")).ToString(sTimeStampFormat)
                    End While
                End Using
            End If
            If aTB Then
                If gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then gwBrowse.Document.GetElementsByTagName("tr").Last.ScrollIntoView(False)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Join/Leave"
    ''' <summary>
    ''' Invoke waits for the UI thread. The flag flips only once the page has loaded, so a call
    ''' before then changes nothing.
    ''' </summary>
    Public Sub ToggleJoinLeave()
        If InvokeRequired Then
            Invoke(New ToggleJoinLeaveCallBack(AddressOf ToggleJoinLeave))
        Else
            If Not IsLoaded Then Return
            bJoinLeave = Not bJoinLeave
            ToggleJoinLeave(bJoinLeave)
        End If
    End Sub
    Public Sub ToggleJoinLeave(ByVal Enable As Boolean)
        If InvokeRequired Then
            Invoke(New ToggleJoinLeave2CallBack(AddressOf ToggleJoinLeave), Enable)
        Else
            ' Kept before the loaded check, so the page applies it once it has loaded.
            bJoinLeave = Enable
            If Not IsLoaded Then Return
            ' Same near-bottom test as in ToggleTimestamps, measured before SetCSS changes the
            ' layout.
            Dim aTB As Boolean = DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop < DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).OffsetHeight + ScrollGive
            SetCSS(sCSS)
            If aTB Then
                If gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then gwBrowse.Document.GetElementsByTagName("tr").Last.ScrollIntoView(False)
            End If
        End If
    End Sub
#End Region
#Region "AtBottom"
    ''' <summary>
    ''' Returns False before the page loads or on any exception. When called off the UI thread, the
    ''' Object returned by Invoke is converted to Boolean.
    ''' </summary>
    Public ReadOnly Property AtBottom As Boolean
        Get
            Try
                If InvokeRequired Then
                    Return Invoke(New AtBottomCallBack(AddressOf isAtBottom))
                Else
                    If Not IsLoaded Then Return False
                    Return isAtBottom()
                End If
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Scrolls the page to its end on the UI thread. BeginInvoke returns without waiting.
    ''' </summary>
    Public Sub ToBottom()
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf ToBottom))
        Else
            If Not IsLoaded Then Return
            Try
                Dim root As GeckoHtmlHtmlElement = gwBrowse.Document.DocumentElement
                ' Equal heights mean there is no overflow to scroll, so GoDownOnFocus is set
                ' instead.
                If root.ScrollHeight = root.OffsetHeight Then
                    GoDownOnFocus = True
                Else
                    ' The largest ScrollTop: with ScrollHeight 2000 and OffsetHeight 600 this sets
                    ' 1400.
                    root.ScrollTop = root.ScrollHeight - root.OffsetHeight
                End If
            Catch
            End Try
        End If
    End Sub
    Private Function isAtBottom() As Boolean
        If Me.InvokeRequired Then
            Return Me.Invoke(New AtBottomCallBack(AddressOf isAtBottom))
        Else
            If Not Me.IsLoaded Then Return False
            ' The distance from the bottom must be less than the visible height plus ScrollGive,
            ' which tolerates a few pixels of slack.
            Return DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop < DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).OffsetHeight + ScrollGive
        End If
    End Function
#End Region
#Region "Emoticons"
    Public Property Emoticons As Boolean
        Get
            Return bEmoticons
        End Get
        Set(value As Boolean)
            ' Setting the property rewrites every message's markup at once; before the page loads,
            ' only the field changes.
            bEmoticons = value
            Me.RedoEmoticons()
        End Set
    End Property
    ''' <summary>
    ''' Adds or removes emoticon images in message markup. Spans passing HasUserTextClass are used
    ''' when any exist, and divs passing HasContentsClass only when none do. Nothing happens unless
    ''' the page has at least one span or div.
    ''' </summary>
    Private Sub RedoEmoticons()
        If Not Me.IsLoaded Then Return
        Try
            If DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).GetElementsByTagName("span").Count > 0 OrElse DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).GetElementsByTagName("div").Count > 0 Then
                Dim aTB As Boolean = DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop < DirectCast(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).OffsetHeight + ScrollGive
                Dim spanList As IEnumerable(Of GeckoHtmlElement) = gwBrowse.Document.GetElementsByTagName("span").Where(AddressOf HasUserTextClass)
                If spanList.Count > 0 Then
                    Using e As IEnumerator(Of GeckoHtmlElement) = spanList.GetEnumerator
                        Dim aH As GeckoHtmlElement
                        While e.MoveNext
                            aH = e.Current
                            If bEmoticons Then
                                aH.InnerHtml = AddEmotes(aH.InnerHtml)
                            Else
                                aH.InnerHtml = RemoveEmotes(aH.InnerHtml)
                            End If
                        End While
                    End Using
                Else
                    Dim divList As IEnumerable(Of GeckoHtmlElement) = gwBrowse.Document.GetElementsByTagName("div").Where(AddressOf HasContentsClass)
                    Using e As IEnumerator(Of GeckoHtmlElement) = divList.GetEnumerator
                        Dim aH As GeckoHtmlElement
                        While e.MoveNext
                            aH = e.Current
                            If bEmoticons Then
                                aH.InnerHtml = AddEmotes(aH.InnerHtml)
                            Else
                                aH.InnerHtml = RemoveEmotes(aH.InnerHtml)
                            End If
                        End While
                    End Using
                End If
                If aTB Then
                    If gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then gwBrowse.Document.GetElementsByTagName("tr").Last.ScrollIntoView(False)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Function AddEmotes(ByVal sMessage As String) As String
        ' Each resource line holds the emote text, a tab, then the image file name. A line without
        ' a tab makes index 1 throw, which reaches RedoEmoticons' Catch and ends the pass.
        Dim eList() As String = Split(My.Resources.EMOTICONS, vbNewLine)
        For Each eLine As String In eList
            Dim sEmote As String = eLine.Split(vbTab)(0)
            Dim sFile As String = eLine.Split(vbTab)(1)
            ' Emotes are matched against InnerHtml, where "<" and ">" appear as entities; "<3"
            ' must be looked for as "&lt;3".
            sEmote = sEmote.Replace("<", "&lt;")
            sEmote = sEmote.Replace(">", "&gt;")
            EmoteCheck(sMessage, sEmote, sFile)
        Next
        Return sMessage
    End Function
    ''' <summary>
    ''' Replaces only whole-word matches of sEmote: the entire message, a leading "emote ", every "
    ''' emote " and a trailing " emote". For example, "hi :) there" becomes "hi &lt;img ...&gt;
    ''' there".
    ''' </summary>
    Private Sub EmoteCheck(ByRef Message As String, ByVal sEmote As String, ByVal sFile As String)
        ' A leading "&nbsp;" (6 characters) is swapped for one space so a first-word emote matches
        ' the " emote " and " emote" patterns. The nbsp is put back at the end.
        Dim leadingSpace As Boolean = Message.StartsWith("&nbsp;", True, Nothing)
        If leadingSpace Then Message = " " & Message.Substring(6)
        ' The length guard keeps the Substring calls below in range, since the message is at least
        ' one character longer than the emote.
        If Message = sEmote Then
            Message = "<img src=""chrome://entelechy/skin/emote/" & sFile & ".svg"" class=""emoticon"" title=""" & sEmote & """ alt=""" & sEmote & """>"
        ElseIf Message.Length > sEmote.Length Then
            If Message.Substring(0, sEmote.Length + 1) = sEmote & " " Then Message = "<img src=""chrome://entelechy/skin/emote/" & sFile & ".svg"" class=""emoticon"" title=""" & sEmote & """ alt=""" & sEmote & """>" & Message.Substring(sEmote.Length)
            ' Repeats until no " emote " remains, because Replace skips overlapping matches such
            ' as the second ":)" in " :) :) ". The inserted tag quotes the emote in title and alt,
            ' so it never recreates the pattern and the loop ends.
            Do While Message.Contains(" " & sEmote & " ")
                Message = Message.Replace(" " & sEmote & " ", " <img src=""chrome://entelechy/skin/emote/" & sFile & ".svg"" class=""emoticon"" title=""" & sEmote & """ alt=""" & sEmote & """> ")
            Loop
            If Message.Substring(Message.Length - (sEmote.Length + 1)) = " " & sEmote Then Message = Message.Substring(0, Message.Length - (sEmote.Length + 1)) & " <img src=""chrome://entelechy/skin/emote/" & sFile & ".svg"" class=""emoticon"" title=""" & sEmote & """ alt=""" & sEmote & """>"
        End If
        If leadingSpace Then Message = "&nbsp;" & Message.Substring(1)
    End Sub
#End Region
End Class
