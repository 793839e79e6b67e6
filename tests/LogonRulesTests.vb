Imports Entelechy

' The rules the log-on rests on: the version check, the key hash and the packet framing.
Public Class LogonRulesTests

    Private Shared Function FileOf(ByVal Bytes As Byte()) As String
        Dim f As String = Path.GetTempFileName()
        File.WriteAllBytes(f, Bytes)
        Return f
    End Function

    <Fact>
    Public Sub VersionCheckRunsTheFormulaOverPaddedWordsFromTheArchiveSeed()
        ' 256 words of 1: C=C+S sums them.
        Dim ones As Byte() = Enumerable.Range(0, 1024).Select(Function(i) CByte(If(i Mod 4 = 0, 1, 0))).ToArray
        Assert.Equal(256UI, BnetClient.CheckRevision("A=0 B=0 C=0 1 C=C+S", 0, {FileOf(ones)}))
        ' 255 words of 1, then the pad FF FE FD FC as the last word.
        Assert.Equal(255UI + &HFCFDFEFFUI, BnetClient.CheckRevision("A=0 B=0 C=0 1 C=C+S", 0, {FileOf(ones.Take(1020).ToArray)}))
        ' A starts as the seed of ver-IX86-3 (0x871FCDC2); C=C+A over 256 words gives it shifted by 8.
        Assert.Equal(&H1FCDC200UI, BnetClient.CheckRevision("A=0 B=0 C=0 1 C=C+A", 3, {FileOf(ones)}))
        ' The operators of a real formula, over two files.
        Dim r As UInteger = BnetClient.CheckRevision("A=3845581634 B=880823580 C=1363937103 4 A=A^S B=B-C C=C^A A=A+B", 1, {FileOf(ones), FileOf(ones)})
        Assert.NotEqual(BnetClient.CheckRevision("A=3845581634 B=880823580 C=1363937103 4 A=A^S B=B-C C=C^A A=A+B", 2, {FileOf(ones), FileOf(ones)}), r)
    End Sub

    <Fact>
    Public Sub KeyHashCoversTokensProductPublicZeroAndPrivate()
        Dim k As New BnetClient.ProductKey With {.ProductVal = 6, .PublicVal = &H123456, .PrivateVal = &HCAFEBABEUI}
        Dim expected As New List(Of Byte)
        For Each v As UInteger In {&H11111111UI, &H22222222UI, 6UI, &H123456UI, 0UI, &HCAFEBABEUI}
            expected.AddRange(BitConverter.GetBytes(v))
        Next
        Assert.Equal(XSHA.CalculateHash(expected.ToArray), BnetClient.HashKey(k, &H11111111UI, &H22222222UI))
        Dim decoded As New clsKey(ProductKeyCodec.Encode16DigitKey(6, &H123456, &HCAFEBABEUI))
        Assert.Equal(6UI, decoded.Product)
        Assert.Equal(&HCAFEBABEUI, decoded.PrivateVal)
    End Sub

    <Fact>
    Public Sub PacketsAreFramedWithMarkerIdAndLength()
        Dim p As New BNCSPacket(&HE)
        p.InsertUInt32(&H01020304UI)
        p.InsertCString("hi")
        Assert.Equal(New Byte() {&HFF, &HE, 11, 0, 4, 3, 2, 1, AscW("h"c), AscW("i"c), 0}, p.GetData)
        Dim r As New BNCSReader(p.GetData)
        Assert.Equal(CByte(&HE), r.PacketID)
        Assert.Equal(&H01020304UI, r.ReadUInt32)
        Assert.Equal("hi", r.ReadCString)
    End Sub

End Class
