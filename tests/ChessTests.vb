Imports Entelechy
Imports Pos = Entelechy.clsChess.PiecePos
Imports MT = Entelechy.clsChess.MoveTypes

''' <summary>
''' Chess over whispers. Two clients on the Battle.net stand-in play through their whispers, invited from the whisper
''' window's user menu, the boards on frmChessBoard; the rules themselves are in ChessRulesTests below.
''' </summary>
<Collection("Program")>
Public Class ChessTests
    Inherits StandInHost
    Implements IDisposable

    Private ReadOnly Answerer As New Timer With {.Interval = 50}
    ''' <summary>The messages of the boxes answered, in order, and of those that did not show whole.</summary>
    Private ReadOnly Asked As New List(Of String), Cut As New List(Of String)

    Public Sub New()
        MyBase.New(BnetClient.GameType.STAR, {"Starcraft.exe", "Storm.dll", "Battle.snp"}, "alice", "secret1", "bob", "secret2")
        EnsurePieces()
        Entelechy.My.MyProject.Forms.frmChessBoard = Nothing
        ' Every message box the chess code shows is answered Yes (or OK) as soon as it shows.
        ' A box already answered stays on its host while a box shown after it waits, so it is passed over.
        AddHandler Answerer.Tick, Sub()
                                      For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                          For Each b As Button In f.Controls.Find("cmdYes", True).Concat(f.Controls.Find("cmdOK", True)).OfType(Of Button)
                                              Dim box As Control = b
                                              Do Until TypeOf box Is GroupBox
                                                  box = box.Parent
                                              Loop
                                              If CInt(box.Tag) <> 0 Then Continue For
                                              Asked.Add(box.Controls.Find("lblMessage", True).First.Text)
                                              If Not Shown(b) Then Cut.Add(Asked.Last)
                                              Click(b)
                                              Exit Sub
                                          Next
                                      Next
                                  End Sub
        Answerer.Start()
    End Sub

    ''' <summary>Puts ChessPieces.dll (built beside the tests) beside the running host, where the program loads it.</summary>
    Friend Shared Sub EnsurePieces()
        Dim wanted As String = Path.Combine(Application.StartupPath, "ChessPieces.dll")
        If Not File.Exists(wanted) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ChessPieces.dll"), wanted)
    End Sub

    Private Sub Done() Implements IDisposable.Dispose
        Answerer.Dispose()
        Entelechy.My.MyProject.Forms.frmChessBoard = Nothing
        MyBase.Dispose()
    End Sub

    Private Function Online(c As BnetClient) As BnetClient
        c.BNCS_Connect()
        Assert.True(WaitFor(Function() c.IsOnline))
        Return c
    End Function

    ''' <summary>The board of the game against the opponent, or Nothing.</summary>
    Private Shared Function Board(opponent As String) As ChessBoard
        Return Entelechy.My.MyProject.Forms.frmChessBoard.tbsChess.TabPages.Cast(Of TabPage).Select(Function(p) CType(p.Controls(0), ChessBoard)).FirstOrDefault(Function(c) c.sOpponent = opponent)
    End Function

    ''' <summary>Whether the control shows whole: inside the client area of each of its parents.</summary>
    Private Shared Function Shown(c As Control) As Boolean
        Dim r As Rectangle = c.RectangleToScreen(c.ClientRectangle)
        Dim p As Control = c.Parent
        Do Until p Is Nothing
            If Not p.RectangleToScreen(p.ClientRectangle).Contains(r) Then Return False
            p = p.Parent
        Loop
        Return True
    End Function

    ''' <summary>Clicks the control as the mouse does (also where its tab is not the one shown).</summary>
    Private Shared Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    Private Shared Sub Click(b As ChessBoard, square As String)
        Click(b.pnlBoard.Controls.Find("pct" & square, False).Single)
    End Sub

    ''' <summary>Plays a move by two clicks on the mover's board and waits until it reaches the other board.</summary>
    Private Shared Sub Play(mover As ChessBoard, from As String, [to] As String, other As ChessBoard)
        Click(mover, from)
        Click(mover, [to])
        Assert.False(mover.MyTurn)
        Assert.True(WaitFor(Function() other.MyTurn))
    End Sub

    ' The invite from the whisper window's user menu, Fool's mate, the rematch with colours swapped, a draw agreed.
    <Fact>
    Public Sub InvitedFromTheMenuTheyPlayToMateThenARematchEndsInAnAgreedDraw()
        Dim a As BnetClient = NewClient("alice", "secret1")
        a.Config.Display.WhisWin = 1
        Online(a)
        Dim b As BnetClient = Online(NewClient("bob", "secret2"))
        b.SendMessage("/w alice hi")
        Assert.True(WaitFor(Function() a.pnlWhispers.Controls.OfType(Of WhisWin).Any))
        Dim win As WhisWin = a.pnlWhispers.Controls.OfType(Of WhisWin).First
        win.mnuUser.Tag = "bob"
        win.mnuChess.PerformClick()
        Assert.True(WaitFor(Function() Board("bob") IsNot Nothing AndAlso Board("alice") IsNot Nothing))
        Dim ab As ChessBoard = Board("bob"), bb As ChessBoard = Board("alice")
        Assert.True(Entelechy.My.MyProject.Forms.frmChessBoard.Visible)
        Assert.Equal(Color.White, ab.MyColor)
        Assert.Equal(Color.Black, bb.MyColor)
        Assert.Equal("pctA8", ab.pnlBoard.GetControlFromPosition(0, 0).Name)
        Assert.Equal("pctH1", bb.pnlBoard.GetControlFromPosition(0, 0).Name)
        Play(ab, "F2", "F3", bb)
        ' a move the board refuses leaves the turn with the opponent
        Dim turn As String = ab.lblTurn.Text
        b.SendMessage("/w alice e7 e4")
        Assert.True(WaitFor(Function() ab.lblMove.Text = "e7 e4"))
        Assert.Equal(turn, ab.lblTurn.Text)
        Play(bb, "E7", "E5", ab)
        Play(ab, "G2", "G4", bb)
        Click(bb, "D8")
        Click(bb, "H4")
        Assert.True(WaitFor(Function() ab.IsPlaying AndAlso ab.MyColor = Color.Black AndAlso bb.MyColor = Color.White))
        Assert.Equal({"alice invites you to a game of chess. Play?", "bob wants to play again. Start a new game?", "Checkmate!", "The game is over. Start a new game?"}, Asked.OrderBy(Function(t) t))
        Assert.True(bb.MyTurn)
        Click(bb.cmdDraw)
        Assert.True(WaitFor(Function() Not ab.IsPlaying AndAlso Not bb.IsPlaying))
        Assert.Equal({"Offer alice a draw?", "bob offers a draw. Accept it?", "The game is a draw."}, Asked.Skip(4).Take(3))
        Assert.True(WaitFor(Function() Asked.Count = 8))
    End Sub

    ' Every size the combo offers shows the whole board, corner to corner, and the buttons under it; at the smallest the
    ' rematch question shows whole.
    <Fact>
    Public Sub EveryBoardSizeShowsTheWholeBoardAndItsQuestions()
        Dim a As BnetClient = Online(NewClient("alice", "secret1"))
        Online(NewClient("bob", "secret2"))
        a.StartChess("bob")
        Assert.True(WaitFor(Function() Board("bob") IsNot Nothing))
        Dim f As frmChessBoard = Entelechy.My.MyProject.Forms.frmChessBoard
        Dim ab As ChessBoard = Board("bob")
        Assert.Equal(4, f.cmbSize.Items.Count)
        For i As Integer = f.cmbSize.Items.Count - 1 To 0 Step -1
            f.cmbSize.SelectedIndex = i
            Application.DoEvents()
            For Each c As Control In {ab.pnlBoard.Controls("pctA8"), ab.pnlBoard.Controls("pctH1"), ab.cmdSave, ab.cmdDraw, ab.cmdResign}
                Assert.True(Shown(c), c.Name & " at size " & f.cmbSize.Text)
            Next
        Next
        Assert.True(f.AskForRematch("bob"))
        Assert.Equal("bob wants to play again. Start a new game?", Asked.Last)
        Assert.Empty(Cut)
    End Sub

    ' A game saved as Black is resumed; whispers that are not moves stay chat; a resignation ends it on both sides.
    <Fact>
    Public Sub SavedAsBlackTheGameResumesAndEndsInResignation()
        Dim a As BnetClient = Online(NewClient("alice", "secret1"))
        Dim b As BnetClient = Online(NewClient("bob", "secret2"))
        a.StartChess("bob")
        Assert.True(WaitFor(Function() Board("bob") IsNot Nothing AndAlso Board("alice") IsNot Nothing))
        Dim ab As ChessBoard = Board("bob"), bb As ChessBoard = Board("alice")
        Play(ab, "E2", "E4", bb)
        a.SendMessage("/w bob gg")
        a.SendMessage("/w bob h7 h5")
        Assert.True(WaitFor(Function() ChatText(b.gChat).Contains("h7 h5")))
        Play(bb, "E7", "E5", ab)
        Click(bb.cmdSave)
        Dim saved As String = Path.Combine(AppStore, "Chess", "alice.chs")
        Assert.True(File.Exists(saved))
        Assert.True(WaitFor(Function() ChatText(a.gChat).Contains("saved for a later date")))
        Assert.Null(Board("alice"))
        b.StartChess("alice")
        bb = Board("alice")
        Assert.Equal(Color.Black, bb.MyColor)
        Assert.False(File.Exists(saved))
        Assert.True(WaitFor(Function() ab.ToString = bb.ToString AndAlso ab.MyTurn))
        Assert.Equal({"alice invites you to a game of chess. Play?", "Save the game against alice and close it?", "Resume the chess game saved against alice?"}, Asked)
        Play(ab, "G1", "F3", bb)
        Click(bb.cmdResign)
        Assert.True(WaitFor(Function() Board("bob") Is Nothing AndAlso Board("alice") Is Nothing))
        Assert.Equal("bob resigned. You win!", Asked.Last)
        Assert.Empty(a.sChessOpponents)
        Assert.Empty(b.sChessOpponents)
    End Sub

