''' <summary>
''' Unpacks the program's embedded icon resources into a store folder and splits them into one PNG
''' per icon under a temp folder, then serves WAR3/W3XP names and images from the extracted files.
''' ParseAllIcons drives the work: it makes both folders, then for each icon set checks whether any
''' expected PNG is missing and only then rebuilds that set. A rebuild writes the resource to the
''' store through LoadIcons, which skips the write when a file of the same length is already there,
''' and parses the stored copy with the PCX, PNG, BNI or MPQ/BLP readers. Icons_Temp and Icons_Store
''' are cached path prefixes shared by every routine. GetW3IcoName and GetW3IcoIcon only read files
''' that SaveBLP wrote, so they return their fallbacks until parsing has run.
''' </summary>
Public Module modIconHandler

#Region "Properties"
    ''' <summary>
    ''' The Static local keeps the path after the first call and is rebuilt only while empty. The
    ''' trailing backslash lets callers append names directly, as in Icons_Temp &amp; "DRTL".
    ''' </summary>
    Public ReadOnly Property Icons_Temp As String
        Get
            Static IconsTempPath As String
            If String.IsNullOrEmpty(IconsTempPath) Then
                IconsTempPath = modConstants.AppTemp & "\icons\"
            End If
            Return IconsTempPath
        End Get
    End Property

    ''' <summary>
    ''' Cached the same way as Icons_Temp, but under modConstants.AppStore. It holds the resource
    ''' files (.pcx, .bni, .png) that the temp PNGs are cut from.
    ''' </summary>
    Public ReadOnly Property Icons_Store As String
        Get
            Static IconsStorePath As String
            If String.IsNullOrEmpty(IconsStorePath) Then
                IconsStorePath = modConstants.AppStore & "\icons\"
            End If
            Return IconsStorePath
        End Get
    End Property
#End Region

