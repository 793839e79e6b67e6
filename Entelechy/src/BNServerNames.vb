''' <summary>
''' Keeps a module-wide table of Battle.net gateways and converts between host name, display name,
''' WAR3 name and zone. LoadBNServer fills the shared Gateways array from the first bnserver INI
''' file found under AppStore. It falls back to a built-in four-entry table when no file exists or
''' reading throws. Each lookup calls LoadBNServer first while the array is still Nothing, so
''' callers need no setup call. The name and URL lookups return their own input when nothing
''' matches, and the zone lookup returns 0. GetGatewayIPs only resolves a host through DNS.
''' </summary>
Public Module BNServerNames

#Region "Variables"

    ''' <summary>
    ''' URL is both the host name and the INI section holding that gateway's LANGUAGE and ZONE
    ''' values; Zone is parsed from the ZONE value with CInt.
    ''' </summary>
    Private Structure GatewayInfo
        Dim URL As String
        Dim Name As String
        Dim W3Name As String
        Dim Zone As Integer
    End Structure

    ''' <summary>
    ''' Stays Nothing until the first LoadBNServer call; each load assigns a whole new array rather
    ''' than updating entries.
    ''' </summary>
    Private Gateways() As GatewayInfo

    ''' <summary>
    ''' Values in this section are host names, and each host name is in turn a section name for the
    ''' LANGUAGE and ZONE lookups.
    ''' </summary>
    Private Const SERVERGATEWAYS As String = "Server Gateways"
    Private Const LANGUAGE As String = "ENU"
    Private Const ZONE As String = "ZONE"
    Private Const VER As String = "1000"

#End Region

