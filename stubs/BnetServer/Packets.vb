' Stand-in for the Battle.net chat server: BNCS message framing (FF id len16 payload, len counting the
' 4-byte header), little-endian integers and null-terminated strings. Strings are kept as Latin-1, which
' maps every byte to one character and back, so the bytes a client sends are relayed unchanged whether
' it writes Latin-1 or UTF-8.

''' <summary>
''' The message and chat-event ids the server reads or writes (the names of modConstants).
''' </summary>
Public Module BncsIds
    Public Const BNCS_NULL As Byte = &H0
    Public Const BNCS_ENTERCHAT As Byte = &HA
    Public Const BNCS_GETCHANNELLIST As Byte = &HB
    Public Const BNCS_JOINCHANNEL As Byte = &HC
    Public Const BNCS_CHATCOMMAND As Byte = &HE
    Public Const BNCS_CHATEVENT As Byte = &HF
    Public Const BNCS_LEAVECHAT As Byte = &H10
    Public Const BNCS_PING As Byte = &H25
    Public Const BNCS_CHANGEPASSWORD As Byte = &H31
    Public Const BNCS_LOGONRESPONSE2 As Byte = &H3A
    Public Const BNCS_CREATEACCOUNT2 As Byte = &H3D
    Public Const BNCS_AUTH_INFO As Byte = &H50
    Public Const BNCS_AUTH_CHECK As Byte = &H51
    Public Const BNCS_AUTH_ACCOUNTCREATE As Byte = &H52
    Public Const BNCS_AUTH_ACCOUNTLOGON As Byte = &H53
    Public Const BNCS_AUTH_ACCOUNTLOGONPROOF As Byte = &H54
    Public Const BNCS_SETEMAIL As Byte = &H59
    Public Const BNCS_RESETPASSWORD As Byte = &H5A
    Public Const BNCS_CHANGEEMAIL As Byte = &H5B

    Public Const EID_SHOWUSER As UInteger = &H1
    Public Const EID_JOIN As UInteger = &H2
    Public Const EID_LEAVE As UInteger = &H3
    Public Const EID_WHISPER As UInteger = &H4
    Public Const EID_TALK As UInteger = &H5
    Public Const EID_CHANNEL As UInteger = &H7
    Public Const EID_WHISPERSENT As UInteger = &HA
    Public Const EID_INFO As UInteger = &H12
    Public Const EID_ERROR As UInteger = &H13
    Public Const EID_EMOTE As UInteger = &H17

    ''' <summary>First byte of a connection: the protocol it speaks.</summary>
    Public Const PROTOCOL_BNCS As Integer = &H1
    Public Const PROTOCOL_BNFTP As Integer = &H2
End Module

''' <summary>
''' Builds one BNCS message to send.
''' </summary>
Public Class PacketWriter
    Public Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)

    Private ReadOnly m_ID As Byte
    Private ReadOnly m_Data As New MemoryStream

    Public Sub New(ByVal ID As Byte)
        m_ID = ID
    End Sub

    Public ReadOnly Property PacketID As Byte
        Get
            Return m_ID
        End Get
    End Property

    Public Sub WriteByte(ByVal value As Byte)
        m_Data.WriteByte(value)
    End Sub

    Public Sub WriteUInt32(ByVal value As UInteger)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub WriteUInt64(ByVal value As ULong)
        WriteBytes(BitConverter.GetBytes(value))
    End Sub

    Public Sub WriteBytes(ByVal value As Byte())
        m_Data.Write(value, 0, value.Length)
    End Sub

    ''' <summary>Writes the characters as Latin-1 bytes and a closing 0 byte.</summary>
    Public Sub WriteString(ByVal value As String)
        WriteBytes(Latin1.GetBytes(value))
        m_Data.WriteByte(0)
    End Sub

    ''' <summary>The whole frame: FF, id, 16-bit length (header included), payload.</summary>
    Public Function GetFrame() As Byte()
        Dim payload As Byte() = m_Data.ToArray
        Dim frame(payload.Length + 3) As Byte
        frame(0) = &HFF
        frame(1) = m_ID
        frame(2) = CByte((payload.Length + 4) And &HFF)
        frame(3) = CByte((payload.Length + 4) >> 8)
        Buffer.BlockCopy(payload, 0, frame, 4, payload.Length)
        Return frame
    End Function
End Class

''' <summary>
''' Reads the payload of one BNCS message. Reading past its end throws EndOfStreamException.
''' </summary>
Public Class PacketReader
    Private ReadOnly m_Data As Byte()
    Private m_Pos As Integer

    Public Sub New(ByVal Payload As Byte())
        m_Data = Payload
    End Sub

    Public ReadOnly Property Remaining As Integer
        Get
            Return m_Data.Length - m_Pos
        End Get
    End Property

    Private Function Take(ByVal count As Integer) As Integer
        If count > Remaining Then Throw New EndOfStreamException("message too short")
        m_Pos += count
        Return m_Pos - count
    End Function

    Public Function ReadByte() As Byte
        Return m_Data(Take(1))
    End Function

    Public Function ReadUInt32() As UInteger
        Return BitConverter.ToUInt32(m_Data, Take(4))
    End Function

    Public Function ReadBytes(ByVal count As Integer) As Byte()
        Dim start As Integer = Take(count)
        Dim result(count - 1) As Byte
        Buffer.BlockCopy(m_Data, start, result, 0, count)
        Return result
    End Function

    ''' <summary>Reads up to the next 0 byte (or the end of the message) as Latin-1 characters.</summary>
    Public Function ReadString() As String
        If Remaining <= 0 Then Throw New EndOfStreamException("message too short")
        Dim e As Integer = Array.IndexOf(m_Data, CByte(0), m_Pos)
        If e < 0 Then e = m_Data.Length
        Dim s As String = PacketWriter.Latin1.GetString(m_Data, m_Pos, e - m_Pos)
        m_Pos = Math.Min(e + 1, m_Data.Length)
        Return s
    End Function
End Class
