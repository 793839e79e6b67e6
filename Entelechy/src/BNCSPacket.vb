''' <summary>
''' Represents a packet that is to be sent to the server.
''' </summary>
Public Class BNCSPacket
    Inherits DataBuffer
    Private m_ID As Byte
    ''' <summary>
    ''' The packet ID
    ''' </summary>
    Public Property PacketID() As Byte
        Get
            Return m_ID
        End Get
        Set(ByVal value As Byte)
            m_ID = value
        End Set
    End Property

    Public Sub New()
        m_ID = &H0
    End Sub

    Public Sub New(ByVal ID As Byte)
        m_ID = ID
    End Sub

    ''' <summary>
    ''' Length counts the 4-byte header as well as the payload, so a 6-byte payload reports 10,
    ''' the value written into the header.
    ''' </summary>
    Public Overrides ReadOnly Property Length() As Integer
        Get
            Return MyBase.Length + 4
        End Get
    End Property

    ''' <summary>
    ''' Builds the packet and returns the packet
    ''' </summary>
    Public Overrides Function GetData() As Byte()
        Using dBuffer As New DataBuffer
            ' Frame layout is the 0xFF marker, packet ID, 16-bit total length, then the
            ' payload.
            dBuffer.InsertByte(&HFF)
            dBuffer.InsertByte(m_ID)
            dBuffer.InsertUInt16(CUShort(Length))
            dBuffer.InsertByteArray(MyBase.GetData)
            Return dBuffer.GetData
        End Using
    End Function
End Class
