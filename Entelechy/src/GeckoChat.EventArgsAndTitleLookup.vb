' Belongs to a Gecko-based chat control. It shows or hides one user's chat rows in the rendered
' page, defines the argument types for name-click, link-click and bad-password notifications, and
' resolves display titles for links. HideMessages finds rows through the anchor named after the
' user and keeps the view pinned to the bottom if it already was. URLTitleGrabber keeps a list of
' resolved URL entries, and GetHTMLTitle answers from that list or starts a short worker thread
' that begins an asynchronous download. The progress handler then classifies the response by
' Content-Type and size, records an entry, raises an update event and, for large, media or some
' unknown-size responses, cancels the download through the cookie-keeping WebClient subclass.
Imports Gecko
Imports Gecko.DOM
Imports System.Net
Imports System.Text.RegularExpressions

Partial Public Class GeckoChat
  Inherits System.Windows.Forms.UserControl

  '--- HIDE OR SHOW ALL MESSAGES OF A USER
  Public Sub HideMessages(ByVal Username As String, ByVal Hide As Boolean)
    ' Called from a non-UI thread, the call is queued with BeginInvoke onto the control's thread
    ' and returns at once without waiting for the rows to change, so the DOM is only touched by
    ' the thread that owns the browser.
    If Me.InvokeRequired Then
      Dim d As New HideMessagesCallBack(AddressOf HideMessages)
      Me.BeginInvoke(d, New Object() {Username, Hide})
    Else
      ' Before the page has loaded the request is dropped, not deferred.
      If Not IsLoaded Then Exit Sub
      Debug.Print(IIf(Hide, "Hide", "Show") & " messages from " & Username & "...")
      If gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then
        ' Measured before any row is hidden. For example, ScrollHeight 2000, ScrollTop 1390,
        ' OffsetHeight 600 and a ScrollGive of 20 give 610 < 620, so the view counts as at the
        ' bottom.
        Dim bAtBottom As Boolean = CType(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollHeight - CType(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop < CType(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).OffsetHeight + ScrollGive
        For Each elNode As GeckoNode In gwBrowse.Document.GetElementsByClassName("contents")
          If elNode.ChildNodes.Count > 0 Then
            Dim elItem As GeckoHtmlElement = CType(elNode.ChildNodes(0), GeckoHtmlElement)
            ' A message is recognised only by a first child that is an anchor whose name equals
            ' the user name, ignoring case; an empty or null Username matches nothing, so no row
            ' changes.
            If elItem.TagName.ToLower = "a" AndAlso Not String.IsNullOrEmpty(Username) AndAlso String.Compare(elItem.GetAttribute("name"), Username, True) = 0 Then
              ' The row is reached by climbing exactly six ancestor levels from the anchor, so
              ' this depends on the fixed nesting of the message markup; with a different nesting
              ' the element reached is no longer the message row.
              Dim elRow As GeckoHtmlElement = elItem.ParentElement.ParentElement.ParentElement.ParentElement.ParentElement.ParentElement
              ' Join and leave notices are excluded, so a user's join or leave lines stay visible.
              ' SetAttribute replaces the whole style value, dropping any other inline style on
              ' the row.
              If elRow.TagName.ToLower = "tr" And Not elRow.ClassName.Contains("joinleave") Then
                If Hide Then
                  elRow.SetAttribute("style", "display: none;")
                Else
                  elRow.SetAttribute("style", "display: table-row;")
                End If
              End If
            End If
          End If
        Next
        ' Hiding rows shrinks the page, so a view that was at the bottom is scrolled back to the
        ' last row, aligned with the bottom edge by ScrollIntoView(False).
        If bAtBottom AndAlso gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then
          gwBrowse.Document.GetElementsByTagName("tr").Last.ScrollIntoView(False)
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' InStr is a substring test, so any class name containing usertext, including a longer token,
  ''' counts.
  ''' </summary>
  Private Shared Function HasUserTextClass(ByVal elItems As GeckoHtmlElement) As Boolean
    Return InStr(elItems.ClassName, "usertext") > 0
  End Function

  ''' <summary>
  ''' Same substring test as HasUserTextClass, applied to contents.
  ''' </summary>
  Private Shared Function HasContentsClass(ByVal elItems As GeckoHtmlElement) As Boolean
    Return InStr(elItems.ClassName, "contents") > 0
  End Function

  ''' <summary>
  ''' Casts an untyped item, such as one taken from a MatchCollection, back to Match; an item of
  ''' another type raises InvalidCastException.
  ''' </summary>
  Private Shared Function ToMatch(ByVal mItem As Object) As Match
    Return DirectCast(mItem, Match)
  End Function

  Private Shared Function MatchValue(ByVal mItem As Match) As String
    Return mItem.Value
  End Function

  '--- PUBLIC NAMECLICK EVENT ARGUMENTS
  Public Class NameClickEventArgs
    Inherits EventArgs
    Sub New()
      c_Account = Nothing
    End Sub
    Sub New(ByVal Account As String)
      c_Account = Account
    End Sub
    ''' <summary>
    ''' Mouse holds the click's mouse details when the raiser has them; the shorter overloads leave
    ''' it Nothing.
    ''' </summary>
    Sub New(ByVal Account As String, ByVal Mouse As MouseEventArgs)
      c_Account = Account
      c_Mouse = Mouse
    End Sub
    Private c_Account As String
    Public Property Account() As String
      Get
        Return c_Account
      End Get
      Set(ByVal value As String)
        c_Account = value
      End Set
    End Property
    Private c_Mouse As MouseEventArgs
    Public Property Mouse As MouseEventArgs
      Get
        Return c_Mouse
      End Get
      Set(value As MouseEventArgs)
        c_Mouse = value
      End Set
    End Property
  End Class

  '--- PUBLIC LINKCLICK EVENT ARGUMENTS
  Public Class LinkClickEventArgs
    Inherits EventArgs
    Sub New()
      c_URL = Nothing
    End Sub
    Sub New(ByVal URL As String)
      c_URL = URL
    End Sub
    ''' <summary>
    ''' Mouse holds the click's mouse details when given; the shorter overloads leave it Nothing.
    ''' </summary>
    Sub New(ByVal URL As String, ByVal Mouse As MouseEventArgs)
      c_URL = URL
      c_Mouse = Mouse
    End Sub
    Private c_URL As String
    Public Property URL() As String
      Get
        Return c_URL
      End Get
      Set(ByVal value As String)
        c_URL = value
      End Set
    End Property
    Private c_Mouse As MouseEventArgs
    Public Property Mouse As MouseEventArgs
      Get
        Return c_Mouse
      End Get
      Set(value As MouseEventArgs)
        c_Mouse = value
      End Set
    End Property
  End Class

  '--- PUBLIC EVENT ARGUMENTS FOR RESPONDING TO THE BADPASS EVENT
  Public Class BadPassEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Every overload sets all five fields: an Integer not passed is 0, since Nothing for Integer
    ''' is 0, and a string not passed is String.Empty rather than Nothing.
    ''' </summary>
    Sub New()
      _badPassId = Nothing : c_Response = Nothing
      c_NewUsername = String.Empty : c_NewPassword = String.Empty : c_OldPassword = String.Empty
    End Sub
    ''' <summary>
    ''' An ID without a response leaves Response at 0, which a handler cannot tell apart from an
    ''' explicit response of 0.
    ''' </summary>
    Sub New(ByVal ID As Integer)
      _badPassId = ID : c_Response = Nothing
      c_NewUsername = String.Empty : c_NewPassword = String.Empty : c_OldPassword = String.Empty
    End Sub
    Sub New(ByVal ID As Integer, ByVal Response As Integer)
      _badPassId = ID : c_Response = Response
      c_NewUsername = String.Empty : c_NewPassword = String.Empty : c_OldPassword = String.Empty
    End Sub
    ''' <summary>
    ''' A lone string is taken as the new user name; with two strings the second is the password,
    ''' and with three the third is the old password.
    ''' </summary>
    Sub New(ByVal Username As String)
      _badPassId = Nothing : c_Response = Nothing
      c_NewUsername = Username : c_NewPassword = String.Empty : c_OldPassword = String.Empty
    End Sub
    Sub New(ByVal Username As String, ByVal Password As String)
      _badPassId = Nothing : c_Response = Nothing
      c_NewUsername = Username : c_NewPassword = Password : c_OldPassword = String.Empty
    End Sub
    Sub New(ByVal Username As String, ByVal Password As String, ByVal OldPassword As String)
      _badPassId = Nothing : c_Response = Nothing
      c_NewUsername = Username : c_NewPassword = Password : c_OldPassword = OldPassword
    End Sub
    Sub New(ByVal ID As Integer, ByVal Username As String)
      _badPassId = ID : c_Response = Nothing
      c_NewUsername = Username : c_NewPassword = String.Empty : c_OldPassword = String.Empty
    End Sub
    Sub New(ByVal ID As Integer, ByVal Response As Integer, ByVal Username As String)
      _badPassId = ID : c_Response = Response
      c_NewUsername = Username : c_NewPassword = String.Empty : c_OldPassword = String.Empty
    End Sub
    Sub New(ByVal ID As Integer, ByVal Username As String, ByVal Password As String)
      _badPassId = ID : c_Response = Nothing
      c_NewUsername = Username : c_NewPassword = Password : c_OldPassword = String.Empty
    End Sub
    Sub New(ByVal ID As Integer, ByVal Username As String, ByVal Password As String, ByVal OldPassword As String)
      _badPassId = ID : c_Response = Nothing
      c_NewUsername = Username : c_NewPassword = Password : c_OldPassword = OldPassword
    End Sub
    Sub New(ByVal ID As Integer, ByVal Response As Integer, ByVal Username As String, ByVal Password As String)
      _badPassId = ID : c_Response = Response
      c_NewUsername = Username : c_NewPassword = Password : c_OldPassword = String.Empty
    End Sub
    Sub New(ByVal ID As Integer, ByVal Response As Integer, ByVal Username As String, ByVal Password As String, ByVal OldPassword As String)
      _badPassId = ID : c_Response = Response
      c_NewUsername = Username : c_NewPassword = Password : c_OldPassword = OldPassword
    End Sub
    Private _badPassId As Integer
    Public Property ID() As Integer
      Get
        Return _badPassId
      End Get
      Set(ByVal value As Integer)
        _badPassId = value
      End Set
    End Property
    Private c_Response As Integer
    Public Property Response() As Integer
      Get
        Return c_Response
      End Get
      Set(ByVal value As Integer)
        c_Response = value
      End Set
    End Property
    Private c_NewUsername As String
    Public Property Username() As String
      Get
        Return c_NewUsername
      End Get
      Set(ByVal value As String)
        c_NewUsername = value
      End Set
    End Property
    Private c_NewPassword As String
    Public Property Password() As String
      Get
        Return c_NewPassword
      End Get
      Set(ByVal value As String)
        c_NewPassword = value
      End Set
    End Property
    Private c_OldPassword As String
    Public Property OldPassword() As String
      Get
        Return c_OldPassword
      End Get
      Set(ByVal value As String)
        c_OldPassword = value
      End Set
    End Property
  End Class

  '--- PRIVATE CLASS TO ADD A COOKIECONTAINER TO WEB REQUESTS
  Private Class WebClientEx
    Inherits WebClient
    ''' <summary>
    ''' One container per client instance, so cookies set by one response are sent with later
    ''' requests through the same client.
    ''' </summary>
    Private ReadOnly _cookieJar As CookieContainer
    Public Sub New()
      Me._cookieJar = New CookieContainer()
    End Sub

    ''' <summary>
    ''' WebClient builds a new request for each download, and this hook attaches the shared
    ''' container to each one. Non-HTTP requests, such as those for file URIs, fail the TryCast and
    ''' are returned unchanged.
    ''' </summary>
    Protected Overrides Function GetWebRequest(ByVal address As Uri) As WebRequest
      Dim result As WebRequest = MyBase.GetWebRequest(address)
      Dim request As HttpWebRequest = TryCast(result, HttpWebRequest)
      If request IsNot Nothing Then
        request.CookieContainer = Me._cookieJar
      End If
      Return result
    End Function
  End Class

  '--- PRIVATE CLASS TO GRAB HTML TITLES OF HYPERLINKS
  Partial Private Class URLTitleGrabber
    Implements IDisposable
    ''' <summary>
    ''' A single client serves all lookups, and WithEvents lets the progress handler below subscribe
    ''' to it.
    ''' </summary>
    Private WithEvents webClient As WebClientEx
    Public Event UpdateHTMLTitle As UpdateHTMLTitleEventHandler
    Public Event UpdateHTMLObject As UpdateHTMLObjectEventHandler
    ''' <summary>
    ''' Entries are appended with Add here, so a URL can be listed more than once; Array.Find then
    ''' returns the earliest.
    ''' </summary>
    Private TitleList As ArrayList = New ArrayList()
    ''' <summary>
    ''' A new worker starts only when this is Nothing or no longer alive.
    ''' </summary>
    Private TitleSearch As Threading.Thread
    Private disposedValue As Boolean '--- To detect redundant calls
    ''' <summary>
    ''' Proxy set to Nothing skips proxy detection, and NoCacheNoStore sends every lookup to the
    ''' network.
    ''' </summary>
    Public Sub New()
      webClient = New WebClientEx()
      webClient.Proxy = Nothing
      webClient.CachePolicy = New Cache.HttpRequestCachePolicy(Cache.HttpRequestCacheLevel.NoCacheNoStore)
      webClient.Headers.Clear()
      webClient.Headers.Add("User-Agent", UserAgent)
    End Sub

    ''' <summary>
    ''' Returns at once: a known or made-up title when available, otherwise the URL itself, while a
    ''' background lookup reports the real title later through UpdateHTMLTitle or UpdateHTMLObject.
    ''' </summary>
    Public Function GetHTMLTitle(ByVal URL As String) As String
      Dim mURL = URL
      Try
        '--- fix amp; prefix of urls extracted from the yt api
        mURL = mURL.Replace("&amp;", "&")
        '--- check db
        Dim mItem As DBList = Array.Find(TitleList.ToArray, Function(oItem) DirectCast(oItem, DBList).URL = mURL)
        ' An unmatched URL has no Title here, and a title equal to its URL also counts as
        ' unresolved, so the URL-titled entries for unknown schemes and UNC paths go through this
        ' branch again on every call.
        If String.IsNullOrEmpty(mItem.Title) OrElse mItem.URL = mItem.Title Then
          If mURL.StartsWith("about:", True, Nothing) Then
            ' about: pages need no download; about:blank, for example, becomes about:blank
            ' information page.
            Dim tItem As DBList : tItem.URL = mURL : tItem.Title = mURL & " information page"
            TitleList.Add(tItem)
            RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
            Return tItem.Title
          ElseIf mURL.StartsWith("www.", True, Nothing) Then
            '--- make relative to absolute uris
            Dim mAddress As New Uri("http://" & mURL)
            '--- start new thread to search for a title tag
            If TitleSearch Is Nothing OrElse Not TitleSearch.IsAlive Then
              TitleSearch = New Threading.Thread(AddressOf BeginGetHTMLTitle)
              TitleSearch.Start(mAddress)
            End If
            Return mURL
          ElseIf mURL.StartsWith("http://", True, Nothing) Or mURL.StartsWith("https://", True, Nothing) Then
            '--- start new thread to search for a title tag
            Dim mAddress As New Uri(mURL)
            If TitleSearch Is Nothing OrElse Not TitleSearch.IsAlive Then
              TitleSearch = New Threading.Thread(AddressOf BeginGetHTMLTitle)
              TitleSearch.Start(mAddress)
            End If
            Return mURL
          ElseIf mURL.StartsWith("file://", True, Nothing) Then
            '--- start new thread to search for a title tag
            Dim mAddress As New Uri(mURL)
            ' UNC file URIs point at network shares, which are not read; the URL itself is cached
            ' as the title.
            If mAddress.IsUnc Then
              '--- network share paths are listed as they are
              Dim tItem As DBList : tItem.URL = mURL : tItem.Title = mURL
              TitleList.Add(tItem)
              RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
              Return mURL
            End If
            ' Local file URIs take the same download path as web addresses.
            If TitleSearch Is Nothing OrElse Not TitleSearch.IsAlive Then
              TitleSearch = New Threading.Thread(AddressOf BeginGetHTMLTitle)
              TitleSearch.Start(mAddress)
            End If
            Return mURL
          Else
            ' Any other scheme, or text that is not a URL, becomes its own title and is shown as
            ' written.
            Dim tItem As DBList : tItem.URL = mURL : tItem.Title = mURL
            TitleList.Add(tItem)
            RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
            Return mURL
          End If
        Else
          ' A cached entry is replayed on a worker so listeners get the event a fresh lookup would
          ' raise. The cached title is returned only if that worker could start; otherwise the
          ' plain URL is returned and no event follows.
          If TitleSearch Is Nothing OrElse Not TitleSearch.IsAlive Then
            TitleSearch = New Threading.Thread(AddressOf BeginRepeatedUpdate)
            TitleSearch.Start(mItem)
            '--- return title
            Return mItem.Title
          End If
          '--- return source
          Return mURL
        End If
      Catch ex As Exception
        ' Any exception, such as a UriFormatException from a malformed address, yields this text
        ' with the &amp; replacement already applied.
        Return mURL & " unresolvable."
      End Try
    End Function

    ''' <summary>
    ''' Re-raises a cached entry. For media types it splits the stored title back into a label and a
    ''' byte count: image/png (1.5 MB) gives the label image/png and the size 1.5 × 1024 × 1024 =
    ''' 1572864.
    ''' </summary>
    Private Sub BeginRepeatedUpdate(ByVal tItem As DBList)
      Select Case tItem.Type
        Case 0
          '--- pass existing info to UI
          RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
        Case 1, 2, 3, 4 'file types
          '--- attempt to extract the file size in bytes
          Dim sTitle As String = tItem.Title : Dim fSize As ULong = 0
          ' YouTube titles are passed on whole with a size of 0.
          If sTitle.Contains(" - YouTube") Then '--- youtube videos
          ElseIf sTitle.Contains("(") Then '--- attachments
            Dim sIndex = sTitle.Substring(sTitle.IndexOf("("c))
            sTitle = sTitle.Substring(0, sTitle.IndexOf("("c)).Trim
            ' Drops the surrounding parentheses, so (1.5 MB) becomes 1.5 MB.
            sIndex = sIndex.Substring(1, sIndex.Length - 2)
            If sIndex.Contains(" ") Then
              Dim sSymbol As String = sIndex.Substring(sIndex.LastIndexOf(" "c) + 1)
              sIndex = sIndex.Substring(0, sIndex.LastIndexOf(" "c))
              ' The unit after the last space selects a power of 1024, and CULng rounds a
              ' fractional result to a whole byte count.
              Select Case sSymbol.ToLower
                Case "b" : fSize = CULng(sIndex)
                Case "kb" : fSize = CULng(CDbl(sIndex) * 1024)
                Case "mb" : fSize = CULng(CDbl(sIndex) * 1024 * 1024)
                Case "gb" : fSize = CULng(CDbl(sIndex) * 1024 * 1024 * 1024)
                Case "tb" : fSize = CULng(CDbl(sIndex) * 1024 * 1024 * 1024 * 1024)
                ' Any other unit, as in (Unknown Size), gives size 0 and restores the full title
                ' as the label.
                Case Else : fSize = Nothing : sTitle = tItem.Title
              End Select
            Else
              ' With no unit the whole text goes through Val, which stops at the first non-numeric
              ' character: (2048) gives 2048, and non-numeric text gives 0.
              fSize = Val(sIndex)
            End If
          End If
          '--- pass existing info to UI
          RaiseEvent UpdateHTMLObject(tItem.URL, sTitle, fSize)
        Case Else
          '--- pass existing info to UI
          RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
      End Select
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. A download still in progress makes this request drop out, because
    ''' one WebClient cannot run two at once. The URL string is passed as user state so the progress
    ''' handler can key its entry by it.
    ''' </summary>
    Private Sub BeginGetHTMLTitle(ByVal Address As Uri)
      If webClient.IsBusy Then Exit Sub
      ' Headers are reset to just the User-Agent so none from an earlier request carry over.
      webClient.Headers.Clear()
      webClient.Headers.Add("User-Agent", UserAgent)
      webClient.DownloadStringAsync(Address, Address.OriginalString)
      ' The download continues asynchronously, so the worker is done here. Clearing TitleSearch
      ' lets GetHTMLTitle start the next worker at once, while IsBusy keeps downloads from
      ' overlapping.
      TitleSearch = Nothing
    End Sub

    ''' <summary>
    ''' Sorts responses by their progress reports. Over-limit, media and some unknown-size responses
    ''' get a cached placeholder entry, an event and a cancelled download, while smaller responses
    ''' are left to finish.
    ''' </summary>
    Private Sub webClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles webClient.DownloadProgressChanged
      '--- continue if a valid response
      If Not String.IsNullOrEmpty(webClient.ResponseHeaders("Content-Type")) Then
        Dim rHeader As String = webClient.ResponseHeaders("Content-Type")
        ' Parameters are cut off, so text/html; charset=utf-8 matches as text/html, and the
        ' lowercase compare ignores case.
        If rHeader.Contains(";") Then rHeader = rHeader.Split(";"c).First
        Select Case rHeader.ToLower
          Case "text/html" 'anything under 1 MB just pass the content directly to the browser
            ' The HTML limit is 1024 × 1024 = 1048576 bytes. TotalBytesToReceive is -1 when the
            ' server sends no length, so in that case the bytes already received decide.
            If e.TotalBytesToReceive > (1024 * 1024) Then
              Dim tItem As DBList : tItem.URL = e.UserState
              tItem.Title = webClient.ResponseHeaders("Content-Type") & " (" & ByteSize(e.TotalBytesToReceive) & ")"
              tItem.Type = 0 : TitleList.Add(tItem)
              RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
              webClient.CancelAsync()
            ElseIf e.TotalBytesToReceive = -1 And e.BytesReceived > (1024 * 1024) Then
              Dim tItem As DBList : tItem.URL = e.UserState
              tItem.Title = webClient.ResponseHeaders("Content-Type") & " (Unknown Size [ > 1 MB])"
              tItem.Type = 0 : TitleList.Add(tItem)
              RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
              webClient.CancelAsync()
            End If
          ' Media responses are settled on the first report without reading the body; the title is
          ' the full header plus the size, or Unknown Size when no length was sent.
          Case "image/gif", "image/jpeg", "image/png", "image/svg+xml", "image/tiff", "image/vnd.microsoft.icon",
             "audio/wave", "audio/wav", "audio/x-wav", "audio/x-pn-wav", "audio/webm", "audio/ogg",
             "video/webm", "video/ogg",
             "application/ogg"
            '--- add to titlelist and event raise
            Dim tItem As DBList : tItem.URL = e.UserState
            tItem.Title = webClient.ResponseHeaders("Content-Type") & " (" & IIf(e.TotalBytesToReceive < 0, "Unknown Size", ByteSize(e.TotalBytesToReceive)) & ")"
            ' The part before the slash picks the type: image 1, audio 2, video 3. application/ogg
            ' matches none and keeps Type 0, so BeginRepeatedUpdate replays it as a plain title.
            Select Case rHeader.ToLower.Substring(0, rHeader.IndexOf("/"))
              Case "image" : tItem.Type = 1
              Case "audio" : tItem.Type = 2
              Case "video" : tItem.Type = 3
            End Select
            TitleList.Add(tItem)
            ' The full Content-Type header is sent as the label, not the stored title; an unknown length goes as 0.
            RaiseEvent UpdateHTMLObject(tItem.URL, webClient.ResponseHeaders("Content-Type"), Math.Max(e.TotalBytesToReceive, 0))
            '--- stop the download
            webClient.CancelAsync()
          Case Else '--- anything greater 512 KB pass a placeholder
            ' Other types use a lower limit of 512 × 1024 = 524288 bytes. A response with no
            ' length is given up at once, and one with a known length at or under the limit keeps
            ' downloading.
            If e.TotalBytesToReceive > (512 * 1024) Then
              Dim tItem As DBList : tItem.URL = e.UserState
              tItem.Title = webClient.ResponseHeaders("Content-Type") & " (" & ByteSize(e.TotalBytesToReceive) & ")"
              tItem.Type = 0 : TitleList.Add(tItem)
              RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
              webClient.CancelAsync()
            ElseIf e.TotalBytesToReceive = -1 Then
              Dim tItem As DBList : tItem.URL = e.UserState
              tItem.Title = webClient.ResponseHeaders("Content-Type") & " (Unknown Size)"
              tItem.Type = 0 : TitleList.Add(tItem)
              RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
              webClient.CancelAsync()
            End If
        End Select
      ElseIf e.TotalBytesToReceive > (512 * 1024) Then
        ' Without a Content-Type header the same 524288-byte limit applies, and the title reads
        ' Unknown Content Type.
        Dim tItem As DBList : tItem.URL = e.UserState
        tItem.Title = "Unknown Content Type (" & ByteSize(e.TotalBytesToReceive) & ")"
        tItem.Type = 0 : TitleList.Add(tItem)
        RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
        webClient.CancelAsync()
      ElseIf e.TotalBytesToReceive = -1 Then
        ' With neither type nor length, each progress report appends a new entry and raises the
        ' event with the bytes received so far; the download is cancelled only after 524288 bytes.
        Dim tItem As DBList : tItem.URL = e.UserState
        tItem.Title = "Unknown Content Type (Unknown Size [ > " & ByteSize(e.BytesReceived) & "])"
        tItem.Type = 0 : TitleList.Add(tItem)
        RaiseEvent UpdateHTMLTitle(tItem.URL, tItem.Title)
        If e.BytesReceived > (512 * 1024) Then webClient.CancelAsync()
      End If
    End Sub

  End Class

End Class
