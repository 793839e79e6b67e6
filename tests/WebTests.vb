Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports Entelechy
Imports Ionic.Zip

' Link titles, updates, the crash report and the comment, over the web stand-in run on a free port.
<Collection("Program")>
Public Class WebTests
    Implements IDisposable

    Private ReadOnly Web As String = Path.Combine(Path.GetTempPath(), "web-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Port As Integer
    Private ReadOnly Server As Process
    Private ReadOnly Here As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly OldProxy As IWebProxy = WebRequest.DefaultWebProxy

    ''' <summary>Starts the web stand-in on the folder Web and makes it the proxy, as http_proxy makes it for the program.</summary>
    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Server = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(Here, "WebServer.exe")}"" {Port} ""{Web}""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Assert.StartsWith("listening", Server.StandardOutput.ReadLine())
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", Port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = OldProxy
        Server.Kill()
    End Sub

    Private Function Serve(ByVal url As String, ByVal content As String) As String
        Dim file As String = Path.Combine(Web, url.Replace("http://", ""))
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllText(file, content)
        Return file
    End Function

    Private Function VerXml(ByVal path As String, ByVal ver As String, ByVal url As String) As String
        Return Serve(UpdateURL, "<verfile><updates><file><path>" & path & "</path><ver>" & ver & "</ver><hash>h</hash><url>" & url & "</url>" &
                     "<info><attributes>32</attributes><created>2013-03-01 10:00:00</created><lastwrite>2013-03-02 11:30:00</lastwrite><length>7</length></info></file></updates></verfile>")
    End Function

    <Fact>
    Public Sub NewerMajorOrMinorVersionIsOfferedEqualOrOlderIsNot()
        ' Entelechy.exe (FileVersion 1.0.0.0) as the file named by ver.xml, relative to the program's folder.
        Dim exe As String = New Uri(Application.StartupPath & "/").MakeRelativeUri(New Uri(Path.Combine(Here, "Entelechy.exe"))).ToString
        Dim check As MethodInfo = GetType(frmMain).GetMethod("CheckUpdates", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each t In {("10.0.0.0", True), ("1.1.0.0", True), ("1.0.0.10", True), ("1.0.0.0", False), ("0.9.9.9", False)}
            NewAppData()
            VerXml(exe, t.Item1, "http://update.example/x")
            ' The offer is the question box (answered No here, so CheckUpdates goes on to give False).
            Dim asked As Boolean = False
            Using main As New frmMain, answer As New Timer With {.Interval = 50}
                AddHandler answer.Tick, Sub()
                                            For Each box In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList
                                                asked = True
                                                box.Close()
                                            Next
                                        End Sub
                answer.Start()
                Assert.False(check.Invoke(main, {False}))
            End Using
            Assert.Equal(t.Item2, asked)
        Next
    End Sub

    <Fact>
    Public Sub AboutFetchesTheUpdateAndEUpAppliesIt()
        Dim temp As String = Path.Combine(NewAppData(), "Temp")
        VerXml("new.txt", "1.0", "http://update.example/files/new.txt")
        Serve("http://update.example/files/new.txt", "updated")
        Using about As New frmAbout
            about.Show()
            Dim download As Button = GetType(frmAbout).GetField("_cmdDownload", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(about)
            Assert.True(WaitFor(Function() download.Enabled))
            download.PerformClick()
            Assert.True(WaitFor(Function() about.Controls.OfType(Of Label).Any(Function(l) l.Text.Contains("applied when"))))
        End Using
        ' EUp as the program starts it at exit, on an app folder holding a harmless Entelechy.exe it restarts.
        Dim app As String = Path.Combine(Web, "app")
        Directory.CreateDirectory(app)
        File.Copy(Path.Combine(Here, "EUp.exe"), Path.Combine(app, "Entelechy.exe"))
        File.Copy(Path.Combine(Here, "DotNetZip.dll"), Path.Combine(app, "DotNetZip.dll"))
        Dim psi As New ProcessStartInfo("mono", $"""{Path.Combine(Here, "EUp.exe")}"" /tmp=""{temp}"" /app=""{app}""") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True}
        Using p = Process.Start(psi)
            p.StandardInput.Close()
            Assert.Contains("Update complete!", p.StandardOutput.ReadToEnd())
        End Using
        Assert.Equal("updated", File.ReadAllText(Path.Combine(app, "new.txt")))
        Assert.Equal(New DateTime(2013, 3, 2, 11, 30, 0), File.GetLastWriteTimeUtc(Path.Combine(app, "new.txt")))
    End Sub

    <Fact>
    Public Sub ReportAndCommentArePostedAndAnsweredByTheTracker()
        Assert.NotEqual("OK", MantisReporter.ReportIssue(New InvalidOperationException("boom")))
        Serve("http://bugs.example/bug_report.php", "Thank you.")
        Assert.Equal("OK", MantisReporter.ReportIssue(New InvalidOperationException("boom")))
        Assert.Equal("Thank you.", MantisReporter.SendComment("nice work"))
        Dim posts As String() = Directory.GetFiles(Path.Combine(Web, "posts")).OrderBy(Function(f) f).Select(AddressOf File.ReadAllText).ToArray
        Assert.Equal(3, posts.Length)
        Dim report As String = Uri.UnescapeDataString(posts(1).Replace("+", " "))
        Assert.Contains("summary=boom", report)
        Assert.Contains("Operating system: ", report)
        Assert.Contains("Memory: ", report)
        Assert.DoesNotContain(" 0 B in use", report)
        Assert.Contains("description=nice work", Uri.UnescapeDataString(posts(2).Replace("+", " ")))
    End Sub

    ' After a crash at start: a cut-off ver.xml throws in frmMain_Load with the splash up. The crash dialog's Ignore
    ' goes on; Profile ▸ Exit then closes the splash, which puts a Settings.bak back and leaves the end to the exit.
    <Fact>
    Public Sub AfterACrashAtStartIgnoreGoesOnAndExitRestoresTheBackup()
        Dim dir As String = NewAppData()
        File.WriteAllText(Path.Combine(dir, "Settings.xml"), "<SETTINGS><PROFILES/></SETTINGS>")
        Serve(UpdateURL, "<?xml version=""1.0""?><verfile><updates><file path=""a"" ver=""2")
        StartupTests.QuietStart()
        Global.Entelechy.My.MySettings.Default.StartupUpdates = True
        ' The start runs on a thread of its own, with its own message queue, as at a fresh start: a quit that an earlier
        ' test's Application.Exit posted would end the crash dialog's loop unanswered and leave the forms disabled. A
        ' control made here first makes the windows that all threads share (the driver's and the one that carries async
        ' results back), so they do not belong to that thread, which ends with the test.
        Using c As New Control
            c.CreateControl()
        End Using
        Dim failure As Exception = Nothing
        Dim start As New Threading.Thread(
            Sub()
                Try
                    ' The application framework's part: the splash shown, and a form's exception handed to the crash dialog.
                    Dim app = Global.Entelechy.My.MyProject.Application
                    Dim unhandled As MethodInfo = app.GetType.GetMethod("OnUnhandledException", BindingFlags.NonPublic Or BindingFlags.Instance)
                    Dim failed As Threading.ThreadExceptionEventHandler =
                        Sub(s, a) unhandled.Invoke(app, {New ApplicationServices.UnhandledExceptionEventArgs(True, a.Exception)})
                    Dim splash As frmSplash = Global.Entelechy.My.MyProject.Forms.frmSplash
                    Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
                    Dim ignored As Boolean = False
                    Using ignore As New Timer With {.Interval = 50}
                        AddHandler ignore.Tick, Sub()
                                                    For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = "Error in Entelechy").ToList
                                                        ignored = True
                                                        box.Controls(0).Controls.OfType(Of Button).First(Function(b) b.Text = "Ignore and Continue").PerformClick()
                                                    Next
                                                End Sub
                        AddHandler Application.ThreadException, failed
                        Try
                            splash.Show()
                            ignore.Start()
                            main.Show()
                            Assert.True(ignored)
                            Assert.True(main.Visible AndAlso splash.Visible)
                            File.WriteAllText(Path.Combine(dir, "Settings.bak"), StartupTests.TwoProfiles)
                            main.mnuProfileExit.PerformClick()
                            Assert.True(splash.IsDisposed AndAlso main.IsDisposed)
                            Assert.Contains("alice", File.ReadAllText(Path.Combine(dir, "Settings.xml")))
                            Assert.False(File.Exists(Path.Combine(dir, "Settings.bak")))
                        Finally
                            RemoveHandler Application.ThreadException, failed
                            Global.Entelechy.My.MySettings.Default.StartupUpdates = False
                        End Try
                    End Using
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        start.SetApartmentState(Threading.ApartmentState.STA)
        start.Start()
        start.Join()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    <Fact>
    Public Sub ALinkGetsThePagesTitleAndAnImagesTypeAndSize()
        Dim engine As String = Path.Combine(NewAppData(), "engine")
        Using zip As New ZipFile(Path.Combine(Here, "gecko.zip"))
            zip.ExtractAll(engine)
        End Using
        Gecko.Xpcom.Initialize(engine)
        Serve("http://127.0.0.1/page.html", "<html><head><title>A &amp; B</title></head><body>x</body></html>")
        ' An image long enough that its type is known while it still downloads, so the grabber stops the download.
        Dim png As String = Serve("http://127.0.0.1/pic.png", "")
        File.WriteAllBytes(png, New Byte(300000) {})
        Using f As New Form, chat As New GeckoChat With {.Dock = DockStyle.Fill}
            f.Controls.Add(chat)
            f.Show()
            Assert.True(WaitFor(Function() chat.IsLoaded))
            For Each t In {("page.html", "A && B"), ("pic.png", "image/png (" & ByteSize(New FileInfo(png).Length) & ")")}
                Dim url As String = $"http://127.0.0.1:{Port}/{t.Item1}"
                chat.AddChat(GeckoChat.ChatType.UserChat, "al", "see " & url)
                Dim doc = GetType(GeckoChat).GetProperty("gwBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chat).Document
                Assert.True(WaitFor(Function() CType(doc.GetElementsByName("URL"), IEnumerable(Of Gecko.GeckoHtmlElement)).Any(Function(a) a.GetAttribute("title") = t.Item2)), t.Item2)
            Next
            ' The image linked again is shown from the cache, here with a stored size of 2.5 GB.
            Dim grabber As Object = GetType(GeckoChat).GetField("_titleGrabber", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chat)
            Dim cache As ArrayList = grabber.GetType.GetField("TitleList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(grabber)
            Dim cached As ValueType = cache(1)
            cached.GetType.GetField("Title").SetValue(cached, "image/png (2.5 GB)")
            cache(1) = cached
            Dim pic As String = $"http://127.0.0.1:{Port}/pic.png"
            chat.AddChat(GeckoChat.ChatType.UserChat, "al", "again " & pic)
            Dim page = GetType(GeckoChat).GetProperty("gwBrowse", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(chat).Document
            Assert.True(WaitFor(Function() CType(page.GetElementsByName("URL"), IEnumerable(Of Gecko.GeckoHtmlElement)).Any(Function(a) a.GetAttribute("href") = "##" & pic AndAlso a.GetAttribute("title") = "image/png (2.5 GB)")))
        End Using
    End Sub

End Class
