''' <summary>
''' Stores passwords as hex text: Encrypt runs the password's Latin-1 bytes through an RC4 transform
''' and renders them with TtoH, and Decrypt reverses this with HtoT and the same transform. Both
''' rebuild the cipher first, so each starts from the same keystream position.
''' </summary>
Public Class StoredPassword

    Private Shared crypter As RC4

    Private Shared Sub GenKey()
        crypter = Nothing

        ' The RC4 key is an HMAC-SHA256 of the fixed toHash block, keyed with the Guid reached
        ' through TypeId of the executing assembly's GuidAttribute.
        Dim pubKey As Byte() = CType(Attribute.GetCustomAttribute(Reflection.Assembly.GetExecutingAssembly(), GetType(System.Runtime.InteropServices.GuidAttribute)).TypeId.Guid, Guid).ToByteArray
        'Placeholder: set the application's key salt here
        Dim toHash As Byte() = New Byte() {&H0, &H0, &H0, &H0, _
                                           &H0, &H0, &H0, &H0, _
                                           &H0, &H0, &H0, &H0, _
                                           &H0, &H0, &H0, &H0}

        Dim hashi As Security.Cryptography.HMACSHA256 = New Security.Cryptography.HMACSHA256(pubKey)
        Dim tmpKey As Byte() = hashi.ComputeHash(toHash)

        crypter = New RC4(tmpKey)
    End Sub

    Public Shared Function Decrypt(ByVal PassCrypt As String) As String

        GenKey()
        ' Code page 28591 maps each character 0 to 255 to one byte, so hex pairs round-trip byte
        ' for byte.
        Dim ecsPassword As Byte() = System.Text.Encoding.GetEncoding(28591).GetBytes((NumericConversions.HtoT(PassCrypt)))
        crypter.Transform(ecsPassword, 0, ecsPassword.Length)
        Return System.Text.Encoding.GetEncoding(28591).GetString(ecsPassword)

    End Function

    Public Shared Function Encrypt(ByVal Password As String) As String

        GenKey()
        Dim ecsPassword As Byte() = System.Text.Encoding.GetEncoding(28591).GetBytes(Password)
        crypter.Transform(ecsPassword, 0, ecsPassword.Length)
        Return NumericConversions.TtoH(System.Text.Encoding.GetEncoding(28591).GetString(ecsPassword))

    End Function

End Class
