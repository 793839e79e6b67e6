Imports Ionic.Zip

''' <summary>
''' Replaces an application's files with those from an update archive, using a temp folder and an
''' application folder given on the command line. Main waits until the application's process is
''' gone. For each zip entry it moves any existing file into the temp folder's old subfolder,
''' extracts the new file, and restores its timestamps and attributes from ver.xml through
''' GetFileDetails. On success the archive is deleted and the application is relaunched. On any
''' exception the archive is deleted and the files saved under old are moved back before relaunch.
''' </summary>
Module modMain

    Sub Main()
        Dim fTmp As String = String.Empty
        Dim fApp As String = String.Empty
        ' Arguments take the form /tmp=path and /app=path. A later duplicate overrides an earlier
        ' one, and a missing argument leaves its value empty.
        For Each arg As String In My.Application.CommandLineArgs
            ' Substring(5) drops the five-character prefix, and quotes are stripped, so
            ' /tmp="C:\T" becomes C:\T.
            If arg.StartsWith("/tmp=") Then fTmp = arg.Substring(5).Replace(Chr(34), "")
            If arg.StartsWith("/app=") Then fApp = arg.Substring(5).Replace(Chr(34), "")
        Next
        Try
            ' If no update zip is present, the program only prints a notice and waits for a key.
            If My.Computer.FileSystem.FileExists(fTmp + "\Update.zip") Then
                Console.Clear()
                Console.WriteLine("==============================")
                Console.WriteLine("  Entelechy Update un-Packer  ")
                Console.WriteLine("==============================")
                Console.WriteLine()
                Console.Write("Waiting for Entelechy to close...")
                ' Polls once a second. IsRunningUnderMono covers an application hosted by mono,
                ' which a process-name lookup would not find.
                Do While Process.GetProcessesByName("Entelechy").Count > 0 OrElse IsRunningUnderMono()
                    Threading.Thread.Sleep(1000)
                    Console.Write(".")
                Loop
                Console.WriteLine()
                Console.WriteLine()
                If My.Computer.FileSystem.DirectoryExists(fApp) Then
                Else
                    My.Computer.FileSystem.CreateDirectory(fApp)
                End If
                Using zip1 As ZipFile = ZipFile.Read(fTmp + "\Update.zip")
                    For Each e As ZipEntry In zip1
                        Console.WriteLine("Extracting " + e.FileName + "...")
                        ' Each entry's relative name is used under both the application folder and
                        ' the backup folder, so it must resolve inside both.
                        If Not IsInsideFolder(fApp, e.FileName) OrElse Not IsInsideFolder(fTmp + "\old", e.FileName) Then
                            Throw New IO.IOException("Invalid path in update archive: " + e.FileName)
                        End If
                        ' The existing file is moved aside rather than deleted so that the catch
                        ' block can restore it, keeping the same relative path under old.
                        If My.Computer.FileSystem.FileExists(fApp + "\" + e.FileName) Then
                            My.Computer.FileSystem.MoveFile(fApp + "\" + e.FileName, fTmp + "\old\" + e.FileName)
                        End If
                        e.Extract(fApp, ExtractExistingFileAction.OverwriteSilently)
                        Dim t As FileDetails
                        ' ver.xml is loaded again for every entry.
                        t = GetFileDetails(fTmp + "\ver.xml", e.FileName)
                        ' With no matching record, GetFileDetails returns Nothing. Its FilePath is
                        ' Nothing, which VB compares equal to String.Empty, so the metadata step
                        ' is skipped.
                        If Not t.FilePath = String.Empty Then
                            My.Computer.FileSystem.GetFileInfo(fApp + "\" + e.FileName).CreationTimeUtc = t.FileInfo.Created
                            My.Computer.FileSystem.GetFileInfo(fApp + "\" + e.FileName).LastWriteTimeUtc = t.FileInfo.LastWrite
                            My.Computer.FileSystem.GetFileInfo(fApp + "\" + e.FileName).Attributes = t.FileInfo.Attributes
                        End If
                    Next
                End Using
                Console.WriteLine()
                Console.WriteLine("Removing update zip...")
                If My.Computer.FileSystem.FileExists(fTmp + "\Update.zip") Then
                    My.Computer.FileSystem.DeleteFile(fTmp + "\Update.zip")
                End If
                Console.WriteLine()
                Console.WriteLine("Update complete!")

                Process.Start(IO.Path.Combine(fApp, "Entelechy.exe"))
            Else
                Console.Clear()
                Console.WriteLine("==============================")
                Console.WriteLine("  Entelechy Update un-Packer  ")
                Console.WriteLine("==============================")
                Console.WriteLine()
                Console.WriteLine("You do not need to run this program. It is for self-update purposes.")
                Console.Write("Press any key to close...")
                System.Console.ReadKey(True)
            End If
        Catch ex As Exception
            Console.Clear()
            Console.WriteLine("==============================")
            Console.WriteLine("  Entelechy Update un-Packer  ")
            Console.WriteLine("==============================")
            Console.WriteLine()
            Console.WriteLine(ex.Message)
            ' Without an application folder there is nothing to restore or relaunch.
            If fApp = String.Empty Then
                Console.WriteLine("Update failed. You will need to restart Entelechy. Press any key to close.")
                Console.ReadKey(True)
            Else
                Console.WriteLine("Update failed.")
                Console.ReadKey(True)
                If fTmp = String.Empty Then

                Else
                    ' The archive is deleted on failure too, so the same zip is not applied again.
                    If My.Computer.FileSystem.FileExists(fTmp + "\Update.zip") Then
                        My.Computer.FileSystem.DeleteFile(fTmp + "\Update.zip")
                    End If
                    If My.Computer.FileSystem.DirectoryExists(fTmp + "\old") Then
                        Console.WriteLine("Rolling back changes...")
                        For Each f As String In My.Computer.FileSystem.GetFiles(fTmp + "\old", FileIO.SearchOption.SearchAllSubDirectories)
                            Dim fn As String
                            ' fn is the path relative to the backup folder. With old at C:\T\old
                            ' and f at C:\T\old\bin\a.dll, removing the prefix plus one separator
                            ' leaves bin\a.dll.
                            fn = f.Substring(My.Computer.FileSystem.GetDirectoryInfo(fTmp + "\old").FullName.Length + 1)
                            Console.WriteLine("Reverting " + fApp + "\" + fn + "...")
                            ' Overwrite True lets the saved original replace any newly extracted
                            ' file at the same path.
                            My.Computer.FileSystem.MoveFile(f, fApp + "\" + fn, True)
                        Next
                        Console.WriteLine()
                    End If
                End If
                Console.WriteLine("Press any key to restart Entelechy.")
                Console.ReadKey(True)
                Process.Start(IO.Path.Combine(fApp, "Entelechy.exe"))
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Holds one file record from ver.xml. Main reads only FilePath and the FileInfo values.
    ''' </summary>
    Private Structure FileDetails
        Public FilePath As String
        Public FileInfo As FileDetail
        Public FileHash As String
        Public FileURL As String
        Public FileVer As String
        Structure FileDetail
            Public Attributes As IO.FileAttributes
            Public Created As Date
            Public LastWrite As Date
            Public Length As Long
        End Structure
    End Structure

    'Under Mono the program runs as "mono", so its command line tells whether Entelechy.exe is running.
    Private Function IsRunningUnderMono() As Boolean
        ' Reading /proc/<id>/cmdline fails where there is no /proc or when a process has exited.
        ' Those errors are swallowed, so such processes count as not matching.
        For Each p As Process In Process.GetProcesses()
            Try
                If IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains("Entelechy.exe") Then Return True
            Catch ex As Exception
            End Try
        Next
        Return False
    End Function

    Private Function IsInsideFolder(baseDir As String, relPath As String) As Boolean
        ' Appending a separator stops a sibling such as C:\AppOld from matching root C:\App\, and
        ' the comparison ignores case. Example: baseDir C:\App with relPath ..\x gives full C:\x,
        ' which fails.
        Dim root As String = IO.Path.GetFullPath(baseDir).TrimEnd("\"c, "/"c) + IO.Path.DirectorySeparatorChar
        Dim full As String = IO.Path.GetFullPath(IO.Path.Combine(baseDir, relPath))
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function GetFileDetails(XML As String, Path As String) As FileDetails
        ' A missing verfile root makes the next step throw, while a missing updates element just
        ' yields Nothing.
        Dim doc As XDocument = XDocument.Load(XML)
        Dim root As XElement = doc.Element("verfile")
        Dim updates As XElement = root.Element("updates")
        If Not updates Is Nothing Then
            For Each file As XElement In updates.Elements("file")
                ' Matching is exact and case-sensitive against the entry name as stored in the
                ' zip, and the first match is returned.
                If file.Element("path").Value = Path Then
                    Dim t As FileDetails
                    t.FilePath = file.Element("path").Value
                    ' Attributes are stored as an integer flag value. The dates go through CDate,
                    ' so they are parsed using the current culture. Any missing child element
                    ' throws, which Main's catch turns into a rollback.
                    t.FileInfo.Attributes = CType(CInt(file.Element("info").Element("attributes").Value), IO.FileAttributes)
                    t.FileInfo.Created = CDate(file.Element("info").Element("created").Value)
                    t.FileInfo.LastWrite = CDate(file.Element("info").Element("lastwrite").Value)
                    t.FileInfo.Length = CLng(file.Element("info").Element("length").Value)
                    t.FileHash = file.Element("hash").Value
                    t.FileURL = file.Element("url").Value
                    t.FileVer = file.Element("ver").Value
                    Return t
                End If
            Next
            Return Nothing
        Else
            Return Nothing
        End If
    End Function

End Module
