Imports System.Net, System.Net.Sockets

''' <summary>
''' Fetches one file from C_Server on TCP port 6112, directly or through the configured proxy, and
''' writes it to LocalFileName. The socket lives only inside ExecuteRequest, so disposing holds no
''' connection.
''' </summary>
Public Class BannerFileDownloader
    Implements IDisposable

    Private C_Platform As BnetClient.GameArch
    Private C_Product As BnetClient.GameType
    Private C_FileName As String
    Private C_FileSize As UInt32
    Private C_FileTime As Date = DateSerial(1601, 1, 1) 'The windows base date is 1/1/1601
    Private C_Server As IPAddress = New Net.IPAddress({63, 241, 83, 9})
    Private C_BannerID As UInt32 = 0
    Private C_BannerExt As UInt32 = 0
    Private C_Resume As Boolean
    Public Proxy As BnetClient.cConfig.cProxy

    Public ReadOnly Property FileName() As String
        Get
            ' This strips the directory, so "C:\x\ad.png" gives "ad.png". With no backslash
            ' LastIndexOf returns -1 and the whole string is returned.
            Return C_FileName.Substring(C_FileName.LastIndexOf("\") + 1)
        End Get
    End Property
    Public ReadOnly Property FileSize() As UInt32
        Get
            Return C_FileSize
        End Get
    End Property
    Public ReadOnly Property FileTime() As Date
        Get
            Return C_FileTime
        End Get
    End Property

    Public Property LocalFileName() As String
        Get
            Return C_FileName
        End Get
        Set(ByVal value As String)
            C_FileName = value
        End Set
    End Property
    Public Overridable ReadOnly Property Product() As BnetClient.GameType
        Get
            Return C_Product
        End Get
    End Property
    Public Overridable ReadOnly Property Platform() As BnetClient.GameArch
        Get
            Return C_Platform
        End Get
    End Property

    Public Property Server() As IPAddress
        Get
            Return C_Server
        End Get
        Set(ByVal value As IPAddress)
            C_Server = value
        End Set
    End Property
    Private Const Timeout As Integer = 10000

    Public Sub New(ByVal Platform As BnetClient.GameArch, ByVal ProductID As BnetClient.GameType, ByVal FileName As String, ByVal FileTime As Date, Optional ByVal bResume As Boolean = False)
        C_Platform = Platform
        C_Product = ProductID
        C_FileName = FileName
        C_FileTime = FileTime
        C_Resume = bResume
    End Sub
    Public Sub New(ByVal Platform As BnetClient.GameArch, ByVal ProductID As BnetClient.GameType, ByVal FileName As String, ByVal FileTime As Date, ByVal BannerID As UInt32, ByVal BannerExt As String, Optional ByVal bResume As Boolean = False)
        C_Platform = Platform
        C_Product = ProductID
        C_FileName = FileName
        C_FileTime = FileTime
        C_BannerID = BannerID
        If BannerExt IsNot Nothing Then
            ' The first four characters are packed into a UInt32, one byte each under code page
            ' 28591. BannerExt must have at least four characters, and any extra are ignored.
            C_BannerExt = BitConverter.ToUInt32(System.Text.Encoding.GetEncoding(28591).GetBytes(BannerExt), 0)
        End If
        C_Resume = bResume
    End Sub
    Public Function ExecuteRequest() As Boolean

        Dim strServerIP As String
        Dim intServerPort As Integer

        If Proxy.Use Then
            strServerIP = Proxy.IP.ToString
            intServerPort = Proxy.Port
        Else
            strServerIP = C_Server.ToString
            intServerPort = 6112
        End If

        ' The constructor connects synchronously, so an unreachable host or proxy throws instead
        ' of returning False.
        Using FTPClient As New TcpClient(strServerIP, intServerPort)
            If FTPClient.Connected Then
                Dim tmpBuffer() As Byte
                Dim intPacketSize As UInt32
                Dim dtStartTime As Integer
                Dim FileData As DataReader
                Dim FileName As String

                If Proxy.Use Then
                    Select Case Proxy.Ver
                        Case BnetClient.ProxyType.HTTP
                            FTPClient.Client.Send(System.Text.Encoding.ASCII.GetBytes("CONNECT " & C_Server.ToString & ":6112 HTTP/1.0" & vbCrLf & "User-agent: " & UserAgent & vbCrLf & vbCrLf))
                            ' This waits in 10 ms steps with no timeout and ends only on data or a
                            ' disconnect. The same pattern is used after every proxy request
                            ' below.
                            Do While FTPClient.Available = 0
                                System.Threading.Thread.Sleep(10)
                                If Not FTPClient.Client.Connected Then
                                    Return False
                                End If
                            Loop
                            ' Only the bytes already available are read, and anything arriving
                            ' later stays in the socket.
                            Dim RecvData(FTPClient.Available - 1) As Byte
                            FTPClient.Client.Receive(RecvData)
                            Dim myString As String = System.Text.Encoding.ASCII.GetString(RecvData)
                            ' Any reply that contains "200" anywhere is taken as a working tunnel.
                            If InStr(myString, "200") <= 0 Then
                                Return False
                            End If
                        Case BnetClient.ProxyType.SOCKS4
                            Using DataToSend As New DataBuffer
                                DataToSend.InsertByte(4) 'SOCKS Version (Always 4)
                                DataToSend.InsertByte(1) 'Command Byte (Connect to the host)
                                ' The port is big-endian: 23 * 256 + 224 = 6112, the same port
                                ' used for a direct connection.
                                DataToSend.InsertByteArray({23, 224}) 'Port
                                DataToSend.InsertByteArray(C_Server.GetAddressBytes) 'IP Address
                                DataToSend.InsertCString(Environment.UserName) 'Username, We'll just send it anyways.
                                FTPClient.Client.Send(DataToSend.GetData)
                            End Using
                            Do Until FTPClient.Available > 0
                                System.Threading.Thread.Sleep(10)
                                If Not FTPClient.Client.Connected Then
                                    Return False
                                End If
                            Loop
                            Dim RecvData(FTPClient.Available - 1) As Byte
                            FTPClient.Client.Receive(RecvData)
                            Dim SOCKSReader As New DataReader(RecvData)
                            Dim SOCKSVersion As Byte = SOCKSReader.ReadByte
                            Dim SOCKSResult As Byte = SOCKSReader.ReadByte
                            Dim SOCKSPort() As Byte = SOCKSReader.ReadByteArray(2)
                            Dim SOCKSIPAddress() As Byte = SOCKSReader.ReadByteArray(4)
                            Select Case SOCKSResult
                                Case 90 'Host Approved Connection
                                    'Do nothing and carry on as normal.
                                Case Else
                                    Return False
                            End Select
                        Case BnetClient.ProxyType.SOCKS5
                            Using DataToSend As New DataBuffer
                                DataToSend.InsertByte(5) 'SOCKS Version (Always 5)
                                ' Methods 0 and 2 are offered, and the proxy's choice picks the
                                ' branch below.
                                DataToSend.InsertByte(2) 'Authentication Methods Count
                                DataToSend.InsertByteArray({0, 2}) 'None and username/password authentication supported.
                                FTPClient.Client.Send(DataToSend.GetData)
                            End Using
                            Do Until FTPClient.Available > 0
                                System.Threading.Thread.Sleep(10)
                                If Not FTPClient.Client.Connected Then
                                    Return False
                                End If
                            Loop
                            Dim RecvData(FTPClient.Available - 1) As Byte
                            FTPClient.Client.Receive(RecvData)
                            Dim SOCKSReader As New DataReader(RecvData)
                            Dim SOCKSVersion As Byte = SOCKSReader.ReadByte
                            Dim SOCKSAuthResult As Byte = SOCKSReader.ReadByte
                            Select Case SOCKSAuthResult
                                Case 0 'No Authentication
                                    Using DataToSend As New DataBuffer
                                        DataToSend.InsertByte(5) 'SOCKS Version (Always 5)
                                        DataToSend.InsertByte(1) 'Command Byte (Connect to the host)
                                        DataToSend.InsertByte(&H0) 'Reserved
                                        DataToSend.InsertByte(1) 'Connect to a IPv4 Address
                                        DataToSend.InsertByteArray(C_Server.GetAddressBytes) 'IP Address
                                        DataToSend.InsertByteArray({23, 224}) 'Port
                                        FTPClient.Client.Send(DataToSend.GetData)
                                    End Using
                                    Do Until FTPClient.Available > 0
                                        System.Threading.Thread.Sleep(10)
                                        If Not FTPClient.Client.Connected Then
                                            Return False
                                        End If
                                    Loop
                                    Dim ConnectReply(FTPClient.Available - 1) As Byte
                                    FTPClient.Client.Receive(ConnectReply)
                                    SOCKSReader = New DataReader(ConnectReply)
                                    SOCKSVersion = SOCKSReader.ReadByte
                                    Dim SOCKSResult As Byte = SOCKSReader.ReadByte
                                    Dim SOCKSReserved As Byte = SOCKSReader.ReadByte
                                    Dim SOCKSAddrType As Byte = SOCKSReader.ReadByte
                                    Dim SOCKSAddrValue() As Byte
                                    Dim SOCKSAddrValue2 As Byte
                                    ' The bound address length depends on its type, and it has to
                                    ' be skipped before the port can be read.
                                    Select Case SOCKSAddrType
                                        Case 1 'IPv4 Address
                                            SOCKSAddrValue = SOCKSReader.ReadByteArray(4)
                                        Case 2 'Domain Name
                                            SOCKSAddrValue2 = SOCKSReader.ReadByte
                                            SOCKSAddrValue = SOCKSReader.ReadByteArray(SOCKSAddrValue2)
                                        Case 4 'IPv6 Address
                                            SOCKSAddrValue = SOCKSReader.ReadByteArray(16)
                                    End Select
                                    Dim SOCKSPort() As Byte = SOCKSReader.ReadByteArray(2)
                                    Select Case SOCKSResult
                                        Case 0 'Host Approved Connection
                                            'Do nothing and carry on as normal.
                                        Case Else
                                            Return False
                                    End Select
                                Case 2 'Username/Password Authentication
                                    Using DataToSend As New DataBuffer
                                        DataToSend.InsertByte(1) 'SOCKS Password Version (Always 1)
                                        ' Each credential is preceded by a one-byte length. The
                                        ' character count equals the byte count only for ASCII
                                        ' text.
                                        DataToSend.InsertByte(Proxy.User.Length)
                                        If Proxy.User.Length > 0 Then
                                            DataToSend.InsertByteArray(System.Text.Encoding.ASCII.GetBytes(Proxy.User))
                                        End If
                                        DataToSend.InsertByte(Proxy.Pass.Length)
                                        If Proxy.Pass.Length > 0 Then
                                            ' Code page 20127 is US-ASCII, the same encoding used
                                            ' for the user name.
                                            DataToSend.InsertString(Proxy.Pass, 20127)
                                        End If
                                        FTPClient.Client.Send(DataToSend.GetData)
                                    End Using
                                    Do Until FTPClient.Available > 0
                                        System.Threading.Thread.Sleep(10)
                                        If Not FTPClient.Client.Connected Then
                                            Return False
                                        End If
                                    Loop
                                    Dim RecvUserPassData(FTPClient.Available - 1) As Byte
                                    FTPClient.Client.Receive(RecvUserPassData)
                                    Dim UserPassReader As New DataReader(RecvUserPassData)
                                    Dim RecvUserPassVersion As Byte = UserPassReader.ReadByte
                                    Dim RecvUserPassResult As Byte = UserPassReader.ReadByte
                                    Select Case RecvUserPassResult
                                        Case 0 'Host Accepted Authentication
                                            Using DataToSend As New DataBuffer
                                                DataToSend.InsertByte(5) 'SOCKS Version (Always 5)
                                                DataToSend.InsertByte(1) 'Command Byte (Connect to the host)
                                                DataToSend.InsertByte(&H0) 'Reserved
                                                DataToSend.InsertByte(1) 'Connect to a IPv4 Address
                                                DataToSend.InsertByteArray(C_Server.GetAddressBytes) 'IP Address
                                                DataToSend.InsertByteArray({23, 224}) 'Port
                                                FTPClient.Client.Send(DataToSend.GetData)
                                            End Using
                                            Do Until FTPClient.Available > 0
                                                System.Threading.Thread.Sleep(10)
                                                If Not FTPClient.Client.Connected Then
                                                    Return False
                                                End If
                                            Loop
                                            Dim ConnectReply(FTPClient.Available - 1) As Byte
                                            FTPClient.Client.Receive(ConnectReply)
                                            ' The reply must have at least two bytes, and the
                                            ' second (status) byte must be 0.
                                            If ConnectReply.Length < 2 OrElse ConnectReply(1) <> 0 Then
                                                Return False
                                            End If
                                        Case Else
                                            Return False 'Bad Password
                                    End Select
                                Case 1
                                    Return False
                                Case Else
                                    Return False
                            End Select
                        Case 255
                            Return False
                        Case Else
                            Return False
                    End Select
                End If
                ' This single byte is sent on its own, before the length-prefixed request packet.
                Dim CommandToSend(0) As Byte
                CommandToSend(0) = &H2
                FTPClient.Client.Send(CommandToSend)
                ' The request holds: UInt16 &H100, platform, product, banner ID, banner extension,
                ' start offset, file time, then the null-terminated name.
                Using FunctionalData As New DataBuffer
                    FunctionalData.InsertUInt16(&H100)
                    FunctionalData.InsertUInt32(C_Platform)
                    FunctionalData.InsertUInt32(C_Product)
                    FunctionalData.InsertUInt32(C_BannerID)
                    FunctionalData.InsertUInt32(C_BannerExt)
                    ' When resuming, the current local file length is sent as the start offset.
                    ' Otherwise the offset is 0.
                    If C_Resume AndAlso My.Computer.FileSystem.FileExists(C_FileName) Then
                        FunctionalData.InsertUInt32(My.Computer.FileSystem.GetFileInfo(C_FileName).Length)
                    Else
                        FunctionalData.InsertUInt32(0)
                    End If
                    ' A Date with zero ticks, as left by Nothing, is sent as 0 instead of being
                    ' converted.
                    If C_FileTime.Ticks = 0 Then
                        FunctionalData.InsertUInt64(0)
                    Else
                        FunctionalData.InsertUInt64(DateToUInt64(FileTime))
                    End If
                    ' Only the bare file name is sent, never the local directory.
                    FunctionalData.InsertCString(Me.FileName)
                    tmpBuffer = FunctionalData.GetData
                End Using
                Using FTPPacket As New DataBuffer
                    ' The length prefix counts its own two bytes, so a 30-byte body is sent as 32.
                    FTPPacket.InsertUInt16(tmpBuffer.Length + 2)
                    FTPPacket.InsertByteArray(tmpBuffer)
                    Dim intSendResult As Integer = FTPClient.Client.Send(FTPPacket.GetData)
                    If intSendResult < 1 Then
                        Return False
                    End If
                End Using
                ' The 10-second Timeout applies only while waiting for the first reply byte.
                dtStartTime = Environment.TickCount
                Do Until FTPClient.Available > 0
                    System.Threading.Thread.Sleep(10)
                    If (Not FTPClient.Client.Connected) Or (Environment.TickCount - dtStartTime) > Timeout Then
                        If FTPClient IsNot Nothing Then
                            FTPClient.Close()
                        End If
                        Return False
                    End If
                Loop
                ' This makes a four-byte buffer for the UInt32 header size.
                ReDim tmpBuffer(3)
                FTPClient.Client.Receive(tmpBuffer)
                FileData = New DataReader(tmpBuffer)
                Dim intHeaderSize As UInt32 = FileData.ReadUInt32
                FileData = Nothing
                'The header holds the size, banner ID, banner extension, file time and a null terminated file name.
                If intHeaderSize < 25 OrElse intHeaderSize > UInt16.MaxValue Then
                    Return False
                End If
                ' The size field has already been read, so the wait is for the whole rest of the
                ' header before parsing.
                intPacketSize = intHeaderSize - 4
                Do Until FTPClient.Available >= intPacketSize
                    System.Threading.Thread.Sleep(10)
                    If Not FTPClient.Client.Connected Then
                        Return False
                    End If
                Loop
                ReDim tmpBuffer(intPacketSize - 1)
                FTPClient.Client.Receive(tmpBuffer)
                FileData = New DataReader(tmpBuffer)
                ' The server's values replace those given to the constructor, so FileSize and
                ' FileTime report the server's data afterwards.
                C_FileSize = FileData.ReadUInt32
                C_BannerID = FileData.ReadUInt32
                C_BannerExt = FileData.ReadUInt32
                C_FileTime = UInt64ToDate(FileData.ReadUInt64)
                ' This local shadows the FileName property. The name the server sends is read but
                ' not used, and the file is saved under C_FileName.
                FileName = FileData.ReadCString
                ' Without resume, an existing file is removed so that the appends below start from
                ' empty. With resume, new bytes are appended after the existing content.
                If Not C_Resume And My.Computer.FileSystem.FileExists(C_FileName) Then
                    My.Computer.FileSystem.DeleteFile(C_FileName)
                End If
                ' LocalFileName must contain a backslash, because the directory is taken as
                ' everything before the last one. The file is made before the loop, so an empty one
                ' is complete at once.
                If Not My.Computer.FileSystem.DirectoryExists(C_FileName.Substring(0, C_FileName.LastIndexOf("\"))) Then
                    My.Computer.FileSystem.CreateDirectory(C_FileName.Substring(0, C_FileName.LastIndexOf("\")))
                End If
                My.Computer.FileSystem.WriteAllBytes(C_FileName, New Byte() {}, True)
                ' Each chunk is appended as it arrives, never past C_FileSize. The loop ends when the
                ' file holds C_FileSize bytes, on a disconnect, or on a write error.
                Do While My.Computer.FileSystem.GetFileInfo(C_FileName).Length < C_FileSize
                    System.Threading.Thread.Sleep(10)
                    If Not FTPClient.Client.Connected Then
                        Return False
                    End If
                    If FTPClient.Available > 0 Then
                        ReDim tmpBuffer(CInt(Math.Min(FTPClient.Available, C_FileSize - My.Computer.FileSystem.GetFileInfo(C_FileName).Length)) - 1)
                        FTPClient.Client.Receive(tmpBuffer)
                        Try
                            My.Computer.FileSystem.WriteAllBytes(C_FileName, tmpBuffer, True)
                        Catch ex As Exception
                            If FTPClient IsNot Nothing Then
                                FTPClient.Close()
                            End If
                            Return False
                        End Try
                    ElseIf FTPClient.Client.Poll(0, SelectMode.SelectRead) AndAlso FTPClient.Available = 0 Then
                        ' Readable with nothing to read: the server has closed the connection.
                        Return False
                    End If
                Loop
                ' The stamp is applied only after the full size has been written, so a partial
                ' file keeps its own write time.
                My.Computer.FileSystem.GetFileInfo(C_FileName).LastWriteTime = C_FileTime
                FTPClient.Close()
                Return True
            Else
                Return False
            End If
        End Using
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' This flag keeps repeated Dispose calls from clearing the fields again.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ' Only managed fields are cleared. There is no socket or handle held between
                ' calls.
                C_Product = Nothing
                C_FileName = Nothing
                C_FileSize = Nothing
                C_FileTime = Nothing
                C_Server = Nothing
                C_BannerID = Nothing
                C_BannerExt = Nothing
                C_Resume = Nothing
                Proxy = Nothing
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
