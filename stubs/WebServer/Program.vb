' Stand-in for the web hosts the client names (update.example, bugs.example, linked pages): a plain HTTP/1.1 server
' on 127.0.0.1. GET and HEAD serve FOLDER/<host>/<path> ("/" serves index.html); a POST is written to
' FOLDER/posts/<n>.txt and answered with the page at its path, so a post to a page that is not there is refused
' (404). The host comes from the request line when the client uses it as its proxy (http_proxy), else from the
' Host header. Usage:
'   WebServer.exe port folder

Module Program

    Private Folder As String
    Private PostCount As Integer

    Function Main(ByVal args As String()) As Integer
        Dim port As Integer
        If args.Length < 2 OrElse Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("usage: WebServer.exe port folder")
            Return 2
        End If
        Folder = Path.GetFullPath(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port & " serving " & Folder)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client))
            t.IsBackground = True
            t.Start()
        Loop
    End Function

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using stream As NetworkStream = client.GetStream()
                Dim head As String() = ReadHead(stream).Split({vbCrLf}, StringSplitOptions.None)
                Dim request As String() = head(0).Split(" "c)
                Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each line As String In head.Skip(1)
                    If line.Contains(":") Then headers(line.Substring(0, line.IndexOf(":"c)).Trim) = line.Substring(line.IndexOf(":"c) + 1).Trim
                Next
                ' Through a proxy the request line holds the whole address; otherwise it is put together from Host.
                Dim url As New Uri(If(request(1).StartsWith("/"), "http://" & headers("Host") & request(1), request(1)))
                Dim body As Byte() = New Byte(If(headers.ContainsKey("Content-Length"), CInt(headers("Content-Length")), 0) - 1) {}
                Dim got As Integer = 0
                Do While got < body.Length
                    Dim n As Integer = stream.Read(body, got, body.Length - got)
                    If n = 0 Then Exit Do
                    got += n
                Loop
                Dim file As String = Path.Combine(Folder, url.Host, Uri.UnescapeDataString(url.AbsolutePath).TrimStart("/"c))
                If url.AbsolutePath.EndsWith("/") Then file = Path.Combine(file, "index.html")
                Dim note As String = String.Empty
                If request(0) = "POST" Then
                    Dim posts As String = Path.Combine(Folder, "posts")
                    Directory.CreateDirectory(posts)
                    Dim record As String = Path.Combine(posts, Interlocked.Increment(PostCount) & ".txt")
                    IO.File.WriteAllText(record, "POST " & url.ToString & vbLf & headers("Content-Type") & vbLf & vbLf)
                    Using f As New FileStream(record, FileMode.Append)
                        f.Write(body, 0, body.Length)
                    End Using
                    note = " (" & body.Length & " bytes to " & record & ")"
                End If
                Dim status As String = "200 OK", content As Byte() = {}
                If IO.File.Exists(file) Then content = IO.File.ReadAllBytes(file) Else status = "404 Not Found" : content = Encoding.ASCII.GetBytes("404 Not Found")
                Console.WriteLine(request(0) & " " & url.ToString & " " & status.Substring(0, 3) & note)
                Dim answer As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & ContentType(file) & vbCrLf &
                                                               "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(answer, 0, answer.Length)
                If request(0) <> "HEAD" Then stream.Write(content, 0, content.Length)
            End Using
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    ''' <summary>The request line and headers, up to the empty line.</summary>
    Private Function ReadHead(ByVal stream As Stream) As String
        Dim head As New StringBuilder
        Do Until head.Length >= 4 AndAlso head.ToString(head.Length - 4, 4) = vbCrLf & vbCrLf
            Dim b As Integer = stream.ReadByte()
            If b < 0 Then Exit Do
            head.Append(ChrW(b))
        Loop
        Return head.ToString.TrimEnd
    End Function

    Private Function ContentType(ByVal file As String) As String
        Select Case Path.GetExtension(file).ToLowerInvariant
            Case ".html", ".htm", ".php" : Return "text/html; charset=utf-8"
            Case ".xml" : Return "text/xml"
            Case ".txt" : Return "text/plain"
            Case ".png" : Return "image/png"
            Case ".gif" : Return "image/gif"
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case ".svg" : Return "image/svg+xml"
            Case ".zip" : Return "application/zip"
            Case Else : Return "application/octet-stream"
        End Select
    End Function

End Module
