''' <summary>
''' Lets the user pick one icon from the list held by the BnetClient passed in through Tag, which
''' must be set before the form loads. Load fills the combo and preselects the entry matching
''' CurrentIcon. Each selection shows info text and a portrait, read from a local cache or
''' downloaded asynchronously and saved to that cache in LoadCompleted. cmdSet writes the choice
''' back to CurrentIcon, with Nothing meaning the default icon.
''' </summary>
Public Class frmW3IconSelection

    Public CurrentIcon As String

    Private bEXP As Boolean

    Private ResMan As New System.Resources.ResourceManager("Entelechy.frmW3IconSelection", System.Reflection.Assembly.GetExecutingAssembly())

    Private Sub frmW3IconSelection_Load(sender As Object, e As EventArgs) Handles Me.Load
        pctIcon.Image = pctIcon.InitialImage
        lblInfo.Text = ResMan.GetString("INFO_NONE")
        ' Selects the W3XP icon set, file prefix and download folder instead of WAR3, and must be
        ' set before PopulateCombo copies it to the combo.
        bEXP = (DirectCast(Tag, BnetClient).Config.Account.Client.Product = BnetClient.GameType.W3XP)
        PopulateCombo()
        ' If no entry matches, SelectedIndex stays -1 and the label keeps the INFO_NONE text.
        For i As Integer = 0 To cmbIcons.Items.Count - 1
            Dim c = CType(cmbIcons.Items(i), BnetClient.W3IconList)
            If c.Icon = CurrentIcon Then
                cmbIcons.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub PopulateCombo()
        cmbIcons.Items.Clear()
        cmbIcons.bEXP = bEXP
        If DirectCast(Tag, BnetClient).W3Icons IsNot Nothing Then
            For Each ico In DirectCast(Tag, BnetClient).W3Icons
                cmbIcons.Items.Add(ico)
            Next
        Else
            MsgBox(ResMan.GetString("ERR_NOLIST"), MsgBoxStyle.Critical)
            Close()
        End If
    End Sub

    Private Sub cmbIcons_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIcons.SelectedIndexChanged
        If cmbIcons.SelectedIndex > -1 Then
            pctIcon.Image = pctIcon.InitialImage
            Dim Ico As BnetClient.W3IconList = cmbIcons.SelectedItem
            If String.IsNullOrEmpty(Ico.Icon) Then
                pctIcon.Image = pctIcon.ErrorImage
                lblInfo.Text = ResMan.GetString("ERR_NOICON")
            Else
                lblInfo.Text = ResString(ResMan.GetString("INFO_ICON"), GetW3IcoName(bEXP, Ico.Icon), Ico.Wins) & IIf(Ico.Enabled = 1, String.Empty, vbNewLine & ResMan.GetString("INFO_ICON_NOTMET"))
                ' The cache path is Icons_Temp\WAR3\Portrait\<prefix>_<icon>.gif, e.g.
                ' W3XP_abc.gif for icon abc in the expansion set.
                If My.Computer.FileSystem.FileExists(Icons_Temp & "\WAR3\Portrait\" & IIf(bEXP, "W3XP", "WAR3") & "_" & Ico.Icon & ".gif") Then
                    pctIcon.Tag = Nothing
                    ' Loading through a MemoryStream keeps the cache file from being held open by
                    ' the Image.
                    pctIcon.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\WAR3\Portrait\" & IIf(bEXP, "W3XP", "WAR3") & "_" & Ico.Icon & ".gif")))
                Else
                    ' Tag carries the icon name to LoadCompleted so the download is saved under
                    ' it, and the combo stays disabled until that event re-enables it, so the
                    ' selection cannot change mid-download.
                    pctIcon.Tag = Ico.Icon
                    cmbIcons.Enabled = False
                    pctIcon.LoadAsync("http://classic.battle.net/war3/ladder/portraits/animated/" & IIf(bEXP, "W3XP", "WAR3") & "/" & Ico.Icon & ".gif")
                End If
                ' Only icons whose requirement is met (Enabled = 1) can be set.
                cmdSet.Enabled = Ico.Enabled = 1
            End If
        Else
            pctIcon.Tag = Nothing
            pctIcon.Image = pctIcon.InitialImage
            lblInfo.Text = ResMan.GetString("INFO_DEFAULT")
            cmdSet.Enabled = True
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        pctIcon.CancelAsync()
    End Sub

    Private Sub cmdSet_Click(sender As Object, e As EventArgs) Handles cmdSet.Click
        pctIcon.CancelAsync()
        If cmbIcons.SelectedIndex > -1 Then
            Dim c = CType(cmbIcons.SelectedItem, BnetClient.W3IconList)
            CurrentIcon = c.Icon
        Else
            CurrentIcon = Nothing
        End If
    End Sub

    Private Sub pctIcon_LoadCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs) Handles pctIcon.LoadCompleted
        If Not cmbIcons.Enabled Then
            cmbIcons.Enabled = True
            cmbIcons.Focus()
        End If
        If e.Error Is Nothing Then
            ' A Nothing Tag means the shown image did not come from a download, so nothing is
            ' written to the cache.
            If pctIcon.Tag IsNot Nothing Then
                If Not My.Computer.FileSystem.DirectoryExists(Icons_Temp & "\WAR3\Portrait") Then
                    My.Computer.FileSystem.CreateDirectory(Icons_Temp & "\WAR3\Portrait")
                End If
                pctIcon.Image.Save(Icons_Temp & "\WAR3\Portrait\" & IIf(bEXP, "W3XP", "WAR3") & "_" & pctIcon.Tag & ".gif")
            End If
        Else
            pctIcon.Image = pctIcon.ErrorImage
        End If
    End Sub

    Private Sub cmdDefault_Click(sender As Object, e As EventArgs) Handles cmdDefault.Click
        ' Setting -1 raises SelectedIndexChanged, whose else branch shows the default info and
        ' enables cmdSet.
        cmbIcons.SelectedIndex = -1
    End Sub

End Class
