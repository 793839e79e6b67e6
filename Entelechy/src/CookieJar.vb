''' <summary>
''' A means of storing small amounts of information about the user/resources/settings between sessions using XML storage
''' </summary>
Public Module CookieJar
    ''' <summary>
    ''' Root element for a new jar file; used only when no file exists yet.
    ''' </summary>
    Private Function NewJar() As XElement
        Return New XElement("COOKIEJAR")
    End Function

    ''' <summary>
    ''' Save a small piece of information for later. Attempts to bake new cookies with the same name will overwrite the old value
    ''' </summary>
    ''' <param name="ID">The custom ID number of the cookie to preserve</param>
    ''' <param name="Timestamp">The creation time of this cookie (in Unix Time)</param>
    ''' <param name="CookieName">The name of the cookie to prepare</param>
    ''' <param name="CookieValue">The value of the cookie to prepare</param>
    ''' <remarks>Used to store information in XML storage</remarks>
    Public Sub BakeCookie(ByVal ID As UInteger, ByVal Timestamp As UInteger, ByVal CookieName As String, ByVal CookieValue As String)
        ' XAttribute rejects a null value, so CookieName and CookieValue must not be Nothing.
        Dim xNewCookie As New XElement("COOKIE", New XAttribute("ID", ID.ToString), New XAttribute("TIME", Timestamp.ToString), New XAttribute("NAME", CookieName), New XAttribute("VALUE", CookieValue))
        Dim CookieJar As XElement
        If My.Computer.FileSystem.FileExists(AppData & "\CookieJar.xml") Then
            CookieJar = XElement.Load(AppData & "\CookieJar.xml")
            Dim xJar As XElement = CookieJar
            Dim flgBreak As Boolean = False 'Only save each cookie once
            ' Only the first cookie with a matching name is replaced. Exit For stops the loop
            ' right after ReplaceWith has changed the tree being enumerated.
            For Each x As XElement In xJar.Elements
                ' And does not short-circuit, so every child of the root needs a NAME attribute,
                ' even if it is not a COOKIE.
                If x.Name = "COOKIE" And x.Attribute("NAME").Value = CookieName Then
                    flgBreak = True
                    x.ReplaceWith(xNewCookie) 'Replace this older value
                    Exit For
                End If
            Next
            If flgBreak = False Then xJar.Add(xNewCookie)
        Else
            CookieJar = NewJar()
            CookieJar.Add(xNewCookie)
        End If
        ' The whole jar is rewritten on every save.
        Call CookieJar.Save(AppData & "\CookieJar.xml")
    End Sub

    ''' <summary>
    ''' Find a cookie with the given name in the cookiejar
    ''' </summary>
    ''' <param name="ID">The reference to be updated with the ID number of this cookie</param>
    ''' <param name="Timestamp">The reference to be updated with the creation timestamp (in Unix Time) of this cookie</param>
    ''' <param name="CookieName">The name of the cookie to find/eat</param>
    ''' <param name="CookieValue">The reference to the value to be updated with the information stored in this cookie</param>
    Public Sub EatCookie(ByRef ID As UInteger, ByRef Timestamp As UInteger, ByVal CookieName As String, ByRef CookieValue As String)
        If My.Computer.FileSystem.FileExists(AppData & "\CookieJar.xml") Then
            Dim CookieJar As XElement = XElement.Load(AppData & "\CookieJar.xml")
            Dim Cookies As XElement = CookieJar
            If Cookies IsNot Nothing Then
                ' Casting a missing attribute gives Nothing, so children without NAME are skipped.
                ' Any element name matches.
                Dim xCookie As XElement = (From xFind As XElement In Cookies.Elements Where CType(xFind.Attribute("NAME"), String) = CookieName Select xFind).FirstOrDefault
                ' If nothing is found, the ByRef arguments keep the caller's values.
                If xCookie IsNot Nothing Then
                    If xCookie.Attribute("ID") IsNot Nothing Then ID = CType(xCookie.Attribute("ID").Value, UInteger)
                    If xCookie.Attribute("TIME") IsNot Nothing Then Timestamp = CType(xCookie.Attribute("TIME").Value, UInteger)
                    If xCookie.Attribute("VALUE") IsNot Nothing Then CookieValue = xCookie.Attribute("VALUE").Value
                End If
            End If
        End If
    End Sub
End Module
