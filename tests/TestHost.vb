Imports System.Reflection

''' <summary>
''' What the tests share: a fresh AppData folder for the program (as a portable install in that folder), the engine
''' package beside the test host, and pumping the UI while waiting for the program.
''' </summary>
Friend Module TestHost

    ''' <summary>Points the program's AppData, AppTemp and AppStore at a new empty folder and returns it.</summary>
    Function NewAppData() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ent-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim t As Type = GetType(Entelechy.modConstants)
        t.GetField("mAppData", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, dir)
        t.GetField("mTemp", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, String.Empty)
        t.GetField("mStore", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, String.Empty)
        ' The icon folders are kept in Static locals (the program's folder never changes); they follow the new one.
        For Each f In GetType(Entelechy.modIconHandler).GetFields(BindingFlags.NonPublic Or BindingFlags.Static)
            If f.Name.StartsWith("$STATIC$get_Icons_") Then f.SetValue(Nothing, Nothing)
        Next
        Return dir
    End Function

    ''' <summary>
    ''' Puts the engine package (gecko.zip, built beside the tests) beside the running host, where the program looks
    ''' for it (Application.StartupPath), as it lies beside Entelechy.exe.
    ''' </summary>
    Sub EnsureEngine()
        Dim built As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gecko.zip")
        Dim wanted As String = Path.Combine(Application.StartupPath, "gecko.zip")
        If Not File.Exists(wanted) OrElse New FileInfo(wanted).Length <> New FileInfo(built).Length Then File.Copy(built, wanted, True)
    End Sub

    ''' <summary>Runs the message loop until the condition holds or the time is up; gives the condition.</summary>
    Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Milliseconds As Integer = 10000) As Boolean
        Dim sw As Stopwatch = Stopwatch.StartNew()
        Do Until Condition()
            If sw.ElapsedMilliseconds > Milliseconds Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>The text of the chat view's document (all its rows).</summary>
    Function ChatText(ByVal Chat As Entelechy.GeckoChat) As String
        Dim browser = GetType(Entelechy.GeckoChat).GetField("_gwBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Chat)
        If browser Is Nothing OrElse browser.Document Is Nothing OrElse browser.Document.Body Is Nothing Then Return String.Empty
        Return browser.Document.Body.TextContent
    End Function

End Module
