' Stand-in for the Battle.net chat server: its account database, as a plain text file with one line
' per account: name, a tab, and the 40 hex digits of XSHA.HashPassword(password) (the client lower-cases
' the password and hashes its Latin-1 bytes with the broken SHA-1; empty for an account made by 0x52),
' then for the SRP log-on of WAR3/W3XP a tab, the 64 hex digits of the salt, a tab and the 64 of the
' verifier (absent in older lines: such an account has no SRP log-on; both empty for an account made by 0x3D),
' then a tab and the account's e-mail address (absent in older lines: none). Names are matched case-insensitively.

''' <summary>
''' The accounts, loaded from the file at start and written back on every change. Thread-safe.
''' </summary>
Public Class AccountStore
    Public Const CREATE_OK As UInteger = 0
    Public Const CREATE_BADCHARS As UInteger = 2
    Public Const CREATE_EXISTS As UInteger = 4
    Public Const CREATE_TOOSHORT As UInteger = 6

    Private Const NameChars As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789-_.[]"

    Private ReadOnly m_Path As String
    Private ReadOnly m_Lock As New Object
    ' Account name as created -> password hash (20 bytes).
    Private ReadOnly m_Hashes As New Dictionary(Of String, Byte())(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_Names As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ' Account name -> {SRP salt, SRP verifier} (32 bytes each), for the accounts that have them.
    Private ReadOnly m_Srp As New Dictionary(Of String, Byte()())(StringComparer.OrdinalIgnoreCase)
    ' Account name -> e-mail address, for the accounts that have one.
    Private ReadOnly m_EMail As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal Path As String)
        m_Path = Path
        If Not File.Exists(Path) Then Exit Sub
        For Each line As String In File.ReadAllLines(Path)
            Dim parts As String() = line.Trim.Split(ControlChars.Tab)
            If parts.Length < 2 OrElse parts(0).Length = 0 Then Continue For
            Dim hash As Byte() = FromHex(parts(1).Trim)
            Dim srp As Byte()() = If(parts.Length < 4, Nothing, {FromHex(parts(2).Trim, 32), FromHex(parts(3).Trim, 32)})
            If srp IsNot Nothing AndAlso (srp(0) Is Nothing OrElse srp(1) Is Nothing) Then srp = Nothing
            If hash Is Nothing AndAlso srp Is Nothing Then Continue For
            m_Hashes(parts(0)) = hash
            m_Names(parts(0)) = parts(0)
            If srp IsNot Nothing Then m_Srp(parts(0)) = srp
            If parts.Length > 4 AndAlso parts(4).Trim.Length > 0 Then m_EMail(parts(0)) = parts(4).Trim
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            SyncLock m_Lock
                Return m_Hashes.Count
            End SyncLock
        End Get
    End Property

    ''' <summary>The account's name as it was created, or Nothing when there is no such account.</summary>
    Public Function Find(ByVal Name As String) As String
        SyncLock m_Lock
            If m_Names.ContainsKey(Name) Then Return m_Names(Name)
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>The stored password hash, or Nothing when there is no such account.</summary>
    Public Function GetHash(ByVal Name As String) As Byte()
        SyncLock m_Lock
            If m_Hashes.ContainsKey(Name) Then Return m_Hashes(Name)
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>The account's SRP salt and verifier, or Nothing when it has none.</summary>
    Public Function GetSrp(ByVal Name As String) As Byte()()
        SyncLock m_Lock
            If m_Srp.ContainsKey(Name) Then Return m_Srp(Name)
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>0 when the name may be used; else the 0x3D status: 6 too short, 2 bad characters.</summary>
    Public Shared Function CheckName(ByVal Name As String) As UInteger
        If Name.Length < 2 Then Return CREATE_TOOSHORT
        For Each c As Char In Name
            If NameChars.IndexOf(c) < 0 Then Return CREATE_BADCHARS
        Next
        Return CREATE_OK
    End Function

    ''' <summary>Creates the account (PasswordHash Nothing for 0x52, Srp Nothing for 0x3D) and appends it to the file. Returns the 0x3D status.</summary>
    Public Function Create(ByVal Name As String, ByVal PasswordHash As Byte(), Optional ByVal Srp As Byte()() = Nothing) As UInteger
        Dim status As UInteger = CheckName(Name)
        If status <> CREATE_OK Then Return status
        SyncLock m_Lock
            If m_Hashes.ContainsKey(Name) Then Return CREATE_EXISTS
            m_Hashes(Name) = PasswordHash
            m_Names(Name) = Name
            If Srp IsNot Nothing Then m_Srp(Name) = Srp
            File.AppendAllText(m_Path, Line(Name))
        End SyncLock
        Return CREATE_OK
    End Function

    ''' <summary>
    ''' Replaces the password hash of an existing account (0x31), and its SRP salt and verifier when given (--add),
    ''' and rewrites the file.
    ''' </summary>
    Public Function SetHash(ByVal Name As String, ByVal PasswordHash As Byte(), Optional ByVal Srp As Byte()() = Nothing) As Boolean
        SyncLock m_Lock
            If Not m_Hashes.ContainsKey(Name) Then Return False
            m_Hashes(Name) = PasswordHash
            If Srp IsNot Nothing Then m_Srp(Name) = Srp
            Save()
        End SyncLock
        Return True
    End Function

    ''' <summary>Replaces the SRP salt and verifier of an account that has them (0x56), keeping its hash, and rewrites the file.</summary>
    Public Function SetSrp(ByVal Name As String, ByVal Srp As Byte()()) As Boolean
        SyncLock m_Lock
            If Not m_Srp.ContainsKey(Name) Then Return False
            m_Srp(Name) = Srp
            Save()
        End SyncLock
        Return True
    End Function

    ''' <summary>The account's e-mail address, "" when it has none.</summary>
    Public Function GetEMail(ByVal Name As String) As String
        SyncLock m_Lock
            If m_EMail.ContainsKey(Name) Then Return m_EMail(Name)
            Return String.Empty
        End SyncLock
    End Function

    ''' <summary>Sets the e-mail address of an existing account and rewrites the file.</summary>
    Public Function SetEMail(ByVal Name As String, ByVal EMail As String) As Boolean
        SyncLock m_Lock
            If Not m_Hashes.ContainsKey(Name) Then Return False
            m_EMail(Name) = EMail
            Save()
        End SyncLock
        Return True
    End Function

    ''' <summary>Writes every account to the file. Call under m_Lock.</summary>
    Private Sub Save()
        Dim sb As New StringBuilder
        For Each k As String In m_Hashes.Keys
            sb.Append(Line(k))
        Next
        File.WriteAllText(m_Path, sb.ToString)
    End Sub

    ''' <summary>
    ''' What the client sends in 0x3A and 0x31: XSHA.DoubleHashPassword(password, client token, server
    ''' token), which is the broken SHA-1 of the two tokens (little-endian) followed by the password hash.
    ''' </summary>
    Public Shared Function DoubleHash(ByVal ClientToken As UInteger, ByVal ServerToken As UInteger, ByVal PasswordHash As Byte()) As Byte()
        Dim data(27) As Byte
        Buffer.BlockCopy(BitConverter.GetBytes(ClientToken), 0, data, 0, 4)
        Buffer.BlockCopy(BitConverter.GetBytes(ServerToken), 0, data, 4, 4)
        Buffer.BlockCopy(PasswordHash, 0, data, 8, 20)
        Return XSHA.CalculateHash(data)
    End Function

    ''' <summary>The file line of an account. Call under m_Lock.</summary>
    Private Function Line(ByVal Name As String) As String
        Dim text As String = m_Names(Name) & ControlChars.Tab & If(m_Hashes(Name) Is Nothing, "", ToHex(m_Hashes(Name)))
        If m_Srp.ContainsKey(Name) Then
            text &= ControlChars.Tab & ToHex(m_Srp(Name)(0)) & ControlChars.Tab & ToHex(m_Srp(Name)(1))
        ElseIf m_EMail.ContainsKey(Name) Then
            text &= ControlChars.Tab & ControlChars.Tab
        End If
        If m_EMail.ContainsKey(Name) Then text &= ControlChars.Tab & m_EMail(Name)
        Return text & ControlChars.Lf
    End Function

    Public Shared Function ToHex(ByVal data As Byte()) As String
        Return BitConverter.ToString(data).Replace("-", "").ToLowerInvariant
    End Function

    Public Shared Function FromHex(ByVal hex As String, Optional ByVal size As Integer = 20) As Byte()
        If hex.Length <> size * 2 Then Return Nothing
        Dim result(size - 1) As Byte
        For i As Integer = 0 To size - 1
            If Not Byte.TryParse(hex.Substring(i * 2, 2), Globalization.NumberStyles.HexNumber, Nothing, result(i)) Then Return Nothing
        Next
        Return result
    End Function
End Class
