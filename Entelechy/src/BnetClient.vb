''' <summary>
''' One profile's Battle.net client: the control frmMain puts in each tab. It holds the profile (Config), the chat view
''' (gChat), the user list, the whisper area and the send box.
''' </summary>
Public Class BnetClient

    Public Enum GameType As UInteger
        NONE = 0
        DRTL = &H4452544CUI
        DSHR = &H44534852UI
        D2DV = &H44324456UI
        D2XP = &H44325850UI
        DIII = &H44494949UI
        STAR = &H53544152UI
        SEXP = &H53455850UI
        SSHR = &H53534852UI
        JSTR = &H4A535452UI
        SCII = &H53434949UI
        W2BN = &H5732424EUI
        WAR3 = &H57415233UI
        W3XP = &H57335850UI
        WOW = &H574F5720UI
    End Enum

    Public Enum GameArch As UInteger
        IX86 = &H49583836UI
        PMAC = &H504D4143UI
        XMAC = &H584D4143UI
    End Enum

    Public Enum ProxyType
        HTTP
        SOCKS4
        SOCKS5
    End Enum

    Public Structure ProductKey
        Public ProductVal As UInt32
        Public PublicVal As UInt32
        Public PrivateVal As UInt32
        Public PrivateVal26 As Byte()
    End Structure

    Public Structure W3IconList
        Public Name As String
        Public Icon As String
        Public Wins As Integer
        Public Enabled As Integer
    End Structure

    Public Class cBNetData
        Public UniqueName As String = String.Empty
    End Class

    Public Class cConfig
        Public Parent As BnetClient
        Public Server As String = String.Empty
        Public AutoConnect As Boolean
        Public AutoAway As Byte
        Public UTF8 As Boolean
        Public WhisFwd As String = String.Empty
        Public LogChat As Boolean
        Public PingSpoof As UInteger
        Public AutoReconnect As Boolean = True
        Public DefaultReconnect As UInteger = 3
        Public RefusedReconnect As UInteger = 7200
        Public ResetReconnect As UInteger = 1800
        Public VerByte As UInteger
        Public HashPath As String = String.Empty
        Public SquelchList As New ArrayList
        Public TagSquelchList As New ArrayList
        Public FilterList As New ArrayList
        Public Account As New cAccount
        Public Display As New cDisplay
        Public Proxy As New cProxy
        Public Idle As New cIdle

        Public Class cAccount
            Public ProfileName As String = Nothing
            Public Username As String = String.Empty
            Public Password As String = String.Empty
            Public EMail As String = String.Empty
            Public StatString As String = String.Empty
            Public HomeChannel As String = String.Empty
            Public Change As New cChange
            Public Client As New cClient
        End Class

        Public Class cChange
            Public PassReset As Boolean
        End Class

        Public Class cClient
            Public Product As GameType = GameType.NONE
            Public Spawn As Boolean
            Public CDKey As ProductKey
            Public EXPKey As ProductKey
            Public D2Realm As Boolean
            Public UDPPlug As Boolean
        End Class

        Public Class cDisplay
            Public PubAway As Boolean
            Public MaxLines As UInteger = 1000
            Public D2Emote As Boolean
            Public JoinLeave As Boolean = True
            Public PreventSpam As Boolean
            Public Emoticons As Boolean = True
            Public TimeStamp As String = "HH:mm:ss"
            Public TimeStampEnabled As Boolean = True
            Public WhisWin As Byte
            Public RichText As Boolean = True
            Public AccountInfo As Boolean = True
            Public GetAds As Boolean
            Public UI As New cUI
        End Class

        Public Class cUI
            Public ListWidth As UInteger = 180
            Public PreWidth As UInteger
            Public SendWidth As UInteger
            Public WhisperWidth As UInteger = 200
            Public CustomCSS As String = String.Empty
        End Class

        Public Class cProxy
            Public Use As Boolean
            Public IP As Net.IPAddress = Net.IPAddress.Loopback
            Public Port As UShort = 1080
            Public Ver As ProxyType = ProxyType.HTTP
            Public User As String = String.Empty
            Public Pass As String = String.Empty
        End Class

        Public Class cIdle
            Public IdleOn As Boolean
            Public IdleTime As UShort = 20
            Public IdleOnSong As Boolean
            Public IdleText As String = String.Empty
        End Class
    End Class

    Private _Config As New cConfig
    Private _Status As Integer = 0
    Private _Channel As String = String.Empty

    Public Index As Integer
    Public BNetData As New cBNetData
    Public ThumbView As Microsoft.WindowsAPICodePack.Taskbar.TabbedThumbnail
    Public W3Icons As W3IconList()
    Public sChessOpponents As New List(Of String)

    Public Sub New()
        InitializeComponent()
        Me.Name = "BnetClient"
        pnlWhispers.Tag = New Object() {Me}
    End Sub

    ''' <summary>The profile. Setting it applies the display options to the chat view.</summary>
    Public Property Config As cConfig
        Get
            Return _Config
        End Get
        Set(value As cConfig)
            _Config = value
            If value Is Nothing Then Exit Property
            With value.Display
                gChat.Emoticons = .Emoticons
                gChat.RichText = .RichText
                gChat.MaxLines = .MaxLines
                gChat.TimeStampFormat = .TimeStamp
                gChat.ToggleTimestamps(.TimeStampEnabled)
                gChat.ToggleJoinLeave(.JoinLeave)
                If .UI.ListWidth > 0 AndAlso splChat.Width > .UI.ListWidth Then splChat.SplitterDistance = splChat.Width - CInt(.UI.ListWidth)
                If .UI.CustomCSS.Length > 0 Then gChat.SetCSS(.UI.CustomCSS.Replace("\n", vbNewLine))
            End With
            gChat.LogFile = If(value.LogChat, AppData & "\Logs\" & value.Account.ProfileName & "\" & Now.ToString("yyyy'-'MM'-'dd") & ".html", String.Empty)
        End Set
    End Property

    ''' <summary>The tab icon: 0/1 offline, above 1 connecting or online.</summary>
    Public ReadOnly Property Status As Integer
        Get
            Return _Status
        End Get
    End Property

    Public ReadOnly Property IsOnline As Boolean
        Get
            Return _Status > 1 AndAlso _Channel.Length > 0
        End Get
    End Property

    Public ReadOnly Property Channel As String
        Get
            Return _Channel
        End Get
    End Property

    Public Function AtBottom() As Boolean
        Return gChat.AtBottom
    End Function

    Public Sub ToBottom()
        gChat.ToBottom()
    End Sub

    Private _ReadyForBan As Boolean

    ''' <summary>True after ReadyBan: the next GetBanned triggers the file-transfer ban.</summary>
    Public ReadOnly Property IsReadyForBan As Boolean
        Get
            Return _ReadyForBan
        End Get
    End Property

    ''' <summary>Opens the user's profile (BNProfile, or W3Profile for WAR3/W3XP) in Container, or in a new window (BnetClient.Profiles.vb).</summary>
    Public Sub GetUIProfile(ByVal Username As String, Optional ByVal Container As Object = Nothing)
        ShowProfile(Username, Container)
    End Sub

    ''' <summary>A WARCRAFTGENERAL (0x44) request with one DWORD and no answer, such as WID_SETICON.</summary>
    Public Sub BNCS_WARCRAFTGENERAL_Send(ByVal Request As Byte, ByVal Value As UInteger)
        Dim p As New BNCSPacket(BNCS_WARCRAFTGENERAL)
        p.InsertByte(Request)
        p.InsertUInt32(Value)
        Send(p)
    End Sub

    ''' <summary>Applies the colours and font of the chat sheet's body to the send box, the user list and the client.</summary>
    Public Sub ParseCSS()
        Dim CSS As New clsCSS(If(String.IsNullOrEmpty(_Config.Display.UI.CustomCSS), DefaultCSS, _Config.Display.UI.CustomCSS))
        Dim Body As clsCSS.ElementList.Element = CSS.Elements.Find("body")
        If String.IsNullOrEmpty(Body.Name) Then Exit Sub
        Dim Back As Color = ColorStrToColor(Body.Styles.Find("background-color").Value)
        Dim Fore As Color = ColorStrToColor(Body.Styles.Find("color").Value)
        If Not Back.IsEmpty Then
            Back = Color.FromArgb(255, Back)
            txtSend.BackColor = Back
            lvUsers.BackColor = Back
            BackColor = Back
        End If
        If Not Fore.IsEmpty Then
            Fore = Color.FromArgb(255, Fore)
            txtSend.ForeColor = Fore
            lvUsers.ForeColor = Fore
        End If
        Dim Family As String = Body.Styles.Find("font-family").Value
        Dim Size As String = Body.Styles.Find("font-size").Value
        If Not String.IsNullOrEmpty(Family) OrElse Not String.IsNullOrEmpty(Size) Then
            Dim em As Single = txtSend.Font.SizeInPoints
            Dim m = System.Text.RegularExpressions.Regex.Match(If(Size, String.Empty), "^([\d.]+)\s*(pt|px)?$")
            If m.Success Then em = CSng(Double.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture) * If(m.Groups(2).Value = "px", 0.75, 1))
            Dim f As New Font(If(String.IsNullOrEmpty(Family), txtSend.Font.FontFamily.Name, Family.Split(","c)(0).Trim(""""c, "'"c, " "c)), em)
            txtSend.Font = f
            lvUsers.Font = f
        End If
    End Sub

End Class