End Class

' The rules in clsChess and its board string.
<Collection("Program")>
Public Class ChessRulesTests

    Private Shared Function Setup(board As String) As clsChess
        Dim c As New clsChess
        c.StringToBoard(board)
        Return c
    End Function

    Private Shared Function Move(c As clsChess, from As String, [to] As String, white As Boolean, Optional promote As clsChess.PieceType = clsChess.PieceType.Nothing) As MT
        Return c.MovePiece(New Pos(from), New Pos([to]), True, If(white, Color.White, Color.Black), Nothing, promote)
    End Function

    <Fact>
    Public Sub RulesCheckMateStalemateCastlingEnPassantAndPromotion()
        Assert.Equal(MT.Move Or MT.Check, Move(Setup("WK:E1,BK:E8,WR:A1"), "A1", "A8", True))
        Assert.Equal(MT.Invalid, Move(Setup("WK:E1,BK:E8,BR:E5,WB:E2"), "E2", "D3", True))
        Dim c As clsChess
        Assert.Equal(MT.Move Or MT.Check Or MT.Checkmate, Move(Setup("WK:G6,BK:H8,WQ:A7"), "A7", "G7", True))
        Assert.Equal(MT.Move Or MT.Draw, Move(Setup("WK:F7,BK:H8,WQ:E6"), "E6", "G6", True))
        ' Castling: refused over an attacked square (F1), allowed when nothing attacks the king's path.
        Assert.Equal(MT.Invalid, Move(Setup("WK:E1u,WR:H1u,BK:E8,BB:A6"), "E1", "G1", True))
        c = Setup("WK:E1u,WR:H1u,BK:E8,BB:B8")
        Assert.Equal(MT.Move Or MT.Castle, Move(c, "E1", "G1", True))
        Assert.Equal(clsChess.PieceType.Rook, c.GetPieceType(New Pos("F1")))
        ' En passant removes the pawn that passed.
        c = Setup("WK:E1,BK:E8,Wp:E5,Bp:D7")
        Move(c, "D7", "D5", False)
        Assert.Equal(MT.Move Or MT.Capture, Move(c, "E5", "D6", True))
        Assert.Equal(clsChess.PieceType.Nothing, c.GetPieceType(New Pos("D5")))
        c = Setup("WK:E1,BK:A8,Wp:G7")
        Assert.Equal(MT.Move Or MT.Promote, Move(c, "G7", "G8", True, clsChess.PieceType.Knight))
        Assert.Equal(clsChess.PieceType.Knight, c.GetPieceType(New Pos("G8")))
        ' Cancel in the promotion dialog takes the move back.
        ChessTests.EnsurePieces()
        c = Setup("WK:E1,BK:A8,Wp:G7")
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub() Application.OpenForms.OfType(Of frmPromote).FirstOrDefault?.cmdCancel.PerformClick()
            t.Start()
            Assert.Equal(MT.Invalid, Move(c, "G7", "G8", True))
        End Using
        Assert.Equal(clsChess.PieceType.Pawn, c.GetPieceType(New Pos("G7")))
        ' A board passed in is the one moved on, though the game's own D4 is empty.
        Dim d As New clsChess.BoardData With {.ubWhite = New Pos("E1").ToBitBoard Or New Pos("D4").ToBitBoard, .ubBlack = New Pos("E8").ToBitBoard,
                                              .ubKing = New Pos("E1").ToBitBoard Or New Pos("E8").ToBitBoard, .ubRook = New Pos("D4").ToBitBoard}
        Assert.Equal(MT.Move, New clsChess().MovePiece(New Pos("D4"), New Pos("H4"), True, Color.White, d))
        Assert.Equal(clsChess.PieceType.Rook, c.GetPieceType(New Pos("H4"), d))
    End Sub

    <Fact>
    Public Sub BoardStringKeepsEachRooksCastlingRight()
        Dim c As clsChess = Setup("WK:E1u,BK:E8u,WR:A1u+H3")
        Assert.Equal("WK:E1u,BK:E8u,WR:A1u+H3", c.BoardToString)
        c = Setup(c.BoardToString)
        Assert.Equal(MT.Move Or MT.Castle, Move(c, "E1", "C1", True))
        Assert.Equal("WK:C1,BK:E8u,WR:D1+H3", c.BoardToString)
        Assert.Equal(New clsChess().BoardToString, Setup(New clsChess().BoardToString).BoardToString)
    End Sub

End Class
