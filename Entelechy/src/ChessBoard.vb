''' <summary>
''' Presents a chess game on a grid of PictureBox squares in pnlBoard and drives it through a
''' clsChess object held in cChess, which is Nothing whenever no game is running. StartGame,
''' ResumeGame and FromString each create cChess, rename every square after the board coordinate it
''' shows for the player's side, redraw, enable the action buttons and set the turn label. Local
''' play takes two clicks, one to select a piece and one to move it, then raises MadeMove with the
''' move text; the opponent's text moves come back through OpponentMove. HandleMove clears cChess
''' once a move ends the game, and the Resign, Draw and Save buttons confirm with the user before
''' raising their events.
''' </summary>
Public Class ChessBoard

    'ChessBoard Colors
    Dim colorSelected As Color = Color.SandyBrown
    ''' <summary>
    ''' Background for squares the selected piece can reach, painted by the click handler from
    ''' GetPieceMoves.
    ''' </summary>
    Dim colorMoves As Color = Color.PeachPuff
    ''' <summary>
    ''' Background for the square of a king that isInCheck reports as in check during DrawBoard.
    ''' </summary>
    Dim colorCheck As Color = Color.Tomato

    ''' <summary>
    ''' Dark and light tile colours; DrawBoard picks colorBlack for squares whose Tag is 1 and
    ''' colorWhite for any other Tag.
    ''' </summary>
    Dim colorBlack As Color = Color.ForestGreen
    Dim colorWhite As Color = Color.Ivory

    'Use short Class Name
    Dim cChess As clsChess

    'Are we playing?
    Dim bMyTurn As Boolean
    ''' <summary>
    ''' Holds only Color.White or Color.Black, and every branch compares it with Color.White, so any
    ''' other colour behaves as Black.
    ''' </summary>
    Dim bMyColor As Color
    ''' <summary>
    ''' Pixel edge of one square, starting at 32; it also forms part of the piece icon resource
    ''' name, so only sizes that have icons in ChessPieces.dll show real pieces.
    ''' </summary>
    Dim bMySize As Byte
    ''' <summary>
    ''' Supplies the localized label and message strings used below, looked up by key.
    ''' </summary>
    Dim ResMan As New Resources.ResourceManager("Entelechy.frmChessBoard", Reflection.Assembly.GetExecutingAssembly())

#Region "Events"

    ''' <summary>
    ''' Raised only after a local move succeeds, carrying the same text that is written into
    ''' lblMove.
    ''' </summary>
    Public Event MadeMove(ByVal sender As Object, ByVal e As MoveArgs)
    ''' <summary>
    ''' Event data for MadeMove; sMove holds the move text as built in the click handler.
    ''' </summary>
    Class MoveArgs
        Inherits EventArgs
        Public sMove As String
        Sub New(ByVal Move As String)
            Me.sMove = Move
        End Sub
    End Class
    ''' <summary>
    ''' Raised when the user answers Yes to the new-game question after a locally made move ends the
    ''' game.
    ''' </summary>
    Public Event NewGame(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Resign, Draw and SaveAndQuit are raised only after the user confirms; none of them clears
    ''' cChess here, so the game stays active until the handler acts.
    ''' </summary>
    Public Event Resign(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Draw(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event SaveAndQuit(ByVal sender As Object, ByVal e As System.EventArgs)

#End Region

    'Current opponent
    Public sOpponent As String

    ''' <summary>
    ''' True from the moment a game is created until HandleMove ends it or ResumeGame fails to load.
    ''' </summary>
    ReadOnly Property IsPlaying() As Boolean
        Get
            Return Not cChess Is Nothing
        End Get
    End Property

    ReadOnly Property MyTurn() As Boolean
        Get
            Return bMyTurn
        End Get
    End Property

    ReadOnly Property MyColor() As Color
        Get
            Return bMyColor
        End Get
    End Property

    ''' <summary>
    ''' Being a Byte, the size is capped at 255; setting it redraws every square at the new size.
    ''' </summary>
    Property SquareSize() As Byte
        Get
            Return bMySize
        End Get
        Set(ByVal value As Byte)
            ' Worked example: the default 32 gives a board 256 pixels wide, so the middle column
            ' becomes 256 - 150 = 106 pixels.
            bMySize = value
            ' The board spans the three columns above the buttons, and Mono does not widen the auto-sized middle one
            ' for it: the middle column takes the board's width beyond the two fixed ones of 75.
            pnlChessControl.ColumnStyles(1) = New ColumnStyle(SizeType.Absolute, value * 8 - 150)
            ' Resizes every square and, with a game running, reloads the piece images at the new
            ' size.
            Call DrawBoard()
        End Set
    End Property

#Region "Initialize Controls"
    ''' <summary>
    ''' Tags each designer square from its design-time colour so DrawBoard can recolour it later
    ''' without knowing its position.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        bMySize = 32

        Dim ctlOBJ As Object
        For Each ctlOBJ In pnlBoard.Controls
            If ctlOBJ.GetType.Equals(GetType(PictureBox)) Then
                ' Squares whose BackColor is neither exactly Black nor White keep whatever Tag
                ' they had, and DrawBoard then paints them as light tiles.
                Select Case CType(ctlOBJ.BackColor, Color)

                    Case Drawing.Color.Black
                        ctlOBJ.Tag = 1
                End Select

                Select Case CType(ctlOBJ.BackColor, Color)

                    Case Drawing.Color.White
                        ctlOBJ.Tag = 0
                End Select

                ' Squares are sized here to the default 32, matching bMySize.
                ctlOBJ.Size = New System.Drawing.Size(bMySize, bMySize)
            End If
        Next

        'Blank text (original values are used in testing)
        lblMove.Text = String.Empty
        lblTurn.Text = String.Empty
    End Sub

