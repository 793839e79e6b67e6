Imports System
Imports Microsoft.VisualBasic

Public Module ProductKeyCodec

    Public Sub Decode16DigitKey(ByVal Key As String, ByRef Product As UInt32, ByRef PublicVal As UInt32, ByRef PrivateVal As UInt32)

        Dim Dec(15) As Byte

        Dec(0) = 5
        Dec(1) = 6
        Dec(2) = 0
        Dec(3) = 1
        Dec(4) = 2
        Dec(5) = 3
        Dec(6) = 4
        Dec(7) = 9
        Dec(8) = 10
        Dec(9) = 11
        Dec(10) = 12
        Dec(11) = 13
        Dec(12) = 14
        Dec(13) = 15
        Dec(14) = 7
        Dec(15) = 8

        Dim tempstr() As Char
        tempstr = CType(Key.ToCharArray(), Char())

        Dim temp As Integer

        Dim i As Integer

        i = 0
        Do While i < 15
            If Not "246789BCDEFGHJKMNPRTVWXZ".Contains(tempstr(i + 1)) Then Exit Sub
            If Not "246789BCDEFGHJKMNPRTVWXZ".Contains(tempstr(i)) Then Exit Sub
            temp = (("246789BCDEFGHJKMNPRTVWXZ".IndexOf(tempstr(i + 1))) + ("246789BCDEFGHJKMNPRTVWXZ".IndexOf(tempstr(i))) * 24) And &HFF
            tempstr(i) = Microsoft.VisualBasic.Chr(CType(IIf(((temp >> 4) And &HF) < &HA, ((temp >> 4) And &HF) + &H30, ((temp >> 4) And &HF) + &H37), Integer))
            tempstr(i + 1) = Microsoft.VisualBasic.Chr(CType(IIf((temp And &HF) < &HA, (temp And &HF) + &H30, (temp And &HF) + &H37), Integer))
            i += 2
        Loop

        Dim Unscrambled(15) As Char

        temp = &H13AC9741

        For i = 15 To 0 Step -1
            Dim code As Byte = CType(Asc(Char.ToUpper(tempstr(Dec(i)))), Byte)
            If code <= &H37 Then
                Unscrambled(i) = Microsoft.VisualBasic.Chr(code Xor (temp And &H7)) ' Last 3 bits XOR
                temp >>= 3
            ElseIf code < &H41 Then
                Unscrambled(i) = Microsoft.VisualBasic.Chr(code Xor (i And &H1)) ' Last bit of position XOR
            Else
                Unscrambled(i) = Microsoft.VisualBasic.Chr(code)
            End If
        Next

        Dim tempv As String

        tempv = New String(Unscrambled)

        Product = UInt32.Parse(tempv.Substring(0, 2), Globalization.NumberStyles.AllowHexSpecifier)
        PublicVal = UInt32.Parse(tempv.Substring(2, 6), Globalization.NumberStyles.AllowHexSpecifier)
        PrivateVal = UInt32.Parse(tempv.Substring(8), Globalization.NumberStyles.AllowHexSpecifier)

    End Sub

    Public Function Encode16DigitKey(ByVal Product As UInt32, ByVal PublicVal As UInt32, ByVal PrivateVal As UInt32) As String


        Dim Scrambled(15) As Char
        Dim Dec(15) As Byte

        Dec(0) = 5
        Dec(1) = 6
        Dec(2) = 0
        Dec(3) = 1
        Dec(4) = 2
        Dec(5) = 3
        Dec(6) = 4
        Dec(7) = 9
        Dec(8) = 10
        Dec(9) = 11
        Dec(10) = 12
        Dec(11) = 13
        Dec(12) = 14
        Dec(13) = 15
        Dec(14) = 7
        Dec(15) = 8

        Dim tempstr() As Char = (PadHex(Product, 2) & PadHex(PublicVal, 6) & PadHex(PrivateVal, 8)).ToCharArray()

        Dim j As Int32 = &H13AC9741

        For i As Integer = 15 To 0 Step -1
            Dim key As Byte = CType(Asc(tempstr(i)), Byte)
            If key <= &H37 Then
                Scrambled(Dec(i)) = Microsoft.VisualBasic.Chr(key Xor (j And &H7)) ' Last 3 bits XOR
                j >>= 3
            ElseIf key < &H41 Then
                Scrambled(Dec(i)) = Microsoft.VisualBasic.Chr(key Xor (i And &H1)) ' Last bit of position XOR
            Else
                Scrambled(Dec(i)) = Microsoft.VisualBasic.Chr(key)
            End If
        Next

        Dim cs As Integer

        cs = 3

        For i As Int16 = 0 To 15
            Dim Value As Integer = CType(IIf(IsNumeric(Scrambled(i)), Asc(Scrambled(i)) - &H30, Asc(Char.ToUpper(Scrambled(i))) - &H37), Integer)
            cs += CType(Value Xor (cs << 1), Integer)
        Next

        cs = cs And &HFF

        Dim i1, i2, a As Integer

        Dim b As Byte = &H80
        For i As Int16 = 14 To 0 Step -2
            i1 = CType(IIf(IsNumeric(Scrambled(i)), Asc(Scrambled(i)) - &H30, Asc(Char.ToUpper(Scrambled(i))) - &H37), Integer)
            i2 = CType(IIf(IsNumeric(Scrambled(i + 1)), Asc(Scrambled(i + 1)) - &H30, Asc(Char.ToUpper(Scrambled(i + 1))) - &H37), Integer)
            i1 = UInt32.Parse(Conversion.Hex(i1) & Conversion.Hex(i2), Globalization.NumberStyles.AllowHexSpecifier)
            ' Carry last bit of checksum
            If cs And b Then i1 += &H100
            a = 0
            While i1 >= &H18
                a += 1
                i1 -= &H18
            End While
            Scrambled(i) = CType(Mid("246789BCDEFGHJKMNPRTVWXZ", a + 1, 1), Char)
            Scrambled(i + 1) = CType(Mid("246789BCDEFGHJKMNPRTVWXZ", i1 + 1, 1), Char)
            b \= 2
        Next

        Return New String(Scrambled)


    End Function

    Public Function PadHex(ByVal Value As UInt32, ByVal Length As UInt16) As String
        Dim tempstr As String
        tempstr = Conversion.Hex(Value)
        While (tempstr.Length < Length)
            tempstr = "0" & tempstr
        End While
        Return tempstr
    End Function

End Module