#Region "INI Reading"

    Public Sub LoadBNServer()
        Try
            Dim bnINI As String = String.Empty
            ' Precedence is bnserver-D2DV.ini, then bnserver.ini, then bnserver-WAR3.ini; only the
            ' first existing file supplies the list, names and zones.
            If My.Computer.FileSystem.FileExists(AppStore & "\bnserver-D2DV.ini") Then
                bnINI = AppStore & "\bnserver-D2DV.ini"
            ElseIf My.Computer.FileSystem.FileExists(AppStore & "\bnserver.ini") Then
                bnINI = AppStore & "\bnserver.ini"
            ElseIf My.Computer.FileSystem.FileExists(AppStore & "\bnserver-WAR3.ini") Then
                bnINI = AppStore & "\bnserver-WAR3.ini"
            End If

            If Not String.IsNullOrEmpty(bnINI) Then
                ' Checked apart from the choice above, so when the WAR3 file sits beside another
                ' file, W3Name values still come from it, under the same host-name section.
                Dim isWar3Server As Boolean = My.Computer.FileSystem.FileExists(AppStore & "\bnserver-WAR3.ini")
                Dim INI As New INIReader(bnINI)
                Dim W3INI As INIReader = Nothing

                If isWar3Server Then
                    W3INI = New INIReader(AppStore & "\bnserver-WAR3.ini")
                End If

                Dim Keys() As String = INI.GetKeys(SERVERGATEWAYS)

                ' Sized from the key count, so an empty gateway section gives an empty array
                ' rather than Nothing, and lookups then fall back to their inputs.
                ReDim Gateways(Keys.Length - 1)
                For i As Integer = 0 To Keys.Length - 1
                    Gateways(i).URL = INI.GetValue(SERVERGATEWAYS, Keys(i))
                    Gateways(i).Name = INI.GetValue(Gateways(i).URL, LANGUAGE)
                    If isWar3Server Then
                        Gateways(i).W3Name = W3INI.GetValue(Gateways(i).URL, LANGUAGE)
                    Else
                        ' Without a WAR3 file, the four known hosts get fixed WAR3 names and any
                        ' other host reuses its host name as W3Name.
                        Select Case Gateways(i).URL
                            Case "uswest.battle.net"
                                Gateways(i).W3Name = "Lordaeron"
                            Case "useast.battle.net"
                                Gateways(i).W3Name = "Azeroth"
                            Case "europe.battle.net"
                                Gateways(i).W3Name = "Northrend"
                            Case "asia.battle.net"
                                Gateways(i).W3Name = "Kalimdor"
                            Case Else
                                Gateways(i).W3Name = Gateways(i).URL
                        End Select
                    End If
                    ' A ZONE value that CInt cannot convert throws here and sends control to the
                    ' Catch block.
                    Gateways(i).Zone = CInt(INI.GetValue(Gateways(i).URL, ZONE))
                Next
                INI.Dispose()
                If W3INI IsNot Nothing Then
                    W3INI.Dispose()
                End If
            Else
                ' No INI file found, so the same four-entry table the Catch block installs is
                ' used.
                ReDim Gateways(3)
                Gateways(0).URL = "uswest.battle.net"
                Gateways(0).Name = "U.S. West"
                Gateways(0).W3Name = "Lordaeron"
                Gateways(0).Zone = 8
                Gateways(1).URL = "useast.battle.net"
                Gateways(1).Name = "U.S. East"
                Gateways(1).W3Name = "Azeroth"
                Gateways(1).Zone = 6
                Gateways(2).URL = "europe.battle.net"
                Gateways(2).Name = "Europe"
                Gateways(2).W3Name = "Northrend"
                Gateways(2).Zone = -1
                Gateways(3).URL = "asia.battle.net"
                Gateways(3).Name = "Asia"
                Gateways(3).W3Name = "Kalimdor"
                Gateways(3).Zone = -9
            End If
        Catch ex As Exception
            ' Any failure while reading deletes all three INI files, so the next load takes the
            ' no-file path instead of failing the same way.
            If My.Computer.FileSystem.FileExists(AppStore & "\bnserver-D2DV.ini") Then
                My.Computer.FileSystem.DeleteFile(AppStore & "\bnserver-D2DV.ini")
            End If
            If My.Computer.FileSystem.FileExists(AppStore & "\bnserver.ini") Then
                My.Computer.FileSystem.DeleteFile(AppStore & "\bnserver.ini")
            End If
            If My.Computer.FileSystem.FileExists(AppStore & "\bnserver-WAR3.ini") Then
                My.Computer.FileSystem.DeleteFile(AppStore & "\bnserver-WAR3.ini")
            End If
            ReDim Gateways(3)
            Gateways(0).URL = "uswest.battle.net"
            Gateways(0).Name = "U.S. West"
            Gateways(0).W3Name = "Lordaeron"
            Gateways(0).Zone = 8
            Gateways(1).URL = "useast.battle.net"
            Gateways(1).Name = "U.S. East"
            Gateways(1).W3Name = "Azeroth"
            Gateways(1).Zone = 6
            Gateways(2).URL = "europe.battle.net"
            Gateways(2).Name = "Europe"
            Gateways(2).W3Name = "Northrend"
            Gateways(2).Zone = -1
            Gateways(3).URL = "asia.battle.net"
            Gateways(3).Name = "Asia"
            Gateways(3).W3Name = "Kalimdor"
            Gateways(3).Zone = -9
        End Try

    End Sub

    ''' <summary>
    ''' Host names come back in file order, or uswest, useast, europe, asia for the built-in table.
    ''' </summary>
    Public Function GetGateways() As String()
        If Gateways Is Nothing Then
            LoadBNServer()
        End If
        If Gateways IsNot Nothing Then
            Return Gateways.Select(Function(Gateway) Gateway.URL).ToArray
        Else
            Return Nothing
        End If
    End Function

    Public Function GetGatewayName(ByVal URL As String, Optional ByVal WAR3 As Boolean = False) As String
        If Gateways Is Nothing Then
            LoadBNServer()
        End If
        If Gateways IsNot Nothing Then
            If WAR3 Then
                ' Array.Find returns a default GatewayInfo when no URL matches (case-insensitive),
                ' leaving W3Name Nothing, so control falls through to the display-name lookup.
                Dim ShortGateway As String = Array.Find(Gateways, Function(G) String.Compare(G.URL, URL, True) = 0).W3Name
                If Not String.IsNullOrEmpty(ShortGateway) Then
                    ' Only the text before the first space is returned.
                    If ShortGateway.Contains(" ") Then
                        ShortGateway = ShortGateway.Substring(0, ShortGateway.IndexOf(" "c))
                    End If
                    Return ShortGateway
                End If
            End If
            ' With the built-in table "USEAST.battle.net" yields "U.S. East"; an unknown host
            ' leaves Name Nothing and the URL comes back unchanged.
            Dim Gateway As String = Array.Find(Gateways.ToArray, Function(G) String.Compare(G.URL, URL, True) = 0).Name
            If Gateway IsNot Nothing Then
                Return Gateway
            End If
        End If

        Return URL
    End Function

    ''' <summary>
    ''' Tries in order: a case-insensitive W3Name substring (WAR3 only), an exact case-insensitive
    ''' Name, a W3Name substring when WAR3 is off, then the input itself. With the built-in table
    ''' ("north", True) gives europe.battle.net and "u.s. west" gives uswest.battle.net.
    ''' </summary>
    Public Function GetGatewayURL(ByVal GatewayName As String, _
                                  Optional ByVal WAR3 As Boolean = False) As String
        If Gateways Is Nothing Then
            LoadBNServer()
        End If
        If Gateways IsNot Nothing Then
            Dim GatewayURL As String = Nothing
            If WAR3 Then
                ' Array.Find takes the first match in array order, so a fragment found in several
                ' W3Name values resolves to the earliest gateway.
                GatewayURL = Array.Find(Gateways.ToArray, Function(Gateway) Gateway.W3Name.ToLower().Contains(GatewayName.ToLower())).URL
            End If

            If String.IsNullOrEmpty(GatewayURL) Then
                GatewayURL = Array.Find(Gateways.ToArray, Function(Gateway) String.Compare(Gateway.Name, GatewayName, True) = 0).URL
            End If

            If String.IsNullOrEmpty(GatewayURL) And Not WAR3 Then
                GatewayURL = Array.Find(Gateways.ToArray, Function(Gateway) Gateway.W3Name.ToLower().Contains(GatewayName.ToLower())).URL
            End If

            If String.IsNullOrEmpty(GatewayURL) Then
                GatewayURL = GatewayName
            End If

            Return GatewayURL
        Else
            Return GatewayName
        End If

    End Function

    ''' <summary>
    ''' Matches W3Name exactly and Name by substring, the reverse of GetGatewayURL; with the
    ''' built-in table "kalimdor" gives asia.battle.net and "east" gives useast.battle.net.
    ''' </summary>
    Public Function FindGatewayURL(ByVal GatewayName As String) As String
        If Gateways Is Nothing Then
            LoadBNServer()
        End If
        If Gateways IsNot Nothing Then
            Dim GatewayURL As String = Nothing
            GatewayURL = Array.Find(Gateways.ToArray, Function(Gateway) String.Compare(Gateway.W3Name, GatewayName, True) = 0).URL

            If String.IsNullOrEmpty(GatewayURL) Then
                GatewayURL = Array.Find(Gateways.ToArray, Function(Gateway) InStr(Gateway.Name, GatewayName, CompareMethod.Text) > 0).URL
            End If

            If String.IsNullOrEmpty(GatewayURL) Then
                GatewayURL = GatewayName
            End If

            Return GatewayURL
        Else
            Return GatewayName
        End If
    End Function

    ''' <summary>
    ''' Returns 0 for an unknown host (default GatewayInfo) and when Gateways stays Nothing, since
    ''' Nothing converts to 0 as Integer; "asia.battle.net" gives -9 from the built-in table.
    ''' </summary>
    Public Function GetGatewayZone(ByVal URL As String) As Integer
        If Gateways Is Nothing Then
            LoadBNServer()
        End If
        If Gateways IsNot Nothing Then
            Return Array.Find(Gateways.ToArray, Function(Gateway) String.Compare(Gateway.URL, URL, True) = 0).Zone
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Does not consult Gateways; a resolution failure yields a one-element array holding
    ''' IPAddress.None instead of an exception.
    ''' </summary>
    Public Function GetGatewayIPs(ByVal URL As String) As Net.IPAddress()
        Try
            Return Net.Dns.GetHostAddresses(URL)
        Catch ex As Exception
            Return New Net.IPAddress() {Net.IPAddress.None}
        End Try
    End Function

#End Region

End Module
