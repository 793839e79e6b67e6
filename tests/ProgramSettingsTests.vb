Imports Entelechy

' Options ▸ Settings (frmSettings) saves its options to My.Settings and applies them.
Public Class ProgramSettingsTests

    <Fact>
    Public Sub OptionsAreSavedToMySettingsAndApplied()
        NewAppData()
        EnsureEngine()
        Dim s As Global.Entelechy.My.MySettings = Global.Entelechy.My.MySettings.Default
        s.Splash = False
        s.StartupUpdates = False
        s.MouseTabSwitch = False
        s.TrayIcon = False
        Dim main As frmMain = Global.Entelechy.My.MyProject.Forms.frmMain
        Try
            main.Show()
            Dim ao As frmAccountOptions = Global.Entelechy.My.MyProject.Forms.frmAccountOptions
            If ao.Visible Then ao.Close()
            main.mnuOptionsSettings.PerformClick()
            Dim fs As frmSettings = Global.Entelechy.My.MyProject.Forms.frmSettings
            Assert.True(WaitFor(Function() fs.Visible))
            fs.chk5ButtonMouse.Checked = True
            fs.chkTray.Checked = True
            fs.cmbPlayer.SelectedIndex = 1
            fs.txtPath.Text = "/opt/winamp/winamp.exe"
            fs.cmdOK.PerformClick()
            Assert.True(s.MouseTabSwitch)
            Assert.True(main.tmrMouse.Enabled)
            Assert.True(s.TrayIcon)
            Assert.True(main.trayIcon.Visible)
            Assert.Equal("Winamp", s.MediaPlayer)
            Assert.Equal("/opt/winamp/winamp.exe", s.PlayerPath)
        Finally
            ' Back to the defaults, which Apply saved over.
            s.MouseTabSwitch = False : s.TrayIcon = False : s.MediaPlayer = "LimeLight" : s.PlayerPath = String.Empty
            s.Save()
            main.Close()
            main.Dispose()
        End Try
    End Sub

End Class
