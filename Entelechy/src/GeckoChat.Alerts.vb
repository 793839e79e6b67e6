' Shows and updates alert lines in the embedded Gecko browser document: progress lines found by an
' element id, a reconnect countdown and a bad-password notice. Each public entry point re-posts
' itself to the UI thread with BeginInvoke before it touches the document. ReconnectAlert adds a
' line with the id "CONRET" and starts tmrReconnect. Each timer tick calls UpdateReconnect, which
' rewrites that line and counts down until EndReconnect stops the timer, clears the id and raises
' ReconnectResult. Clearing an element's id ends its alert, because later lookups by that id no
' longer find it.
Imports Gecko
Imports System.Text

Partial Public Class GeckoChat
    Inherits UserControl

#Region " Component Designer Generated Code "

#End Region

#Region " Variables "



#End Region

#Region " Progress "

    Public Sub TerminateProgress(ByVal sID As String, Optional ByVal sFinalMessage As String = Nothing)
        If Me.InvokeRequired Then
            Dim d As New TerminateProgressCallBack(AddressOf TerminateProgress)
            Me.BeginInvoke(d, sID, sFinalMessage)
        Else
            If Not IsLoaded Then Exit Sub
            Try
                Dim ghe As GeckoHtmlElement
                ' Several elements can share the same id, and GetHtmlElementById returns only one.
                ' Clearing each found element's id lets the next pass find another one, and the
                ' loop ends when none is left.
                Do
                    If Not IsLoaded Then Exit Sub
                    ghe = gwBrowse.Document.GetHtmlElementById(sID)
                    If ghe Is Nothing Then Exit Do
                    If sFinalMessage IsNot Nothing Then
                        HTMLizeMessage(sFinalMessage)
                        ' The final text replaces the last span inside the element's last div. The
                        ' earlier markup of the line stays as it was.
                        ghe.GetElementsByTagName("div").Last.GetElementsByTagName("span").Last.InnerHtml = sFinalMessage
                    End If
                    ghe.Id = Nothing
                Loop
            Catch ex As Exception

            End Try
        End If
    End Sub

#End Region

