''' <summary>
''' Helpers shared by the forms and controls.
''' </summary>
Public Module Functions

    ''' <summary>Environment.TickCount when the program started (set by frmMain).</summary>
    Public StartTime As Long
    ''' <summary>The media player the idle message asks for the current song.</summary>
    Public MPControls As clsMediaControls

    ''' <summary>Fills %1..%n of a resource string with the arguments, in order.</summary>
    Public Function ResString(ByVal Text As String, ByVal ParamArray Args() As Object) As String
        If Text Is Nothing Then Return String.Empty
        If Args Is Nothing Then Return Text
        For i As Integer = Args.Length - 1 To 0 Step -1
            Text = Text.Replace("%" & (i + 1).ToString, If(Args(i) Is Nothing, String.Empty, Args(i).ToString))
        Next
        Return Text
    End Function

    ''' <summary>
    ''' Opens a link or folder with the desktop's opener. Mono (6.6 on) refuses both through the shell ("Cannot find the
    ''' specified file"), even with xdg-utils installed; there xdg-open is started itself.
    ''' </summary>
    Public Sub OpenShell(ByVal Target As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start(New ProcessStartInfo("xdg-open", """" & Target & """") With {.UseShellExecute = False})
        Else
            Process.Start(Target)
        End If
    End Sub

    ''' <summary>The title of a product code (TITLE_*), or the code itself when unknown.</summary>
    Public Function GameStringToName(ByVal Code As String) As String
        Dim f = GetType(modConstants).GetField("TITLE_" & Code)
        If f Is Nothing Then Return Code
        Return CStr(f.GetValue(Nothing))
    End Function

    ''' <summary>"number unit", as "1.5 KB"; the chat view parses it back.</summary>
    Public Function ByteSize(ByVal Bytes As Double) As String
        Dim Units() As String = {"B", "KB", "MB", "GB", "TB"}
        Dim i As Integer = 0
        Do While Math.Abs(Bytes) >= 1024 AndAlso i < Units.Length - 1
            Bytes /= 1024
            i += 1
        Loop
        Return Math.Round(Bytes, 2).ToString(Globalization.CultureInfo.InvariantCulture) & " " & Units(i)
    End Function

    ''' <summary>A duration in milliseconds as "1d 2h 3m 4s" (Short) or "1 day, 2 hours, 3 minutes, 4 seconds".</summary>
    Public Function ConvertTime(ByVal Milliseconds As ULong, Optional ByVal [Short] As Boolean = False) As String
        Dim t As TimeSpan = TimeSpan.FromMilliseconds(Milliseconds)
        Dim Parts As New List(Of String)
        Dim Values() As Integer = {CInt(Math.Floor(t.TotalDays)), t.Hours, t.Minutes, t.Seconds}
        Dim ShortNames() As String = {"d", "h", "m", "s"}
        Dim LongNames() As String = {" day", " hour", " minute", " second"}
        For i As Integer = 0 To 3
            If Values(i) > 0 OrElse (i = 3 AndAlso Parts.Count = 0) Then
                If [Short] Then
                    Parts.Add(Values(i) & ShortNames(i))
                Else
                    Parts.Add(Values(i) & LongNames(i) & If(Values(i) = 1, "", "s"))
                End If
            End If
        Next
        Return String.Join(If([Short], " ", ", "), Parts)
    End Function

    ''' <summary>
    ''' A CSS colour ("black", "#rrggbb", "#rgb", "rgb(…)", "rgba(…)", with or without " !important") as a Color;
    ''' Empty when unreadable. An rgba alpha above 1 is 0-255 (as ColorToRGBA writes it), else a fraction.
    ''' </summary>
    Public Function ColorStrToColor(ByVal Css As String) As Color
        If String.IsNullOrEmpty(Css) Then Return Color.Empty
        Css = Css.Replace("!important", "").Trim.ToLowerInvariant
        Try
            If Css.StartsWith("rgb") Then
                Dim v() As String = Css.Substring(Css.IndexOf("(") + 1).TrimEnd(")"c).Split(","c)
                Dim a As Integer = 255
                If v.Length > 3 Then
                    Dim Alpha As Double = Double.Parse(v(3), Globalization.CultureInfo.InvariantCulture)
                    a = CInt(Math.Round(If(Alpha > 1, Alpha, Alpha * 255)))
                End If
                Return Color.FromArgb(a, CInt(v(0)), CInt(v(1)), CInt(v(2)))
            ElseIf Css.StartsWith("#") AndAlso Css.Length = 4 Then
                Return ColorTranslator.FromHtml("#" & Css(1) & Css(1) & Css(2) & Css(2) & Css(3) & Css(3))
            End If
            Return ColorTranslator.FromHtml(Css)
        Catch
            Return Color.Empty
        End Try
    End Function

    ''' <summary>A dotted IPv4 address; 127.0.0.1 when the text is not one.</summary>
    Public Function StrToIP(ByVal Text As String) As Net.IPAddress
        Dim IP As Net.IPAddress = Nothing
        If Net.IPAddress.TryParse(Text, IP) Then Return IP
        Return Net.IPAddress.Loopback
    End Function

    ''' <summary>Products whose keys and logon belong to Battle.net 2.0.</summary>
    Public Function GameIsBN2(ByVal Product As BnetClient.GameType) As Boolean
        Return Product = BnetClient.GameType.DIII OrElse Product = BnetClient.GameType.SCII OrElse Product = BnetClient.GameType.WOW
    End Function

    ''' <summary>A name made safe to use as a file name.</summary>
    Public Function ValidFile(ByVal Name As String) As String
        For Each c As Char In IO.Path.GetInvalidFileNameChars
            Name = Name.Replace(c, "_"c)
        Next
        Return Name
    End Function

    ''' <summary>A Date as a Windows FILETIME.</summary>
    Public Function DateToUInt64(ByVal Value As Date) As UInt64
        Return CULng(Value.ToFileTimeUtc)
    End Function

    ''' <summary>A Windows FILETIME as a Date (UTC).</summary>
    Public Function UInt64ToDate(ByVal Value As UInt64) As Date
        Return Date.FromFileTimeUtc(CLng(Value))
    End Function

    ''' <summary>Key text as the key store keeps it: upper case, without dashes and spaces.</summary>
    Public Function CDLegal(ByVal Key As String) As String
        If Key Is Nothing Then Return String.Empty
        Return Key.Replace("-", "").Replace(" ", "").Trim.ToUpperInvariant
    End Function

    ''' <summary>Whether a key's product value belongs to a game (Expansion: the game's expansion key).</summary>
    Public Function ProdMatch(ByVal Game As BnetClient.GameType, ByVal KeyProduct As UInt32, ByVal Expansion As Boolean) As Boolean
        Dim Products() As UInt32
        Select Case Game
            Case BnetClient.GameType.STAR, BnetClient.GameType.SEXP, BnetClient.GameType.JSTR
                Products = {1, 2, &H17}
            Case BnetClient.GameType.W2BN
                Products = {4}
            Case BnetClient.GameType.D2DV
                Products = {6, 7, &H18}
            Case BnetClient.GameType.D2XP
                Products = If(Expansion, New UInt32() {&HA, &HC, &H19}, New UInt32() {6, 7, &H18})
            Case BnetClient.GameType.WAR3, BnetClient.GameType.W3XP
                Products = If(Expansion, New UInt32() {&H12}, New UInt32() {&HE, &HF})
            Case Else
                Return False
        End Select
        Return Products.Contains(KeyProduct)
    End Function

    ''' <summary>Profile text as the server keeps it (lines ended by a lone CR or LF) with its line breaks made CRLF.</summary>
    Public Function DeCensor(ByVal Text As String) As String
        If Text Is Nothing Then Return String.Empty
        Return Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)
    End Function

    ''' <summary>A FILETIME written as two decimal numbers "high low"; Date.MinValue when there is none.</summary>
    Public Function FTStrToDate(ByVal Text As String) As Date
        Dim Parts() As String = If(Text, String.Empty).Trim.Split(" "c)
        Dim High, Low As UInteger
        If Parts.Length <> 2 OrElse Not UInteger.TryParse(Parts(0), High) OrElse Not UInteger.TryParse(Parts(1), Low) Then Return Date.MinValue
        Return Date.FromFileTime(CLng((CULng(High) << 32) Or Low))
    End Function

    ''' <summary>Writes a page of the chat help (the commands the server takes, ten a page; page 0 first) into a client's chat view.</summary>
    Public Sub ShowHelp(ByVal Client As BnetClient, ByVal Page As Integer)
        Const PageSize As Integer = 10
        Dim Lines() As String = {"/join channel (/j): join a channel", "/w name text (/m, /whisper, /msg): whisper a user",
                                 "/me text (/emote): emote", "/whois name (/where, /whereis): where a user is",
                                 "/whoami: who and where you are", "/time: the server's time",
                                 "/f add/remove/list name (/friends; a, r, l): the friends list", "/away [text]: toggle away",
                                 "/ignore name (/squelch): hide a user's lines", "/unignore name (/unsquelch): show them again"}
        Dim Pages As Integer = (Lines.Length + PageSize - 1) \ PageSize
        If Page < 0 OrElse Page >= Pages Then
            Client.gChat.AddChat(GeckoChat.ChatType.HelpInfo, "Help", "There is no help page " & (Page + 1) & "; pages 1 to " & Pages & ".")
            Exit Sub
        End If
        Client.gChat.AddChat(GeckoChat.ChatType.HelpInfo, "Help", "Chat commands (page " & (Page + 1) & " of " & Pages & "):")
        For Each Line As String In Lines.Skip(Page * PageSize).Take(PageSize)
            Client.gChat.AddChat(GeckoChat.ChatType.HelpInfo, "Help", Line)
        Next
    End Sub

End Module
