' Maintains the chat display and its HTML log. SaveLog inserts each line into a per-day HTML file,
' just before the file's closing table tag, after stripping display-only attributes and turning
' emoticon images back into text. The LogFile setter writes enabled and disabled marker rows
' through SaveLog. The MaxLines setter trims the displayed table at once, and SetCSS re-applies
' the stylesheet. Most of the display members return early while IsLoaded is false.
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Threading.Thread
Imports Gecko
Imports Gecko.Cookie
Imports Gecko.DOM
Imports Gecko.JQuery
Imports Entelechy.modMain
Imports Entelechy.modConstants

Partial Public Class GeckoChat
    Inherits UserControl


#Region "Methods"

    ''' <summary>
    ''' Replaces each matching emoticon img tag with the text between its last alt=" and its last
    ''' "&gt;, so a tag ending alt=":)"&gt; becomes ":)". The regex only matches this exact
    ''' attribute order, and it is skipped when the text contains no "img".
    ''' </summary>
    Private Function RemoveEmotes(ByVal sMessage As String) As String
        If InStr(sMessage, "img") > 0 Then
            Dim oEmoteCheck As Regex = New Regex("<img src=""chrome://entelechy/skin/emote/\S+\.svg"" class=""emoticon"" title=""[^"" <>]+"" alt=""[^"" <>]+"">", RegexOptions.IgnoreCase)
            Dim col As MatchCollection = oEmoteCheck.Matches(sMessage)

            For Each oMatch As Match In col
                ' Adding 5 skips the five characters of alt=", and the substring length runs from
                ' there up to the closing quote.
                sMessage = sMessage.Replace(oMatch.Value, oMatch.Value.Substring(oMatch.Value.LastIndexOf("alt=""") + 5, oMatch.Value.LastIndexOf("""" & ">") - (oMatch.Value.LastIndexOf("alt=""") + 5)))
            Next
        End If
        Return sMessage
    End Function

    ''' <summary>
    ''' Removes rows from the first table once GetRows exceeds lMaxLines, and keeps going down to
    ''' lMaxLines less a tenth, so a limit of 500 starts trimming at 501 and stops at 450 or fewer.
    ''' </summary>
    Private Sub TrimLines()
        If Not IsLoaded Then Exit Sub
        Dim TableElement = CType(gwBrowse.Document.Body.GetElementsByTagName("table").FirstOrDefault, GeckoTableElement)

        If TableElement Is Nothing Then Exit Sub
        ' A limit of zero disables trimming.
        If lMaxLines <= 0 Then Exit Sub
        If GetRows(TableElement) <= lMaxLines Then Exit Sub

        While GetRows(TableElement) > lMaxLines - (lMaxLines / 10)
            ' While join/leave rows are hidden and they make up more than a third of the rows, the
            ' oldest joinleave element is removed first, so visible chat survives; otherwise the
            ' first tr goes.
            If bJoinLeave = False Then
                Dim TRowCollection = TableElement.GetElementsByTagName("tr")
                Dim ELNodes As GeckoNodeCollection = gwBrowse.DomDocument.GetElementsByClassName("joinleave")

                If ELNodes.Count > GetRows(TableElement) / 3 Then
                    Dim JoinLeaveNode = ELNodes(0)

                    If JoinLeaveNode Is Nothing = False Then TableElement.RemoveChild(JoinLeaveNode)
                Else
                    Dim ChildNode As GeckoHtmlElement = TRowCollection.FirstOrDefault

                    If ChildNode Is Nothing = False Then TableElement.RemoveChild(ChildNode)
                End If
            Else
                Dim TRowCollection = TableElement.GetElementsByTagName("tr")
                Dim ChildNode As GeckoHtmlElement = TRowCollection.FirstOrDefault

                If ChildNode Is Nothing = False Then TableElement.RemoveChild(ChildNode)
            End If
        End While
    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' Changing the path from empty to a value logs an "enabled" row and then a separator. Changing
    ''' it from a value to empty logs a separator and a "disabled" row before clearing. Any other
    ''' change swaps the path silently, which is how SaveLog's daily rollover avoids writing
    ''' markers.
    ''' </summary>
    Public Property LogFile() As String
        Get
            Return sLogFile
        End Get
        Set(value As String)
            If String.IsNullOrEmpty(sLogFile) = True And String.IsNullOrEmpty(value) = False Then
                sLogFile = value
                Me.SaveLog("<tr><td style=""display: table-cell;"" time=""" & Now & """ name=""timestamp"" class=""timestamp"">" &
                           Now.ToString(sTimeStampFormat) &
                           "&nbsp;</td><td class=""chat""><table class=""message""><tr><td><div class=""contents""><span class=""info"">Logging Enabled - " & Now.ToString("D") & ".</span></div></td></tr></table></td></tr>")
                SaveLog("<tr><td colspan=""2""><hr></td></tr>")
            ElseIf String.IsNullOrEmpty(sLogFile) = False And String.IsNullOrEmpty(value) = True Then
                SaveLog("<tr><td colspan=""2""><hr></td></tr>")
                Me.SaveLog("<tr><td style=""display: table-cell;"" time=""" & Now & """ name=""timestamp"" class=""timestamp"">" &
                           Now.ToString(sTimeStampFormat) &
                           "&nbsp;</td><td class=""chat""><table class=""message""><tr><td><div class=""contents""><span class=""info"">Logging Disabled - " & Now.ToString("D") & ".</span></div></td></tr></table></td></tr>")
                sLogFile = String.Empty
            Else
                sLogFile = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Creates the directory and a skeleton page when the file is absent: DefaultCSS is inlined and
    ''' the chat table is left empty for later inserts.
    ''' </summary>
    Private Sub SaveLog(ByVal Line As String)
        If Not My.Computer.FileSystem.FileExists(sLogFile) Then
            If Not My.Computer.FileSystem.DirectoryExists(Path.GetDirectoryName(sLogFile)) Then My.Computer.FileSystem.CreateDirectory(Path.GetDirectoryName(sLogFile))
            ' Write header
            My.Computer.FileSystem.WriteAllText(sLogFile,
                                                "<!DOCTYPE html>" & vbNewLine &
                                                "<html lang=""en"">" & vbNewLine &
                                                " <head>" & vbNewLine &
                                                "  <title>" & System.IO.Path.GetFileNameWithoutExtension(sLogFile) & " Chat Log</title>" & vbNewLine &
                                                "  <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" />" & vbNewLine &
                                                "  <style type=""text/css"">" & vbNewLine &
                                                "   " & DefaultCSS.Replace("\n", String.Empty) & vbNewLine &
                                                "  </style>" & vbNewLine &
                                                " </head>" & vbNewLine &
                                                " <body>" & vbNewLine &
                                                "  <table class=""chat"">" & vbNewLine &
                                                "  </table>" & vbNewLine &
                                                " </body>" & vbNewLine &
                                                "</html>",
                                                False)
        End If

        ' If the path lacks today's date as yyyy-MM-dd, logging moves to that date's .html in the
        ' same directory and the line is written there instead. An undated path still gets its
        ' skeleton file created above first.
        If Not sLogFile.Contains(Now.ToString("yyyy'-'MM'-'dd")) Then
            Me.LogFile = Path.GetDirectoryName(sLogFile) & "\" & Now.ToString("yyyy'-'MM'-'dd") & ".html"
            Me.SaveLog(Line)
            Exit Sub
        End If

        Dim Content = My.Computer.FileSystem.ReadAllText(sLogFile)


        ' The two leading spaces match the header's closing tag, and the last occurrence is used,
        ' so text typed into earlier lines cannot shift the insertion point.
        If Content.Contains("  </table>") Then
            Dim leftlog As String = Content.Substring(0, Content.LastIndexOf("  </table>")).TrimEnd(ControlChars.Cr, ControlChars.Lf)
            Dim rightlog As String = Content.Substring(Content.LastIndexOf("  </table>"))

            ' Hidden rows are made visible in the log, and "#" anchors become plain hrefs.
            If Line.Contains("style=""display: none;"" ") Then Line = Line.Replace("style=""display: none;"" ", String.Empty)
            If Line.Contains("href=""#") Then Line = Line.Replace("href=""#", "href=""")

            ' Removes everything from the space before time= up to the end of name="timestamp" (16
            ' characters), so a cell with style="display: table-cell;" time="x" name="timestamp"
            ' class="timestamp" keeps only the style and class attributes.
            If Line.Contains("time=") And Line.Contains(" name=""timestamp""") Then
                Line = Line.Substring(0, Line.IndexOf("time=") - 1) & Line.Substring(Line.IndexOf("name=""timestamp""") + 16)
            End If

            Line = Me.RemoveEmotes(Line)

            Content = leftlog & vbNewLine & _
                      "   " & Line & vbNewLine & _
                      rightlog.ToString

            My.Computer.FileSystem.WriteAllText(sLogFile, Content, False)
        Else
            ' A file without the closing marker is deleted and rebuilt by the recursive call,
            ' losing its previous contents.
            My.Computer.FileSystem.DeleteFile(sLogFile)
            Me.SaveLog(Line)
        End If
    End Sub

    ''' <summary>
    ''' Setting the limit trims the display immediately.
    ''' </summary>
    Public Property MaxLines As UInteger
        Get
            Return lMaxLines
        End Get
        Set(value As UInteger)
            lMaxLines = value
            TrimLines()
        End Set
    End Property

    ''' <summary>
    ''' Any exception while probing the browser counts as not loaded.
    ''' </summary>
    Public ReadOnly Property IsLoaded As Boolean
        Get
            Try
                If gwBrowse Is Nothing Then Return False
                If gwBrowse.Created = False Then Return False
                If gwBrowse.Document Is Nothing Then Return False
                If gwBrowse.Document.DocumentElement Is Nothing Then Return False
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public Property RichText() As Boolean
        Get
            Return bRichText
        End Get
        Set(value As Boolean)
            bRichText = value
        End Set
    End Property

    ''' <summary>
    ''' Literal "\n" sequences become newlines, and an empty sheet falls back to DefaultCSS. The
    ''' stored copy never includes the hiding rules, so re-calling after changing bJoinLeave or
    ''' bTimeStampEnabled applies the new state.
    ''' </summary>
    Public Sub SetCSS(ByVal StyleSheet As String)
        Me.sCSS = Replace(StyleSheet, "\n", vbNewLine)
        If String.IsNullOrEmpty(Me.sCSS) Then Me.sCSS = DefaultCSS
        If Not IsLoaded Then Exit Sub

        Dim sCSS As String = Me.sCSS
        If bJoinLeave = False Then sCSS = Replace(sCSS & "\n.joinleave\n{\n display: none;\n}", "\n", vbNewLine)
        If bTimeStampEnabled = False Then sCSS = Replace(sCSS & "\n.timestamp\n{\n display: none;\n}", "\n", vbNewLine)

        ' With stylesheets present, the root's first child is rewritten with a title, the style
        ' and a meta tag; otherwise the CSS goes into the root element's inline style.
        If gwBrowse.Document.StyleSheets.Count > 0 Then
            CType(gwBrowse.Document.DocumentElement.FirstChild, GeckoHtmlElement).InnerHtml =
                "   <title>Entelechy ChatBox</title>" & _
                "   <style type=""text/css"">" & sCSS & "</style>" & _
                "   <meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"">"
        Else
            CType(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).Style.CssText = sCSS
        End If

        If Me.Parent IsNot Nothing Then
            If Me.Parent.Parent IsNot Nothing Then
                If Me.Parent.Parent.Parent IsNot Nothing Then
                    If Me.Parent.Parent.Parent.Parent IsNot Nothing Then
                        ' The client control sits four levels up and is matched by its name "BnetClient".
                        If Me.Parent.Parent.Parent.Parent.Name = "BnetClient" Then CType(Me.Parent.Parent.Parent.Parent, BnetClient).ParseCSS()
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub Clear()
        If Not IsLoaded Then Exit Sub
        ' Reloading the page discards every displayed row.
        gwBrowse.Navigate("chrome://entelechy/content/box.html")
    End Sub

    ''' <summary>
    ''' GoDownOnFocus is recorded even when the browser is not loaded.
    ''' </summary>
    Public Sub ScrollTo(ByVal Delta As Integer)
        GoDownOnFocus = isAtBottom()

        If Not IsLoaded Then Exit Sub
        Dim ScrollHeight As Integer = CType(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop

        ' One wheel notch (Delta 120) moves 60 pixels, and a positive Delta scrolls up.
        CType(gwBrowse.Document.DocumentElement, GeckoHtmlHtmlElement).ScrollTop = CInt(ScrollHeight - Delta / 120 * 20 * 3)
    End Sub

#End Region

End Class