#Region " ReconnectAlert "

    Public Sub ReconnectAlert(ByVal Message As String, ByVal Left As UShort)
        If Me.InvokeRequired Then
            Dim d As New ReconnectAlertCallBack(AddressOf ReconnectAlert)
            Me.BeginInvoke(d, Message, Left)
        Else
            If Not IsLoaded Then Exit Sub
            Dim ghe As GeckoHtmlElement = gwBrowse.Document.GetHtmlElementById("CONRET")
            ' A countdown that is still showing is ended with False first, so ReconnectResult is
            ' raised for it before the new alert replaces it.
            If Not (ghe Is Nothing) Then
                tmrReconnect.Stop()
                EndReconnect(False)
            End If
            ReconnectMessage = Message
            ReconnectLeft = Left
            AddChat(ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, ReconnectMessage, "CONRET")
            HTMLizeMessage(ReconnectMessage)
            ' The countdown rewrites the message's span, so it keeps the space AddChat puts after the name.
            ReconnectMessage = "&nbsp;" & ReconnectMessage
            tmrReconnect.Start()
        End If
    End Sub

    Private Sub UpdateReconnect(Optional ByVal ar As IAsyncResult = Nothing)
        If Me.InvokeRequired Then
            Dim d As New AsyncCallback(AddressOf UpdateReconnect)
            Me.BeginInvoke(d, {ar})
        Else
            If Not IsLoaded Then Exit Sub
            Dim o As Object
            If Not (ar Is Nothing) Then
                o = gwBrowse.EndInvoke(ar)
                Stop
            End If
            Try
                Dim ghe As GeckoHtmlElement = gwBrowse.Document.GetHtmlElementById("CONRET")
                If Not (ghe Is Nothing) Then
                    Dim d As GeckoHtmlElement = ghe.GetElementsByTagName("div").Last.GetElementsByTagName("span").Last
                    ' The link names and the "#OK" and "#CANCEL" targets mark the two choices in
                    ' the line. The remaining time is passed to ConvertTime in milliseconds. With
                    ' ReconnectLeft at 3, the ticks show 3, 2, 1 and 0 seconds.
                    d.InnerHtml = ReconnectMessage & " [<a name=""CONRET"" href=""#OK"">" & ResMan.GetString("CMD_RECONNECT") & "</a> (" &
                                  ConvertTime(CULng(ReconnectLeft * 1000), True) & ")] " &
                                  "[<a name=""CONRET"" href=""#CANCEL"">" & ResMan.GetString("CMD_CANCEL") & "</a>]"
                    ' ReconnectLeft is a UShort, so it is tested for zero before it is
                    ' decremented. The tick that shows zero ends the countdown with True.
                    If ReconnectLeft = 0 Then
                        EndReconnect(True)
                    Else
                        ReconnectLeft -= 1US
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub EndReconnect(ByVal Ret As Boolean)
        If Me.InvokeRequired Then
            Dim d As New EndReconnectCallBack(AddressOf EndReconnect)
            Me.BeginInvoke(d, Ret)
        Else
            tmrReconnect.Stop()
            Dim ghe As GeckoHtmlElement = gwBrowse.Document.GetHtmlElementById("CONRET")
            If Not (ghe Is Nothing) Then
                ' Writing the bare message back removes the links and the timer from the line. If
                ' the message is empty or null, the span is left unchanged.
                If ReconnectMessage IsNot Nothing AndAlso ReconnectMessage.Length > 0 Then
                    Dim d As GeckoHtmlElement = ghe.GetElementsByTagName("div").Last.GetElementsByTagName("span").Last
                    d.InnerHtml = ReconnectMessage
                End If
                ghe.Id = Nothing
            End If
            ' The state is reset before the event is raised, so a handler that starts a new alert
            ' begins from empty values.
            ReconnectMessage = Nothing
            ReconnectLeft = 0
            RaiseEvent ReconnectResult(Me, Ret)
        End If
    End Sub

    Private Sub tmrReconnect_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrReconnect.Elapsed
        UpdateReconnect()
    End Sub

#End Region

#Region " Bad Password "

    Public Sub BadPassAlert(ByVal ctType As ChatType, ByVal sName As String, ByVal sMessage As String, ByVal iID As Integer, ByVal sUsername As String, ByVal sPassword As String, ByVal sNewPassword As String)
        ' Unlike the other entry points, this one checks IsLoaded before it marshals to the UI
        ' thread.
        If Not IsLoaded Then Exit Sub
        If Me.InvokeRequired Then
            Dim d As New BadPassAlertCallBack(AddressOf BadPassAlert)
            Me.BeginInvoke(d, ctType, sName, sMessage, iID, sUsername, sPassword, sNewPassword)
        Else
            Dim gheBADPASS As GeckoHtmlElement = gwBrowse.Document.GetHtmlElementById("BADPASS")
            ' A bad-password line that is still showing is closed with EndBadPass(0) before its
            ' state is overwritten.
            If Not (gheBADPASS Is Nothing) Then
                tmrBadPass.Stop()
                EndBadPass(0)
            End If
            BadPassMessage = sMessage
            BadPassLeft = ScrollGive
            BadPassID = iID
            BadPassUser = sUsername
            BadPassOldPass = sPassword
            BadPassPass = sNewPassword
            AddChat(ctType, sName, sMessage, "BADPASS")
            HTMLizeMessage(BadPassMessage)
            ' The leading space is added only when a name is shown, which matches how the
            ' reconnect message is prefixed.
            If Not String.IsNullOrEmpty(sName) Then BadPassMessage = "&nbsp;" & BadPassMessage
            tmrBadPass.Start()
        End If
    End Sub

#End Region

End Class
