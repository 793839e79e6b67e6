''' <summary>
''' Lets the user view and edit application settings. Load copies My.Settings into the controls and
''' centres the form over frmMain. Apply writes the controls back to My.Settings, turning the combo
''' index into a player name, and pushes the tray icon and mouse timer state onto frmMain before
''' saving and rebuilding MPControls. OK runs Apply and then Cancel. Picking a player fills in a
''' default path under Program Files, and the browse button lets the user choose another executable.
''' </summary>
Public Class frmSettings
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        My.Settings.StartupUpdates = chkUpdates.Checked
        ' Previews are rebuilt only when the thumbnail setting actually changes, so an unchanged
        ' value costs no refresh.
        If My.Settings.TaskbarThumbs <> chkTaskbarThumbnails.Checked Then
            My.Settings.TaskbarThumbs = chkTaskbarThumbnails.Checked
            frmMain.RefreshPreviews()
        End If
        My.Settings.Splash = chkSplash.Checked
        My.Settings.TrayIcon = chkTray.Checked
        My.Settings.AlwaysAppData = chkAppData.Checked
        My.Settings.MinToTray = chkTrayMin.Checked
        My.Settings.MouseTabSwitch = chk5ButtonMouse.Checked
        ' These indexes match the names Load checks for. With no selection (index -1), the Case
        ' Else branch stores LimeLight.
        Select Case cmbPlayer.SelectedIndex
            Case 0
                My.Settings.MediaPlayer = "LimeLight"
            Case 1
                My.Settings.MediaPlayer = "Winamp"
            Case 2
                My.Settings.MediaPlayer = "WMP"
            Case 3
                My.Settings.MediaPlayer = "iTunes"
            Case Else
                My.Settings.MediaPlayer = "LimeLight"
        End Select
        My.Settings.PlayerPath = txtPath.Text
        frmMain.tmrMouse.Enabled = My.Settings.MouseTabSwitch
        frmMain.trayIcon.Visible = My.Settings.TrayIcon
        My.Settings.Save()
        ' MPControls is recreated after Save, so anything it reads from the settings when it is
        ' built sees the new values.
        MPControls = New clsMediaControls
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Apply runs first, so the settings are saved before Cancel closes the form.
        cmdApply.PerformClick()
        cmdCancel.PerformClick()
    End Sub

    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        chkUpdates.Checked = My.Settings.StartupUpdates
        chkTaskbarThumbnails.Checked = My.Settings.TaskbarThumbs
        chkSplash.Checked = My.Settings.Splash
        chkTray.Checked = My.Settings.TrayIcon
        chkAppData.Checked = My.Settings.AlwaysAppData
        chkTrayMin.Checked = My.Settings.MinToTray
        chk5ButtonMouse.Checked = My.Settings.MouseTabSwitch
        ' A name not listed here leaves the combo's selection as it was.
        Select Case My.Settings.MediaPlayer
            Case "LimeLight"
                cmbPlayer.SelectedIndex = 0
            Case "Winamp"
                cmbPlayer.SelectedIndex = 1
            Case "WMP"
                cmbPlayer.SelectedIndex = 2
            Case "iTunes"
                cmbPlayer.SelectedIndex = 3
        End Select
        ' This line must come after the combo assignment. Setting SelectedIndex raises
        ' cmbPlayer_SelectedIndexChanged, which replaces txtPath with a default path, so the saved
        ' path is restored here.
        txtPath.Text = My.Settings.PlayerPath

        ' For example, with frmMain at Top 100 and Height 600, and this form 300 tall, Top = 100 +
        ' 300 - 150 = 250. A negative result is clamped to 0 so the form stays on screen.
        Me.Top = CInt(frmMain.Top + frmMain.Height / 2 - Me.Height / 2)
        If Me.Top < 0 Then
            Me.Top = 0
        End If
        Me.Left = CInt(frmMain.Left + frmMain.Width / 2 - Me.Width / 2)
        If Me.Left < 0 Then
            Me.Left = 0
        End If
    End Sub

    Private Sub cmbPlayer_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPlayer.SelectedIndexChanged
        Select Case cmbPlayer.SelectedIndex
            Case 0
                txtPath.Text = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\DorbeNia Software\Lime Light Media Player\LLMP.exe"
            Case 1
                txtPath.Text = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\Winamp\Winamp.exe"
            Case 2
                txtPath.Text = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\Windows Media Player\wmplayer.exe"
            Case 3
                txtPath.Text = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\iTunes\iTunes.exe"
        End Select
    End Sub

    Private Sub cmdPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPath.Click
        Dim fd As New OpenFileDialog
        fd.CheckFileExists = True
        fd.DefaultExt = ".exe"
        fd.FileName = txtPath.Text
        fd.Filter = "Applications|*.exe|All Files|*.*"
        ' The dialog opens in the folder of the current path. With an empty path, the dialog's own
        ' default folder is used.
        If Not String.IsNullOrEmpty(txtPath.Text) Then fd.InitialDirectory = IO.Path.GetDirectoryName(txtPath.Text)
        fd.Multiselect = False
        fd.ShowHelp = False
        fd.ShowReadOnly = False
        fd.Title = "Select " & cmbPlayer.Text & " path..."
        fd.ValidateNames = True
        fd.ShowDialog(Me)
        If Not String.IsNullOrEmpty(fd.FileName) Then
            txtPath.Text = fd.FileName
        End If
    End Sub
End Class
