''' <summary>
''' A product (CD) key: its text and the values the log-on hashes (product, public and private value; 26-character
''' keys carry a 10-byte private value). Three formats: 13 digits (a check digit, then a shuffle and a XOR pass over
''' decimal digits), 16 characters (ProductKeyCodec; a checksum carried in the character pairs) and 26 characters
''' (a 120-bit number in base 5 over a 25-letter alphabet, passed through a nibble table and a bit permutation).
''' </summary>
Public Class clsKey

    Public Product As UInt32
    Public PublicVal As UInt32
    Public PrivateVal As UInt32
    Public PrivateVal26 As Byte()
    Public IsValid As Boolean
    Public Key As String = String.Empty

    ''' <summary>The 25 letters of 26-character keys, by value.</summary>
    Private Const Alphabet26 As String = "246789BCDEFGHJKMNPRTVWXYZ"

    ''' <summary>The nibble table of 26-character keys: row k (16 hex digits, a permutation) serves nibble k.</summary>
    Private Const Table26 As String =
        "947FDA3B12C86E509B548F1E7032A6DCCE149FABD6087253B25ED3901F7CA6486245B8CEDF71A03954EC76DAF2910B83" &
        "C78FB059DA6E24313AE81B542FDC6790CD1F8E5B3A907246DA7E16B8FC5230493E75BF8C1A4D0692B69418AD7E0CF235" &
        "C78D3B0E6F94A152C6D9B012F734AE853615BC80FE947AD2A7BF280DEC169354ABD4385910FC7E26B4DF163E7AC89250" &
        "96701AD23EFC5B48DE56198C2F37B40A9F4016AE237D5B8C3E1A2C84B7D0F69572C6A8B0F43E91D5C459A28D3F1E67B0" &
        "A8ED9F30461C7B253C4A2FDE705816B9AC109EDB37F85246EA18765C2F0D3B4938E079FC16D25AB43AC4DB9EF6172058"

    ''' <summary>Decodes key text (dashes and spaces allowed).</summary>
    Public Sub New(ByVal KeyText As String)
        Key = CDLegal(KeyText)
        Select Case Key.Length
            Case 13
                Decode13()
            Case 16
                Dim p, pub, priv As UInt32
                ProductKeyCodec.Decode16DigitKey(Key, p, pub, priv)
                ' The checksum bits ride in the pairs: only a key that encodes back to itself is whole.
                If p <> 0 AndAlso ProductKeyCodec.Encode16DigitKey(p, pub, priv) = Key Then
                    Product = p : PublicVal = pub : PrivateVal = priv
                    IsValid = True
                End If
            Case 26
                Decode26()
        End Select
    End Sub

    ''' <summary>Rebuilds the key text from stored values.</summary>
    Public Sub New(ByVal Values As BnetClient.ProductKey)
        Product = Values.ProductVal
        PublicVal = Values.PublicVal
        PrivateVal = Values.PrivateVal
        PrivateVal26 = Values.PrivateVal26
        If Product = 0 Then Exit Sub
        If PrivateVal26 IsNot Nothing Then
            If PrivateVal26.Length <> 10 OrElse Product >= &H4000UI OrElse PublicVal >= &H4000000UI Then Exit Sub
            Key = Encode26()
        ElseIf Product < 4 Then
            If PublicVal > 9999999 OrElse PrivateVal > 999 Then Exit Sub
            Key = Encode13()
        Else
            Key = ProductKeyCodec.Encode16DigitKey(Product, PublicVal, PrivateVal)
        End If
        IsValid = True
    End Sub

