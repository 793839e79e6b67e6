Public Class frmChessBoard
    ''' <summary>
    ''' The resource base name must match the namespace and class name, or every GetString call here
    ''' finds no text.
    ''' </summary>
    Dim ResMan As New System.Resources.ResourceManager("Entelechy.frmChessBoard", System.Reflection.Assembly.GetExecutingAssembly)

#Region "Game tab/play functions"
    ''' <summary>
    ''' Must keep the same parameters as SetTabValue so the method can pass itself to BeginInvoke.
    ''' </summary>
    Private Delegate Sub SetTabValueCallback(ByVal Page As TabPage, ByVal Alert As Boolean)

    Private Sub SetTabValue(ByVal Page As TabPage, ByVal Alert As Boolean)
        'Thread-safe function, for usage in this Windows Forms application

        If tbsChess.InvokeRequired Then
            'Threading
            Dim d As New SetTabValueCallback(AddressOf SetTabValue)
            ' BeginInvoke queues the call on the UI thread and returns at once, so callers on
            ' other threads never wait for the tab to update.
            Me.BeginInvoke(d, New Object() {Page, Alert})
        Else
            ' Alert marks the tab and flashes the window. Without Alert the mark is cleared.
            If Alert Then
                'Change the text properties
                If tbsChess.SelectedTab IsNot Page Then 'Only if the tab isn't already focused
                    'Check to see if the text property already starts with the "[*] "
                    If Not Page.Text.StartsWith("[*] ") Then
                        ' The prefix is added at most once, however many moves arrive before the
                        ' tab is viewed.
                        Page.Text = "[*] " & Page.Text
                    End If
                End If

                'Check to see if the form is already focused
                If Form.ActiveForm IsNot Me Then
                    'The form is not focused, flash it!
                    Dim FLASHWINFO As New NativeMethods.FLASHWINFO
                    ' FlashWindowEx reads cbSize to know the structure layout, so it must hold the
                    ' marshalled size.
                    FLASHWINFO.cbSize = Runtime.InteropServices.Marshal.SizeOf(FLASHWINFO)
                    FLASHWINFO.hwnd = Handle
                    FLASHWINFO.dwFlags = NativeMethods.FlashInfoStates.FLASHW_ALL
                    ' Flashes twice, half a second apart, then stops.
                    FLASHWINFO.uCount = 2
                    FLASHWINFO.dwTimeout = 500 '1/2 second

                    Try
                        NativeMethods.FlashWindowEx(FLASHWINFO)
                    Catch ex As EntryPointNotFoundException
                        ' A host without user32's FlashWindowEx (Mono) shows the tab mark alone.
                    End Try
                End If
            Else
                'Change the text properties
                If Page.Text.StartsWith("[*] ") Then
                    ' Substring(4) drops exactly the four characters of "[*] ".
                    Page.Text = Page.Text.Substring(4) 'Remove the "[*] "
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' One tab per opponent, matched by case-insensitive String.Compare. A second invite from the
    ''' same opponent restarts the existing board with the new colour instead of adding a tab.
    ''' </summary>
    Public Sub AddGame(ByRef UI As BnetClient, ByVal Opponent As String, ByVal asWhite As Boolean)
        'Check to see if the game already exists
        For Each Page As TabPage In tbsChess.TabPages
            ' Every tab's first control is its ChessBoard. This lookup and all the others cast
            ' Controls(0) on that rule.
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                'Found game, so set the browsers focus
                tbsChess.SelectedTab = Page
                DirectCast(Page.Controls(0), ChessBoard).StartGame(asWhite)
                Exit Sub
            End If
        Next

        'Create a new tab
        Dim MyTab As New TabPage
        With MyTab
            ' The client is stored on both the tab and the board. RemoveTab reads it from the tab
            ' and the event handlers read it from the board.
            .Tag = UI
        End With

        'Create a new chess control
        Dim MyChess As New ChessBoard
        With MyChess
            .Tag = UI
        End With

        'Add the tab to the control
        tbsChess.Controls.Add(MyTab)

        'Make the tabs visible (if it needs to be)
        If Not tbsChess.Visible Then tbsChess.Visible = True

        'Add the chess control to the board
        MyTab.Controls.Add(MyChess)

        'Handle its "made move" propery
        AddHandler MyChess.MadeMove, AddressOf Chess_MadeMove
        AddHandler MyChess.NewGame, AddressOf Chess_NewGame
        AddHandler MyChess.Resign, AddressOf Chess_Closed
        AddHandler MyChess.Draw, AddressOf Chess_Draw
        AddHandler MyChess.SaveAndQuit, AddressOf Chess_SaveAndQuit

        'Set the new tab to the opponent's name
        MyTab.Text = Opponent
        MyTab.ToolTipText = ResString(ResMan.GetString("BOARD_TAB_TOOLTIP"), Opponent)
        MyTab.BackColor = Color.Black

        'Select the new tab
        tbsChess.SelectedTab = MyTab

        'Set the opponent for the playable chess board (myChess)
        MyChess.sOpponent = Opponent

        'Start the game
        MyChess.StartGame(asWhite)

        'Set up the size...
        Dim ChessBoardSize As Integer = 0
        ' Combo index 0 to 4 maps to square sizes 32, 48, 64, 96 and 128, which are boards of 256
        ' to 1024 pixels. This table is repeated in ResumeGame and cmbSize_SelectedIndexChanged
        ' and must stay in step with the item order in frmBoard_Load. Case Else also covers -1,
        ' when nothing is selected.
        Select Case cmbSize.SelectedIndex
            Case 0
                ChessBoardSize = 32
            Case 1
                ChessBoardSize = 48
            Case 2
                ChessBoardSize = 64
            Case 3
                ChessBoardSize = 96
            Case 4
                ChessBoardSize = 128
            Case Else
                ChessBoardSize = 32
        End Select
        MyChess.SquareSize = ChessBoardSize
        MyChess.Dock = DockStyle.Fill
    End Sub

    Public Sub RemoveTab(ByVal Opponent As String)
        'Check to see if the game already exists
        For Each MyTab As TabPage In tbsChess.TabPages
            ' Case-insensitive match on the opponent name, as Battle.net names are.
            If String.Compare(Opponent, DirectCast(MyTab.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                'Found it, so delete
                tbsChess.TabPages.Remove(MyTab)

                'Delete completly from list
                DirectCast(MyTab.Tag, BnetClient).sChessOpponents.RemoveAll(Function(n) String.Compare(n, Opponent, True) = 0)
                ' The tab collection has just been changed, so the loop must not continue.
                Exit For
            End If
        Next

        ' The window shows only while it holds a game, so removing the last tab hides it.
        If tbsChess.TabPages.Count = 0 Then
            'Out of tabs, get rid of the control
            tbsChess.Visible = False
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' With no BoardData the local board is resumed and its position is sent to the opponent. With
    ''' BoardData the received position is loaded and nothing is sent back.
    ''' </summary>
    Public Sub ResumeGame(ByRef UI As BnetClient, ByVal Opponent As String, Optional ByVal BoardData As String = Nothing)
        'Check to see if the game already exists
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                'Found game, so set the browsers focus
                tbsChess.SelectedTab = Page
                If String.IsNullOrEmpty(BoardData) Then
                    DirectCast(Page.Controls(0), ChessBoard).ResumeGame()
                    SendResumeData(Opponent)
                Else
                    DirectCast(Page.Controls(0), ChessBoard).FromString(BoardData)
                End If
                Exit Sub
            End If
        Next

        'Create a new tab
        Dim MyTab As New TabPage
        With MyTab
            .Tag = UI
        End With

        'Create a new chess control
        Dim MyChess As New ChessBoard
        With MyChess
            .Tag = UI
        End With

        'Add the tab to the control
        tbsChess.Controls.Add(MyTab)

        'Make the tabs visible (if it needs to be)
        If Not tbsChess.Visible Then tbsChess.Visible = True

        'Add the chess control to the board
        MyTab.Controls.Add(MyChess)

        'Handle its "made move" propery
        AddHandler MyChess.MadeMove, AddressOf Chess_MadeMove
        AddHandler MyChess.NewGame, AddressOf Chess_NewGame
        AddHandler MyChess.Resign, AddressOf Chess_Closed
        AddHandler MyChess.Draw, AddressOf Chess_Draw
        AddHandler MyChess.SaveAndQuit, AddressOf Chess_SaveAndQuit

        'Set the new tab to the opponent's name
        MyTab.Text = Opponent
        MyTab.ToolTipText = ResString(ResMan.GetString("BOARD_TAB_TOOLTIP"), Opponent)
        MyTab.BackColor = Color.Black

        'Select the new tab
        tbsChess.SelectedTab = MyTab

        'Set the opponent for the playable chess board (myChess)
        MyChess.sOpponent = Opponent

        'Start the game
        If String.IsNullOrEmpty(BoardData) Then
            MyChess.ResumeGame()
        Else
            MyChess.FromString(BoardData)
        End If

        'Set up the size...
        Dim ChessBoardSize As Integer = 0
        Select Case cmbSize.SelectedIndex
            Case 0
                ChessBoardSize = 32
            Case 1
                ChessBoardSize = 48
            Case 2
                ChessBoardSize = 64
            Case 3
                ChessBoardSize = 96
            Case 4
                ChessBoardSize = 128
            Case Else
                ChessBoardSize = 32
        End Select
        MyChess.SquareSize = ChessBoardSize
        MyChess.Dock = DockStyle.Fill

        'Send back a fetch
        If String.IsNullOrEmpty(BoardData) Then
            SendResumeData(Opponent)
        End If
    End Sub

    Private Sub SendResumeData(ByVal Opponent As String)
        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                'Found game, let's fire off the playable chess control
                Dim MyChess As ChessBoard = Page.Controls(0)
                Dim MyUI As BnetClient = MyChess.Tag

                'Send data
                MyUI.SendMessage("/w " & Opponent & " Board Setup: " & MyChess.ToString & ". You are " & IIf(MyChess.MyColor = Color.White, "Black", "White") & ". It is " & IIf(MyChess.MyTurn, IIf(MyChess.MyColor = Color.White, "White's", "Black's"), "your") & " turn.")
                MyUI.SendMessage("/w " & Opponent & " Notation: p = Pawn, u = Unmoved King or Rook (can castle), e = En Passant (target squares)")
            End If
        Next
    End Sub

    Private Sub frmChessBoard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close started by the user asks for confirmation and can be cancelled. Any other
        ' close resigns every game in progress without asking.
        If e.CloseReason = Windows.Forms.CloseReason.UserClosing Then
            Dim HasGames As Boolean = False
            For Each Page As TabPage In tbsChess.TabPages
                If DirectCast(Page.Controls(0), ChessBoard).IsPlaying Then
                    HasGames = True
                    Exit For
                End If
            Next

            If HasGames Then
                'Make sure kthe user wants to resign...
                Using MySend As New MessageFrame
                    If MySend.MsgBox(Me, ResString(ResMan.GetString("MSG_RESIGN_ALL"), Nothing), CType(MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, Microsoft.VisualBasic.MsgBoxStyle), ResMan.GetString("MSG_RESIGN_ALL_TITLE")) = MsgBoxResult.No Then
                        e.Cancel = True
                        Exit Sub
                    End If
                End Using

                'Cycle through each page and resign
                For Each MyPage As TabPage In tbsChess.TabPages
                    'Let's find the specific tab
                    Dim MyChess As ChessBoard = MyPage.Controls(0)
                    Dim MyDriver As BnetClient = MyChess.Tag
                    ' Only games still playing are resigned. The result is the opponent's win:
                    ' "0-1" when we are White, "1-0" when we are Black.
                    If MyChess.IsPlaying Then
                        MyDriver.SendMessage("/w " & MyChess.sOpponent & " " & IIf(MyChess.MyColor = Color.White, "0-1", "1-0"))
                        RemoveTab(MyChess.sOpponent)
                    End If
                Next
            End If
        Else
            'Force the board to edit everyting
            'Cycle through each page and resign
            For Each MyPage As TabPage In tbsChess.TabPages
                'Let's find the specific tab
                Dim MyChess As ChessBoard = MyPage.Controls(0)
                Dim MyDriver As BnetClient = MyChess.Tag
                If MyChess.IsPlaying Then
                    MyDriver.SendMessage("/w " & MyChess.sOpponent & " " & IIf(MyChess.MyColor = Color.White, "0-1", "1-0"))
                    RemoveTab(MyChess.sOpponent)
                End If
            Next
        End If
    End Sub

    Private Sub frmBoard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Check to make sure the form is in a region where the user can click on it!
        If Me.Location.X > My.Computer.Screen.WorkingArea.Width Or Me.Location.X < 0 Then
            Me.Location = New Point(0, Me.Location.Y)
        End If
        If Me.Location.Y > My.Computer.Screen.WorkingArea.Height Or Me.Location.Y < 0 Then
            Me.Location = New Point(Me.Location.X, 0)
        End If

        'Start checking to see what sizes the chess board can go!
        Dim MaxHeight As Integer = Screen.FromRectangle(Me.DisplayRectangle).Bounds.Height

        'Add the sizes
        cmbSize.Items.Clear()
        cmbSize.Items.Add(ResMan.GetString("BOARD_SIZE_256"))
        ' A size is offered only if the form height it produces (board + border + 110, as in
        ' cmbSize_SelectedIndexChanged) fits the screen. Example: the 512 board is offered when
        ' the screen height is at least 512 + border + 110.
        If MaxHeight >= (384 + (Me.Height - Me.DisplayRectangle.Height) + 110) Then cmbSize.Items.Add(ResMan.GetString("BOARD_SIZE_384"))
        If MaxHeight >= (512 + (Me.Height - Me.DisplayRectangle.Height) + 110) Then cmbSize.Items.Add(ResMan.GetString("BOARD_SIZE_512"))
        If MaxHeight >= (768 + (Me.Height - Me.DisplayRectangle.Height) + 110) Then cmbSize.Items.Add(ResMan.GetString("BOARD_SIZE_768"))
        If MaxHeight >= (1024 + (Me.Height - Me.DisplayRectangle.Height) + 110) Then cmbSize.Items.Add(ResMan.GetString("BOARD_SIZE_1024"))

        'Set the combo box value
        If cmbSize.Items.Count > My.Settings.Board_Size Then
            cmbSize.SelectedIndex = My.Settings.Board_Size
        Else
            cmbSize.SelectedIndex = 0
        End If
    End Sub

    Private Sub tbsChess_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles tbsChess.MouseUp
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing
        If tbsChess.TabCount > 0 Then
            'Let's find the specific tab
            For i As Integer = 0 To tbsChess.TabCount - 1
                ' Hit-tests the tab headers against the click point. Clicking a tab clears its
                ' alert mark.
                If tbsChess.GetTabRect(i).Contains(e.Location) Then
                    Dim Page As TabPage = tbsChess.TabPages(i)
                    MyPage = Page
                    MyChess = Page.Controls(0)

                    'Turn off any alerts if needed
                    SetTabValue(Page, False)
                End If
            Next

            'Middle button moves the tab AKA closes
            If (e.Button = MouseButtons.Middle) AndAlso MyChess IsNot Nothing Then
                ' Only a game in progress needs confirmation and a resign message. A finished
                ' game's tab is just closed.
                If MyChess.IsPlaying Then
                    'Make sure kthe user wants to resign...
                    Using MySend As New MessageFrame
                        If MySend.MsgBox(MyChess, ResString(ResMan.GetString("MSG_RESIGN"), MyChess.sOpponent), CType(MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, Microsoft.VisualBasic.MsgBoxStyle), ResMan.GetString("MSG_RESIGN_TITLE")) = MsgBoxResult.Yes Then
                            'Let the user resign
                            DirectCast(MyChess.Tag, BnetClient).SendMessage("/w " & MyChess.sOpponent & " " & IIf(MyChess.MyColor = Color.White, "0-1", "1-0"))

                            'Close
                            RemoveTab(MyChess.sOpponent)
                        End If
                    End Using

                Else
                    RemoveTab(MyChess.sOpponent)
                End If
            End If
        End If
    End Sub

    Private Sub cmbSize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbSize.SelectedIndexChanged
        Dim ChessBoardSize As Integer = 0
        Select Case cmbSize.SelectedIndex
            Case 0
                ChessBoardSize = 32
            Case 1
                ChessBoardSize = 48
            Case 2
                ChessBoardSize = 64
            Case 3
                ChessBoardSize = 96
            Case 4
                ChessBoardSize = 128
            Case Else
                ChessBoardSize = 32
        End Select

        'Change the tabs (if any)
        If tbsChess.TabPages.Count > 0 Then
            For Each MyTab As TabPage In tbsChess.TabPages
                Dim MyChess As ChessBoard = MyTab.Controls(0)
                MyChess.SquareSize = ChessBoardSize
                MyChess.Dock = DockStyle.Fill
            Next
        End If

        'Change the size of the form
        Dim TabSize As Integer = ChessBoardSize * 8

        ' Width is 8 squares + border + 14, and height is 8 squares + title and border + 110 for
        ' the tab strip and size row. Example: squares of 64 give a 512 board, so the form is 512
        ' + border + 14 wide.
        Me.Size = New Size(TabSize + (Me.Width - Me.DisplayRectangle.Width) + 14, TabSize + (Me.Height - Me.DisplayRectangle.Height) + 110)

        'Save it to configuration settings
        My.Settings.Board_Size = cmbSize.SelectedIndex
    End Sub

    ''' <summary>
    ''' Returns 1 when the move was accepted and the tab alerted, 0 when the board rejected it, and
    ''' 2 when there is no game with this opponent.
    ''' </summary>
    Public Function MovePiece(ByVal Opponent As String, ByVal Move As String) As Byte
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing

        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                MyPage = Page
                MyChess = Page.Controls(0)
                Exit For
            End If
        Next

        ' And evaluates both sides, which is harmless here because both are plain null checks.
        If MyChess IsNot Nothing And MyPage IsNot Nothing Then
            'Update the cess board
            If MyChess.OpponentMove(Move) = True Then
                'Alert that the opponent moved
                SetTabValue(MyPage, True)
                Return 1
            Else
                'Sorry not your turn or, notation error!
                Return 0
            End If
        Else
            'Game doesnt exist/too badyl outof synch
            Return 2
        End If
    End Function

    Public Function MyTurn(ByVal Opponent As String) As Boolean
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing

        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                MyPage = Page
                MyChess = Page.Controls(0)
                Exit For
            End If
        Next

        ' With no game for this opponent the answer is False.
        If MyChess IsNot Nothing And MyPage IsNot Nothing Then
            Return MyChess.MyTurn
        End If

        'I dont know what just happened!
        Return False
    End Function

    Public Function AskForDraw(ByVal Opponent As String) As Boolean
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing

        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                MyPage = Page
                MyChess = Page.Controls(0)
                Exit For
            End If
        Next

        If MyChess IsNot Nothing And MyPage IsNot Nothing Then
            'Make sure the user acutally wants to draw...
            Using MySend As New MessageFrame
                If MySend.MsgBox(MyChess, ResString(ResMan.GetString("MSG_DRAW_ACCEPT"), Opponent), CType(MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, Microsoft.VisualBasic.MsgBoxStyle), ResMan.GetString("MSG_DRAW_ACCEPT_TITLE")) = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            End Using
        End If

        ' With no board for this opponent the draw counts as accepted, without asking.
        Return True
    End Function

    Public Sub DeclareDraw(ByVal Opponent As String)
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing

        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                MyPage = Page
                MyChess = Page.Controls(0)
                Exit For
            End If
        Next

        If MyChess IsNot Nothing And MyPage IsNot Nothing Then
            MyChess.HandleMove(clsChess.MoveTypes.Draw, False)
        End If
    End Sub

    Public Sub DenyDraw(ByVal Opponent As String)
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing

        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                MyPage = Page
                MyChess = Page.Controls(0)
                Exit For
            End If
        Next

        If MyChess IsNot Nothing And MyPage IsNot Nothing Then
            Using MySend As New MessageFrame
                MySend.MsgBox(MyChess, ResString(ResMan.GetString("MSG_DRAW_DENIED"), Opponent), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, ResMan.GetString("MSG_DRAW_DENIED_TITLE"))
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Answering No closes this opponent's tab. The question is asked even without a board, then
    ''' owned by the main form.
    ''' </summary>
    Public Function AskForRematch(ByVal Opponent As String) As Boolean
        'Let's find the specific tab
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing

        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                MyPage = Page
                MyChess = Page.Controls(0)
                Exit For
            End If
        Next

        If MyChess IsNot Nothing And MyPage IsNot Nothing Then
            'Make sure the user wants to play again
            Using MySend As New MessageFrame
                If MySend.MsgBox(MyChess, ResString(ResMan.GetString("MSG_REMATCH"), Opponent), CType(MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, Microsoft.VisualBasic.MsgBoxStyle), ResMan.GetString("MSG_REMATCH_TITLE")) = MsgBoxResult.Yes Then
                    Return True
                Else
                    RemoveTab(Opponent)
                    Return False
                End If
            End Using
        Else
            'the server has resigned for some reason...ugh
            Using MySend As New MessageFrame
                If MySend.MsgBox(My.Forms.frmMain, ResString(ResMan.GetString("MSG_REMATCH"), Opponent), CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), ResMan.GetString("MSG_REMATCH_TITLE")) = MsgBoxResult.Yes Then
                    Return True
                Else
                    RemoveTab(Opponent)
                    Return False
                End If
            End Using
        End If


    End Function

    Public Sub DeclareResign(ByVal Opponent As String)
        Dim MyPage As TabPage = Nothing
        Dim MyChess As ChessBoard = Nothing

        'Let's find the specific tab
        For Each Page As TabPage In tbsChess.TabPages
            If String.Compare(Opponent, DirectCast(Page.Controls(0), ChessBoard).sOpponent, True) = 0 Then
                MyPage = Page
                MyChess = Page.Controls(0)
                Exit For
            End If
        Next

        If MyChess IsNot Nothing And MyPage IsNot Nothing Then
            Using MySend As New MessageFrame
                MySend.MsgBox(MyChess, ResString(ResMan.GetString("MSG_WIN_RESIGN"), Opponent), Microsoft.VisualBasic.MsgBoxStyle.Exclamation, ResMan.GetString("MSG_WIN_RESIGN_TITLE"))
            End Using

            ' The tab is removed only after the user has closed the message box.
            RemoveTab(Opponent)
        End If
    End Sub

#End Region

#Region "New chess events"

    ''' <summary>
    ''' Sends the move text exactly as the board reports it, whispered to the opponent.
    ''' </summary>
    Private Sub Chess_MadeMove(ByVal sender As Object, ByVal e As ChessBoard.MoveArgs)
        'Takes care of just sending text when a move is made
        Dim MyChess As ChessBoard = sender
        Dim UI As BnetClient = MyChess.Tag

        'Send the message made
        UI.SendMessage("/w " & MyChess.sOpponent & " " & e.sMove)
    End Sub

    ''' <summary>
    ''' Sent when the board raises NewGame, asking the opponent for a rematch.
    ''' </summary>
    Private Sub Chess_NewGame(ByVal sender As Object, ByVal e As EventArgs)
        'Once a win/draw is declared, offers for play again
        Dim MyChess As ChessBoard = sender
        Dim UI As BnetClient = MyChess.Tag

        'Send the message made
        UI.SendMessage("/w " & MyChess.sOpponent & " Play again? (Y/N)")
    End Sub

    ''' <summary>
    ''' Raised by the board's Resign event. Sends our loss and then removes the tab.
    ''' </summary>
    Private Sub Chess_Closed(ByVal sender As Object, ByVal e As EventArgs)
        Dim MyChess As ChessBoard = sender
        Dim UI As BnetClient = MyChess.Tag

        'Send the message that the player resigned
        UI.SendMessage("/w " & MyChess.sOpponent & " " & IIf(MyChess.MyColor = Color.White, "0-1", "1-0"))

        'remove the ability
        RemoveTab(MyChess.sOpponent)
    End Sub

    Private Sub Chess_Draw(ByVal sender As Object, ByVal e As EventArgs)
        Dim MyChess As ChessBoard = sender
        Dim UI As BnetClient = MyChess.Tag

        'Send the message that a draw is being declared
        UI.SendMessage("/w " & MyChess.sOpponent & " Draw? (""1/2-1/2"" for Yes, ""No Draw"" for No)")
    End Sub

    ''' <summary>
    ''' The board raises SaveAndQuit, so the tab is removed after the opponent is told.
    ''' </summary>
    Private Sub Chess_SaveAndQuit(ByVal sender As Object, ByVal e As EventArgs)
        Dim MyChess As ChessBoard = sender
        Dim UI As BnetClient = MyChess.Tag

        'Send the message that the game is being saved
        UI.SendMessage("/w " & MyChess.sOpponent & " The chess game has been saved for a later date.")

        'remove the board..it's safe to do so...
        RemoveTab(MyChess.sOpponent)
    End Sub

#End Region

End Class
