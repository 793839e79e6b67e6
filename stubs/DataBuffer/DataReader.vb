' Stand-in for the packet-buffer library's DataReader: reads values in order from a byte array,
' starting at the first byte. Integers are read little-endian; a C string is read in Latin-1 up to
' its 0 byte. Subclasses (BNCSReader, MCPReader) read their frame header in their constructor.
Public Class DataReader
    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Private ReadOnly m_Data As Byte()
    Private m_Position As Integer

    ''' <summary>A reader over a copy of data, positioned at its first byte.</summary>
    Public Sub New(ByVal data As Byte())
        If data Is Nothing Then Throw New ArgumentNullException(NameOf(data))
        m_Data = CType(data.Clone(), Byte())
    End Sub

    ''' <summary>The length of the whole data, read or not. Bounds checks use the data itself, not this Overridable value.</summary>
    Public Overridable ReadOnly Property Length As Integer
        Get
            Return m_Data.Length
        End Get
    End Property

    ''' <summary>Reads one byte.</summary>
    Public Function ReadByte() As Byte
        Take(1)
        Return m_Data(m_Position - 1)
    End Function

    ''' <summary>Reads count bytes.</summary>
    Public Function ReadByteArray(ByVal count As Integer) As Byte()
        If count < 0 Then Throw New ArgumentOutOfRangeException(NameOf(count))
        Dim start As Integer = Take(count)
        Dim result(count - 1) As Byte
        Buffer.BlockCopy(m_Data, start, result, 0, count)
        Return result
    End Function

    ''' <summary>Reads a 16-bit unsigned integer, little-endian.</summary>
    Public Function ReadUInt16() As UShort
        Dim start As Integer = Take(2)
        Return CUShort(m_Data(start) Or (CUShort(m_Data(start + 1)) << 8))
    End Function

    ''' <summary>Reads a 32-bit unsigned integer, little-endian.</summary>
    Public Function ReadUInt32() As UInteger
        Dim start As Integer = Take(4)
        Return CUInt(LittleEndian(start, 4))
    End Function

    ''' <summary>Reads count 32-bit unsigned integers, each little-endian.</summary>
    Public Function ReadUInt32Array(ByVal count As Integer) As UInteger()
        If count < 0 Then Throw New ArgumentOutOfRangeException(NameOf(count))
        Dim start As Integer = Take(CInt(Math.Min(CLng(count) * 4, Integer.MaxValue)))
        Dim result(count - 1) As UInteger
        For i As Integer = 0 To count - 1
            result(i) = CUInt(LittleEndian(start + 4 * i, 4))
        Next
        Return result
    End Function

    ''' <summary>Reads a 64-bit unsigned integer, little-endian.</summary>
    Public Function ReadUInt64() As ULong
        Dim start As Integer = Take(8)
        Return LittleEndian(start, 8)
    End Function

    ''' <summary>Reads Latin-1 text up to its 0 byte, which is consumed. Without a 0 byte, the rest of the data is the text.</summary>
    Public Function ReadCString() As String
        Dim start As Integer = m_Position
        Dim terminator As Integer = Array.IndexOf(m_Data, CByte(0), start)
        Dim textEnd As Integer = If(terminator < 0, m_Data.Length, terminator)
        m_Position = If(terminator < 0, m_Data.Length, terminator + 1)
        Return Latin1.GetString(m_Data, start, textEnd - start)
    End Function

    ''' <summary>Advances past count bytes and returns where they start; throws when fewer are left.</summary>
    Private Function Take(ByVal count As Integer) As Integer
        If count > m_Data.Length - m_Position Then
            Throw New IO.EndOfStreamException("Reading " & count & " byte(s) at position " & m_Position & " goes past the end of the " & m_Data.Length & "-byte data.")
        End If
        Dim start As Integer = m_Position
        m_Position += count
        Return start
    End Function

    Private Function LittleEndian(ByVal start As Integer, ByVal size As Integer) As ULong
        Dim value As ULong = 0
        For i As Integer = size - 1 To 0 Step -1
            value = (value << 8) Or m_Data(start + i)
        Next
        Return value
    End Function
End Class
