Imports Entelechy
Imports System.Net.Sockets

''' <summary>
''' The Battle.net stand-in started on a free loopback port with its accounts, the chat engine unpacked as frmMain_Load
''' does, made-up game files for the version check, and clients on their own windows as a tab holds them.
''' </summary>
Public MustInherit Class StandInHost
    Implements IDisposable

    Protected ReadOnly Server As Process
    Protected ReadOnly Port As Integer
    Protected ReadOnly AccountsPath As String
    Private ReadOnly Product As BnetClient.GameType
    Private ReadOnly Hashes As String
    Private ReadOnly Forms As New List(Of Form)
    Private ReadOnly ServerLog As New List(Of String)

    Protected Sub New(Product As BnetClient.GameType, GameFiles As String(), ParamArray Accounts As String())
        Me.New(Product, GameFiles, Nothing, Accounts)
    End Sub

    ''' <summary>The same with the stand-in serving the files of a folder (on its port and on 127.0.0.1:6112).</summary>
    Protected Sub New(Product As BnetClient.GameType, GameFiles As String(), Files As DirectoryInfo, ParamArray Accounts As String())
        Me.Product = Product
        Dim dir As String = NewAppData()
        Dim engine As String = Path.Combine(dir, "engine")
        Using zip As New Ionic.Zip.ZipFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gecko.zip"))
            zip.ExtractAll(engine)
        End Using
        Gecko.Xpcom.Initialize(engine)
        Hashes = Path.Combine(dir, "Hashes")
        Directory.CreateDirectory(Path.Combine(Hashes, Product.ToString))
        For Each f As String In GameFiles
            File.WriteAllBytes(Path.Combine(Hashes, Product.ToString, f), Enumerable.Range(0, 1500).Select(Function(i) CByte((i * 7 + f.Length) And 255)).ToArray)
        Next
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, Net.IPEndPoint).Port
        listener.Stop()
        Dim accountsFile As String = Path.Combine(dir, "accounts.txt")
        AccountsPath = accountsFile
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BnetServer.exe")
        For i As Integer = 0 To Accounts.Length - 2 Step 2
            Process.Start(New ProcessStartInfo("mono", $"""{exe}"" --add {Accounts(i)} {Accounts(i + 1)} ""{accountsFile}""") With {.UseShellExecute = False}).WaitForExit()
        Next
        File.WriteAllLines(accountsFile & ".data", UserData)
        Server = Process.Start(New ProcessStartInfo("mono", $"""{exe}"" {Port} ""{accountsFile}""" & If(Files Is Nothing, "", $" 0 ""{Files.FullName}""")) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim ready As New Threading.ManualResetEvent(False)
        AddHandler Server.OutputDataReceived, Sub(sender, e)
                                                  If e.Data Is Nothing Then Exit Sub
                                                  SyncLock ServerLog
                                                      ServerLog.Add(e.Data)
                                                  End SyncLock
                                                  If e.Data.StartsWith("listening") Then ready.Set()
                                              End Sub
        Server.BeginOutputReadLine()
        Server.BeginErrorReadLine()
        Assert.True(ready.WaitOne(20000))
    End Sub

    ''' <summary>Lines of the stand-in's user data file (account, tab, key, tab, value), written before it starts.</summary>
    Protected Overridable ReadOnly Property UserData As String()
        Get
            Return New String() {}
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Forms
            f.Dispose()
        Next
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
    End Sub

    ''' <summary>Whether the stand-in printed a line containing the text.</summary>
    Protected Function Logged(text As String) As Boolean
        SyncLock ServerLog
            Return ServerLog.Any(Function(l) l.Contains(text))
        End SyncLock
    End Function

    ''' <summary>A client on its own window, as a tab holds it, with a profile of the product on the stand-in.</summary>
    Protected Function NewClient(account As String, password As String, Optional utf8 As Boolean = False) As BnetClient
        Dim f As New Form With {.Size = New Size(700, 500)}
        Dim c As New BnetClient With {.Dock = DockStyle.Fill}
        f.Controls.Add(c)
        Forms.Add(f)
        f.Show()
        Dim cfg As New BnetClient.cConfig
        cfg.Server = "127.0.0.1:" & Port
        cfg.HashPath = Hashes
        cfg.UTF8 = utf8
        cfg.AutoReconnect = False
        cfg.Account.Username = account
        cfg.Account.Password = password
        cfg.Account.HomeChannel = "Test"
        cfg.Account.Client.Product = Product
        c.Config = cfg
        Assert.True(WaitFor(Function() c.gChat.IsLoaded))
        Return c
    End Function

End Class
