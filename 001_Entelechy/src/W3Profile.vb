Imports System.ComponentModel

Partial Public Class W3Profile
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents pnlWAR3LadderTeam As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblClanName As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents pctIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cmdIcon As System.Windows.Forms.Button

    Private Delegate Sub LoadAccountInfoCallback(ByVal bReadOnly As Boolean, ByVal InfoStrings() As String)
    Private Delegate Sub LoadAccountPacketCallback(ByVal pktRead As BNCSReader)
    Private Delegate Sub LoadClanInfoCallback(ByVal InfoStrings() As String)

    Private Sub txtField_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles txtHomepage.LinkClicked, txtAdditionalInformation.LinkClicked
        'Start the clicked link
        Process.Start(e.LinkText)
    End Sub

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
            Case Is > 9
                StartXP = 2000 + ((Level - 10) * 500)
                PrevXP = 2000 + ((Level - 9) * 500)
                NextXP = 2000 + ((Level - 8) * 500)
        End Select

        If CurrentXP > PrevXP And CurrentXP < NextXP Then
            Return 0.5 + (CurrentXP - PrevXP) / (NextXP - PrevXP) / 2
        ElseIf CurrentXP < PrevXP And CurrentXP > StartXP Then
            Return (CurrentXP - StartXP) / (PrevXP - StartXP) / 2
        Else
            Return 0.5
        End If
    End Function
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

    Private Sub pctClanInfo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pctClanInfo.Click
        'Open the Clan Info page on Battle.Net
        Process.Start("http://classic.battle.net/war3/ladder/" & IIf(CType(Me.Parent.Tag, BnetClient).Config.Account.Client.Product = BnetClient.GameType.WAR3, "war3", "w3xp") & "-clan-profile.aspx?Gateway=" & BNServerNames.GetGatewayName(CType(Me.Parent.Tag, BnetClient).Config.Server, True).Split(CChar(" "))(0) & "&ClanTag=" & lblClanName.Tag)
    End Sub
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
                    .BNCS_WARCRAFTGENERAL_Send(WID_SETICON, BitConverter.ToUInt32(System.Text.Encoding.ASCII.GetBytes(StrReverse(strIconFileName)), 0))
                End If
            End With
        End If
    End Sub
    Private Sub pctWebProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pctWebProfile.Click
        'Open the Player Web Profile page on Battle.Net
        Process.Start("http://classic.battle.net/war3/ladder/" & IIf(CType(Me.Parent.Tag, BnetClient).Config.Account.Client.Product = BnetClient.GameType.WAR3, "war3", "w3xp") & "-player-profile.aspx?Gateway=" & (BNServerNames.GetGatewayName(CType(Me.Parent.Tag, BnetClient).Config.Server, True).Split(CChar(" "))(0)) & "&PlayerName=" & lblUserName.Text)
    End Sub

    Private Sub pctIcon_LoadCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles pctIcon.LoadCompleted
        'Save the image
        If e.Error Is Nothing Then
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
End Class
