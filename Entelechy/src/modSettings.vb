''' <summary>
''' Keeps every profile, product key, version byte and refresh account in one Settings.xml under
''' Entelechy.AppData, mapping each profile between a BnetClient.cConfig and a PROFILE element keyed
''' by a numeric ID attribute. Each public routine loads the whole file, reads or edits the tree
''' and, when it changes something, writes the whole tree back, so no state is cached between calls.
''' SaveSettings and LoadSettings mirror one schema (BNET, CONFIGURATION and IDLE under PROFILE).
''' CreateKeyFromStruct and the PRIVATE parsers share one key format: a decimal number or ten
''' dash-separated hex bytes. Most writers that find no file start from the CreateGenericFile
''' skeleton, the reordering and removal routines then do nothing, and most readers fall back to
''' zero, a fresh config or a placeholder.
''' </summary>
Module modSettings
    ''' <summary>
    ''' Counts only children named PROFILE, so other elements under PROFILES are ignored; a missing
    ''' file, a missing PROFILES element or any load or parse failure caught below all give 0.
    ''' </summary>
    Public Function ProfileCount() As Integer
        Try
            If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
                Dim EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
                Dim xPROFILES = EntelechySettings.Element("PROFILES")
                Dim iCount As UInteger = 0
                If xPROFILES Is Nothing Then
                    iCount = 0
                Else
                    For Each xChild As XElement In xPROFILES.Elements()
                        If xChild.Name = "PROFILE" Then
                            iCount += 1
                        End If
                    Next
                End If
                Return iCount
            Else
                Return 0
            End If
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Moves the profile whose ID is Index to NewIndex and shifts the profiles in between by one so
    ''' the IDs stay a gapless run; e.g. IDs 0..3 with Index 1 and NewIndex 3 end as old 2→1, old
    ''' 3→2, old 1→3. IDs are compared through CDbl, so every PROFILE needs a numeric ID attribute,
    ''' and each ID is assumed unique since every inner search stops at its first match.
    ''' </summary>
    Public Sub InsertSettings(ByVal Index As Integer, ByVal NewIndex As Integer)
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            Dim EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xPROFILES = EntelechySettings.Element("PROFILES")
            If xPROFILES Is Nothing = False Then
                ' FirstOrDefault takes the first PROFILE with that ID; because of CDbl, text such
                ' as "2.0" also equals 2.
                Dim x = (From xItem As XElement In xPROFILES.Elements() Where xItem.Name = "PROFILE" And CDbl(xItem.Attribute("ID").Value) = Index Select xItem).FirstOrDefault
                ' No profile with that ID: leave without saving. Equal indexes fall through both
                ' branches below and just rewrite the file unchanged.
                If x Is Nothing Then
                    Exit Sub
                Else
                    ' Moving forward: each profile from Index+1 up to NewIndex slides down by one.
                    ' Ascending order is needed because the value searched next (i+1) is always
                    ' above every value already written, so a renumbered profile is never picked
                    ' up twice, and the moved profile, still at Index, is never matched since i+1
                    ' never equals Index.
                    If Index < NewIndex Then
                        'Decrement others up.
                        For i = Index To NewIndex - 1
                            For Each xChild As XElement In xPROFILES.Elements()
                                If xChild.Name = "PROFILE" And CDbl(xChild.Attribute("ID").Value) = i + 1 Then
                                    xChild.Attribute("ID").Value = i
                                    Exit For
                                End If
                            Next
                        Next
                        ' The moved profile gets its target ID only now; doing it before the loop
                        ' would let the search for NewIndex find it instead of the profile that
                        ' sat there.
                        x.Attribute("ID").Value = NewIndex
                    ElseIf Index > NewIndex Then
                        'Increment others down.
                        For i As Integer = Index - 1 To NewIndex Step -1
                            ' Moving back: runs from Index-1 down to NewIndex, turning i into i+1.
                            ' Descending order matters: walking upward would set ID i to i+1, and
                            ' the next search for i+1 could hit that same profile first in
                            ' document order and bump it again.
                            For Each xChild As XElement In xPROFILES.Elements()
                                If xChild.Name = "PROFILE" And CDbl(xChild.Attribute("ID").Value) = i Then
                                    xChild.Attribute("ID").Value = i + 1
                                    Exit For
                                End If
                            Next
                        Next
                        ' Assigned last for the same reason as above, so the search for NewIndex
                        ' finds the profile that held it, not the one being moved.
                        x.Attribute("ID").Value = NewIndex
                    End If
                End If
            End If
            ' Also reached when PROFILES is absent, in which case the loaded tree is written back
            ' as it was.
            EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
        End If
    End Sub

    ''' <summary>
    ''' Replaces the caller's Settings with a fresh cConfig and fills it from the PROFILE whose ID
    ''' equals Index; every value is read only if its element or attribute exists, so anything
    ''' missing keeps whatever a new cConfig holds. Conversions such as CBool, CByte, CUInt and
    ''' Enum.Parse are not guarded here, so a present but malformed value throws to the caller.
    ''' GENERAL values are applied even when no profile matches.
    ''' </summary>
    Public Sub LoadSettings(ByVal Index As Integer, ByRef Settings As BnetClient.cConfig)
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            Dim xEntelechy = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xPROFILES = xEntelechy.Element("PROFILES")

            ' Assigned before the profile lookup so the caller gets a new object rather than its
            ' old values even when Index matches no profile.
            Settings = New BnetClient.cConfig
            If xPROFILES Is Nothing = False Then
                Dim x = (From xFind As XElement In xPROFILES.Elements() Where xFind.Name = "PROFILE" And CDbl(xFind.Attribute("ID").Value) = Index Select xFind).FirstOrDefault
                If x Is Nothing = False Then
                    If Not x.Attribute("NAME") Is Nothing Then Settings.Account.ProfileName = x.Attribute("NAME").Value
                    If Not x.Element("BNET") Is Nothing Then
                        Dim xBNET = x.Element("BNET")
                        If Not xBNET.Element("ACCOUNT") Is Nothing Then
                            Dim xACCOUNT = xBNET.Element("ACCOUNT")
                            If Not xACCOUNT.Element("ACCOUNT") Is Nothing Then Settings.Account.Username = xACCOUNT.Element("ACCOUNT").Value
                            If Not xACCOUNT.Element("PASSWORD") Is Nothing Then Settings.Account.Password = xACCOUNT.Element("PASSWORD").Value
                            ' Checked after PASSWORD so PASSCRYPT, the form SaveSettings writes,
                            ' wins over a plain PASSWORD when both exist.
                            If Not xACCOUNT.Element("PASSCRYPT") Is Nothing Then Settings.Account.Password = StoredPassword.Decrypt(xACCOUNT.Element("PASSCRYPT").Value)
                            If Not xACCOUNT.Element("EMAIL") Is Nothing Then Settings.Account.EMail = xACCOUNT.Element("EMAIL").Value
                        End If
                        If Not xBNET.Element("CONNECTION") Is Nothing Then
                            Dim xCONNECTION = xBNET.Element("CONNECTION")
                            If Not xCONNECTION.Element("PRODUCT") Is Nothing Then
                                ' Enum.Parse matches the element text against GameType member
                                ' names, the same text SaveSettings writes with ToString; text
                                ' naming no member throws.
                                Settings.Account.Client.Product = CType([Enum].Parse(GetType(BnetClient.GameType), xCONNECTION.Element("PRODUCT").Value), BnetClient.GameType)
                            End If
                            If Not xCONNECTION.Element("PRODUCT") Is Nothing AndAlso xCONNECTION.Element("PRODUCT").HasAttributes Then
                                If Not xCONNECTION.Element("PRODUCT").Attribute("SPAWN") Is Nothing Then Settings.Account.Client.Spawn = xCONNECTION.Element("PRODUCT").Attribute("SPAWN").Value
                            End If
                            If Not xCONNECTION.Element("STATSTRING") Is Nothing Then
                                Settings.Account.StatString = xCONNECTION.Element("STATSTRING").Value
                            End If
                            If Not xCONNECTION.Element("CDKEY") Is Nothing Then
                                ' Structured form with PRODUCT, PUBLIC and PRIVATE children as
                                ' written by CreateKeyFromStruct; otherwise the element's whole
                                ' text is a key string handed to clsKey.
                                If xCONNECTION.Element("CDKEY").HasElements Then
                                    'PRODUCT, PUBLIC, PRIVATE
                                    If Not xCONNECTION.Element("CDKEY").Element("PRODUCT") Is Nothing Then Settings.Account.Client.CDKey.ProductVal = xCONNECTION.Element("CDKEY").Element("PRODUCT")
                                    If Not xCONNECTION.Element("CDKEY").Element("PUBLIC") Is Nothing Then Settings.Account.Client.CDKey.PublicVal = xCONNECTION.Element("CDKEY").Element("PUBLIC")
                                    If Not xCONNECTION.Element("CDKEY").Element("PRIVATE") Is Nothing Then
                                        ' PRIVATE holds either a decimal number or ten two-digit
                                        ' hex bytes joined by dashes; e.g.
                                        ' "0A-FF-00-01-02-03-04-05-06-07" splits into 10 parts and
                                        ' becomes bytes &H0A, &HFF, &H00 and so on. A value that
                                        ' is neither leaves both private fields untouched.
                                        Dim PVal As String = xCONNECTION.Element("CDKEY").Element("PRIVATE")
                                        Dim Parts = PVal.Split(CChar("-"))
                                        ' IsNumeric is tested first, so a plain decimal, which has
                                        ' no dashes and splits into one part, never reaches the
                                        ' hex branch.
                                        If IsNumeric(PVal) Then
                                            'Plain number (old).
                                            Settings.Account.Client.CDKey.PrivateVal = CUInt(PVal)
                                        ElseIf Parts.Length = 10 Then
                                            'Completely hexadecimalized.
                                            Settings.Account.Client.CDKey.PrivateVal26 = New Byte(0 To 9) {}
                                            For pval2 = 0 To Parts.Length - 1
                                                Settings.Account.Client.CDKey.PrivateVal26(pval2) = Byte.Parse(Parts(pval2), System.Globalization.NumberStyles.HexNumber)
                                            Next
                                        End If
                                    End If
                                Else
                                    'Load this one with clsKey.
                                    Dim k As New clsKey(xCONNECTION.Element("CDKEY").Value)
                                    ' Plain-text key: clsKey parses it and its product, public and
                                    ' private values are copied field by field.
                                    Settings.Account.Client.CDKey.ProductVal = k.Product
                                    Settings.Account.Client.CDKey.PublicVal = k.PublicVal
                                    Settings.Account.Client.CDKey.PrivateVal = k.PrivateVal
                                    Settings.Account.Client.CDKey.PrivateVal26 = k.PrivateVal26
                                End If
                            End If
                            ' EXPKEY is parsed exactly like CDKEY above, into the expansion key
                            ' fields; GrabKeyStruct holds nearly the same logic, so a change to
                            ' the key format has to be made in all three places.
                            If Not xCONNECTION.Element("EXPKEY") Is Nothing Then
                                If xCONNECTION.Element("EXPKEY").HasElements Then
                                    'PRODUCT, PUBLIC, PRIVATE
                                    If Not xCONNECTION.Element("EXPKEY").Element("PRODUCT") Is Nothing Then Settings.Account.Client.EXPKey.ProductVal = xCONNECTION.Element("EXPKEY").Element("PRODUCT")
                                    If Not xCONNECTION.Element("EXPKEY").Element("PUBLIC") Is Nothing Then Settings.Account.Client.EXPKey.PublicVal = xCONNECTION.Element("EXPKEY").Element("PUBLIC")
                                    If Not xCONNECTION.Element("EXPKEY").Element("PRIVATE") Is Nothing Then
                                        Dim PVal As String = xCONNECTION.Element("EXPKEY").Element("PRIVATE")
                                        Dim Parts = PVal.Split(CChar("-"))
                                        If IsNumeric(PVal) Then
                                            'Plain number (old).
                                            Settings.Account.Client.EXPKey.PrivateVal = CUInt(PVal)
                                        ElseIf Parts.Length = 10 Then
                                            'Completely hexadecimalized.
                                            Settings.Account.Client.EXPKey.PrivateVal26 = New Byte(0 To 9) {}
                                            For pval2 = 0 To Parts.Length - 1
                                                Settings.Account.Client.EXPKey.PrivateVal26(pval2) = Byte.Parse(Parts(pval2), System.Globalization.NumberStyles.HexNumber)
                                            Next
                                        End If
                                    End If
                                Else
                                    'Load this one with clsKey.
                                    Dim k As New clsKey(xCONNECTION.Element("EXPKEY").Value)
                                    Settings.Account.Client.EXPKey.ProductVal = k.Product
                                    Settings.Account.Client.EXPKey.PublicVal = k.PublicVal
                                    Settings.Account.Client.EXPKey.PrivateVal = k.PrivateVal
                                    Settings.Account.Client.EXPKey.PrivateVal26 = k.PrivateVal26
                                End If
                            End If
                            If Not xCONNECTION.Element("HOMECHANNEL") Is Nothing Then Settings.Account.HomeChannel = xCONNECTION.Element("HOMECHANNEL").Value
                            If Not xCONNECTION.Element("SERVER") Is Nothing Then Settings.Server = xCONNECTION.Element("SERVER").Value
                            ' Fallback display name when the profile had no NAME attribute and
                            ' ProfileName is still Nothing: Username@Server when no gateway list
                            ' is available, otherwise Username@ plus GetGatewayName for that
                            ' server, flagged with whether the product is WAR3 or W3XP. It sits
                            ' inside the CONNECTION block after SERVER is read, so it runs only
                            ' when BNET and CONNECTION exist.
                            If Settings.Account.ProfileName Is Nothing Then
                                If BNServerNames.GetGateways Is Nothing Then
                                    Settings.Account.ProfileName = String.Concat(Settings.Account.Username, "@", Settings.Server)
                                Else
                                    Settings.Account.ProfileName = String.Concat(Settings.Account.Username, "@", BNServerNames.GetGatewayName(Settings.Server, Settings.Account.Client.Product = BnetClient.GameType.WAR3 Or Settings.Account.Client.Product = BnetClient.GameType.W3XP))
                                End If
                            End If
                            If Not xCONNECTION.Element("D2REALM") Is Nothing Then Settings.Account.Client.D2Realm = CBool(xCONNECTION.Element("D2REALM").Value)
                        End If
                    End If
                    If Not x.Element("CONFIGURATION") Is Nothing Then
                        Dim xConfig = x.Element("CONFIGURATION")
                        If Not xConfig.Element("CHAT") Is Nothing Then
                            Dim xCHAT = xConfig.Element("CHAT")
                            If Not xCHAT.Element("PUBAWAY") Is Nothing Then Settings.Display.PubAway = CBool(xCHAT.Element("PUBAWAY").Value)
                            ' CByte limits AUTOAWAY to 0–255; larger or negative text throws.
                            If Not xCHAT.Element("AUTOAWAY") Is Nothing Then Settings.AutoAway = CByte(xCHAT.Element("AUTOAWAY").Value)
                            If Not xCHAT.Element("UTF8") Is Nothing Then Settings.UTF8 = CBool(xCHAT.Element("UTF8").Value)
                            If Not xCHAT.Element("WHISFWD") Is Nothing Then Settings.WhisFwd = xCHAT.Element("WHISFWD").Value
                            If Not xCHAT.Element("MAXLINES") Is Nothing Then Settings.Display.MaxLines = CUInt(xCHAT.Element("MAXLINES").Value)
                            ' Clamped to 10..50000 whether or not MAXLINES was present, so 5
                            ' becomes 10 and 100000 becomes 50000; a fresh cConfig's default is
                            ' clamped too.
                            If Settings.Display.MaxLines < 10 Then Settings.Display.MaxLines = 10
                            If Settings.Display.MaxLines > 50000 Then Settings.Display.MaxLines = 50000
                            If Not xCHAT.Element("D2EMOTE") Is Nothing Then Settings.Display.D2Emote = CBool(xCHAT.Element("D2EMOTE").Value)
                            If Not xCHAT.Element("JOINLEAVE") Is Nothing Then Settings.Display.JoinLeave = CBool(xCHAT.Element("JOINLEAVE").Value)
                            If Not xCHAT.Element("LOGCHAT") Is Nothing Then Settings.LogChat = CBool(xCHAT.Element("LOGCHAT").Value)
                            If Not xCHAT.Element("SPAM") Is Nothing Then Settings.Display.PreventSpam = CBool(xCHAT.Element("SPAM").Value)
                            If Not xCHAT.Element("EMOTICONS") Is Nothing Then Settings.Display.Emoticons = CBool(xCHAT.Element("EMOTICONS").Value)
                        End If
                        If Not xConfig.Element("UI") Is Nothing Then
                            Dim xUI = xConfig.Element("UI")
                            If Not xUI.Element("TIMESTAMP") Is Nothing Then
                                Dim xTIME = xUI.Element("TIMESTAMP")
                                ' ENABLED is assigned from the XAttribute itself, converted to the
                                ' field's type; the TIMESTAMP text is always taken, even when
                                ' empty.
                                If Not xTIME.Attribute("ENABLED") Is Nothing Then Settings.Display.TimeStampEnabled = xTIME.Attribute("ENABLED")
                                Settings.Display.TimeStamp = xTIME.Value
                            End If
                            If Not xUI.Element("WHISWIN") Is Nothing Then Settings.Display.WhisWin = CByte(xUI.Element("WHISWIN").Value)
                            If Not xUI.Element("RICHTEXT") Is Nothing Then Settings.Display.RichText = CBool(xUI.Element("RICHTEXT").Value)
                            If Not xUI.Element("ACCOUNTINFO") Is Nothing Then Settings.Display.AccountInfo = CBool(xUI.Element("ACCOUNTINFO").Value)
                            If Not xUI.Element("LISTWIDTH") Is Nothing Then Settings.Display.UI.ListWidth = CUInt(xUI.Element("LISTWIDTH").Value)
                            If Not xUI.Element("PREWIDTH") Is Nothing Then Settings.Display.UI.PreWidth = CUInt(xUI.Element("PREWIDTH").Value)
                            If Not xUI.Element("SENDWIDTH") Is Nothing Then Settings.Display.UI.SendWidth = CUInt(xUI.Element("SENDWIDTH").Value)
                            If Not xUI.Element("WHISPERWIDTH") Is Nothing Then Settings.Display.UI.WhisperWidth = CUInt(xUI.Element("WHISPERWIDTH").Value)
                            If Not xUI.Element("STYLESHEET") Is Nothing Then Settings.Display.UI.CustomCSS = xUI.Element("STYLESHEET").Value
                        End If
                        If Not xConfig.Element("NETWORK") Is Nothing Then
                            Dim xNETWORK = xConfig.Element("NETWORK")
                            If Not xNETWORK.Element("AUTOCONNECT") Is Nothing Then Settings.AutoConnect = CBool(xNETWORK.Element("AUTOCONNECT").Value)
                            If Not xNETWORK.Element("UDP") Is Nothing Then Settings.Account.Client.UDPPlug = CBool(xNETWORK.Element("UDP").Value)
                            If Not xNETWORK.Element("ADS") Is Nothing Then Settings.Display.GetAds = CBool(xNETWORK.Element("ADS").Value)
                            If Not xNETWORK.Element("PING") Is Nothing Then Settings.PingSpoof = CUInt(xNETWORK.Element("PING").Value)
                            If Not xNETWORK.Element("RECONNECT") Is Nothing Then
                                Dim xRECON = xNETWORK.Element("RECONNECT")
                                If Not xRECON.Attribute("ENABLED") Is Nothing Then Settings.AutoReconnect = CBool(xRECON.Attribute("ENABLED").Value)
                                If Not xRECON.Element("DEFAULT") Is Nothing Then Settings.DefaultReconnect = CUInt(xRECON.Element("DEFAULT").Value)
                                If Not xRECON.Element("REFUSED") Is Nothing Then Settings.RefusedReconnect = CUInt(xRECON.Element("REFUSED").Value)
                                If Not xRECON.Element("RESET") Is Nothing Then Settings.ResetReconnect = CUInt(xRECON.Element("RESET").Value)
                            End If
                            If Not xNETWORK.Element("PROXY") Is Nothing Then
                                Dim xProxy = xNETWORK.Element("PROXY")
                                If Not xProxy.Attribute("ENABLED") Is Nothing Then Settings.Proxy.Use = CBool(xProxy.Attribute("ENABLED").Value)
                                ' The IP text goes through Functions.StrToIP; PORT must fit
                                ' CUShort, 0–65535.
                                If Not xProxy.Element("IP") Is Nothing Then Settings.Proxy.IP = Functions.StrToIP(xProxy.Element("IP").Value)
                                If Not xProxy.Element("PORT") Is Nothing Then Settings.Proxy.Port = CUShort(xProxy.Element("PORT").Value)
                                If Not xProxy.Element("VER") Is Nothing Then
                                    ' Compared upper-cased, so "socks5" or "Socks5" both select
                                    ' SOCKS5; any unrecognised text falls back to HTTP.
                                    Select Case xProxy.Element("VER").Value.ToUpper
                                        Case "HTTP"
                                            Settings.Proxy.Ver = BnetClient.ProxyType.HTTP
                                        Case "SOCKS4"
                                            Settings.Proxy.Ver = BnetClient.ProxyType.SOCKS4
                                        Case "SOCKS5"
                                            Settings.Proxy.Ver = BnetClient.ProxyType.SOCKS5
                                        Case Else
                                            Settings.Proxy.Ver = BnetClient.ProxyType.HTTP
                                    End Select
                                End If
                                If Not xProxy.Element("USER") Is Nothing Then Settings.Proxy.User = xProxy.Element("USER").Value
                                If Not xProxy.Element("PASS") Is Nothing Then Settings.Proxy.Pass = xProxy.Element("PASS").Value
                            End If
                        End If
                        If Not xConfig.Element("SQUELCH") Is Nothing Then
                            Dim xSQUELCH = xConfig.Element("SQUELCH")
                            If xSQUELCH.HasElements Then
                                ' Every child is added regardless of its name (SaveSettings writes
                                ' USER here), appending to the fresh cConfig's list.
                                For Each xUser As XElement In xSQUELCH.Elements
                                    Settings.SquelchList.Add(xUser.Value)
                                Next
                            End If
                        End If
                        ' TAGSQUELCH and FILTER follow the same pattern, holding TAG and TEXT
                        ' children as written by SaveSettings.
                        If Not xConfig.Element("TAGSQUELCH") Is Nothing Then
                            Dim xSQUELCH = xConfig.Element("TAGSQUELCH")
                            If xSQUELCH.HasElements Then
                                For Each xTag As XElement In xSQUELCH.Elements
                                    Settings.TagSquelchList.Add(xTag.Value)
                                Next
                            End If
                        End If
                        If Not xConfig.Element("FILTER") Is Nothing Then
                            Dim xFILTER = xConfig.Element("FILTER")
                            If xFILTER.HasElements Then
                                For Each xPhrase As XElement In xFILTER.Elements
                                    Settings.FilterList.Add(xPhrase.Value)
                                Next
                            End If
                        End If
                    End If
                    If Not x.Element("IDLE") Is Nothing Then
                        Dim xIdle = x.Element("IDLE")
                        ' Any attribute on IDLE is taken to mean ENABLED is present; with no
                        ' attributes idling is off.
                        If xIdle.HasAttributes Then
                            Settings.Idle.IdleOn = CBool(xIdle.Attribute("ENABLED").Value)
                        Else
                            Settings.Idle.IdleOn = False
                        End If
                        If Not xIdle.Element("TIME") Is Nothing Then
                            ' A TIME of 0 or less falls back to 20, so "0" gives 20 and "15" gives
                            ' 15; IIf evaluates both branches, and the result must fit CUShort.
                            Settings.Idle.IdleTime = CUShort(IIf(CDbl(xIdle.Element("TIME").Value) > 0, xIdle.Element("TIME").Value, 20))
                            ' As with IDLE, any attribute on TIME is taken to mean SONG is
                            ' present; otherwise IdleOnSong is off.
                            If xIdle.Element("TIME").HasAttributes Then
                                Settings.Idle.IdleOnSong = CBool(xIdle.Element("TIME").Attribute("SONG").Value)
                            Else
                                Settings.Idle.IdleOnSong = False
                            End If
                        End If
                        If Not xIdle.Element("TEXT") Is Nothing Then Settings.Idle.IdleText = xIdle.Element("TEXT").Value
                    End If
                End If
            End If
            ' Read outside the profile lookup, so it applies even when Index matched nothing; the
            ' product is then whatever the fresh cConfig holds.
            If Not xEntelechy.Element("GENERAL") Is Nothing Then
                Dim xGeneral = xEntelechy.Element("GENERAL")
                ' The version byte is looked up by product name plus _VERBYTE, e.g. WAR3_VERBYTE
                ' as written by SetVerbyte; NONE forces 0, and a missing entry leaves VerByte
                ' untouched.
                If Settings.Account.Client.Product = BnetClient.GameType.NONE Then
                    Settings.VerByte = 0
                ElseIf Not xGeneral.Element(Settings.Account.Client.Product.ToString & "_VERBYTE") Is Nothing Then
                    Settings.VerByte = CUInt(xGeneral.Element(Settings.Account.Client.Product.ToString & "_VERBYTE").Value)
                End If
                If Not xGeneral.Element("HASHPATH") Is Nothing Then Settings.HashPath = xGeneral.Element("HASHPATH").Value
            End If
            ' An absent or empty HASHPATH defaults to the Hashes folder under AppData with a
            ' trailing backslash; this only happens when the file exists.
            If String.IsNullOrEmpty(Settings.HashPath) Then Settings.HashPath = Entelechy.AppData & "\Hashes\"
        Else
            ' No settings file: the caller still gets a new cConfig, but HashPath is not defaulted
            ' on this path.
            Settings = New BnetClient.cConfig
        End If
    End Sub

    ''' <summary>
    ''' Parses one key element into a ProductKey by the same rules as LoadSettings: structured
    ''' PRODUCT/PUBLIC/PRIVATE children, or plain text parsed by clsKey. Unlike the inline copies it
    ''' clears the private form it did not read (PrivateVal26 to Nothing for a decimal, PrivateVal
    ''' to 0 for hex bytes), so CreateKeyFromStruct writes the matching form. A Nothing source
    ''' returns the default ProductKey.
    ''' </summary>
    Public Function GrabKeyStruct(ByRef xSource As XElement) As BnetClient.ProductKey
        GrabKeyStruct = Nothing
        If xSource Is Nothing = False Then
            If xSource.HasElements Then
                'PRODUCT, PUBLIC, PRIVATE
                If Not xSource.Element("PRODUCT") Is Nothing Then GrabKeyStruct.ProductVal = xSource.Element("PRODUCT")
                If Not xSource.Element("PUBLIC") Is Nothing Then GrabKeyStruct.PublicVal = xSource.Element("PUBLIC")
                If Not xSource.Element("PRIVATE") Is Nothing Then
                    Dim PVal As String = xSource.Element("PRIVATE")
                    Dim Parts = PVal.Split(CChar("-"))
                    If IsNumeric(PVal) Then
                        'Plain number (old).
                        GrabKeyStruct.PrivateVal = CUInt(PVal)
                        GrabKeyStruct.PrivateVal26 = Nothing
                    ElseIf Parts.Length = 10 Then
                        'Completely hexadecimalized.
                        GrabKeyStruct.PrivateVal26 = New Byte(0 To 9) {}
                        For pval2 = 0 To Parts.Length - 1
                            GrabKeyStruct.PrivateVal26(pval2) = Byte.Parse(Parts(pval2), Globalization.NumberStyles.HexNumber)
                        Next
                        GrabKeyStruct.PrivateVal = 0
                    End If
                End If
            Else
                'Load this one with clsKey.
                Dim k As New clsKey(xSource.Value)
                GrabKeyStruct.ProductVal = k.Product
                GrabKeyStruct.PublicVal = k.PublicVal
                GrabKeyStruct.PrivateVal = k.PrivateVal
                GrabKeyStruct.PrivateVal26 = k.PrivateVal26
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the structured key element named Product with PRODUCT, PUBLIC and PRIVATE children.
    ''' PrivateVal26 being Nothing selects the decimal PrivateVal; otherwise BitConverter.ToString
    ''' writes uppercase hex pairs joined by dashes, e.g. {&amp;H0A, &amp;HFF} as "0A-FF", so ten
    ''' bytes give the ten-part text the loaders split back.
    ''' </summary>
    Public Function CreateKeyFromStruct(ByVal Product As String, ByRef kStruct As BnetClient.ProductKey) As XElement
        If kStruct.PrivateVal26 Is Nothing Then
            Return New XElement(Product, New XElement("PRODUCT", kStruct.ProductVal), New XElement("PUBLIC", kStruct.PublicVal), New XElement("PRIVATE", kStruct.PrivateVal))
        Else
            Return New XElement(Product, New XElement("PRODUCT", kStruct.ProductVal), New XElement("PUBLIC", kStruct.PublicVal), New XElement("PRIVATE", BitConverter.ToString(kStruct.PrivateVal26)))
        End If
    End Function

    ''' <summary>
    ''' Returns the children of GENERAL's EXP_KEYS list when Expansion is True, else of CD_KEYS.
    ''' When the file or the list is missing the result is a single placeholder NONE element, so a
    ''' missing list never yields an empty sequence; an existing but empty list does.
    ''' </summary>
    Public Function GetCDKeys(ByVal Expansion As Boolean) As IEnumerable(Of XElement)
        GetCDKeys = {New XElement("NONE")}
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            Dim EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xGeneral = EntelechySettings.Element("GENERAL")
            Dim xKeys As XElement
            If Expansion Then
                xKeys = xGeneral.Element("EXP_KEYS")
            Else
                xKeys = xGeneral.Element("CD_KEYS")
            End If
            If xKeys Is Nothing Then
                ' Exit Function returns the NONE placeholder assigned at the start.
                Exit Function
            Else
                Return xKeys.Elements
            End If
        End If
    End Function

    ''' <summary>
    ''' Plain-text path only: clsKey parses the key string and its four values are copied as clsKey
    ''' exposes them, so which private form CreateKeyFromStruct later writes depends on whether
    ''' clsKey's PrivateVal26 is Nothing.
    ''' </summary>
    Public Function KeyToStruct(ByVal sKey As String) As BnetClient.ProductKey
        Dim k As New clsKey(sKey)
        KeyToStruct.ProductVal = k.Product
        KeyToStruct.PublicVal = k.PublicVal
        KeyToStruct.PrivateVal = k.PrivateVal
        KeyToStruct.PrivateVal26 = k.PrivateVal26
    End Function

    ''' <summary>
    ''' Turns sKey into a structured element named after the product and adds it to GENERAL's key
    ''' list unless an equal key is already there. D2XP and W3XP go to EXP_KEYS, every other product
    ''' to CD_KEYS; a missing file starts from the generic skeleton, and a missing list is created
    ''' holding just this key.
    ''' </summary>
    Public Sub AddCDKey(ByVal sKey As String, ByVal Product As BnetClient.GameType)
        Dim sProd As String = Product.ToString
        Dim kStruct = KeyToStruct(sKey)
        Dim nKey As XElement = CreateKeyFromStruct(sProd, kStruct)
        Dim EntelechySettings As XElement
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
        Else
            EntelechySettings = CreateGenericFile()
        End If
        Dim xGeneral = EntelechySettings.Element("GENERAL")
        Dim xKeys As XElement
        If Product = BnetClient.GameType.D2XP Or Product = BnetClient.GameType.W3XP Then
            xKeys = xGeneral.Element("EXP_KEYS")
        Else
            xKeys = xGeneral.Element("CD_KEYS")
        End If
        If xKeys Is Nothing Then
            If Product = BnetClient.GameType.D2XP Or Product = BnetClient.GameType.W3XP Then
                xGeneral.Add(New XElement("EXP_KEYS", nKey))
            Else
                xGeneral.Add(New XElement("CD_KEYS", nKey))
            End If
            EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
        Else
            Dim bKeyFound As Boolean = False
            ' Duplicate check: structured entries are compared with XNode.DeepEquals, so name,
            ' child order and text must all match; plain-text entries are re-parsed and rebuilt
            ' under their own element name first, so a key stored in the older text form still
            ' counts as a duplicate.
            For Each xChild As XElement In xKeys.Elements()
                If xChild.HasElements Then
                    If XNode.DeepEquals(xChild, nKey) Then
                        bKeyFound = True
                        Exit For
                    Else
                        Continue For
                    End If
                Else
                    Dim kStuff = KeyToStruct(xChild.Value)
                    Dim kChild As XElement = CreateKeyFromStruct(xChild.Name.ToString, kStuff)
                    EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
                    If XNode.DeepEquals(kChild, nKey) Then
                        bKeyFound = True
                        Exit For
                    End If
                End If
            Next
            ' Saved only when the key was actually added.
            If bKeyFound = False Then
                xKeys.Add(nKey)
                EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the first entry in the product's key list whose serialised XML equals the element
    ''' built from sKey, then saves. Because the comparison is on ToString, only structured entries
    ''' written the same way match; plain-text entries have no child elements and so never match.
    ''' Without a settings file or key list nothing happens.
    ''' </summary>
    Public Sub RemCDKey(ByVal sKey As String, ByVal Product As BnetClient.GameType)
        Dim sProd As String = Product.ToString
        Dim kStruct = KeyToStruct(sKey)
        Dim dKey As XElement = CreateKeyFromStruct(sProd, kStruct)
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            Dim EntelechySettings As XElement
            EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xGeneral = EntelechySettings.Element("GENERAL")
            Dim xKeys As XElement
            If Product = BnetClient.GameType.D2XP Or Product = BnetClient.GameType.W3XP Then
                xKeys = xGeneral.Element("EXP_KEYS")
            Else
                xKeys = xGeneral.Element("CD_KEYS")
            End If
            If Not xKeys Is Nothing Then
                For Each xChild As XElement In xKeys.Elements
                    If xChild.ToString = dKey.ToString Then
                        ' Removal happens inside the enumeration, so the routine saves and leaves
                        ' at once rather than continuing over a changed sequence.
                        xChild.Remove()
                        EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Empties PROFILES while keeping GENERAL (keys and version bytes) and REFRESH_ACCOUNTS;
    ''' RemoveAll drops the element's attributes as well as its children. With no file, an empty
    ''' skeleton is written.
    ''' </summary>
    Public Sub ClearSettings()
        Dim EntelechySettings As XElement
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            EntelechySettings.Element("PROFILES").RemoveAll()
        Else
            EntelechySettings = CreateGenericFile()
        End If
        EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
    End Sub

    ''' <summary>
    ''' Builds the complete PROFILE element for Index from Settings and either replaces the profile
    ''' with that ID or appends it. Its element and attribute names mirror what LoadSettings reads,
    ''' so adding a setting means changing both. The password is written only as PASSCRYPT via
    ''' StoredPassword.Encrypt, and both product keys go through CreateKeyFromStruct.
    ''' </summary>
    Public Sub SaveSettings(ByVal Index As Integer, ByRef Settings As BnetClient.cConfig)
        Dim xProfile As XName = "PROFILE"
        ' ID is stored as the decimal text of Index, which the CDbl comparisons elsewhere read
        ' back; CreateSquelchList turns each list into USER, TAG or TEXT children.
        Dim xNew = New XElement(xProfile, New XAttribute("ID", Index.ToString), New XAttribute("NAME", Settings.Account.ProfileName), New XElement("BNET", New XElement("ACCOUNT", New XElement("ACCOUNT", Settings.Account.Username), New XElement("PASSCRYPT", StoredPassword.Encrypt(Settings.Account.Password)), New XElement("EMAIL", Settings.Account.EMail)), New XElement("CONNECTION", New XElement("PRODUCT", New XAttribute("SPAWN", Settings.Account.Client.Spawn), Settings.Account.Client.Product.ToString), New XElement("STATSTRING", Settings.Account.StatString), CreateKeyFromStruct("CDKEY", Settings.Account.Client.CDKey), CreateKeyFromStruct("EXPKEY", Settings.Account.Client.EXPKey), New XElement("HOMECHANNEL", Settings.Account.HomeChannel), New XElement("SERVER", Settings.Server), New XElement("D2REALM", Settings.Account.Client.D2Realm))), New XElement("CONFIGURATION", New XElement("CHAT", New XElement("PUBAWAY", Settings.Display.PubAway), New XElement("AUTOAWAY", Settings.AutoAway), New XElement("UTF8", Settings.UTF8), New XElement("WHISFWD", Settings.WhisFwd), New XElement("MAXLINES", Settings.Display.MaxLines), New XElement("D2EMOTE", Settings.Display.D2Emote), New XElement("JOINLEAVE", Settings.Display.JoinLeave), New XElement("LOGCHAT", Settings.LogChat), New XElement("SPAM", Settings.Display.PreventSpam), New XElement("EMOTICONS", Settings.Display.Emoticons)), New XElement("UI", New XElement("TIMESTAMP", New XAttribute("ENABLED", Settings.Display.TimeStampEnabled), Settings.Display.TimeStamp), New XElement("WHISWIN", Settings.Display.WhisWin), New XElement("RICHTEXT", Settings.Display.RichText), New XElement("ACCOUNTINFO", Settings.Display.AccountInfo), New XElement("LISTWIDTH", Settings.Display.UI.ListWidth), New XElement("PREWIDTH", Settings.Display.UI.PreWidth), New XElement("SENDWIDTH", Settings.Display.UI.SendWidth), New XElement("WHISPERWIDTH", Settings.Display.UI.WhisperWidth), New XElement("STYLESHEET", Settings.Display.UI.CustomCSS)), New XElement("NETWORK", New XElement("AUTOCONNECT", Settings.AutoConnect), New XElement("UDP", Settings.Account.Client.UDPPlug), New XElement("ADS", Settings.Display.GetAds), New XElement("PING", Settings.PingSpoof), New XElement("RECONNECT", New XAttribute("ENABLED", Settings.AutoReconnect), New XElement("DEFAULT", Settings.DefaultReconnect), New XElement("REFUSED", Settings.RefusedReconnect), New XElement("RESET", Settings.ResetReconnect)), New XElement("PROXY", New XAttribute("ENABLED", Settings.Proxy.Use), New XElement("IP", Settings.Proxy.IP), New XElement("PORT", Settings.Proxy.Port), New XElement("VER", Settings.Proxy.Ver.ToString), New XElement("USER", Settings.Proxy.User), New XElement("PASS", Settings.Proxy.Pass))), New XElement("SQUELCH", CreateSquelchList(Settings.SquelchList)), New XElement("TAGSQUELCH", CreateSquelchList(Settings.TagSquelchList, "TAG")), New XElement("FILTER", CreateSquelchList(Settings.FilterList, "TEXT"))), New XElement("IDLE", New XAttribute("ENABLED", Settings.Idle.IdleOn), New XElement("TIME", Settings.Idle.IdleTime, New XAttribute("SONG", Settings.Idle.IdleOnSong)), New XElement("TEXT", Settings.Idle.IdleText)))
        Dim EntelechySettings As XElement
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xProfiles = EntelechySettings.Element("PROFILES")
            ' An existing file without PROFILES gets one added before the search.
            If xProfiles Is Nothing Then
                EntelechySettings.Add(New XElement("PROFILES"))
                xProfiles = EntelechySettings.Element("PROFILES")
            End If
            Dim bExists As Boolean = False
            For Each xChild As XElement In xProfiles.Elements()
                ' Replacing in place keeps the profile's document position; Exit For stops the
                ' walk right after the tree has changed.
                If xChild.Name = "PROFILE" And CDbl(xChild.Attribute("ID").Value) = Index Then
                    bExists = True
                    xChild.ReplaceWith(xNew)
                    Exit For
                End If
            Next
            If bExists = False Then
                xProfiles.Add(xNew)
            End If
        Else
            ' No file: the skeleton's empty PROFILES receives this profile.
            EntelechySettings = CreateGenericFile()
            EntelechySettings.Element("PROFILES").Add(xNew)
        End If
        EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
    End Sub

    ''' <summary>
    ''' Deletes the profile with ID Index and shifts every higher ID down by one so the IDs stay
    ''' gapless; e.g. IDs 0,1,2,3 with Index 1 leave old 2 as 1 and old 3 as 2. If no profile
    ''' matches, the file is saved unchanged.
    ''' </summary>
    Public Sub RemoveSettings(ByVal Index As Integer)
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            Dim EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xProfiles = EntelechySettings.Element("PROFILES")
            For Each xChild As XElement In xProfiles.Elements()
                If xChild.Name = "PROFILE" And CDbl(xChild.Attribute("ID").Value) = Index Then
                    xChild.Remove()
                    ' Renumbering walks PROFILES afresh after the removal, and the outer loop then
                    ' stops, since the node it was walking has been detached.
                    For Each xFind As XElement In xProfiles.Elements()
                        If xFind.Name = "PROFILE" And CDbl(xFind.Attribute("ID").Value) > Index Then
                            Dim xID As XAttribute = xFind.Attribute("ID")
                            ' CDbl(...) - 1 is a Double written back as its text, so 3 becomes
                            ' "2".
                            xID.Value = CDbl(xID.Value) - 1
                        End If
                    Next
                    Exit For
                End If
            Next
            EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
        End If
    End Sub

    ''' <summary>
    ''' Stores VerByte under GENERAL as an element named after the product plus _VERBYTE, replacing
    ''' an existing one of that name or adding it; LoadSettings and ReadVerbyte read the same name.
    ''' A missing file starts from the skeleton.
    ''' </summary>
    Public Sub SetVerbyte(ByVal GameID As BnetClient.GameType, ByVal VerByte As UInteger)
        Dim vb As New XElement((GameID.ToString & "_VERBYTE"), VerByte.ToString)
        Dim EntelechySettings As XElement
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xGeneral = EntelechySettings.Element("GENERAL")
            Dim bExists As Boolean = False
            For Each xChild As XElement In xGeneral.Elements()
                If xChild.Name = (GameID.ToString & "_VERBYTE") Then
                    bExists = True
                    xChild.ReplaceWith(vb)
                    Exit For
                End If
            Next
            If bExists = False Then xGeneral.Add(vb)
        Else
            EntelechySettings = CreateGenericFile()
            EntelechySettings.Element("GENERAL").Add(vb)
        End If
        EntelechySettings.Save(Entelechy.AppData & "\Settings.xml")
    End Sub

    ''' <summary>
    ''' Returns the stored version byte for GameID, or 0 when the file or the entry is missing; the
    ''' element text is converted to UInteger on return.
    ''' </summary>
    Public Function ReadVerbyte(ByVal GameID As BnetClient.GameType) As UInteger
        If My.Computer.FileSystem.FileExists(Entelechy.AppData & "\Settings.xml") Then
            Dim EntelechySettings = XElement.Load(Entelechy.AppData & "\Settings.xml")
            Dim xGeneral = EntelechySettings.Element("GENERAL")
            Dim bExists As Boolean = False
            Dim xClient = xGeneral.Element((GameID.ToString & "_VERBYTE"))
            If xClient Is Nothing Then Return 0
            Return xClient.Value
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Writes the refresh accounts as a REFRESH_ACCOUNTS element replacing any existing one. The
    ''' four arrays are parallel: entry i of each describes the same account, so Passwords, Prods
    ''' and Gateways must be at least as long as Usernames. A Nothing or empty Usernames writes an
    ''' empty block, clearing earlier accounts.
    ''' </summary>
    Public Sub SaveRefreshers(ByVal Usernames() As String, ByVal Passwords() As String, ByVal Prods() As Char, ByVal Gateways() As String)
        Dim xRefresh As New XElement("REFRESH_ACCOUNTS")
        If Not Usernames Is Nothing AndAlso Usernames.Count > 0 Then
            For i = 0 To Usernames.Count - 1
                ' A Nothing password is passed to Encrypt as an empty string; only the PASSCRYPT
                ' form is written.
                Dim xAcc As XElement = New XElement("ACCOUNT", {New XElement("USERNAME", Usernames(i)), New XElement("PASSCRYPT", StoredPassword.Encrypt(If(Passwords(i), String.Empty))), New XElement("PROD", Prods(i)), New XElement("GATEWAY", Gateways(i))})
                xRefresh.Add(xAcc)
            Next
        End If
        Dim EntelechySettings As XElement
        If My.Computer.FileSystem.FileExists(AppData & "\Settings.xml") Then
            EntelechySettings = XElement.Load(AppData & "\Settings.xml")
            Dim bExists As Boolean = False
            For Each xChild As XElement In EntelechySettings.Elements
                If xChild.Name = "REFRESH_ACCOUNTS" Then
                    bExists = True
                    xChild.ReplaceWith(xRefresh)
                    Exit For
                End If
            Next
            ' Appended at root level, beside GENERAL and PROFILES, not inside GENERAL.
            If bExists = False Then EntelechySettings.Add(xRefresh)
        Else
            EntelechySettings = CreateGenericFile()
            EntelechySettings.Add(xRefresh)
        End If

        EntelechySettings.Save(AppData & "\Settings.xml")
    End Sub

    ''' <summary>
    ''' Fills the four parallel arrays from REFRESH_ACCOUNTS, one index per ACCOUNT child in
    ''' document order. Without a settings file the arrays are left as the caller passed them; with
    ''' no block or no ACCOUNT children all four are set to Nothing.
    ''' </summary>
    Public Sub LoadRefreshers(ByRef Usernames() As String, ByRef Passwords() As String, ByRef Prods() As Char, ByRef Gateways() As String)
        If My.Computer.FileSystem.FileExists(AppData & "\Settings.xml") Then
            Dim EntelechySettings As XElement = XElement.Load(AppData & "\Settings.xml")
            If Array.Exists(EntelechySettings.Elements.ToArray, Function(xEl As XElement) xEl.Name = "REFRESH_ACCOUNTS") Then
                ' Only ACCOUNT children count, so the array length and the ReDim below ignore any
                ' other elements.
                Dim Refreshers() = Array.FindAll(EntelechySettings.Element("REFRESH_ACCOUNTS").Elements.ToArray, Function(xEl As XElement) xEl.Name.ToString = "ACCOUNT")
                If Refreshers.Count > 0 Then
                    ReDim Usernames(0 To Refreshers.Count - 1), Passwords(0 To Refreshers.Count - 1), Prods(0 To Refreshers.Count - 1), Gateways(0 To Refreshers.Count - 1)
                    For i = 0 To Refreshers.Count - 1
                        ' Elements(...).Value is the Visual Basic XML value property: the text of
                        ' the first match, or Nothing when there is none, so a missing child
                        ' yields Nothing instead of throwing.
                        Usernames(i) = Refreshers(i).Elements("USERNAME").Value
                        Passwords(i) = Refreshers(i).Elements("PASSWORD").Value
                        ' A plain PASSWORD is read first, and PASSCRYPT, the form SaveRefreshers
                        ' writes, overrides it when present.
                        If Not Refreshers(i).Element("PASSCRYPT") Is Nothing Then Passwords(i) = StoredPassword.Decrypt(Refreshers(i).Element("PASSCRYPT").Value)
                        ' CChar keeps only the first character of the PROD text.
                        Prods(i) = CChar(Refreshers(i).Elements("PROD").Value)
                        Gateways(i) = Refreshers(i).Elements("GATEWAY").Value
                    Next
                Else
                    Usernames = Nothing
                    Passwords = Nothing
                    Prods = Nothing
                    Gateways = Nothing
                End If
            Else
                Usernames = Nothing
                Passwords = Nothing
                Prods = Nothing
                Gateways = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wraps each list item in an element named ElName (USER unless given) and returns them as an
    ''' array that SaveSettings nests inside SQUELCH, TAGSQUELCH or FILTER. The upper bound Count -
    ''' 1 sizes the array to Count items, so an empty list gives a zero-length array and an empty
    ''' parent element.
    ''' </summary>
    Private Function CreateSquelchList(ByVal List As ArrayList, Optional ByVal ElName As String = "USER") As XElement()
        CreateSquelchList = New XElement(List.Count - 1) {}
        For i As Integer = 0 To List.Count - 1
            CreateSquelchList.SetValue(New XElement(ElName, List(i)), i)
        Next
    End Function

    ''' <summary>
    ''' Builds, without saving, the minimal tree SETTINGS holding GENERAL (with empty CD_KEYS and
    ''' EXP_KEYS) and an empty PROFILES; callers add their own content and save it, and their
    ''' Element("GENERAL") and Element("PROFILES") lookups find these parents.
    ''' </summary>
    Private Function CreateGenericFile() As XElement
        Return New XElement("SETTINGS", {New XElement("GENERAL", {New XElement("CD_KEYS"), New XElement("EXP_KEYS")}), New XElement("PROFILES")})
    End Function
End Module
