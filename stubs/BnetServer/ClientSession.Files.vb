' Stand-in for the Battle.net chat server: its files. File transfer (BNFTP, first byte 0x02) serves the files of the
' folder given on the command line, on the server's port and, when that is not 6112, also on 127.0.0.1:6112, where
' the client's downloader connects. A peer that asks for more than FileRequestLimit files within
' FileRequestSeconds is refused (the connection reset unanswered) for BanSeconds. 0x15 CHECKAD answers with the
' next ad of ads.txt in the folder (lines "file link"), held back until AdSeconds have passed since the
' connection's last ad; 0x21 DISPLAYAD and 0x16 CLICKAD are logged. 0x2D GETICONDATA gives icons.bni's time and
' name (when there is one), then reads the client's cookie "visits" (0x24) and writes it back counted up (0x23);
' the cookies the client gave back are kept per connection.

Partial Public Class ClientSession
    Public Const FilePort As Integer = 6112
    Public Const FileRequestLimit As Integer = 10
    Public Const FileRequestSeconds As Integer = 10
    Public Const BanSeconds As Integer = 60
    Public Const AdSeconds As Integer = 30

    Public Const BNCS_CHECKAD As Byte = &H15
    Public Const BNCS_CLICKAD As Byte = &H16
    Public Const BNCS_DISPLAYAD As Byte = &H21
    Public Const BNCS_WRITECOOKIE As Byte = &H23
    Public Const BNCS_READCOOKIE As Byte = &H24
    Public Const BNCS_GETICONDATA As Byte = &H2D

    ''' <summary>The folder files are served from; Nothing when none was given.</summary>
    Public Shared FilesFolder As String
    ' Per peer address: the times of its recent file requests, and the end of its ban.
    Private Shared ReadOnly s_Requests As New Dictionary(Of String, List(Of Date))
    Private Shared ReadOnly s_BannedUntil As New Dictionary(Of String, Date)

    Private m_AdIndex As Integer = -1
    Private m_NextAdAt As Date = Date.MinValue
    Private m_AdTimer As Threading.Timer
    Private ReadOnly m_Cookies As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>Serves files from Folder; listens on 127.0.0.1:6112 as well unless Port is 6112 (a port in use is reported).</summary>
    Public Shared Sub ServeFiles(ByVal State As ServerState, ByVal Folder As String, ByVal Port As Integer)
        FilesFolder = Path.GetFullPath(Folder)
        Log("files from " & FilesFolder)
        If Port = FilePort Then Exit Sub
        Dim listener As New TcpListener(IPAddress.Loopback, FilePort)
        Try
            listener.Start()
        Catch ex As SocketException
            Log("file transfer port " & FilePort & " is in use: " & ex.Message)
            Exit Sub
        End Try
        Dim t As New Thread(Sub()
                                Do
                                    Dim session As New ClientSession(State, listener.AcceptTcpClient())
                                    Dim s As New Thread(AddressOf session.Run) With {.IsBackground = True}
                                    s.Start()
                                Loop
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>A file path in the folder for a bare name, or Nothing.</summary>
    Private Shared Function ServedFile(ByVal Name As String) As String
        If FilesFolder Is Nothing OrElse Name.Length = 0 OrElse Name.IndexOfAny({"/"c, "\"c}) >= 0 OrElse Name.StartsWith(".") Then Return Nothing
        Dim f As String = Path.Combine(FilesFolder, Name)
        Return If(File.Exists(f), f, Nothing)
    End Function

    ''' <summary>
    ''' BNFTP: [u16 length][u16 0x100][platform][product][ad id][ad extension][start offset][FILETIME][name], answered
    ''' with [u16 header length][u16 0][u32 size][ad id][ad extension][FILETIME][name] and the file from the offset.
    ''' </summary>
    Private Sub OnFileRequest()
        Dim peer As String = CType(m_Client.Client.RemoteEndPoint, IPEndPoint).Address.ToString
        Dim refused As Boolean
        SyncLock s_Requests
            Dim now As Date = Date.UtcNow
            If Not s_Requests.ContainsKey(peer) Then s_Requests(peer) = New List(Of Date)
            s_Requests(peer).RemoveAll(Function(t) (now - t).TotalSeconds > FileRequestSeconds)
            s_Requests(peer).Add(now)
            If s_Requests(peer).Count > FileRequestLimit Then s_BannedUntil(peer) = now.AddSeconds(BanSeconds)
            refused = s_BannedUntil.ContainsKey(peer) AndAlso s_BannedUntil(peer) > now
        End SyncLock
        If refused Then
            Log("file request from " & m_Peer & " refused: too many requests, banned until " & s_BannedUntil(peer).ToString("HH:mm:ss") & " UTC")
            m_Client.LingerState = New LingerOption(True, 0)
            Exit Sub
        End If
        Dim length(1) As Byte
        If Not ReadExactly(length) Then Exit Sub
        Dim body(BitConverter.ToUInt16(length, 0) - 3) As Byte
        If Not ReadExactly(body) Then Exit Sub
        Dim r As New PacketReader(body)
        r.ReadBytes(2)
        Dim platform As UInteger = r.ReadUInt32, product As UInteger = r.ReadUInt32
        Dim adID As UInteger = r.ReadUInt32, adExt As UInteger = r.ReadUInt32
        Dim offset As UInteger = r.ReadUInt32
        r.ReadBytes(8)
        Dim name As String = r.ReadString
        Dim served As String = ServedFile(name)
        If served Is Nothing Then
            Log("file request " & name & " from " & m_Peer & " (" & CodeText(product) & "): not served, closing")
            Exit Sub
        End If
        Dim data As Byte() = File.ReadAllBytes(served)
        Dim header As New MemoryStream
        Dim nameBytes As Byte() = PacketWriter.Latin1.GetBytes(name)
        For Each part As Byte() In {BitConverter.GetBytes(CUShort(25 + nameBytes.Length)), BitConverter.GetBytes(0US), BitConverter.GetBytes(CUInt(data.Length)),
                                   BitConverter.GetBytes(adID), BitConverter.GetBytes(adExt), BitConverter.GetBytes(File.GetLastWriteTimeUtc(served).ToFileTimeUtc), nameBytes, New Byte() {0}}
            header.Write(part, 0, part.Length)
        Next
        offset = Math.Min(offset, CUInt(data.Length))
        header.Write(data, CInt(offset), data.Length - CInt(offset))
        m_Stream.Write(header.ToArray, 0, CInt(header.Length))
        Log("file " & name & " sent to " & m_Peer & " (" & CodeText(product) & ", " & data.Length & " bytes from " & offset & ")")
    End Sub

    ''' <summary>0x2D: FILETIME and name of icons.bni (no answer when there is none to serve); then the visits cookie is read.</summary>
    Private Sub OnGetIconData()
        Dim icons As String = ServedFile("icons.bni")
        If icons Is Nothing Then
            Log("icon data asked by " & Who & ": no icons.bni to serve, not answered")
        Else
            Dim p As New PacketWriter(BNCS_GETICONDATA)
            p.WriteUInt64(CULng(File.GetLastWriteTimeUtc(icons).ToFileTimeUtc))
            p.WriteString("icons.bni")
            Send(p)
        End If
        Dim c As New PacketWriter(BNCS_READCOOKIE)
        c.WriteUInt32(m_State.NextRandom)
        c.WriteUInt32(UnixTime)
        c.WriteString("visits")
        Send(c)
    End Sub

    Private Shared ReadOnly Property UnixTime As UInteger
        Get
            Return CUInt((Date.UtcNow - New Date(1970, 1, 1)).TotalSeconds)
        End Get
    End Property

    ''' <summary>0x24 from the client: id, time, value of the cookie asked for; kept, then written back counted up.</summary>
    Private Sub OnReadCookie(ByVal r As PacketReader)
        Dim id As UInteger = r.ReadUInt32, time As UInteger = r.ReadUInt32
        Dim value As String = r.ReadString
        m_Cookies("visits") = value
        Log("cookie visits of " & Who & ": """ & value & """ (id " & id & ", time " & time & ")")
        Dim p As New PacketWriter(BNCS_WRITECOOKIE)
        p.WriteUInt32(id)
        p.WriteUInt32(UnixTime)
        p.WriteString("visits")
        p.WriteString(CStr(Val(value) + 1))
        Send(p)
    End Sub

    ''' <summary>The ads of ads.txt: file name and link per line, the files in the folder.</summary>
    Private Shared Function Ads() As List(Of String())
        Dim list As New List(Of String())
        Dim f As String = If(FilesFolder Is Nothing, Nothing, Path.Combine(FilesFolder, "ads.txt"))
        If f Is Nothing OrElse Not File.Exists(f) Then Return list
        For Each line As String In File.ReadAllLines(f)
            Dim parts As String() = line.Trim.Split({" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length = 2 AndAlso ServedFile(parts(0)) IsNot Nothing Then list.Add(parts)
        Next
        Return list
    End Function

    ''' <summary>0x15: platform, product, last ad id, time; the next ad is sent once AdSeconds have passed since the last.</summary>
    Private Sub OnCheckAd(ByVal r As PacketReader)
        r.ReadUInt32()
        r.ReadUInt32()
        Dim lastID As UInteger = r.ReadUInt32
        Dim list As List(Of String()) = Ads()
        If list.Count = 0 Then
            Log("ad asked by " & Who & ": none in " & If(FilesFolder, "(no folder)"))
            Exit Sub
        End If
        m_AdIndex = (m_AdIndex + 1) Mod list.Count
        Dim ad As String() = list(m_AdIndex)
        Dim id As UInteger = CUInt(m_AdIndex + 1)
        Dim wait As Integer = CInt(Math.Max(0, (m_NextAdAt - Date.UtcNow).TotalMilliseconds))
        m_NextAdAt = Date.UtcNow.AddMilliseconds(wait).AddSeconds(AdSeconds)
        Log("ad " & id & " (" & ad(0) & ") for " & Who & " in " & wait \ 1000 & " s (last shown " & lastID & ")")
        m_AdTimer = New Threading.Timer(Sub()
                                            Dim ext As Byte() = PacketWriter.Latin1.GetBytes((Path.GetExtension(ad(0)) & New String(ChrW(0), 4)).Substring(0, 4))
                                            Dim p As New PacketWriter(BNCS_CHECKAD)
                                            p.WriteUInt32(id)
                                            p.WriteBytes(ext)
                                            p.WriteUInt64(CULng(File.GetLastWriteTimeUtc(ServedFile(ad(0))).ToFileTimeUtc))
                                            p.WriteString(ad(0))
                                            p.WriteString(ad(1))
                                            Send(p)
                                        End Sub, Nothing, wait, Threading.Timeout.Infinite)
    End Sub

    ''' <summary>0x21 (platform, product, ad id, file, link) and 0x16 (ad id, 0): logged.</summary>
    Private Sub OnAdSeen(ByVal ID As Byte, ByVal r As PacketReader)
        If ID = BNCS_DISPLAYAD Then
            r.ReadUInt32()
            r.ReadUInt32()
            Log("ad " & r.ReadUInt32 & " (" & r.ReadString & ") shown by " & Who)
        Else
            Log("ad " & r.ReadUInt32 & " clicked by " & Who)
        End If
    End Sub
End Class
