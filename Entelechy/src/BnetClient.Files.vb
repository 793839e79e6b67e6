''' <summary>
''' The client's files and the messages around them: the icons file (0x2D GETICONDATA) and ads (0x15 CHECKAD, 0x21
''' DISPLAYAD, 0x16 CLICKAD), both fetched over file transfer (BannerFileDownloader to the profile's server, through
''' its proxy); the cookie jar answering the server (0x23 WRITECOOKIE, 0x24 READCOOKIE); and the Help ▸ Trouble helper
''' that gets the connection temporarily banned by asking for files until the server refuses.
''' </summary>
Partial Public Class BnetClient

    ' The most file requests GetBanned makes before it gives up.
    Private Const BAN_REQUESTS As Integer = 50
    ' One download at a time: the tabs share the icon store and the ad folder.
    Private Shared ReadOnly FilesLock As New Object
    ' Held while the icon cache is rebuilt and while a user list reads it.
    Private Shared ReadOnly IconsLock As New Object
    Private IconsFile As String = "icons.bni"
    Private AdID As UInteger
    Private AdLink As String = String.Empty
    Private WithEvents picAd As PictureBox

    ''' <summary>A file request to the profile's server (port 6112), through the profile's proxy when it has one.</summary>
    Private Function NewDownloader(ByVal LocalFile As String, ByVal FileTime As Date, Optional ByVal BannerID As UInteger = 0, Optional ByVal BannerExt As String = Nothing) As BannerFileDownloader
        Dim d As BannerFileDownloader = If(BannerExt Is Nothing,
            New BannerFileDownloader(GameArch.IX86, _Config.Account.Client.Product, LocalFile, FileTime),
            New BannerFileDownloader(GameArch.IX86, _Config.Account.Client.Product, LocalFile, FileTime, BannerID, BannerExt))
        Dim Host As String = _Config.Server
        If Host.Contains(":") Then Host = Host.Substring(0, Host.LastIndexOf(":"c))
        d.Server = Net.Dns.GetHostAddresses(Host).First(Function(a) a.AddressFamily = Net.Sockets.AddressFamily.InterNetwork)
        d.Proxy = If(_Config.Proxy, New cConfig.cProxy)
        Return d
    End Function

    ''' <summary>
    ''' Fetches LocalFile unless it is there with the server's time or later (file systems keep the time coarser than
    ''' the server's FILETIME: FAT to 2 s); gives "" when fetched, an error text, or Nothing when not needed.
    ''' </summary>
    Private Function Fetch(ByVal LocalFile As String, ByVal ServerTime As Date, Optional ByVal BannerID As UInteger = 0, Optional ByVal BannerExt As String = Nothing) As String
        If My.Computer.FileSystem.FileExists(LocalFile) AndAlso My.Computer.FileSystem.GetFileInfo(LocalFile).LastWriteTimeUtc > ServerTime.AddSeconds(-2) Then Return Nothing
        Try
            Using d As BannerFileDownloader = NewDownloader(LocalFile, ServerTime, BannerID, BannerExt)
                If d.ExecuteRequest Then Return String.Empty
            End Using
            Return "the server did not send it"
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>A chat line from another thread.</summary>
    Private Sub Report(ByVal ctType As GeckoChat.ChatType, ByVal Text As String)
        If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(New MethodInvoker(Sub() gChat.AddChat(ctType, My.Resources.PROTOCOL_BNCS, Text)))
    End Sub

    Private Shared Sub RunInBackground(ByVal Work As Threading.ThreadStart)
        Dim t As New Threading.Thread(Work)
        t.IsBackground = True
        t.Start()
    End Sub

    ''' <summary>After entering chat: the icons file's time, and the first ad when the profile shows ads.</summary>
    Private Sub RequestFiles()
        Send(New BNCSPacket(BNCS_GETICONDATA))
        If _Config.Display.GetAds Then CheckAd()
    End Sub

