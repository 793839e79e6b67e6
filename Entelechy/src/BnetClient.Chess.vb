''' <summary>
''' Chess over whispers: the invite from a user menu and its answer, and the routing of an opponent's whispers to
''' frmChessBoard. Packets are handled on the UI thread, so the board (which may ask modal questions) is called directly.
''' </summary>
Partial Public Class BnetClient

    Private Const CHESS_INVITE As String = "Play chess? (Y/N)"
    Private Const CHESS_REMATCH As String = "Play again? (Y/N)"
    ''' <summary>A move as ChessBoard sends it ("e2 e4", "Nf6xe4", "g7 g8Q+", "0-0-0") or OpponentMove reads it.</summary>
    Private Const CHESS_MOVE As String = "^([KQRBN]?[a-h][1-8][ x][a-h][1-8][QRBN]?|[0O]-[0O](-[0O])?[LR]?)[+#?!]*$"

    ''' <summary>Users invited to a game whose answer is awaited; we play White when they accept.</summary>
    Private ChessInvites As New List(Of String)

    ''' <summary>
    ''' Starts a chess game with the user (the user menus): resumes the game saved against them when the user wants
    ''' that, otherwise whispers the invite; the board opens when they accept.
    ''' </summary>
    Public Sub StartChess(ByVal User As String)
        If IO.File.Exists(AppStore & "\Chess\" & ValidFile(User) & ".chs") Then
            Using mFrame As New MessageFrame
                If mFrame.MsgBox(Me, "Resume the chess game saved against " & User & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Chess") = MsgBoxResult.Yes Then
                    OpenChess(User).ResumeGame(Me, User)
                    Exit Sub
                End If
            End Using
        End If
        If Not ChessInvites.Contains(User) Then ChessInvites.Add(User)
        SendMessage("/w " & User & " " & CHESS_INVITE)
    End Sub

    ''' <summary>Adds the opponent to sChessOpponents and shows the chess window.</summary>
    Private Function OpenChess(ByVal User As String) As frmChessBoard
        If Not sChessOpponents.Exists(Function(n) String.Compare(n, User, True) = 0) Then sChessOpponents.Add(User)
        My.Forms.frmChessBoard.Show()
        Return My.Forms.frmChessBoard
    End Function

    ''' <summary>The board of the game with the user, or Nothing.</summary>
    Private Function ChessBoardOf(ByVal User As String) As ChessBoard
        For Each Page As TabPage In My.Forms.frmChessBoard.tbsChess.TabPages
            If String.Compare(DirectCast(Page.Controls(0), ChessBoard).sOpponent, User, True) = 0 Then Return Page.Controls(0)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Takes a whisper that belongs to chess: an invite and its answer, a resumed board, and from an opponent in
    ''' sChessOpponents the moves, resign, draw and rematch texts. False when the whisper is chat.
    ''' </summary>
    Private Function ChessWhisper(ByVal User As String, ByVal Text As String) As Boolean
        Dim Invited As Integer = ChessInvites.FindIndex(Function(n) String.Compare(n, User, True) = 0)
        If Text = CHESS_INVITE Then
            Using mFrame As New MessageFrame
                If mFrame.MsgBox(Me, User & " invites you to a game of chess. Play?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Chess") = MsgBoxResult.Yes Then
                    SendMessage("/w " & User & " Y")
                    OpenChess(User).AddGame(Me, User, False)
                Else
                    SendMessage("/w " & User & " N")
                End If
            End Using
            Return True
        ElseIf Text = "Y" AndAlso Invited >= 0 Then
            ChessInvites.RemoveAt(Invited)
            OpenChess(User).AddGame(Me, User, True)
            Return True
        ElseIf Text = "N" AndAlso Invited >= 0 Then
            ChessInvites.RemoveAt(Invited)
            Return False
        ElseIf Text.StartsWith("Board Setup: ") Then
            OpenChess(User).ResumeGame(Me, User, Text.Substring(13))
            Return True
        End If

        If Not sChessOpponents.Exists(Function(n) String.Compare(n, User, True) = 0) Then Return False
        Dim Chess As frmChessBoard = My.Forms.frmChessBoard
        Dim Board As ChessBoard = ChessBoardOf(User)
        Select Case Text
            Case "0-1", "1-0"
                Chess.DeclareResign(User)
            Case "1/2-1/2"
                Chess.DeclareDraw(User)
            Case "No Draw"
                Chess.DenyDraw(User)
            Case CHESS_REMATCH
                ' A rematch swaps the colours.
                If Chess.AskForRematch(User) Then
                    SendMessage("/w " & User & " Y")
                    Chess.AddGame(Me, User, Board Is Nothing OrElse Board.MyColor <> Color.White)
                Else
                    SendMessage("/w " & User & " N")
                End If
            Case "Y"
                ' The answer to our rematch offer (sent when our move ended the game).
                If Board Is Nothing OrElse Board.IsPlaying Then Return False
                Chess.AddGame(Me, User, Board.MyColor <> Color.White)
            Case Else
                If Text.StartsWith("Draw?") Then
                    If Chess.AskForDraw(User) Then
                        SendMessage("/w " & User & " 1/2-1/2")
                        Chess.DeclareDraw(User)
                    Else
                        SendMessage("/w " & User & " No Draw")
                    End If
                ElseIf Chess.MyTurn(User) OrElse Not System.Text.RegularExpressions.Regex.IsMatch(Text, CHESS_MOVE, System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Return False
                Else
                    Try
                        Return Chess.MovePiece(User, Text) = 1
                    Catch ex As Exception
                        Return False
                    End Try
                End If
        End Select
        Return True
    End Function

End Class
