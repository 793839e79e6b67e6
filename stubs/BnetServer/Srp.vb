' Stand-in for the Battle.net chat server: the server's side of the SRP account log-on of WAR3/W3XP (logon
' type 2), written from PROTOCOL.md alone and not shared with the client, so each side checks the other.
' Byte forms: numbers travel as 32-byte little-endian values and a hash read as a number is little-endian;
' SHA1(g) is taken over the single byte 47 and SHA1(N) over the 32 bytes of N; names and passwords are
' hashed upper-case, as Latin-1.

Imports System.Numerics
Imports System.Security.Cryptography

''' <summary>
''' One SRP log-on: made from the account's salt and verifier when 0x53 arrives (it picks b and gives B),
''' then checks the client's M1 of 0x54 and gives M2.
''' </summary>
Public Class SrpSession
    Private Shared ReadOnly Modulus As BigInteger = BigInteger.Parse("00F8FF1A8B619918032186B68CA092B5557E976C78C73212D91216F6658523C787", Globalization.NumberStyles.HexNumber)
    Private Shared ReadOnly Generator As New BigInteger(47)

    Private ReadOnly m_Name As String
    Private ReadOnly m_Salt As Byte()
    Private ReadOnly m_Verifier As BigInteger
    Private ReadOnly m_ClientKey As Byte()
    Private ReadOnly m_Secret As BigInteger
    ''' <summary>B = (v + g^b) mod N, sent in the 0x53 answer.</summary>
    Public ReadOnly ServerKey As Byte()

    ''' <summary>Name as the client sent it, the account's salt and verifier, A; Secret is b (random when Nothing).</summary>
    Public Sub New(ByVal Name As String, ByVal Salt As Byte(), ByVal Verifier As Byte(), ByVal ClientKey As Byte(), Optional ByVal Secret As Byte() = Nothing)
        m_Name = Name
        m_Salt = Salt
        m_Verifier = FromLE(Verifier)
        m_ClientKey = ClientKey
        m_Secret = FromLE(If(Secret, RandomBytes())) Mod Modulus
        ServerKey = ToLE((m_Verifier + BigInteger.ModPow(Generator, m_Secret, Modulus)) Mod Modulus)
    End Sub

    ''' <summary>M2 = SHA1(A, M1, K) when M1 proves the password, else Nothing.</summary>
    Public Function Check(ByVal M1 As Byte()) As Byte()
        Dim h As Byte() = Sha(ServerKey)
        Dim u As BigInteger = (CLng(h(0)) << 24) Or (CLng(h(1)) << 16) Or (CLng(h(2)) << 8) Or h(3)
        Dim premaster As BigInteger = BigInteger.ModPow(FromLE(m_ClientKey) * BigInteger.ModPow(m_Verifier, u, Modulus), m_Secret, Modulus)
        Dim s As Byte() = ToLE(premaster)
        Dim even(15) As Byte, odd(15) As Byte
        For i As Integer = 0 To 15
            even(i) = s(2 * i)
            odd(i) = s(2 * i + 1)
        Next
        Dim hEven As Byte() = Sha(even), hOdd As Byte() = Sha(odd)
        Dim k(39) As Byte
        For i As Integer = 0 To 39
            k(i) = If(i Mod 2 = 0, hEven(i \ 2), hOdd(i \ 2))
        Next
        Dim hg As Byte() = Sha(New Byte() {47}), hn As Byte() = Sha(ToLE(Modulus))
        Dim mix(19) As Byte
        For i As Integer = 0 To 19
            mix(i) = hg(i) Xor hn(i)
        Next
        Dim expected As Byte() = Sha(mix, Sha(Latin(m_Name)), m_Salt, m_ClientKey, ServerKey, k)
        If Not expected.SequenceEqual(M1) Then Return Nothing
        Return Sha(m_ClientKey, M1, k)
    End Function

    ''' <summary>v = g^x with x = SHA1(s, SHA1(NAME ":" PASSWORD)), for --add.</summary>
    Public Shared Function MakeVerifier(ByVal Name As String, ByVal Password As String, ByVal Salt As Byte()) As Byte()
        Dim x As BigInteger = FromLE(Sha(Salt, Sha(Latin(Name & ":" & Password))))
        Return ToLE(BigInteger.ModPow(Generator, x, Modulus))
    End Function

    Public Shared Function RandomBytes() As Byte()
        Dim b(31) As Byte
        Using rng As RandomNumberGenerator = RandomNumberGenerator.Create
            rng.GetBytes(b)
        End Using
        Return b
    End Function

    Private Shared Function Latin(ByVal text As String) As Byte()
        Return PacketWriter.Latin1.GetBytes(text.ToUpperInvariant)
    End Function

    Private Shared Function Sha(ByVal ParamArray parts As Byte()()) As Byte()
        Using ms As New MemoryStream, hasher As SHA1 = SHA1.Create
            For Each p As Byte() In parts
                ms.Write(p, 0, p.Length)
            Next
            Return hasher.ComputeHash(ms.ToArray)
        End Using
    End Function

    Private Shared Function FromLE(ByVal bytes As Byte()) As BigInteger
        Dim b(bytes.Length) As Byte
        Buffer.BlockCopy(bytes, 0, b, 0, bytes.Length)
        Return New BigInteger(b)
    End Function

    Private Shared Function ToLE(ByVal value As BigInteger) As Byte()
        Dim raw As Byte() = value.ToByteArray
        Dim b(31) As Byte
        Buffer.BlockCopy(raw, 0, b, 0, Math.Min(raw.Length, 32))
        Return b
    End Function
End Class
