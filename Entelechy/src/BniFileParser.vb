' The project's own reader for Battle.net .bni icon files (modIconHandler.SaveBNI), written new.
' Layout (little-endian): UInt32 header length, UInt16 version, UInt16 unused, UInt32 icon count,
' UInt32 offset of the image; then per icon UInt32 flags, UInt32 width, UInt32 height and a list
' of UInt32 product codes ended by 0 (only a 0 when the flags are not 0); then a Targa image
' (24-bit, usually RLE compressed) holding the icons stacked from the top down.
Public Class BniFileParser
    Implements IDisposable

    Private m_Reader As IO.BinaryReader
    Private m_ImageOffset As Long
    Private m_Flags As UInteger()
    Private m_Sizes As Size()
    Private m_Codes As String()()
    Private m_Icons As BniIcon()

    Public Sub New(ByVal FileName As String)
        m_Reader = New IO.BinaryReader(IO.File.OpenRead(FileName))
        Try
            ReadHeader()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Private Sub ReadHeader()
        m_Reader.ReadUInt32() ' header length
        m_Reader.ReadUInt16() ' version
        m_Reader.ReadUInt16()
        Dim count As Integer = CInt(m_Reader.ReadUInt32())
        m_ImageOffset = m_Reader.ReadUInt32()
        ReDim m_Flags(count - 1), m_Sizes(count - 1), m_Codes(count - 1)
        For i As Integer = 0 To count - 1
            m_Flags(i) = m_Reader.ReadUInt32()
            m_Sizes(i) = New Size(CInt(m_Reader.ReadUInt32()), CInt(m_Reader.ReadUInt32()))
            Dim codes As New List(Of String)
            Do
                Dim code As UInteger = m_Reader.ReadUInt32()
                If code = 0 Then Exit Do
                ' A code is four characters kept as a number: "STAR" is stored as the bytes "RATS".
                codes.Add(StrReverse(System.Text.Encoding.ASCII.GetString(BitConverter.GetBytes(code))))
            Loop
            m_Codes(i) = codes.ToArray()
        Next
    End Sub

    ''' <summary>The icons in file order; their images stay valid after Dispose.</summary>
    Public ReadOnly Property AllIcons As BniIcon()
        Get
            If m_Icons Is Nothing Then
                If m_Reader Is Nothing Then Throw New ObjectDisposedException(NameOf(BniFileParser))
                m_Reader.BaseStream.Position = m_ImageOffset
                Dim icons(m_Flags.Length - 1) As BniIcon
                Using sheet As Bitmap = ReadTga(m_Reader)
                    Dim top As Integer = 0
                    For i As Integer = 0 To icons.Length - 1
                        Dim cell As New Rectangle(New Point(0, top), m_Sizes(i))
                        icons(i) = New BniIcon(sheet.Clone(cell, Imaging.PixelFormat.Format32bppArgb), m_Flags(i), m_Codes(i))
                        top += m_Sizes(i).Height
                    Next
                End Using
                m_Icons = icons
            End If
            Return m_Icons
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_Reader IsNot Nothing Then
            m_Reader.Close()
            m_Reader = Nothing
        End If
    End Sub

    ' Targa types 2 (raw) and 10 (RLE), 24 or 32 bits, no colour map.
    Private Shared Function ReadTga(ByVal Reader As IO.BinaryReader) As Bitmap
        Dim idLength As Byte = Reader.ReadByte()
        Dim colorMapType As Byte = Reader.ReadByte()
        Dim imageType As Byte = Reader.ReadByte()
        Reader.ReadBytes(9) ' colour-map specification, x and y origin
        Dim width As Integer = Reader.ReadUInt16()
        Dim height As Integer = Reader.ReadUInt16()
        Dim bitsPerPixel As Byte = Reader.ReadByte()
        Dim descriptor As Byte = Reader.ReadByte()
        Reader.ReadBytes(idLength)
        If colorMapType <> 0 OrElse (imageType <> 2 AndAlso imageType <> 10) OrElse (bitsPerPixel <> 24 AndAlso bitsPerPixel <> 32) Then
            Throw New NotSupportedException("Only 24/32-bit true-colour Targa images are read.")
        End If

        Dim argb(width * height - 1) As Integer
        Dim i As Integer = 0
        Do While i < argb.Length
            Dim count As Integer = 1
            Dim isRun As Boolean = False
            If imageType = 10 Then
                Dim packet As Byte = Reader.ReadByte()
                count = (packet And &H7F) + 1
                isRun = (packet And &H80) <> 0
            End If
            Dim pixel As Integer = 0
            For k As Integer = 1 To count
                If k = 1 OrElse Not isRun Then
                    Dim bgr As Byte() = Reader.ReadBytes(bitsPerPixel \ 8)
                    Dim alpha As Integer = If(bitsPerPixel = 32, CInt(bgr(3)), 255)
                    pixel = (alpha << 24) Or (CInt(bgr(2)) << 16) Or (CInt(bgr(1)) << 8) Or CInt(bgr(0))
                End If
                If i < argb.Length Then argb(i) = pixel
                i += 1
            Next
        Loop

        ' Rows are stored bottom-up unless bit 5 of the descriptor is set.
        Dim topDown As Boolean = (descriptor And &H20) <> 0
        Dim sheet As New Bitmap(width, height, Imaging.PixelFormat.Format32bppArgb)
        Dim bits = sheet.LockBits(New Rectangle(0, 0, width, height), Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
        For y As Integer = 0 To height - 1
            Dim row As Integer = If(topDown, y, height - 1 - y)
            Runtime.InteropServices.Marshal.Copy(argb, row * width, bits.Scan0 + y * bits.Stride, width)
        Next
        sheet.UnlockBits(bits)
        Return sheet
    End Function

End Class

''' <summary>One icon of a .bni file: its image, the user flags it stands for and its product codes.</summary>
Public Class BniIcon

    Private ReadOnly m_Image As Image
    Private ReadOnly m_UserFlags As UInteger
    Private ReadOnly m_Codes As String()

    Friend Sub New(ByVal Image As Image, ByVal UserFlags As UInteger, ByVal SoftwareProductCodes As String())
        m_Image = Image
        m_UserFlags = UserFlags
        m_Codes = SoftwareProductCodes
    End Sub

    Public ReadOnly Property Image As Image
        Get
            Return m_Image
        End Get
    End Property

    ''' <summary>The user flags the icon is shown for; 0 when it is a product icon.</summary>
    Public ReadOnly Property UserFlags As UInteger
        Get
            Return m_UserFlags
        End Get
    End Property

    ''' <summary>The four-character product codes the icon is shown for (empty for a flag icon).</summary>
    Public ReadOnly Property SoftwareProductCodes As String()
        Get
            Return m_Codes
        End Get
    End Property

End Class
