' Drives a timed prompt in the embedded Gecko browser that offers a set of action links, chosen by
' BadPassID, and ends with a result code. Each tmrBadPass tick calls UpdateBadPass. That method
' moves itself to the UI thread, finds the element whose id is BADPASS, renders BadPassMessage
' plus the links, and counts BadPassLeft down by one. When the count reaches zero it calls
' EndBadPass, which stops the timer, strips the links, releases the element id, resets the shared
' BadPass fields and raises BadPassResult. Without a BADPASS element in the document, each tick
' does nothing.
Imports Entelechy.GeckoChat
Imports Gecko

Partial Public Class GeckoChat
    Inherits UserControl
#Region "Variables"
#End Region
#Region "Browser"
    ''' <summary>
    ''' Renders one tick of the prompt. Each call shows the current count and then decrements it.
    ''' For example, a count of 3 shows 3, 2 and 1 on three ticks, and the fourth tick sees 0,
    ''' renders the plain links and ends the prompt.
    ''' </summary>
    Private Sub UpdateBadPass()
        ' Ticks that arrive before the control is loaded are dropped, not queued.
        If IsLoaded = False Then Exit Sub
        ' Timer ticks may arrive off the UI thread, and the Gecko document is touched only there,
        ' so the call is re-posted to the UI thread and this invocation returns.
        If InvokeRequired Then
            Try
                BeginInvoke(New MethodInvoker(AddressOf UpdateBadPass))
            Catch ex As Exception
                Exit Sub
            End Try
            Exit Sub
        End If
        ' Any failure in the body is swallowed and the tick is skipped, for example Last() on a
        ' prompt with no div or span. If the failure comes before the decrement, the count does
        ' not move.
        Try
            ' The id is the only link between this code and the prompt markup. EndBadPass clears
            ' it, so ticks that arrive late stop here.
            Dim BadPass = gwBrowse.Document.GetHtmlElementById("BADPASS")
            If BadPass Is Nothing Then Exit Sub
            ' While time remains, exactly one link carries the countdown text and the _D tooltip
            ' variant, and which link that is depends on BadPassID.
            If BadPassLeft > 0 Then
                Select Case BadPassID
                    Case 10, 30
                        ' Each case replaces the inner HTML of the last span inside the last div
                        ' under the prompt, so every tick overwrites what the previous tick wrote
                        ' instead of appending. Every link is named BADPASS, and its fragment
                        ' (#CREATE, #RESET, #CHANGE, #CHANGEP, #LOGIN, #CANCEL) identifies the
                        ' chosen action. The count is multiplied by 1000 before ConvertTime
                        ' formats it.
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CREATE"" title=""" & ResMan.GetString("CMD_CREATEACCOUNT_TT_D") & """>" & ResMan.GetString("CMD_CREATEACCOUNT") & "</a> (" & ConvertTime(BadPassLeft * 1000, True) & ")] [<a name=""BADPASS"" href=""#RESET"" title=""" & ResMan.GetString("CMD_RESETPASSWORD_TT") & """>" & ResMan.GetString("CMD_RESETPASSWORD") & "</a>] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 20, 23
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CREATE"" title=""" & ResMan.GetString("CMD_CREATEACCOUNT_TT_D") & """>" & ResMan.GetString("CMD_CREATEACCOUNT") & "</a> (" & ConvertTime(BadPassLeft * 1000, True) & ")] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 21, 50
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#RESET"" title=""" & ResMan.GetString("CMD_RESETPASSWORD_TT") & """>" & ResMan.GetString("CMD_RESETPASSWORD") & "</a>] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT_D") & ")"">" & ResMan.GetString("CMD_CANCEL") & "</a> (" & ConvertTime(BadPassLeft * 1000, True) & ")]"
                    Case 22, 51
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT_D") & ")"">" & ResMan.GetString("CMD_CANCEL") & "</a> (" & ConvertTime(BadPassLeft * 1000, True) & ")]"
                    Case 31
                        ' Id 31 keeps the Create link but without a countdown, and the timer text
                        ' sits on Cancel.
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CREATE"" title=""" & ResMan.GetString("CMD_CREATEACCOUNT_TT") & """>" & ResMan.GetString("CMD_CREATEACCOUNT") & "</a>] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT_D") & ")"">" & ResMan.GetString("CMD_CANCEL") & "</a> (" & ConvertTime(BadPassLeft * 1000, True) & ")]"
                    Case 11, 40
                        ' Ids 11 and 40 offer #CHANGEP with the password-change strings in place
                        ' of #CHANGE, and they have no Create link.
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#RESET"" title=""" & ResMan.GetString("CMD_RESETPASSWORD_TT") & """>" & ResMan.GetString("CMD_RESETPASSWORD") & "</a>] [<a name=""BADPASS"" href=""#CHANGEP"" title=""" & ResMan.GetString("CMD_CHANGEPASSES_TT") & """>" & ResMan.GetString("CMD_CHANGEPASS") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT_D") & ")"">" & ResMan.GetString("CMD_CANCEL") & "</a> (" & ConvertTime(BadPassLeft * 1000, True) & ")]"
                    Case 41
                        ' Id 41 is the only case that counts down on the Login link, which is
                        ' labelled with CMD_CONTINUELOGIN. It has no Reset or Create link.
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT_D") & """>" & ResMan.GetString("CMD_CONTINUELOGIN") & "</a> (" & ConvertTime(BadPassLeft * 1000, True) & ")] [<a name=""BADPASS"" href=""#CHANGEP"" title=""" & ResMan.GetString("CMD_CHANGEPASSES_TT") & """>" & ResMan.GetString("CMD_CHANGEPASS") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                End Select
                ' The decrement happens after rendering, so the shown value is the count before
                ' this tick. An id not listed above renders nothing but still counts down, and
                ' reaching zero ends nothing for it.
                BadPassLeft -= 1
            Else
                ' With no time left, the same link sets are rendered without the countdown and
                ' with the plain tooltips. EndBadPass then overwrites the span with the bare
                ' message when one is set, so these plain links stay only if BadPassMessage is
                ' empty.
                Select Case BadPassID
                    Case 10, 30
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CREATE"" title=""" & ResMan.GetString("CMD_CREATEACCOUNT_TT") & """>" & ResMan.GetString("CMD_CREATEACCOUNT") & "</a>] [<a name=""BADPASS"" href=""#RESET"" title=""" & ResMan.GetString("CMD_RESETPASSWORD_TT") & """>" & ResMan.GetString("CMD_RESETPASSWORD") & "</a>] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 20, 23
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CREATE"" title=""" & ResMan.GetString("CMD_CREATEACCOUNT_TT") & """>" & ResMan.GetString("CMD_CREATEACCOUNT") & "</a>] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 21, 50
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#RESET"" title=""" & ResMan.GetString("CMD_RESETPASSWORD_TT") & """>" & ResMan.GetString("CMD_RESETPASSWORD") & "</a>] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 22, 51
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 31
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#CREATE"" title=""" & ResMan.GetString("CMD_CREATEACCOUNT_TT") & """>" & ResMan.GetString("CMD_CREATEACCOUNT") & "</a>] [<a name=""BADPASS"" href=""#CHANGE"" title=""" & ResMan.GetString("CMD_CHANGELOGIN_TT") & """>" & ResMan.GetString("CMD_CHANGELOGIN") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 11, 40
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#RESET"" title=""" & ResMan.GetString("CMD_RESETPASSWORD_TT") & """>" & ResMan.GetString("CMD_RESETPASSWORD") & "</a>] [<a name=""BADPASS"" href=""#CHANGEP"" title=""" & ResMan.GetString("CMD_CHANGEPASSES_TT") & """>" & ResMan.GetString("CMD_CHANGEPASS") & "</a>] [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_LOGIN") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    Case 41
                        CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage & " [<a name=""BADPASS"" href=""#LOGIN"" title=""" & ResMan.GetString("CMD_LOGINAGAIN_TT") & """>" & ResMan.GetString("CMD_CONTINUELOGIN") & "</a>] [<a name=""BADPASS"" href=""#CHANGEP"" title=""" & ResMan.GetString("CMD_CHANGEPASSES_TT") & """>" & ResMan.GetString("CMD_CHANGEPASS") & "</a>] [<a name=""BADPASS"" href=""#CANCEL"" title=""" & ResMan.GetString("CMD_CANCEL_TT") & """>" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                End Select
                ' Only an exact zero ends the prompt. A negative count re-renders the plain links
                ' on every tick without ending.
                If BadPassLeft = 0 Then
                    Select Case BadPassID
                        ' Result codes by id: 10, 20, 23 and 30 give 1; 41 gives 3; 11, 40 and 50,
                        ' which count down on Cancel, and 21, 22, 31 and 51 give 4.
                        Case 10, 20, 23, 30
                            EndBadPass(1)
                        Case 11, 40, 50
                            EndBadPass(4)
                        Case 41
                            EndBadPass(3)
                        Case 21
                            EndBadPass(4)
                        Case 22
                            EndBadPass(4)
                        Case 31
                            EndBadPass(4)
                        Case 51
                            EndBadPass(4)
                    End Select
                End If
            End If
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Finishes the prompt with result code Ret. It can be called from any thread and is also
    ''' called by UpdateBadPass on timeout.
    ''' </summary>
    Public Sub EndBadPass(ByVal Ret As Integer)
        If InvokeRequired Then
            ' Re-posts itself with Ret to the UI thread. Unlike in UpdateBadPass, an exception
            ' from BeginInvoke is not caught here.
            BeginInvoke(New EndBadPassCallBack(AddressOf EndBadPass), Ret)
        Else
            ' Stopping first prevents new ticks. A tick already queued still runs, but it finds no
            ' BADPASS element once the id is cleared below.
            tmrBadPass.Stop()
            Dim BadPass = gwBrowse.Document.GetHtmlElementById("BADPASS")
            If BadPass IsNot Nothing Then
                ' Leaves only the message in the span, which removes the links. With an empty
                ' message, the last rendered links remain visible.
                If Not String.IsNullOrEmpty(BadPassMessage) Then CType(CType(BadPass.GetElementsByTagName("div").Last(), GeckoHtmlElement).GetElementsByTagName("span").Last(), GeckoHtmlElement).InnerHtml = BadPassMessage
                ' Clearing the id makes GetHtmlElementById miss this element, so a later prompt
                ' can use BADPASS without colliding with it.
                BadPass.Id = Nothing
            End If

            BadPassMessage = Nothing
            ' Assigning Nothing resets the count to the default value of its type.
            BadPassLeft = Nothing
            ' BadPassID is cleared only after the event, so the arguments carry the current id and
            ' handlers can still read the field. The user and password fields are passed along but
            ' not cleared here.
            RaiseEvent BadPassResult(Me, New BadPassEventArgs(BadPassID, Ret, BadPassUser, BadPassPass, BadPassOldPass))
            BadPassID = Nothing
        End If
    End Sub
#End Region
#Region "Events"
    ''' <summary>
    ''' Each Elapsed tick advances the countdown by one step through UpdateBadPass, which handles
    ''' moving to the UI thread itself.
    ''' </summary>
    Private Sub tmrBadPass_Elapsed(ByVal sender As Object, ByVal e As Timers.ElapsedEventArgs) Handles tmrBadPass.Elapsed
        UpdateBadPass()
    End Sub
#End Region
End Class
