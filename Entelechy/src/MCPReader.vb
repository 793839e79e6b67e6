''' <summary>
''' Reads incoming MCP packets from the server.
''' </summary>
Public Class MCPReader
    Inherits DataReader
    Private m_Len As UInt16
    Private m_ID As Byte
    Private bData As Byte()

    ''' <summary>
    ''' The packet ID of the current packet
    ''' </summary>
    Public ReadOnly Property PacketID() As Byte
        Get
            Return m_ID
        End Get
    End Property

    Public Overrides ReadOnly Property Length() As Integer
        Get
            Return MyBase.Length + 3
        End Get
    End Property

    ''' <summary>
    ''' Header order must match MCPPacket, length first and then ID; afterwards reads start at
    ''' the payload.
    ''' </summary>
    Sub New(ByVal Data As Byte())
        MyBase.New(Data)
        m_Len = ReadUInt16()
        m_ID = ReadByte()
    End Sub
End Class