#End Region

#Region "Draw Board"

    ''' <summary>
    ''' Only stores the colours; the board shows them at the next DrawBoard, which runs after the
    ''' next move, click or size change.
    ''' </summary>
    Public Sub setColors(ByVal BlackTiles As Color, ByVal WhiteTiles As Color, ByVal Selected As Color, ByVal Moves As Color, ByVal Check As Color)
        'Set the colors
        colorSelected = Selected
        colorMoves = Moves
        colorCheck = Check

        colorBlack = BlackTiles
        colorWhite = WhiteTiles

        ' A running game also receives the new tile colours; the next game receives them in
        ' StartGame, ResumeGame or FromString.
        If Not cChess Is Nothing Then
            cChess.cWhiteTiles = WhiteTiles
            cChess.cBlackTiles = BlackTiles
        End If
    End Sub

    ''' <summary>
    ''' Loads ChessPieces.dll from the startup folder on every call and looks for an icon named from
    ''' size, colour and piece. For example, size 32, white and Queen give
    ''' "ChessPieces.I32_W_Queen.ico"; any colour other than White gives "B". A missing resource
    ''' yields the disconnect icon instead.
    ''' </summary>
    Private Function GetPieceIco(ByVal pColor As Color, ByVal pType As clsChess.PieceType) As Icon
        'Draw Icon from DLL
        Dim objResources As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(IO.Path.Combine(Application.StartupPath, "ChessPieces.dll"))
        Dim pieceres As System.IO.Stream = objResources.GetManifestResourceStream("ChessPieces." & "I" & bMySize & "_" & IIf(pColor = Color.White, "W", "B") & "_" & pType.ToString & ".ico")
        If pieceres IsNot Nothing Then
            GetPieceIco = New Icon(pieceres)
        Else
            GetPieceIco = My.Resources.disconnect
        End If
    End Function

    ''' <summary>
    ''' Builds a cursor from the same icon resource as GetPieceIco. It returns the shared
    ''' Cursors.Default when the resource is missing, and the click handler therefore never disposes
    ''' that one.
    ''' </summary>
    Private Function GetPieceCur(ByVal pColor As Color, ByVal pType As clsChess.PieceType) As Cursor
        'Draw Icon from DLL
        Dim objResources As System.Reflection.Assembly = System.Reflection.Assembly.LoadFile(IO.Path.Combine(Application.StartupPath, "ChessPieces.dll"))
        Dim pieceresCur As System.IO.Stream = objResources.GetManifestResourceStream("ChessPieces." & "I" & bMySize & "_" & IIf(pColor = Color.White, "W", "B") & "_" & pType.ToString & ".ico")
        ' The stream is disposed once the Cursor has been constructed from it.
        If pieceresCur Is Nothing Then Return Cursors.Default
        Using pieceresCur
            Return New Cursor(pieceresCur)
        End Using
    End Function

    ''' <summary>
    ''' Repaints all 64 squares from cChess, or, with no game, only resizes them and sets them to
    ''' stretch their images. Layout is suspended so the squares change size without a relayout
    ''' after each one.
    ''' </summary>
    Private Sub DrawBoard()
        pnlBoard.SuspendLayout()
        'Game started
        If Not cChess Is Nothing Then

            'Redraw Pieces + Turn
            For x As Integer = 1 To 8
                For y As Integer = 1 To 8

                    'Get Square
                    Dim pPos As New clsChess.PiecePos(x, y)
                    ' Looks the square up by name, so the squares must already have been renamed
                    ' by StartGame, ResumeGame or FromString; if no square has that name, indexing
                    ' the empty result throws.
                    Dim pct As PictureBox = pnlBoard.Controls.Find("pct" & pPos.ToString, False)(0)
                    pct.Size = New Size(bMySize, bMySize)
                    Dim cTemp As clsChess.BoardData
                    Dim ty As clsChess.PieceType = cChess.GetPieceType(pPos, cTemp)
                    Dim col As Color = cChess.GetPieceColor(pPos, cTemp)

                    'Empty?
                    If ty = clsChess.PieceType.Nothing Then
                        ' The old image is disposed only after it has been detached, so the
                        ' PictureBox never keeps a disposed bitmap.
                        Dim oldImg As Image = pct.Image
                        pct.Image = Nothing
                        If oldImg IsNot Nothing Then oldImg.Dispose()
                        pct.SizeMode = PictureBoxSizeMode.Normal
                        pct.BackColor = IIf(pct.Tag = 1, colorBlack, colorWhite)
                        Call ttPiece.SetToolTip(pct, String.Empty)
                    Else
                        'Get Image & Set to Cell
                        Dim oldImg As Image = pct.Image
                        ' The icon is disposed after ToBitmap copies it; the bitmap stays on the
                        ' square until the next redraw replaces and disposes it.
                        Using ico As Icon = GetPieceIco(col, ty)
                            pct.Image = ico.ToBitmap
                        End Using
                        If oldImg IsNot Nothing Then oldImg.Dispose()
                        pct.SizeMode = PictureBoxSizeMode.Normal
                        Call ttPiece.SetToolTip(pct, ty.ToString)

                        'is it a King in Check?
                        If ty = clsChess.PieceType.King Then
                            ' The check colour depends only on the king's own side, so either king
                            ' can be highlighted on any redraw.
                            If cChess.isInCheck(col = Color.White, cTemp, True) Then
                                pct.BackColor = colorCheck
                            Else
                                pct.BackColor = IIf(pct.Tag = 1, colorBlack, colorWhite)
                            End If
                        Else
                            'Draw Color
                            pct.BackColor = IIf(pct.Tag = 1, colorBlack, colorWhite)
                        End If
                    End If
                    ' Overrides the Normal mode set above, so every square in a game centres its
                    ' image whatever the square size.
                    pct.SizeMode = PictureBoxSizeMode.CenterImage 'no need to resize
                Next
            Next

        Else

            Dim ctlOBJ As Object
            For Each ctlOBJ In pnlBoard.Controls
                If ctlOBJ.GetType() = GetType(PictureBox) Then
                    ctlOBJ.Size = New System.Drawing.Size(bMySize, bMySize)
                    ctlOBJ.SizeMode = PictureBoxSizeMode.StretchImage
                End If
            Next
        End If
        ' Layout is resumed on both paths, so the squares are laid out once with their new sizes.
        pnlBoard.ResumeLayout(True)
    End Sub

