' The project's own parser for the large product icons kept as PNG sheets
' (modIconHandler.SaveLargePNG), written new: the sheet is cut into 64x38 cells, left to right,
' top to bottom, so the icon count is (width \ 64) * (height \ 38).
Public Class LargePngFileParser

    Private ReadOnly m_Icons As Image()

    Public Sub New(ByVal FileName As String)
        ' Read through File so that MONO_IOMAP maps the backslashes in the path.
        Using stream As New IO.MemoryStream(IO.File.ReadAllBytes(FileName)), sheet As New Bitmap(stream)
            Dim columns As Integer = sheet.Width \ 64
            Dim rows As Integer = sheet.Height \ 38
            ReDim m_Icons(columns * rows - 1)
            For n As Integer = 0 To m_Icons.Length - 1
                m_Icons(n) = sheet.Clone(New Rectangle((n Mod columns) * 64, (n \ columns) * 38, 64, 38), Imaging.PixelFormat.Format32bppArgb)
            Next
        End Using
    End Sub

    Public ReadOnly Property AllIcons As Image()
        Get
            Return m_Icons
        End Get
    End Property

End Class
