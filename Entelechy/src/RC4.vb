''' <summary>
''' The RC4 stream cipher. Transform encrypts or decrypts bytes in place, going on with the key stream.
''' </summary>
Public Class RC4

    Private ReadOnly S(255) As Byte
    Private i As Integer
    Private j As Integer

    Public Sub New(ByVal Key As Byte())
        For n As Integer = 0 To 255
            S(n) = CByte(n)
        Next
        Dim k As Integer = 0
        For n As Integer = 0 To 255
            k = (k + S(n) + Key(n Mod Key.Length)) And 255
            Swap(n, k)
        Next
    End Sub

    Public Sub Transform(ByVal Data As Byte(), ByVal Offset As Integer, ByVal Count As Integer)
        For n As Integer = Offset To Offset + Count - 1
            i = (i + 1) And 255
            j = (j + S(i)) And 255
            Swap(i, j)
            Data(n) = Data(n) Xor S((CInt(S(i)) + S(j)) And 255)
        Next
    End Sub

    Private Sub Swap(ByVal a As Integer, ByVal b As Integer)
        Dim t As Byte = S(a)
        S(a) = S(b)
        S(b) = t
    End Sub

End Class
