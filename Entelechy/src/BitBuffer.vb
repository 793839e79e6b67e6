' Packs values of any bit width into a growing byte array. Each insertBits overload converts its
' input to a BigInteger for the BigInteger overload. Full bytes are appended as they fill, and a
' partly filled byte waits in tempB until AlignToBB flushes it.
Imports System.Numerics

Public Class BitBuffer
    Private bOut() As Byte
    Private tempB As Byte = &H0
    ''' <summary>
    ''' Unused bits left in tempB, from 1 to 8; new bits go in at position 8 - freeBits, so each
    ''' byte fills from its lowest bit upward.
    ''' </summary>
    Private freeBits As Byte = 8

    Private Sub addByte(bVal As Byte)
        If (bOut Is Nothing) Then
            ReDim bOut(0)
        Else
            ReDim Preserve bOut(bOut.Length)
        End If

        bOut(bOut.Length - 1) = bVal
    End Sub

    Public Sub insertBits(data As Byte, bits As Integer)
        insertBits(New BigInteger(CInt(data)), bits)
    End Sub

    Public Sub insertBits(data As Integer, bits As Integer)
        insertBits(New BigInteger(data), bits)
    End Sub

    Public Sub insertBits(data As ULong, bits As Integer)
        insertBits(New BigInteger(data), bits)
    End Sub

    Public Sub insertBits(data() As Byte, bits As Integer)
        ' Reverses the caller's array in place so its first byte becomes the most significant in
        ' the little-endian BigInteger, and is therefore written first.
        Array.Reverse(data)
        insertBits(New BigInteger(data), bits)
    End Sub

    Public Sub insertBits(data As String, bits As Integer)
        insertBits(System.Text.Encoding.ASCII.GetBytes(data), bits)
    End Sub

    Public Sub InsertDWORD(data As String)
        If data.Length > 4 Then
            data = data.Substring(0, 4)
        ElseIf (data.Length < 4) Then
            ' Short strings are left-padded with nulls, e.g. "AB" becomes the four bytes 0, 0,
            ' 'A', 'B'.
            data = StrDup(4 - data.Length, vbNullChar) + data
        End If
        insertBits(System.Text.Encoding.ASCII.GetBytes(data), 32)
    End Sub

    Public Sub AlignToBB()
        If freeBits < 8 Then
            addByte(tempB)
            tempB = &H0
            freeBits = 8
        End If
    End Sub

    Public Sub insertBits(data As BigInteger, bits As Integer)
        ' When the value does not fit, its top freeBits bits are written first; e.g. 12 bits of
        ' &HABC into an empty buffer emit byte &HAB, then recurse, leaving &HC in the low nibble
        ' of tempB.
        If bits > freeBits Then
            Dim bitMask As Byte = &HFF >> (8 - freeBits)

            tempB = tempB Or (((data >> (bits - freeBits)) And bitMask) << (8 - freeBits))
            bits -= freeBits
            freeBits = 0
        Else
            tempB = tempB Or ((data And (&HFF >> (8 - bits))) << (8 - freeBits))
            freeBits -= bits
            bits = 0
        End If

        If freeBits = 0 Then
            addByte(tempB)
            tempB = &H0
            freeBits = 8
        End If

        If bits > 0 Then
            insertBits(data, bits)
        End If

    End Sub

    Public ReadOnly Property GetData As Byte()
        Get
            Return Me.bOut
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim tmpString As String = String.Empty
        For Each b As Byte In If(Me.bOut, New Byte() {})
            tmpString += StrDup((8 - Convert.ToString(b, 2).Length), "0") + Convert.ToString(b, 2) + " "
        Next
        Return tmpString
    End Function
End Class
