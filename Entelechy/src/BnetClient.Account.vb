''' <summary>
''' The account tools of a client: the password change (0x31, or 0x55/0x56 for the SRP accounts of WAR3/W3XP) and the
''' e-mail change (0x5B), from the in-chat forms of Profile > Options and from the bad-logon prompt. A password change
''' takes the place of the log-on (the connection is opened, or opened again, for it); the profile keeps the new
''' password, and is saved, only when the server accepted it.
''' </summary>
Partial Public Class BnetClient

    ' The password change waiting for the log-on step: the old and the new password (Nothing when none waits).
    Private ChangeOldPassword As String
    Private ChangeNewPassword As String
    ' The e-mail change waiting for a connection.
    Private ChangeEMail As String
    Private SrpChange As SRP

    Private Sub gChat_PassChange(ByVal NewPass As String) Handles gChat.PassChange
        ChangePassword(_Config.Account.Password, NewPass)
    End Sub

    Private Sub gChat_EMailChange(ByVal NewEMail As String) Handles gChat.EMailChange
        ChangeEMail = NewEMail
        If Stream IsNot Nothing AndAlso _Status >= STATUS_LOGGINGON Then
            SendEMailChange()
        ElseIf Stream Is Nothing Then
            BNCS_Connect()
        End If
    End Sub

    ''' <summary>At once while the log-on waits (the bad-logon prompt), else at the log-on of a new connection.</summary>
    Private Sub ChangePassword(ByVal OldPassword As String, ByVal NewPassword As String)
        ChangeOldPassword = OldPassword
        ChangeNewPassword = NewPassword
        If Stream IsNot Nothing AndAlso _Status = STATUS_LOGGINGON Then
            SendPasswordChange()
        Else
            If _Status > STATUS_DISCONNECTED Then BNCS_Disconnect(False)
            BNCS_Connect()
        End If
    End Sub

    ''' <summary>At the log-on step: sends the waiting e-mail change, then the waiting password change in place of the log-on (True).</summary>
    Private Function SendChanges() As Boolean
        If ChangeEMail IsNot Nothing Then SendEMailChange()
        If ChangeNewPassword Is Nothing Then Return False
        SendPasswordChange()
        Return True
    End Function

    Private Sub SendPasswordChange()
        gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Changing the password of " & _Config.Account.Username & "...")
        If LogonType = 2 Then
            SrpChange = New SRP(_Config.Account.Username, ChangeOldPassword)
            Dim a As New BNCSPacket(BNCS_AUTH_ACCOUNTCHANGE)
            a.InsertByteArray(SrpChange.PublicKey)
            a.InsertCString(_Config.Account.Username)
            Send(a)
            Exit Sub
        End If
        Dim p As New BNCSPacket(BNCS_CHANGEPASSWORD)
        p.InsertUInt32(ClientToken)
        p.InsertUInt32(ServerToken)
        p.InsertByteArray(XSHA.DoubleHashPassword(ChangeOldPassword, ClientToken, ServerToken))
        p.InsertByteArray(XSHA.HashPassword(ChangeNewPassword))
        p.InsertCString(_Config.Account.Username)
        Send(p)
    End Sub

    ''' <summary>0x55: the salt and B for the old password, answered with its proof and the new salt and verifier in 0x56.</summary>
    Private Sub OnAuthAccountChange(ByVal r As BNCSReader)
        Select Case r.ReadUInt32
            Case 0
                Dim Salt() As Byte = r.ReadByteArray(32)
                Dim p As New BNCSPacket(BNCS_AUTH_ACCOUNTCHANGEPROOF)
                p.InsertByteArray(SrpChange.Proof(Salt, r.ReadByteArray(32)))
                Dim NewSalt() As Byte = SRP.NewSalt
                p.InsertByteArray(NewSalt)
                p.InsertByteArray(New SRP(_Config.Account.Username, ChangeNewPassword).Verifier(NewSalt))
                Send(p)
            Case 1
                PasswordChanged(False, ": the account does not exist")
            Case Else
                PasswordChanged(False, ": the account must be upgraded")
        End Select
    End Sub

    ''' <summary>0x56: changed when the status is 0 and the server's M2 is right.</summary>
    Private Sub OnAuthAccountChangeProof(ByVal r As BNCSReader)
        Dim Result As UInteger = r.ReadUInt32
        If Result = 0 AndAlso Not SrpChange.CheckServerProof(r.ReadByteArray(20)) Then
            PasswordChanged(False, ": the server's password proof is wrong")
        Else
            PasswordChanged(Result = 0, If(Result = 2, ": wrong password", " (" & Result & ")"))
        End If
    End Sub

    ''' <summary>The server's answer to a password change: kept and saved, then logged on with it; or refused, with the bad-logon prompt (reset, change password, log in, cancel).</summary>
    Private Sub PasswordChanged(ByVal Accepted As Boolean, ByVal Why As String)
        Dim NewPassword As String = ChangeNewPassword
        Dim OldPassword As String = ChangeOldPassword
        ChangeNewPassword = Nothing
        ChangeOldPassword = Nothing
        If Accepted Then
            _Config.Account.Password = NewPassword
            SaveSettings(Index, _Config)
            gChat.AddChat(GeckoChat.ChatType.ServiceSuccess, My.Resources.PROTOCOL_BNCS, "Password of " & _Config.Account.Username & " changed.")
            Logon(_Config.Account.Password)
        Else
            gChat.BadPassAlert(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The password could not be changed" & Why & ".", If(LogonType = 2, 40, 11), _Config.Account.Username, OldPassword, NewPassword)
        End If
    End Sub

    ''' <summary>0x5B has no answer: the profile takes the new address once it is sent.</summary>
    Private Sub SendEMailChange()
        Dim p As New BNCSPacket(BNCS_CHANGEEMAIL)
        p.InsertCString(_Config.Account.Username)
        p.InsertCString(_Config.Account.EMail)
        p.InsertCString(ChangeEMail)
        Send(p)
        _Config.Account.EMail = ChangeEMail
        ChangeEMail = Nothing
        SaveSettings(Index, _Config)
        gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "E-mail address of " & _Config.Account.Username & " changed to " & _Config.Account.EMail & ".")
    End Sub

End Class
