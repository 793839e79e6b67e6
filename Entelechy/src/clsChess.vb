' Models a chess position as a set of 64-bit masks and applies moves to it for the rest of the
' program. Each square maps to one bit through PiecePos.ToBitBoard. The Field* functions turn a
' square and a board into a mask of reachable squares, KingThreats joins those masks for one
' colour, and isInCheck and leadsToCheck use that union to screen moves. MovePiece checks a move,
' updates the board through RemovePiece, ChangePiece and InsertPiece, and reports the outcome as
' MoveTypes flags. Most methods take an optional BoardData and fall back to the shared PieceData
' field when it is all zero, writing back only in that case. The board can also be turned into a
' text string or a binary save file and read back.
Imports System.IO
Public Class clsChess
#Region "Class Structures/Enums/..."
    ''' <summary>
    ''' Square coordinates with Row 1..8 and Col 1..8, where Col 1 is file A. The constructors
    ''' accept a letter, a number, a two-character name or a single-bit mask, and ToBitBoard maps
    ''' the square back to a bit.
    ''' </summary>
    Public Structure PiecePos
        Public Row As SByte
        Public Col As SByte
        Public Sub New(ByVal bRow As SByte, ByVal cCol As Char)
            Me.New()
            Row = bRow
            ' Upper-casing first lets 'e' and 'E' both give 5: Asc("E") is 69 and 69 - 64 = 5. A
            ' character outside A..H gives a column outside 1..8, and nothing here checks for it.
            Col = Asc(Char.ToUpper(cCol)) - 64
        End Sub
        Public Sub New(ByVal bRow As SByte, ByVal bCol As SByte)
            Me.New()
            Row = bRow
            Col = bCol
        End Sub
        Public Sub New(ByVal Position As String)
            ' The first character is the file letter and the second the rank digit, so "E2" gives
            ' Row 2, Col 5. Characters past the second are ignored, and a string shorter than two
            ' characters throws on Position(1).
            Me.New(Val(Position(1)), Position(0))
        End Sub
        ''' <summary>
        ''' Finds the index of the highest set bit by shifting right until the value is 1 or 0, then
        ''' inverts ToBitBoard's layout. For 2048 (bit 11) the loop runs 11 times, giving Row 11 \ 8
        ''' + 1 = 2 and Col 8 - 3 = 5, which is E2. A mask with several bits yields the square of
        ''' its highest bit, and 0 yields Row 1, Col 8.
        ''' </summary>
        Public Sub New(ByVal BitPos As ULong)
            Me.New()
            Dim Counter As ULong
            Do Until BitPos <= 1
                BitPos >>= 1
                Counter += 1UL
            Loop
            Row = (Counter \ 8) + 1
            Col = 8 - (Counter Mod 8)
        End Sub
        ''' <summary>
        ''' The bit index is (Row - 1) * 8 + (8 - Col). Row 1 therefore fills bits 0..7, with file H
        ''' at bit 0 and file A at bit 7, and each row up adds 8. E2 gives 8 + 3 = 11, so the result
        ''' is 1 &lt;&lt; 11 = 2048. Every shift direction used by the move functions depends on
        ''' this layout.
        ''' </summary>
        Public Function ToBitBoard() As ULong
            Dim BitPos As UInteger
            'Calculates which part of the BitBoard does represents the current position
            BitPos = (Row - 1) * 8
            BitPos += 8 - Col
            'Insert current Raw&Col into a BitBoard
            Return 1UL << CInt(BitPos)
        End Function
        ''' <summary>
        ''' Compares Row and Col through late binding. Any object for which that member lookup
        ''' throws ends in the Catch and compares unequal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                Return Row = obj.row And Col = obj.Col
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Inverse of the letter constructor: Col 5 gives Chr(69), which is "E".
        ''' </summary>
        Public Function sCol() As Char
            Return Chr(Col + 64)
        End Function
        ''' <summary>
        ''' Produces names like "E2", which PiecePos(String) reads back and BoardToString writes.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return sCol() & Row.ToString
        End Function
    End Structure
    ''' <summary>
    ''' One position held as parallel 64-bit masks. ubWhite and ubBlack say which colour stands on a
    ''' square, and one mask per piece type says what stands there. The move helpers keep a piece's
    ''' colour bit and type bit on the same square. The en passant masks hold the square a pawn
    ''' skipped on its last double step, and ubStart marks squares whose piece has not moved yet.
    ''' </summary>
    Public Structure BoardData
        Public ubBlack As ULong
        Public ubWhite As ULong
        ''' <summary>
        ''' MovePiece sets this to the square a black pawn skipped; white pawn captures test it.
        ''' </summary>
        Public BlackEnPassant As ULong 'EnPassant - can be captured en passant
        ''' <summary>
        ''' MovePiece sets this to the square a white pawn skipped with a double step; black pawn
        ''' captures test it.
        ''' </summary>
        Public WhiteEnPassant As ULong
        Public ubPawn As ULong
        Public ubRook As ULong
        Public ubKnight As ULong
        Public ubBishop As ULong
        Public ubQueen As ULong
        Public ubKing As ULong
        ''' <summary>
        ''' ChangePiece and RemovePiece clear a square's bit and no move sets it again, so during
        ''' play a bit only survives on a square whose piece has stayed put.
        ''' </summary>
        Public ubStart As ULong 'pieces that haven't moved (for rochade)
        ''' <summary>
        ''' Compares field by field through late binding. An object on which any of these lookups
        ''' throws ends in the Catch and compares unequal.
        ''' </summary>
        Public Overrides Function Equals(obj As Object) As Boolean
            Try
                If Not (obj.ubBlack = ubBlack) Then Return False
                If Not (obj.ubWhite = ubWhite) Then Return False

                If Not (obj.BlackEnPassant = BlackEnPassant) Then Return False
                If Not (obj.WhiteEnPassant = WhiteEnPassant) Then Return False

                If Not (obj.ubPawn = ubPawn) Then Return False
                If Not (obj.ubRook = ubRook) Then Return False
                If Not (obj.ubKnight = ubKnight) Then Return False
                If Not (obj.ubBishop = ubBishop) Then Return False
                If Not (obj.ubQueen = ubQueen) Then Return False

                If Not (obj.ubKing = ubKing) Then Return False
                If Not (obj.ubStart = ubStart) Then Return False

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' True only when every mask is zero. The methods that take a BoardData treat such a value
        ''' as an omitted argument and substitute PieceData, so an all-zero board can never be
        ''' worked on through them.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            Return ubBlack = 0 And ubWhite = 0 And
                BlackEnPassant = 0 And WhiteEnPassant = 0 And
                ubPawn = 0 And ubRook = 0 And ubKnight = 0 And
                ubBishop = 0 And ubQueen = 0 And ubKing = 0 And
                ubStart = 0
        End Function
    End Structure
    ''' <summary>
    ''' Flags are combined with Or, so one result can read Move Or Capture Or Check. Invalid is zero
    ''' and therefore means no flag is set.
    ''' </summary>
    <Flags>
    Public Enum MoveTypes
        Invalid = 0
        Move = 1
        Castle = 2
        Promote = 4
        Capture = 8

        Check = 16
        Checkmate = 32

        Draw = 64
    End Enum
    ''' <summary>
    ''' GetPieceType returns Nothing (-1) for an empty square, and MovePiece reads Nothing in
    ''' PromoteTo as a request to ask the user.
    ''' </summary>
    Public Enum PieceType
        Pawn = 0
        Knight = 1
        Rook = 2
        Bishop = 3
        Queen = 4
        King = 5
        [Nothing] = -1
    End Enum
#End Region
    ''' <summary>
    ''' The live position. Methods called without a BoardData, or with an all-zero one, read this
    ''' field, and the ones that change the board write their result back to it.
    ''' </summary>
    Private PieceData As BoardData
    ''' <summary>
    ''' Builds the standard starting position. Each constant is a mask in ToBitBoard's layout. White
    ''' holds bits 0..15 (rows 1 and 2), black holds bits 48..63 (rows 7 and 8), and the pawn mask
    ''' is 0x00FF00000000FF00. The queen mask is 2^60 + 2^4, and ToBitBoard maps bits 60 and 4 to D8
    ''' and D1.
    ''' </summary>
    Public Sub New()
        'Piece data for whites
        PieceData.ubWhite = 65535 'this equals 2^0 + 2^1 + 2^2 + ... + 2^15
        'Piece data for black
        PieceData.ubBlack = 18446462598732840960UL 'this equals 2^48 + 2^49 + 2^50 + ... + 2^63
        'Pawn data of all pieces
        PieceData.ubPawn = 71776119061282560
        'Rook data of all pieces
        PieceData.ubRook = 9295429630892703873UL
        'Knight data of all pieces
        PieceData.ubKnight = 4755801206503243842
        'Bishop data of all pieces
        PieceData.ubBishop = 2594073385365405732
        'Queen data of all pieces
        PieceData.ubQueen = 1152921504606846992
        'King data of all pieces
        PieceData.ubKing = 576460752303423496
        'defines which pieces haven't moved yet
        'used for Rochade
        PieceData.ubStart = PieceData.ubRook Or PieceData.ubKing
        'Pieces that can be attacked en passant
        PieceData.BlackEnPassant = 0
        PieceData.WhiteEnPassant = 0
    End Sub

