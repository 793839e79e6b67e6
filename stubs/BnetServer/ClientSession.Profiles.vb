' Stand-in for the Battle.net chat server: profiles and Warcraft III records, read from the user data
' (UserData.vb). 0x26 READUSERDATA (one account; System keys of one's own account only), 0x27 WRITEUSERDATA
' (one's own account, profile keys only), 0x35 PROFILE, 0x44 WARCRAFTGENERAL (user record, clan record, icon
' list, set icon) and 0x82 CLANMEMBERINFORMATION.

Public Module ProfileIds
    Public Const BNCS_READUSERDATA As Byte = &H26
    Public Const BNCS_WRITEUSERDATA As Byte = &H27
    Public Const BNCS_PROFILE As Byte = &H35
    Public Const BNCS_WARCRAFTGENERAL As Byte = &H44
    Public Const BNCS_CLANMEMBERINFORMATION As Byte = &H82
    Public Const WID_USERRECORD As Byte = &H4
    Public Const WID_CLANRECORD As Byte = &H8
    Public Const WID_ICONLIST As Byte = &H9
    Public Const WID_SETICON As Byte = &HA
End Module

Partial Public Class ClientSession
    ' Icon tiers: the race wins each tier needs, and the races in record order with their icon letters.
    Private Shared ReadOnly TierWins As UShort() = {0, 25, 150, 350, 750}
    Private Shared ReadOnly RaceLetters As String = "HOUNR"

    Private ReadOnly m_Started As Stopwatch = Stopwatch.StartNew

    ''' <summary>The account a client names (a unique name's #n and a leading * dropped), or Nothing.</summary>
    Private Function AccountOf(ByVal Name As String) As String
        Return m_State.Accounts.Find(Name.TrimStart("*"c).Split("#"c)(0))
    End Function

    Private Function Data(ByVal Account As String, ByVal Key As String) As String
        Return m_State.UserData.GetValue(Account, Key)
    End Function

    ''' <summary>A four-letter code as a DWORD ('ABC' = &amp;H00414243); "" is 0.</summary>
    Private Shared Function CodeValue(ByVal Code As String) As UInteger
        Dim v As UInteger = 0
        For Each c As Char In Code.PadLeft(4, ChrW(0)).Substring(0, 4)
            v = (v << 8) Or CUInt(AscW(c) And 255)
        Next
        Return v
    End Function

    Private Shared Function Numbers(ByVal Text As String, ByVal Count As Integer) As Long()
        Dim parts As String() = Text.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim n(Count - 1) As Long
        For i As Integer = 0 To Math.Min(Count, parts.Length) - 1
            Long.TryParse(parts(i), n(i))
        Next
        Return n
    End Function

    Private Shared Sub WriteUInt16(ByVal p As PacketWriter, ByVal Value As Long)
        p.WriteBytes(BitConverter.GetBytes(CUShort(Value And &HFFFF)))
    End Sub

    ''' <summary>The profile messages, from a logged-on account only.</summary>
    Private Sub OnProfileMessage(ByVal ID As Byte, ByVal r As PacketReader)
        If m_Account.Length = 0 Then
            Log("message 0x" & ID.ToString("X2") & " from " & m_Peer & " before log-on, ignored")
            Exit Sub
        End If
        Select Case ID
            Case BNCS_READUSERDATA : OnReadUserData(r)
            Case BNCS_WRITEUSERDATA : OnWriteUserData(r)
            Case BNCS_PROFILE : OnProfile(r)
            Case BNCS_WARCRAFTGENERAL : OnWarcraftGeneral(r)
            Case BNCS_CLANMEMBERINFORMATION : OnClanMemberInformation(r)
        End Select
    End Sub

    ''' <summary>0x26: DWORD 1, DWORD keys, DWORD request id, account, keys; answered with the values in key order.</summary>
    Private Sub OnReadUserData(ByVal r As PacketReader)
        Dim accounts As UInteger = r.ReadUInt32
        Dim keyCount As UInteger = r.ReadUInt32
        Dim requestId As UInteger = r.ReadUInt32
        If accounts <> 1 OrElse keyCount >= 32 Then
            Log("read user data from " & Who & ": " & accounts & " accounts, " & keyCount & " keys, refused")
            Exit Sub
        End If
        Dim account As String = AccountOf(r.ReadString)
        Dim p As New PacketWriter(BNCS_READUSERDATA)
        p.WriteUInt32(1)
        p.WriteUInt32(keyCount)
        p.WriteUInt32(requestId)
        For i As UInteger = 1 To keyCount
            Dim key As String = r.ReadString
            Dim own As Boolean = String.Equals(account, m_Account, StringComparison.OrdinalIgnoreCase)
            p.WriteString(If(account Is Nothing OrElse (Not own AndAlso key.StartsWith("System\", StringComparison.OrdinalIgnoreCase)), "", Data(account, key)))
        Next
        Log("read user data " & requestId & " of " & If(account, "(no account)") & " by " & Who & ": " & keyCount & " keys")
        Send(p)
    End Sub

    ''' <summary>0x27: DWORD 1, DWORD keys, account, keys, values; only one's own account's profile keys are written.</summary>
    Private Sub OnWriteUserData(ByVal r As PacketReader)
        Dim accounts As UInteger = r.ReadUInt32
        Dim keyCount As UInteger = r.ReadUInt32
        Dim account As String = If(accounts = 1, AccountOf(r.ReadString), Nothing)
        If account Is Nothing OrElse Not String.Equals(account, m_Account, StringComparison.OrdinalIgnoreCase) Then
            Log("write user data by " & Who & ": not its own account, refused")
            Exit Sub
        End If
        Dim keys As New List(Of String)
        For i As UInteger = 1 To keyCount
            keys.Add(r.ReadString)
        Next
        For Each key As String In keys
            Dim value As String = r.ReadString
            If key.StartsWith("profile\", StringComparison.OrdinalIgnoreCase) Then m_State.UserData.SetValue(account, key, value)
        Next
        Log("write user data of " & account & ": " & String.Join(", ", keys))
    End Sub

    ''' <summary>0x35: DWORD cookie, account → cookie, BYTE 0 ok (1 no account), description, location, DWORD clan tag.</summary>
    Private Sub OnProfile(ByVal r As PacketReader)
        Dim cookie As UInteger = r.ReadUInt32
        Dim account As String = AccountOf(r.ReadString)
        Dim p As New PacketWriter(BNCS_PROFILE)
        p.WriteUInt32(cookie)
        p.WriteByte(If(account Is Nothing, 1, 0))
        If account IsNot Nothing Then
            p.WriteString(Data(account, "profile\description"))
            p.WriteString(Data(account, "profile\location"))
            p.WriteUInt32(CodeValue(Data(account, "clan\tag")))
        End If
        Send(p)
    End Sub

    ''' <summary>0x82: DWORD cookie, DWORD clan tag, account → cookie, BYTE 0 ok (&amp;HC not in that clan), clan name, BYTE rank, FILETIME joined.</summary>
    Private Sub OnClanMemberInformation(ByVal r As PacketReader)
        Dim cookie As UInteger = r.ReadUInt32
        Dim tag As String = CodeText(r.ReadUInt32).TrimStart(ChrW(0))
        Dim account As String = AccountOf(r.ReadString)
        Dim member As Boolean = account IsNot Nothing AndAlso tag.Length > 0 AndAlso String.Equals(Data(account, "clan\tag"), tag, StringComparison.OrdinalIgnoreCase)
        Dim p As New PacketWriter(BNCS_CLANMEMBERINFORMATION)
        p.WriteUInt32(cookie)
        p.WriteByte(If(member, 0, &HC))
        If member Then
            p.WriteString(Data("Clan " & tag, "name"))
            p.WriteByte(CByte(Numbers(Data(account, "clan\rank"), 1)(0) And 255))
            Dim ft As Long() = Numbers(Data(account, "clan\joined"), 2)
            p.WriteUInt64(CULng((ft(0) << 32) Or ft(1)))
        End If
        Send(p)
    End Sub

    ''' <summary>0x44: BYTE sub-command; the user and clan records, the icon list (cookie each) and set icon (no answer).</summary>
    Private Sub OnWarcraftGeneral(ByVal r As PacketReader)
        Dim request As Byte = r.ReadByte
        If request = WID_SETICON Then
            SetIcon(r.ReadUInt32)
            Exit Sub
        End If
        Dim cookie As UInteger = r.ReadUInt32
        Dim p As New PacketWriter(BNCS_WARCRAFTGENERAL)
        p.WriteByte(request)
        p.WriteUInt32(cookie)
        Select Case request
            Case WID_USERRECORD
                Dim account As String = AccountOf(r.ReadString)
                Dim prefix As String = "W3\" & CodeText(r.ReadUInt32) & "\"
                If account Is Nothing Then account = String.Empty
                p.WriteUInt32(CodeValue(Data(account, prefix & "icon")))
                WriteLadders(p, account, prefix, {"SOLO", "TEAM", "FFA"}, False)
                WriteRaces(p, account, prefix)
                Dim teams As New List(Of String)
                Do While Data(account, prefix & "team\" & (teams.Count + 1)).Length > 0
                    teams.Add(Data(account, prefix & "team\" & (teams.Count + 1)))
                Loop
                p.WriteByte(CByte(teams.Count))
                For Each t As String In teams
                    Dim parts As String() = t.Split(" "c)
                    Dim n As Long() = Numbers(String.Join(" ", parts.Skip(1)), 8)
                    p.WriteUInt32(CodeValue(parts(0)))
                    WriteUInt16(p, n(0)) : WriteUInt16(p, n(1))
                    p.WriteByte(CByte(n(2) And 255)) : p.WriteByte(CByte(n(3) And 255))
                    WriteUInt16(p, n(4))
                    p.WriteUInt32(CUInt(n(5) And &HFFFFFFFFL))
                    p.WriteUInt64(CULng((n(6) << 32) Or n(7)))
                    Dim partners As String() = If(parts.Length > 9, parts(9).Split(","c), New String() {})
                    p.WriteByte(CByte(partners.Length))
                    For Each partner As String In partners
                        p.WriteString(partner)
                    Next
                Next
            Case WID_CLANRECORD
                Dim clan As String = "Clan " & CodeText(r.ReadUInt32).TrimStart(ChrW(0))
                Dim prefix As String = "W3\" & CodeText(r.ReadUInt32) & "\"
                WriteLadders(p, clan, prefix, {"CLNS", "CLN2", "CLN3", "CLN4"}, True)
                WriteRaces(p, clan, prefix)
            Case WID_ICONLIST
                Dim prefix As String = "W3\" & CodeText(m_Product) & "\"
                Dim wins As Long() = Numbers(Data(m_Account, prefix & "races"), 12)
                p.WriteUInt32(0)
                p.WriteByte(CByte(TierWins.Length))
                p.WriteByte(CByte(RaceLetters.Length * TierWins.Length))
                For race As Integer = 0 To RaceLetters.Length - 1
                    For tier As Integer = 0 To TierWins.Length - 1
                        p.WriteUInt32(CodeValue("W3" & RaceLetters(race) & (tier + 1)))
                        p.WriteUInt32(CodeValue(RaceLetters(race) & "LV" & (tier + 1)))
                        p.WriteByte(CByte(race))
                        WriteUInt16(p, TierWins(tier))
                        p.WriteByte(If(wins(race * 2) >= TierWins(tier), 1, 0))
                    Next
                Next
            Case Else
                Log("warcraft request 0x" & request.ToString("X2") & " from " & Who & " not handled, ignored")
                Exit Sub
        End Select
        Send(p)
    End Sub

    ''' <summary>BYTE count, then per ladder type that has a record: DWORD type, wins (WORD, DWORD for clans), WORD losses, BYTE level, BYTE hours, XP (WORD, DWORD for clans), DWORD rank.</summary>
    Private Sub WriteLadders(ByVal p As PacketWriter, ByVal Account As String, ByVal Prefix As String, ByVal Types As String(), ByVal Clan As Boolean)
        Dim have As String() = Types.Where(Function(t) Data(Account, Prefix & "ladder\" & t).Length > 0).ToArray
        p.WriteByte(CByte(have.Length))
        For Each t As String In have
            Dim n As Long() = Numbers(Data(Account, Prefix & "ladder\" & t), 6)
            p.WriteUInt32(CodeValue(t.PadRight(4)))
            If Clan Then p.WriteUInt32(CUInt(n(0) And &HFFFFFFFFL)) Else WriteUInt16(p, n(0))
            WriteUInt16(p, n(1))
            p.WriteByte(CByte(n(2) And 255))
            p.WriteByte(CByte(n(3) And 255))
            If Clan Then p.WriteUInt32(CUInt(n(4) And &HFFFFFFFFL)) Else WriteUInt16(p, n(4))
            p.WriteUInt32(CUInt(n(5) And &HFFFFFFFFL))
        Next
    End Sub

    ''' <summary>BYTE 6, then WORD wins and WORD losses of each race.</summary>
    Private Sub WriteRaces(ByVal p As PacketWriter, ByVal Account As String, ByVal Prefix As String)
        Dim n As Long() = Numbers(Data(Account, Prefix & "races"), 12)
        p.WriteByte(6)
        For Each v As Long In n
            WriteUInt16(p, v)
        Next
    End Sub

    ''' <summary>WID_SETICON: 0 is the default icon; another must be in the icon list and earned (race wins).</summary>
    Private Sub SetIcon(ByVal Icon As UInteger)
        Dim prefix As String = "W3\" & CodeText(m_Product) & "\"
        Dim code As String = If(Icon = 0, String.Empty, CodeText(Icon))
        Dim wins As Long() = Numbers(Data(m_Account, prefix & "races"), 12)
        Dim race As Integer = If(code.Length = 4 AndAlso code.StartsWith("W3"), RaceLetters.IndexOf(code(2)), -1)
        Dim tier As Integer = If(race < 0, -1, AscW(code(3)) - AscW("1"c))
        If m_Account.Length = 0 OrElse (code.Length > 0 AndAlso (race < 0 OrElse tier < 0 OrElse tier >= TierWins.Length OrElse wins(race * 2) < TierWins(Math.Max(tier, 0)))) Then
            Log("set icon " & code & " by " & Who & ": refused")
            Exit Sub
        End If
        m_State.UserData.SetValue(m_Account, prefix & "icon", code)
        Log("set icon " & If(code.Length > 0, code, "(default)") & " for " & m_Account)
    End Sub
End Class
