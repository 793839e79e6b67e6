''' <summary>
''' Holds the program's paths, identity strings, protocol constants and two stylesheets. The path
''' properties form a chain. AppData decides on first read whether files live beside the executable
''' or in the per-user application-data folder. AppTemp and AppStore build subfolders of it, and
''' XULRunnerDir and UserAgent build on AppTemp in turn. Three private fields cache those paths for
''' the rest of the process, so the first read of AppData fixes the layout for every later caller,
''' while the byte and string constants, flag enums and the two CSS builders stand apart from that
''' chain.
''' </summary>
Public Module modConstants
    ''' <summary>
    ''' The result is worked out once and kept in mAppData. The per-user folder
    ''' CompanyName\ProductName under ApplicationData is chosen when any of three tests holds: the
    ''' startup path contains the Program Files path, the raw command line contains "/appdata", or
    ''' the AlwaysAppData setting is on. Otherwise files live beside the executable. InStr with
    ''' CompareMethod.Text ignores case, so a startup path of "c:\program files\app" still gives a
    ''' position above 0. The chosen folder is not created here; AppTemp and AppStore create their
    ''' subfolders, and with them the parent.
    ''' </summary>
    Public ReadOnly Property AppData As String
        Get
            If mAppData = String.Empty Then
                ' The three tests are joined with Or rather than OrElse, so all of them are
                ' evaluated on the first read. Command() is matched as a case-sensitive substring,
                ' so "/AppData" does not count, but any argument text containing "/appdata" does.
                If _
                    InStr(Application.StartupPath, My.Computer.FileSystem.SpecialDirectories.ProgramFiles,
                          CompareMethod.Text) > 0 _
                    Or Command().Contains("/appdata") Or My.Settings.AlwaysAppData Then _
                    mAppData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & _
                            Application.CompanyName & "\" & Application.ProductName Else mAppData = Application.StartupPath
            End If
            Return mAppData
        End Get
    End Property

    ''' <summary>
    ''' Returns AppData\Temp with no trailing separator. The directory check runs only on the first
    ''' read, and CreateDirectory also creates missing parents, so this is what brings a per-user
    ''' AppData folder into existence. Later reads return the cached string without touching the
    ''' disk.
    ''' </summary>
    Public ReadOnly Property AppTemp As String
        Get
            If mTemp = String.Empty Then
                mTemp = AppData & "\Temp"
                If Not My.Computer.FileSystem.DirectoryExists(mTemp) Then _
                    My.Computer.FileSystem.CreateDirectory(mTemp)
            End If
            Return mTemp
        End Get
    End Property

    ''' <summary>
    ''' Follows the same pattern as AppTemp for the Store subfolder: the path is cached after the
    ''' first read, and the folder is created then if it is absent.
    ''' </summary>
    Public ReadOnly Property AppStore As String
        Get
            If mStore = String.Empty Then
                mStore = AppData & "\Store"
                If Not My.Computer.FileSystem.DirectoryExists(mStore) Then _
                    My.Computer.FileSystem.CreateDirectory(mStore)
            End If
            Return mStore
        End Get
    End Property

    ''' <summary>
    ''' Picks a runtime folder under AppTemp. In portable mode, where AppData equals the startup
    ''' folder, one "gecko" folder is used. In per-user mode, x64 and x86 processes resolve to the
    ''' same AppData path, so the folder name carries the process bitness to keep the two apart.
    ''' Every branch ends in a backslash, which UserAgent relies on when it appends "platform.ini"
    ''' directly.
    ''' </summary>
    Public ReadOnly Property XULRunnerDir As String
        Get
            If AppData = Application.StartupPath Then Return AppTemp & "\gecko\" _
                Else If Environment.Is64BitProcess Then Return AppTemp & "\gecko_x64\" _
                    Else Return AppTemp & "\gecko_x86\"
        End Get
    End Property
    ''' <summary>
    ''' Unlike XULRunnerDir, the archive path is always beside the executable, whatever the AppData
    ''' mode or bitness.
    ''' </summary>
    Public ReadOnly Property XULRunnerZip As String
        Get
            Return Application.StartupPath & "\gecko.zip"
        End Get
    End Property
    ''' <summary>
    ''' The choice follows process bitness, not OS bitness, so a 32-bit process on a 64-bit OS gets
    ''' the x86 address.
    ''' </summary>
    Public ReadOnly Property UpdateURL As String
        Get
            If Environment.Is64BitProcess Then Return "http://update.example/Entelechy/x64/ver.xml" _
                Else Return "http://update.example/Entelechy/ver.xml"
        End Get
    End Property
    ''' <summary>
    ''' The platform token depends on both OS and process bitness. A 64-bit process on a 64-bit OS
    ''' gives " Win64; x64;", a 32-bit process on a 64-bit OS gives " WOW64; x64;", and a 32-bit OS
    ''' gives " x86;". The full shape is "Mozilla/5.0 (&lt;OS version string&gt;; Win64; x64;
    ''' rv:&lt;Milestone&gt;) XULRunner/&lt;BuildID&gt; &lt;product&gt;/&lt;version&gt;", with
    ''' Milestone and BuildID read from the Build section of platform.ini.
    ''' </summary>
    Public ReadOnly Property UserAgent As String
        Get
            ' The reader is opened and disposed on every read, so an edit to platform.ini shows up
            ' the next time UserAgent is read. The Using block disposes it only after the returned
            ' string has been built.
            Using p As New INIReader(XULRunnerDir & "platform.ini")
                Return "Mozilla/5.0 (" & Environment.OSVersion.VersionString & ";" & _
                       IIf(Environment.Is64BitOperatingSystem,
                           IIf(Environment.Is64BitProcess, " Win64", " WOW64") & "; x64;", " x86;") & _
                       " rv:" & p.GetValue("Build", "Milestone") & _
                       ") XULRunner/" & p.GetValue("Build", "BuildID") & " " & Application.ProductName & "/" &
                       Application.ProductVersion
            End Using
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            ' The first test needs both parts non-zero. The next two branches each catch one part
            ' being zero, and the last covers both being zero, so the order of the tests decides
            ' which format wins.
            If My.Application.Info.Version.Build <> 0 And My.Application.Info.Version.Revision <> 0 Then _
                Return "v" & My.Application.Info.Version.Major & "." & _
                       My.Application.Info.Version.Minor & " (Build " & My.Application.Info.Version.Build & ", Rev " &
                       My.Application.Info.Version.Revision & ")" & IIf(Environment.Is64BitProcess, " x64", " x86") _
                Else If My.Application.Info.Version.Build <> 0 Then _
                    Return "v" & My.Application.Info.Version.Major & "." &
                           My.Application.Info.Version.Minor & " (Build " &
                           My.Application.Info.Version.Build & ")" & IIf(Environment.Is64BitProcess, " x64", " x86") _
                Else If My.Application.Info.Version.Revision <> 0 Then _
                    Return "v" & My.Application.Info.Version.Major & "." &
                           My.Application.Info.Version.Minor & " (Rev " &
                           My.Application.Info.Version.Revision & ")" & IIf(Environment.Is64BitProcess, " x64", " x86") _
                Else : Return "v" & My.Application.Info.Version.Major & "." &
                              My.Application.Info.Version.Minor & IIf(Environment.Is64BitProcess, " x64", " x86")
        End Get
    End Property
    ''' <summary>
    ''' Returns the flat single border only when the active visual style's display name is exactly
    ''' "Aero style"; any other name gets the sunken Fixed3D border.
    ''' </summary>
    Public ReadOnly Property TextBoxBorder As BorderStyle
        Get
            If VisualStyles.VisualStyleInformation.DisplayName = "Aero style" Then
                Return BorderStyle.FixedSingle
            Else
                Return BorderStyle.Fixed3D
            End If
        End Get
    End Property

    ''' <summary>
    ''' These are message identifiers, one byte each, grouped by name prefix. Gaps in the sequence
    ''' are values with no named constant here.
    ''' </summary>
    Public Const BNCS_NULL As Byte = &H0
    Public Const BNCS_STOPADV As Byte = &H2
    Public Const BNCS_SERVERLIST As Byte = &H4
    Public Const BNCS_CLIENTID As Byte = &H5
    Public Const BNCS_STARTVERSIONING As Byte = &H6
    Public Const BNCS_REPORTVERSION As Byte = &H7
    Public Const BNCS_STARTADVEX As Byte = &H8
    Public Const BNCS_GETADVLISTEX As Byte = &H9
    Public Const BNCS_ENTERCHAT As Byte = &HA
    Public Const BNCS_GETCHANNELLIST As Byte = &HB
    Public Const BNCS_JOINCHANNEL As Byte = &HC
    Public Const BNCS_CHATCOMMAND As Byte = &HE
    Public Const BNCS_CHATEVENT As Byte = &HF
    Public Const BNCS_LEAVECHAT As Byte = &H10
    Public Const BNCS_LOCALEINFO As Byte = &H12
    Public Const BNCS_FLOODDETECTED As Byte = &H13
    Public Const BNCS_UDPPINGRESPONSE As Byte = &H14
    Public Const BNCS_CHECKAD As Byte = &H15
    Public Const BNCS_CLICKAD As Byte = &H16
    Public Const BNCS_READMEMORY As Byte = &H17
    Public Const BNCS_REGISTRY As Byte = &H18
    Public Const BNCS_MESSAGEBOX As Byte = &H19
    Public Const BNCS_STARTADVEX2 As Byte = &H1A
    Public Const BNCS_GAMEDATAADDRESS As Byte = &H1B
    Public Const BNCS_STARTADVEX3 As Byte = &H1C
    Public Const BNCS_LOGONCHALLENGEEX As Byte = &H1D
    Public Const BNCS_CLIENTID2 As Byte = &H1E
    Public Const BNCS_LEAVEGAME As Byte = &H1F
    Public Const BNCS_ANNOUNCEMENT As Byte = &H20
    Public Const BNCS_DISPLAYAD As Byte = &H21
    Public Const BNCS_NOTIFYJOIN As Byte = &H22
    Public Const BNCS_WRITECOOKIE As Byte = &H23
    Public Const BNCS_READCOOKIE As Byte = &H24
    Public Const BNCS_PING As Byte = &H25
    Public Const BNCS_READUSERDATA As Byte = &H26
    Public Const BNCS_WRITEUSERDATA As Byte = &H27
    Public Const BNCS_LOGONCHALLENGE As Byte = &H28
    Public Const BNCS_LOGONRESPONSE As Byte = &H29
    Public Const BNCS_CREATEACCOUNT As Byte = &H2A
    Public Const BNCS_SYSTEMINFO As Byte = &H2B
    Public Const BNCS_GAMERESULT As Byte = &H2C
    Public Const BNCS_GETICONDATA As Byte = &H2D
    Public Const BNCS_GETLADDERDATA As Byte = &H2E
    Public Const BNCS_FINDLADDERUSER As Byte = &H2F
    Public Const BNCS_CDKEY As Byte = &H30
    Public Const BNCS_CHANGEPASSWORD As Byte = &H31
    Public Const BNCS_CHECKDATAFILE As Byte = &H32
    Public Const BNCS_GETFILETIME As Byte = &H33
    Public Const BNCS_QUERYREALMS As Byte = &H34
    Public Const BNCS_PROFILE As Byte = &H35
    Public Const BNCS_CDKEY2 As Byte = &H36
    Public Const BNCS_LOGONRESPONSE2 As Byte = &H3A
    Public Const BNCS_CHECKDATAFILE2 As Byte = &H3C
    Public Const BNCS_CREATEACCOUNT2 As Byte = &H3D
    Public Const BNCS_LOGONREALMEX As Byte = &H3E
    Public Const BNCS_STARTVERSIONING2 As Byte = &H3F
    Public Const BNCS_QUERYREALMS2 As Byte = &H40
    Public Const BNCS_QUERYADURL As Byte = &H41
    Public Const BNCS_WARCRAFTUNKNOWN As Byte = &H43
    Public Const BNCS_WARCRAFTGENERAL As Byte = &H44
    Public Const BNCS_NETGAMEPORT As Byte = &H45
    Public Const BNCS_NEWS_INFO As Byte = &H46
    Public Const BNCS_OPTIONALWORK As Byte = &H4A
    Public Const BNCS_EXTRAWORK As Byte = &H4B
    Public Const BNCS_REQUIREDWORK As Byte = &H4C
    Public Const BNCS_ADDLEAGUE As Byte = &H4E
    Public Const BNCS_AUTH_INFO As Byte = &H50
    Public Const BNCS_AUTH_CHECK As Byte = &H51
    Public Const BNCS_AUTH_ACCOUNTCREATE As Byte = &H52
    Public Const BNCS_AUTH_ACCOUNTLOGON As Byte = &H53
    Public Const BNCS_AUTH_ACCOUNTLOGONPROOF As Byte = &H54
    Public Const BNCS_AUTH_ACCOUNTCHANGE As Byte = &H55
    Public Const BNCS_AUTH_ACCOUNTCHANGEPROOF As Byte = &H56
    Public Const BNCS_AUTH_ACCOUNTUPGRADE As Byte = &H57
    Public Const BNCS_AUTH_ACCOUNTUPGRADEPROOF As Byte = &H58
    Public Const BNCS_SETEMAIL As Byte = &H59
    Public Const BNCS_RESETPASSWORD As Byte = &H5A
    Public Const BNCS_CHANGEEMAIL As Byte = &H5B
    Public Const BNCS_SWITCHPRODUCT As Byte = &H5C
    Public Const BNCS_REPORTCRASH As Byte = &H5D
    Public Const BNCS_WARDEN As Byte = &H5E
    Public Const BNCS_GAMEPLAYERSEARCH As Byte = &H60
    Public Const BNCS_FRIENDSLIST As Byte = &H65
    Public Const BNCS_FRIENDSUPDATE As Byte = &H66
    Public Const BNCS_FRIENDSADD As Byte = &H67
    Public Const BNCS_FRIENDSREMOVE As Byte = &H68
    Public Const BNCS_FRIENDSPOSITION As Byte = &H69
    Public Const BNCS_CLANFINDCANDIDATES As Byte = &H70
    Public Const BNCS_CLANINVITEMULTIPLE As Byte = &H71
    Public Const BNCS_CLANCREATIONINVITATION As Byte = &H72
    Public Const BNCS_CLANDISBAND As Byte = &H73
    Public Const BNCS_CLANMAKECHIEFTAIN As Byte = &H74
    Public Const BNCS_CLANINFO As Byte = &H75
    Public Const BNCS_CLANQUITNOTIFY As Byte = &H76
    Public Const BNCS_CLANINVITATION As Byte = &H77
    Public Const BNCS_CLANREMOVEMEMBER As Byte = &H78
    Public Const BNCS_CLANINVITATIONRESPONSE As Byte = &H79
    Public Const BNCS_CLANRANKCHANGE As Byte = &H7A
    Public Const BNCS_CLANSETMOTD As Byte = &H7B
    Public Const BNCS_CLANMOTD As Byte = &H7C
    Public Const BNCS_CLANMEMBERLIST As Byte = &H7D
    Public Const BNCS_CLANMEMBERREMOVED As Byte = &H7E
    Public Const BNCS_CLANMEMBERSTATUSCHANGE As Byte = &H7F
    Public Const BNCS_CLANMEMBERRANKCHANGE As Byte = &H81
    Public Const BNCS_CLANMEMBERINFORMATION As Byte = &H82

    ''' <summary>
    ''' Numbering restarts in each prefix group, so values overlap across groups; MCP_STARTUP and
    ''' EID_SHOWUSER are both 1. An ID therefore only has meaning together with the group it was
    ''' read for.
    ''' </summary>
    Public Const MCP_STARTUP As Byte = &H1
    Public Const MCP_CHARCREATE As Byte = &H2
    Public Const MCP_CREATEGAME As Byte = &H3
    Public Const MCP_JOINGAME As Byte = &H4
    Public Const MCP_GAMELIST As Byte = &H5
    Public Const MCP_GAMEINFO As Byte = &H6
    Public Const MCP_CHARLOGON As Byte = &H7
    Public Const MCP_CHARDELETE As Byte = &HA
    Public Const MCP_REQUESTLADDERDATA As Byte = &H11
    Public Const MCP_MOTD As Byte = &H12
    Public Const MCP_CANCELGAMECREATE As Byte = &H13
    Public Const MCP_CREATEQUEUE As Byte = &H14
    Public Const MCP_CHARLIST As Byte = &H17
    Public Const MCP_CHARUPGRADE As Byte = &H18
    Public Const MCP_CHARLIST2 As Byte = &H19

    ''' <summary>
    ''' UDP_CLIENTREQ shares the value 3 with MCP_CREATEGAME and EID_LEAVE, another case where the
    ''' group decides the meaning.
    ''' </summary>
    Public Const UDP_CLIENTREQ As Byte = &H3
    Public Const UDP_SERVERPING As Byte = &H5
    Public Const UDP_KEEPALIVE As Byte = &H7
    Public Const UDP_CONNTEST As Byte = &H8
    Public Const UDP_CONNTEST2 As Byte = &H9

    ''' <summary>
    ''' EID_ codes are Byte like the message IDs, and several gaps (8, &amp;HB, &amp;HC, &amp;H10,
    ''' &amp;H11) have no constant here.
    ''' </summary>
    Public Const EID_SHOWUSER As Byte = &H1
    Public Const EID_JOIN As Byte = &H2
    Public Const EID_LEAVE As Byte = &H3
    Public Const EID_WHISPER As Byte = &H4
    Public Const EID_TALK As Byte = &H5
    Public Const EID_BROADCAST As Byte = &H6
    Public Const EID_CHANNEL As Byte = &H7
    Public Const EID_USERFLAGS As Byte = &H9
    Public Const EID_WHISPERSENT As Byte = &HA
    Public Const EID_CHANNELFULL As Byte = &HD
    Public Const EID_CHANNELDOESNOTEXIST As Byte = &HE
    Public Const EID_CHANNELRESTRICTED As Byte = &HF
    Public Const EID_INFO As Byte = &H12
    Public Const EID_ERROR As Byte = &H13
    Public Const EID_EMOTE As Byte = &H17

    Public Const WID_LADDERMAP As Byte = &H2
    Public Const WID_CANCEL As Byte = &H3
    Public Const WID_USERRECORD As Byte = &H4
    Public Const WID_CLANRECORD As Byte = &H8
    Public Const WID_ICONLIST As Byte = &H9
    Public Const WID_SETICON As Byte = &HA

    ''' <summary>
    ''' These are display names keyed by the product codes in the constant names. They are plain
    ''' text with no lookup, so callers pick the constant by name.
    ''' </summary>
    Public Const TITLE_DRTL As String = "Diablo"
    Public Const TITLE_DSHR As String = "Diablo Shareware"
    Public Const TITLE_D2DV As String = "Diablo II: Diablo's Vengeance"
    Public Const TITLE_D2XP As String = "Diablo II: Lord of Destruction"
    Public Const TITLE_DIII As String = "Diablo III"
    Public Const TITLE_STAR As String = "Starcraft"
    Public Const TITLE_SEXP As String = "Starcraft: Brood War"
    Public Const TITLE_SSHR As String = "Starcraft Shareware"
    Public Const TITLE_JSTR As String = "Starcraft Japan"
    Public Const TITLE_SCII As String = "Starcraft II"
    Public Const TITLE_W2BN As String = "Warcraft II: Battle.net Edition"
    Public Const TITLE_WAR3 As String = "Warcraft III: Reign of Chaos"
    Public Const TITLE_W3XP As String = "Warcraft III: The Frozen Throne"
    Public Const TITLE_WOW As String = "World of Warcraft"
    Public Const TITLE_CHAT As String = "Chat"

    ''' <summary>
    ''' Bit flags stored as UInteger; values combine with Or and are tested with And. For example,
    ''' ChannelOperator Or Speaker is &amp;H6, and (flags And Speaker) &lt;&gt; 0 tests one bit.
    ''' Bits such as &amp;H4000 and &amp;H8000 have no member, so ToString on a value that carries
    ''' them prints the raw number instead of names.
    ''' </summary>
    <Flags()>
    Public Enum UserFlags As UInteger
        BlizzardRepresentative = &H1
        ChannelOperator = &H2
        Speaker = &H4
        Administrator = &H8
        NoUDP = &H10
        Squelched = &H20
        Guest = &H40
        Invisible = &H80
        BeepEnabled = &H100
        PGLPlayer = &H200
        PGLOfficial = &H400
        WCGPlayer = &H800
        WCGOfficial = &H1000
        KBKPlayer = &H2000
        KBKBeginner = &H10000
        KBKWhite = &H20000
        GFOfficial = &H100000
        GFPlayer = &H200000
        TagSquelched = &H2000000
    End Enum

    ''' <summary>
    ''' Down and Gone are whole-value markers rather than bits. Down has every bit set and Gone
    ''' every bit but the lowest, so a bit test such as (x And Hardcore) &lt;&gt; 0 is true for
    ''' both. Compare for equality with them before testing single flags.
    ''' </summary>
    <Flags()>
    Public Enum D2GameFlags As UInteger
        Hardcore = &H800
        Nightmare = &H1000
        Hell = &H2000
        Empty = &H2000
        Expansion = &H100000
        Ladder = &H200000
        ''' <summary>
        ''' The UI suffix types these literals as UInteger. Without it, &amp;HFFFFFFFF is the
        ''' Integer -1, which cannot be held by this unsigned enum.
        ''' </summary>
        Down = &HFFFFFFFFUI
        Gone = &HFFFFFFFEUI
    End Enum

    ''' <summary>
    ''' Square brackets escape Public and Global, which are VB keywords, so the members keep those
    ''' names; use them as ChannelFlags.Public and ChannelFlags.Global.
    ''' </summary>
    <Flags()>
    Public Enum ChannelFlags As UInteger
        [Public] = &H1
        Moderated = &H2
        Restricted = &H4
        Silent = &H8
        System = &H10
        ProductSpecific = &H20
        [Global] = &H1000
        Redirect = &H4000
    End Enum
    ''' <summary>
    ''' A pair of bounds, 10 and 50000, with MIN below MAX; nothing in this module applies them
    ''' itself.
    ''' </summary>
    Public Const MAXLINE_MIN As UInteger = 10
    Public Const MAXLINE_MAX As UInteger = 50000

    ''' <summary>
    ''' These are the backing caches for AppData, AppTemp and AppStore. They start empty, are filled
    ''' on the first read of their property, and are not changed again for the life of the process.
    ''' </summary>
    Private mAppData As String = String.Empty
    Private mTemp As String = String.Empty
    Private mStore As String = String.Empty

    Public Const LATIN_1 As Integer = 28591 'ISO-8859-1
    ''' <summary>
    ''' The Windows code page number for UTF-8, usable with LATIN_1 through
    ''' Encoding.GetEncoding(Integer).
    ''' </summary>
    Public Const UTF_8 As Integer = 65001

    ''' <summary>
    ''' Builds a new clsCSS on every read, adds one StyleList per selector string and returns its
    ''' text. Callers therefore get a fresh stylesheet each time, and edits here take effect on the
    ''' next read. This is the fuller of the two sheets: yellow text on a dark gradient, plus
    ''' classes for timestamps, message kinds, user links, emoticons, a ban list and embedded
    ''' players.
    ''' </summary>
    Public ReadOnly Property DefaultCSS As String
        Get
        Dim b As New clsCSS
        b.Elements.Add("html", New clsCSS.StyleList({
                                        New clsCSS.StyleList.Style("height", "100%")
                                        }))
        ' The gradient uses the Gecko-prefixed syntax over a black background-color. No-repeat
        ' with fixed attachment keeps one gradient pinned to the viewport while the content
        ' scrolls.
        b.Elements.Add("body", New clsCSS.StyleList({
                                        New clsCSS.StyleList.Style("background-color", "black"),
                                        New clsCSS.StyleList.Style("background-image",
                                                                   "-moz-linear-gradient(bottom, black, #141414)"),
                                        New clsCSS.StyleList.Style("background-repeat", "no-repeat"),
                                        New clsCSS.StyleList.Style("background-attachment", "fixed"),
                                        New clsCSS.StyleList.Style("color", "yellow"),
                                        New clsCSS.StyleList.Style("margin", "0"),
                                        New clsCSS.StyleList.Style("padding", "0"),
                                        New clsCSS.StyleList.Style("top", "0"),
                                        New clsCSS.StyleList.Style("left", "0"),
                                        New clsCSS.StyleList.Style("font-family", "Microsoft Sans Serif"),
                                        New clsCSS.StyleList.Style("font-size", "10pt")
                                        }))
        ' Because table.chat and td.chat both take 100% width, the timestamp cell, kept on one
        ' line by nowrap, shrinks to its content while the chat cell takes the rest of the row.
        b.Elements.Add("table.chat", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%"),
            New clsCSS.StyleList.Style("margin", "0"),
            New clsCSS.StyleList.Style("padding", "0")
        }))
        b.Elements.Add("td.timestamp", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("color", "white"),
            New clsCSS.StyleList.Style("white-space", "nowrap"),
            New clsCSS.StyleList.Style("vertical-align", "top"),
            New clsCSS.StyleList.Style("text-shadow", "1px 1px 1px black")
        }))
        b.Elements.Add("td.chat", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%")
        }))
        b.Elements.Add("table.message", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%"),
            New clsCSS.StyleList.Style("margin", "0"),
            New clsCSS.StyleList.Style("padding", "0"),
            New clsCSS.StyleList.Style("border-spacing", "0")
        }))
        ' This descendant selector zeroes padding on every cell inside a message table; with the
        ' border-spacing of 0 above, those cells sit flush against each other.
        b.Elements.Add("table.message td", New clsCSS.StyleList({
                                                                    New clsCSS.StyleList.Style("padding", "0")
                                                                }))
        ' Both the prefixed and the standard hyphens property are set, so long words can break on
        ' an engine that supports either form.
        b.Elements.Add("div.contents", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%"),
            New clsCSS.StyleList.Style("-moz-hyphens", "auto"),
            New clsCSS.StyleList.Style("hyphens", "auto"),
            New clsCSS.StyleList.Style("text-shadow", "1px 1px 1px black")
        }))
        b.Elements.Add("span.protocol", New clsCSS.StyleList({
                                                                 New clsCSS.StyleList.Style("color", "gray")
                                                             }))

        ' a.user, a.self and a.friend differ only in color. The !important marks keep these colors
        ' and the missing underline even against the later a, a:hover and a:active rules and any
        ' inline style, so hovering or clicking a name changes neither its color nor its
        ' decoration.
        b.Elements.Add("a.user", New clsCSS.StyleList({
                                                          New clsCSS.StyleList.Style("color", "yellow !important"),
                                                          New clsCSS.StyleList.Style("text-decoration",
                                                                                     "none !important"),
                                                          New clsCSS.StyleList.Style("cursor", "pointer")
                                                      }))
        b.Elements.Add("a.self", New clsCSS.StyleList({
                                                          New clsCSS.StyleList.Style("color", "aqua !important"),
                                                          New clsCSS.StyleList.Style("text-decoration",
                                                                                     "none !important"),
                                                          New clsCSS.StyleList.Style("cursor", "pointer")
                                                      }))
        b.Elements.Add("a.friend", New clsCSS.StyleList({
                                                           New clsCSS.StyleList.Style("color", "lime !important"),
                                                           New clsCSS.StyleList.Style("text-decoration",
                                                                                      "none !important"),
                                                           New clsCSS.StyleList.Style("cursor", "pointer")
                                                       }))
        ' a.d2emote follows the same pattern in gray, matching the span.d2emote text color further
        ' down.
        b.Elements.Add("a.d2emote", New clsCSS.StyleList({
                                                             New clsCSS.StyleList.Style("color", "gray !important"),
                                                             New clsCSS.StyleList.Style("text-decoration",
                                                                                        "none !important"),
                                                             New clsCSS.StyleList.Style("cursor", "pointer")
                                                         }))

        b.Elements.Add("span.text", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "white")
                                          }))
        b.Elements.Add("span.emote", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "yellow")
                                          }))
        b.Elements.Add("span.d2emote", New clsCSS.StyleList(
                                         {
                                             New clsCSS.StyleList.Style("color", "gray")
                                         }))
        b.Elements.Add("span.info", New clsCSS.StyleList(
                                         {
                                             New clsCSS.StyleList.Style("color", "yellow")
                                         }))
        b.Elements.Add("span.error", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "red")
                                          }))
        b.Elements.Add("span.success", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "lime")
                                          }))
        b.Elements.Add("span.whisper", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "gray"),
                                              New clsCSS.StyleList.Style("text-shadow", "gray 1px 1px 3px")
                                          }))
        b.Elements.Add("span.broadcast", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "orange"),
                                              New clsCSS.StyleList.Style("font-weight", "bold")
                                          }))
        ' Inside an element with class joinleave, success and error text is forced to lime and
        ' red, winning over any other rule or inline style that sets a color there.
        b.Elements.Add(".joinleave .success", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "lime !important")
                                              }))
        b.Elements.Add(".joinleave .error", New clsCSS.StyleList(
                                          {
                                              New clsCSS.StyleList.Style("color", "red !important")
                                              }))

        ' These are generic link rules. The class-specific link rules above beat them through
        ' specificity and !important, so these apply in full only to links without one of those
        ' classes.
        b.Elements.Add("a", New clsCSS.StyleList({
                                                     New clsCSS.StyleList.Style("color", "white"),
                                                     New clsCSS.StyleList.Style("text-decoration", "none")
                                                 }))

        b.Elements.Add("a:hover", New clsCSS.StyleList({
                                                           New clsCSS.StyleList.Style("text-decoration", "underline")
                                                       }))

        b.Elements.Add("a:active", New clsCSS.StyleList({
                                                            New clsCSS.StyleList.Style("color", "red"),
                                                            New clsCSS.StyleList.Style("text-decoration", "underline")
                                                        }))

        ' Emoticons are sized slightly above the 10pt body text, aligned to the bottom of the
        ' line, and have their border and padding removed so they sit inline with the words.
        b.Elements.Add("img.emoticon", New clsCSS.StyleList({
                                                                New clsCSS.StyleList.Style("vertical-align", "bottom"),
                                                                New clsCSS.StyleList.Style("border", "0"),
                                                                New clsCSS.StyleList.Style("padding", "0"),
                                                                New clsCSS.StyleList.Style("margin", "1px"),
                                                                New clsCSS.StyleList.Style("height", "12pt")
                                                            }))
        ' Fixed positioning pins the list to the top-right corner of the viewport whatever the
        ' scroll position. The text-shadow gives no color, so CSS uses the current color, red, and
        ' the shadow shows as a red glow.
        b.Elements.Add("div#banlist", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("position", "fixed"),
            New clsCSS.StyleList.Style("top", "0px"),
            New clsCSS.StyleList.Style("right", "0px"),
            New clsCSS.StyleList.Style("width", "auto"),
            New clsCSS.StyleList.Style("text-align", "right"),
            New clsCSS.StyleList.Style("color", "red"),
            New clsCSS.StyleList.Style("text-shadow", "0px 0px 3px")
        }))
        ' This is a fixed 480 by 290 pixel box. Background-size cover with a centered position
        ' fills it with any background image without distortion, and the translucent black color
        ' shows wherever no image covers it.
        b.Elements.Add(".youtube-player", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "480px"),
            New clsCSS.StyleList.Style("height", "290px"),
            New clsCSS.StyleList.Style("box-shadow", "1px 1px 2px black"),
            New clsCSS.StyleList.Style("background-color", "rgba(0,0,0,0.8)"),
            New clsCSS.StyleList.Style("background-position", "center center"),
            New clsCSS.StyleList.Style("background-attachment", "fixed"),
            New clsCSS.StyleList.Style("background-size", "cover")
            }))

        ' Returns the text form of the collected rules. The clsCSS object is not kept, so nothing
        ' is shared between reads.
        Return b.ToString
        End Get
    End Property
    ''' <summary>
    ''' Built the same way as DefaultCSS, but as a reduced sheet: white text on plain black, with no
    ''' gradient, timestamp, span, user-link, ban-list or join/leave rules. Its html, table,
    ''' contents, link, emoticon and player rules repeat DefaultCSS exactly, so a change to one of
    ''' them must be made in both properties to keep the two views alike.
    ''' </summary>
    Public ReadOnly Property ProfileCSS As String
        Get
        Dim b As New clsCSS
        b.Elements.Add("html", New clsCSS.StyleList({
                                        New clsCSS.StyleList.Style("height", "100%")
                                        }))
        ' Body text is white here rather than yellow as in DefaultCSS, and since there are no span
        ' rules, unclassed and span text both render white.
        b.Elements.Add("body", New clsCSS.StyleList({
                                        New clsCSS.StyleList.Style("background-color", "black"),
                                        New clsCSS.StyleList.Style("background-repeat", "no-repeat"),
                                        New clsCSS.StyleList.Style("background-attachment", "fixed"),
                                        New clsCSS.StyleList.Style("color", "white"),
                                        New clsCSS.StyleList.Style("margin", "0"),
                                        New clsCSS.StyleList.Style("padding", "0"),
                                        New clsCSS.StyleList.Style("top", "0"),
                                        New clsCSS.StyleList.Style("left", "0"),
                                        New clsCSS.StyleList.Style("font-family", "Microsoft Sans Serif"),
                                        New clsCSS.StyleList.Style("font-size", "10pt")
                                        }))
        b.Elements.Add("table.chat", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%"),
            New clsCSS.StyleList.Style("margin", "0"),
            New clsCSS.StyleList.Style("padding", "0")
        }))
        b.Elements.Add("td.chat", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%")
        }))
        b.Elements.Add("table.message", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%"),
            New clsCSS.StyleList.Style("margin", "0"),
            New clsCSS.StyleList.Style("padding", "0"),
            New clsCSS.StyleList.Style("border-spacing", "0")
        }))
        b.Elements.Add("table.message td", New clsCSS.StyleList({
                                                                    New clsCSS.StyleList.Style("padding", "0")
                                                                }))
        b.Elements.Add("div.contents", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "100%"),
            New clsCSS.StyleList.Style("-moz-hyphens", "auto"),
            New clsCSS.StyleList.Style("hyphens", "auto"),
            New clsCSS.StyleList.Style("text-shadow", "1px 1px 1px black")
        }))
        b.Elements.Add("a", New clsCSS.StyleList({
                                                     New clsCSS.StyleList.Style("color", "white"),
                                                     New clsCSS.StyleList.Style("text-decoration", "none")
                                                 }))

        b.Elements.Add("a:hover", New clsCSS.StyleList({
                                                           New clsCSS.StyleList.Style("text-decoration", "underline")
                                                       }))

        b.Elements.Add("a:active", New clsCSS.StyleList({
                                                            New clsCSS.StyleList.Style("color", "red"),
                                                            New clsCSS.StyleList.Style("text-decoration", "underline")
                                                        }))

        b.Elements.Add("img.emoticon", New clsCSS.StyleList({
                                                                New clsCSS.StyleList.Style("vertical-align", "bottom"),
                                                                New clsCSS.StyleList.Style("border", "0"),
                                                                New clsCSS.StyleList.Style("padding", "0"),
                                                                New clsCSS.StyleList.Style("margin", "1px"),
                                                                New clsCSS.StyleList.Style("height", "12pt")
                                                            }))

        b.Elements.Add(".youtube-player", New clsCSS.StyleList({
            New clsCSS.StyleList.Style("width", "480px"),
            New clsCSS.StyleList.Style("height", "290px"),
            New clsCSS.StyleList.Style("box-shadow", "1px 1px 2px black"),
            New clsCSS.StyleList.Style("background-color", "rgba(0,0,0,0.8)"),
            New clsCSS.StyleList.Style("background-position", "center center"),
            New clsCSS.StyleList.Style("background-attachment", "fixed"),
            New clsCSS.StyleList.Style("background-size", "cover")
            }))

        Return b.ToString
        End Get
    End Property
End Module
