Imports Entelechy

' The key store's rules: clsKey reads and rebuilds the three key formats.
Public Class KeyTests

    <Fact>
    Public Sub SixteenCharacterKeyDecodesToTheValuesItWasMadeFrom()
        Dim key As String = ProductKeyCodec.Encode16DigitKey(6, &H123456UI, &H89ABCDEFUI)
        Dim k As New clsKey(key.Substring(0, 4) & "-" & key.Substring(4).ToLower)
        Assert.True(k.IsValid)
        Assert.Equal({6UI, &H123456UI, &H89ABCDEFUI}, {k.Product, k.PublicVal, k.PrivateVal})
        Assert.Equal(key, k.Key)
        Assert.True(ProdMatch(BnetClient.GameType.D2DV, k.Product, False))
        ' A changed character breaks the checksum the pairs carry.
        Assert.False(New clsKey(key.Substring(0, 15) & If(key(15) = "2"c, "4", "2")).IsValid)
    End Sub

    <Fact>
    Public Sub ThirteenDigitKeyFollowsItsCheckDigitAndRebuilds()
        Dim k As New clsKey("2642-97231-1958")
        Assert.True(k.IsValid)
        Assert.Equal({1UI, 1234567UI, 890UI}, {k.Product, k.PublicVal, k.PrivateVal})
        Assert.True(ProdMatch(BnetClient.GameType.STAR, k.Product, False))
        Assert.False(New clsKey("2642972311957").IsValid)
        Assert.False(New clsKey("26429723119A8").IsValid)
        Dim stored As New BnetClient.ProductKey With {.ProductVal = 1, .PublicVal = 1234567, .PrivateVal = 890}
        Assert.Equal("2642972311958", New clsKey(stored).Key)
    End Sub

    <Fact>
    Public Sub TwentySixCharacterKeyDecodesToItsTenBytePrivateValueAndRebuilds()
        Dim k As New clsKey("2BYJ6YNYXYCX8GTNMVW69YXNW2")
        Assert.True(k.IsValid)
        Assert.Equal({&HEUI, &H1234567UI}, {k.Product, k.PublicVal})
        Assert.Equal(New Byte() {1, 2, 3, 4, 5, 6, 7, 8, 9, &HFA}, k.PrivateVal26)
        Assert.True(ProdMatch(BnetClient.GameType.WAR3, k.Product, False))
        Dim stored As New BnetClient.ProductKey With {.ProductVal = &HE, .PublicVal = &H1234567, .PrivateVal26 = k.PrivateVal26}
        Assert.Equal("2BYJ6YNYXYCX8GTNMVW69YXNW2", New clsKey(stored).Key)
        ' A letter outside the 25 the format uses, and a number beyond its 120 bits, are refused.
        Assert.False(New clsKey("2BYJ6YNYXYCX8GTNMVW69YXNWA").IsValid)
        Assert.False(New clsKey(New String("Z"c, 26)).IsValid)
    End Sub

End Class
