Option Strict On
Option Explicit On

Imports System.IO
''' <summary>
''' Computes a 20-byte digest using the SHA-1 starting values and round constants, then builds
''' password and token hashes on it. Every public method calls the one private routine.
''' </summary>
Public Class XSHA
    ''' <summary>
    ''' vA to vE are added back to the registers after the 80 rounds. v1 to v4 are the additive
    ''' constants, one for each block of 20 rounds.
    ''' </summary>
    Private Const vA As UInt32 = &H67452301UI
    Private Const vB As UInt32 = &HEFCDAB89UI
    Private Const vC As UInt32 = &H98BADCFEUI
    Private Const vD As UInt32 = &H10325476UI
    Private Const vE As UInt32 = &HC3D2E1F0UI
    Private Const v1 As UInt32 = &H5A827999UI
    Private Const v2 As UInt32 = &H6ED9EBA1UI
    Private Const v3 As UInt32 = &H8F1BBCDCUI
    Private Const v4 As UInt32 = &HCA62C1D6UI

    ''' <summary>
    ''' The shift is masked to 0 to 31. For 0, both shifts leave val unchanged, so val comes back as
    ''' is. Example: ROL(1UI, 5) gives 32.
    ''' </summary>
    Private Shared Function ROL(ByVal val As UInt32, ByVal shift As Integer) As UInt32
        shift = shift And 31
        val = val >> (32 - shift) Or val << shift
        Return val
    End Function

    ''' <summary>
    ''' Hashes at most 1024 bytes as one zero-padded block with no length field, so inputs that
    ''' differ only in trailing zero bytes give equal digests.
    ''' </summary>
    Private Shared Function BrokenSHA(ByVal src As Byte()) As Byte()
        'Starting values
        Dim HA As UInt32 = &H67452301UI
        Dim HB As UInt32 = &HEFCDAB89UI
        Dim HC As UInt32 = &H98BADCFEUI
        Dim HD As UInt32 = &H10325476UI
        Dim HE As UInt32 = &HC3D2E1F0UI

        'It works with LONG words
        Dim temp As UInt32 = Nothing
        ' Holds the input followed by zeros. BinaryReader reads its 32-bit words little-endian,
        ' and words 16 to 79 are overwritten during the loop.
        Dim W(0 To 1023) As Byte
        Dim W2() As Byte

        '--- Length Detection ------------------------------------------------
        If (src.Length > 1024) Then Throw New System.ArgumentOutOfRangeException("Input must be 1024 bytes or less!")
        Array.Copy(src, W, src.Length)

        '--- Main computing loop per 512 bits --------------------------------
        Dim t As Integer
        ' The stream wraps W directly, so bw writes land in W and br sees them in later rounds.
        ' The reader and writer share one position.
        Using ms As MemoryStream = New MemoryStream(W)
            Using br As BinaryReader = New BinaryReader(ms)
                Using bw As BinaryWriter = New BinaryWriter(ms)
                    For t = 0 To 79
                        Dim Kn As UInt32
                        Dim f As UInt32

                        If (t < 64) Then
                            ' Reads words t, t+2, t+8 and t+13, at byte offsets t*4, +8, +32 and
                            ' +52, leaving the position at word t+16 for the write. Every read
                            ' index is below t+16, so words 16 and up are written before they are
                            ' read, and only the first 64 input bytes affect the result.
                            ms.Seek(t * 4, SeekOrigin.Begin)
                            Dim Ex As UInt32 = br.ReadUInt32 'Read next w in work load
                            ms.Seek(4, SeekOrigin.Current)
                            Dim Ey As UInt32 = br.ReadUInt32 'read W+2 in workload
                            ms.Seek(20, SeekOrigin.Current)
                            Dim Ez As UInt32 = br.ReadUInt32 'read W+8 in workload
                            ms.Seek(16, SeekOrigin.Current)
                            Dim Ew As UInt32 = br.ReadUInt32 'read W+13 in workload
                            ms.Seek(8, SeekOrigin.Current)    'increment position
                            ' Stores 1 rotated by the Xor mod 32, a word with a single set bit.
                            ' For example, a Xor of 37 gives 5 and writes 32.
                            bw.Write(ROL(1UI, CInt((Ex Xor Ey Xor Ez Xor Ew) Mod 32))) 'Write

                            ' Rewinds so the round's ReadUInt32 reads word t. From t = 64 on there
                            ' is no seek, and the previous round's read has already left the
                            ' position at word t.
                            ms.Seek(t * 4, SeekOrigin.Begin)
                        End If

                        ' Rounds 0 to 19 pick each bit from HC or HD according to HB. Rounds 40 to
                        ' 59 take the majority of the three, and the rest use their Xor.
                        Select Case t
                            Case 0 To 19
                                f = ((HB And HC) Or (Not HB And HD))
                                Kn = v1
                            Case 20 To 39
                                f = (HD Xor HC Xor HB)
                                Kn = v2
                            Case 40 To 59
                                f = (HC And HB) Or (HD And HC) Or (HD And HB)
                                Kn = v3
                            Case Else
                                f = (HD Xor HC Xor HB)
                                Kn = v4
                        End Select
                        ' Consumes word t, then shifts the registers down one place, with HB
                        ' rotated by 30 into HC.
                        temp = ROL(HA, 5) + f + HE + br.ReadUInt32 + Kn
                        HE = HD
                        HD = HC
                        HC = ROL(HB, 30)
                        HB = HA
                        HA = temp
                    Next

                End Using
            End Using

            '--- Result ----------------------------------------------------------
            Using dgst As New MemoryStream(20)
                Using res As New BinaryWriter(dgst)
                    ' The five little-endian words fill the 20-byte stream exactly, so GetBuffer
                    ' returns a 20-element array.
                    res.Write(vA + HA)
                    res.Write(vB + HB)
                    res.Write(vC + HC)
                    res.Write(vD + HD)
                    res.Write(vE + HE)
                End Using
                W2 = dgst.GetBuffer
                Return W2
            End Using

        End Using

    End Function

    Public Shared Function CalculateHash(ByVal data As Byte()) As Byte()
        Return BrokenSHA(data)
    End Function

    Public Shared Function HashPassword(ByVal sPassword As String) As Byte()
        ' Lowercases the password and encodes it as ISO-8859-1, one byte per character, so
        ' passwords longer than 1024 characters throw.
        Return BrokenSHA(System.Text.Encoding.GetEncoding(28591).GetBytes(sPassword.ToLower()))
    End Function

    ''' <summary>
    ''' Hashes ClientToken and ServerToken, four little-endian bytes each, followed by the 20-byte
    ''' password hash. These 28 bytes exactly fill the initial capacity, so GetBuffer yields just
    ''' them.
    ''' </summary>
    Public Shared Function DoubleHashPassword(ByVal sPassword As String, ByVal ClientToken As UInt32, ByVal ServerToken As UInt32) As Byte()
        Using ms As New MemoryStream(28), bw As New BinaryWriter(ms)
            Dim HashedPassword As Byte() = HashPassword(sPassword.ToLower())
            bw.Write(ClientToken)
            bw.Write(ServerToken)
            bw.Write(HashedPassword)
            Return BrokenSHA(ms.GetBuffer)
        End Using
    End Function

    ''' <summary>
    ''' Uses the same 28-byte layout, but the inner hash is taken over the raw data with no
    ''' lowercasing or encoding.
    ''' </summary>
    Public Shared Function DoubleHashData(ByVal data As Byte(), ByVal ClientToken As UInt32, ByVal ServerToken As UInt32) As Byte()
        Using ms As New MemoryStream(28), bw As New BinaryWriter(ms)
            Dim HashedPassword As Byte() = BrokenSHA(data)
            bw.Write(ClientToken)
            bw.Write(ServerToken)
            bw.Write(HashedPassword)
            Return BrokenSHA(ms.GetBuffer)
        End Using
    End Function
End Class