#Region "Delegates"
    ''' <summary>
    ''' Both roots are created first because the save routines below build paths and subfolders
    ''' under them.
    ''' </summary>
    Public Sub ParseAllIcons()
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp) = False Then
            My.Computer.FileSystem.CreateDirectory(Icons_Temp)
        End If
        If My.Computer.FileSystem.DirectoryExists(Icons_Store) = False Then
            My.Computer.FileSystem.CreateDirectory(Icons_Store)
        End If
        ParseStandardIcons()
        Dim HasWar3 As Boolean
        ' ParseWAR3Icons has already re-extracted the built-in WAR3 set when it returns True.
        HasWar3 = ParseWAR3Icons()

        ' The STAR list file is not written from resources here. It is only parsed when the store
        ' already holds it and there is no icons_STAR folder in the store.
        If My.Computer.FileSystem.FileExists(Icons_Store & "icons_STAR.bni") AndAlso My.Computer.FileSystem.DirectoryExists(Icons_Store & "icons_STAR") = False Then
            ParseIconsSTAR()
        End If
        If My.Computer.FileSystem.FileExists(Icons_Store & "icons-WAR3.bni") Then
            ' icons-WAR3.bni extracts into the same WAR3 folders right after the built-in set, so
            ' its same-named PNGs replace those just written. It only runs in a pass that rebuilt
            ' WAR3.
            If HasWar3 Then
                ParseIconsWAR3()
            End If
        End If
    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' True means "rebuild this set": the folder is missing, or any of 0.png to (ImageCount-1).png
    ''' is absent. For ImageCount 12 it checks 0.png to 11.png, and a missing 7.png returns True at
    ''' n = 7. An existing folder with ImageCount 0 gives False.
    ''' </summary>
    Private Function CheckDir(ByVal Directory As String, ByVal ImageCount As Integer) As Boolean
        If My.Computer.FileSystem.DirectoryExists(Directory) Then
            For n As Integer = 0 To ImageCount - 1
                If My.Computer.FileSystem.FileExists(Directory & "\" & Microsoft.VisualBasic.Trim(CStr(n)) & ".png") = False Then
                    Return True
                End If
            Next
        Else
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Each count is the number of numbered PNGs a set must have. PCX sets land in
    ''' Icons_Temp\&lt;name&gt;, and the L_ sets in Icons_Temp\Full\&lt;name&gt;. L_DSHR, L_STAR,
    ''' L_JSTR and L_W2BN are Bitmap resources, so they go through SaveLargePNG instead of a PCX
    ''' parser.
    ''' </summary>
    Private Sub ParseStandardIcons()
        Dim ResourceByteArray() As Byte
        ParseIconsDefault()
        If CheckDir(Icons_Temp & "DRTL", 12) Then
            ResourceByteArray = My.Resources.DRTL
            SavePCX("DRTL", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "DSHR", 1) Then
            ResourceByteArray = My.Resources.DSHR
            SavePCX("DSHR", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "STAR", 72) Then
            ResourceByteArray = My.Resources.STAR
            SavePCX("STAR", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "D2DV", 420) Then
            ResourceByteArray = My.Resources.D2DV
            SavePCX("D2DV", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "D2XP", 714) Then
            ResourceByteArray = My.Resources.D2XP
            SavePCX("D2XP", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "Full\L_DRTL", 12) Then
            ResourceByteArray = My.Resources.L_DRTL
            SaveLargePCX("L_DRTL", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "Full\L_DSHR", 2) Then
            SaveLargePNG("L_DSHR", My.Resources.L_DSHR)
        End If
        If CheckDir(Icons_Temp & "Full\L_STAR", 16) Then
            SaveLargePNG("L_STAR", My.Resources.L_STAR)
        End If
        If CheckDir(Icons_Temp & "Full\L_JSTR", 2) Then
            SaveLargePNG("L_JSTR", My.Resources.L_JSTR)
        End If
        If CheckDir(Icons_Temp & "Full\L_W2BN", 24) Then
            SaveLargePNG("L_W2BN", My.Resources.L_W2BN)
        End If
        If CheckDir(Icons_Temp & "Full\L_D2DV", 420) Then
            ResourceByteArray = My.Resources.L_D2DV
            SaveLargePCX("L_D2DV", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "Full\L_D2XP", 714) Then
            ResourceByteArray = My.Resources.L_D2XP
            SaveLargePCX("L_D2XP", ResourceByteArray)
        End If
        If CheckDir(Icons_Temp & "W2BN", 34) Then
            ResourceByteArray = My.Resources.W2BN
            SavePCX("W2BN", ResourceByteArray)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the WAR3 set needed rebuilding, and in that case has already rebuilt it at
    ''' the end. Each index line longer than 2 characters names an image. The part after its last
    ''' backslash, plus ".png", is the file that must exist, so "a\WAR3_x.blp" needs WAR3_x.blp.png.
    ''' Shorter lines, such as the empty one after a trailing CrLf, are skipped.
    ''' </summary>
    Private Function ParseWAR3Icons() As Boolean
        Dim Result As Boolean = False
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "WAR3") Then
            If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\iconindex_clan.txt") Then
                Dim items As String() = Split(My.Computer.FileSystem.ReadAllText(Icons_Temp & "WAR3\iconindex_clan.txt"), vbCrLf)
                For Each val As String In items
                    If val.Length > 2 Then
                        If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\" & val.Substring(val.LastIndexOf("\") + 1) & ".png") = False Then
                            Result = True
                            Exit For
                        End If
                    End If
                Next
            End If
            If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\iconindex_bnet.txt") Then
                Dim items As String() = Split(My.Computer.FileSystem.ReadAllText(Icons_Temp & "WAR3\iconindex_bnet.txt"), vbCrLf)
                For Each val As String In items
                    If val.Length > 2 Then
                        If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\" & val.Substring(val.LastIndexOf("\") + 1) & ".png") = False Then
                            Result = True
                            Exit For
                        End If
                    End If
                Next
            End If
            ' The clan and bnet lists are checked whenever they exist, but def and def2 only while
            ' nothing missing has been found yet.
            If Result = False Then
                If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\iconindex_def.txt") Then
                    Dim items As String() = Split(My.Computer.FileSystem.ReadAllText(Icons_Temp & "WAR3\iconindex_def.txt"), vbCrLf)
                    For Each val As String In items
                        If val.Length > 2 Then
                            If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\" & val.Substring(val.LastIndexOf("\") + 1) & ".png") = False Then
                                Result = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            If Result = False Then
                If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\iconindex_def2.txt") Then
                    Dim items As String() = Split(My.Computer.FileSystem.ReadAllText(Icons_Temp & "WAR3\iconindex_def2.txt"), vbCrLf)
                    For Each val As String In items
                        If val.Length > 2 Then
                            If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\" & val.Substring(val.LastIndexOf("\") + 1) & ".png") = False Then
                                Result = True
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
        Else
            ' A missing WAR3 temp folder means nothing was ever extracted.
            Result = True
        End If
        ' A missing store WAR3.bni, or one whose size differs from the embedded resource, also
        ' forces a rebuild. This catches a changed resource even when every listed PNG exists.
        If My.Computer.FileSystem.FileExists(Icons_Store & "WAR3.bni") = False OrElse My.Computer.FileSystem.GetFileInfo(Icons_Store & "WAR3.bni").Length <> My.Resources.WAR3.Length Then Result = True
        ' Passing the resource makes SaveBLP write it to the store first through LoadIcons.
        If Result Then SaveBLP("WAR3", "WAR3", My.Resources.WAR3)
        Return Result
    End Function

    ''' <summary>
    ''' The set is rebuilt when the temp icons folder or any of its 14 named PNGs is missing.
    ''' FLAG_20 is the file for UserFlags &amp;H20 (32), because SaveBNI names flag icons in hex.
    ''' Nothing happens if the store has no icons.bni, since SaveBNI checks for that file.
    ''' </summary>
    Public Sub ParseIconsDefault()
        Dim Result As Boolean = False
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "icons") Then
            If My.Computer.FileSystem.FileExists(Icons_Temp & "icons\DRTL.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\DSHR.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\D2DV.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\D2XP.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\STAR.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\SEXP.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\JSTR.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\SSHR.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\W2BN.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\W3XP.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\CHAT.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\FLAG_1.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\FLAG_2.png") AndAlso My.Computer.FileSystem.FileExists(Icons_Temp & "icons\FLAG_20.png") Then
                Result = False
            Else
                Result = True
            End If
        Else
            Result = True
        End If
        If Result Then SaveBNI("icons")
    End Sub

    Public Sub ParseIconsSTAR()
        SaveBNI("icons_STAR")
    End Sub
    ''' <summary>
    ''' Nothing is passed as the resource, so the store's icons-WAR3.bni is used as it is and must
    ''' already be there.
    ''' </summary>
    Public Sub ParseIconsWAR3()
        SaveBLP("icons-WAR3", "WAR3", Nothing)
    End Sub
