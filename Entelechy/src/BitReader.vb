''' <summary>
''' Reads bit fields and bytes out of a byte buffer using BitBuffer's layout, where a value's high
''' bits come from earlier stream positions and each byte fills from bit 0 upward. Bits are looked
''' up through a BitArray built from bIn, which is rebuilt whenever bIn changes, and lPos is the bit
''' cursor that every read advances.
''' </summary>
Public Class BitReader
    Private bitData As System.Collections.BitArray
    Private lPos As ULong
    Private bIn As Byte()

    Public Property Position() As ULong
        Get
            Return lPos
        End Get
        Set(ByVal value As ULong)
            lPos = value
        End Set
    End Property

    Public ReadOnly Property GetAllData() As Byte()
        Get
            Return bIn
        End Get
    End Property

    Public Sub New(ByVal array() As Byte)
        bIn = array
        bitData = New System.Collections.BitArray(bIn)
        lPos = 0
    End Sub

    Public Sub Append(ByVal array() As Byte)
        If bIn Is Nothing Then
            bIn = array
        Else
            Dim len As Long = bIn.Length

            ReDim Preserve bIn(CInt(len + array.Length - 1))
            For ctr As Integer = 0 To array.Length - 1
                bIn(CInt(len + ctr)) = array(ctr)
            Next
        End If
        bitData = New System.Collections.BitArray(bIn)
    End Sub

    Public Sub EraseTo(ByVal Position As ULong)
        ' A position past the last bit clears everything and resets the cursor; otherwise only
        ' whole bytes before Position are dropped, and lPos keeps counting from the old start.
        If bitData.Length - 1 < Position Then
            bIn = Nothing
            bitData = New System.Collections.BitArray(0)
            lPos = 0
        Else
            Dim tmp As Long = Math.Floor(Position / 8)
            Dim ret(bIn.Length - tmp - 1) As Byte
            Array.Copy(bIn, tmp, ret, 0, bIn.Length - tmp)

            bIn = ret
            bitData = New System.Collections.BitArray(bIn)
        End If
    End Sub

    Public Function ReadNumber(ByVal Bits As Integer) As ULong
        ' Both checks throw before lPos moves, so a failed read leaves the position unchanged.
        If Bits > 64 Then Throw New ArgumentException("Can not read over 64 bits", "Bits")
        Dim EndAt As Integer = lPos + Bits
        Dim SubItem As Integer = 0

        If EndAt > bitData.Length Then Throw New ArgumentException("Out of buffered data.")

        ' Bits are walked from EndAt - 1 down to lPos, and a new string starts each time a byte
        ' boundary is crossed, so each part holds one source byte's bits from high to low.
        Dim bPart(0) As String

        For ctr As Integer = 0 To Bits - 1
            Dim lRPos As Integer = EndAt - (ctr + 1)
            bPart(SubItem) += IIf(bitData.Get(lRPos), "1", "0")

            If (lRPos Mod 8 = 0) And lRPos > 0 Then
                SubItem += 1
                ReDim Preserve bPart(SubItem)
            End If
        Next

        Dim tmpMerge As String = String.Empty

        ' Earlier bytes go to the front, so with lPos 0 and 12 bits the result is byte 0 followed
        ' by bits 11 to 8; the bytes &HAB and &H0C written by BitBuffer read back as &HABC.
        For ctr As Integer = 0 To bPart.Length - 1
            tmpMerge = bPart(ctr) + tmpMerge
        Next

        Dim ret As ULong = 0

        For ctr As Integer = 0 To tmpMerge.Length - 1
            If tmpMerge.Substring(ctr, 1) = "1" Then
                ret = ret Or (1UL << tmpMerge.Length - (ctr + 1))
            End If
        Next

        lPos = lPos + Bits
        Return ret
    End Function

    Public Sub alignToBB()
        ' Skips ahead to the next byte boundary, e.g. 13 becomes 16.
        If lPos Mod 8 > 0 Then
            lPos = lPos + (8 - (lPos Mod 8))
        End If
    End Sub

    Public Function ReadBytes(ByVal Bytes As Integer) As Byte()
        Dim EndAt As Integer = lPos + Bytes * 8
        Dim SubItem As Integer = 0
        Dim bPart(0) As String

        ' Unlike ReadNumber, running past the data returns Nothing without moving lPos.
        If EndAt > bitData.Length Then Return Nothing

        For ctr As Integer = 0 To (Bytes * 8) - 1
            Dim lRPos As Integer = EndAt - (ctr + 1)
            bPart(SubItem) += IIf(bitData.Get(lRPos), "1", "0")


            If (lRPos Mod 8 = 0) And lRPos > 0 Then
                SubItem += 1
                ReDim Preserve bPart(SubItem)
            End If
        Next

        Dim tmpMerge As String = String.Empty

        For ctr As Integer = 0 To bPart.Length - 1
            tmpMerge = bPart(ctr) + tmpMerge
        Next

        Dim ret(Bytes - 1) As Byte

        ' Each run of eight merged characters forms one output byte, most significant bit first;
        ' at an aligned position this copies the source bytes in order.
        For ctr As Integer = 0 To tmpMerge.Length - 1
            If tmpMerge.Substring(ctr, 1) = "1" Then
                ret(Math.Floor(ctr / 8)) = ret(Math.Floor(ctr / 8)) Or 1 << ((tmpMerge.Length - (ctr + 1)) Mod 8)
            End If
        Next

        lPos = lPos + Bytes * 8
        Return ret
    End Function

    Public Function ReadChars(ByVal Chars As Integer) As String
        Dim data() As Byte = ReadBytes(Chars)
        Return System.Text.Encoding.ASCII.GetString(data)
    End Function

    Public Function ReadDWord() As String
        Dim ret As String = System.Text.Encoding.ASCII.GetString(ReadBytes(4))

        ' Drops everything up to the last null, undoing InsertDWORD's left padding: bytes 0, 0,
        ' 'A', 'B' give "AB".
        ret = ret.Substring(ret.LastIndexOf(vbNullChar) + 1)

        Return ret
    End Function

    ''' <summary>
    ''' Packs bits most significant first, with bit 0 going into &amp;H80 of byte 0, the reverse of
    ''' the BitArray(Byte()) order. A count that is not a multiple of eight rounds up, e.g. 10 bits
    ''' make 2 bytes with the last six bits zero.
    ''' </summary>
    Public Shared Function ToByteArray(ByVal bits As System.Collections.BitArray) As Byte()
        Dim x As Integer = CInt(Math.Floor(bits.Count / 8))
        If bits.Count Mod 8 <> 0 Then x += 1

        Dim ret(x - 1) As Byte

        Dim byIndex As Integer = 0
        Dim byModitier As Integer = 0

        For ctr As Integer = 0 To bits.Count - 1
            If bits(ctr) Then ret(byIndex) = CByte(ret(byIndex) Or 1 << (7 - byModitier))

            byModitier += 1
            If byModitier = 8 Then
                byModitier = 0
                byIndex += 1
            End If
        Next
        Return ret
    End Function

    Public Overrides Function ToString() As String
        Return DataFormatter.FormatPacket(Me.bIn)
    End Function
End Class