#Region "Icons"

    ''' <summary>0x2D: when the server's icons file is newer than the stored one, it is fetched and the icon cache rebuilt from it.</summary>
    Private Sub OnIconData(ByVal r As BNCSReader)
        Dim ServerTime As Date = UInt64ToDate(r.ReadUInt64)
        IconsFile = r.ReadCString
        Dim LocalFile As String = Icons_Store & IconsFile
        RunInBackground(Sub()
                            Dim Result As String
                            SyncLock FilesLock
                                Result = Fetch(LocalFile, ServerTime)
                                If Result = String.Empty Then
                                    ' The cache keeps existing PNGs, so the old ones go before the newer file is unpacked.
                                    SyncLock IconsLock
                                        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "icons") Then My.Computer.FileSystem.DeleteDirectory(Icons_Temp & "icons", FileIO.DeleteDirectoryOption.DeleteAllContents)
                                        ParseIconsDefault()
                                    End SyncLock
                                End If
                            End SyncLock
                            If Result Is Nothing Then Exit Sub
                            If Result.Length > 0 Then
                                Report(GeckoChat.ChatType.ServiceError, "Could not fetch " & IconsFile & ": " & Result)
                            Else
                                Report(GeckoChat.ChatType.ServiceInfo, "A newer " & IconsFile & " was received; the icons are rebuilt.")
                                If IsHandleCreated AndAlso Not IsDisposed Then BeginInvoke(New MethodInvoker(AddressOf RefreshAllUserIcons))
                            End If
                        End Sub)
    End Sub

    ''' <summary>Reloads the user lists of all tabs (they share the cache), or this client's alone outside a tab.</summary>
    Private Sub RefreshAllUserIcons()
        Dim Tabs As TabControl = TryCast(Parent?.Parent, TabControl)
        If Tabs Is Nothing Then RefreshUserIcons() : Exit Sub
        For Each Tab As TabPage In Tabs.TabPages
            If TypeOf Tab.Tag Is BnetClient Then DirectCast(Tab.Tag, BnetClient).RefreshUserIcons()
        Next
    End Sub

    ''' <summary>Reloads the user list's icons from the rebuilt cache.</summary>
    Private Sub RefreshUserIcons()
        If lvUsers.SmallImageList Is Nothing Then Exit Sub
        lvUsers.SmallImageList.Images.Clear()
        For Each Item As ListViewItem In lvUsers.Items
            Dim Icon As String = Item.ImageKey
            LoadUserIcon(Icon)
            Item.ImageKey = Icon
        Next
    End Sub

    ''' <summary>Adds a product or flag icon from the cache to the user list's images once, not while a tab rebuilds the cache.</summary>
    Private Sub LoadUserIcon(ByVal Icon As String)
        SyncLock IconsLock
            If Not lvUsers.SmallImageList.Images.ContainsKey(Icon) AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\" & Icon & ".png") Then
                Using ms As New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "icons\" & Icon & ".png"))
                    lvUsers.SmallImageList.Images.Add(Icon, New Bitmap(Image.FromStream(ms)))
                End Using
            End If
        End SyncLock
    End Sub

#End Region

