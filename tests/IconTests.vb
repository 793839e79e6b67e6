Imports System.Reflection
Imports Entelechy

' The icon cache (modIconHandler.ParseAllIcons from frmMain_Load, ParseIconsDefault from the splash), its parsers
' and the WAR3 archive behind the W3 icon picker.
Public Class IconTests

    ''' <summary>A fresh AppData; Icons_Temp/Icons_Store keep their first path in Static locals, so those are cleared.</summary>
    Friend Shared Function FreshAppData() As String
        Dim dir As String = NewAppData()
        Directory.CreateDirectory(Path.Combine(dir, "Store", "icons"))
        Return dir
    End Function

    ''' <summary>
    ''' A .bni file: header, one record per 28x14 icon (flags, size, product codes, 0), then an RLE 24-bit Targa
    ''' stored bottom-up in which every row of an icon is one raw pixel of Mark and a run of 27 pixels of Fill.
    ''' </summary>
    Friend Shared Function MakeBni(ParamArray Icons As (Flags As UInteger, Codes As String(), Mark As Color, Fill As Color)()) As Byte()
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        w.Write(16UI) : w.Write(1US) : w.Write(0US) : w.Write(CUInt(Icons.Length))
        w.Write(CUInt(16 + Icons.Sum(Function(i) 16 + 4 * i.Codes.Length)))
        For Each i In Icons
            w.Write(i.Flags) : w.Write(28UI) : w.Write(14UI)
            For Each c In i.Codes
                w.Write(Text.Encoding.ASCII.GetBytes(StrReverse(c)))
            Next
            w.Write(0UI)
        Next
        w.Write(New Byte() {0, 0, 10, 0, 0, 0, 0, 0, 0, 0, 0, 0})
        w.Write(28US) : w.Write(CUShort(14 * Icons.Length)) : w.Write(CByte(24)) : w.Write(CByte(0))
        For n As Integer = Icons.Length - 1 To 0 Step -1
            For row As Integer = 1 To 14
                w.Write(CByte(0)) : w.Write(New Byte() {Icons(n).Mark.B, Icons(n).Mark.G, Icons(n).Mark.R})
                w.Write(CByte(&H80 Or 26)) : w.Write(New Byte() {Icons(n).Fill.B, Icons(n).Fill.G, Icons(n).Fill.R})
            Next
        Next
        Return ms.ToArray()
    End Function

    Friend Shared Function Pixel(ByVal Picture As Image, ByVal X As Integer, ByVal Y As Integer) As Integer
        Return CType(Picture, Bitmap).GetPixel(X, Y).ToArgb()
    End Function

    Private Shared Function LoadPng(ByVal FileName As String) As Bitmap
        Using ms As New MemoryStream(File.ReadAllBytes(FileName))
            Return New Bitmap(New Bitmap(ms))
        End Using
    End Function

    <Fact>
    Public Sub ParseAllIconsFillsTheCacheFromEverySourceAndKeepsIt()
        Dim dir As String = FreshAppData()
        File.WriteAllBytes(Path.Combine(dir, "Store", "icons", "icons.bni"),
            MakeBni((&H20UI, New String() {}, Color.Red, Color.Red), (0UI, New String() {"STAR"}, Color.Blue, Color.Blue)))
        modIconHandler.ParseAllIcons()

        Dim icons As String = Path.Combine(dir, "Temp", "icons")
        Dim sets = {("DRTL", 12, 28, 14), ("DSHR", 1, 28, 14), ("STAR", 72, 28, 14), ("D2DV", 420, 28, 14),
                    ("D2XP", 714, 28, 14), ("W2BN", 34, 28, 14), ("Full/L_DRTL", 12, 64, 38), ("Full/L_D2DV", 420, 64, 38),
                    ("Full/L_D2XP", 714, 64, 38), ("Full/L_DSHR", 2, 64, 38), ("Full/L_STAR", 16, 64, 38),
                    ("Full/L_JSTR", 2, 64, 38), ("Full/L_W2BN", 24, 64, 38)}
        For Each s In sets
            Dim folder As String = Path.Combine(icons, s.Item1)
            Assert.Equal(s.Item2, Directory.GetFiles(folder, "*.png").Length)
            For Each n In {0, s.Item2 - 1}
                Assert.Equal(New Size(s.Item3, s.Item4), LoadPng(Path.Combine(folder, n & ".png")).Size)
            Next
        Next
        For Each code In {"W3H1", "W3O1", "W3N1", "W3U1", "W3R1"}
            For Each product In {"WAR3", "W3XP"}
                Assert.Equal(New Size(28, 14), LoadPng(Path.Combine(icons, "WAR3", product & "_" & code & ".blp.png")).Size)
                Assert.Equal(New Size(64, 38), LoadPng(Path.Combine(icons, "Full", "WAR3", product & "_" & code & ".blp.png")).Size)
            Next
        Next
        Assert.Equal(Color.Red.ToArgb(), Pixel(LoadPng(Path.Combine(icons, "icons", "FLAG_20.png")), 5, 5))
        Assert.Equal(Color.Blue.ToArgb(), Pixel(LoadPng(Path.Combine(icons, "icons", "STAR.png")), 5, 5))

        ' A second start finds everything in place and rewrites nothing (WAR3 included: its index names match).
        Dim old As New Date(2001, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Dim files As String() = Directory.GetFiles(dir, "*", SearchOption.AllDirectories)
        For Each f In files
            File.SetLastWriteTimeUtc(f, old)
        Next
        modIconHandler.ParseAllIcons()
        Assert.Empty(files.Where(Function(f) File.GetLastWriteTimeUtc(f) <> old))
        Assert.Equal(files.Length, Directory.GetFiles(dir, "*", SearchOption.AllDirectories).Length)
    End Sub

    <Fact>
    Public Sub BniParserGivesFlagsCodesAndTheRlePixelsOfEachIcon()
        Dim file As String = Path.Combine(FreshAppData(), "two.bni")
        IO.File.WriteAllBytes(file, MakeBni((&H20UI, New String() {}, Color.Yellow, Color.Red),
                                            (0UI, New String() {"STAR", "SEXP"}, Color.Lime, Color.Blue)))
        Dim parser As New BniFileParser(file)
        Dim icons As BniIcon() = parser.AllIcons
        parser.Dispose()

        Assert.Equal(2, icons.Length)
        Assert.Equal(&H20UI, icons(0).UserFlags)
        Assert.Empty(icons(0).SoftwareProductCodes)
        Assert.Equal(0UI, icons(1).UserFlags)
        Assert.Equal({"STAR", "SEXP"}, icons(1).SoftwareProductCodes)
        For Each i In icons
            Assert.Equal(New Size(28, 14), i.Image.Size)
        Next
        Assert.Equal({Color.Yellow.ToArgb(), Color.Red.ToArgb(), Color.Red.ToArgb()},
                     {Pixel(icons(0).Image, 0, 0), Pixel(icons(0).Image, 1, 0), Pixel(icons(0).Image, 27, 13)})
        Assert.Equal({Color.Lime.ToArgb(), Color.Blue.ToArgb(), Color.Blue.ToArgb()},
                     {Pixel(icons(1).Image, 0, 13), Pixel(icons(1).Image, 1, 0), Pixel(icons(1).Image, 27, 13)})
    End Sub

    <Fact>
    Public Sub SplashShowsTheProductIconsItParsed()
        Dim dir As String = FreshAppData()
        Dim codes As String() = {"DRTL", "D2DV", "STAR", "W2BN", "WAR3"}
        Dim colours As Color() = {Color.Red, Color.Lime, Color.Blue, Color.Yellow, Color.Cyan}
        File.WriteAllBytes(Path.Combine(dir, "Store", "icons", "icons.bni"),
            MakeBni({(1UI, New String() {}, Color.White, Color.White), (8UI, New String() {}, Color.Gray, Color.Gray)}.Concat(
                     codes.Select(Function(c, n) (0UI, New String() {c}, colours(n), colours(n)))).ToArray()))
        Global.Entelechy.My.MySettings.Default.Splash = True
        Dim splash As frmSplash = Global.Entelechy.My.MyProject.Forms.frmSplash
        Try
            splash.Show()
            Assert.Equal(Color.White.ToArgb(), Pixel(splash.pctBLIZ.Image, 5, 5))
            Assert.Equal(Color.Gray.ToArgb(), Pixel(splash.pctBNET.Image, 5, 5))
            Assert.Equal(colours.Select(Function(c) c.ToArgb()),
                         {splash.pctDRTL, splash.pctD2DV, splash.pctSTAR, splash.pctW2BN, splash.pctWAR3}.Select(Function(p) Pixel(p.Image, 5, 5)))
            Assert.True(WaitFor(Function() splash.pctWAR3.Visible, 5000))
        Finally
            Global.Entelechy.My.MySettings.Default.Splash = False
            splash.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub W3IconPickerGetsNamesAndImagesFromTheWar3Cache()
        Dim dir As String = FreshAppData()
        modIconHandler.ParseAllIcons()
        ' The placeholder art is blank; paint whatever the cache holds for WAR3 W3H1 and W3XP W3O1 to tell it apart.
        For Each f In Directory.GetFiles(Path.Combine(dir, "Temp", "icons"), "*.png", SearchOption.AllDirectories).
                Where(Function(p) Path.GetFileName(p).StartsWith("WAR3_W3H1") OrElse Path.GetFileName(p).StartsWith("W3XP_W3O1"))
            Dim painted As Bitmap = LoadPng(f)
            Using g = Graphics.FromImage(painted)
                g.Clear(If(Path.GetFileName(f).StartsWith("WAR3"), Color.Red, Color.Blue))
            End Using
            painted.Save(f, Imaging.ImageFormat.Png)
        Next

        Assert.Equal("Human 1", GetW3IcoName(False, "W3H1"))
        Assert.Equal("Orc 1", GetW3IcoName(True, "W3O1"))
        Assert.Equal("W3ZZ", GetW3IcoName(True, "W3ZZ"))
        Dim small As Image = GetW3IcoIcon(False, "W3H1", False), large As Image = GetW3IcoIcon(True, "W3O1", True)
        Assert.Equal((New Size(28, 14), Color.Red.ToArgb()), (small.Size, Pixel(small, 3, 3)))
        Assert.Equal((New Size(64, 38), Color.Blue.ToArgb()), (large.Size, Pixel(large, 3, 3)))
        Assert.Equal(New Size(28, 14), GetW3IcoIcon(False, "W3ZZ", False).Size)
    End Sub

    <Fact>
    Public Sub MpqReaderListsAndExtractsAFileOfAnSmpqArchive()
        Dim dir As String = FreshAppData()
        File.WriteAllText(Path.Combine(dir, "hello.txt"), "icon index" & vbCrLf)
        Dim p As Process = Process.Start(New ProcessStartInfo("smpq", "-c -q -M 1 -A t.mpq hello.txt") With {.WorkingDirectory = dir, .UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)

        Dim archive As New MPQ(dir & "\t.mpq")
        Assert.Contains("hello.txt", Split(archive.GetListFile(), vbCrLf))
        Assert.Equal(File.ReadAllBytes(Path.Combine(dir, "hello.txt")), archive.OpenFile("hello.txt"))
        archive.SaveToPath("hello.txt", dir & "\out")
        Assert.Equal("icon index" & vbCrLf, File.ReadAllText(Path.Combine(dir, "out", "hello.txt")))
    End Sub

End Class
