' Stand-in for the Battle.net chat server: the accounts' user data (profile keys, product records, the System
' keys the server keeps) and the Warcraft III records and clans, as a text file beside the accounts file
' (<accounts-file>.data): one line per value, "account<TAB>key<TAB>value", with \, tab, CR and LF written as
' \\ \t \r \n. Besides the keys the client reads with 0x26 (profile\..., record\<PROD>\<n>\..., DynKey\...,
' System\...) it holds, per account:
'   W3\<PROD>\icon                       the chosen icon code ("" = the default)
'   W3\<PROD>\ladder\<SOLO|TEAM|FFA>     "wins losses level hours xp rank"
'   W3\<PROD>\races                      wins and losses of the six races (Human, Orc, Undead, Night Elf, Random, Tournament)
'   W3\<PROD>\team\<n>                   "type wins losses level hours xp rank lastgame-high lastgame-low partner,partner"
'   clan\tag, clan\rank (0-4), clan\joined ("high low" FILETIME)
' and, under the account name "Clan <TAG>": name, W3\<PROD>\ladder\<CLNS|CLN2|CLN3|CLN4>, W3\<PROD>\races.
' Names and keys are matched case-insensitively. Set a value with: BnetServer.exe --set name key value [accounts-file]

Public Class UserDataStore
    Private ReadOnly m_Path As String
    Private ReadOnly m_Lock As New Object
    Private ReadOnly m_Data As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal Path As String)
        m_Path = Path
        If Not File.Exists(Path) Then Exit Sub
        For Each line As String In File.ReadAllLines(Path)
            Dim parts As String() = line.Split(ControlChars.Tab)
            If parts.Length = 3 Then Values(Unescape(parts(0)))(Unescape(parts(1))) = Unescape(parts(2))
        Next
    End Sub

    ''' <summary>The account's values, made when missing. Call under m_Lock (or while loading).</summary>
    Private Function Values(ByVal Account As String) As Dictionary(Of String, String)
        If Not m_Data.ContainsKey(Account) Then m_Data(Account) = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Return m_Data(Account)
    End Function

    ''' <summary>The value, or "" when it is not set.</summary>
    Public Function GetValue(ByVal Account As String, ByVal Key As String) As String
        SyncLock m_Lock
            Dim v As String = Nothing
            If m_Data.ContainsKey(Account) AndAlso m_Data(Account).TryGetValue(Key, v) Then Return v
            Return String.Empty
        End SyncLock
    End Function

    ''' <summary>Sets a value and rewrites the file.</summary>
    Public Sub SetValue(ByVal Account As String, ByVal Key As String, ByVal Value As String)
        SyncLock m_Lock
            Values(Account)(Key) = Value
            Dim sb As New StringBuilder
            For Each a As KeyValuePair(Of String, Dictionary(Of String, String)) In m_Data
                For Each kv As KeyValuePair(Of String, String) In a.Value
                    sb.Append(Escape(a.Key) & ControlChars.Tab & Escape(kv.Key) & ControlChars.Tab & Escape(kv.Value) & ControlChars.Lf)
                Next
            Next
            File.WriteAllText(m_Path, sb.ToString)
        End SyncLock
    End Sub

    ''' <summary>A time as the client reads it: the FILETIME's high and low DWORDs in decimal.</summary>
    Public Shared Function FileTimeText(ByVal Time As DateTime) As String
        Dim ft As ULong = CULng(Time.ToFileTimeUtc)
        Return (ft >> 32) & " " & (ft And &HFFFFFFFFUL)
    End Function

    ''' <summary>The account logged on: System\Account Created (first time) and System\Last Logon.</summary>
    Public Sub LoggedOn(ByVal Account As String)
        If GetValue(Account, "System\Account Created").Length = 0 Then SetValue(Account, "System\Account Created", FileTimeText(DateTime.UtcNow))
        SetValue(Account, "System\Last Logon", FileTimeText(DateTime.UtcNow))
    End Sub

    ''' <summary>The account's connection ended after Seconds: System\Last Logoff and System\Time Logged (seconds in all).</summary>
    Public Sub LoggedOff(ByVal Account As String, ByVal Seconds As Long)
        Dim total As Long = 0
        Long.TryParse(GetValue(Account, "System\Time Logged"), total)
        SetValue(Account, "System\Last Logoff", FileTimeText(DateTime.UtcNow))
        SetValue(Account, "System\Time Logged", (total + Seconds).ToString)
    End Sub

    ''' <summary>--set name key value [accounts-file]: sets one value of an account (or of "Clan TAG").</summary>
    Public Shared Function SetFromArgs(ByVal args As String()) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: BnetServer.exe --set name key value [accounts-file]")
            Return 2
        End If
        Dim store As New UserDataStore(If(args.Length > 4, args(4), Program.DefaultAccounts) & ".data")
        store.SetValue(args(1), args(2), args(3).Replace("\n", vbCrLf))
        Return 0
    End Function

    Private Shared Function Escape(ByVal s As String) As String
        Return s.Replace("\", "\\").Replace(ControlChars.Tab, "\t").Replace(ControlChars.Cr, "\r").Replace(ControlChars.Lf, "\n")
    End Function

    Private Shared Function Unescape(ByVal s As String) As String
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        Do While i < s.Length
            If s(i) = "\"c AndAlso i + 1 < s.Length Then
                i += 1
                sb.Append(If(s(i) = "t"c, ControlChars.Tab, If(s(i) = "r"c, ControlChars.Cr, If(s(i) = "n"c, ControlChars.Lf, s(i)))))
            Else
                sb.Append(s(i))
            End If
            i += 1
        Loop
        Return sb.ToString
    End Function
End Class
