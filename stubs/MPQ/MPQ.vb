' Stand-in for the MPQ archive reader class `MPQ` that modIconHandler.SaveBLP calls
' (New(path), GetListFile, OpenFile, SaveToPath). Every read is handed on to Debian's
' StormLib (libstorm.so.9); this class only opens, reads and closes through it.

Public Class MPQ

    Private Const StormLib As String = "libstorm.so.9"
    Private Const MPQ_OPEN_READ_ONLY As UInteger = &H100UI
    Private Const SFILE_OPEN_FROM_MPQ As UInteger = 0UI
    Private Const SFILE_INVALID_SIZE As UInteger = &HFFFFFFFFUI

    <DllImport(StormLib, CharSet:=CharSet.Ansi, BestFitMapping:=False)>
    Private Shared Function SFileOpenArchive(szMpqName As String, dwPriority As UInteger, dwFlags As UInteger, ByRef phMpq As IntPtr) As <MarshalAs(UnmanagedType.I1)> Boolean
    End Function
    <DllImport(StormLib)>
    Private Shared Function SFileCloseArchive(hMpq As IntPtr) As <MarshalAs(UnmanagedType.I1)> Boolean
    End Function
    <DllImport(StormLib, CharSet:=CharSet.Ansi, BestFitMapping:=False)>
    Private Shared Function SFileOpenFileEx(hMpq As IntPtr, szFileName As String, dwSearchScope As UInteger, ByRef phFile As IntPtr) As <MarshalAs(UnmanagedType.I1)> Boolean
    End Function
    <DllImport(StormLib)>
    Private Shared Function SFileGetFileSize(hFile As IntPtr, ByRef pdwFileSizeHigh As UInteger) As UInteger
    End Function
    <DllImport(StormLib)>
    Private Shared Function SFileReadFile(hFile As IntPtr, lpBuffer As Byte(), dwToRead As UInteger, ByRef pdwRead As UInteger, lpOverlapped As IntPtr) As <MarshalAs(UnmanagedType.I1)> Boolean
    End Function
    <DllImport(StormLib)>
    Private Shared Function SFileCloseFile(hFile As IntPtr) As <MarshalAs(UnmanagedType.I1)> Boolean
    End Function
    <DllImport(StormLib)>
    Private Shared Function GetLastError() As UInteger
    End Function

    Private ReadOnly m_Path As String

    ''' <summary>Opens the archive once to check it; every later call opens and closes it again.</summary>
    Public Sub New(ByVal ArchivePath As String)
        ' The caller joins paths with backslashes; MONO_IOMAP does not reach a native library.
        If Path.DirectorySeparatorChar <> "\"c Then ArchivePath = ArchivePath.Replace("\"c, Path.DirectorySeparatorChar)
        m_Path = ArchivePath
        Dim h As IntPtr = OpenArchive()
        SFileCloseArchive(h)
    End Sub

    ''' <summary>The archive's "(listfile)" as text, or "" when the archive has none.</summary>
    Public Function GetListFile() As String
        Dim data As Byte() = ReadFile("(listfile)", False)
        If data Is Nothing Then Return String.Empty
        Return Encoding.UTF8.GetString(data)
    End Function

    ''' <summary>The bytes of one file in the archive.</summary>
    Public Function OpenFile(ByVal FileName As String) As Byte()
        Return ReadFile(FileName, True)
    End Function

    ''' <summary>Writes one file of the archive into TargetDir, under the last part of its name.</summary>
    Public Sub SaveToPath(ByVal FileName As String, ByVal TargetDir As String)
        Dim data As Byte() = ReadFile(FileName, True)
        Dim name As String = FileName.Substring(FileName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
        If Not Directory.Exists(TargetDir) Then Directory.CreateDirectory(TargetDir)
        File.WriteAllBytes(Path.Combine(TargetDir, name), data)
    End Sub

    Private Function OpenArchive() As IntPtr
        Dim h As IntPtr = IntPtr.Zero
        If Not SFileOpenArchive(m_Path, 0UI, MPQ_OPEN_READ_ONLY, h) Then
            Throw New IOException("Cannot open MPQ archive '" & m_Path & "' (StormLib error " & GetLastError() & ").")
        End If
        Return h
    End Function

    Private Function ReadFile(ByVal FileName As String, ByVal MustExist As Boolean) As Byte()
        Dim hMpq As IntPtr = OpenArchive()
        Try
            Dim hFile As IntPtr = IntPtr.Zero
            If Not SFileOpenFileEx(hMpq, FileName, SFILE_OPEN_FROM_MPQ, hFile) Then
                If MustExist Then Throw New FileNotFoundException("'" & FileName & "' is not in MPQ archive '" & m_Path & "' (StormLib error " & GetLastError() & ").", FileName)
                Return Nothing
            End If
            Try
                Dim high As UInteger = 0
                Dim size As UInteger = SFileGetFileSize(hFile, high)
                If size = SFILE_INVALID_SIZE OrElse high <> 0 Then Throw New IOException("Cannot get the size of '" & FileName & "' in '" & m_Path & "'.")
                Dim buffer(CInt(size) - 1) As Byte
                Dim read As UInteger = 0
                If size > 0 AndAlso (Not SFileReadFile(hFile, buffer, size, read, IntPtr.Zero) OrElse read <> size) Then
                    Throw New IOException("Cannot read '" & FileName & "' from '" & m_Path & "' (StormLib error " & GetLastError() & ").")
                End If
                Return buffer
            Finally
                SFileCloseFile(hFile)
            End Try
        Finally
            SFileCloseArchive(hMpq)
        End Try
    End Function

End Class
