' Responds to application-wide events: it reconnects or disconnects profiles when the network
' comes or goes, and it restores and tidies settings and temporary folders at startup. At shutdown
' it starts the updater when one is staged and saves settings. Any unhandled exception gets a
' dialog built in code, which can send a report or show a prefilled manual report link. The
' handlers share My.Settings, the AppData and AppTemp folders from modConstants, and the profile
' tabs on frmMain, whose Tag each holds a BnetClient.
Imports Microsoft.VisualBasic.ApplicationServices
Imports Entelechy.modConstants

Namespace My
    Partial Class MyApplication

        ''' <summary>
        ''' On regaining the network, only profiles whose config asks for auto-connect are
        ''' reconnected; on losing it, every profile is disconnected.
        ''' </summary>
        Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            If e.IsNetworkAvailable Then
                ' Every tab's Tag must hold a BnetClient; a tab with an empty Tag would make the
                ' Config access throw inside this event.
                For Each tb As TabPage In frmMain.tbsProfiles.TabPages
                    If CType(tb.Tag, BnetClient).Config.AutoConnect Then CType(tb.Tag, BnetClient).BNCS_Connect()
                Next
            Else
                ' Clicking the menu item reuses its existing handler, so this path disconnects
                ' profiles exactly as the user's menu choice does.
                frmMain.mnuProfileAllDisconnect.PerformClick()
            End If
        End Sub

        ''' <summary>
        ''' Both the update archive and the updater must be present for the updater to start;
        ''' settings are saved afterwards either way.
        ''' </summary>
        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown
            ' The updater starts only when both Update.zip and EUp.exe exist. Both paths are
            ' quoted so folders with spaces reach it whole. The program's own path is joined with the system's
            ' separator, or Mono starts EUp with the parent folder as its base and it misses DotNetZip beside it.
            If My.Computer.FileSystem.FileExists(AppTemp & "\Update.zip") And My.Computer.FileSystem.FileExists(System.Windows.Forms.Application.StartupPath & "\EUp.exe") Then
                Process.Start(IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "EUp.exe"), "/tmp=""" & AppTemp & _
                        """ /app=""" & System.Windows.Forms.Application.StartupPath & """")
            End If
            My.Settings.Save()
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As StartupEventArgs) Handles Me.Startup
            ' Upgrade copies values from the previous version's settings; clearing the flag and
            ' saving at once stops the copy from repeating on the next start.
            If My.Settings.MustUpgrade Then
                My.Settings.Upgrade()
                My.Settings.MustUpgrade = False
                My.Settings.Save()
            End If
            If My.Settings.Splash Then
                ShowSplashScreen()
            Else
                HideSplashScreen()
            End If
            ' A Settings.bak, when present, takes the place of Settings.xml. The old file is
            ' deleted first because RenameFile fails when the target name already exists.
            If My.Computer.FileSystem.FileExists(AppData & "\Settings.bak") Then
                If My.Computer.FileSystem.FileExists(AppData & "\Settings.xml") Then
                    My.Computer.FileSystem.DeleteFile(AppData & "\Settings.xml")
                    My.Computer.FileSystem.RenameFile(AppData & "\Settings.bak", "Settings.xml")
                Else
                    My.Computer.FileSystem.RenameFile(AppData & "\Settings.bak", "Settings.xml")
                End If
            End If
            ' The "old" folder under AppTemp is removed with all its contents on every start.
            If My.Computer.FileSystem.DirectoryExists(AppTemp & "\old") Then
                My.Computer.FileSystem.DeleteDirectory(AppTemp & "\old", FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            ' Every AppData subfolder whose name begins with "0." is deleted with its contents,
            ' matching on the folder name alone rather than the full path.
            For Each sFolder As String In My.Computer.FileSystem.GetDirectories(AppData).Where(Function(sDir As String) IO.Path.GetFileName(sDir).StartsWith("0."))
                My.Computer.FileSystem.DeleteDirectory(sFolder, FileIO.DeleteDirectoryOption.DeleteAllContents)
            Next
        End Sub

        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' Assembly load failures are recognised only by this message text; they skip the
            ' dialog and always end the application.
            If e.Exception.Message.Contains("Could not load file or assembly") Then
                MsgBox("A critical file is missing. Please ensure " & My.Application.Info.ProductName & " has been fully extracted or installed." & vbCrLf & e.Exception.Message, MsgBoxStyle.Critical, "Could not load File or Assembly.")
                e.ExitApplication = True
                Exit Sub
            End If

            ' The dialog is built entirely in code, so it does not depend on any form resource
            ' that may have failed to load.
            Dim ErrorForm As New Form() With {.FormBorderStyle = Windows.Forms.FormBorderStyle.SizableToolWindow, .Text = "Error in " & My.Application.Info.ProductName, .ShowIcon = False, .MinimizeBox = False, .MaximizeBox = False, .Size = New Size(400, 250), .BackColor = Color.Black, .ForeColor = Color.White, .StartPosition = FormStartPosition.CenterParent, .MinimumSize = New Size(340, 200), .TopMost = True}
            Dim TitleLabel As New Label() With {.Font = New Font(ErrorForm.Font.FontFamily, 12, FontStyle.Bold), .Text = My.Application.Info.ProductName & " has Encountered an Error" & If(e.Exception.TargetSite Is Nothing, "", " in " & e.Exception.TargetSite.Name), .Dock = DockStyle.Fill, .AutoEllipsis = True, .TextAlign = ContentAlignment.MiddleLeft}
            Dim Pic As New PictureBox() With {.Image = System.Drawing.SystemIcons.Error.ToBitmap(), .SizeMode = PictureBoxSizeMode.AutoSize, .BackColor = Color.Transparent, .Anchor = AnchorStyles.None}
            Dim ErrorText As New TextBox() With {.ReadOnly = True, .BorderStyle = TextBoxBorder, .BackColor = Color.Black, .Text = "Error: " & e.Exception.Message, .Dock = DockStyle.Fill, .Multiline = True, .ScrollBars = ScrollBars.Vertical, .ForeColor = Color.White}
            ErrorText.Text = "Error: " & e.Exception.Message
            ' Detail after the message follows a precedence: the first stack trace line, else
            ' Source plus the target method name, else the target method name alone.
            If Not String.IsNullOrEmpty(e.Exception.StackTrace) Then
                ErrorText.Text &= vbCrLf & e.Exception.StackTrace.Split(New Char() {ControlChars.Cr, ControlChars.Lf})(0)
            ElseIf Not String.IsNullOrEmpty(e.Exception.Source) Then
                ErrorText.Text &= vbCrLf & " @ " & e.Exception.Source
                If Not e.Exception.TargetSite Is Nothing Then
                    ErrorText.Text &= "." & e.Exception.TargetSite.Name
                End If
            ElseIf Not e.Exception.TargetSite Is Nothing Then
                ErrorText.Text &= vbCrLf & " @ " & e.Exception.TargetSite.Name
            End If
            Dim ReportBox As New Button() With {.Text = "Report Error", .AutoSize = True, .Padding = New Padding(4), .Anchor = AnchorStyles.Right, .FlatStyle = FlatStyle.Flat}
            ReportBox.FlatAppearance.BorderColor = Color.White
            ReportBox.FlatAppearance.MouseDownBackColor = Color.Black
            ReportBox.FlatAppearance.MouseOverBackColor = Color.FromArgb(64, 64, 64)
            AddHandler ReportBox.Click, _
                Sub(ByVal snd As Object, ByVal ex As EventArgs)
                    ErrorForm.DialogResult = DialogResult.OK
                    ErrorForm.Close()
                End Sub
            Dim IgnoreBox As New Button() With {.Text = "Ignore and Continue", .AutoSize = True, .Padding = New Padding(4), .Anchor = AnchorStyles.Right, .FlatStyle = FlatStyle.Flat}
            IgnoreBox.FlatAppearance.BorderColor = Color.White
            IgnoreBox.FlatAppearance.MouseDownBackColor = Color.Black
            IgnoreBox.FlatAppearance.MouseOverBackColor = Color.FromArgb(64, 64, 64)
            AddHandler IgnoreBox.Click, _
                Sub(ByVal snd As Object, ByVal ex As EventArgs)
                    ErrorForm.DialogResult = DialogResult.Ignore
                    ErrorForm.Close()
                End Sub
            Dim ExitBox As New Button() With {.Text = "Exit Application", .AutoSize = True, .Padding = New Padding(4), .Anchor = AnchorStyles.Right, .FlatStyle = FlatStyle.Flat}
            ExitBox.FlatAppearance.BorderColor = Color.White
            ExitBox.FlatAppearance.MouseDownBackColor = Color.Black
            ExitBox.FlatAppearance.MouseOverBackColor = Color.FromArgb(64, 64, 64)
            AddHandler ExitBox.Click, _
                Sub(ByVal snd As Object, ByVal ex As EventArgs)
                    ErrorForm.DialogResult = DialogResult.Abort
                    ErrorForm.Close()
                End Sub
            ' Four columns (48 px icon, stretching text, two auto-sized buttons) and three rows
            ' (48 px title, stretching error text, buttons). Report spans columns 0 and 1, so it
            ' sits at the left while Ignore and Exit sit right.
            Dim ErrorGrid As New TableLayoutPanel() With {.RowCount = 3, .ColumnCount = 4, .Dock = DockStyle.Fill}
            With ErrorGrid
                .ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 48))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
                .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
                .ColumnStyles.Add(New ColumnStyle(SizeType.AutoSize))
                .RowStyles.Add(New RowStyle(SizeType.Absolute, 48))
                .RowStyles.Add(New RowStyle(SizeType.Percent, 100))
                .RowStyles.Add(New RowStyle(SizeType.AutoSize))
            End With
            ErrorForm.Controls.Add(ErrorGrid)
            With ErrorGrid.Controls
                .Add(Pic, 0, 0)
                .Add(TitleLabel, 1, 0)
                .Add(ErrorText, 1, 1)
                .Add(ReportBox, 0, 2)
                .Add(IgnoreBox, 2, 2)
                .Add(ExitBox, 3, 2)
                ErrorGrid.SetColumnSpan(TitleLabel, 3)
                ErrorGrid.SetColumnSpan(ErrorText, 3)
                ErrorGrid.SetColumnSpan(ReportBox, 2)
            End With
            ' Enter triggers Report and Esc triggers Ignore, and each runs its own Click handler
            ' to set the result.
            ErrorForm.AcceptButton = ReportBox
            ErrorForm.CancelButton = IgnoreBox
            ' Mono plays through ALSA; with no sound card its stand-in device never finishes the sound, and the
            ' player thread spins at full load, so the sound is played only where there is a card.
            If Environment.OSVersion.Platform <> PlatformID.Unix OrElse IO.Directory.Exists("/dev/snd") Then My.Computer.Audio.PlaySystemSound(Media.SystemSounds.Hand)
            ' Report, Ignore and closing with the title bar's close button (which returns Cancel)
            ' all keep the application running; only Exit ends it.
            Select Case ErrorForm.ShowDialog
                Case Windows.Forms.DialogResult.OK
                    e.ExitApplication = False
                    ' ReportIssue yields "OK" on success; any other string is shown to the user as
                    ' the failure text.
                    Dim BugID As String = MantisReporter.ReportIssue(e.Exception)
                    If BugID = "OK" Then
                        MessageBox.Show("Thank you for reporting the error." & vbCrLf & _
                                             "For details, click Help to visit the Bug Report page.", My.Application.Info.Title & " Error Report Sent!", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), "http://bugs.example/set_project.php?project_id=1", HelpNavigator.Index)
                    Else
                        Dim HelpUrl As String = "http://bugs.example/set_project.php?project_id=1&make_default=no&ref=bug_report_page.php"
                        ' A 64-bit process gives "x64", a 32-bit process on a 64-bit OS gives
                        ' "x86-64", and anything else gives "x86".
                        HelpUrl &= "?platform=" & IIf(Environment.Is64BitProcess, "x64", IIf(Environment.Is64BitOperatingSystem, "x86-64", "x86"))
                        ' Separators are written as %2526 and values are double-encoded, so both
                        ' become a plain & and plain text only after two rounds of
                        ' percent-decoding.
                        HelpUrl &= "%2526os=" & DoubleEncode(My.Computer.Info.OSFullName.Trim)
                        HelpUrl &= "%2526os_build=" & DoubleEncode(My.Computer.Info.OSVersion.Trim)
                        Dim nsum As String = e.Exception.Message
                        ' Summaries longer than 80 characters are cut to 77 plus "...", so a
                        ' 100-character message becomes exactly 80 characters.
                        If nsum.Length > 80 Then nsum = nsum.Substring(0, 77) & "..."
                        HelpUrl &= "%2526summary=" & DoubleEncode(nsum)
                        Dim HelpDesc As String = e.Exception.Message
                        If Not String.IsNullOrEmpty(e.Exception.StackTrace) Then
                            HelpDesc &= vbCrLf & e.Exception.StackTrace.Split(New Char() {ControlChars.Cr, ControlChars.Lf})(0)
                        ElseIf Not String.IsNullOrEmpty(e.Exception.Source) Then
                            HelpDesc &= vbCrLf & " @ " & e.Exception.Source
                            If Not e.Exception.TargetSite Is Nothing Then
                                HelpDesc &= "." & e.Exception.TargetSite.Name
                            End If
                        ElseIf Not e.Exception.TargetSite Is Nothing Then
                            HelpDesc &= vbCrLf & " @ " & e.Exception.TargetSite.Name
                        End If
                        ' The version is appended last so a manual report always states which
                        ' build failed.
                        HelpDesc &= vbCrLf & "Version " & My.Application.Info.Version.ToString.Trim
                        HelpUrl &= "%2526description=" & DoubleEncode(HelpDesc)
                        ' The prefilled link becomes the Help button's target, and Button2 as
                        ' default makes that Help button the focused one.
                        MessageBox.Show(BugID & vbCrLf & _
                                             "If you would like to report the error manually, please click the Help button below.", My.Application.Info.Title & " Error Report Failed!", MessageBoxButtons.OK, MessageBoxIcon.Error, _
                                             MessageBoxDefaultButton.Button2, CType(0, MessageBoxOptions), HelpUrl, HelpNavigator.Index)
                    End If
                Case Windows.Forms.DialogResult.Ignore
                    e.ExitApplication = False
                Case Windows.Forms.DialogResult.Abort
                    e.ExitApplication = True
                Case Windows.Forms.DialogResult.Cancel
                    e.ExitApplication = False
            End Select
        End Sub

        ''' <summary>
        ''' Two passes turn each escaped "%" into "%25", so the value comes out intact after being
        ''' decoded twice.
        ''' </summary>
        Private Function DoubleEncode(ByVal inString As String) As String
            Return PercentEncode(PercentEncode(inString))
        End Function

        ''' <summary>
        ''' Digits and ASCII letters pass through, a space becomes "+", and every other character
        ''' becomes "%" followed by its code as formatted by ProductKeyCodec.PadHex at width 2. For
        ''' example "a b" gives "a+b". An empty input returns an empty string.
        ''' </summary>
        Private Function PercentEncode(ByVal inString As String) As String
            Dim pString As String = String.Empty
            ' The loop walks from the end and prepends each piece, so the output keeps the input's
            ' order.
            For I As Integer = inString.Length - 1 To 0 Step -1
                Dim ch As Integer = Asc(inString(I))
                Select Case ch
                    Case 48 To 57, 65 To 90, 97 To 122
                        pString = inString(I) & pString
                    Case 32
                        pString = "+" & pString
                    Case Else
                        pString = "%" & ProductKeyCodec.PadHex(CUInt(ch), 2) & pString
                End Select
            Next
            Return pString
        End Function
    End Class
End Namespace
