' Fills this profile control with an account's text fields and its game records for three
' products, and each entry point first moves itself onto the UI thread. LoadProfileInfo puts
' either read-only viewers (gw*) or editable text boxes into the same pnlProfile cells, depending
' on bReadOnly, and passes each of the four strings through DeCensor before showing it.
' LoadSTARInfo, LoadSEXPInfo and LoadJSTRInfo read one 13-slot array layout. Each shows or hides
' its own tab in tbsRecord, builds label text from resource strings through ResString, and then
' calls tabRecord_SelectedIndexChanged. TrimTo4 shortens the last-game values for those labels.
Imports Entelechy.Functions
Partial Public Class BNProfile
    Inherits System.Windows.Forms.UserControl

    '    [0] =  "sex" 
    '    [1] =  "age" 
    '    [2] =  "location" 
    '    [3] =  "description" 
    Public Sub LoadProfileInfo(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
        ' Invoke is synchronous, so a worker-thread caller waits until the UI thread has
        ' re-entered this method with the same arguments and finished.
        If InvokeRequired Then
            Invoke(New LoadAccountInfoCallback(AddressOf LoadProfileInfo), bReadOnly, InfoStrings)
        Else
            ' Read-only layout: the text box in each cell is removed if present, and the matching
            ' viewer goes into the same (column, row) slot that the editable branch uses, so the
            ' two sets of controls swap places. Location and description span three columns.
            If bReadOnly Then
                If pnlProfile.Controls.Contains(txtSex) Then pnlProfile.Controls.Remove(txtSex)
                pnlProfile.Controls.Add(gwSex, 1, 0)
                If pnlProfile.Controls.Contains(txtAge) Then pnlProfile.Controls.Remove(txtAge)
                pnlProfile.Controls.Add(gwAge, 3, 0)
                If pnlProfile.Controls.Contains(txtLocation) Then pnlProfile.Controls.Remove(txtLocation)
                pnlProfile.Controls.Add(gwLocation, 1, 1)
                pnlProfile.SetColumnSpan(gwLocation, 3)
                If pnlProfile.Controls.Contains(txtDescription) Then pnlProfile.Controls.Remove(txtDescription)
                pnlProfile.Controls.Add(gwDescription, 1, 2)
                pnlProfile.SetColumnSpan(gwDescription, 3)

                ' Margin, dock, border and CSS are reapplied on every read-only call, not only the
                ' first time the viewers are placed.
                gwSex.Margin = New Padding(3, 4, 3, 4)
                gwAge.Margin = New Padding(3, 4, 3, 4)
                gwLocation.Margin = New Padding(3, 4, 3, 4)
                gwDescription.Margin = New Padding(3, 4, 3, 4)

                gwSex.Dock = DockStyle.Fill
                gwAge.Dock = DockStyle.Fill
                gwLocation.Dock = DockStyle.Fill
                gwDescription.Dock = DockStyle.Fill

                gwSex.BorderStyle = BorderStyle.Fixed3D
                gwAge.BorderStyle = BorderStyle.Fixed3D
                gwLocation.BorderStyle = BorderStyle.Fixed3D
                gwDescription.BorderStyle = BorderStyle.Fixed3D

                gwSex.SetCSS(ProfileCSS)
                gwAge.SetCSS(ProfileCSS)
                gwLocation.SetCSS(ProfileCSS)
                gwDescription.SetCSS(ProfileCSS)

                gwSex.Clear()
                ' Before the viewers have loaded (the control not shown yet) the text is filled in
                ' once gwSex has loaded, so the first call is not lost.
                If Not gwSex.IsLoaded Then
                    ' Retry starts as Nothing so the lambda can refer to itself and unsubscribe,
                    ' which makes it fire once. BeginInvoke queues the re-entry instead of running
                    ' the whole load inside the Loaded event. Readiness is judged by gwSex alone.
                    Dim Retry As GeckoChat.LoadedEventHandler = Nothing
                    Retry = Sub()
                                RemoveHandler gwSex.Loaded, Retry
                                BeginInvoke(New LoadAccountInfoCallback(AddressOf LoadProfileInfo), bReadOnly, InfoStrings)
                            End Sub
                    AddHandler gwSex.Loaded, Retry
                    Return
                End If

                ' Each CRLF-separated line becomes its own AddChat entry, so "a" CRLF "b" gives
                ' two entries. An empty string still gives one empty entry, and a lone LF is not a
                ' split point.
                For Each sTmp As String In Split(DeCensor(InfoStrings(0)), vbCrLf)
                    gwSex.AddChat(GeckoChat.ChatType.None, String.Empty, sTmp, Nothing, Nothing, Nothing)
                Next
                ' The other three viewers are cleared only here, after the gwSex readiness check
                ' has passed.
                gwAge.Clear()
                For Each sTmp As String In Split(DeCensor(InfoStrings(1)), vbCrLf)
                    gwAge.AddChat(GeckoChat.ChatType.None, String.Empty, sTmp, Nothing, Nothing, Nothing)
                Next
                gwLocation.Clear()
                For Each sTmp As String In Split(DeCensor(InfoStrings(2)), vbCrLf)
                    gwLocation.AddChat(GeckoChat.ChatType.None, String.Empty, sTmp, Nothing, Nothing, Nothing)
                Next
                gwDescription.Clear()
                For Each sTmp As String In Split(DeCensor(InfoStrings(3)), vbCrLf)
                    gwDescription.AddChat(GeckoChat.ChatType.None, String.Empty, sTmp, Nothing, Nothing, Nothing)
                Next

                ' The I-beam cursor is set after the text is filled, on every read-only load.
                gwAge.Cursor = Cursors.IBeam
                gwSex.Cursor = Cursors.IBeam
                gwLocation.Cursor = Cursors.IBeam
                gwDescription.Cursor = Cursors.IBeam
            Else
                ' Editable layout mirrors the read-only branch: viewers are removed and the text
                ' boxes go into the same cells and spans.
                If pnlProfile.Controls.Contains(gwSex) Then pnlProfile.Controls.Remove(gwSex)
                pnlProfile.Controls.Add(txtSex, 1, 0)
                If pnlProfile.Controls.Contains(gwAge) Then pnlProfile.Controls.Remove(gwAge)
                pnlProfile.Controls.Add(txtAge, 3, 0)
                If pnlProfile.Controls.Contains(gwLocation) Then pnlProfile.Controls.Remove(gwLocation)
                pnlProfile.Controls.Add(txtLocation, 1, 1)
                pnlProfile.SetColumnSpan(txtLocation, 3)
                If pnlProfile.Controls.Contains(gwDescription) Then pnlProfile.Controls.Remove(gwDescription)
                pnlProfile.Controls.Add(txtDescription, 1, 2)
                pnlProfile.SetColumnSpan(txtDescription, 3)

                txtSex.Dock = DockStyle.Fill
                txtAge.Dock = DockStyle.Fill
                txtLocation.Dock = DockStyle.Fill
                txtDescription.Dock = DockStyle.Fill

                ' DoEvents processes queued window messages, which can run other event handlers,
                ' before the text is assigned to the newly placed boxes.
                Application.DoEvents()

                ' The whole decensored string, CRLFs included, goes into Text unsplit, unlike the
                ' viewer branch.
                txtSex.Text = DeCensor(InfoStrings(0))
                txtAge.Text = DeCensor(InfoStrings(1))
                txtLocation.Text = DeCensor(InfoStrings(2))
                txtDescription.Text = DeCensor(InfoStrings(3))

                ' Fixed colours are set on every editable load; no CSS is applied to the text
                ' boxes.
                txtSex.BackColor = Color.Black
                txtSex.ForeColor = Color.White
                txtAge.BackColor = Color.Black
                txtAge.ForeColor = Color.White
                txtLocation.BackColor = Color.Black
                txtLocation.ForeColor = Color.White
                txtDescription.BackColor = Color.Black
                txtDescription.ForeColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns at most the first four characters, e.g. "ABCDEF" gives "ABCD", while "AB" and "ABCD"
    ''' come back unchanged. A Nothing argument throws on Length.
    ''' </summary>
    Private Function TrimTo4(ByVal sTmp As String) As String
        If sTmp.Length > 4 Then
            Return sTmp.Substring(0, 4)
        Else
            Return sTmp
        End If
    End Function
    Public Sub LoadSTARInfo(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
        ' The check uses txtSex's thread rather than the control's own. BeginInvoke does not wait,
        ' and the Return stops the calling thread from touching any controls.
        If txtSex.InvokeRequired Then
            Me.BeginInvoke(New LoadAccountInfoCallback(AddressOf LoadSTARInfo), bReadOnly, InfoStrings)
            Return
        End If

        '    [0] =  "NR.Wins"
        '    [1] =  "NR.Losses"
        '    [2] =  "NR.Disconnects"
        '    [3] =  "NR.LastGame"
        '    [4] =  "LastGameTimeValue"
        '    [5] =  "R.Wins"
        '    [6] =  "R.Losses"
        '    [7] =  "R.Disconnects"
        '    [8] =  "R.LastGame"
        '    [9] =  "LastGamePlayedTimeValue"
        '    [10] = "R.Rating"
        '    [11] = "R.HighestRating"
        '    [12] = "R.Rank"

        If InfoStrings(3) = String.Empty And InfoStrings(8) = String.Empty Then
            ' The tab is hidden only when both last-game slots, [3] and [8], are empty. When it is
            ' missing, Add puts it at the end of TabPages, so the tab order follows the order of
            ' the load calls.
            If tbsRecord.TabPages.Contains(tabSTAR) Then tbsRecord.TabPages.Remove(tabSTAR)
        Else
            If Not tbsRecord.TabPages.Contains(tabSTAR) Then tbsRecord.TabPages.Add(tabSTAR)

            ' A blank win, loss or disconnect count is shown as "0". IIf evaluates every argument,
            ' so on the last-game lines TrimTo4 and FTStrToDate run on [3]/[4] even when the
            ' LAST_NEVER text is chosen.
            lblSTARNormalRecord.Text = ResString(ResMan.GetString("lblSTARNormalRecord.Text"), IIf(InfoStrings(0) = String.Empty, "0", InfoStrings(0)), IIf(InfoStrings(1) = String.Empty, "0", InfoStrings(1)))
            lblSTARNormalDisconnects.Text = ResString(ResMan.GetString("lblSTARNormalDisconnects.Text"), IIf(InfoStrings(2) = String.Empty, "0", InfoStrings(2)))
            ' The date format gives the month with no leading zero, a two-digit day, the year with
            ' at least three digits and a 24-hour time.
            lblSTARNormalLastGame.Text = ResString(ResMan.GetString("lblSTARNormalLastGame.Text"), IIf(InfoStrings(3) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), TrimTo4(InfoStrings(3)), FTStrToDate(InfoStrings(4)).ToString("M/dd/yyy HH:mm"))))

            ' Ladder slots [5] to [9] follow the same pattern as normal slots [0] to [4].
            lblSTARLadderRecord.Text = ResString(ResMan.GetString("lblSTARLadderRecord.Text"), IIf(InfoStrings(5) = String.Empty, "0", InfoStrings(5)), IIf(InfoStrings(6) = String.Empty, "0", InfoStrings(6)))
            lblSTARLadderDisconnects.Text = ResString(ResMan.GetString("lblSTARLadderDisconnects.Text"), IIf(InfoStrings(7) = String.Empty, "0", InfoStrings(7)))
            lblSTARLadderLastGame.Text = ResString(ResMan.GetString("lblSTARLadderLastGame.Text"), IIf(InfoStrings(8) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), TrimTo4(InfoStrings(8)), FTStrToDate(InfoStrings(9)).ToString("M/dd/yyy HH:mm"))))
            ' The rating is shown as received. A blank highest rating leaves its label empty
            ' instead of showing a placeholder.
            lblSTARLadderRatingValue.Text = IIf(InfoStrings(10) = String.Empty, ResMan.GetString("RATING_NONE"), InfoStrings(10))
            lblSTARLadderRatingHigh.Text = IIf(InfoStrings(11) = String.Empty, String.Empty, ResString(ResMan.GetString("lblSTARLadderRatingHigh.Text"), InfoStrings(11)))
            ' A rank of "" or "0" shows RANK_NONE, and any other value gets a "#" prefix, e.g.
            ' "12" becomes "#12".
            lblSTARLadderRankValue.Text = IIf(InfoStrings(12) = String.Empty Or InfoStrings(12) = "0", ResMan.GetString("RANK_NONE"), "#" & InfoStrings(12))
        End If

        ' The tab-change handler is called directly with placeholder sender and arguments, so
        ' whatever it does runs after the tab set may have changed.
        tabRecord_SelectedIndexChanged(New Object, New EventArgs)
    End Sub

    ''' <summary>
    ''' Same slot layout and rules as LoadSTARInfo, applied to tabSEXP and its labels.
    ''' </summary>
    Public Sub LoadSEXPInfo(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
        If txtSex.InvokeRequired Then
            Me.BeginInvoke(New LoadAccountInfoCallback(AddressOf LoadSEXPInfo), bReadOnly, InfoStrings)
            Return
        End If

        ' Hides tabSEXP only when both last-game slots are blank, as for the other products.
        If InfoStrings(3) = String.Empty And InfoStrings(8) = String.Empty Then
            If tbsRecord.TabPages.Contains(tabSEXP) Then tbsRecord.TabPages.Remove(tabSEXP)
        Else
            If Not tbsRecord.TabPages.Contains(tabSEXP) Then tbsRecord.TabPages.Add(tabSEXP)

            lblSEXPNormalRecord.Text = ResString(ResMan.GetString("lblSEXPNormalRecord.Text"), IIf(InfoStrings(0) = String.Empty, "0", InfoStrings(0)), IIf(InfoStrings(1) = String.Empty, "0", InfoStrings(1)))
            lblSEXPNormalDisconnects.Text = ResString(ResMan.GetString("lblSEXPNormalDisconnects.Text"), IIf(InfoStrings(2) = String.Empty, "0", InfoStrings(2)))
            lblSEXPNormalLastGame.Text = ResString(ResMan.GetString("lblSEXPNormalLastGame.Text"), IIf(InfoStrings(3) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), TrimTo4(InfoStrings(3)), FTStrToDate(InfoStrings(4)).ToString("M/dd/yyy HH:mm"))))

            lblSEXPLadderRecord.Text = ResString(ResMan.GetString("lblSEXPLadderRecord.Text"), IIf(InfoStrings(5) = String.Empty, "0", InfoStrings(5)), IIf(InfoStrings(6) = String.Empty, "0", InfoStrings(6)))
            lblSEXPLadderDisconnects.Text = ResString(ResMan.GetString("lblSEXPLadderDisconnects.Text"), IIf(InfoStrings(7) = String.Empty, "0", InfoStrings(7)))
            lblSEXPLadderLastGame.Text = ResString(ResMan.GetString("lblSEXPLadderLastGame.Text"), IIf(InfoStrings(8) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), TrimTo4(InfoStrings(8)), FTStrToDate(InfoStrings(9)).ToString("M/dd/yyy HH:mm"))))
            lblSEXPLadderRatingValue.Text = IIf(InfoStrings(10) = String.Empty, ResMan.GetString("RATING_NONE"), InfoStrings(10))
            lblSEXPLadderRatingHigh.Text = IIf(InfoStrings(11) = String.Empty, String.Empty, ResString(ResMan.GetString("lblSEXPLadderRatingHigh.Text"), InfoStrings(11)))
            lblSEXPLadderRankValue.Text = IIf(InfoStrings(12) = String.Empty Or InfoStrings(12) = "0", ResMan.GetString("RANK_NONE"), "#" & InfoStrings(12))
        End If

        ' Refreshes through the tab-change handler after tabSEXP may have been added or removed.
        tabRecord_SelectedIndexChanged(New Object, New EventArgs)
    End Sub

    ''' <summary>
    ''' Same slot layout and rules again, for tabJSTR and its labels.
    ''' </summary>
    Public Sub LoadJSTRInfo(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
        If txtSex.InvokeRequired Then
            Me.BeginInvoke(New LoadAccountInfoCallback(AddressOf LoadJSTRInfo), bReadOnly, InfoStrings)
            Return
        End If

        ' tabJSTR is kept or removed on the same two last-game slots.
        If InfoStrings(3) = String.Empty And InfoStrings(8) = String.Empty Then
            If tbsRecord.TabPages.Contains(tabJSTR) Then tbsRecord.TabPages.Remove(tabJSTR)
        Else
            If Not tbsRecord.TabPages.Contains(tabJSTR) Then tbsRecord.TabPages.Add(tabJSTR)

            lblJSTRNormalRecord.Text = ResString(ResMan.GetString("lblJSTRNormalRecord.Text"), IIf(InfoStrings(0) = String.Empty, "0", InfoStrings(0)), IIf(InfoStrings(1) = String.Empty, "0", InfoStrings(1)))
            lblJSTRNormalDisconnects.Text = ResString(ResMan.GetString("lblJSTRNormalDisconnects.Text"), IIf(InfoStrings(2) = String.Empty, "0", InfoStrings(2)))
            lblJSTRNormalLastGame.Text = ResString(ResMan.GetString("lblJSTRNormalLastGame.Text"), IIf(InfoStrings(3) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), TrimTo4(InfoStrings(3)), FTStrToDate(InfoStrings(4)).ToString("M/dd/yyy HH:mm"))))

            lblJSTRLadderRecord.Text = ResString(ResMan.GetString("lblJSTRLadderRecord.Text"), IIf(InfoStrings(5) = String.Empty, "0", InfoStrings(5)), IIf(InfoStrings(6) = String.Empty, "0", InfoStrings(6)))
            lblJSTRLadderDisconnects.Text = ResString(ResMan.GetString("lblJSTRLadderDisconnects.Text"), IIf(InfoStrings(7) = String.Empty, "0", InfoStrings(7)))
            lblJSTRLadderLastGame.Text = ResString(ResMan.GetString("lblJSTRLadderLastGame.Text"), IIf(InfoStrings(8) = String.Empty, ResMan.GetString("LAST_NEVER"), ResString(ResMan.GetString("LAST_GAME"), TrimTo4(InfoStrings(8)), FTStrToDate(InfoStrings(9)).ToString("M/dd/yyy HH:mm"))))
            lblJSTRLadderRatingValue.Text = IIf(InfoStrings(10) = String.Empty, ResMan.GetString("RATING_NONE"), InfoStrings(10))
            lblJSTRLadderRatingHigh.Text = IIf(InfoStrings(11) = String.Empty, String.Empty, ResString(ResMan.GetString("lblJSTRLadderRatingHigh.Text"), InfoStrings(11)))
            ' As in the other loaders, "0" counts as no rank.
            lblJSTRLadderRankValue.Text = IIf(InfoStrings(12) = String.Empty Or InfoStrings(12) = "0", ResMan.GetString("RANK_NONE"), "#" & InfoStrings(12))
        End If

        ' The handler runs even when the tab was just removed.
        tabRecord_SelectedIndexChanged(New Object, New EventArgs)
    End Sub
End Class