#End Region

#Region "Start Game"
    ''' <summary>
    ''' Starts a fresh game with the local player on the given side. White moves first, so the
    ''' player has the turn exactly when playing White.
    ''' </summary>
    Public Sub StartGame(ByVal asWhite As Boolean)

        'Set All Rows/Columns as expected
        If Not asWhite Then
            'We are playing as Black
            For Each ctlOBJ As Object In pnlBoard.Controls
                If ctlOBJ.GetType.Equals(GetType(PictureBox)) Then
                    Dim ctlPic As PictureBox = ctlOBJ
                    ' The board is turned by renaming, not by moving controls. Grid row 0 maps to
                    ' 1 when playing Black and to 8 - 0 = 8 when playing White; Black's columns run
                    ' H to A. The names come from grid position, so repeating this across games is
                    ' stable.
                    ctlPic.Name = "pct" & New clsChess.PiecePos(pnlBoard.GetRow(ctlPic) + 1, 8 - pnlBoard.GetColumn(ctlPic)).ToString
                End If
            Next
        Else
            'We are playing as White
            For Each ctlOBJ As Object In pnlBoard.Controls
                If ctlOBJ.GetType.Equals(GetType(PictureBox)) Then
                    Dim ctlPic As PictureBox = ctlOBJ
                    ' Worked example for White: the bottom-left cell, grid row 7 column 0, becomes
                    ' PiecePos(8 - 7, 0 + 1) = PiecePos(1, 1).
                    ctlPic.Name = "pct" & New clsChess.PiecePos(8 - pnlBoard.GetRow(ctlPic), pnlBoard.GetColumn(ctlPic) + 1).ToString
                End If
            Next
        End If

        'Initiate board (this also removes any previous game data)
        cChess = New clsChess
        ' Tile colours are handed to the new game object, because cChess is replaced and setColors
        ' only reached the earlier one.
        cChess.cBlackTiles = colorBlack
        cChess.cWhiteTiles = colorWhite

        'Redraw Pieces + Turn
        Call DrawBoard()

        'Enable Action Buttons
        cmdDraw.Enabled = True
        cmdResign.Enabled = True
        cmdSave.Enabled = True

        'Is it my turn?
        bMyColor = IIf(asWhite, Color.White, Color.Black)
        ' Relies on White moving first, so the turn equals the side chosen.
        bMyTurn = asWhite
        If bMyTurn Then
            lblTurn.Text = ResMan.GetString("lblTurn.Yours")
        Else
            ' When it is not the player's turn, the label names the opponent's side.
            If bMyColor = Color.White Then
                lblTurn.Text = ResMan.GetString("lblTurn.Black")
            Else
                lblTurn.Text = ResMan.GetString("lblTurn.White")
            End If
        End If

        'Blank text (original values are only used for testing)
        lblMove.Text = String.Empty
    End Sub

    ''' <summary>
    ''' Loads the game saved for sOpponent, so sOpponent must be set first. The file path is the one
    ''' cmdSave_Click writes, built with Functions.ValidFile. bWhite and bMyTurn are read back after
    ''' LoadGame returns.
    ''' </summary>
    Public Sub ResumeGame()
        'Initiate board (this also removes any previous game data)
        cChess = New clsChess

        'Load Game
        Dim bWhite As Boolean
        ' A failed load shows an error, deletes the unreadable file and leaves no game running, so
        ' IsPlaying is False afterwards.
        If Not cChess.LoadGame(AppStore & "\Chess\" & Functions.ValidFile(sOpponent) & ".chs", bWhite, bMyTurn) Then
            Using mFrame As New MessageFrame
                mFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_CORRUPTSAVE"), sOpponent), MsgBoxStyle.Critical, ResMan.GetString("MSG_CORRUPTSAVE_TITLE"), Nothing, Nothing, Nothing)
            End Using
            My.Computer.FileSystem.DeleteFile(AppStore & "\Chess\" & Functions.ValidFile(sOpponent) & ".chs")
            cChess = Nothing
            Exit Sub
        End If

        'Set All Rows/Columns as expected
        If Not bWhite Then
            'We are playing as Black
            For Each ctlOBJ As Object In pnlBoard.Controls
                If ctlOBJ.GetType.Equals(GetType(PictureBox)) Then
                    Dim ctlPic As PictureBox = ctlOBJ
                    ' Same renaming as in StartGame, chosen here by the side stored in the save.
                    ctlPic.Name = "pct" & New clsChess.PiecePos(pnlBoard.GetRow(ctlPic) + 1, 8 - pnlBoard.GetColumn(ctlPic)).ToString
                End If
            Next
        Else
            'We are playing as White
            For Each ctlOBJ As Object In pnlBoard.Controls
                If ctlOBJ.GetType.Equals(GetType(PictureBox)) Then
                    Dim ctlPic As PictureBox = ctlOBJ
                    ctlPic.Name = "pct" & New clsChess.PiecePos(8 - pnlBoard.GetRow(ctlPic), pnlBoard.GetColumn(ctlPic) + 1).ToString
                End If
            Next
        End If
        ' Tile colours go to the game object after loading, while the squares are set up.
        cChess.cBlackTiles = colorBlack
        cChess.cWhiteTiles = colorWhite

        'Redraw Pieces
        Call DrawBoard()

        'Enable Action Buttons
        cmdDraw.Enabled = True
        cmdResign.Enabled = True
        cmdSave.Enabled = True

        'Set Color
        bMyColor = IIf(bWhite, Color.White, Color.Black)
        If bMyTurn Then
            lblTurn.Text = ResMan.GetString("lblTurn.Yours")
        Else
            If bMyColor = Color.White Then
                lblTurn.Text = ResMan.GetString("lblTurn.Black")
            Else
                lblTurn.Text = ResMan.GetString("lblTurn.White")
            End If
        End If

        'Blank text (original values are only used for testing)
        lblMove.Text = String.Empty

        ' The save file is deleted even after a successful load, so a saved game can be resumed
        ' only once unless it is saved again.
        My.Computer.FileSystem.DeleteFile(AppStore & "\Chess\" & Functions.ValidFile(sOpponent) & ".chs")
    End Sub

    ''' <summary>
    ''' Rebuilds a game from text that states the player's side and turn in fixed English sentences,
    ''' which are matched case-sensitively.
    ''' </summary>
    Public Sub FromString(ByVal BoardData As String)
        'Initiate board (this also removes any previous game data)
        cChess = New clsChess

        'Are we white?
        Dim bWhite As Boolean
        ' The side comes only from the literal sentence; any text without it sets up the player as
        ' Black.
        bWhite = BoardData.Contains("You are White.")

        'Is it my turn?
        bMyTurn = BoardData.Contains("It is your turn.")

        'Trim Data
        BoardData = BoardData.Substring(0, BoardData.Length - 16)

        'Set String
        If String.IsNullOrEmpty(BoardData) Then
            ' An empty remainder ends the call here, after cChess has been replaced and bMyTurn
            ' set, with no renaming, redraw or label change.
            Exit Sub
        End If
        ' The board is filled before the squares are renamed and drawn, so DrawBoard sees the
        ' loaded pieces.
        cChess.StringToBoard(BoardData)

        'Set All Rows/Columns as expected
        If Not bWhite Then
            'We are playing as Black
            For Each ctlOBJ As Object In pnlBoard.Controls
                If ctlOBJ.GetType.Equals(GetType(PictureBox)) Then
                    Dim ctlPic As PictureBox = ctlOBJ
                    ctlPic.Name = "pct" & New clsChess.PiecePos(pnlBoard.GetRow(ctlPic) + 1, 8 - pnlBoard.GetColumn(ctlPic)).ToString
                End If
            Next
        Else
            'We are playing as White
            For Each ctlOBJ As Object In pnlBoard.Controls
                If ctlOBJ.GetType.Equals(GetType(PictureBox)) Then
                    Dim ctlPic As PictureBox = ctlOBJ
                    ctlPic.Name = "pct" & New clsChess.PiecePos(8 - pnlBoard.GetRow(ctlPic), pnlBoard.GetColumn(ctlPic) + 1).ToString
                End If
            Next
        End If
        cChess.cBlackTiles = colorBlack
        cChess.cWhiteTiles = colorWhite

        'Redraw Pieces
        Call DrawBoard()

        'Enable Action Buttons
        cmdDraw.Enabled = True
        cmdResign.Enabled = True
        cmdSave.Enabled = True

        'Set Color
        bMyColor = IIf(bWhite, Color.White, Color.Black)
        If bMyTurn Then
            lblTurn.Text = ResMan.GetString("lblTurn.Yours")
        Else
            If bMyColor = Color.White Then
                lblTurn.Text = ResMan.GetString("lblTurn.Black")
            Else
                lblTurn.Text = ResMan.GetString("lblTurn.White")
            End If
        End If

        'Blank text (original values are only used for testing)
        lblMove.Text = String.Empty
    End Sub

#End Region

    ''' <summary>
    ''' Applies the opponent's move. It returns True and hands the turn back only when MovePiece
    ''' reports a move. On False, bMyTurn is left unchanged; with no game running it is False.
    ''' </summary>
    Public Function OpponentMove(ByVal Move As String) As Boolean
        ' With no game, the move is rejected at once.
        If cChess Is Nothing Then Return False
        'Initiate Variables
        Dim ptype As clsChess.PieceType = clsChess.PieceType.Nothing
        ' Positions that none of the patterns below match stay default-constructed, and MovePiece
        ' receives them as they are.
        Dim pttPos As New clsChess.PiecePos
        Dim ptPos As New clsChess.PiecePos

        'Evaluate Move
        If Move.StartsWith("0-0-0") Or Move.ToUpper.StartsWith("O-O-O") Or Move.ToUpper.StartsWith("0-0L") Or Move.ToUpper.StartsWith("O-OL") Then
            If bMyColor = Color.White Then
                pttPos = New clsChess.PiecePos("E8")
                ptPos = New clsChess.PiecePos("C8")
            Else
                pttPos = New clsChess.PiecePos("E1")
                ptPos = New clsChess.PiecePos("C1")
            End If
        ElseIf Move.StartsWith("0-0") Or Move.ToUpper.StartsWith("O-O") Or Move.ToUpper.StartsWith("0-0R") Or Move.ToUpper.StartsWith("O-O-R") Then
            If bMyColor = Color.White Then
                pttPos = New clsChess.PiecePos("E8")
                ptPos = New clsChess.PiecePos("G8")
            Else
                pttPos = New clsChess.PiecePos("E1")
                ptPos = New clsChess.PiecePos("G1")
            End If
        ElseIf Move.Length > 1 Then
            'Normal or Capture Movement
            If IsNumeric(Move.Chars(1)) Then

                'Initiate Move Positions
                pttPos = New clsChess.PiecePos(Move.Substring(0, 2))
                ptPos = New clsChess.PiecePos(Move.Substring(3, 2))

                'Strip additional variables
                While Move.EndsWith(":") Or Move.ToUpper.EndsWith("X") Or Move.EndsWith("+") Or Move.EndsWith("#") Or Move.EndsWith("?") Or Move.EndsWith("!")
                    ' Trailing marks are removed one by one, so "e7xe8q+" becomes "e7xe8q" and its
                    ' last letter then names the promotion piece.
                    Move = Move.Substring(0, Move.Length - 1)
                End While

                'Check for Promotion
                If Move.ToUpper.EndsWith("Q") Then
                    ptype = clsChess.PieceType.Queen
                ElseIf Move.ToUpper.EndsWith("B") Then
                    ptype = clsChess.PieceType.Bishop
                ElseIf Move.ToUpper.EndsWith("N") Then
                    ptype = clsChess.PieceType.Knight
                ElseIf Move.ToUpper.EndsWith("R") Then
                    ptype = clsChess.PieceType.Rook
                End If
            ElseIf IsNumeric(Move.Chars(2)) Then
                'Special Normal or Capture Movement

                'Initiate Move Positions
                pttPos = New clsChess.PiecePos(Move.Substring(1, 2))
                ptPos = New clsChess.PiecePos(Move.Substring(4, 2))
            End If
        End If

        'Do we have it solved? (pass it to board so the proper action is taken)
        Dim moveRet As clsChess.MoveTypes = cChess.MovePiece(pttPos, ptPos, False, bMyColor, Nothing, ptype, bMySize)

        'Redraw Pieces + Turn
        Call DrawBoard()

        ' Only the coordinate form had its trailing marks stripped; other forms appear in lblMove
        ' exactly as received.
        lblMove.Text = Move

        'If moved, say so
        If moveRet And clsChess.MoveTypes.Move Then
            lblTurn.Text = ResMan.GetString("lblTurn.Yours")
            ' False suppresses the new-game question; a game-ending move only shows the draw or
            ' checkmate message and clears cChess.
            Call HandleMove(moveRet, False)
            ' The turn passes to the player even when HandleMove has just ended the game, but
            ' clicks then stop at the missing game.
            bMyTurn = True
            Return True
        Else
            'Don't think he did
            Return False
        End If
    End Function

#Region "Moving Pieces"
    'Used to Select & Move Pieces
    Dim bMoving As Boolean
    ''' <summary>
    ''' Square of the piece picked by the first click; set together with bMoving and cleared after
    ''' the second click.
    ''' </summary>
    Dim selPiece As clsChess.PiecePos
    ''' <summary>
    ''' Cursor showing the lifted piece; it is disposed on the second click unless it is the shared
    ''' default cursor.
    ''' </summary>
    Dim curPiece As Cursor

    ''' <summary>
    ''' Two-click move: the first click on one of the player's own pieces selects it, and the next
    ''' click on any square tries to move it there. Clicks are ignored with no game or when it is
    ''' not the player's turn.
    ''' </summary>
    Private Sub pctSquare_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pctE5.Click, pctE4.Click, pctE3.Click, pctE2.Click, pctE1.Click, pctE8.Click, pctE7.Click, pctE6.Click, pctD5.Click, pctD4.Click, pctD3.Click, pctD2.Click, pctD1.Click, pctD8.Click, pctD7.Click, pctD6.Click, pctC5.Click, pctC4.Click, pctC3.Click, pctC2.Click, pctC1.Click, pctC8.Click, pctC7.Click, pctC6.Click, pctB5.Click, pctB4.Click, pctB3.Click, pctB2.Click, pctB1.Click, pctB8.Click, pctB7.Click, pctB6.Click, pctA5.Click, pctA4.Click, pctA3.Click, pctA2.Click, pctA1.Click, pctA8.Click, pctA7.Click, pctA6.Click, pctF5.Click, pctF4.Click, pctF3.Click, pctF2.Click, pctF1.Click, pctF8.Click, pctF7.Click, pctF6.Click, pctH5.Click, pctH4.Click, pctH3.Click, pctH2.Click, pctH1.Click, pctH8.Click, pctH7.Click, pctH6.Click, pctG5.Click, pctG4.Click, pctG3.Click, pctG2.Click, pctG1.Click, pctG8.Click, pctG7.Click, pctG6.Click

        'No game right now?
        If cChess Is Nothing Then Exit Sub

        'Not your turn?
        If Not bMyTurn Then Exit Sub

        'Your turn, did you select a valid move?
        Dim pSel As PictureBox = sender
        ' The square's name after "pct" is its board coordinate, as assigned when the game was set
        ' up, so this depends on that renaming.
        Dim pPos As New clsChess.PiecePos(pSel.Name.Substring(3))

        If bMoving Then
            Cursor = Cursors.Default
            If curPiece IsNot Nothing AndAlso curPiece IsNot Cursors.Default Then curPiece.Dispose()
            curPiece = Nothing

            'Initiate Move Positions
            Dim pttPos As clsChess.PiecePos = selPiece
            ' The piece type is read before MovePiece, because afterwards the from square is empty
            ' and a promoted pawn would show its new type.
            Dim pType As clsChess.PieceType = cChess.GetPieceType(selPiece, Nothing)
            Dim moveRet As clsChess.MoveTypes = cChess.MovePiece(selPiece, pPos, True, bMyColor, Nothing, clsChess.PieceType.Nothing, bMySize)

            'Do we have it solved? (pass it to board so the proper action is taken)
            If moveRet And clsChess.MoveTypes.Move Then
                'Same Changes, but front-end should reflect the moves

                'Get Move
                Dim sMove As String = String.Empty
                ' The destination column tells the two castlings apart: a king landing on C
                ' castled queenside.
                If moveRet And clsChess.MoveTypes.Castle Then
                    If pPos.sCol.Equals("C"c) Then
                        sMove = "0-0-0"
                    Else
                        sMove = "0-0"
                    End If
                Else
                    Select Case pType
                        Case clsChess.PieceType.King
                            sMove = sMove & "K"
                        Case clsChess.PieceType.Queen
                            sMove = sMove & "Q"
                        Case clsChess.PieceType.Rook
                            sMove = sMove & "R"
                        Case clsChess.PieceType.Bishop
                            sMove = sMove & "B"
                        Case clsChess.PieceType.Knight
                            sMove = sMove & "N"
                        Case clsChess.PieceType.Pawn
                            sMove = sMove & ""
                    End Select
                    ' Worked example: a knight from G1 to F3 gives "Ng1 f3", and a pawn capture
                    ' from E4 to D5 gives "e4xd5". This is the layout OpponentMove parses, with
                    ' the separator at index 2 for pawns and index 3 for pieces.
                    sMove = sMove & pttPos.ToString.ToLower

                    If moveRet And clsChess.MoveTypes.Capture Then
                        sMove = sMove & "x"
                    Else
                        sMove = sMove & " "
                    End If

                    sMove = sMove & pPos.ToString.ToLower


                    If moveRet And clsChess.MoveTypes.Promote Then
                        ' The promotion letter comes from the piece now standing on the
                        ' destination square.
                        Select Case cChess.GetPieceType(pPos, Nothing)
                            Case clsChess.PieceType.Queen
                                sMove = sMove & "Q"
                            Case clsChess.PieceType.Rook
                                sMove = sMove & "R"
                            Case clsChess.PieceType.Bishop
                                sMove = sMove & "B"
                            Case clsChess.PieceType.Knight
                                sMove = sMove & "N"
                        End Select
                    End If

                    ' Checkmate is tested first, so a mating move gets "#" and never "+".
                    If moveRet And clsChess.MoveTypes.Checkmate Then
                        sMove = sMove & "#"
                    ElseIf moveRet And clsChess.MoveTypes.Check Then
                        sMove = sMove & "+"
                    End If
                End If

                'Send Event
                lblMove.Text = sMove
                ' The event fires before HandleMove, so listeners receive the move while cChess
                ' still holds the final position.
                RaiseEvent MadeMove(Me, New MoveArgs(sMove))

                ' The square lets go of the mouse first: the game-over question waits for its answer, and the
                ' next click must reach the question rather than this square.
                pSel.Capture = False
                'Handle Move
                Call HandleMove(moveRet, True)

                'Set turn to other & change togle symbol
                bMyTurn = False
                ' After a local move, the label names the opponent's side.
                If bMyColor = Color.White Then
                    lblTurn.Text = ResMan.GetString("lblTurn.Black")
                Else
                    lblTurn.Text = ResMan.GetString("lblTurn.White")
                End If
            Else
                'Invalid Move
                lblMove.Text = CStr(lblMove.Tag)
            End If

            ' Clearing the selection and redrawing on both paths removes the move highlights and
            ' puts back the piece image blanked at selection.
            bMoving = False
            selPiece = Nothing
            Call DrawBoard()
        Else
            'Get Pieces
            Dim ty As clsChess.PieceType = cChess.GetPieceType(pPos, Nothing)

            ' Empty squares and the opponent's pieces are ignored, so nothing is selected.
            If Not ty = clsChess.PieceType.Nothing And cChess.GetPieceColor(pPos, Nothing) = bMyColor Then
                'Set Move start
                lblMove.Tag = lblMove.Text

                ' Previews the move in lblMove with the same piece letters that the finished move
                ' text uses.
                Select Case ty
                    Case clsChess.PieceType.King
                        lblMove.Text = "K" + pPos.ToString.ToLower
                    Case clsChess.PieceType.Queen
                        lblMove.Text = "Q" + pPos.ToString.ToLower
                    Case clsChess.PieceType.Rook
                        lblMove.Text = "R" + pPos.ToString.ToLower
                    Case clsChess.PieceType.Bishop
                        lblMove.Text = "B" + pPos.ToString.ToLower
                    Case clsChess.PieceType.Knight
                        lblMove.Text = "N" + pPos.ToString.ToLower
                    Case clsChess.PieceType.Pawn
                        lblMove.Text = pPos.ToString.ToLower
                End Select

                'Set values
                selPiece = pPos
                bMoving = True
                pSel.BackColor = colorSelected

                'Get Moves
                Dim pMoves() As clsChess.PiecePos = cChess.GetPieceMoves(selPiece, Nothing)
                For Each mov As clsChess.PiecePos In pMoves
                    Dim pct As PictureBox = pnlBoard.Controls.Find("pct" & mov.ToString, False)(0)
                    pct.BackColor = colorMoves
                Next

                'Show moving piece
                Dim col As Color = cChess.GetPieceColor(pPos, Nothing)
                ' The piece image is removed from its square so that the piece appears to travel
                ' with the cursor.
                pSel.Image = Nothing
                curPiece = GetPieceCur(col, ty)
                Cursor = curPiece
            End If
        End If
    End Sub

