' Stand-in for the Battle.net chat server: the account tools of one connection. The SRP password change of
' WAR3/W3XP (0x55 AUTH_ACCOUNTCHANGE, 0x56 AUTH_ACCOUNTCHANGEPROOF), password reset (0x5A, checked against the
' account's e-mail and logged: no mail is sent), and the e-mail address (0x59 SETEMAIL, 0x5B CHANGEEMAIL).
' 0x5A, 0x59 and 0x5B have no answer.

Partial Public Class ClientSession
    Private Const BNCS_AUTH_ACCOUNTCHANGE As Byte = &H55
    Private Const BNCS_AUTH_ACCOUNTCHANGEPROOF As Byte = &H56

    ' The SRP password change under way (between 0x55 and 0x56) and its account.
    Private m_SrpChange As SrpSession
    Private m_SrpChangeAccount As String

    ''' <summary>0x55: A and the name, proved with the old password; 0 with salt and B, or 1 when the account has no SRP verifier.</summary>
    Private Sub OnAuthAccountChange(ByVal r As PacketReader)
        Dim clientKey As Byte() = r.ReadBytes(32)
        Dim name As String = r.ReadString
        m_SrpChangeAccount = m_State.Accounts.Find(name)
        Dim srp As Byte()() = If(m_SrpChangeAccount Is Nothing, Nothing, m_State.Accounts.GetSrp(m_SrpChangeAccount))
        m_SrpChange = If(srp Is Nothing, Nothing, New SrpSession(name, srp(0), srp(1), clientKey))
        Log("SRP change password " & name & " from " & m_Peer & ": " & If(m_SrpChange Is Nothing, "no such account", "proof asked"))
        Dim p As New PacketWriter(BNCS_AUTH_ACCOUNTCHANGE)
        p.WriteUInt32(If(m_SrpChange Is Nothing, 1UI, 0UI))
        p.WriteBytes(If(m_SrpChange Is Nothing, New Byte(31) {}, srp(0)))
        p.WriteBytes(If(m_SrpChange Is Nothing, New Byte(31) {}, m_SrpChange.ServerKey))
        Send(p)
    End Sub

    ''' <summary>0x56: M1 for the old password, the new salt and verifier; 0 and M2 when changed, else 2 (wrong password).</summary>
    Private Sub OnAuthAccountChangeProof(ByVal r As PacketReader)
        Dim m1 As Byte() = r.ReadBytes(20)
        Dim srp As Byte()() = {r.ReadBytes(32), r.ReadBytes(32)}
        Dim m2 As Byte() = If(m_SrpChange Is Nothing, Nothing, m_SrpChange.Check(m1))
        If m2 IsNot Nothing Then m_State.Accounts.SetSrp(m_SrpChangeAccount, srp)
        Log("SRP change password " & If(m_SrpChangeAccount, m_Peer) & ": " & If(m2 Is Nothing, "wrong password", "changed"))
        m_SrpChange = Nothing
        Dim p As New PacketWriter(BNCS_AUTH_ACCOUNTCHANGEPROOF)
        p.WriteUInt32(If(m2 Is Nothing, 2UI, 0UI))
        p.WriteBytes(If(m2, New Byte(19) {}))
        Send(p)
    End Sub

    ''' <summary>0x5A: the account and its e-mail address; a match is logged as the reset a mail would carry out.</summary>
    Private Sub OnResetPassword(ByVal r As PacketReader)
        Dim name As String = r.ReadString
        Dim email As String = r.ReadString
        Dim account As String = m_State.Accounts.Find(name)
        Dim held As String = If(account Is Nothing, String.Empty, m_State.Accounts.GetEMail(account))
        Log("password reset " & name & " (" & email & ") from " & m_Peer & ": " &
            If(account Is Nothing, "no such account", If(held.Length > 0 AndAlso String.Equals(held, email, StringComparison.OrdinalIgnoreCase), "mail to " & held, "e-mail does not match")))
    End Sub

    ''' <summary>0x59: the e-mail address of the logged-on account, kept when it has none yet.</summary>
    Private Sub OnSetEMail(ByVal r As PacketReader)
        Dim email As String = r.ReadString
        Dim kept As Boolean = m_Account.Length > 0 AndAlso m_State.Accounts.GetEMail(m_Account).Length = 0 AndAlso m_State.Accounts.SetEMail(m_Account, email)
        Log("set e-mail of " & Who & " to " & email & ": " & If(kept, "kept", "ignored"))
    End Sub

    ''' <summary>0x5B: account, old and new address; changed when the old one is the account's.</summary>
    Private Sub OnChangeEMail(ByVal r As PacketReader)
        Dim name As String = r.ReadString
        Dim old As String = r.ReadString
        Dim email As String = r.ReadString
        Dim account As String = m_State.Accounts.Find(name)
        Dim changed As Boolean = account IsNot Nothing AndAlso String.Equals(m_State.Accounts.GetEMail(account), old, StringComparison.OrdinalIgnoreCase) AndAlso
                                 m_State.Accounts.SetEMail(account, email)
        Log("change e-mail of " & name & " to " & email & ": " & If(changed, "changed", "refused"))
    End Sub

    ''' <summary>After a log-on: the server asks for an e-mail address when the account holds none.</summary>
    Private Sub AskEMail()
        If m_State.Accounts.GetEMail(m_Account).Length = 0 Then Send(New PacketWriter(BNCS_SETEMAIL))
    End Sub
End Class