#Region "Ads"

    Private Sub CheckAd()
        Dim p As New BNCSPacket(BNCS_CHECKAD)
        p.InsertUInt32(GameArch.IX86)
        p.InsertUInt32(_Config.Account.Client.Product)
        p.InsertUInt32(AdID)
        p.InsertUInt32(CUInt(DateDiff(DateInterval.Second, #1/1/1970#, Date.UtcNow)))
        Send(p)
    End Sub

    ''' <summary>0x15: the next ad; its banner is fetched (unless stored) and shown.</summary>
    Private Sub OnCheckAd(ByVal r As BNCSReader)
        Dim ID As UInteger = r.ReadUInt32
        Dim Ext As String = System.Text.Encoding.GetEncoding(LATIN_1).GetString(BitConverter.GetBytes(r.ReadUInt32))
        Dim Time As Date = UInt64ToDate(r.ReadUInt64)
        Dim Name As String = r.ReadCString
        Dim Link As String = r.ReadCString
        Dim LocalFile As String = AppTemp & "\Ads\" & Name
        RunInBackground(Sub()
                            Dim Result As String
                            SyncLock FilesLock
                                Result = Fetch(LocalFile, Time, ID, Ext)
                            End SyncLock
                            If Not String.IsNullOrEmpty(Result) Then
                                Report(GeckoChat.ChatType.ServiceError, "Could not fetch the ad " & Name & ": " & Result)
                            ElseIf IsHandleCreated AndAlso Not IsDisposed Then
                                BeginInvoke(New MethodInvoker(Sub() ShowAd(ID, Name, Link, LocalFile)))
                            End If
                        End Sub)
    End Sub

    ''' <summary>Shows the banner above the chat, tells the server (0x21) and asks for the next ad, which it sends when due.</summary>
    Private Sub ShowAd(ByVal ID As UInteger, ByVal Name As String, ByVal Link As String, ByVal LocalFile As String)
        If Stream Is Nothing Then Exit Sub
        Dim Banner As Bitmap
        Try
            Using ms As New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(LocalFile))
                Banner = New Bitmap(ms)
            End Using
        Catch ex As Exception
            gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "The ad " & Name & " cannot be shown: " & ex.Message)
            Exit Sub
        End Try
        If picAd Is Nothing Then
            picAd = New PictureBox With {.Dock = DockStyle.Top, .SizeMode = PictureBoxSizeMode.CenterImage, .Cursor = Cursors.Hand}
            Controls.Add(picAd)
        End If
        picAd.Image = Banner
        picAd.Visible = True
        picAd.Height = Banner.Height
        AdID = ID
        AdLink = Link
        Dim p As New BNCSPacket(BNCS_DISPLAYAD)
        p.InsertUInt32(GameArch.IX86)
        p.InsertUInt32(_Config.Account.Client.Product)
        p.InsertUInt32(ID)
        p.InsertCString(Name)
        p.InsertCString(Link)
        Send(p)
        CheckAd()
    End Sub

    ''' <summary>Offline: the banner is hidden until the next ad is shown.</summary>
    Private Sub HideAd()
        If picAd IsNot Nothing Then picAd.Visible = False
    End Sub

    Private Sub picAd_Click(sender As Object, e As EventArgs) Handles picAd.Click
        Try
            OpenShell(AdLink)
        Catch ex As Exception
            gChat.AddChat(GeckoChat.ChatType.ServiceError, My.Resources.PROTOCOL_BNCS, "Could not open " & AdLink & ": " & ex.Message)
        End Try
        Dim p As New BNCSPacket(BNCS_CLICKAD)
        p.InsertUInt32(AdID)
        p.InsertUInt32(0)
        Send(p)
    End Sub

#End Region

#Region "Cookies"

    ''' <summary>0x23: id, time, name, value kept in the cookie jar.</summary>
    Private Sub OnWriteCookie(ByVal r As BNCSReader)
        Dim ID As UInteger = r.ReadUInt32
        Dim Time As UInteger = r.ReadUInt32
        Dim Name As String = r.ReadCString
        BakeCookie(ID, Time, Name, r.ReadCString)
    End Sub

    ''' <summary>0x24: id, time, name; answered with the jar's id, time and value (the asked id and time and "" when it has none).</summary>
    Private Sub OnReadCookie(ByVal r As BNCSReader)
        Dim ID As UInteger = r.ReadUInt32
        Dim Time As UInteger = r.ReadUInt32
        Dim Value As String = String.Empty
        EatCookie(ID, Time, r.ReadCString, Value)
        Dim p As New BNCSPacket(BNCS_READCOOKIE)
        p.InsertUInt32(ID)
        p.InsertUInt32(Time)
        p.InsertCString(Value)
        Send(p)
    End Sub

#End Region

#Region "Help ▸ Trouble"

    ''' <summary>Leaves the server, so that the ban finds the profile offline; GetBanned is next.</summary>
    Public Sub ReadyBan()
        If Client IsNot Nothing Then BNCS_Disconnect(False)
        _ReadyForBan = True
        gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Prepared for a temporary ban: the profile is offline. Help > " & My.Resources.MAIN_FTPBAN_MENU_GETBANNED.TrimEnd("."c) & " asks the server for files until it refuses the connection.")
    End Sub

    ''' <summary>Asks the server for the icons file again and again until it refuses, each request reported in the chat.</summary>
    Public Sub GetBanned()
        _ReadyForBan = False
        Dim LocalFile As String = AppTemp & "\Ban\" & IconsFile
        gChat.AddChat(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, "Asking " & _Config.Server & " for " & IconsFile & " until it refuses...")
        RunInBackground(Sub()
                            For n As Integer = 1 To BAN_REQUESTS
                                If My.Computer.FileSystem.FileExists(LocalFile) Then My.Computer.FileSystem.DeleteFile(LocalFile)
                                Dim Result As String = Fetch(LocalFile, Nothing)
                                If Result.Length > 0 Then
                                    Report(GeckoChat.ChatType.ServiceSuccess, "File request " & n & " refused (" & Result & "): the server has banned this connection for a while.")
                                    Exit Sub
                                End If
                                Report(GeckoChat.ChatType.ServiceInfo, "File request " & n & ": " & IconsFile & " received.")
                            Next
                            Report(GeckoChat.ChatType.ServiceError, "The server still answers after " & BAN_REQUESTS & " file requests: no ban.")
                        End Sub)
    End Sub

#End Region

End Class
