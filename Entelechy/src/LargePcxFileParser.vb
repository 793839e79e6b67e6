' The project's own parser for the large product icons (modIconHandler.SaveLargePCX), written new:
' the same 8-bit paletted PCX sheet as PcxFileParser reads, cut into 64x38 cells (the size of the
' large WAR3 icons SaveBLP makes), left to right, top to bottom.
Public Class LargePcxFileParser
    Inherits PcxFileParser

    Public Sub New(ByVal FileName As String)
        MyBase.New(FileName, 64, 38)
    End Sub

End Class
