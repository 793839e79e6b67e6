''' <summary>
''' Dialog for choosing a promotion piece. The constructor stores the side, both tile colours and an
''' icon size, and these must be set before Load runs. Load shows that side's queen, bishop, rook
''' and knight on alternating tile backgrounds. Each click closes the form with its own
''' DialogResult: queen Yes, bishop Abort, rook Retry, knight Ignore, cancel Cancel. Piece images
''' come from icons embedded in ChessPieces.dll in the startup folder.
''' </summary>
Public Class frmPromote
    Dim bWhite As Boolean
    Dim cWhite As Color
    Dim cBlack As Color
    ''' <summary>
    ''' Inserted verbatim into the resource name, so a size of 32 selects names such as
    ''' ChessPieces.I32_W_Queen.ico.
    ''' </summary>
    Dim bSize As Byte

    Public Sub New(ByVal IsWhite As Boolean, ByVal BlackTiles As Color, ByVal WhiteTiles As Color, ByVal Size As Byte)
        InitializeComponent()
        bWhite = IsWhite
        cBlack = BlackTiles
        cWhite = WhiteTiles
        bSize = Size
    End Sub

    Private Sub frmPromote_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' White's queen and knight sit on the white tile colour and bishop and rook on the black
        ' one; Black's side swaps these.
        If bWhite Then
            pctQueen.Image = GetPieceBmp(Color.White, clsChess.PieceType.Queen)
            pctQueen.BackColor = cWhite
            pctBishop.Image = GetPieceBmp(Color.White, clsChess.PieceType.Bishop)
            pctBishop.BackColor = cBlack
            pctRook.Image = GetPieceBmp(Color.White, clsChess.PieceType.Rook)
            pctRook.BackColor = cBlack
            pctKnight.Image = GetPieceBmp(Color.White, clsChess.PieceType.Knight)
            pctKnight.BackColor = cWhite
        Else
            pctQueen.Image = GetPieceBmp(Color.Black, clsChess.PieceType.Queen)
            pctQueen.BackColor = cBlack
            pctBishop.Image = GetPieceBmp(Color.Black, clsChess.PieceType.Bishop)
            pctBishop.BackColor = cWhite
            pctRook.Image = GetPieceBmp(Color.Black, clsChess.PieceType.Rook)
            pctRook.BackColor = cWhite
            pctKnight.Image = GetPieceBmp(Color.Black, clsChess.PieceType.Knight)
            pctKnight.BackColor = cBlack
        End If
    End Sub

    Private Sub pctQueen_Click(sender As System.Object, e As System.EventArgs) Handles pctQueen.Click
        DialogResult = Windows.Forms.DialogResult.Yes
        Close()
    End Sub

    Private Sub pctBishop_Click(sender As System.Object, e As System.EventArgs) Handles pctBishop.Click
        DialogResult = Windows.Forms.DialogResult.Abort
        Close()
    End Sub

    Private Sub pctRook_Click(sender As System.Object, e As System.EventArgs) Handles pctRook.Click
        DialogResult = Windows.Forms.DialogResult.Retry
        Close()
    End Sub

    Private Sub pctKnight_Click(sender As System.Object, e As System.EventArgs) Handles pctKnight.Click
        DialogResult = Windows.Forms.DialogResult.Ignore
        Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As System.EventArgs) Handles cmdCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Function GetPieceIco(ByVal pColor As Color, ByVal pType As clsChess.PieceType) As Icon
        ' The assembly is loaded from the startup path on every call, once per piece shown.
        Dim Asm = Reflection.Assembly.LoadFile(IO.Path.Combine(Application.StartupPath, "ChessPieces.dll"))
        ' With size 32, Black and Rook, the name is ChessPieces.I32_B_Rook.ico; if no resource
        ' matches, the stream is Nothing and building the Icon fails.
        Using reqStreamPC As IO.Stream = Asm.GetManifestResourceStream("ChessPieces.I" & bSize & "_" & IIf(pColor = Color.White, "W", "B") & "_" & pType.ToString & ".ico")
            Return New Icon(reqStreamPC)
        End Using
    End Function

    Private Function GetPieceBmp(ByVal pColor As Color, ByVal pType As clsChess.PieceType) As Bitmap
        ' ToBitmap yields a separate Bitmap, so disposing the icon here leaves the returned image
        ' usable.
        Using ico As Icon = GetPieceIco(pColor, pType)
            Return ico.ToBitmap
        End Using
    End Function
End Class
