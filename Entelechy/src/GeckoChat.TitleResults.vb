' Turns each finished background string download into a remembered link entry, keyed by the
' requested URL that arrives as e.UserState. The Content-Type header picks the path: HTML pages
' (or responses with no Content-Type) get their title tag extracted and cleaned, listed image,
' audio and video types are described by header and size, and anything else gets the same
' header-and-size text. URLs on youtube.com video paths or youtu.be are marked as YouTube whatever
' their content. Each result is appended to TitleList and announced through UpdateHTMLObject for
' media and YouTube, or UpdateHTMLTitle for pages, other content and errors. Dispose releases the
' webClient whose completion event drives all of this.
Imports Gecko
Imports System.IO
Imports System.Net

Partial Public Class GeckoChat
    Inherits System.Windows.Forms.UserControl


    Partial Private Class URLTitleGrabber
        Implements IDisposable

        ''' <summary>
        ''' One remembered link; for pages Title is the cleaned title text, for media and other
        ''' content it is the Content-Type header followed by a size in parentheses, and for a
        ''' failed new URL it is the error message.
        ''' </summary>
        Private Structure DBList
            Dim URL As String
            Dim Title As String
            ''' <summary>
            ''' Codes assigned in this file: 0 page or other content, 1 image, 2 audio, 3 video, 4
            ''' YouTube.
            ''' </summary>
            Dim Type As Byte

        End Structure

        ''' <summary>
        ''' In this file ContentType carries the page title for YouTube entries and the raw header
        ''' for media, and ContentLength is 0 for YouTube or the downloaded string's character count
        ''' for media.
        ''' </summary>
        Public Delegate Sub UpdateHTMLObjectEventHandler(URL As String, ContentType As String, ContentLength As ULong)
        ''' <summary>
        ''' Raised for plain pages, unlisted content types, and errors on URLs not yet in TitleList.
        ''' </summary>
        Public Delegate Sub UpdateHTMLTitleEventHandler(URL As String, Title As String)

        ''' <summary>
        ''' e.UserState is used throughout as the URL of the link that was requested. A download stopped by the
        ''' progress handler (already listed there) has no result to read.
        ''' </summary>
        Private Sub webClient_DownloadStringCompleted(sender As Object, e As System.Net.DownloadStringCompletedEventArgs) Handles webClient.DownloadStringCompleted
            ' Both failed and cancelled downloads go to the Else branch; reading e.Result on a
            ' failed one would throw.
            If e.Error Is Nothing AndAlso Not e.Cancelled Then
                Dim Result As String = e.Result
                ' The header comes from the shared webClient, so it reflects the response that
                ' just completed.
                If Not String.IsNullOrEmpty(webClient.ResponseHeaders("Content-Type")) Then
                    Dim ContentType As String = webClient.ResponseHeaders("Content-Type")
                    ' Parameters are dropped so the Select sees only the media type, e.g.
                    ' "text/html; charset=utf-8" becomes "text/html"; titles below still use the
                    ' full header.
                    If ContentType.Contains(";") Then ContentType = ContentType.Split(";"c).First
                    'FIGURE OUT IMAGES, AND AUDIO/VIDEO ENTRIES, and WEBPAGES
                    Select Case ContentType.ToLower
                        Case "text/html"
                            ' A body of exactly "0" is treated the same as an empty one and
                            ' produces no entry.
                            If Not (String.IsNullOrEmpty(Result) Or Result = "0") Then
                                If InStr(Result, "<title", CompareMethod.Text) > 0 Then
                                    ' InStr is 1-based, so adding 5 to its result gives the
                                    ' 0-based index just past "<title"; for
                                    ' "<html><title>Hi</title>" InStr returns 7 and Substring(12)
                                    ' leaves ">Hi</title>".
                                    Dim TrimmedHTML As String = Result.Substring(InStr(Result, "<title", CompareMethod.Text) + 5)
                                    ' Skipping up to and including the first ">" also copes with
                                    ' attributes on the tag; ">Hi</title>" becomes "Hi</title>".
                                    TrimmedHTML = TrimmedHTML.Substring(InStr(TrimmedHTML, ">", CompareMethod.Text))
                                    ' A title that is never closed leaves the URL with no entry
                                    ' and raises no event.
                                    If InStr(TrimmedHTML, "</title>", CompareMethod.Text) = 0 Then Exit Sub
                                    ' InStr finds "</title>" at 3 in "Hi</title>", so Substring(0,
                                    ' 2) keeps "Hi".
                                    TrimmedHTML = TrimmedHTML.Substring(0, InStr(TrimmedHTML, "</title>", CompareMethod.Text) - 1)

                                    Dim HTMLentry As DBList
                                    HTMLentry.URL = e.UserState
                                    ' Line breaks are removed rather than replaced by spaces, then
                                    ' the text is trimmed and entities such as "&amp;" decoded.
                                    HTMLentry.Title = WebUtility.HtmlDecode(TrimmedHTML.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty).Trim())
                                    If HTMLentry.Title.StartsWith("YouTube", True, Nothing) Then
                                        ' Substring(7) drops the seven letters of "YouTube" so any
                                        ' casing is rewritten, e.g. "youtube  Clip" becomes
                                        ' "YouTube Clip".
                                        HTMLentry.Title = "YouTube " + Trim(HTMLentry.Title.Substring(7))
                                    End If
                                    If HTMLentry.Title.EndsWith(" - YouTube", True, Nothing) Then
                                        ' Cutting Length - 9 characters leaves the space before
                                        ' the dash, which Trim removes: "Clip - youtube" (14
                                        ' characters) keeps "Clip " and becomes "Clip - YouTube".
                                        HTMLentry.Title = Trim(HTMLentry.Title.Substring(0, HTMLentry.Title.Length - 9)) + " - YouTube"

                                    End If
                                    ' Doubling "&" is the Windows Forms escape for a literal
                                    ' ampersand in control text, so stored titles hold the escaped
                                    ' form.
                                    HTMLentry.Title = HTMLentry.Title.Replace("&", "&&")
                                    Dim dt As Uri
                                    Try
                                        If e.UserState.ToString.Contains("://") Then
                                            dt = New Uri(e.UserState.ToString)
                                        Else
                                            dt = New Uri("http://" + e.UserState.ToString)
                                        End If
                                    Catch ex As Exception
                                        dt = Nothing
                                    End Try
                                    If dt IsNot Nothing Then
                                        If dt.Host.EndsWith("youtube.com", True, Nothing) Then
                                            If dt.AbsolutePath.StartsWith("/watch", True, Nothing) Or dt.AbsolutePath.StartsWith("/embed", True, Nothing) Or dt.AbsolutePath.StartsWith("/v", True, Nothing) Then
                                                HTMLentry.Type = 4 'YOUTUBE!
                                                TitleList.Add(HTMLentry)
                                                ' YouTube entries go to the object event with the
                                                ' page title in the ContentType slot and a length of
                                                ' 0.
                                                RaiseEvent UpdateHTMLObject(HTMLentry.URL, HTMLentry.Title, 0)

                                            Else ' page is not a video
                                                HTMLentry.Type = 0 'WEBISTE
                                                TitleList.Add(HTMLentry)
                                                RaiseEvent UpdateHTMLTitle(HTMLentry.URL, HTMLentry.Title)
                                            End If
                                        ElseIf dt.Host.EndsWith("youtu.be", True, Nothing) Then 'this is a shortened youtTube link
                                            HTMLentry.Type = 4 'YOUTUBE
                                            TitleList.Add(HTMLentry)
                                            RaiseEvent UpdateHTMLObject(HTMLentry.URL, HTMLentry.Title, 0)
                                        Else ' page is not a video
                                            HTMLentry.Type = 0 'WEBISTE
                                            TitleList.Add(HTMLentry)
                                            RaiseEvent UpdateHTMLTitle(HTMLentry.URL, HTMLentry.Title)
                                        End If
                                    Else ' page is not a video
                                        HTMLentry.Type = 0 'WEBISTE
                                        TitleList.Add(HTMLentry)
                                        RaiseEvent UpdateHTMLTitle(HTMLentry.URL, HTMLentry.Title)
                                    End If
                                End If
                            End If
                        ' Types not listed here, including other image, audio or video formats,
                        ' fall to Case Else and are stored as type 0.
                        Case "image/gif", "image/jpeg", "image/png", "image/svg+xml", "image/tiff", "image/vnd.microsoft.icon", "audio/wave", "audio/wav", "audio/x-wav", "audio/x-pn-wav", "audio/webm", "audio/ogg", "video/webm", "video/ogg"
                            Dim MediaEntry As DBList
                            MediaEntry.URL = e.UserState
                            ' The size is taken from the decoded string's character count, since
                            ' the body was downloaded as text.
                            MediaEntry.Title = String.Concat(webClient.ResponseHeaders("Content-Type"), " (", ByteSize(Result.Length), ")")
                            ' ContentType here is already stripped of parameters, so the text
                            ' before "/" is just "image", "audio" or "video".
                            Dim ContentClass As String = ContentType.ToLower.Substring(0, ContentType.IndexOf("/"))
                            If ContentClass = "image" Then          'change type from image to audio/video
                                MediaEntry.Type = 1
                            ElseIf ContentClass = "audio" Then
                                MediaEntry.Type = 2
                            ElseIf ContentClass = "video" Then
                                MediaEntry.Type = 3
                            End If
                            TitleList.Add(MediaEntry)
                            ' Unlike TitleList, the event gets the raw header and the numeric
                            ' length rather than the formatted title.
                            RaiseEvent UpdateHTMLObject(MediaEntry.URL, webClient.ResponseHeaders("Content-Type"), Result.Length)
                        ' No title is extracted here, but the YouTube URL checks still apply, so a
                        ' video URL served with an unusual type still becomes type 4.
                        Case Else
                            Dim OtherEntry As DBList
                            OtherEntry.URL = e.UserState
                            OtherEntry.Title = String.Concat(webClient.ResponseHeaders("Content-Type"), " (", ByteSize(Result.Length), ")")
                            OtherEntry.Type = 0
                            If Not (String.IsNullOrEmpty(Result) Or Result = "0") Then
                                Dim dt As Uri
                                Try
                                    If e.UserState.ToString.Contains("://") Then
                                        dt = New Uri(e.UserState.ToString)
                                    Else
                                        dt = New Uri("http://" + e.UserState.ToString)
                                    End If
                                Catch ex As Exception
                                    dt = Nothing
                                End Try
                                If dt IsNot Nothing Then
                                    If dt.Host.EndsWith("youtube.com", True, Nothing) Then
                                        If dt.AbsolutePath.StartsWith("/watch", True, Nothing) Or dt.AbsolutePath.StartsWith("/embed", True, Nothing) Or dt.AbsolutePath.StartsWith("/v", True, Nothing) Then
                                            OtherEntry.Type = 4 'YOUTUBE
                                            TitleList.Add(OtherEntry)
                                            ' Only this branch wraps the title in a label before
                                            ' raising; the stored entry keeps the plain
                                            ' header-and-size title.
                                            RaiseEvent UpdateHTMLObject(OtherEntry.URL, "YoutTube Video [" + OtherEntry.Title + "]", 0)
                                        Else ' page is not a video
                                            OtherEntry.Type = 0 'WEBISTE
                                            TitleList.Add(OtherEntry)
                                            RaiseEvent UpdateHTMLTitle(OtherEntry.URL, OtherEntry.Title)
                                        End If
                                    ElseIf dt.Host.EndsWith("youtu.be", True, Nothing) Then 'this is a shortened youtTube link
                                        OtherEntry.Type = 4 'YOUTUBE
                                        TitleList.Add(OtherEntry)
                                        RaiseEvent UpdateHTMLObject(OtherEntry.URL, OtherEntry.Title, 0)
                                    Else ' page is not a video
                                        OtherEntry.Type = 0 'WEBISTE
                                        TitleList.Add(OtherEntry)
                                        RaiseEvent UpdateHTMLTitle(OtherEntry.URL, OtherEntry.Title)
                                    End If
                                Else ' page is not a video
                                    OtherEntry.Type = 0 'WEBISTE
                                    TitleList.Add(OtherEntry)
                                    RaiseEvent UpdateHTMLTitle(OtherEntry.URL, OtherEntry.Title)
                                End If
                            Else
                                ' An empty or "0" body skips URL classification and is stored as
                                ' type 0 with its header-and-size title.
                                TitleList.Add(OtherEntry)
                                RaiseEvent UpdateHTMLTitle(OtherEntry.URL, OtherEntry.Title)
                            End If
                    End Select

                Else ' no content type, assuming HTML (or other XML file)
                    ' Without a header the body goes through the same title extraction and YouTube
                    ' checks as the text/html case.
                    If Not (String.IsNullOrEmpty(Result) Or Result = "0") Then
                        If InStr(Result, "<title", CompareMethod.Text) > 0 Then
                            Dim TrimmedHTML As String = Result.Substring(InStr(Result, "<title", CompareMethod.Text) + 5)
                            TrimmedHTML = TrimmedHTML.Substring(InStr(TrimmedHTML, ">", CompareMethod.Text))
                            If InStr(TrimmedHTML, "</title>", CompareMethod.Text) = 0 Then Exit Sub
                            TrimmedHTML = TrimmedHTML.Substring(0, InStr(TrimmedHTML, "</title>", CompareMethod.Text) - 1)

                            Dim HTMLentry As DBList
                            HTMLentry.URL = e.UserState
                            HTMLentry.Title = WebUtility.HtmlDecode(TrimmedHTML.Replace(vbCr, String.Empty).Replace(vbLf, String.Empty).Trim())
                            If HTMLentry.Title.StartsWith("YouTube", True, Nothing) Then
                                HTMLentry.Title = "YouTube " + Trim(HTMLentry.Title.Substring(7))
                            End If
                            If HTMLentry.Title.EndsWith(" - YouTube", True, Nothing) Then
                                HTMLentry.Title = Trim(HTMLentry.Title.Substring(0, HTMLentry.Title.Length - 9)) + " - YouTube"

                            End If
                            HTMLentry.Title = HTMLentry.Title.Replace("&", "&&")
                            ' Each branch below assigns Type again according to the parsed URL.
                            HTMLentry.Type = 4 'YouTube
                            Dim dt As Uri
                            Try
                                If e.UserState.ToString.Contains("://") Then
                                    dt = New Uri(e.UserState.ToString)
                                Else
                                    dt = New Uri("http://" + e.UserState.ToString)
                                End If
                            Catch ex As Exception
                                dt = Nothing
                            End Try
                            If dt IsNot Nothing Then
                                If dt.Host.EndsWith("youtube.com", True, Nothing) Then
                                    If dt.AbsolutePath.StartsWith("/watch", True, Nothing) Or dt.AbsolutePath.StartsWith("/embed", True, Nothing) Or dt.AbsolutePath.StartsWith("/v", True, Nothing) Then
                                        HTMLentry.Type = 4 'YOUTUBE!
                                        ' Successful results are appended without checking
                                        ' TitleList, so a URL downloaded twice gets two entries.
                                        TitleList.Add(HTMLentry)
                                        RaiseEvent UpdateHTMLObject(HTMLentry.URL, HTMLentry.Title, 0)

                                    Else ' page is not a video
                                        HTMLentry.Type = 0 'WEBISTE
                                        TitleList.Add(HTMLentry)
                                        RaiseEvent UpdateHTMLTitle(HTMLentry.URL, HTMLentry.Title)
                                    End If
                                ElseIf dt.Host.EndsWith("youtu.be", True, Nothing) Then 'this is a shortened youtTube link
                                    HTMLentry.Type = 4 'YOUTUBE
                                    TitleList.Add(HTMLentry)
                                    RaiseEvent UpdateHTMLObject(HTMLentry.URL, HTMLentry.Title, 0)
                                Else ' page is not a video
                                    HTMLentry.Type = 0 'WEBISTE
                                    TitleList.Add(HTMLentry)
                                    RaiseEvent UpdateHTMLTitle(HTMLentry.URL, HTMLentry.Title)
                                End If
                            Else ' page is not a video
                                HTMLentry.Type = 0 'WEBISTE
                                TitleList.Add(HTMLentry)
                                RaiseEvent UpdateHTMLTitle(HTMLentry.URL, HTMLentry.Title)
                            End If
                        End If
                    End If
                End If
            Else
                ' The URL comparison ignores case; an existing entry is left unchanged and no
                ' event is raised.
                If Array.Exists(TitleList.ToArray, Function(titleItem As DBList) String.Compare(titleItem.URL, e.UserState, True) = 0) Then
                    Dim target As DBList = CType(Array.Find(TitleList.ToArray, Function(titleItem As DBList) String.Compare(titleItem.URL, e.UserState, True) = 0), DBList)
                Else ' It's a new URL we havent seen before so we add it with the error message as its title
                    ' A URL not seen before is recorded with the error text as its title so the
                    ' caller still receives a title event.
                    Dim NewEntry As DBList
                    NewEntry.URL = e.UserState
                    NewEntry.Title = e.Error.Message
                    NewEntry.Type = 0
                    TitleList.Add(NewEntry)
                    RaiseEvent UpdateHTMLTitle(NewEntry.URL, NewEntry.Title)
                End If
            End If
        End Sub


#Region " IDisposable Support "

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' disposedValue makes repeated Dispose calls harmless; webClient is released only on
            ' the first call.
            If Not Me.disposedValue Then
                If disposing Then
                    ' The webClient is released only on an explicit Dispose, not on the finalizer
                    ' path where disposing is False.
                    webClient.Dispose()
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            ' Cleanup has already run, so the finalizer is skipped.
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Class