#Region "Current Move"
    ''' <summary>
    ''' Returns the empty squares a pawn can step to, without captures. Shifting by 8 moves one row:
    ''' for white, E2 (bit 11) gives E3 (bit 19) and, from row 2, also E4 (bit 27). The double step
    ''' is only added when the square in front is empty. The final mask then drops any occupied
    ''' target, so with E3 empty and E4 taken only E3 remains. The far rank returns 0 before any
    ''' shift.
    ''' </summary>
    Private Function FieldPawn_Move(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData) As ULong
        If isWhite Then
            'White Pawns can only Move "up"
            If fromPoint.Row = 8 Then Return 0
            'Set first possibility
            FieldPawn_Move = fromPoint.ToBitBoard << 8
            'Test for 'double pawn jump'
            If fromPoint.Row = 2 And ((((fromPoint.ToBitBoard << 8) And (bData.ubBlack Or bData.ubWhite)) = 0)) Then FieldPawn_Move = FieldPawn_Move Or (fromPoint.ToBitBoard << 16)
            'Remove blocked Squares
            FieldPawn_Move = FieldPawn_Move And Not (bData.ubBlack Or bData.ubWhite)
        Else
            'Black Pawns can only Move "down"
            If fromPoint.Row = 1 Then Return 0
            'Set first possibility
            FieldPawn_Move = fromPoint.ToBitBoard >> 8
            'Test for 'double pawn jump'
            If fromPoint.Row = 7 And ((((fromPoint.ToBitBoard >> 8) And (bData.ubBlack Or bData.ubWhite)) = 0)) Then FieldPawn_Move = FieldPawn_Move Or (fromPoint.ToBitBoard >> 16)
            'Remove blocked Squares
            FieldPawn_Move = FieldPawn_Move And Not (bData.ubBlack Or bData.ubWhite)
        End If
    End Function
    ''' <summary>
    ''' Returns the two diagonal squares in front of the pawn; the function name serves as the
    ''' result variable, which starts at 0. In this layout, a left shift by 7 is one row up and one
    ''' column right, and a shift by 9 is one row up and one column left. The Col guards stop pawns
    ''' on files H and A from wrapping. With checkForEnemy False every diagonal not held by a friend
    ''' counts, which is the threat map KingThreats needs. With True, only enemy squares and the
    ''' enemy's en passant square stay.
    ''' </summary>
    Private Function FieldPawn_Attack(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        If isWhite Then
            'White Pawns can only attack "up"
            If fromPoint.Row = 8 Then Return 0
            'Set first possibility
            If fromPoint.Col < 8 Then FieldPawn_Attack = FieldPawn_Attack Or fromPoint.ToBitBoard << 7
            ' From C4 (bit 29) the line above gives bit 36 (D5), and this line gives bit 38 (B5).
            If fromPoint.Col > 1 Then FieldPawn_Attack = FieldPawn_Attack Or fromPoint.ToBitBoard << 9
            'Remove all squares that are already taken
            FieldPawn_Attack = FieldPawn_Attack And Not bData.ubWhite
            'If it's an current attack, remove all squares without an enemy in it
            If checkForEnemy Then FieldPawn_Attack = FieldPawn_Attack And (bData.ubBlack Or bData.BlackEnPassant)
        Else
            'Black Pawns can only attack "down"
            If fromPoint.Row = 1 Then Return 0
            'Set first possibility
            If fromPoint.Col > 1 Then FieldPawn_Attack = FieldPawn_Attack Or fromPoint.ToBitBoard >> 7
            ' For black the shifts mirror: from C5 (bit 37), >> 7 gives bit 30 (B4) and >> 9 gives
            ' bit 28 (D4).
            If fromPoint.Col < 8 Then FieldPawn_Attack = FieldPawn_Attack Or fromPoint.ToBitBoard >> 9
            'Remove all squares that are already taken
            FieldPawn_Attack = FieldPawn_Attack And Not bData.ubBlack
            'If it's an current attack, remove all squares without an enemy in it
            If checkForEnemy Then FieldPawn_Attack = FieldPawn_Attack And (bData.ubWhite Or bData.WhiteEnPassant)
        End If
    End Function
    ''' <summary>
    ''' GetPieceMoves calls this with checkForEnemy True, so diagonals only appear when something
    ''' can be taken. KingThreats uses FieldPawn_Attack alone.
    ''' </summary>
    Private Function FieldPawn(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        Return FieldPawn_Move(fromPoint, isWhite, bData) Or FieldPawn_Attack(fromPoint, isWhite, bData, checkForEnemy)
    End Function
    ''' <summary>
    ''' Walks outward from the rook in each of the four directions and stops before the first
    ''' occupied square of either colour. The result therefore holds only empty squares; captures
    ''' come from FieldRook_Attack. "North" here means decreasing Row. From A1 on the starting board
    ''' every ray is blocked at once, so the result is 0. isWhite is not read.
    ''' </summary>
    Private Function FieldRook_Move(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData) As ULong
        'Remove current position from FieldRook
        'Add north
        If fromPoint.Row > 1 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Row - 1 To 1 Step -1
                ApPos = New PiecePos(i, fromPoint.Col)
                ' The And yields a ULong, and the If treats any nonzero result as True.
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldRook_Move = FieldRook_Move Or ApPos.ToBitBoard
            Next
        End If
        'Add south
        If fromPoint.Row < 8 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Row + 1 To 8
                ApPos = New PiecePos(i, fromPoint.Col)
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldRook_Move = FieldRook_Move Or ApPos.ToBitBoard
            Next
        End If
        'Add west
        If fromPoint.Col > 1 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Col - 1 To 1 Step -1
                ApPos = New PiecePos(fromPoint.Row, i)
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldRook_Move = FieldRook_Move Or ApPos.ToBitBoard
            Next
        End If
        'Add east
        If fromPoint.Col < 8 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Col + 1 To 8
                ApPos = New PiecePos(fromPoint.Row, i)
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldRook_Move = FieldRook_Move Or ApPos.ToBitBoard
            Next
        End If
        Return FieldRook_Move And Not fromPoint.ToBitBoard
    End Function
    ''' <summary>
    ''' Uses the same four rays, but a ray stops before a friendly piece and stops after adding the
    ''' first enemy piece. With checkForEnemy False the result is every square the rook controls,
    ''' empty or enemy-held, as KingThreats needs. With True the mask at the end keeps only the
    ''' enemy squares, which are the captures.
    ''' </summary>
    Private Function FieldRook_Attack(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        'Add north
        If fromPoint.Row > 1 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Row - 1 To 1 Step -1
                ApPos = New PiecePos(i, fromPoint.Col)
                ' The friendly test comes before the add and the enemy test after it. That order
                ' is what includes the enemy square and excludes the friendly one.
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldRook_Attack = FieldRook_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For
            Next
        End If
        'Add south
        If fromPoint.Row < 8 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Row + 1 To 8
                ApPos = New PiecePos(i, fromPoint.Col)
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldRook_Attack = FieldRook_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For

            Next
        End If
        'Add west
        If fromPoint.Col > 1 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Col - 1 To 1 Step -1
                ApPos = New PiecePos(fromPoint.Row, i)
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldRook_Attack = FieldRook_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For
            Next
        End If
        'Add east
        If fromPoint.Col < 8 Then
            Dim ApPos As PiecePos
            For i As Integer = fromPoint.Col + 1 To 8
                ApPos = New PiecePos(fromPoint.Row, i)
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldRook_Attack = FieldRook_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For
            Next
        End If
        If checkForEnemy Then
            If isWhite Then
                FieldRook_Attack = FieldRook_Attack And bData.ubBlack
            Else
                FieldRook_Attack = FieldRook_Attack And bData.ubWhite
            End If
        End If
        Return FieldRook_Attack And Not fromPoint.ToBitBoard
    End Function
    ''' <summary>
    ''' GetPieceMoves uses this union with checkForEnemy True; KingThreats uses it with False.
    ''' </summary>
    Private Function FieldRook(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        Return FieldRook_Move(fromPoint, isWhite, bData) Or FieldRook_Attack(fromPoint, isWhite, bData, checkForEnemy)
    End Function
    ''' <summary>
    ''' Adds all eight knight jumps as shifts of the knight's own bit and keeps the empty ones. In
    ''' this layout, &gt;&gt;17 is two rows down and one column right, &gt;&gt;15 is two down and
    ''' one left, &gt;&gt;10 is one down and two right, and &gt;&gt;6 is one down and two left. The
    ''' left shifts are the same jumps upward. Each Row and Col guard blocks a jump that would wrap
    ''' past file A or H or leave the board.
    ''' </summary>
    Private Function FieldKnight_Move(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData) As ULong
        'north 1, west 2
        If fromPoint.Col < 8 And fromPoint.Row > 2 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard >> 17
        'north 1, east 2
        If fromPoint.Col > 1 And fromPoint.Row > 2 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard >> 15
        'north 2, west 1
        If fromPoint.Col < 7 And fromPoint.Row > 1 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard >> 10
        'north 2, east 1
        If fromPoint.Col > 2 And fromPoint.Row > 1 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard >> 6
        'south 1, east 2
        If fromPoint.Col < 8 And fromPoint.Row < 7 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard << 15
        'south 1, west 2
        If fromPoint.Col > 1 And fromPoint.Row < 7 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard << 17
        'south 2, east 1
        If fromPoint.Col < 7 And fromPoint.Row < 8 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard << 6
        'south 2, west 1
        If fromPoint.Col > 2 And fromPoint.Row < 8 Then FieldKnight_Move = FieldKnight_Move Or fromPoint.ToBitBoard << 10
        ' From B1 (bit 6) only <<15 (C3), <<17 (A3) and <<6 (D2) pass their guards. On the
        ' starting board D2 is taken, so A3 and C3 remain.
        Return FieldKnight_Move And Not (bData.ubBlack Or bData.ubWhite)
    End Function
    ''' <summary>
    ''' Uses the same jumps, then removes friendly squares. With checkForEnemy it keeps only enemy
    ''' squares. Without it, empty squares stay as well, which gives the knight's share of
    ''' KingThreats.
    ''' </summary>
    Private Function FieldKnight_Attack(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        'north 1, west 2
        If fromPoint.Col < 8 And fromPoint.Row > 2 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard >> 17
        'north 1, east 2
        If fromPoint.Col > 1 And fromPoint.Row > 2 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard >> 15
        'north 2, west 1
        If fromPoint.Col < 7 And fromPoint.Row > 1 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard >> 10
        'north 2, east 1
        If fromPoint.Col > 2 And fromPoint.Row > 1 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard >> 6
        'south 1, east 2
        If fromPoint.Col < 8 And fromPoint.Row < 7 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard << 15
        'south 1, west 2
        If fromPoint.Col > 1 And fromPoint.Row < 7 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard << 17
        'south 2, east 1
        If fromPoint.Col < 7 And fromPoint.Row < 8 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard << 6
        'south 2, west 1
        If fromPoint.Col > 2 And fromPoint.Row < 8 Then FieldKnight_Attack = FieldKnight_Attack Or fromPoint.ToBitBoard << 10
        FieldKnight_Attack = FieldKnight_Attack And Not IIf(isWhite, bData.ubWhite, bData.ubBlack)
        If checkForEnemy Then FieldKnight_Attack = FieldKnight_Attack And IIf(isWhite, bData.ubBlack, bData.ubWhite)
    End Function
    Private Function FieldKnight(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        Return FieldKnight_Move(fromPoint, isWhite, bData) Or FieldKnight_Attack(fromPoint, isWhite, bData, checkForEnemy)
    End Function
    ''' <summary>
    ''' Walks the four diagonals until the first occupied square, as FieldRook_Move does for lines.
    ''' For each ray, max is one more than the number of squares before the edge, so the loop runs
    ''' max - 1 steps. From Row 3, Col 5, northwest has max = min(3, 5) = 3 and visits (2,4) and
    ''' (1,3). Northeast has max = min(3, 9 - 5) = 3 and visits (2,6) and (1,7). The Col &lt; 9 and
    ''' Row &lt; 9 guards hold for any square on the board, so the max calculation alone stops each
    ''' ray at the edge.
    ''' </summary>
    Private Function FieldBishop_Move(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData) As ULong
        'Add northwest
        If fromPoint.Row > 1 And fromPoint.Col > 1 Then
            Dim max As Integer = 2
            If fromPoint.Row > fromPoint.Col Then
                max = fromPoint.Col
            Else
                max = fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row - i, fromPoint.Col - i)
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldBishop_Move = FieldBishop_Move Or ApPos.ToBitBoard
            Next
        End If
        'Add northeast
        If fromPoint.Row > 1 And fromPoint.Col < 9 Then
            Dim max As Integer = 2
            If fromPoint.Row > 9 - fromPoint.Col Then
                max = 9 - fromPoint.Col
            Else
                max = fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row - i, fromPoint.Col + i)
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldBishop_Move = FieldBishop_Move Or ApPos.ToBitBoard
            Next
        End If
        'Add southeast
        If fromPoint.Row < 9 And fromPoint.Col < 9 Then
            Dim max As Integer = 2
            ' Picks the smaller of 9 - Row and 9 - Col. From (3,5) that is 4, giving (4,6), (5,7)
            ' and (6,8).
            If 9 - fromPoint.Row > 9 - fromPoint.Col Then
                max = 9 - fromPoint.Col
            Else
                max = 9 - fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row + i, fromPoint.Col + i)
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldBishop_Move = FieldBishop_Move Or ApPos.ToBitBoard
            Next
        End If
        'Add southwest
        If fromPoint.Row < 9 And fromPoint.Col > 1 Then
            Dim max As Integer = 2
            ' Picks the smaller of 9 - Row and Col. From (3,5) that is 5, giving (4,4), (5,3),
            ' (6,2) and (7,1).
            If 9 - fromPoint.Row > fromPoint.Col Then
                max = fromPoint.Col
            Else
                max = 9 - fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row + i, fromPoint.Col - i)
                If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Exit For
                FieldBishop_Move = FieldBishop_Move Or ApPos.ToBitBoard
            Next
        End If
        Return FieldBishop_Move And Not fromPoint.ToBitBoard
    End Function
    ''' <summary>
    ''' Uses the same ray limits as FieldBishop_Move, with FieldRook_Attack's rule on each ray: stop
    ''' before a friend, and include and stop at the first enemy. checkForEnemy then keeps only the
    ''' enemy squares.
    ''' </summary>
    Private Function FieldBishop_Attack(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        'Add northwest
        If fromPoint.Row > 1 And fromPoint.Col > 1 Then
            Dim max As Integer = 2
            If fromPoint.Row > fromPoint.Col Then
                max = fromPoint.Col
            Else
                max = fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row - i, fromPoint.Col - i)
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldBishop_Attack = FieldBishop_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For
            Next
        End If
        'Add northeast
        If fromPoint.Row > 1 And fromPoint.Col < 9 Then
            Dim max As Integer = 2
            If fromPoint.Row > 9 - fromPoint.Col Then
                max = 9 - fromPoint.Col
            Else
                max = fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row - i, fromPoint.Col + i)
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldBishop_Attack = FieldBishop_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For
            Next
        End If
        'Add southeast
        If fromPoint.Row < 9 And fromPoint.Col < 9 Then
            Dim max As Integer = 2
            If 9 - fromPoint.Row > 9 - fromPoint.Col Then
                max = 9 - fromPoint.Col
            Else
                max = 9 - fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row + i, fromPoint.Col + i)
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldBishop_Attack = FieldBishop_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For
            Next
        End If
        'Add southwest
        If fromPoint.Row < 9 And fromPoint.Col > 1 Then
            Dim max As Integer = 2
            If 9 - fromPoint.Row > fromPoint.Col Then
                max = fromPoint.Col
            Else
                max = 9 - fromPoint.Row
            End If
            Dim ApPos As PiecePos
            For i As Integer = 1 To max - 1
                ApPos = New PiecePos(fromPoint.Row + i, fromPoint.Col - i)
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Exit For
                FieldBishop_Attack = FieldBishop_Attack Or ApPos.ToBitBoard
                If ApPos.ToBitBoard And IIf(isWhite, bData.ubBlack, bData.ubWhite) Then Exit For
            Next
        End If
        If checkForEnemy Then
            If isWhite Then
                FieldBishop_Attack = FieldBishop_Attack And bData.ubBlack
            Else
                FieldBishop_Attack = FieldBishop_Attack And bData.ubWhite
            End If
        End If
        Return FieldBishop_Attack And Not fromPoint.ToBitBoard
    End Function
    Private Function FieldBishop(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        Return FieldBishop_Move(fromPoint, isWhite, bData) Or FieldBishop_Attack(fromPoint, isWhite, bData, checkForEnemy)
    End Function
    ''' <summary>
    ''' Queen steps are the union of the rook lines and the bishop diagonals from the same square.
    ''' </summary>
    Private Function FieldQueen_Move(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData) As ULong
        Return FieldRook_Move(fromPoint, isWhite, bData) Or FieldBishop_Move(fromPoint, isWhite, bData)
    End Function
    ''' <summary>
    ''' With checkForEnemy True both halves already hold only enemy squares, so the union is exactly
    ''' the queen's captures.
    ''' </summary>
    Private Function FieldQueen_Attack(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        Return FieldRook_Attack(fromPoint, isWhite, bData, checkForEnemy) Or FieldBishop_Attack(fromPoint, isWhite, bData, checkForEnemy)
    End Function
    Private Function FieldQueen(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, checkForEnemy As Boolean) As ULong
        Return FieldQueen_Move(fromPoint, isWhite, bData) Or FieldQueen_Attack(fromPoint, isWhite, bData, checkForEnemy)
    End Function
    ''' <summary>
    ''' Scans all 64 squares and keeps those within one row and one column of the king; the king's
    ''' own square is occupied and so is skipped. Unless IgnoreSafety is set, an empty neighbour is
    ''' dropped if the enemy already threatens it. It is also dropped if it would be threatened once
    ''' the king stands there. Castling targets on file C or G of the colour's back rank lie two
    ''' columns away and are handled by the ElseIf branch.
    ''' </summary>
    Private Function FieldKing_Move(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, IgnoreSafety As Boolean) As ULong
        'no need to include rochade as it overrides safety
        For col As Integer = 1 To 8
            For row As Integer = 1 To 8
                If Math.Abs(fromPoint.Row - row) < 2 And Math.Abs(fromPoint.Col - col) < 2 Then
                    Dim ApPos As New PiecePos(row, col)
                    If ApPos.ToBitBoard And (bData.ubBlack Or bData.ubWhite) Then Continue For
                    If Not IgnoreSafety Then
                        ' KingThreats is called with its safety flag True, so the enemy king's
                        ' reach is worked out without asking about threats again. This keeps
                        ' FieldKing_Move and KingThreats from calling each other without end.
                        If KingThreats(bData, Not isWhite, True) And ApPos.ToBitBoard Then Continue For
                        'Test if the enemy (eg. white threatens black King at ApPos 
                        Dim FutureData As BoardData = bData
                        ' BoardData is a Structure, so FutureData is a separate copy, and the
                        ' ByRef calls change only that copy, never bData.
                        Me.RemovePiece(ApPos, FutureData)
                        Me.ChangePiece(fromPoint, ApPos, FutureData)
                        ' Catches squares the current map misses. With a black rook on A1 and the
                        ' white king on D1, E1 is not in the map because the rook's ray stops at
                        ' the king, but after the trial move it is.
                        If KingThreats(FutureData, Not isWhite, True) And ApPos.ToBitBoard Then Continue For
                    End If
                    FieldKing_Move = FieldKing_Move Or ApPos.ToBitBoard
                ElseIf (isWhite And row = 1 Or Not isWhite And row = 8) And (col = 3 Or col = 7) Then
                    'Check for Rochade
                    'Test Pieces
                    Dim PieceFlag As ULong = IIf(isWhite, bData.ubWhite, bData.ubBlack)
                    ' Castling first needs an unmoved king and at least one unmoved rook of this
                    ' colour anywhere in ubStart. The corner is then checked below: for C, the
                    ' A-file square must still be in ubStart and B, C and D must be empty; for G,
                    ' the H-file square must be in ubStart and F and G must be empty. In the
                    ' condition above, And binds tighter than Or, so it reads as white on row 1 or
                    ' black on row 8.
                    If (bData.ubStart And (bData.ubKing And PieceFlag)) = 0 Then Continue For
                    If (bData.ubStart And (bData.ubRook And PieceFlag)) = 0 Then Continue For
                    'Test for not moved
                    If col = 3 Then
                        If (bData.ubStart And (New PiecePos(row, 1).ToBitBoard)) = 0 Then Continue For
                        If ((bData.ubWhite Or bData.ubBlack) And (New PiecePos(row, 2).ToBitBoard)) Then Continue For
                        If ((bData.ubWhite Or bData.ubBlack) And (New PiecePos(row, 3).ToBitBoard)) Then Continue For
                        If ((bData.ubWhite Or bData.ubBlack) And (New PiecePos(row, 4).ToBitBoard)) Then Continue For
                    Else
                        If (bData.ubStart And (New PiecePos(row, 8).ToBitBoard)) = 0 Then Continue For
                        If ((bData.ubWhite Or bData.ubBlack) And (New PiecePos(row, 6).ToBitBoard)) Then Continue For
                        If ((bData.ubWhite Or bData.ubBlack) And (New PiecePos(row, 7).ToBitBoard)) Then Continue For
                    End If
                    ' A king in check, or one passing over an attacked square, is refused castling.
                    If Not IgnoreSafety Then
                        'Check for check
                        If isInCheck(isWhite, bData, True) Then Continue For
                        ' If(col = 3, 4, 6) picks the square the king crosses: D for the C side
                        ' and F for the G side.
                        If KingThreats(bData, Not isWhite, True) And New PiecePos(row, If(col = 3, 4, 6)).ToBitBoard Then Continue For
                    End If
                    Dim ApPos As New PiecePos(row, col)
                    FieldKing_Move = FieldKing_Move Or ApPos.ToBitBoard
                End If
            Next
        Next
        Return FieldKing_Move And Not fromPoint.ToBitBoard
    End Function
    ''' <summary>
    ''' Collects neighbouring squares that are empty or hold an enemy, then masks the result down to
    ''' enemy squares. It therefore returns the pieces the king could take, whatever IgnoreSafety
    ''' is.
    ''' </summary>
    Private Function FieldKing_Attack(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, IgnoreSafety As Boolean) As ULong
        For col As Integer = 1 To 8
            For row As Integer = 1 To 8
                If Math.Abs(fromPoint.Row - row) < 2 And Math.Abs(fromPoint.Col - col) < 2 Then
                    Dim ApPos As New PiecePos(row, col)
                    If ApPos.ToBitBoard And IIf(isWhite, bData.ubWhite, bData.ubBlack) Then Continue For
                    'At this point, everything left to add is either empty or an enemy
                    FieldKing_Attack = FieldKing_Attack Or ApPos.ToBitBoard
                    If Not IgnoreSafety Then
                        If KingThreats(bData, Not isWhite, True) And ApPos.ToBitBoard Then Continue For
                        Dim FutureData As BoardData = bData
                        Me.RemovePiece(ApPos, FutureData)
                        Me.ChangePiece(fromPoint, ApPos, FutureData)
                        If KingThreats(FutureData, Not isWhite, True) And ApPos.ToBitBoard Then Continue For
                    End If
                End If
            Next
        Next
        'Only keep enemy pieces on the board as everything else is either empty or friendly
        If isWhite Then
            FieldKing_Attack = FieldKing_Attack And bData.ubBlack
        Else
            FieldKing_Attack = FieldKing_Attack And bData.ubWhite
        End If
        Return FieldKing_Attack And Not fromPoint.ToBitBoard
    End Function
    ''' <summary>
    ''' In KingThreats this union is the king's share of the threat map. It combines the empty
    ''' neighbours from FieldKing_Move with the enemy-held neighbours from FieldKing_Attack.
    ''' </summary>
    Private Function FieldKing(fromPoint As PiecePos, isWhite As Boolean, bData As BoardData, IgnoreSafety As Boolean) As ULong
        Return FieldKing_Move(fromPoint, isWhite, bData, IgnoreSafety) Or FieldKing_Attack(fromPoint, isWhite, bData, IgnoreSafety)
    End Function

#End Region
#Region "Piece Moving"
    ''' <summary>
    ''' Checks and applies one move and returns its MoveTypes flags, or Invalid when the move is
    ''' refused. fromData is ByRef, so a board the caller passes is changed in place. An omitted or
    ''' all-zero board makes the method work on a copy of PieceData and store it back after the
    ''' Select. The target must be in the piece's move mask (a plain move) or its capture mask (a
    ''' capture); a target in neither leaves the flags at Invalid.
    ''' </summary>
    Public Function MovePiece(fromPos As PiecePos, toPos As PiecePos, isSelf As Boolean, myColor As System.Drawing.Color, Optional ByRef fromData As BoardData = Nothing, Optional PromoteTo As PieceType = PieceType.Nothing, Optional PromoteSize As Byte = 32) As MoveTypes
        Dim DataChanged As Boolean = False
        If fromData.IsEmpty Then
            fromData = PieceData
            DataChanged = True
        End If
        ' An empty colour or an empty type ends the call before any board change.
        If GetPieceColor(fromPos, fromData) = System.Drawing.Color.Transparent Then Return MoveTypes.Invalid
        If GetPieceType(fromPos, fromData) = PieceType.Nothing Then Return MoveTypes.Invalid
        ' leadsToCheck works on its own copy, so this test never changes fromData.
        If leadsToCheck(fromPos, toPos, fromData) Then Return MoveTypes.Invalid
        Dim IsWhite As Boolean = GetPieceColor(fromPos, fromData) = System.Drawing.Color.White

        ' A myColor other than White or Black rejects every move when isSelf is True and rejects
        ' none when it is False.
        If isSelf Then
            'In cases where it concerns the used player or it's used in MoveTarget,
            '   pieces of the not used color can't be moved
            If myColor <> System.Drawing.Color.White And IsWhite Then Return MoveTypes.Invalid
            If myColor <> System.Drawing.Color.Black And Not IsWhite Then Return MoveTypes.Invalid
        Else
            'If the player only watches the game (e.g. host),
            '   only pieces of the current turn holder can be moved
            If myColor = System.Drawing.Color.White And IsWhite Then Return MoveTypes.Invalid
            If myColor = System.Drawing.Color.Black And Not IsWhite Then Return MoveTypes.Invalid
        End If

        'At this point, everything regarding check/checkmate/... already has been checked

        Select Case GetPieceType(fromPos, fromData)
            Case PieceType.Pawn
                ' The step mask holds only empty squares, so a target found here is a step. A
                ' diagonal target falls through to the capture branch below.
                If (FieldPawn_Move(fromPos, isWhite, fromData) And toPos.ToBitBoard) Then
                    'GetFlags
                    If toPos.Row = fromPos.Row + 2 Then
                        'White pawn moved 2
                        fromData.WhiteEnPassant = New PiecePos(fromPos.Row + 1, fromPos.Col).ToBitBoard
                    ElseIf toPos.Row = fromPos.Row - 2 Then
                        'Black pawn moved 2
                        fromData.BlackEnPassant = New PiecePos(fromPos.Row - 1, fromPos.Col).ToBitBoard
                    Else
                        ' A single step clears both en passant squares. A double step such as E2
                        ' to E4 instead sets WhiteEnPassant to the skipped E3, which is bit 19.
                        fromData.WhiteEnPassant = 0
                        fromData.BlackEnPassant = 0
                    End If
                    'DoMove
                    Me.ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move
                    ' Promotion runs after the pawn already stands on toPos. When PromoteTo is
                    ' still Nothing, frmPromote asks the user and receives the tile colours and
                    ' PromoteSize.
                    If (isWhite And toPos.Row = 8) Or (Not isWhite And toPos.Row = 1) Then
                        'Promotion
                        If PromoteTo = PieceType.Nothing Then
                            'Target not passed
                            'Get Input from User
                            Using Promote As New frmPromote(isWhite, Me.cBlackTiles, Me.cWhiteTiles, PromoteSize)
                                ' The four DialogResult values must stay in step with what
                                ' frmPromote returns. Cancel takes the move back: the board is
                                ' left as it was and Invalid is returned.
                                ' Because this opens a modal form, MovePiece must run on the UI
                                ' thread.
                                Select Case Promote.ShowDialog()
                                    Case DialogResult.Yes
                                        'Queen
                                        PromoteTo = PieceType.Queen
                                    Case DialogResult.Abort
                                        'Bishop
                                        PromoteTo = PieceType.Bishop
                                    Case DialogResult.Retry
                                        'Rook 
                                        PromoteTo = PieceType.Rook
                                    Case DialogResult.Ignore
                                        'Knight
                                        PromoteTo = PieceType.Knight
                                    Case DialogResult.Cancel
                                        'Aborted: the move is not made
                                        Return MoveTypes.Invalid
                                End Select
                            End Using
                        End If
                        'else: already know & set bc passed direct
                        Select Case PromoteTo
                            ' Each case removes the pawn's bits on toPos before InsertPiece,
                            ' because InsertPiece only sets bits. Without that, the square would
                            ' carry a pawn bit and the new piece's bit at once. A PromoteTo of
                            ' Pawn or King matches no case, so the pawn stays and no Promote flag
                            ' is set.
                            Case PieceType.Queen
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Queen, fromData)
                            Case PieceType.Bishop
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Bishop, fromData)
                            Case PieceType.Rook
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Rook, fromData)
                            Case PieceType.Knight
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Knight, fromData)
                        End Select
                    End If

                ElseIf (FieldPawn_Attack(fromPos, isWhite, fromData, True) And toPos.ToBitBoard) Then
                    'GetFlags
                    'DoMove
                    'Remove piece at target
                    If toPos.ToBitBoard And (IIf(isWhite, fromData.BlackEnPassant, fromData.WhiteEnPassant)) Then
                        'EnPasant
                        'remove the pawn next to it
                        If isWhite Then
                            ' Example: after black plays D7 to D5, BlackEnPassant is D6. A white
                            ' pawn on E5 captures onto D6, and the black pawn on D5, one row below
                            ' the target, is removed.
                            Me.RemovePiece(New PiecePos(toPos.Row - 1, toPos.Col), fromData)
                        Else
                            Me.RemovePiece(New PiecePos(toPos.Row + 1, toPos.Col), fromData)
                        End If
                    Else
                        ' An ordinary capture clears the target first, so ChangePiece does not
                        ' leave the victim's type bit beside the mover's.
                        Me.RemovePiece(toPos, fromData)
                    End If
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                    'Move attacking piece
                    Me.ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move Or MoveTypes.Capture
                    If (isWhite And toPos.Row = 8) Or (Not isWhite And toPos.Row = 1) Then
                        'Promotion
                        If PromoteTo = PieceType.Nothing Then
                            'Target not passed
                            'Get Input from User
                            Using Promote As New frmPromote(isWhite, Me.cBlackTiles, Me.cWhiteTiles, PromoteSize)
                                Select Case Promote.ShowDialog()
                                    Case DialogResult.Yes
                                        'Queen
                                        PromoteTo = PieceType.Queen
                                    Case DialogResult.Abort
                                        'Bishop
                                        PromoteTo = PieceType.Bishop
                                    Case DialogResult.Retry
                                        'Rook 
                                        PromoteTo = PieceType.Rook
                                    Case DialogResult.Ignore
                                        'Knight
                                        PromoteTo = PieceType.Knight
                                    Case DialogResult.Cancel
                                        'Aborted: the move is not made
                                        Return MoveTypes.Invalid
                                End Select
                            End Using
                        End If
                        'else: already know & set bc passed direct
                        Select Case PromoteTo
                            Case PieceType.Queen
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Queen, fromData)
                            Case PieceType.Bishop
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Bishop, fromData)
                            Case PieceType.Rook
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Rook, fromData)
                            Case PieceType.Knight
                                MovePiece = MovePiece Or MoveTypes.Promote
                                RemovePiece(toPos, fromData)
                                InsertPiece(toPos, isWhite, PieceType.Knight, fromData)
                        End Select
                    End If
                End If
            ' Rook, knight, bishop and queen follow one pattern. A target in the move mask is an
            ' empty square and the piece just moves there. A target in the capture mask is cleared
            ' with RemovePiece first. In both cases the en passant squares are reset.
            Case PieceType.Rook
                If (FieldRook_Move(fromPos, isWhite, fromData) And toPos.ToBitBoard) Then
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                ElseIf (FieldRook_Attack(fromPos, isWhite, fromData, True) And toPos.ToBitBoard) Then
                    RemovePiece(toPos, fromData)
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move Or MoveTypes.Capture
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                End If
            Case PieceType.Knight
                If (FieldKnight_Move(fromPos, isWhite, fromData) And toPos.ToBitBoard) Then
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                ElseIf (FieldKnight_Attack(fromPos, isWhite, fromData, True) And toPos.ToBitBoard) Then
                    RemovePiece(toPos, fromData)
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move Or MoveTypes.Capture
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                End If
            Case PieceType.Bishop
                If (FieldBishop_Move(fromPos, isWhite, fromData) And toPos.ToBitBoard) Then
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                ElseIf (FieldBishop_Attack(fromPos, isWhite, fromData, True) And toPos.ToBitBoard) Then
                    RemovePiece(toPos, fromData)
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move Or MoveTypes.Capture
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                End If
            Case PieceType.Queen
                If (FieldQueen_Move(fromPos, isWhite, fromData) And toPos.ToBitBoard) Then
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                ElseIf (FieldQueen_Attack(fromPos, isWhite, fromData, True) And toPos.ToBitBoard) Then
                    RemovePiece(toPos, fromData)
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move Or MoveTypes.Capture
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                End If
            Case PieceType.King
                ' FieldKing_Move with IgnoreSafety False drops neighbours the enemy covers. It
                ' includes a castling target only when the castling tests pass.
                If (FieldKing_Move(fromPos, isWhite, fromData, False) And toPos.ToBitBoard) Then
                    'Move (& Rochade)
                    If Math.Abs(fromPos.Col - toPos.Col) > 1 Then
                        'Rochade
                        ChangePiece(fromPos, toPos, fromData)
                        'Now change rook and set self to not moved
                        If fromPos.Col > toPos.Col Then
                            'west-looking rochade
                            Me.ChangePiece(New PiecePos(fromPos.Row, 1), New PiecePos(fromPos.Row, 4), fromData)
                        Else
                            'east-looking rochade
                            Me.ChangePiece(New PiecePos(fromPos.Row, 8), New PiecePos(fromPos.Row, 6), fromData)
                        End If
                        ' Reached after castling E1 to G1 (the H1 rook goes to F1) or E1 to C1
                        ' (the A1 rook goes to D1). ChangePiece has taken both from-squares out of
                        ' ubStart, so neither piece can castle again.
                        MovePiece = MovePiece Or MoveTypes.Castle
                    Else
                        ChangePiece(fromPos, toPos, fromData)
                    End If
                    MovePiece = MovePiece Or MoveTypes.Move
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                ElseIf (FieldKing_Attack(fromPos, isWhite, fromData, False) And toPos.ToBitBoard) Then
                    'Attack
                    RemovePiece(toPos, fromData)
                    ChangePiece(fromPos, toPos, fromData)
                    MovePiece = MovePiece Or MoveTypes.Move Or MoveTypes.Capture
                    fromData.WhiteEnPassant = 0
                    fromData.BlackEnPassant = 0
                End If
        End Select
        ' Tests the opponent's king against the mover's full reach. UseIgnore is False, so the
        ' mover's own king adds its safety-checked squares.
        If isInCheck(Not isWhite, fromData, False) Then MovePiece = MovePiece Or MoveTypes.Check

        ' PieceData is updated before the reply scan below. That scan reads fromData, so it sees
        ' the new position in both cases.
        If DataChanged = True Then PieceData = fromData

        ' Collects every legal reply of the opponent. If there is none, it is Checkmate when the
        ' opponent is in check and a Draw (stalemate) when not. Otherwise the flags gathered in
        ' MovePiece are returned implicitly.
        Dim PossStones As New List(Of PiecePos)
        For i As Integer = 0 To 63
            ' PiecePos(1UL << i) turns bit i back into a square, for example i = 11 gives E2, and
            ' ToBitBoard returns the same bit.
            Dim ApPos As New PiecePos(1UL << i)
            ' GetPieceMoves filters each candidate through leadsToCheck, so only replies that keep
            ' the opponent's own king out of check are counted.
            If ApPos.ToBitBoard And (IIf(isWhite, fromData.ubBlack, fromData.ubWhite)) Then PossStones.AddRange(GetPieceMoves(ApPos, fromData))
        Next
        If PossStones.Count = 0 Then Return MovePiece Or IIf(MovePiece And MoveTypes.Check, MoveTypes.Checkmate, MoveTypes.Draw)
    End Function
    ''' <summary>
    ''' Sets the colour bit and one type bit on toPos without clearing anything, so callers must
    ''' first remove any piece already there, as MovePiece's promotion does. ubStart is not set, so
    ''' an inserted piece counts as moved.
    ''' </summary>
    Private Sub InsertPiece(toPos As PiecePos, isWhite As Boolean, pType As PieceType, Optional ByRef fromData As BoardData = Nothing)
        Dim DataChanged As Boolean = False
        If fromData.IsEmpty Then
            fromData = PieceData
            DataChanged = True
        End If
        If isWhite Then
            fromData.ubWhite = fromData.ubWhite Or toPos.ToBitBoard
        Else
            fromData.ubBlack = fromData.ubBlack Or toPos.ToBitBoard
        End If
        Select Case pType
            Case PieceType.Pawn
                fromData.ubPawn = fromData.ubPawn Or toPos.ToBitBoard
            Case PieceType.Rook
                fromData.ubRook = fromData.ubRook Or toPos.ToBitBoard
            Case PieceType.Knight
                fromData.ubKnight = fromData.ubKnight Or toPos.ToBitBoard
            Case PieceType.Bishop
                fromData.ubBishop = fromData.ubBishop Or toPos.ToBitBoard
            Case PieceType.Queen
                fromData.ubQueen = fromData.ubQueen Or toPos.ToBitBoard
            Case PieceType.King
                fromData.ubKing = fromData.ubKing Or toPos.ToBitBoard
        End Select
        If DataChanged = True Then PieceData = fromData
    End Sub
    ''' <summary>
    ''' Moves whatever stands on fromPos to toPos in every mask where it appears, and drops fromPos
    ''' from ubStart. Bits already set on toPos are left alone, so a capture needs
    ''' RemovePiece(toPos) first. Otherwise the square would carry two type bits, and GetPieceType
    ''' would report whichever it tests first. An empty fromPos changes nothing, and the en passant
    ''' masks are not touched.
    ''' </summary>
    Private Sub ChangePiece(fromPos As PiecePos, toPos As PiecePos, Optional ByRef fromData As BoardData = Nothing)
        Dim DataChanged As Boolean = False
        If fromData.IsEmpty Then
            fromData = PieceData
            DataChanged = True
        End If
        'Change Color
        If fromData.ubWhite And fromPos.ToBitBoard() Then
            fromData.ubWhite = fromData.ubWhite And Not fromPos.ToBitBoard
            fromData.ubWhite = fromData.ubWhite Or toPos.ToBitBoard
        ElseIf fromData.ubBlack And fromPos.ToBitBoard() Then
            fromData.ubBlack = fromData.ubBlack And Not fromPos.ToBitBoard
            fromData.ubBlack = fromData.ubBlack Or toPos.ToBitBoard
        End If
        'Change PieceType
        If fromData.ubPawn And fromPos.ToBitBoard Then
            fromData.ubPawn = fromData.ubPawn And Not fromPos.ToBitBoard
            fromData.ubPawn = fromData.ubPawn Or toPos.ToBitBoard
        End If
        If fromData.ubRook And fromPos.ToBitBoard Then
            fromData.ubRook = fromData.ubRook And Not fromPos.ToBitBoard
            fromData.ubRook = fromData.ubRook Or toPos.ToBitBoard
        End If
        If fromData.ubKnight And fromPos.ToBitBoard Then
            fromData.ubKnight = fromData.ubKnight And Not fromPos.ToBitBoard
            fromData.ubKnight = fromData.ubKnight Or toPos.ToBitBoard
        End If
        If fromData.ubBishop And fromPos.ToBitBoard Then
            fromData.ubBishop = fromData.ubBishop And Not fromPos.ToBitBoard
            fromData.ubBishop = fromData.ubBishop Or toPos.ToBitBoard
        End If
        If fromData.ubQueen And fromPos.ToBitBoard Then
            fromData.ubQueen = fromData.ubQueen And Not fromPos.ToBitBoard
            fromData.ubQueen = fromData.ubQueen Or toPos.ToBitBoard
        End If
        If fromData.ubKing And fromPos.ToBitBoard Then
            fromData.ubKing = fromData.ubKing And Not fromPos.ToBitBoard
            fromData.ubKing = fromData.ubKing Or toPos.ToBitBoard
        End If
        'Change Start info
        If fromData.ubStart And fromPos.ToBitBoard Then fromData.ubStart = fromData.ubStart And Not fromPos.ToBitBoard
        If DataChanged = True Then PieceData = fromData
    End Sub
    ''' <summary>
    ''' Clears the square in every colour mask, every type mask and ubStart. The en passant masks
    ''' keep their bits; MovePiece resets those itself.
    ''' </summary>
    Private Sub RemovePiece(fromPos As PiecePos, Optional ByRef fromData As BoardData = Nothing)
        Dim DataChanged As Boolean = False
        If fromData.IsEmpty Then
            fromData = PieceData
            DataChanged = True
        End If
        fromData.ubWhite = fromData.ubWhite And Not fromPos.ToBitBoard
        fromData.ubBlack = fromData.ubBlack And Not fromPos.ToBitBoard
        fromData.ubPawn = fromData.ubPawn And Not fromPos.ToBitBoard
        fromData.ubRook = fromData.ubRook And Not fromPos.ToBitBoard
        fromData.ubKnight = fromData.ubKnight And Not fromPos.ToBitBoard
        fromData.ubBishop = fromData.ubBishop And Not fromPos.ToBitBoard
        fromData.ubQueen = fromData.ubQueen And Not fromPos.ToBitBoard
        fromData.ubKing = fromData.ubKing And Not fromPos.ToBitBoard
        fromData.ubStart = fromData.ubStart And Not fromPos.ToBitBoard

        If DataChanged = True Then PieceData = fromData
    End Sub
    ''' <summary>
    ''' fromData is ByVal, so the fallback to PieceData stays local. Types are tested in a fixed
    ''' order and the first set bit wins; an empty square gives PieceType.Nothing.
    ''' </summary>
    Public Function GetPieceType(fromPos As PiecePos, Optional ByVal fromData As BoardData = Nothing) As PieceType
        If fromData.IsEmpty Then fromData = PieceData
        If fromPos.ToBitBoard And fromData.ubPawn Then Return PieceType.Pawn
        If fromPos.ToBitBoard And fromData.ubRook Then Return PieceType.Rook
        If fromPos.ToBitBoard And fromData.ubKnight Then Return PieceType.Knight
        If fromPos.ToBitBoard And fromData.ubBishop Then Return PieceType.Bishop
        If fromPos.ToBitBoard And fromData.ubQueen Then Return PieceType.Queen
        If fromPos.ToBitBoard And fromData.ubKing Then Return PieceType.King
        Return PieceType.Nothing
    End Function
    ''' <summary>
    ''' Transparent marks an empty square; MovePiece uses it to reject moves from one.
    ''' </summary>
    Public Function GetPieceColor(fromPos As PiecePos, Optional ByVal fromData As BoardData = Nothing) As System.Drawing.Color
        If fromData.IsEmpty Then fromData = PieceData
        If fromPos.ToBitBoard And fromData.ubWhite Then Return System.Drawing.Color.White
        If fromPos.ToBitBoard And fromData.ubBlack Then Return System.Drawing.Color.Black
        Return System.Drawing.Color.Transparent
    End Function
    ''' <summary>
    ''' Returns the legal targets of the piece on fromPos. It takes the piece's full field with
    ''' captures limited to enemy pieces (checkForEnemy True, or IgnoreSafety False for the king).
    ''' BitFieldToPos then drops any target that leaves the piece's own king in check. Targets come
    ''' in column order: A1, A2, and so on to H8. An empty square returns Nothing rather than an
    ''' empty array.
    ''' </summary>
    Public Function GetPieceMoves(fromPos As PiecePos, Optional ByVal fromData As BoardData = Nothing) As PiecePos()
        If fromData.IsEmpty Then fromData = PieceData
        If fromPos.ToBitBoard And (fromData.ubBlack Or fromData.ubWhite) Then
            Dim ApType As PieceType = GetPieceType(fromPos, fromData)
            Dim isWhite As Boolean = GetPieceColor(fromPos, fromData) = System.Drawing.Color.White
            Select Case ApType
                Case PieceType.Pawn
                    Return BitFieldToPos(FieldPawn(fromPos, isWhite, fromData, True), True, fromPos, fromData)
                Case PieceType.Rook
                    Return BitFieldToPos(FieldRook(fromPos, isWhite, fromData, True), True, fromPos, fromData)
                Case PieceType.Knight
                    Return BitFieldToPos(FieldKnight(fromPos, isWhite, fromData, True), True, fromPos, fromData)
                Case PieceType.Bishop
                    Return BitFieldToPos(FieldBishop(fromPos, isWhite, fromData, True), True, fromPos, fromData)
                Case PieceType.Queen
                    Return BitFieldToPos(FieldQueen(fromPos, isWhite, fromData, True), True, fromPos, fromData)
                Case PieceType.King
                    Return BitFieldToPos(FieldKing(fromPos, isWhite, fromData, False), True, fromPos, fromData)
            End Select
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' ANDs the enemy's threat map with the king's bit of the colour being tested; any overlap
    ''' means check. UseIgnore is passed to KingThreats as the enemy king's IgnoreSafety. Either way
    ''' the recursion ends one level down, because FieldKing_Move asks KingThreats with True.
    ''' </summary>
    Public Function isInCheck(whiteKing As Boolean, Optional ByVal fromData As BoardData = Nothing, Optional UseIgnore As Boolean = True) As Boolean
        If fromData.IsEmpty Then fromData = PieceData
        Return KingThreats(fromData, Not whiteKing, UseIgnore) And (fromData.ubKing And IIf(whiteKing, fromData.ubWhite, fromData.ubBlack))
    End Function
    ''' <summary>
    ''' bData is a ByVal structure, so the trial move on it never reaches the caller's board. The
    ''' target is cleared before ChangePiece so that a captured piece vanishes from the trial
    ''' position. Then the moving side's king is tested.
    ''' </summary>
    Private Function leadsToCheck(fromPoint As PiecePos, toPoint As PiecePos, bData As BoardData) As Boolean
        'Test if King at This Point is at Check if at point toPoint
        'Move and then test
        Dim IsWhite As Boolean = fromPoint.ToBitBoard And bData.ubWhite
        Dim movStone As PieceType = GetPieceType(fromPoint, bData)
        'Move Piece
        RemovePiece(toPoint, bData)
        ChangePiece(fromPoint, toPoint, bData)
        Return isInCheck(IsWhite, bData, False)
    End Function
    ''' <summary>
    ''' Joins the reach of every piece of the fromWhite colour into one mask of the squares it
    ''' attacks. Pieces other than the king use their full field with checkForEnemy False, so both
    ''' empty and enemy-held squares count. Pawns add only their diagonals. Squares holding
    ''' fromWhite's own pieces never appear, because every field function drops them. Only the king
    ''' receives IgnoreKingSafety.
    ''' </summary>
    Private Function KingThreats(bData As BoardData, fromWhite As Boolean, IgnoreKingSafety As Boolean) As ULong
        Dim Erw As ULong
        If fromWhite Then
            ' Position 0 is H1 and 63 is A8 in ToBitBoard's layout, so the loop visits every
            ' square once.
            For Position As Integer = 0 To 63
                Dim ApBit As ULong = 1UL << Position
                'Weißes kann "Schwarzes king Bedrohen"
                If (ApBit And bData.ubWhite) Then
                    If (ApBit And bData.ubKing) Then
                        Erw = Erw Or FieldKing(New PiecePos(ApBit), fromWhite, bData, IgnoreKingSafety)
                    ElseIf (ApBit And bData.ubQueen) Then
                        Erw = Erw Or FieldQueen(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubBishop) Then
                        Erw = Erw Or FieldBishop(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubKnight) Then
                        Erw = Erw Or FieldKnight(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubRook) Then
                        Erw = Erw Or FieldRook(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubPawn) Then
                        'Special case, the pawn is in its FieldMove a threat to both colors
                        Erw = Erw Or FieldPawn_Attack(New PiecePos(ApBit), fromWhite, bData, False)
                    End If
                End If
            Next
        Else
            For Position As Integer = 0 To 63
                Dim ApBit As ULong = 1UL << Position
                If ApBit And bData.ubBlack Then
                    If ApBit And bData.ubKing Then
                        Erw = Erw Or FieldKing(New PiecePos(ApBit), fromWhite, bData, IgnoreKingSafety)
                    ElseIf (ApBit And bData.ubQueen) Then
                        Erw = Erw Or FieldQueen(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubBishop) Then
                        Erw = Erw Or FieldBishop(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubKnight) Then
                        Erw = Erw Or FieldKnight(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubRook) Then
                        Erw = Erw Or FieldRook(New PiecePos(ApBit), fromWhite, bData, False)
                    ElseIf (ApBit And bData.ubPawn) Then
                        'Special case, the pawn is in its FieldMove a threat to both colors
                        Erw = Erw Or FieldPawn_Attack(New PiecePos(ApBit), fromWhite, bData, False)
                    End If
                End If
            Next
        End If
        Return Erw
    End Function
