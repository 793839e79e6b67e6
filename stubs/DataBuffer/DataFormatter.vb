' Stand-in for the packet-buffer library's DataFormatter: turns bytes into a readable hex dump,
' 16 bytes a line: offset, the bytes in hex, and the printable ASCII characters ('.' for others).
Public NotInheritable Class DataFormatter
    Private Const BytesPerLine As Integer = 16

    Private Sub New()
    End Sub

    ''' <summary>A hex dump of data, one line per 16 bytes (empty text for Nothing or no bytes).</summary>
    Public Shared Function FormatPacket(ByVal data As Byte()) As String
        If data Is Nothing OrElse data.Length = 0 Then Return String.Empty
        Dim sb As New StringBuilder()
        For lineStart As Integer = 0 To data.Length - 1 Step BytesPerLine
            If lineStart > 0 Then sb.Append(Environment.NewLine)
            sb.Append(lineStart.ToString("X4")).Append(":  ")
            Dim text As New StringBuilder(BytesPerLine)
            For i As Integer = 0 To BytesPerLine - 1
                If i = BytesPerLine \ 2 Then sb.Append(" "c)
                Dim index As Integer = lineStart + i
                If index < data.Length Then
                    Dim b As Byte = data(index)
                    sb.Append(b.ToString("X2")).Append(" "c)
                    text.Append(If(b >= 32 AndAlso b < 127, ChrW(b), "."c))
                Else
                    sb.Append("   ")
                End If
            Next
            sb.Append(" "c).Append(text.ToString())
        Next
        Return sb.ToString()
    End Function
End Class
