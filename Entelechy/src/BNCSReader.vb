''' <summary>
''' Reads incoming BNCS packets from the server.
''' </summary>
Public Class BNCSReader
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
            Return MyBase.Length
        End Get
    End Property

    Sub New(ByVal Data As Byte())
        MyBase.New(Data)
        ' The leading 0xFF marker byte is skipped without being checked.
        ReadByte()
        m_ID = ReadByte()
        ' All four header bytes are consumed here, so later reads start at the payload.
        m_Len = ReadUInt16()
    End Sub
End Class