#End Region
#Region "SerializeData/Load&Save"
    ''' <summary>
    ''' Turns PieceData into comma-separated entries such as
    ''' "WK:E1u,BK:E8u,WQ:D1,...,WR:A1u+H1u,...". The two king entries are written unconditionally
    ''' and the others only when their mask is nonzero, so there is always a trailing comma for the
    ''' last line to strip. Squares come out in BitFieldToPos's column order. A 'u' marks kings and
    ''' rooks still in ubStart; unmoved flags of other pieces are not written.
    ''' </summary>
    Public Function BoardToString() As String
        Dim sRetVal As String = String.Empty
        'Save Pos for each king
        sRetVal &= "WK:" & New PiecePos(PieceData.ubKing And PieceData.ubWhite).ToString & IIf(PieceData.ubStart And (PieceData.ubKing And PieceData.ubWhite), "u", "") & ","
        ' New PiecePos on a mask keeps its highest bit, and on an empty mask gives H1, so exactly
        ' one square is written per king entry.
        sRetVal &= "BK:" & New PiecePos(PieceData.ubKing And PieceData.ubBlack).ToString & IIf(PieceData.ubStart And (PieceData.ubKing And PieceData.ubBlack), "u", "") & ","

        'Save each single piece type for both colors
        If (PieceData.ubQueen And PieceData.ubWhite) > 0 Then sRetVal &= "WQ:" & PosArrayToString(BitFieldToPos(PieceData.ubQueen And PieceData.ubWhite, False)) & ","
        If (PieceData.ubQueen And PieceData.ubBlack) > 0 Then sRetVal &= "BQ:" & PosArrayToString(BitFieldToPos(PieceData.ubQueen And PieceData.ubBlack, False)) & ","
        If (PieceData.ubBishop And PieceData.ubWhite) > 0 Then sRetVal &= "WB:" & PosArrayToString(BitFieldToPos(PieceData.ubBishop And PieceData.ubWhite, False)) & ","
        If (PieceData.ubBishop And PieceData.ubBlack) > 0 Then sRetVal &= "BB:" & PosArrayToString(BitFieldToPos(PieceData.ubBishop And PieceData.ubBlack, False)) & ","
        If (PieceData.ubKnight And PieceData.ubWhite) > 0 Then sRetVal &= "WN:" & PosArrayToString(BitFieldToPos(PieceData.ubKnight And PieceData.ubWhite, False)) & ","
        If (PieceData.ubKnight And PieceData.ubBlack) > 0 Then sRetVal &= "BN:" & PosArrayToString(BitFieldToPos(PieceData.ubKnight And PieceData.ubBlack, False)) & ","

        ' Each unmoved rook gets its own 'u' after its square, as StringToBoard reads it.
        If (PieceData.ubRook And PieceData.ubWhite) > 0 Then sRetVal &= "WR:" & PosArrayToString(BitFieldToPos(PieceData.ubRook And PieceData.ubWhite, False), PieceData.ubStart) & ","
        If (PieceData.ubRook And PieceData.ubBlack) > 0 Then sRetVal &= "BR:" & PosArrayToString(BitFieldToPos(PieceData.ubRook And PieceData.ubBlack, False), PieceData.ubStart) & ","
        If (PieceData.ubPawn And PieceData.ubWhite) > 0 Then sRetVal &= "Wp:" & PosArrayToString(BitFieldToPos(PieceData.ubPawn And PieceData.ubWhite, False)) & ","
        If (PieceData.ubPawn And PieceData.ubBlack) > 0 Then sRetVal &= "Bp:" & PosArrayToString(BitFieldToPos(PieceData.ubPawn And PieceData.ubBlack, False)) & ","
        ' The en passant entries carry the skipped square, so StringToBoard can restore a pending
        ' en passant capture.
        If PieceData.WhiteEnPassant > 0 Then sRetVal &= "We:" & PosArrayToString(BitFieldToPos(PieceData.WhiteEnPassant, False)) & ","
        If PieceData.BlackEnPassant > 0 Then sRetVal &= "Be:" & PosArrayToString(BitFieldToPos(PieceData.BlackEnPassant, False)) & ","

        Return sRetVal.Substring(0, sRetVal.Length - 1)
    End Function
    ''' <summary>
    ''' Joins the positions with "+", each one in Unmoved followed by 'u'. An empty array would
    ''' make Substring(0, -1) throw; BoardToString only passes non-empty ones.
    ''' </summary>
    Private Function PosArrayToString(pos() As PiecePos, Optional Unmoved As ULong = 0) As String
        Dim Erw As String = String.Empty

        For i As Integer = 0 To pos.Length - 1
            ' IIf gives "u" when the square's bit is in Unmoved; with the default of 0 no square
            ' gets one.
            Erw &= pos(i).ToString() & IIf(Unmoved And pos(i).ToBitBoard, "u", "") & "+"
        Next

        Return Erw.Substring(0, Erw.Length - 1)
    End Function
    ''' <summary>
    ''' Expects a board string to be formated like "PIECE:A1+A2+A3,..."
    ''' </summary>
    Public Sub StringToBoard(sBoard As String)
        ' Each comma-separated token is a two-character code, a colon, and one or more squares
        ' joined by "+", each optionally followed by 'u'. Squares are read from character 3
        ' onward, so the code must be exactly two characters followed by one separator. Codes are
        ' compared as written, so the pawn codes need the lowercase p that BoardToString uses. An
        ' unknown code adds nothing.
        Dim sPieces() As String = sBoard.Split(",")
        ' newData starts all zero and replaces PieceData wholesale at the end, so anything the
        ' string does not mention ends up empty.
        Dim newData As BoardData

        For Each Piece As String In sPieces
            Dim ApBit As ULong
            ' Declared without an initializer inside the loop, so VB keeps its value between
            ' iterations. ubStart therefore gathers every 'u' seen so far, which still gives the
            ' same union.
            Dim ApU As ULong 'Flag for unmoved Pieces

            'Add to board
            If Piece.Contains("+") Then
                ' Example: "WR:A1u+H1u" splits into "A1u" and "H1u". For each part longer than two
                ' characters, the first two are read as the square and the third is checked for
                ' 'u'.
                Dim Positions() As String = Piece.Substring(3).Split("+")
                ApBit = 0
                For j As Integer = 0 To Positions.Length - 1
                    If Positions(j).Length > 2 Then
                        ApBit = ApBit Or New PiecePos(Positions(j).Substring(0, 2)).ToBitBoard()
                        If Positions(j).Substring(2, 1) = "u" Then ApU = ApU Or (New PiecePos(Positions(j).Substring(0, 2))).ToBitBoard()
                    Else
                        ApBit = ApBit Or New PiecePos(Positions(j)).ToBitBoard()
                    End If
                Next
            Else
                ' A single square, for example "WK:E1u", is read from characters 3 and 4, and its
                ' optional 'u' from character 5. A token shorter than five characters, including
                ' the one an empty string produces, makes Substring throw.
                ApBit = New PiecePos(Piece.Substring(3, 2)).ToBitBoard()
                If Piece.Length > 5 Then
                    If Piece.Substring(5, 1) = "u" Then ApU = ApU Or (New PiecePos(Piece.Substring(3, 2))).ToBitBoard()
                End If
            End If

            ' Trim affects only this code match. The squares above were read from the untrimmed
            ' token, so leading spaces would shift them.
            Select Case Piece.Trim.Substring(0, 2)
                Case "WK"
                    newData.ubWhite = newData.ubWhite Or ApBit
                    newData.ubKing = newData.ubKing Or ApBit
                Case "BK"
                    newData.ubBlack = newData.ubBlack Or ApBit
                    newData.ubKing = newData.ubKing Or ApBit
                Case "WQ"
                    newData.ubWhite = newData.ubWhite Or ApBit
                    newData.ubQueen = newData.ubQueen Or ApBit
                Case "BQ"
                    newData.ubBlack = newData.ubBlack Or ApBit
                    newData.ubQueen = newData.ubQueen Or ApBit
                Case "WB"
                    newData.ubWhite = newData.ubWhite Or ApBit
                    newData.ubBishop = newData.ubBishop Or ApBit
                Case "BB"
                    newData.ubBlack = newData.ubBlack Or ApBit
                    newData.ubBishop = newData.ubBishop Or ApBit
                Case "WN"
                    newData.ubWhite = newData.ubWhite Or ApBit
                    newData.ubKnight = newData.ubKnight Or ApBit
                Case "BN"
                    newData.ubBlack = newData.ubBlack Or ApBit
                    newData.ubKnight = newData.ubKnight Or ApBit
                Case "WR"
                    newData.ubWhite = newData.ubWhite Or ApBit
                    newData.ubRook = newData.ubRook Or ApBit
                Case "BR"
                    newData.ubBlack = newData.ubBlack Or ApBit
                    newData.ubRook = newData.ubRook Or ApBit
                Case "Wp"
                    newData.ubWhite = newData.ubWhite Or ApBit
                    newData.ubPawn = newData.ubPawn Or ApBit
                Case "Bp"
                    newData.ubBlack = newData.ubBlack Or ApBit
                    newData.ubPawn = newData.ubPawn Or ApBit
                Case "We"
                    newData.WhiteEnPassant = newData.WhiteEnPassant Or ApBit
                Case "Be"
                    newData.BlackEnPassant = newData.BlackEnPassant Or ApBit
            End Select

            If ApU > 0 Then newData.ubStart = newData.ubStart Or ApU
        Next

        PieceData = newData
    End Sub
    ''' <summary>
    ''' Draws a mask as eight lines of '1' and '0' with row 8 on top and file A on the left. On a
    ''' little-endian machine, GetBytes and BitArray put bit 0 of the value first, so the unreversed
    ''' text runs from H1 to A8. Reversing the whole string flips that order and turns each CRLF
    ''' into LF CR, which Replace restores. Because the last group also ended with CRLF, the result
    ''' begins with a line break.
    ''' </summary>
    Private Function BitBoardToString(bb As ULong) As String
        Dim Erw As String = String.Empty
        Dim bc As New BitArray(System.BitConverter.GetBytes(bb))
        For i As Integer = 0 To bc.Length - 1
            Erw &= IIf(bc(i), "1", "0")
            If i Mod 8 = 7 Then Erw &= vbCrLf
        Next
        Return StrReverse(Erw).Replace(vbLf & vbCr, vbCrLf)
    End Function
    ''' <summary>
    ''' Converts a mask to squares in column order: A1 through A8, then B1, and so on. With
    ''' checkForCheck True, each square is treated as a target for the piece on fromPos and kept
    ''' only if leadsToCheck finds the piece's king safe; fromPos must then be given. fromData falls
    ''' back to PieceData when omitted or all zero.
    ''' </summary>
    Private Function BitFieldToPos(fromField As ULong, checkForCheck As Boolean, Optional fromPos As PiecePos = Nothing, Optional fromData As BoardData = Nothing) As PiecePos()
        If fromData.IsEmpty Then fromData = PieceData
        Dim Erw As New List(Of PiecePos)
        For col As Integer = 1 To 8
            For row As Integer = 1 To 8
                Dim ApPos As New PiecePos(row, col)
                If ApPos.ToBitBoard And fromField Then
                    If checkForCheck Then
                        If Not leadsToCheck(fromPos, ApPos, fromData) Then Erw.Add(ApPos)
                    Else
                        Erw.Add(ApPos)
                    End If
                End If
            Next
        Next
        Return Erw.ToArray
    End Function
    ''' <summary>
    ''' Writes a fixed layout: the string "CHESS" with BinaryWriter's one-byte length prefix, the
    ''' two flags at one byte each, then eleven UInt64 masks, for 6 + 2 + 88 = 96 bytes in all.
    ''' FileMode.Create replaces an existing file. LoadGame reads the masks in exactly this order,
    ''' so any change must be made to both methods.
    ''' </summary>
    Public Sub SaveGame(Path As String, isWhite As Boolean, myTurn As Boolean)
        Using fs As New FileStream(Path, FileMode.Create, FileAccess.Write, FileShare.None)
            Using bw As New BinaryWriter(fs)
                'Save Format&Version
                bw.Write("CHESS")
                'Save basic info for post-load
                bw.Write(isWhite)
                bw.Write(myTurn)
                'Board position on upper 64 / lower 64 bit
                bw.Write(PieceData.ubWhite)
                bw.Write(PieceData.ubBlack)
                bw.Write(PieceData.ubKing)
                bw.Write(PieceData.ubQueen)
                bw.Write(PieceData.ubBishop)
                bw.Write(PieceData.ubKnight)
                bw.Write(PieceData.ubRook)
                bw.Write(PieceData.ubPawn)
                bw.Write(PieceData.ubStart)
                bw.Write(PieceData.WhiteEnPassant)
                bw.Write(PieceData.BlackEnPassant)
                bw.Flush()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Loads the Chess-formated savegame file.
    ''' </summary>
    ''' <param name="Path">Filename</param>
    ''' <returns>Whether the file held a saved game.</returns>
    Public Function LoadGame(Path As String, ByRef isWhite As Boolean, ByRef myTurn As Boolean) As Boolean
        'Could switch with color in gameplay.
        Using fs As New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.Read)
            Using br As New BinaryReader(fs)
                'Test for correct format and version
                If br.ReadString() = "CHESS" Then
                    'Write Boolean and Board
                    isWhite = br.ReadBoolean
                    myTurn = br.ReadBoolean
                    PieceData.ubWhite = br.ReadUInt64
                    PieceData.ubBlack = br.ReadUInt64
                    PieceData.ubKing = br.ReadUInt64
                    PieceData.ubQueen = br.ReadUInt64
                    PieceData.ubBishop = br.ReadUInt64
                    PieceData.ubKnight = br.ReadUInt64
                    PieceData.ubRook = br.ReadUInt64
                    PieceData.ubPawn = br.ReadUInt64
                    PieceData.ubStart = br.ReadUInt64
                    PieceData.WhiteEnPassant = br.ReadUInt64
                    PieceData.BlackEnPassant = br.ReadUInt64
                    Return True
                End If
            End Using
        End Using
        Return False
    End Function
#End Region
    ''' <summary>
    ''' Tile colours that MovePiece passes to frmPromote when it opens the promotion dialog.
    ''' </summary>
    Public cWhiteTiles As System.Drawing.Color
    Public cBlackTiles As System.Drawing.Color


End Class
