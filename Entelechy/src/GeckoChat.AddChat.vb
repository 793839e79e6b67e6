Imports Gecko

Partial Public Class GeckoChat
    Inherits UserControl

    Private Flag As Integer

    Public Sub AddChat(ByVal ctType As ChatType, _
                       ByVal sName As String, _
                       ByVal sMessage As String, _
                       Optional ByVal sMsgID As String = Nothing, _
                       Optional ByVal sNameToolTip As String = Nothing, _
                       Optional ByVal sMessageToolTip As String = Nothing)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New AddChatCallBack(AddressOf AddChat), ctType, sName, sMessage, sMsgID, sNameToolTip, sMessageToolTip)
        Else
            If Not IsLoaded Then
                Return
            End If

            If gwBrowse.DocumentTitle <> "Entelechy ChatBox" Then
                Clear()
            End If

            If gwBrowse.IsBusy Then
                If tmrRetry.Tag Is Nothing Then
                    tmrRetry.Tag = New ArrayList
                End If
                DirectCast(tmrRetry.Tag, ArrayList).Add(New Object() {ctType, sName, sMessage, sMsgID, sNameToolTip, sMessageToolTip})
                If Not tmrRetry.Enabled Then
                    tmrRetry.Start()
                End If
            Else
                Dim bAtBottom As Boolean = AtBottom

                Dim trLine As GeckoHtmlElement = gwBrowse.Document.CreateElement("tr")
                If ctType = ChatType.JoinLeave_Join Or ctType = ChatType.JoinLeave_Leave Then
                    trLine.ClassName = "joinleave"
                End If

                'Add timestamp
                Dim tdTimeStamp As GeckoHtmlElement = gwBrowse.Document.CreateElement("td")
                tdTimeStamp.ClassName = "timestamp"
                tdTimeStamp.TextContent = Now.ToString(sTimeStampFormat)
                tdTimeStamp.InnerHtml &= "&nbsp;" ' allows copy to text to contain space between timestamp and text
                tdTimeStamp.SetAttribute("name", "timestamp")
                tdTimeStamp.SetAttribute("time", Now)
                trLine.AppendChild(tdTimeStamp)

                Dim tdChat As GeckoHtmlElement = gwBrowse.Document.CreateElement("td")
                tdChat.ClassName = "chat"

                Dim tbMessage As GeckoHtmlElement = gwBrowse.Document.CreateElement("table")
                tbMessage.ClassName = "message"
                If Not String.IsNullOrEmpty(sMessageToolTip) Then
                    tbMessage.SetAttribute("title", sMessageToolTip)
                End If
                Dim trMessage As GeckoHtmlElement = gwBrowse.Document.CreateElement("tr")

                Dim tdMessage As GeckoHtmlElement = gwBrowse.Document.CreateElement("td")

                Dim eDiv As GeckoHtmlElement = gwBrowse.Document.CreateElement("div")
                eDiv.ClassName = "contents"

                Select Case ctType
                    Case ChatType.None
                        HTMLizeMessage(sMessage)
                        eDiv.InnerHtml = sMessage
                    Case ChatType.UserChat
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "user"
                        If InStr(sName, ": ") > 0 Then ' don't use name twice when username includes clan
                            eName.SetAttribute("name", sName.Substring(sName.IndexOf(": ") + 2))
                        Else
                            eName.SetAttribute("name", sName)
                        End If
                        eName.TextContent = "<" & sName & ">"
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "text usertext"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage

                        eDiv.AppendChild(eText)
                    Case ChatType.UserWhisper
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "user"
                        If InStr(sName, ": ") > 0 Then ' don't use name twice when username includes clan
                            eName.SetAttribute("name", sName.Substring(sName.IndexOf(": ") + 2))
                        Else
                            eName.SetAttribute("name", sName)
                        End If
                        eName.TextContent = "<" & sName & ">"
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "whisper usertext"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage

                        eDiv.AppendChild(eText)
                    Case ChatType.SelfChat
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "self"
                        If InStr(sName, ": ") > 0 Then ' don't use name twice when username includes clan
                            eName.SetAttribute("name", sName.Substring(sName.IndexOf(": ") + 2))
                        Else
                            eName.SetAttribute("name", sName)
                        End If
                        eName.TextContent = "<" & sName & ">"
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "text usertext"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage

                        eDiv.AppendChild(eText)
                    Case ChatType.FriendChat
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "friend"
                        If InStr(sName, ": ") > 0 Then ' don't use name twice when username includes clan
                            eName.SetAttribute("name", sName.Substring(sName.IndexOf(": ") + 2))
                        Else
                            eName.SetAttribute("name", sName)
                        End If
                        eName.TextContent = "<" & sName & ">"
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "text usertext"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage

                        eDiv.AppendChild(eText)
                    Case ChatType.StatChat
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "user"
                        If InStr(sName, ": ") > 0 Then ' don't use name twice when username includes clan
                            eName.SetAttribute("name", sName.Substring(sName.IndexOf(": ") + 2))
                        Else
                            eName.SetAttribute("name", sName)
                        End If
                        eName.TextContent = "<" & sName & " (StatChat)>"
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "whisper usertext"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage

                        eDiv.AppendChild(eText)
                    Case ChatType.Emote
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "user"
                        eName.SetAttribute("name", sName)
                        eName.TextContent = "<" & sName
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "emote usertext"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage & "&gt;"

                        eDiv.AppendChild(eText)
                    Case ChatType.D2Emote
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "d2emote"
                        eName.SetAttribute("name", sName)
                        eName.TextContent = "*" & sName
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "d2emote usertext"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage & "*"

                        eDiv.AppendChild(eText)
                    Case ChatType.ServiceInfo
                        If Not String.IsNullOrEmpty(sName) Then
                            Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eName.ClassName = "protocol"
                            eName.TextContent = "[" & sName & "]"

                            If Not String.IsNullOrEmpty(sNameToolTip) Then
                                eName.SetAttribute("title", sNameToolTip)
                            End If

                            eDiv.AppendChild(eName)
                        End If

                        Dim eInfo As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eInfo.ClassName = "info"
                        HTMLizeMessage(sMessage)
                        eInfo.InnerHtml = IIf(Not String.IsNullOrEmpty(sName), "&nbsp;", "") & sMessage

                        eDiv.AppendChild(eInfo)
                    Case ChatType.ServiceError
                        If Not String.IsNullOrEmpty(sName) Then
                            Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eName.ClassName = "protocol"
                            eName.TextContent = "[" & sName & "]"

                            If Not String.IsNullOrEmpty(sNameToolTip) Then
                                eName.SetAttribute("title", sNameToolTip)
                            End If

                            eDiv.AppendChild(eName)
                        End If

                        Dim eError As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eError.ClassName = "error"
                        HTMLizeMessage(sMessage)
                        eError.InnerHtml = IIf(Not String.IsNullOrEmpty(sName), "&nbsp;", "") & sMessage

                        eDiv.AppendChild(eError)
                    Case ChatType.ServiceSuccess
                        If Not String.IsNullOrEmpty(sName) Then
                            Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eName.ClassName = "protocol"
                            eName.TextContent = "[" & sName & "]"

                            If Not String.IsNullOrEmpty(sNameToolTip) Then
                                eName.SetAttribute("title", sNameToolTip)
                            End If

                            eDiv.AppendChild(eName)
                        End If

                        Dim eSuccess As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eSuccess.ClassName = "success"
                        HTMLizeMessage(sMessage)
                        eSuccess.InnerHtml = IIf(Not String.IsNullOrEmpty(sName), "&nbsp;", "") & sMessage

                        eDiv.AppendChild(eSuccess)
                    Case ChatType.ServiceBroadcast
                        If Not String.IsNullOrEmpty(sName) Then
                            Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eName.ClassName = "protocol"
                            eName.TextContent = "[" & sName & "]"

                            If Not String.IsNullOrEmpty(sNameToolTip) Then
                                eName.SetAttribute("title", sNameToolTip)
                            End If

                            eDiv.AppendChild(eName)
                        End If

                        Dim eBroadcast As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eBroadcast.ClassName = "broadcast"
                        HTMLizeMessage(sMessage)
                        eBroadcast.InnerHtml = IIf(Not String.IsNullOrEmpty(sName), "&nbsp;", "") & sMessage

                        eDiv.AppendChild(eBroadcast)
                    Case ChatType.VerboseInfo
                        If Not String.IsNullOrEmpty(sName) Then
                            Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eName.ClassName = "protocol"
                            eName.TextContent = "{" & sName & "}"

                            If Not String.IsNullOrEmpty(sNameToolTip) Then
                                eName.SetAttribute("title", sNameToolTip)
                            End If

                            eDiv.AppendChild(eName)
                        End If

                        Dim eVerbose As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eVerbose.ClassName = "whisper"
                        eVerbose.InnerHtml = IIf(Not String.IsNullOrEmpty(sName), "&nbsp;", "") & sMessage

                        eDiv.AppendChild(eVerbose)
                    Case ChatType.HelpInfo
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eName.ClassName = "info"
                        eName.TextContent = sName & " - "

                        eDiv.AppendChild(eName)

                        If InStr(sMessage, "|") > 0 Then
                            Dim sMessages() As String = sMessage.Split("|")

                            Dim eDescription As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eDescription.ClassName = "text"
                            eDescription.InnerHtml = sMessages(0)

                            eDiv.AppendChild(eDescription)

                            Dim eExample As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eExample.ClassName = "whisper"
                            eExample.InnerHtml = sMessages(1)

                            eDiv.AppendChild(eExample)
                        Else
                            Dim eHelp As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                            eHelp.ClassName = "text"
                            eHelp.InnerHtml = sMessage

                            eDiv.AppendChild(eHelp)
                        End If
                    Case ChatType.JoinLeave_Join
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "user success"
                        eName.SetAttribute("name", sName)
                        eName.TextContent = sName
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "success"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage

                        eDiv.AppendChild(eText)
                    Case ChatType.JoinLeave_Leave
                        Dim eName As GeckoHtmlElement = gwBrowse.Document.CreateElement("a")
                        eName.ClassName = "user error"
                        eName.SetAttribute("name", sName)
                        eName.TextContent = sName
                        If Not String.IsNullOrEmpty(sNameToolTip) Then
                            eName.SetAttribute("title", sNameToolTip)
                        End If

                        eDiv.AppendChild(eName)

                        Dim eText As GeckoHtmlElement = gwBrowse.Document.CreateElement("span")
                        eText.ClassName = "error"
                        HTMLizeMessage(sMessage)
                        eText.InnerHtml = "&nbsp;" & sMessage

                        eDiv.AppendChild(eText)
                End Select

                tdMessage.AppendChild(eDiv)
                trMessage.AppendChild(tdMessage)
                tbMessage.AppendChild(trMessage)
                tdChat.AppendChild(tbMessage)
                trLine.AppendChild(tdChat)

                'LogFile
                If Not String.IsNullOrEmpty(LogFile) Then
                    SaveLog("<tr>" & trLine.InnerHtml & "</tr>")
                End If

                If Not String.IsNullOrEmpty(sMsgID) Then
                    trLine.SetAttribute("id", sMsgID)
                End If

                DirectCast(gwBrowse.Document.Body.GetElementsByTagName("table")(0), GeckoHtmlElement).AppendChild(trLine)
                TrimLines()
                If bAtBottom Then
                    ToBottom()
                End If
                SelectUser(SelectedUsername)
                If Me.Parent IsNot Nothing AndAlso Me.Parent.Parent IsNot Nothing AndAlso Me.Parent.Parent.Parent IsNot Nothing AndAlso Me.Parent.Parent.Parent.Parent IsNot Nothing AndAlso _
                Me.Parent.Parent.Parent.Parent.Name = "BnetClient" AndAlso Environment.TickCount - Flag > 1000 Then
                    My.Forms.frmMain.UpdatePreviewBitmap(Me.Parent.Parent.Parent.Parent.Tag)
                    Flag = Environment.TickCount
                End If
            End If
        End If
    End Sub

    Private Sub tmrRetry_Tick(sender As Object, e As EventArgs) Handles tmrRetry.Tick
        tmrRetry.Stop()
        If tmrRetry.Tag IsNot Nothing Then
            Dim alRetry As ArrayList = tmrRetry.Tag
            alRetry = alRetry.Clone()
            tmrRetry.Tag = Nothing
            For Each Entry In alRetry
                Dim ctType As ChatType = Entry(0)
                Dim sName As String = Entry(1)
                Dim sMessage As String = Entry(2)
                Dim sMsgID As String = Entry(3)
                Dim sNameToolTip As String = Entry(4)
                Dim sMessageToolTip As String = Entry(5)
                AddChat(ctType, sName, sMessage, sMsgID, sNameToolTip, sMessageToolTip)
            Next
        End If
    End Sub

    Public Sub SelectUser(Username As String)
        SelectedUsername = Username

        If Not IsLoaded Then
            Return
        End If

        If gwBrowse.Document.GetElementsByTagName("tr").Count > 0 Then
            For Each e As GeckoNode In gwBrowse.Document.GetElementsByClassName("contents")
                If e.ChildNodes.Count > 0 Then
                    Try
                        If e.FirstChild.NodeType = NodeType.Text Then
                            Continue For
                        End If
                        Dim sp As GeckoHtmlElement = e.FirstChild
                        If sp.TagName.ToLower() = "a" Then
                            If Not String.IsNullOrEmpty(Username) AndAlso String.Compare(sp.GetAttribute("name"), Username, True) = 0 Then
                                sp.SetAttribute("style", "outline: thin dotted white; outline-offset: -3px;")
                            ElseIf sp.HasAttribute("style") Then
                                sp.RemoveAttribute("style")
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If
    End Sub

    Public Sub UpdateProgress(sID As String, sMessage As String)
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressCallBack(AddressOf UpdateProgress)
            Me.BeginInvoke(d, sID, sMessage)
        Else
            If Not IsLoaded Then
                Return
            End If

            Dim p As GeckoHtmlElement = gwBrowse.Document.GetHtmlElementById(sID)
            If p IsNot Nothing Then
                HTMLizeMessage(sMessage)
                If sID = "FULL" Then
                    sMessage = sMessage & " [<a name=""FULL"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                End If
                p.GetElementsByTagName("div").Last.GetElementsByTagName("span").Last.InnerHtml = sMessage
            End If
        End If
    End Sub
End Class
