' A Gecko browser subclass inside the chat control paints its own plain-text rendering of the
' loaded chat page. It draws this only when the page has at least one style sheet. OnPaint reads
' the first style element in the head and parses it with clsCSS. The body rule gives the
' background colour, image and font, and a hidden .joinleave rule turns on skipping of join/leave
' rows. It then walks every element of class "contents", turning each into text and a brush, and
' draws them as stacked rows shifted by the document's scroll position. RemoveEmotes is used
' during text extraction to replace emoticon images with their alt text. The outer class also
' declares the ChatType values and the callback and event delegate types.
Imports Gecko
Imports Gecko.DOM
Imports System.Text.RegularExpressions
Imports Ionic.Zip
Imports Entelechy.Clan

Partial Public Class GeckoChat
    Inherits System.Windows.Forms.UserControl

    Partial Private Class GeckoBox
        Inherits GeckoWebBrowser

        ''' <summary>
        ''' Custom drawing happens first and the base painting always runs last, or runs alone when
        ''' there is no document or no style sheet.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            If Document Is Nothing Then
                MyBase.OnPaint(e)
                Return
            End If
            If Document.StyleSheets.Count < 1 Then
                MyBase.OnPaint(e)
                Return
            End If
            Dim fntText As Font
            Dim splitted As Boolean = False
            ' Default font and black background apply when no style element or no body rule is
            ' found; a body rule replaces both.
            fntText = New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular, GraphicsUnit.Point)
            e.Graphics.Clear(Color.Black)
            Dim styleElement As GeckoStyleElement = Nothing
            ' Only the first style element in the head is used. The exact type comparison means a
            ' subclass of GeckoStyleElement would not match.
            For Each item As GeckoNode In Document.Head.ChildNodes
                If item.GetType Is GetType(GeckoStyleElement) Then
                    styleElement = item
                    Exit For
                End If
            Next
            If styleElement IsNot Nothing Then
                Dim css As New clsCSS(styleElement.InnerHtml)
                For Each item As clsCSS.ElementList.Element In css.Elements
                    If item.Name = "body" Then
                        Dim BackgroundColor As String = item.Styles.Find("background-color").Value
                        If String.IsNullOrEmpty(BackgroundColor) Then BackgroundColor = "black"
                        e.Graphics.Clear(ColorStrToColor(BackgroundColor))
                        Dim sBackgroundImage As String = item.Styles.Find("background-image").Value
                        If Not String.IsNullOrEmpty(sBackgroundImage) AndAlso sBackgroundImage.StartsWith("url", True, Nothing) Then
                            sBackgroundImage = sBackgroundImage.Substring(sBackgroundImage.IndexOf("(") + 1)
                            sBackgroundImage = sBackgroundImage.Substring(0, sBackgroundImage.LastIndexOf(")")).Trim().Trim(""""c, "'"c)
                            If sBackgroundImage.Contains("://") Then sBackgroundImage = sBackgroundImage.Substring(sBackgroundImage.IndexOf("://") + 3)
                            sBackgroundImage = sBackgroundImage.Replace("\'", "'")
                            sBackgroundImage = sBackgroundImage.Replace("%20", " ")
                            sBackgroundImage = sBackgroundImage.Replace("/", "\")
                            ' If the file does not exist, only the background colour is painted.
                            If My.Computer.FileSystem.FileExists(sBackgroundImage) Then
                                Using img As Image = Bitmap.FromFile(sBackgroundImage)
                                Dim X As Integer
                                Dim Y As Integer
                                Dim W As Integer
                                Dim H As Integer
                                ' Fits the image to the control while keeping its aspect ratio. A
                                ' 400x200 image on an 800x600 area gives W=800, H=400, Y=100 and
                                ' X=0, so it is centred vertically. A square or tall image fills
                                ' the height instead and is centred horizontally.
                                If img.Width > img.Height Then
                                    W = DisplayRectangle.Width
                                    H = (img.Height / img.Width) * DisplayRectangle.Width
                                    Y = (DisplayRectangle.Height - H) / 2
                                Else
                                    H = DisplayRectangle.Height
                                    W = (img.Width / img.Height) * DisplayRectangle.Height
                                    X = (DisplayRectangle.Width - W) / 2
                                End If
                                ' The whole source image is drawn into the computed rectangle.
                                e.Graphics.DrawImage(img, New Rectangle(X, Y, W, H), New Rectangle(Point.Empty, img.Size), GraphicsUnit.Pixel)
                                End Using
                            End If
                        End If
                        Dim sFontFamily As String = item.Styles.Find("font-family").Value
                        If String.IsNullOrEmpty(sFontFamily) Then sFontFamily = "Microsoft Sans Serif"
                        Dim fontSize As String = item.Styles.Find("font-size").Value
                        If String.IsNullOrEmpty(fontSize) Then fontSize = "11pt"
                        Dim sngFontSize As Single
                        Dim fontSizeType As String
                        ' A size ending in % has a one-character unit. Other sizes end in a
                        ' two-letter unit, a bare number is taken as points, and anything else
                        ' falls back to 11pt.
                        If fontSize.EndsWith("%") Then
                            fontSizeType = "%"
                            ' "120%" gives 120 here, and 12 points after the conversion below.
                            sngFontSize = CSng(fontSize.Substring(0, fontSize.Length - 1))
                        ElseIf Single.TryParse(fontSize, sngFontSize) Then
                            fontSizeType = ""
                        ElseIf fontSize.Length > 2 AndAlso Single.TryParse(fontSize.Substring(0, fontSize.Length - 2), sngFontSize) Then
                            fontSizeType = fontSize.Substring(fontSize.Length - 2, 2)
                        Else
                            fontSizeType = "pt"
                            sngFontSize = 11
                        End If
                        ' The previous font is disposed before each replacement, since every body
                        ' rule creates a new one.
                        fntText.Dispose()
                        ' Relative units are converted against a 10-point base. For example 1.5em
                        ' gives 15pt, 1ex gives 5pt, 2pc gives 24pt and 2cm gives 20mm. A bare
                        ' number or an unknown unit is drawn in points.
                        Select Case fontSizeType.ToLower()
                            Case "%"
                                fntText = New Font(sFontFamily, sngFontSize / 100 * 10, GraphicsUnit.Point)
                            Case "pt"
                                fntText = New Font(sFontFamily, sngFontSize, GraphicsUnit.Point)
                            Case "px"
                                fntText = New Font(sFontFamily, sngFontSize, GraphicsUnit.Pixel)
                            Case "mm"
                                fntText = New Font(sFontFamily, sngFontSize, GraphicsUnit.Millimeter)
                            Case "cm"
                                fntText = New Font(sFontFamily, sngFontSize * 10, GraphicsUnit.Millimeter)
                            Case "em"
                                fntText = New Font(sFontFamily, sngFontSize * 10, GraphicsUnit.Point)
                            Case "in"
                                fntText = New Font(sFontFamily, sngFontSize, GraphicsUnit.Inch)
                            Case "ex"
                                fntText = New Font(sFontFamily, sngFontSize * 5, GraphicsUnit.Point)
                            Case "pc"
                                fntText = New Font(sFontFamily, sngFontSize * 12, GraphicsUnit.Point)
                            Case Else
                                fntText = New Font(sFontFamily, sngFontSize, GraphicsUnit.Point)
                        End Select
                    ElseIf item.Name = ".joinleave" Then
                        ' Only the exact value "none" for display turns on join/leave skipping.
                        If item.Styles.Find("display").Value = "none" Then splitted = True
                    End If
                Next
            End If
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            ' The total count of contents elements; the collection is queried again for each index
            ' below.
            Dim inty As ULong = Document.GetElementsByClassName("contents").Count
            If inty > 0 Then
                ' Rows start 2 pixels from the top.
                Dim y As ULong = 2
                For I As Integer = 0 To CInt(inty - 1)
                    Dim node As GeckoNode = Document.GetElementsByClassName("contents").Item(I)
                    ' The join/leave row is found five levels above the contents node. ClassName
                    ' must equal "joinleave" exactly, so an element with more than one class does
                    ' not match.
                    If splitted AndAlso CType(CType(CType(node, GeckoNode).ParentElement, GeckoNode).ParentElement, GeckoNode).ParentElement.ParentElement.ParentElement.ClassName = "joinleave" Then Continue For
                    ' A row hidden on its own (a squelched user's line, HideMessages) is skipped too.
                    If ("" & node.ParentElement.ParentElement.ParentElement.ParentElement.ParentElement.GetAttribute("style")).Contains("display: none") Then Continue For
                    Dim msg As String
                    ' Text extraction rules: a leading text node or a leading "protocol" element
                    ' takes the whole node's text. With two or more children, emoticons are turned
                    ' into alt text when the second child has children; otherwise that second
                    ' child's text alone is used. A single element child gives that child's text.
                    If node.HasChildNodes Then
                        Try
                            If node.FirstChild.NodeType = NodeType.Text Then
                                msg = node.TextContent
                            ElseIf CType(node.FirstChild, GeckoHtmlElement).ClassName = "protocol" Then
                                msg = CType(node, GeckoHtmlElement).TextContent
                            ElseIf node.ChildNodes.Count > 1 Then
                                If node.ChildNodes.Item(1).HasChildNodes Then
                                    ' Works on a deep clone so the live chat document is not
                                    ' changed when the emote images are replaced.
                                    Dim item As GeckoHtmlElement = CType(node, GeckoHtmlElement).CloneNode(True)
                                    item.InnerHtml = RemoveEmotes(item.InnerHtml)
                                    msg = item.TextContent
                                Else
                                    msg = CType(node, GeckoHtmlElement).ChildNodes.Item(1).TextContent
                                End If
                            Else
                                msg = CType(node.FirstChild, GeckoHtmlElement).TextContent
                            End If
                        Catch ex As Exception
                            ' A cast failure, such as a first child that is neither text nor an
                            ' HTML element, falls back to the node's full text.
                            msg = node.TextContent
                        End Try
                    Else
                        msg = node.TextContent
                    End If
                    ' The style sheet an in-chat form brings along (the prompts' forms) is not painted.
                    For Each css As GeckoHtmlElement In CType(node, GeckoHtmlElement).GetElementsByTagName("style")
                        msg = msg.Replace(css.TextContent, String.Empty)
                    Next
                    ' The colour key is the value of whatever attribute comes first on the second
                    ' child, or on the only child. It stays "text" when there is no such
                    ' attribute.
                    Dim tst As String = "text"
                    If node.HasChildNodes Then
                        If node.ChildNodes.Count > 1 Then
                            If CType(node, GeckoElement).ChildNodes.Item(1).HasAttributes Then
                                tst = CType(node, GeckoElement).ChildNodes.Item(1).Attributes.Item(0).NodeValue
                            End If
                        Else
                            If CType(node, GeckoElement).ChildNodes.Item(0).HasAttributes Then
                                tst = CType(node, GeckoElement).ChildNodes.Item(0).Attributes.Item(0).NodeValue
                            End If
                        End If
                    End If
                    ' Only the first word counts, so "info extra" selects the "info" brush.
                    If tst.Contains(" ") Then tst = Split(tst, " ")(0)
                    Dim brs As Brush
                    ' Unknown keys, like the default "text", are drawn in white.
                    Select Case tst
                        Case "text"
                            brs = Brushes.White
                        Case "emote"
                            brs = Brushes.Yellow
                        Case "d2emote"
                            brs = Brushes.Gray
                        Case "whisper"
                            brs = Brushes.Gray
                        Case "info"
                            brs = Brushes.Yellow
                        Case "error"
                            brs = Brushes.Red
                        Case "success"
                            brs = Brushes.Lime
                        Case "broadcast"
                            brs = Brushes.Orange
                        Case Else
                            brs = Brushes.White
                    End Select
                    ' Rows are shifted up by the document's scroll offset so the painted text
                    ' follows the page's scroll position.
                    Dim st As Integer = CType(Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop
                    If st > 0 Then
                        ' Each row is as tall as the contents node's parent element and spans the
                        ' full control width.
                        e.Graphics.DrawString(msg, fntText, brs, New Rectangle(0, y - st, DisplayRectangle.Width, node.ParentElement.ClientHeight), sf)
                    Else
                        e.Graphics.DrawString(msg, fntText, brs, New Rectangle(0, y, DisplayRectangle.Width, node.ParentElement.ClientHeight), sf)
                    End If
                    ' Advances by the row height plus a 4-pixel gap. Skipped rows do not advance
                    ' y, so the remaining rows close up.
                    y += node.ParentElement.ClientHeight + 4
                Next
            End If
            ' Disposes whichever font is current, either the default or the last one made from a
            ' body rule.
            fntText.Dispose()
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>
        ''' Replaces each emoticon image tag with its alt text, so an emoticon tag with alt=":)"
        ''' becomes ":)". The cheap "img" check skips the regex when no image can be present.
        ''' </summary>
        Private Function RemoveEmotes(ByVal sMessage As String) As String
            Dim rExp As Regex
            If InStr(sMessage, "img") > 0 Then
                'Use emote filtering
                rExp = New Regex("<img src=""chrome://entelechy/skin/emote/\S+\.svg"" class=""emoticon"" title=""[^"" <>]+"" alt=""[^"" <>]+"">", RegexOptions.IgnoreCase)
                Dim mc As MatchCollection
                mc = rExp.Matches(sMessage)
                For Each m As Match In mc
                    ' Takes the text between the last alt=" and the final "> of the match. Every
                    ' identical occurrence in the message is replaced at once.
                    sMessage = sMessage.Replace(m.Value, m.Value.Substring(m.Value.LastIndexOf("alt=""") + 5, m.Value.LastIndexOf(""">") - (m.Value.LastIndexOf("alt=""") + 5)))
                Next
            End If
            Return sMessage
        End Function
    End Class

    ''' <summary>
    ''' Kinds of chat line, with explicit integer values from 0 to 15.
    ''' </summary>
    Public Enum ChatType As Integer
        None = 0
        UserChat = 1
        UserWhisper = 2
        SelfChat = 3
        FriendChat = 4
        StatChat = 5
        Emote = 6
        D2Emote = 7
        ServiceInfo = 8
        ServiceError = 9
        ServiceSuccess = 10
        ServiceBroadcast = 11
        HelpInfo = 12
        VerboseInfo = 13
        JoinLeave_Join = 14
        JoinLeave_Leave = 15
    End Enum

    ''' <summary>
    ''' Private delegate types whose signatures match the callbacks they stand for, such as adding a
    ''' chat line with name, message, id and tooltips.
    ''' </summary>
    Private Delegate Sub AddChatCallBack(ByVal ctType As ChatType, ByVal sName As String, ByVal sMessage As String, ByVal sMsgID As String, ByVal sNameToolTip As String, ByVal sMessageToolTip As String)
    Private Delegate Function AtBottomCallBack() As Boolean
    Private Delegate Sub BadPassAlertCallBack(ByVal ctType As ChatType, ByVal sName As String, ByVal sMessage As String, ByVal iIDs As Integer, ByVal sUsername As String, ByVal sPassword As String, ByVal sNewPassword As String)
    Private Delegate Sub EndBadPassCallBack(ByVal Ret As Integer)
    Private Delegate Sub EndReconnectCallBack(ByVal Ret As Boolean)
    Private Delegate Sub HideMessagesCallBack(ByVal Username As String, ByVal Hide As Boolean)
    Private Delegate Sub ReconnectAlertCallBack(ByVal Message As String, ByVal Left As UShort)
    Private Delegate Sub TerminateProgressCallBack(ByVal sID As String, ByVal sMessage As String)
    Private Delegate Sub titleGrabber_UpdateHTMLObjectCallBack(ByVal URL As String, ByVal ContentType As String, ByVal ContentLength As ULong)
    Private Delegate Sub titleGrabber_UpdateHTMLTitleCallBack(ByVal sID As String, ByVal sMessage As String)
    Private Delegate Sub UpdateProgressCallBack(ByVal sID As String, ByVal sMessage As String)
    Private Delegate Sub ToggleJoinLeave2CallBack(ByVal Enable As Boolean)
    Private Delegate Sub ToggleJoinLeaveCallBack()

    ''' <summary>
    ''' Public delegate types for the events the chat control exposes, such as password results,
    ''' link or name clicks, and mouse actions.
    ''' </summary>
    Public Delegate Sub BadPassResultEventHandler(ByVal sender As Object, ByVal e As BadPassEventArgs)
    Public Delegate Sub EMailChangeEventHandler(ByVal NewEMail As String)
    Public Delegate Sub EndJoinRetryEventHandler()
    Public Delegate Sub HyperlinkClickEventHandler(ByVal sender As Object, ByVal e As LinkClickEventArgs)
    Public Delegate Sub LoadedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub MouseDownEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub MouseUpEventHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Delegate Sub PassChangeEventHandler(ByVal NewPass As String)
    Public Delegate Sub ReconnectResultEventHandler(ByVal sender As Object, ByVal e As Boolean)
    Public Delegate Sub UserNameClickEventHandler(ByVal sender As Object, ByVal e As NameClickEventArgs)
    Public Delegate Sub UserNameHoverEventHandler(ByVal sender As Object, ByVal e As NameClickEventArgs)

End Class
