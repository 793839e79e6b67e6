' The project's own parser for the small product icons (modIconHandler.SavePCX), written new: an
' 8-bit paletted PCX sheet (RLE encoded, 256-colour palette at the end of the file) cut into
' 28x14 icons. The sheet is a grid of whole cells read left to right, top to bottom, so the icon
' count is (width \ 28) * (height \ 14); LargePcxFileParser reads the same kind of sheet with
' 64x38 cells.
Public Class PcxFileParser

    Private ReadOnly m_Icons As PcxIcon()

    Public Sub New(ByVal FileName As String)
        Me.New(FileName, 28, 14)
    End Sub

    Protected Sub New(ByVal FileName As String, ByVal IconWidth As Integer, ByVal IconHeight As Integer)
        Using sheet As Bitmap = ReadPcx(IO.File.ReadAllBytes(FileName))
            Dim columns As Integer = sheet.Width \ IconWidth
            Dim rows As Integer = sheet.Height \ IconHeight
            ReDim m_Icons(columns * rows - 1)
            For n As Integer = 0 To m_Icons.Length - 1
                Dim cell As New Rectangle((n Mod columns) * IconWidth, (n \ columns) * IconHeight, IconWidth, IconHeight)
                m_Icons(n) = New PcxIcon(sheet.Clone(cell, Imaging.PixelFormat.Format32bppArgb))
            Next
        End Using
    End Sub

    Public ReadOnly Property AllIcons As PcxIcon()
        Get
            Return m_Icons
        End Get
    End Property

    Private Shared Function ReadPcx(ByVal Data As Byte()) As Bitmap
        Dim width, height, bytesPerLine As Integer
        Dim encoded As Boolean
        Using reader As New IO.BinaryReader(New IO.MemoryStream(Data, False))
            Dim manufacturer As Byte = reader.ReadByte()
            reader.ReadByte() ' version
            encoded = (reader.ReadByte() = 1)
            Dim bitsPerPixel As Byte = reader.ReadByte()
            Dim xMin As Integer = reader.ReadUInt16(), yMin As Integer = reader.ReadUInt16()
            Dim xMax As Integer = reader.ReadUInt16(), yMax As Integer = reader.ReadUInt16()
            reader.BaseStream.Position = 65
            Dim planes As Byte = reader.ReadByte()
            bytesPerLine = reader.ReadUInt16()
            If manufacturer <> 10 OrElse bitsPerPixel <> 8 OrElse planes <> 1 Then Throw New NotSupportedException("Only 8-bit paletted PCX images are read.")
            width = xMax - xMin + 1
            height = yMax - yMin + 1
        End Using
        Dim palette As Integer = Data.Length - 768
        If palette < 129 OrElse Data(palette - 1) <> 12 Then Throw New IO.InvalidDataException("The PCX image has no 256-colour palette.")

        ' Runs are decoded as one stream; each scan line holds bytesPerLine indexes.
        Dim indexes(bytesPerLine * height - 1) As Byte
        Dim pos As Integer = 128, i As Integer = 0
        Do While i < indexes.Length AndAlso pos < palette - 1
            Dim value As Byte = Data(pos)
            Dim count As Integer = 1
            pos += 1
            If encoded AndAlso value >= &HC0 Then
                count = value And &H3F
                value = Data(pos)
                pos += 1
            End If
            For k As Integer = 1 To Math.Min(count, indexes.Length - i)
                indexes(i) = value
                i += 1
            Next
        Loop

        Dim argb(width * height - 1) As Integer
        For y As Integer = 0 To height - 1
            For x As Integer = 0 To width - 1
                Dim p As Integer = palette + 3 * indexes(y * bytesPerLine + x)
                argb(y * width + x) = &HFF000000 Or (CInt(Data(p)) << 16) Or (CInt(Data(p + 1)) << 8) Or CInt(Data(p + 2))
            Next
        Next
        Dim sheet As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
        Dim bits = sheet.LockBits(New Rectangle(0, 0, width, height), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
        For y As Integer = 0 To height - 1
            Runtime.InteropServices.Marshal.Copy(argb, y * width, bits.Scan0 + y * bits.Stride, width)
        Next
        sheet.UnlockBits(bits)
        Return sheet
    End Function

End Class

''' <summary>One icon cut from a PCX sheet.</summary>
Public Class PcxIcon

    Private ReadOnly m_Image As Image

    Friend Sub New(ByVal Image As Image)
        m_Image = Image
    End Sub

    Public ReadOnly Property Image As Image
        Get
            Return m_Image
        End Get
    End Property

End Class