#End Region

#Region "Handle Move"
    ''' <summary>
    ''' Ends the game on checkmate or draw and otherwise does nothing. NewPrompt True, used after a
    ''' local move, asks whether to start a new game. False, used after an opponent's move, only
    ''' shows the result.
    ''' </summary>
    Public Sub HandleMove(ByVal moveRet As clsChess.MoveTypes, ByVal NewPrompt As Boolean)
        ' And binds tighter than Or, so each flag is masked separately and either one ends the
        ' game.
        If moveRet And clsChess.MoveTypes.Checkmate Or moveRet And clsChess.MoveTypes.Draw Then
            'Game is over
            Call DrawBoard()
            cmdDraw.Enabled = False
            cmdResign.Enabled = False
            cmdSave.Enabled = False

            If NewPrompt Then
                Using mFrame As New MessageFrame
                    'Get Result + Send select event if necessary
                    If mFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_NEWGAME"), Nothing), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                        ' Both answers clear the game; only Yes raises NewGame for the handler to
                        ' start another.
                        cChess = Nothing
                        RaiseEvent NewGame(Me, New System.EventArgs)
                    Else
                        cChess = Nothing
                    End If
                End Using
            Else
                Using mFrame As New MessageFrame
                    If moveRet And clsChess.MoveTypes.Draw Then
                        mFrame.MsgBox(Me, ResMan.GetString("MSG_DRAW"), MsgBoxStyle.Information, Nothing, Nothing, Nothing, Nothing)
                    Else
                        mFrame.MsgBox(Me, ResMan.GetString("CHECKMATE"), MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
                    End If
                End Using

                ' After an opponent's move the game is cleared once the result message has been
                ' shown.
                cChess = Nothing
            End If
        End If
    End Sub
#End Region

#Region "Seperate Buttons"
    ''' <summary>
    ''' With a game running, asks the user to confirm and then raises Resign; without one, shows an
    ''' error and raises nothing.
    ''' </summary>
    Private Sub cmdResign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdResign.Click

        If Not cChess Is Nothing Then
            'Let user confirm
            Using mFrame As New MessageFrame
                If mFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_RESIGN"), sOpponent), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ResMan.GetString("MSG_RESIGN_TITLE"), Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                    RaiseEvent Resign(Me, New System.EventArgs)
                End If
            End Using
        Else
            'No game
            Using MFrame As New MessageFrame
                MFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_NO_RESIGN")), MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same confirm-then-raise pattern for offering a draw; the outcome is left to the Draw
    ''' handler.
    ''' </summary>
    Private Sub cmdDraw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDraw.Click
        If Not cChess Is Nothing Then
            'Let user confirm
            Using MFrame As New MessageFrame
                If MFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_DRAW_REQUEST"), sOpponent), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ResMan.GetString("MSG_DRAW_REQUEST_TITLE"), Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                    RaiseEvent Draw(Me, New System.EventArgs)
                End If
            End Using
        Else
            'No game
            Using MFrame As New MessageFrame
                MFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_NO_DRAW")), MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Writes the game to the per-opponent file that ResumeGame reads, creating the Chess folder
    ''' first, then raises SaveAndQuit. Declining the confirmation leaves everything unchanged.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        If Not cChess Is Nothing Then
            'Let the user confirm
            Using MFrame As New MessageFrame
                If MFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_SAVE"), sOpponent), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ResMan.GetString("MSG_SAVE_TITLE"), Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then

                    'Check folder
                    If Not My.Computer.FileSystem.DirectoryExists(AppStore & "\Chess\") Then
                        My.Computer.FileSystem.CreateDirectory(AppStore & "\Chess\")
                    End If

                    'Save Game
                    cChess.SaveGame(AppStore & "\Chess\" & Functions.ValidFile(sOpponent) & ".chs", bMyColor = Color.White, bMyTurn)

                    'Send event
                    RaiseEvent SaveAndQuit(Me, New System.EventArgs)
                End If
            End Using
        Else
            'No game
            Using MFrame As New MessageFrame
                MFrame.MsgBox(Me, Functions.ResString(ResMan.GetString("MSG_NO_SAVE")), MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
            Exit Sub
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Returns the board text from clsChess, or the fixed text "No Game" when no game is running.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Not cChess Is Nothing Then
            Return cChess.BoardToString
        Else
            Return "No Game"
        End If
    End Function
End Class
