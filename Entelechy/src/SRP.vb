Imports System.Numerics

''' <summary>
''' The client's side of the SRP account log-on of WAR3/W3XP (logon type 2: 0x52, 0x53, 0x54). Numbers travel as
''' 32-byte little-endian values, and hashes read as numbers are little-endian too; SHA1(g) hashes the one byte 47,
''' SHA1(N) the 32-byte form of N. Account and password are hashed upper-case.
''' </summary>
Public Class SRP
    Private Shared ReadOnly N As BigInteger = BigInteger.Parse("0F8FF1A8B619918032186B68CA092B5557E976C78C73212D91216F6658523C787", Globalization.NumberStyles.HexNumber)
    Private Const G As Byte = 47

    Private ReadOnly Account As String
    Private ReadOnly Password As String
    Private ReadOnly Secret As BigInteger
    ''' <summary>A = g^a, sent in 0x53.</summary>
    Public ReadOnly PublicKey As Byte()
    Private ServerProof As Byte()

    ''' <summary>Secret is a; a random one when none is given.</summary>
    Public Sub New(ByVal Account As String, ByVal Password As String, Optional ByVal Secret As Byte() = Nothing)
        Me.Account = UCase(Account)
        Me.Password = UCase(Password)
        Me.Secret = ToNumber(If(Secret, NewSalt)) Mod N
        PublicKey = ToBytes(BigInteger.ModPow(G, Me.Secret, N))
    End Sub

    ''' <summary>32 random bytes: the salt of 0x52, or a.</summary>
    Public Shared Function NewSalt() As Byte()
        Dim b(31) As Byte
        Security.Cryptography.RandomNumberGenerator.Create.GetBytes(b)
        Return b
    End Function

    ''' <summary>x = SHA1(s, SHA1(ACCOUNT ":" PASSWORD)).</summary>
    Private Function PrivateValue(ByVal Salt As Byte()) As BigInteger
        Return ToNumber(Hash(Salt, SHA.StandardSHA(Account & ":" & Password)))
    End Function

    ''' <summary>v = g^x, sent with the salt in 0x52.</summary>
    Public Function Verifier(ByVal Salt As Byte()) As Byte()
        Return ToBytes(BigInteger.ModPow(G, PrivateValue(Salt), N))
    End Function

    ''' <summary>M1 for 0x54 from the salt and B of the 0x53 answer; keeps the M2 the server must answer with.</summary>
    Public Function Proof(ByVal Salt As Byte(), ByVal ServerKey As Byte()) As Byte()
        Dim x As BigInteger = PrivateValue(Salt)
        Dim u As BigInteger = ToNumber(SHA.StandardSHA(ServerKey).Take(4).Reverse.ToArray)
        Dim Base As BigInteger = ((ToNumber(ServerKey) - BigInteger.ModPow(G, x, N)) Mod N + N) Mod N
        Dim S As Byte() = ToBytes(BigInteger.ModPow(Base, Secret + u * x, N))
        Dim Even As Byte() = SHA.StandardSHA(S.Where(Function(b, i) i Mod 2 = 0).ToArray)
        Dim Odd As Byte() = SHA.StandardSHA(S.Where(Function(b, i) i Mod 2 = 1).ToArray)
        Dim K(39) As Byte
        For i As Integer = 0 To 19
            K(2 * i) = Even(i)
            K(2 * i + 1) = Odd(i)
        Next
        Dim HashN As Byte() = SHA.StandardSHA(ToBytes(N))
        Dim M1 As Byte() = Hash(SHA.StandardSHA({G}).Select(Function(b, i) b Xor HashN(i)).ToArray, SHA.StandardSHA(Account), Salt, PublicKey, ServerKey, K)
        ServerProof = Hash(PublicKey, M1, K)
        Return M1
    End Function

    ''' <summary>Whether the M2 of the 0x54 answer is the one expected.</summary>
    Public Function CheckServerProof(ByVal M2 As Byte()) As Boolean
        Return ServerProof IsNot Nothing AndAlso M2.SequenceEqual(ServerProof)
    End Function

    Private Shared Function Hash(ByVal ParamArray Parts As Byte()()) As Byte()
        Return SHA.StandardSHA(Parts.SelectMany(Function(p) p).ToArray)
    End Function

    Private Shared Function ToNumber(ByVal LittleEndian As Byte()) As BigInteger
        Return New BigInteger(LittleEndian.Concat({CByte(0)}).ToArray)
    End Function

    Private Shared Function ToBytes(ByVal Value As BigInteger) As Byte()
        Dim b As Byte() = Value.ToByteArray
        Array.Resize(b, 32)
        Return b
    End Function
End Class
