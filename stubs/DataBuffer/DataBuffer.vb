' Stand-in for the packet-buffer library's DataBuffer: a growing byte buffer that packets are built
' in. Integers are written little-endian; a C string is written in Latin-1 with a closing 0 byte.
' Subclasses (BNCSPacket, MCPPacket) override Length and GetData to add their frame header.
Public Class DataBuffer
    Implements IDisposable

    Private Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Private m_Data As Byte() = New Byte(63) {}
    Private m_Count As Integer
    Private m_Disposed As Boolean

    Public Sub New()
    End Sub

    ''' <summary>The number of bytes written so far.</summary>
    Public Overridable ReadOnly Property Length As Integer
        Get
            CheckNotDisposed()
            Return m_Count
        End Get
    End Property

    ''' <summary>A copy of the bytes written so far. Sized from the bytes written, never from the Overridable Length.</summary>
    Public Overridable Function GetData() As Byte()
        CheckNotDisposed()
        Dim result(m_Count - 1) As Byte
        Buffer.BlockCopy(m_Data, 0, result, 0, m_Count)
        Return result
    End Function

    ''' <summary>Appends one byte.</summary>
    Public Sub InsertByte(ByVal value As Byte)
        Append(New Byte() {value})
    End Sub

    ''' <summary>Appends the bytes of value as they are.</summary>
    Public Sub InsertByteArray(ByVal value As Byte())
        If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
        Append(value)
    End Sub

    ''' <summary>Appends a 16-bit unsigned integer, little-endian.</summary>
    Public Sub InsertUInt16(ByVal value As UShort)
        Append(New Byte() {CByte(value And &HFFUS), CByte(value >> 8)})
    End Sub

    ''' <summary>Appends a 32-bit unsigned integer, little-endian.</summary>
    Public Sub InsertUInt32(ByVal value As UInteger)
        Dim bytes(3) As Byte
        For i As Integer = 0 To 3
            bytes(i) = CByte((value >> (8 * i)) And &HFFUI)
        Next
        Append(bytes)
    End Sub

    ''' <summary>Appends a 64-bit unsigned integer, little-endian.</summary>
    Public Sub InsertUInt64(ByVal value As ULong)
        Dim bytes(7) As Byte
        For i As Integer = 0 To 7
            bytes(i) = CByte((value >> (8 * i)) And &HFFUL)
        Next
        Append(bytes)
    End Sub

    ''' <summary>Appends text in Latin-1 (characters outside it become '?') followed by a 0 byte.</summary>
    Public Sub InsertCString(ByVal value As String)
        If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
        Append(Latin1.GetBytes(value))
        Append(New Byte() {0})
    End Sub

    ''' <summary>Appends text in the given code page (e.g. 20127 = ASCII), with no terminator.</summary>
    Public Sub InsertString(ByVal value As String, ByVal codePage As Integer)
        If value Is Nothing Then Throw New ArgumentNullException(NameOf(value))
        Append(Encoding.GetEncoding(codePage).GetBytes(value))
    End Sub

    ''' <summary>Releases the buffer; the object cannot be used afterwards.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Data = Nothing
        m_Count = 0
        m_Disposed = True
    End Sub

    Private Sub Append(ByVal bytes As Byte())
        CheckNotDisposed()
        Dim needed As Integer = m_Count + bytes.Length
        If needed > m_Data.Length Then
            Dim size As Integer = m_Data.Length
            Do While size < needed
                size *= 2
            Loop
            Dim grown(size - 1) As Byte
            Buffer.BlockCopy(m_Data, 0, grown, 0, m_Count)
            m_Data = grown
        End If
        Buffer.BlockCopy(bytes, 0, m_Data, m_Count, bytes.Length)
        m_Count = needed
    End Sub

    Private Sub CheckNotDisposed()
        If m_Disposed Then Throw New ObjectDisposedException(GetType(DataBuffer).Name)
    End Sub
End Class