#Region "13 digits"

    Private Shared Function CheckDigit13(ByVal Digits As String) As Integer
        Dim Accum As Long = 3
        For i As Integer = 0 To 11
            Accum += (Asc(Digits(i)) - 48) Xor (Accum * 2)
        Next
        Return CInt(Accum Mod 10)
    End Function

    ''' <summary>XORs the digits (0-7 with the next three bits of a fixed value, 8-9 with the position's low bit).</summary>
    Private Shared Sub Mask13(ByVal c() As Char)
        Dim HashKey As Integer = &H13AC9741
        For i As Integer = 11 To 0 Step -1
            If c(i) <= "7"c Then
                c(i) = ChrW(AscW(c(i)) Xor (HashKey And 7))
                HashKey >>= 3
            Else
                c(i) = ChrW(AscW(c(i)) Xor (i And 1))
            End If
        Next
    End Sub

    Private Sub Decode13()
        For Each ch As Char In Key
            If Not Char.IsDigit(ch) Then Exit Sub
        Next
        If CheckDigit13(Key) <> Asc(Key(12)) - 48 Then Exit Sub
        Dim c() As Char = Key.Substring(0, 12).ToCharArray
        Dim a As Integer = 11
        For i As Integer = 194 To 7 Step -17
            Dim t As Char = c(a) : c(a) = c(i Mod 12) : c(i Mod 12) = t
            a -= 1
        Next
        Mask13(c)
        Dim s As New String(c)
        Product = CUInt(s.Substring(0, 2))
        PublicVal = CUInt(s.Substring(2, 7))
        PrivateVal = CUInt(s.Substring(9, 3))
        IsValid = True
    End Sub

    Private Function Encode13() As String
        Dim c() As Char = (Product.ToString("00") & PublicVal.ToString("0000000") & PrivateVal.ToString("000")).ToCharArray
        Mask13(c)
        Dim a As Integer = 0
        For i As Integer = 7 To 194 Step 17
            Dim t As Char = c(a) : c(a) = c(i Mod 12) : c(i Mod 12) = t
            a += 1
        Next
        Dim s As New String(c)
        Return s & CheckDigit13(s).ToString
    End Function

#End Region

#Region "26 characters"

    Private Shared Function T26(ByVal Row As Integer, ByVal Value As Integer) As Integer
        Return Convert.ToInt32(Table26(Row * 16 + Value).ToString, 16)
    End Function

    Private Shared Function T26Inverse(ByVal Row As Integer, ByVal Value As Integer) As Integer
        Return Table26.IndexOf(Value.ToString("X"), Row * 16, 16) - Row * 16
    End Function

    ''' <summary>The character pairs' positions among the 52 base-5 digits: (b + 0x7B5) mod 52, twice per character.</summary>
    Private Shared Function DigitPositions() As Integer()
        Dim p(51) As Integer
        Dim b As Integer = &H21
        For i As Integer = 0 To 25
            p(2 * i) = (b + &H7B5) Mod 52
            p(2 * i + 1) = (p(2 * i) + &H7B5) Mod 52
            b = p(2 * i + 1)
        Next
        Return p
    End Function

    Private Sub Decode26()
        ' The characters give 52 base-5 digits, the digits a 128-bit number (Words(0) the highest word).
        Dim Digits(51) As Integer
        Dim Pos() As Integer = DigitPositions()
        For i As Integer = 0 To 25
            Dim v As Integer = Alphabet26.IndexOf(Key(i))
            If v < 0 Then Exit Sub
            Digits(Pos(2 * i)) = v \ 5
            Digits(Pos(2 * i + 1)) = v Mod 5
        Next
        Dim Words(3) As UInt32
        For k As Integer = 51 To 0 Step -1
            Dim Carry As ULong = CULng(Digits(k))
            For w As Integer = 3 To 0 Step -1
                Dim t As ULong = CULng(Words(w)) * 5UL + Carry
                Words(w) = CUInt(t And &HFFFFFFFFUL)
                Carry = t >> 32
            Next
        Next
        ' The key holds 120 bits: the top byte stays clear.
        If (Words(0) >> 24) <> 0 Then Exit Sub
        Dim Nib(29) As Integer
        For j As Integer = 0 To 29
            Nib(j) = CInt((Words(3 - (j \ 8)) >> (4 * (j Mod 8))) And &HFUI)
        Next
        ' Each nibble, from the highest, is run through its table row together with all the others.
        For k As Integer = 29 To 0 Step -1
            Dim x As Integer = Nib(k)
            For j As Integer = 29 To 0 Step -1
                If j <> k Then x = T26(k, Nib(j) Xor T26(k, x))
            Next
            Nib(k) = T26(k, x)
        Next
        ' Bit e of the result is bit (11 * e) mod 120 of the nibbles.
        Dim Bits(119) As Integer
        For e As Integer = 0 To 119
            Dim s As Integer = (11 * e) Mod 120
            Bits(e) = (Nib(s \ 4) >> (s Mod 4)) And 1
        Next
        Product = CUInt(ReadBits(Bits, 106, 14))
        PublicVal = CUInt(ReadBits(Bits, 80, 26))
        PrivateVal = 0
        PrivateVal26 = New Byte(9) {}
        For m As Integer = 0 To 9
            PrivateVal26(m) = CByte(ReadBits(Bits, PrivateBit26(m), 8))
        Next
        IsValid = Product <> 0
    End Sub

    Private Function Encode26() As String
        Dim Bits(119) As Integer
        WriteBits(Bits, 106, 14, Product)
        WriteBits(Bits, 80, 26, PublicVal)
        For m As Integer = 0 To 9
            WriteBits(Bits, PrivateBit26(m), 8, PrivateVal26(m))
        Next
        Dim Nib(29) As Integer
        For e As Integer = 0 To 119
            Dim s As Integer = (11 * e) Mod 120
            Nib(s \ 4) = Nib(s \ 4) Or (Bits(e) << (s Mod 4))
        Next
        ' The table pass undone, from the lowest nibble up and each chain backwards.
        For k As Integer = 0 To 29
            Dim x As Integer = T26Inverse(k, Nib(k))
            For j As Integer = 0 To 29
                If j <> k Then x = T26Inverse(k, T26Inverse(k, x) Xor Nib(j))
            Next
            Nib(k) = x
        Next
        Dim Words(3) As UInt32
        For j As Integer = 0 To 29
            Words(3 - (j \ 8)) = Words(3 - (j \ 8)) Or (CUInt(Nib(j)) << (4 * (j Mod 8)))
        Next
        Dim Digits(51) As Integer
        For k As Integer = 0 To 51
            Dim Remainder As ULong = 0
            For w As Integer = 0 To 3
                Dim t As ULong = (Remainder << 32) Or Words(w)
                Words(w) = CUInt(t \ 5UL)
                Remainder = t Mod 5UL
            Next
            Digits(k) = CInt(Remainder)
        Next
        Dim Pos() As Integer = DigitPositions()
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To 25
            sb.Append(Alphabet26(Digits(Pos(2 * i)) * 5 + Digits(Pos(2 * i + 1))))
        Next
        Return sb.ToString
    End Function

    ''' <summary>Where private byte m lies: bytes 0-1 above the two low words, then the second word, then the lowest.</summary>
    Private Shared Function PrivateBit26(ByVal m As Integer) As Integer
        If m < 2 Then Return 64 + 8 * m
        If m < 6 Then Return 32 + 8 * (m - 2)
        Return 8 * (m - 6)
    End Function

    Private Shared Function ReadBits(ByVal Bits() As Integer, ByVal Start As Integer, ByVal Count As Integer) As ULong
        Dim v As ULong = 0
        For i As Integer = Count - 1 To 0 Step -1
            v = (v << 1) Or CULng(Bits(Start + i))
        Next
        Return v
    End Function

    Private Shared Sub WriteBits(ByVal Bits() As Integer, ByVal Start As Integer, ByVal Count As Integer, ByVal Value As ULong)
        For i As Integer = 0 To Count - 1
            Bits(Start + i) = CInt((Value >> i) And 1UL)
        Next
    End Sub

#End Region

End Class
