''' <summary>
''' Represents a packet that is to be sent to the server.
''' </summary>
Public Class MCPPacket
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
    ''' Length counts the 3-byte header plus the payload, so a 6-byte payload reports 9.
    ''' </summary>
    Public Overrides ReadOnly Property Length() As Integer
        Get
            Return MyBase.Length + 3
        End Get
    End Property

    ''' <summary>
    ''' Builds the packet and returns the packet
    ''' </summary>
    Public Overrides Function GetData() As Byte()
        Dim dBuffer As New DataBuffer
        ' There is no marker byte here, and the length comes before the ID.
        dBuffer.InsertUInt16(CUShort(Length))
        dBuffer.InsertByte(m_ID)
        dBuffer.InsertByteArray(MyBase.GetData)
        Return dBuffer.GetData
    End Function
End Class
