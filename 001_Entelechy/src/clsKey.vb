''' <summary>
''' A product (CD) key: its text and the values the log-on hashes (product, public and private value; 26-character
''' keys carry a 10-byte private value).
''' </summary>
Public Class clsKey

    Public Product As UInt32
    Public PublicVal As UInt32
    Public PrivateVal As UInt32
    Public PrivateVal26 As Byte()
    Public IsValid As Boolean
    Public Key As String = String.Empty

    ''' <summary>Decodes key text (dashes and spaces allowed).</summary>
    Public Sub New(ByVal KeyText As String)
        Key = CDLegal(KeyText)
        If Key.Length = 16 Then
            Dim p, pub, priv As UInt32
            ProductKeyCodec.Decode16DigitKey(Key, p, pub, priv)
            If p <> 0 Then
                Product = p : PublicVal = pub : PrivateVal = priv
                IsValid = True
            End If
        End If
    End Sub

    ''' <summary>Rebuilds the key text from stored values.</summary>
    Public Sub New(ByVal Values As BnetClient.ProductKey)
        Product = Values.ProductVal
        PublicVal = Values.PublicVal
        PrivateVal = Values.PrivateVal
        PrivateVal26 = Values.PrivateVal26
        If Product <> 0 AndAlso PrivateVal26 Is Nothing Then
            Key = ProductKeyCodec.Encode16DigitKey(Product, PublicVal, PrivateVal)
            IsValid = True
        End If
    End Sub

End Class