#End Region

#Region "Save Functions"
    ''' <summary>
    ''' The resource is written to the store if needed, and then the stored file, not the byte
    ''' array, is parsed. Each non-Nothing icon is saved as &lt;index&gt;.png, so the numbering
    ''' matches CheckDir's 0 to ImageCount-1.
    ''' </summary>
    Private Sub SavePCX(ByVal FileName As String, ByRef Resource As Byte())
        Dim Result As Boolean = False
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & FileName) = False Then My.Computer.FileSystem.CreateDirectory(Icons_Temp & FileName)
        LoadIcons(FileName & ".pcx", Resource)

        Dim icons = New PcxFileParser(Icons_Store & FileName & ".pcx").AllIcons
        For n As Integer = 0 To icons.Length - 1
            Dim icon = icons(n)
            If icon IsNot Nothing Then
                SavePng(icon.Image, Icons_Temp & FileName & "\" & CStr(n) & ".png")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works like SavePCX but with LargePcxFileParser, writing into Icons_Temp\Full\&lt;name&gt;.
    ''' </summary>
    Private Sub SaveLargePCX(ByVal FileName As String, ByRef Resource As Byte())
        Dim Result As Boolean = False
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "Full") = False Then My.Computer.FileSystem.CreateDirectory(Icons_Temp & "Full")
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "Full\" & FileName) = False Then My.Computer.FileSystem.CreateDirectory(Icons_Temp & "Full\" & FileName)
        LoadIcons(FileName & ".pcx", Resource)

        Dim icons = New LargePcxFileParser(Icons_Store & FileName & ".pcx").AllIcons
        For n As Integer = 0 To icons.Length - 1
            Dim icon = icons(n)
            If icon IsNot Nothing Then
                SavePng(icon.Image, Icons_Temp & "Full\" & FileName & "\" & CStr(n) & ".png")
            End If
        Next
    End Sub
    ''' <summary>
    ''' Unlike LoadIcons, this always rewrites the store PNG from the bitmap before
    ''' LargePngFileParser splits it. The parsed pieces are images and are saved directly.
    ''' </summary>
    Private Sub SaveLargePNG(ByVal FileName As String, ByRef Resource As System.Drawing.Bitmap)
        Dim Result As Boolean = False
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "Full") = False Then My.Computer.FileSystem.CreateDirectory(Icons_Temp & "Full")
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "Full\" & FileName) = False Then My.Computer.FileSystem.CreateDirectory(Icons_Temp & "Full\" & FileName)
        SavePng(Resource, Icons_Store & FileName & ".png")
        Dim icons = New LargePngFileParser(Icons_Store & FileName & ".png").AllIcons
        For n As Integer = 0 To icons.Length - 1
            Dim icon = icons(n)
            If icon IsNot Nothing Then
                SavePng(icon, Icons_Temp & "Full\" & FileName & "\" & CStr(n) & ".png")
            End If
        Next
    End Sub

    ''' <summary>
    ''' The parser is disposed before any PNG is written. Icons with product codes are named after
    ''' the first code, and the rest after their flags in hex: UserFlags 1 gives FLAG_1.png and 32
    ''' gives FLAG_20.png. Existing PNGs are never overwritten here, unlike the PCX and BLP savers.
    ''' </summary>
    Private Sub SaveBNI(ByVal FileName As String)
        If My.Computer.FileSystem.FileExists(Icons_Store & FileName & ".bni") Then
            If My.Computer.FileSystem.DirectoryExists(Icons_Temp & FileName) = False Then
                My.Computer.FileSystem.CreateDirectory(Icons_Temp & FileName)
            End If
            Dim icons As BniIcon()
            Dim parser As New BniFileParser(Icons_Store & FileName & ".bni")
            icons = parser.AllIcons
            parser.Dispose()
            For Each i In icons
                If i.SoftwareProductCodes.Length > 0 Then
                    If My.Computer.FileSystem.FileExists(Icons_Temp & FileName & "\" & i.SoftwareProductCodes(0) & ".png") = False Then
                        SavePng(i.Image, Icons_Temp & FileName & "\" & i.SoftwareProductCodes(0) & ".png")
                    End If
                Else
                    If My.Computer.FileSystem.FileExists(Icons_Temp & FileName & "\FLAG_" & Hex(i.UserFlags) & ".png") = False Then
                        SavePng(i.Image, Icons_Temp & FileName & "\FLAG_" & Hex(i.UserFlags) & ".png")
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Reads the MPQ list file and walks its CrLf-separated entries. Names starting with "(" are
    ''' skipped, following the MPQ convention for special entries such as "(listfile)". An empty
    ''' list file ends the routine. The extension test uses the last three characters and is
    ''' case-sensitive.
    ''' </summary>
    Private Sub SaveBLP(ByVal FileName As String, ByVal Directory As String, Optional ByRef Resource As Byte() = Nothing)
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & Directory) = False Then
            My.Computer.FileSystem.CreateDirectory(Icons_Temp & Directory)
        End If
        If Resource IsNot Nothing Then
            LoadIcons(FileName & ".bni", Resource)
        End If
        Dim m_MPQ As New MPQ(Icons_Store & FileName & ".bni")
        Dim str As String = m_MPQ.GetListFile

        If String.IsNullOrEmpty(str) Then Exit Sub
        Dim strParts As String() = Split(str, vbCrLf)
        For Each sPart As String In strParts
            If String.IsNullOrEmpty(sPart) Then Continue For
            If sPart.Substring(0, 1) = "(" Then Continue For
            If sPart.Substring(sPart.Length - 3) = "blp" Then
                Dim tmpBlp As Byte() = m_MPQ.OpenFile(sPart)
                Dim tmpImgbmp As New Bitmap(28, 14)
                Dim tmpImg As System.Drawing.Image = ParseBLP(tmpBlp, 0)
                Dim tmpSaveLoc As String = Icons_Temp & Directory & "\" & sPart.Substring(sPart.LastIndexOf("\") + 1) & ".png"
                ' A 64x64 image is scaled to the target width as a square and shifted up to crop
                ' it. Small: Floor(14/28*64/4) = 8, so it is drawn 28x28 at y = -8 and rows 8 to
                ' 21 show. Large: Floor(38/64*64/4) + 4 = 13, so it is drawn 64x64 at y = -13 and
                ' rows 13 to 50 show. Any other size is saved unchanged to the small path only.
                If tmpImg.Size.Width = 64 And tmpImg.Size.Height = 64 Then
                    If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "Full\" & Directory) = False Then
                        My.Computer.FileSystem.CreateDirectory(Icons_Temp & "Full\" & Directory)
                    End If
                    Dim tmpSaveLocL As String = Icons_Temp & "Full\" & Directory & "\" & sPart.Substring(sPart.LastIndexOf("\") + 1) & ".png"
                    Using graph = Graphics.FromImage(tmpImgbmp)
                        graph.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        'Never upscale icons, just crop the large ones (it's the only way it works, trust me :P)
                        graph.DrawImage(tmpImg, 0, CSng(-Math.Floor(tmpImgbmp.Height / tmpImgbmp.Width * tmpImg.Height / 4)), tmpImgbmp.Width, tmpImgbmp.Width)
                    End Using
                    SavePng(tmpImgbmp, tmpSaveLoc)
                    Dim tmpImgbmpL As New Bitmap(64, 38)
                    Using graphL = Graphics.FromImage(tmpImgbmpL)
                        graphL.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        'Never upscale icons, just crop the large ones (it's the only way it works, trust me :P)
                        graphL.DrawImage(tmpImg, 0, CSng(-(Math.Floor(tmpImgbmpL.Height / tmpImgbmpL.Width * tmpImg.Height / 4) + 4)), tmpImgbmpL.Width, tmpImgbmpL.Width)
                    End Using

                    SavePng(tmpImgbmpL, tmpSaveLocL)
                Else
                    SavePng(tmpImg, tmpSaveLoc)
                End If
            ElseIf sPart.Substring(sPart.Length - 3) = "txt" Then
                ' Text entries, such as the icon index lists that ParseWAR3Icons reads, are
                ' written under the set's temp folder.
                m_MPQ.SaveToPath(sPart, Icons_Temp & Directory)
            Else
                ' Debug.Print is compiled only into debug builds, so other entries are silently
                ' ignored in release builds.
                Debug.Print("Unknown file in BLP: " & sPart)
            End If
        Next
    End Sub

    ''' <summary>
    ''' WriteAllBytes with append False replaces the whole file. A stored file with the same length
    ''' but different content is not detected. The return value is True when the file was written,
    ''' but the callers here ignore it.
    ''' </summary>
    Private Function LoadIcons(ByVal FileName As String, ByRef Resource As Byte()) As Boolean
        If My.Computer.FileSystem.FileExists(Icons_Store & FileName) = False OrElse My.Computer.FileSystem.GetFileInfo(Icons_Store & FileName).Length <> Resource.Length Then
            If My.Computer.FileSystem.DirectoryExists(Icons_Store) = False Then
                My.Computer.FileSystem.CreateDirectory(Icons_Store)
            End If
            My.Computer.FileSystem.WriteAllBytes(Icons_Store & FileName, Resource, False)
            Return True
        End If
        Return False
    End Function
#End Region

#Region "BLP Parser"
    ''' <summary>
    ''' Reads a BLP1 header: a 4-byte magic decoded as Latin-1 (code page 28591), six UInt32 fields,
    ''' then 16 mipmap offsets and 16 sizes, for 156 bytes in all. Anything other than JPEG storage
    ''' or palette storage with flags 3, 4 or 5 yields a 1x1 bitmap. Callers here pass Item 0, the
    ''' full-size level.
    ''' </summary>
    Private Function ParseBLP(ByVal bFile() As Byte, ByVal Item As Byte) As System.Drawing.Image
        Dim TranslucentColor As Color = Color.Transparent
        Dim Reader As New DataReader(bFile)
        Dim MagicStr As String = System.Text.Encoding.GetEncoding(28591).GetString(Reader.ReadByteArray(4))
        If Not MagicStr = "BLP1" Then
            Return New Bitmap(1, 1)
        End If
        Dim storage As UInt32 = Reader.ReadUInt32()
        Dim has_mipmaps As UInt32 = Reader.ReadUInt32()
        Dim width As Int32 = Reader.ReadUInt32()
        Dim height As Int32 = Reader.ReadUInt32()
        Dim flags As UInt32 = Reader.ReadUInt32()
        Dim has_alpha As UInt32 = Reader.ReadUInt32()
        Dim mipmap_offsets(15) As UInt32, mipmap_sizes(15) As UInt32
        mipmap_offsets = Reader.ReadUInt32Array(16)
        mipmap_sizes = Reader.ReadUInt32Array(16)

        ' JPEG storage keeps one shared header after the main header. It is prepended to the
        ' chosen mipmap's bytes to form a complete stream that Bitmap can decode.
        If storage = 0 Then
            'JPEG Image
            Dim JPEGHeaderSize As UInt32 = Reader.ReadUInt32()
            Dim JPEGHeader() As Byte = Reader.ReadByteArray(JPEGHeaderSize)
            Dim JPEGData(JPEGHeaderSize + mipmap_sizes(Item)) As Byte
            Array.Copy(JPEGHeader, 0, JPEGData, 0, JPEGHeaderSize)
            Array.Copy(bFile, mipmap_offsets(Item), JPEGData, JPEGHeaderSize, mipmap_sizes(Item))
            Dim JPEGstream As New System.IO.MemoryStream(JPEGData)
            Return New System.Drawing.Bitmap(JPEGstream)
        ElseIf storage = 1 And (flags = 3 Or flags = 4) Then
            'Palette'ed image
            Dim Palette(255) As UInt32
            ' The 256-entry palette follows the header directly. Each pixel byte indexes into it.
            Palette = Reader.ReadUInt32Array(256)

            Dim RealWidth As Integer = Math.Floor(width / (Item + 1))
            Dim RealHeight As Integer = Math.Floor(height / (Item + 1))
            Dim IconData(mipmap_sizes(Item)) As Byte
            Array.Copy(bFile, mipmap_offsets(Item), IconData, 0, mipmap_sizes(Item))
            Dim IconDataReader As New DataReader(IconData)

            Dim ColorMap(RealWidth * RealHeight - 1) As Byte
            Dim Alphamap(RealWidth * RealHeight - 1) As Byte
            ColorMap = IconDataReader.ReadByteArray(RealWidth * RealHeight)
            ' The alpha bytes follow all the colour-index bytes, one per pixel, in the same order.
            Alphamap = IconDataReader.ReadByteArray(RealWidth * RealHeight)

            Dim Icon As Image = New Bitmap(RealWidth, RealHeight)
            Dim g As Graphics = Graphics.FromImage(Icon)
            g.Clear(TranslucentColor)

            For i As Integer = 0 To RealWidth * RealHeight - 1
                ' FromArgb(alpha, colour) keeps the palette's RGB and replaces its alpha. Pixel i
                ' sits at (i Mod width, i \ width), so with width 64, i = 130 lands at (2, 2).
                Dim brush As New SolidBrush(Color.FromArgb(Alphamap(i), Color.FromArgb(Palette(ColorMap(i)))))
                Dim rect As New Rectangle(i Mod RealWidth, i \ RealWidth, 1, 1)
                g.FillRectangle(brush, rect)
            Next

            g.Dispose()

            Return Icon
        ElseIf storage = 1 And flags = 5 Then
            'Palette'ed image (mirror image)
            Dim Palette(255) As UInt32
            Palette = Reader.ReadUInt32Array(256)

            Dim RealWidth As Integer = Math.Floor(width / (Item + 1))
            Dim RealHeight As Integer = Math.Floor(height / (Item + 1))
            Dim IconData(mipmap_sizes(Item)) As Byte
            Array.Copy(bFile, mipmap_offsets(Item), IconData, 0, mipmap_sizes(Item))
            Dim IconDataReader As New DataReader(IconData)

            Dim ColorMap(RealWidth * RealHeight - 1) As Byte
            ' This variant has colour indexes only and no alpha bytes.
            ColorMap = IconDataReader.ReadByteArray(RealWidth * RealHeight)

            Dim Icon As Image = New Bitmap(RealWidth, RealHeight)
            Dim g As Graphics = Graphics.FromImage(Icon)
            g.Clear(TranslucentColor)

            For i As Integer = 0 To RealWidth * RealHeight - 1
                ' XOR with &HFF000000 inverts the palette's top (alpha) byte, so an entry
                ' &H00336699 is drawn as the opaque &HFF336699.
                Dim brush As New SolidBrush(Color.FromArgb(&HFF000000 Xor Palette(ColorMap(i))))
                Dim rect As New Rectangle(i Mod RealWidth, i \ RealWidth, 1, 1)
                g.FillRectangle(brush, rect)
            Next

            g.Dispose()

            Return Icon
        End If

        Return New Bitmap(1, 1)
    End Function
#End Region

    ''' <summary>
    ''' Saves an image as PNG through a managed stream, so the path is mapped like every other file
    ''' access (Image.Save hands the path to the native library).
    ''' </summary>
    Private Sub SavePng(ByVal Picture As Image, ByVal FileName As String)
        ' File.Create truncates an existing file, so a later save to the same name replaces the
        ' earlier image.
        Using stream As IO.FileStream = IO.File.Create(FileName)
            Picture.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' The display name of a WAR3/W3XP icon code, from iconnames.txt, which SaveBLP extracts into
    ''' Icons_Temp\WAR3\ (lines "WAR3_code=name" and "W3XP_code=name"). Gives the code itself when
    ''' no name is listed, and "" for an empty code.
    ''' </summary>
    Public Function GetW3IcoName(ByVal bEXP As Boolean, ByVal Icon As String) As String
        If String.IsNullOrEmpty(Icon) Then Return String.Empty
        ' With bEXP True and code "abc", the key is "W3XP_abc=". The first line starting with it,
        ' ignoring case, supplies the name, and the file is read again on each call.
        Dim key As String = If(bEXP, "W3XP_", "WAR3_") & Icon & "="
        If My.Computer.FileSystem.FileExists(Icons_Temp & "WAR3\iconnames.txt") Then
            For Each line As String In Split(My.Computer.FileSystem.ReadAllText(Icons_Temp & "WAR3\iconnames.txt"), vbCrLf)
                If line.StartsWith(key, StringComparison.OrdinalIgnoreCase) Then Return line.Substring(key.Length)
            Next
        End If
        Return Icon
    End Function

    ''' <summary>
    ''' The small (28x14, Icons_Temp\WAR3\) or large (64x38, Icons_Temp\Full\WAR3\) image of a
    ''' WAR3/W3XP icon code, as SaveBLP saved it. A blank image of that size when there is none.
    ''' </summary>
    Public Function GetW3IcoIcon(ByVal bEXP As Boolean, ByVal Icon As String, ByVal Large As Boolean) As Image
        ' The ".blp.png" suffix matches SaveBLP's naming, which appends ".png" to the archive
        ' entry's file name.
        Dim file As String = Icons_Temp & If(Large, "Full\WAR3\", "WAR3\") & If(bEXP, "W3XP_", "WAR3_") & Icon & ".blp.png"
        If Not String.IsNullOrEmpty(Icon) AndAlso My.Computer.FileSystem.FileExists(file) Then
            ' The file is read into memory and its bitmap copied, so the returned image depends on
            ' neither the stream nor the file once both are disposed.
            Using stream As New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(file)), picture As New Bitmap(stream)
                Return New Bitmap(picture)
            End Using
        End If
        ' The blank sizes match the small and large crops that SaveBLP makes from 64x64 sources.
        Return If(Large, New Bitmap(64, 38), New Bitmap(28, 14))
    End Function

End Module
