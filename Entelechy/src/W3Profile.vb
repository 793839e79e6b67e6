Imports System.ComponentModel

Partial Public Class W3Profile
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can attach to these controls;
    ''' lblClanName.Tag holds the clan tag that the clan-profile link sends.
    ''' </summary>
    Friend WithEvents pnlWAR3LadderTeam As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblClanName As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    ''' <summary>
    ''' pctIcon.Tag holds an icon code only while its portrait is being downloaded, which tells
    ''' pctIcon_LoadCompleted to write the result to the cache.
    ''' </summary>
    Friend WithEvents pctIcon As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' cmdIcon.Tag holds the icon code last shown, which becomes the selected icon when the
    ''' selection dialog opens.
    ''' </summary>
    Friend WithEvents cmdIcon As System.Windows.Forms.Button

    ''' <summary>
    ''' These delegates match the signatures of the public loaders, so each loader can re-invoke
    ''' itself on the control's own thread when it is called from another thread.
    ''' </summary>
    Private Delegate Sub LoadAccountInfoCallback(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
    Private Delegate Sub LoadAccountPacketCallback(ByVal pktRead As BNCSReader)
    Private Delegate Sub LoadClanInfoCallback(ByVal InfoStrings() As String)

    Private Sub txtField_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles txtHomepage.LinkClicked, txtAdditionalInformation.LinkClicked
        'Start the clicked link
        OpenShell(e.LinkText)
    End Sub

    ''' <summary>
    ''' Maps race indexes 0 to 5 to their resource names; any other index gives the unknown-race
    ''' text with the index as four-digit hex.
    ''' </summary>
    Private Function RaceFromIndex(ByVal Index As Integer) As String
        Select Case Index
            Case 0
                Return My.Resources.STATSTRING_W3_RACE_H
            Case 1
                Return My.Resources.STATSTRING_W3_RACE_O
            Case 2
                Return My.Resources.STATSTRING_W3_RACE_U
            Case 3
                Return My.Resources.STATSTRING_W3_RACE_N
            Case 4
                Return My.Resources.STATSTRING_W3_RACE_R
            Case 5
                Return My.Resources.STATSTRING_W3_RACE_D
            Case Else
                Return ResString(My.Resources.STATSTRING_W3_UNKNOWN, ProductKeyCodec.PadHex(CUInt(Index), 4))
        End Select
    End Function

    ''' <summary>
    ''' Gives the fill of a two-level XP bar. XP from StartXP to PrevXP fills 0 to 0.5, and XP from
    ''' PrevXP to NextXP fills 0.5 to 1. For example, at level 3 an XP of 300 gives 0.5 + 100/200/2
    ''' = 0.75, and an XP of 150 gives 50/100/2 = 0.25.
    ''' </summary>
    Private Function GetUserPercent(ByVal CurrentXP As UInt16, ByVal Level As Byte) As Double
        Dim StartXP As UInt16
        Dim PrevXP As UInt16
        Dim NextXP As UInt16

        Select Case Level
            Case 0, 1
                StartXP = 0
                PrevXP = 0
                NextXP = 100
            Case 2
                StartXP = 0
                PrevXP = 100
                NextXP = 200
            Case 3
                StartXP = 100
                PrevXP = 200
                NextXP = 400
            Case 4
                StartXP = 200
                PrevXP = 400
                NextXP = 600
            Case 5
                StartXP = 400
                PrevXP = 600
                NextXP = 900
            Case 6
                StartXP = 600
                PrevXP = 900
                NextXP = 1200
            Case 7
                StartXP = 900
                PrevXP = 1200
                NextXP = 1600
            Case 8
                StartXP = 1200
                PrevXP = 1600
                NextXP = 2000
            Case 9
                StartXP = 1600
                PrevXP = 2000
                NextXP = 2500
            ' Above level 9 each step is 500 XP; level 10 gives 2000, 2500 and 3000.
            Case Is > 9
                StartXP = 2000 + ((Level - 10) * 500)
                PrevXP = 2000 + ((Level - 9) * 500)
                NextXP = 2000 + ((Level - 8) * 500)
        End Select

        ' Comparisons are strict, so XP equal to PrevXP, at or above NextXP, or at or below
        ' StartXP falls through to 0.5. Each subtraction runs only when its minuend is larger, so
        ' the unsigned values never go below zero.
        If CurrentXP > PrevXP And CurrentXP < NextXP Then
            Return 0.5 + (CurrentXP - PrevXP) / (NextXP - PrevXP) / 2
        ElseIf CurrentXP < PrevXP And CurrentXP > StartXP Then
            Return (CurrentXP - StartXP) / (PrevXP - StartXP) / 2
        Else
            Return 0.5
        End If
    End Function
    ''' <summary>
    ''' Works the same way as GetUserPercent, but with 32-bit clan XP and clan thresholds; level 5
    ''' gives 75000, 100000 and 150000.
    ''' </summary>
    Private Function GetClanPercent(ByVal CurrentXP As UInt32, ByVal Level As Byte) As Double
        Dim StartXP As UInt32
        Dim PrevXP As UInt32
        Dim NextXP As UInt32

        Select Case Level
            Case 0, 1
                StartXP = 0
                PrevXP = 0
                NextXP = 25000
            Case 2
                StartXP = 0
                PrevXP = 25000
                NextXP = 50000
            Case 3
                StartXP = 25000
                PrevXP = 50000
                NextXP = 75000
            Case 4
                StartXP = 50000
                PrevXP = 75000
                NextXP = 100000
            Case 5
                StartXP = 75000
                PrevXP = 100000
                NextXP = 150000
            Case 6
                StartXP = 100000
                PrevXP = 150000
                NextXP = 200000
            Case 7
                StartXP = 150000
                PrevXP = 200000
                NextXP = 250000
            Case 8
                StartXP = 200000
                PrevXP = 250000
                NextXP = 300000
            Case 9
                StartXP = 250000
                PrevXP = 300000
                NextXP = 350000
            ' Above level 9 each step is 100000 XP; level 10 gives 250000, 350000 and 450000.
            Case Is > 9
                StartXP = 250000 + ((Level - 10) * 100000)
                PrevXP = 250000 + ((Level - 9) * 100000)
                NextXP = 250000 + ((Level - 8) * 100000)
        End Select

        If CurrentXP > PrevXP And CurrentXP < NextXP Then
            Return 0.5 + (CurrentXP - PrevXP) / (NextXP - PrevXP) / 2
        ElseIf CurrentXP < PrevXP And CurrentXP > StartXP Then
            Return (CurrentXP - StartXP) / (PrevXP - StartXP) / 2
        Else
            Return 0.5
        End If
    End Function

    Private Sub pnlWAR3LadderTeamList_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pnlWAR3LadderTeam.SizeChanged
        'Compensate for the losses in the width from the automatic scrollbar
        pnlWAR3LadderTeam.Padding = New Padding(0, 0, 1, 0)
    End Sub

    ''' <summary>
    ''' The client owning this control is read from the parent's Tag. The product chooses between
    ''' the war3 and w3xp pages, and only the first word of the gateway name goes into the query.
    ''' </summary>
    Private Sub pctClanInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pctClanInfo.Click
        'Open the Clan Info page on Battle.Net
        OpenShell("http://classic.battle.net/war3/ladder/" & IIf(CType(Me.Parent.Tag, BnetClient).Config.Account.Client.Product = BnetClient.GameType.WAR3, "war3", "w3xp") & "-clan-profile.aspx?Gateway=" & BNServerNames.GetGatewayName(CType(Me.Parent.Tag, BnetClient).Config.Server, True).Split(CChar(" "))(0) & "&ClanTag=" & lblClanName.Tag)
    End Sub
    ''' <summary>
    ''' The dialog opens showing the current icon. On OK, an empty choice sends 0, and any other
    ''' choice is sent as a packed four-character code.
    ''' </summary>
    Private Sub cmdIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdIcon.Click
        'Show the icon selection box
        frmW3IconSelection.Tag = Me.Parent.Tag
        frmW3IconSelection.CurrentIcon = CStr(cmdIcon.Tag)
        If frmW3IconSelection.ShowDialog(CType(Me.ParentForm, System.Windows.Forms.IWin32Window)) = DialogResult.OK Then
            Dim strIconFileName As String = frmW3IconSelection.CurrentIcon
            With CType(Me.Parent.Tag, BnetClient)
                If String.IsNullOrEmpty(strIconFileName) Then
                    .BNCS_WARCRAFTGENERAL_Send(WID_SETICON, 0%)
                Else
                    ' BitConverter reads four bytes, so the name needs at least four ASCII
                    ' characters. After the reversal, those four bytes are the name's last four
                    ' characters in reverse order, which puts the final character in the low byte.
                    .BNCS_WARCRAFTGENERAL_Send(WID_SETICON, BitConverter.ToUInt32(System.Text.Encoding.ASCII.GetBytes(StrReverse(strIconFileName)), 0))
                End If
            End With
        End If
    End Sub
    Private Sub pctWebProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pctWebProfile.Click
        'Open the Player Web Profile page on Battle.Net
        OpenShell("http://classic.battle.net/war3/ladder/" & IIf(CType(Me.Parent.Tag, BnetClient).Config.Account.Client.Product = BnetClient.GameType.WAR3, "war3", "w3xp") & "-player-profile.aspx?Gateway=" & (BNServerNames.GetGatewayName(CType(Me.Parent.Tag, BnetClient).Config.Server, True).Split(CChar(" "))(0)) & "&PlayerName=" & lblUserName.Text)
    End Sub

    ''' <summary>
    ''' Runs when a download started by ShowIcon finishes. A failure shows the error image, and a
    ''' success is saved under the same path that ShowIcon checks first.
    ''' </summary>
    Private Sub pctIcon_LoadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles pctIcon.LoadCompleted
        'Save the image
        If e.Error Is Nothing Then
            ' The Tag is set only for downloads, so an image that was itself loaded from the cache
            ' is not written back.
            If pctIcon.Tag IsNot Nothing Then
                If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "\WAR3\Portrait") = False Then
                    My.Computer.FileSystem.CreateDirectory(Icons_Temp & "\WAR3\Portrait")
                End If
                pctIcon.Image.Save(Icons_Temp & "\WAR3\Portrait\" & IIf(CType(Me.Parent.Tag, BnetClient).Config.Account.Client.Product = BnetClient.GameType.WAR3, "WAR3", "W3XP") & "_" & pctIcon.Tag & ".gif")
            End If
        Else
            pctIcon.Image = pctIcon.ErrorImage
        End If
    End Sub

    ' The Play tabs' label names per race in record order (RaceFromIndex 0-4), then Tournament.
    Private Shared ReadOnly RaceLabels() As String = {"Human", "Orc", "Undead", "NightElf", "Random", "Tournament"}
    ''' <summary>
    ''' Indexed by the numeric clan rank from LoadClanInfo; rank 0 shows Initiate.
    ''' </summary>
    Private Shared ReadOnly ClanRanks() As String = {"Initiate", "Peon", "Grunt", "Shaman", "Chieftain"}

    ''' <summary>Homepage (0, profile\location) and Additional Information (1, profile\description); editable for one's own account.</summary>
    Public Sub LoadProfileInfo(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
        ' Control members have to be set on the thread that owns the control, so a call from
        ' another thread is marshalled over and the original call returns.
        If InvokeRequired Then
            Invoke(New LoadAccountInfoCallback(AddressOf LoadProfileInfo), bReadOnly, InfoStrings)
            Return
        End If
        ' InfoStrings must hold at least two entries.
        txtHomepage.Text = DeCensor(InfoStrings(0))
        txtAdditionalInformation.Text = DeCensor(InfoStrings(1))
        txtHomepage.ReadOnly = bReadOnly
        txtAdditionalInformation.ReadOnly = bReadOnly
    End Sub

    ''' <summary>Clan name (0), tag (1), rank 0-4 (2) and join date (3), from CLANMEMBERINFORMATION.</summary>
    Public Sub LoadClanInfo(ByVal InfoStrings() As String)
        If InvokeRequired Then
            ' The array is wrapped in an object array because Invoke takes a parameter array. A
            ' String() passed directly would be spread out as separate arguments instead of
            ' arriving as the single expected argument.
            Invoke(New LoadClanInfoCallback(AddressOf LoadClanInfo), New Object() {InfoStrings})
            Return
        End If
        lblClanName.Text = InfoStrings(0)
        lblClanName.Tag = InfoStrings(1)
        ' CInt needs a numeric rank string. Ranks past the end of the table are shown as the raw
        ' number.
        lblClanRanking.Text = If(CInt(InfoStrings(2)) < ClanRanks.Length, ClanRanks(CInt(InfoStrings(2))), InfoStrings(2))
        lblJoinDate.Text = InfoStrings(3)
    End Sub

    ''' <summary>
    ''' A WARCRAFTGENERAL (0x44) user or clan record, read from its sub-command on: the icon (user), the ladder
    ''' records with their XP bars, the race records and (user) the team records.
    ''' </summary>
    Public Sub LoadRecordPacket(ByVal pktRead As BNCSReader)
        If InvokeRequired Then
            Invoke(New LoadAccountPacketCallback(AddressOf LoadRecordPacket), pktRead)
            Return
        End If
        ' The packet has to be read strictly in field order; skipping a read shifts every field
        ' after it. The first byte picks between the user and clan layouts.
        Dim User As Boolean = pktRead.ReadByte = WID_USERRECORD
        pktRead.ReadUInt32() ' cookie
        ' Only user records carry an icon code, and they carry it just after the cookie.
        If User Then ShowIcon(BnetClient.CodeString(pktRead.ReadUInt32))
        Dim Ladder As TableLayoutPanel = If(User, pnlWAR3LadderPersonal, pnlWAR3LadderClan)
        ' Clearing first keeps records from an earlier packet from piling up in the panel.
        Ladder.Controls.Clear()
        Ladder.RowStyles.Clear()
        ' The loop bound is read once, before the first pass, so this single byte is the record
        ' count; a count of 0 adds nothing.
        For i As Integer = 1 To pktRead.ReadByte
            Dim Type As String = BnetClient.CodeString(pktRead.ReadUInt32)
            ' User records hold wins and XP as 16-bit values and clan records hold them as 32-bit
            ' values. Losses are 16-bit in both layouts.
            Dim Wins As UInteger = If(User, pktRead.ReadUInt16, pktRead.ReadUInt32)
            Dim Losses As UShort = pktRead.ReadUInt16
            Dim Level As Byte = pktRead.ReadByte
            pktRead.ReadByte() ' hours
            Dim XP As UInteger = If(User, pktRead.ReadUInt16, pktRead.ReadUInt32)
            Dim Rank As UInteger = pktRead.ReadUInt32
            AddLadderRecord(Ladder, Type, Wins, Losses, Level, Rank, If(User, GetUserPercent(CUShort(XP), Level), GetClanPercent(XP, Level)), String.Empty)
        Next

        Dim Play As TableLayoutPanel = If(User, pnlWAR3PlayPersonal, pnlWAR3PlayClan)
        Dim Prefix As String = If(User, "lblWAR3PlayPersonal", "lblWAR3PlayClan")
        Dim TotalWins, TotalLosses As Integer
        ' Every win/loss pair is read, even beyond the known labels, so that the team section that
        ' follows stays aligned.
        For i As Integer = 0 To pktRead.ReadByte - 1
            Dim Wins As Integer = pktRead.ReadUInt16
            Dim Losses As Integer = pktRead.ReadUInt16
            If i >= RaceLabels.Length Then Continue For
            ' The totals cover only the five race rows; the sixth, Tournament, is shown but left
            ' out of the sum.
            If i < 5 Then
                Play.Controls(Prefix & RaceLabels(i)).Text = RaceFromIndex(i)
                TotalWins += Wins
                TotalLosses += Losses
            End If
            ShowRecord(Play, Prefix & RaceLabels(i), Wins, Losses)
        Next
        ShowRecord(Play, Prefix & "Total", TotalWins, TotalLosses)
        ' Clan records end after the race section; only user records go on to the team ladder.
        If Not User Then Exit Sub

        pnlWAR3LadderTeam.Controls.Clear()
        pnlWAR3LadderTeam.RowStyles.Clear()
        For i As Integer = 1 To pktRead.ReadByte
            Dim Type As String = BnetClient.CodeString(pktRead.ReadUInt32)
            Dim Wins As UShort = pktRead.ReadUInt16
            Dim Losses As UShort = pktRead.ReadUInt16
            Dim Level As Byte = pktRead.ReadByte
            pktRead.ReadByte() ' hours
            Dim XP As UShort = pktRead.ReadUInt16
            Dim Rank As UInteger = pktRead.ReadUInt32
            ' Each team record also carries a 64-bit last-game time and a count-prefixed list of
            ' partner names as null-terminated strings.
            Dim LastGame As Date = UInt64ToDate(pktRead.ReadUInt64).ToLocalTime
            Dim Partners As New List(Of String)
            For j As Integer = 1 To pktRead.ReadByte
                Partners.Add(pktRead.ReadCString)
            Next
            AddLadderRecord(pnlWAR3LadderTeam, Type, Wins, Losses, Level, Rank, GetUserPercent(XP, Level), "with " & String.Join(", ", Partners) & ", last game " & LastGame.ToString("M/dd/yyyy"))
        Next
    End Sub

    ''' <summary>One ladder record in a ladder panel: its line and its XP bar.</summary>
    Private Sub AddLadderRecord(ByVal Panel As TableLayoutPanel, ByVal Type As String, ByVal Wins As UInteger, ByVal Losses As UInteger, ByVal Level As Byte, ByVal Rank As UInteger, ByVal XPPercent As Double, ByVal Note As String)
        ' The Type code is trimmed, and rank 0 is left out. A level 5 record with 12 wins, 3
        ' losses and rank 40 reads "level 5, 12-3, rank #40"; a note, if any, goes on a second
        ' line.
        Panel.Controls.Add(New Label With {.AutoSize = True, .ForeColor = Color.White, .Text = Type.Trim & ": level " & Level & ", " & Wins & "-" & Losses & If(Rank > 0, ", rank #" & Rank, String.Empty) & If(Note.Length > 0, vbCrLf & Note, String.Empty)})
        ' The fraction is clamped to 0 to 100 before it is set, because ProgressBar rejects values
        ' outside its range.
        Panel.Controls.Add(New ProgressBar With {.Value = CInt(Math.Max(0, Math.Min(100, XPPercent * 100))), .Height = 8, .Dock = DockStyle.Top})
    End Sub

    ''' <summary>Wins, losses and win percentage of one row of a Play panel.</summary>
    Private Sub ShowRecord(ByVal Play As TableLayoutPanel, ByVal Row As String, ByVal Wins As Integer, ByVal Losses As Integer)
        ' The row name is a prefix; the three labels it names must exist in the panel or the
        ' lookup returns nothing.
        Play.Controls(Row & "Wins").Text = Wins.ToString
        Play.Controls(Row & "Losses").Text = Losses.ToString
        ' Integer division truncates the percentage, so 2 wins and 1 loss show 66%. A row with no
        ' games shows 0% rather than dividing by zero.
        Play.Controls(Row & "Percent").Text = If(Wins + Losses = 0, 0, Wins * 100 \ (Wins + Losses)) & "%"
    End Sub

    ''' <summary>The icon's portrait, from the cache or downloaded (pctIcon_LoadCompleted caches it); the default icon shows the initial image.</summary>
    Private Sub ShowIcon(ByVal Icon As String)
        cmdIcon.Tag = Icon
        ' Cleared first, so a cache hit or an empty icon code cannot trigger the saving in
        ' pctIcon_LoadCompleted.
        pctIcon.Tag = Nothing
        Dim Product As String = IIf(CType(Me.Parent.Tag, BnetClient).Config.Account.Client.Product = BnetClient.GameType.WAR3, "WAR3", "W3XP")
        Dim Cached As String = Icons_Temp & "\WAR3\Portrait\" & Product & "_" & Icon & ".gif"
        If Icon.Length = 0 Then
            pctIcon.Image = pctIcon.InitialImage
        ElseIf My.Computer.FileSystem.FileExists(Cached) Then
            ' The bytes are read into memory rather than opened with Image.FromFile, so the cached
            ' file is not held open while the image is displayed.
            pctIcon.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Cached)))
        Else
            pctIcon.Tag = Icon
            ' Loading is asynchronous; pctIcon_LoadCompleted shows the error image or caches the
            ' portrait under the same Product_Icon name.
            pctIcon.LoadAsync("http://classic.battle.net/war3/ladder/portraits/animated/" & Product & "/" & Icon & ".gif")
        End If
    End Sub
End Class
