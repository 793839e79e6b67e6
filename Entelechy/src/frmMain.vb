Imports System.Reflection
Imports Gecko
Imports Ionic.Zip
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Drawing

Public Class frmMain
#Region "Properties"
    ''' <summary>
    ''' Profile configurations, kept in the same order as tbsProfiles' tab pages: entry i belongs to
    ''' tab i, whose client has Index i. LoadProfiles sizes and fills the array, RemoveProfile drops
    ''' one entry, and a tab drag rebuilds it from the new tab order.
    ''' </summary>
    Private cfgProfiles() As BnetClient.cConfig
    ''' <summary>
    ''' Tab position that the tab context menu, the tray profile submenus and a tab drag act on; -1
    ''' means no tab. A left press or right release over a tab sets it, as does hovering a tray
    ''' profile item, and most actions that use it put it back to -1.
    ''' </summary>
    Public selProfile As Integer = -1
    ''' <summary>
    ''' Returns 0 instead of failing while cfgProfiles has not been created yet.
    ''' </summary>
    Public ReadOnly Property myProfileCount() As Integer
        Get
            If cfgProfiles Is Nothing Then Return 0
            Return cfgProfiles.Count
        End Get
    End Property
    ''' <summary>
    ''' Index must be a valid position in cfgProfiles; the array itself does the range check.
    ''' </summary>
    Public Property myProfile(ByVal Index As Integer) As BnetClient.cConfig
        Get
            Return cfgProfiles(Index)
        End Get
        Set(ByVal value As BnetClient.cConfig)
            cfgProfiles(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' True while taskbar tab thumbnails are in use. AddPreviewBitmap and RemovePreviewBitmap
    ''' recompute it, and every thumbnail update, title change and thumbnail event handler checks it
    ''' first.
    ''' </summary>
    Private bThumbs As Boolean
    ''' <summary>
    ''' One pair of thumbnail toolbar buttons is added to every tab's thumbnail by AddPreviewBitmap;
    ''' the click handlers find the tab from the window handle carried by the event.
    ''' </summary>
    Private WithEvents ttbConnect As New ThumbnailToolBarButton(My.Resources.connect, "Connect")
    Private WithEvents ttbDisconnect As New ThumbnailToolBarButton(My.Resources.disconnect, "Disconnect")

    ''' <summary>
    ''' Reads this form's own resources at run time, so menu texts such as Connect and Reconnect, or
    ''' Show and Hide, can be swapped by resource key.
    ''' </summary>
    Private ResMan As System.Resources.ResourceManager
    ''' <summary>
    ''' One flag per tab, filled at ResizeBegin: whether that client's view was scrolled to the
    ''' bottom, so Resize and ResizeEnd can scroll it back down once the layout has changed.
    ''' </summary>
    Private bBottoms() As Boolean
    ''' <summary>
    ''' Player for the MIDI resource started by PlayDREAMS; Nothing when idle, which is what stops
    ''' PlayDREAMS from starting a second copy.
    ''' </summary>
    Private DREAMS As MCIPlayer
    Private dTimer As System.Threading.Timer
    ''' <summary>
    ''' Error console window; ShowErrorConsole builds a new one when this is Nothing or has been
    ''' closed and disposed.
    ''' </summary>
    Private gwError As ChromeDialog
#End Region

#Region "Functions"
    Private Delegate Sub SelectTabCallBack(ByVal Tab As TabPage)
    ''' <summary>
    ''' Selects a tab from any thread: off the UI thread it re-posts itself with BeginInvoke and
    ''' returns without waiting for the selection.
    ''' </summary>
    Private Sub SelectTab(ByVal Tab As TabPage)
        If Me.InvokeRequired Then
            Dim d As New SelectTabCallBack(AddressOf SelectTab)
            Me.BeginInvoke(d, New Object() {(Tab)})
        Else
            tbsProfiles.SelectTab(Tab)
        End If
    End Sub
    ''' <summary>
    ''' Settings are written and clients disconnected only when Load finished (Tag "LOADED"), so a
    ''' start that failed partway never rewrites the settings file from tabs that were never
    ''' created. Whatever happens in the Try, the Finally disposes the tray icon and exits the
    ''' application.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Application.Exit below closes this form again; that inner close has nothing left to do.
        If e.CloseReason = CloseReason.ApplicationExitCall Then Exit Sub
        Try
            If Me.Tag = "LOADED" Then SaveAllSettings(True)
            ' The timers are stopped so none of their ticks touches tabs or clients after the
            ' settings have been written.
            tmrMouse.Enabled = False
            tmrPreviews.Enabled = False
            tmrTrayRefresh.Enabled = False
            tmrUpdate.Enabled = False
        Finally
            ' Disposed here, on the UI thread: left to its finalizer, the icon's window goes from another thread.
            trayIcon.Dispose()
            Application.Exit()
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the settings file from the open tabs in tab order: Settings.xml is copied to
    ''' Settings.bak, ClearSettings empties the stored profiles, then each tab's client Config is
    ''' saved under its tab position. The backup is deleted only after every save succeeded. With
    ''' bClose set, each client whose Status is above 1 is disconnected right after its settings are
    ''' saved, which is how closing the form logs every profile off.
    ''' </summary>
    Private Sub SaveAllSettings(Optional ByVal bClose As Boolean = False)
        Try
            'Create a backup first.
            If My.Computer.FileSystem.FileExists(AppData & "\Settings.xml") Then My.Computer.FileSystem.CopyFile(AppData & "\Settings.xml", AppData & "\Settings.bak", True)
            ClearSettings()
            For i As Integer = 0 To tbsProfiles.TabPages.Count - 1
                Dim client As BnetClient = tbsProfiles.TabPages(i).Tag
                SaveSettings(i, client.Config)
                ' Status above 1 is treated throughout this form as connected; 0 and 1 count as
                ' offline.
                If bClose AndAlso client.Status > 1 Then client.BNCS_Disconnect(False)
            Next
            ' Reaching this point means every profile was saved, so the backup is no longer
            ' needed.
            If My.Computer.FileSystem.FileExists(AppData() & "\Settings.bak") Then My.Computer.FileSystem.DeleteFile(AppData() & "\Settings.bak")
        Catch ex As Exception
            If My.Computer.FileSystem.FileExists(AppData() & "\Settings.bak") Then
                If My.Computer.FileSystem.FileExists(AppData() & "\Settings.xml") Then
                    Dim sCounts As String = "You shouldn't see this text."
                    Dim currentX As XElement = XElement.Load(AppData() & "\Settings.xml")
                    Dim backupX As XElement = XElement.Load(AppData() & "\Settings.bak")
                    ' Builds a line comparing how many profile elements sit under PROFILES in each
                    ' file. Example: 2 in the current file and 3 in the backup give "Current
                    ' Settings has 2 profiles." followed by "Backup Settings has 3 profiles."
                    If Not currentX.Elements("PROFILES") Is Nothing AndAlso Not currentX.Elements("PROFILES").Elements Is Nothing Then
                        If Not backupX.Elements("PROFILES") Is Nothing AndAlso Not backupX.Elements("PROFILES").Elements Is Nothing Then
                            sCounts = "Current Settings has " & currentX.Elements("PROFILES").Elements.Count & " profiles." & vbNewLine & "Backup Settings has " & backupX.Elements("PROFILES").Elements.Count & " profiles."
                        Else
                            sCounts = "Current Settings has " & currentX.Elements("PROFILES").Elements.Count & " profiles." & vbNewLine & "Backup Settings has no profiles."
                        End If
                    ElseIf Not backupX.Elements("PROFILES") Is Nothing AndAlso Not backupX.Elements("PROFILES").Elements Is Nothing Then
                        sCounts = "Current Settings has no profiles." & vbNewLine & "Backup Settings has " & backupX.Elements("PROFILES").Elements.Count & " profiles."
                    Else
                        sCounts = "Both a current and backup Settings file exist, but neither have profile data."
                    End If
                    ' Yes replaces the current file with the backup, No deletes the backup and
                    ' keeps the partly written file, Cancel opens the settings folder and leaves
                    ' both files for the user. DefaultButton2 makes No the default answer.
                    Select Case MsgBox("There was an error saving your settings..." & vbNewLine & sCounts & vbNewLine & vbNewLine & ex.Message & vbNewLine & vbNewLine & "Would you like to restore the backup?" & vbCrLf & "(Yes to replace current with backup, No to delete backup, Cancel to leave both untouched [advanced].)", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.DefaultButton2, "Settings Failure")
                        Case MsgBoxResult.Yes
                            My.Computer.FileSystem.DeleteFile(AppData() & "\Settings.xml")
                            ' RenameFile takes only the new name, so the backup becomes
                            ' Settings.xml in the same folder.
                            My.Computer.FileSystem.RenameFile(AppData() & "\Settings.bak", "Settings.xml")
                        Case MsgBoxResult.No
                            My.Computer.FileSystem.DeleteFile(AppData() & "\Settings.bak")
                        Case MsgBoxResult.Cancel
                            mnuHelpConfig.PerformClick() 'Handle it manually, advanced users only deserve this power but we shouldn't let them just wing it.
                    End Select
                Else
                    ' A backup with no Settings.xml leaves nothing to compare, so the backup
                    ' simply becomes the settings file again.
                    MsgBox("There was an error saving your settings..." & vbNewLine & "The backup will be restored. Please check your settings and try saving them again." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Settings Failure")
                    My.Computer.FileSystem.RenameFile(AppData() & "\Settings.bak", "Settings.xml")
                End If
            Else
                ' Without a backup nothing can be restored; the user is only told and the file
                ' stays as the failed save left it.
                MsgBox("There was an error saving your settings..." & vbNewLine & "No backup file exists. Please check your settings and try saving them again." & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Settings Failure")
            End If
        End Try
    End Sub
#End Region

#Region "Form Handlers"
    ''' <summary>
    ''' Start-up order matters: Gecko is initialised before its preferences are set and before
    ''' profile tabs, whose clients hold Gecko chat views, are built; FreeImage must load before
    ''' icons are parsed; servers load before profiles. Tag becomes "LOADED" only near the end, and
    ''' FormClosing, Resize, ResizeBegin and ResizeEnd do nothing until then.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If My.Settings.Splash Then frmSplash.SetStatus(My.Resources.SPLASH_INIT, False)
        ResMan = New System.Resources.ResourceManager("Entelechy.frmMain", Assembly.GetExecutingAssembly)
        Randomize()
        If My.Settings.Splash Then frmSplash.SetStatus(My.Resources.SPLASH_GECKO, False)


        'XULRunner Begin


        If My.Computer.FileSystem.FileExists(XULRunnerZip()) Then
            ' Decides whether the zip is extracted afresh. The directory's creation time records
            ' the last extraction, because it is set to Now after each one, so a zip written after
            ' that moment is newer: the old directory is deleted and re-extracted. Example:
            ' extracted yesterday, zip replaced this morning, DateDiff is positive and REX stays
            ' True.
            Dim REX As Boolean = True 'Re-Extract
            If My.Computer.FileSystem.DirectoryExists(XULRunnerDir()) Then
                If DateDiff(DateInterval.Second, My.Computer.FileSystem.GetDirectoryInfo(XULRunnerDir()).CreationTime, My.Computer.FileSystem.GetFileInfo(XULRunnerZip()).LastWriteTime) > 0 Then
                    My.Computer.FileSystem.DeleteDirectory(XULRunnerDir(), FileIO.DeleteDirectoryOption.DeleteAllContents)
                    REX = True 'Re extract.
                Else
                    REX = False 'No new update.
                End If
            Else
                REX = True 'No directory, Extract.
            End If
            Try
                Using zReader As ZipFile = New ZipFile(XULRunnerZip())
                    If REX Then
                        zReader.ExtractAll(XULRunnerDir(), ExtractExistingFileAction.OverwriteSilently) 'It might not be done, but we have to overwrite, we don't know for sure if anything happened.
                    Else
                        ' With no newer zip, extracting without overwriting still puts back any
                        ' file missing from the directory and leaves the existing ones alone.
                        zReader.ExtractAll(XULRunnerDir(), ExtractExistingFileAction.DoNotOverwrite)
                    End If
                    ' Stamps the extraction time that the next start compares with the zip's last
                    ' write time.
                    My.Computer.FileSystem.GetDirectoryInfo(XULRunnerDir()).CreationTime = Now
                End Using
            Catch ex As Exception
                MsgBox("XULRunner was not extracted to " & XULRunnerDir() & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Extraction Failed")
            End Try
            Try
                ' Without a working runtime the program cannot continue, so a failed initialise
                ' ends the process at once.
                Xpcom.Initialize(XULRunnerDir())
            Catch ex As Exception
                MsgBox("XULRunner was not correctly extracted to " & XULRunnerDir() & vbNewLine & vbNewLine & "Please ensure you have an up-to-date copy of XULRunner before running Entelechy.", MsgBoxStyle.Critical, "Missing Gecko")
                End
            End Try
        Else
            ' With no zip only a warning is shown; start-up then carries on with XULRunnerDir as
            ' it stands.
            MsgBox("XULRunner ZIP file was not found at " & XULRunnerZip() & vbNewLine & vbNewLine & "Please ensure you have an up-to-date copy of XULRunner before running Entelechy.", MsgBoxStyle.Critical, "Missing Gecko")
        End If


        'XULRunner End


        Try
            ' A failure here is only printed to the debug output, and the browser keeps its
            ' default preferences.
            GeckoPreferences.User("general.useragent.override") = UserAgent()
            GeckoPreferences.User("browser.startup.homepage") = "chrome://entelechy/content/box.html"
        Catch ex As Exception
            Debug.Print("Failed to set preferences")
        End Try
        ' Shows the runtime's milestone from its platform.ini on the splash screen.
        Using iReader As New INIReader(XULRunnerDir() & "platform.ini")
            frmSplash.SetMozVer(iReader.GetValue("Build", "Milestone"))
        End Using
        If My.Settings.Splash Then frmSplash.SetStatus(My.Resources.SPLASH_ICONS, False)

        'FreeImage Begin

        Try
            ' An empty FreeImage version, or any exception while reading it, ends the program,
            ' because ParseAllIcons right after depends on the library.
            If String.IsNullOrEmpty(FreeImageAPI.FreeImageEngine.Version) Then
                MsgBox("No FreeImage Version!" & vbNewLine & vbNewLine & "FreeImage.dll must be installed.", MsgBoxStyle.Critical, "Missing FreeImage Version")
                End
            End If
        Catch ex As Exception
            MsgBox("FreeImage Failed to Load!" & vbNewLine & vbNewLine & Err.Description, MsgBoxStyle.Critical, "FreeImage Failure")
            End
        End Try

        modIconHandler.ParseAllIcons()

        'FreeImage End


        If My.Settings.Splash() Then frmSplash.SetStatus(My.Resources.SPLASH_SERVERS, False)
        BNServerNames.LoadBNServer()
        If My.Settings.Splash() Then frmSplash.SetStatus(My.Resources.SPLASH_PROFILES, False)
        Me.Size = My.Settings.Main_Size
        ' Passing the splash flag makes LoadProfiles report "Reading i/n" and "Adding i/n"
        ' progress for each profile.
        LoadProfiles(My.Settings.Splash)
        Dim InitTimerOk As Boolean = True
        If My.Settings.StartupUpdates() Then
            If My.Settings.Splash Then frmSplash.SetStatus(My.Resources.SPLASH_UPDATE, False)
            ' A True result means an update was flagged and the user chose to see it, so tmrInit
            ' is left off and no profile auto-connects on this start.
            If CheckUpdates(False) Then InitTimerOk = False
        End If
        If My.Settings.Splash() Then frmSplash.SetStatus(My.Resources.SPLASH_COMPLETE, False)
        tmrUpdate.Enabled = True
        StartTime = Environment.TickCount
        ' Fills a default player path under Program Files from the MediaPlayer setting, only when
        ' no path is stored yet; any other MediaPlayer value leaves the path empty.
        If String.IsNullOrEmpty(My.Settings.PlayerPath) Then
            Select Case My.Settings.MediaPlayer
                Case "Winamp"
                    My.Settings.PlayerPath = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\Winamp\Winamp.exe"
                Case "WMP"
                    My.Settings.PlayerPath = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\Windows Media Player\wmplayer.exe"
                Case "iTunes"
                    My.Settings.PlayerPath = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\iTunes\iTunes.exe"
                Case "LimeLight"
                    My.Settings.PlayerPath = My.Computer.FileSystem.SpecialDirectories.ProgramFiles & "\DorbeNia Software\Lime Light Media Player\LLMP.exe"
            End Select
        End If
        MPControls = New clsMediaControls
        Me.Location = My.Settings.Main_Location
        ' A saved position outside the working area is pulled back one axis at a time. Example: X
        ' = 2500 on a working area 1920 wide becomes X = 0 while Y stays as saved. Only the
        ' top-left corner is checked.
        If Me.Location.X > My.Computer.Screen.WorkingArea.Width Or Me.Location.X < 0 Then Me.Location = New Point(0, Me.Location.Y)
        If Me.Location.Y > My.Computer.Screen.WorkingArea.Height Or Me.Location.Y < 0 Then Me.Location = New Point(Me.Location.X, 0)
        Me.WindowState = My.Settings.Main_State
        Me.Tag = "LOADED"
        trayIcon.Visible = My.Settings.TrayIcon
        ' With no profiles at all, the account options window opens so the user can create one.
        If tbsProfiles.TabCount > 0 Then
            tbsProfiles.SelectedIndex = 0
        Else
            mnuOptionsAccounts.PerformClick()
        End If
        tmrInit.Enabled = InitTimerOk
        tmrMouse.Enabled = My.Settings.MouseTabSwitch
        ' tmrPreviews.Tag is the round-robin tab position used by tmrPreviews_Tick; it starts at
        ' the first tab.
        tmrPreviews.Tag = 0
        tmrPreviews.Enabled = True
    End Sub
    ''' <summary>
    ''' Returns True only when an update is needed and either Passive is set, so a tray balloon was
    ''' shown, or the user agreed to open the About form. Every other path returns False: a recent
    ''' cached check, a failed download, a 404 page, no updates element, no outdated file, or a No
    ''' answer.
    ''' </summary>
    Private Function CheckUpdates(ByVal Passive As Boolean) As Boolean
        Dim sSavePath As String = AppTemp() & "\ver.xml"
        ' A ver.xml younger than 4 hours means a check ran recently, and the whole check is
        ' skipped. A missing file reports a creation time far in the past, because FileInfo gives
        ' 1601 for files that do not exist, so it always counts as stale; deleting it, as
        ' mnuAbout_Click does, forces a download on the next call.
        If Now.Subtract(My.Computer.FileSystem.GetFileInfo(sSavePath).CreationTime).TotalHours >= 4 Then
            Dim wcVer As New System.Net.WebClient()
            ' No-cache policy, so neither a proxy nor the local cache can hand back an old version
            ' list.
            wcVer.CachePolicy = New System.Net.Cache.HttpRequestCachePolicy(System.Net.Cache.HttpRequestCacheLevel.NoCacheNoStore)
            Try
                wcVer.DownloadFile(New Uri(UpdateURL()), sSavePath)
            Catch
                Return False
            End Try
            ' A server error page saved in place of the XML is caught by its text before XDocument
            ' tries to parse it.
            If My.Computer.FileSystem.ReadAllText(sSavePath).Contains("Error 404") Then Return False
            Dim xVer As XDocument = XDocument.Load(sSavePath)
            Dim VerX As XElement = xVer.Element("verfile")
            Dim UpX As XElement = VerX.Element("updates")
            If UpX IsNot Nothing Then
                Dim bMustUpdate As Boolean = False
                ' Each file element gives a path relative to the program folder, a ver and a hash.
                ' The first file found missing, outdated or with a differing hash sets bMustUpdate
                ' and ends the scan.
                For Each xUp As XElement In UpX.Elements("file")
                    Dim sFilePath As String = Application.StartupPath & "\" & xUp.Element("path").Value
                    If My.Computer.FileSystem.FileExists(sFilePath) Then
                        Dim fVer As String = FileVersionInfo.GetVersionInfo(sFilePath).FileVersion
                        ' Files without a version resource are compared by the HMAC-MD5 of their
                        ' bytes, written as BitConverter's dash-separated hex, against the hash
                        ' element; a match goes on to the next file, a mismatch means update.
                        ' Either way the version parsing below is skipped, so it never sees an
                        ' empty fVer.
                        If String.IsNullOrEmpty(fVer) Then
                            Dim HashKey() As Byte = System.Text.Encoding.ASCII.GetBytes("UPDATE_HASH_KEY_PLACEHOLDER")
                            Using hashgen As System.Security.Cryptography.HMACMD5 = New System.Security.Cryptography.HMACMD5(HashKey)
                                If Not BitConverter.ToString(hashgen.ComputeHash(My.Computer.FileSystem.ReadAllBytes(sFilePath))) = xUp.Element("hash").Value Then
                                    bMustUpdate = True
                                    Exit For
                                Else
                                    Continue For
                                End If
                            End Using
                        End If
                        ' Splits the local version on "." or "," into four parts, left-padding
                        ' numeric parts to four digits and filling absent parts with "0000".
                        ' Example: "1.2.3" gives 0001, 0002, 0003 and 0000. With neither separator
                        ' present the entries stay unset.
                        Dim sVersions(3) As String
                        If fVer.Contains(".") Then
                            For i As Integer = 0 To 3
                                If fVer.Split(".").Count > i Then
                                    Dim fNum As String = fVer.Split(".")(i).Trim
                                    If IsNumeric(fNum) And fNum.Length < 4 Then fNum = StrDup(4 - fNum.Length, "0") & fNum
                                    sVersions(i) = fNum
                                Else
                                    sVersions(i) = "0000"
                                End If
                            Next
                        ElseIf fVer.Contains(",") Then
                            For i As Integer = 0 To 3
                                If fVer.Split(",").Count > i Then
                                    Dim fNum As String = fVer.Split(",")(i).Trim
                                    If IsNumeric(fNum) And fNum.Length < 4 Then fNum = StrDup(4 - fNum.Length, "0") & fNum
                                    sVersions(i) = fNum
                                Else
                                    sVersions(i) = "0000"
                                End If
                            Next
                        End If
                        ' The published version in the ver element is split and padded the same
                        ' way, so both arrays line up part by part.
                        Dim sVerNum(3) As String
                        If xUp.Element("ver").Value.Contains(".") Then
                            For i As Integer = 0 To 3
                                If xUp.Element("ver").Value.Split(".").Count > i Then
                                    Dim fNum As String = xUp.Element("ver").Value.Split(".")(i).Trim
                                    If IsNumeric(fNum) And fNum.Length < 4 Then fNum = StrDup(4 - fNum.Length, "0") & fNum
                                    sVerNum(i) = fNum
                                Else
                                    sVerNum(i) = "0000"
                                End If
                            Next
                        ElseIf xUp.Element("ver").Value.Contains(",") Then
                            For i As Integer = 0 To 3
                                If xUp.Element("ver").Value.Split(",").Count > i Then
                                    Dim fNum As String = xUp.Element("ver").Value.Split(",")(i).Trim
                                    If IsNumeric(fNum) And fNum.Length < 4 Then fNum = StrDup(4 - fNum.Length, "0") & fNum
                                    sVerNum(i) = fNum
                                Else
                                    sVerNum(i) = "0000"
                                End If
                            Next
                        End If
                        If Val(sVersions(0)) > Val(sVerNum(0)) Then
                            Continue For
                        ElseIf Val(sVersions(0)) = Val(sVerNum(0)) Then
                            If Val(sVersions(1)) > Val(sVerNum(1)) Then
                                Continue For
                            ElseIf Val(sVersions(1)) = Val(sVerNum(1)) Then
                                If Val(sVersions(2)) > Val(sVerNum(2)) Then
                                    Continue For
                                ElseIf Val(sVersions(2)) = Val(sVerNum(2)) Then
                                    If Val(sVersions(3)) >= Val(sVerNum(3)) Then
                                        Continue For
                                    Else
                                        bMustUpdate = True
                                    End If
                                Else
                                    bMustUpdate = True
                                End If
                            Else
                                bMustUpdate = True
                            End If
                        Else
                            bMustUpdate = True
                        End If
                    Else
                        ' A listed file that does not exist locally always needs an update.
                        bMustUpdate = True
                        Exit For
                    End If
                    If bMustUpdate Then Exit For
                Next
                If bMustUpdate Then
                    ' Passive checks, from the daily tmrUpdate tick, only show a tray balloon. Tag
                    ' "UPDATE" tells the balloon handlers this is the update notice, and the icon
                    ' is forced visible even when the tray icon setting is off.
                    If Passive Then
                        trayIcon.Tag = "UPDATE"
                        If trayIcon.Visible = False Then trayIcon.Visible = True
                        trayIcon.ShowBalloonTip(60000, String.Empty, My.Resources.INFO_UPDATE_AVAILABLE, Windows.Forms.ToolTipIcon.Info)
                        Return True
                    Else
                        ' The interactive check at start-up asks first; Yes opens the About form
                        ' through its menu item, No falls through to return False.
                        Select Case MsgBox(My.Resources.SPLASH_UPDATE_AVAILABLE, MsgBoxStyle.Question Or MsgBoxStyle.YesNo)
                            Case MsgBoxResult.Yes
                                mnuHelpAbout.PerformClick()
                                Return True
                            Case Else
                                'nop
                        End Select
                    End If
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region "Menu Handlers"
    ''' <summary>
    ''' Connect doubles as reconnect: a client with Status above 1 is disconnected first and then
    ''' connected again.
    ''' </summary>
    Private Sub mnuProfileConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileConnect.Click
        If tbsProfiles.TabPages.Count > 0 Then
            Dim client As BnetClient = tbsProfiles.SelectedTab.Tag
            If client.Status > 1 Then client.BNCS_Disconnect(False)
            client.BNCS_Connect()
        Else
            Using msg As New MessageFrame()
                msg.MsgBox(Me, My.Resources.MAIN_NOPROFILES, MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub

    Private Sub mnuOptionsAccounts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionsAccounts.Click
        selProfile = -1
        ' Shows the window only once; a click while it is already open does nothing.
        If Not frmAccountOptions.Visible Then frmAccountOptions.Show(Me)
    End Sub
    ''' <summary>
    ''' Creates the client for cfgProfiles(ProfileID) together with its tab. Each points at the
    ''' other through Tag, which is how every handler in this form gets from a tab to its client.
    ''' TabIndex 99 and TabStop False keep both out of the keyboard tab order. The preview is added
    ''' before the tab is selected and drawn after, so the bitmap shows the client as displayed.
    ''' </summary>
    Private Sub AddProfile(ByVal ProfileID As Integer)
        Dim client As New BnetClient
        Dim vTab As New TabPage
        ' show in tabs
        client.Config = cfgProfiles(ProfileID)
        ' Parent links the configuration back to the client that uses it; LoadProfiles repeats
        ' this whenever it gives a client a new Config.
        client.Config.Parent = client
        client.TabIndex = 99
        client.TabStop = False
        vTab.TabIndex = 99
        vTab.TabStop = False
        client.Tag = vTab
        vTab.Tag = client
        tbsProfiles.TabPages.Add(vTab)
        tbsProfiles.Visible = tbsProfiles.TabPages.Count > 0
        ' show content
        vTab.Controls.Add(client)
        client.Dock = DockStyle.Fill

        vTab.Text = cfgProfiles(ProfileID).Account.ProfileName
        ' Index is the client's tab position; it equals ProfileID here because tabs are added in
        ' profile order.
        client.Index = ProfileID
        vTab.BackColor = Color.Black

        AddPreviewBitmap(vTab)
        tbsProfiles.SelectedTab = vTab
        UpdatePreviewBitmap(vTab)
    End Sub

    ''' <summary>
    ''' Thumbnail events only record the action and window handle in tmrTrayRefresh.Tag and start
    ''' the timer; tmrTrayRefresh_Tick then does the work once on the form's own timer. A second
    ''' event before that tick replaces the first.
    ''' </summary>
    Private Sub preview_TabbedThumbnailMinimized(ByVal sender As Object, ByVal e As TabbedThumbnailEventArgs)
        tmrTrayRefresh.Tag = New Object() {"Minimized", e.WindowHandle}
        tmrTrayRefresh.Enabled = True
    End Sub

    Private Sub preview_TabbedThumbnailMaximized(ByVal sender As Object, ByVal e As TabbedThumbnailEventArgs)
        tmrTrayRefresh.Tag = New Object() {"Maximized", e.WindowHandle}
        tmrTrayRefresh.Enabled = True
    End Sub

    ''' <summary>
    ''' Closed and Activated are ignored unless thumbnails are in use.
    ''' </summary>
    Private Sub preview_TabbedThumbnailClosed(ByVal sender As Object, ByVal e As TabbedThumbnailEventArgs)
        If bThumbs Then
            tmrTrayRefresh.Tag = New Object() {"Closed", e.WindowHandle}
            tmrTrayRefresh.Enabled = True
        End If
    End Sub

    Private Sub preview_TabbedThumbnailActivated(ByVal sender As Object, ByVal e As TabbedThumbnailEventArgs)
        If bThumbs Then
            tmrTrayRefresh.Tag = New Object() {"Activated", e.WindowHandle}
            tmrTrayRefresh.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Tears a profile down in an order the steps depend on: the preview is removed while the
    ''' client still holds ThumbView, then the client is terminated, detached and disposed before
    ''' its tab goes. RemoveSettings drops the saved entry. cfgProfiles loses the entry only while
    ''' it is still the same object this client used, so an entry that no longer belongs to it is
    ''' left alone. ReindexProfiles renumbers the rest. Example: removing tab 1 of 3 leaves two
    ''' clients with Index 0 and 1.
    ''' </summary>
    Public Sub RemoveProfile(ByVal ProfileID As Integer)
        Dim client As BnetClient = tbsProfiles.TabPages.Item(ProfileID).Tag
        Dim config As BnetClient.cConfig = client.Config
        RemovePreviewBitmap(tbsProfiles.TabPages.Item(ProfileID))
        client.Terminate()
        tbsProfiles.TabPages.Item(ProfileID).Controls.Remove(client)
        client.Dispose()
        client = Nothing
        tbsProfiles.TabPages.Item(ProfileID).Tag = Nothing
        tbsProfiles.TabPages.Remove(tbsProfiles.TabPages.Item(ProfileID))
        RemoveSettings(ProfileID)
        If cfgProfiles IsNot Nothing AndAlso ProfileID <= UBound(cfgProfiles) AndAlso cfgProfiles(ProfileID) Is config Then cfgProfiles = cfgProfiles.Where(Function(c, k) k <> ProfileID).ToArray
        ReindexProfiles()
        tbsProfiles.Visible = tbsProfiles.TabPages.Count > 0
    End Sub
    ''' <summary>Gives each client its tab's place as Index again, after a tab moved or went.</summary>
    Private Sub ReindexProfiles()
        For i As Integer = 0 To tbsProfiles.TabCount - 1
            DirectCast(tbsProfiles.TabPages(i).Tag, BnetClient).Index = i
        Next
    End Sub
    ''' <summary>
    ''' Brings cfgProfiles and the tabs in line with the ProfileCount saved profiles. The array is
    ''' re-created only when its size differs, and ReDim without Preserve drops every old entry.
    ''' Each position is then loaded from the settings and either gets a new tab or rebinds the
    ''' existing tab's client to its config.
    ''' </summary>
    Public Sub LoadProfiles(Optional ByVal withSplashUpdates As Boolean = False)
        Dim bUp As Boolean
        If cfgProfiles Is Nothing Then
            Dim iCount As Integer = ProfileCount() - 1
            ReDim cfgProfiles(iCount)
            bUp = True
        ElseIf Not UBound(cfgProfiles) = ProfileCount() - 1 Then
            Dim iCount As Integer = ProfileCount() - 1
            bUp = True
            ReDim cfgProfiles(iCount)
        End If
        For i As Integer = 0 To UBound(cfgProfiles)
            If withSplashUpdates Then frmSplash.SetStatus(ResString("Reading %1/%2 Settings...", i + 1, cfgProfiles.Count), True)
            LoadSettings(i, cfgProfiles(i))
            ' DoEvents keeps the splash screen and form painting between the slow load and add
            ' steps.
            Application.DoEvents()
            If withSplashUpdates Then frmSplash.SetStatus(ResString("Adding Profile %1/%2...", i + 1, cfgProfiles.Count), True)
            If tbsProfiles.TabPages.Count - 1 < i Then
                AddProfile(i)
            Else
                'need to reconfigure the object
                Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                client.Config = cfgProfiles(i)
                client.Config.Parent = client
            End If
            Application.DoEvents()
        Next
        ' Extra tabs are removed from the last one backwards, so positions still to visit stay
        ' valid. Example: 3 tabs and 2 saved profiles remove only tab 2. With 0 profiles the array
        ' is empty and every tab goes.
        For i As Integer = tbsProfiles.TabPages.Count - 1 To 0 Step -1
            If UBound(cfgProfiles) < i Then
                ' this tB is now GONE
                RemoveProfile(i)
            End If
        Next
        For i As Integer = 0 To tbsProfiles.TabCount - 1
            ' Display a name on-screen.
            tbsProfiles.TabPages(i).Text = cfgProfiles(i).Account.ProfileName
        Next
        tbsProfiles.Visible = tbsProfiles.TabPages.Count > 0
    End Sub

    Private Sub mnuProfileDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileDisconnect.Click
        If tbsProfiles.TabPages.Count > 0 Then
            Dim client As BnetClient = tbsProfiles.SelectedTab.Tag
            If client.Status > 1 Then client.BNCS_Disconnect(False)
        Else
            Using msg As New MessageFrame()
                msg.MsgBox(Me, My.Resources.MAIN_NOPROFILES, MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub
#End Region

#Region "Profile Handlers"
    ''' <summary>
    ''' Periodic refresh of every tab: tooltip and thumbnail title, status icon, the selected tab's
    ''' pending messages, the enabled state of the profile menus, and a passive update check about
    ''' once a day.
    ''' </summary>
    Private Sub tmrUpdate_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdate.Tick
        Static dLastCheck As Date
        If tbsProfiles.TabCount > 0 Then
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                Dim sInfo As String
                If client.IsOnline Then
                    sInfo = ResString(My.Resources.MAIN_TAB_TOOLTIP, client.BNetData.UniqueName, BNServerNames.GetGatewayName(client.Config.Server, client.Config.Account.Client.Product = BnetClient.GameType.WAR3 Or client.Config.Account.Client.Product = BnetClient.GameType.W3XP), GameStringToName(client.Config.Account.Client.Product.ToString), client.Channel)
                Else
                    sInfo = My.Resources.MAIN_TAB_TOOLTIP_OFFLINE
                End If
                ' Only a changed text is written, so the thumbnail title and tooltip are reset
                ' only when the client's status or channel actually changed.
                If Not tbsProfiles.TabPages.Item(i).ToolTipText = sInfo Then
                    tbsProfiles.TabPages.Item(i).ToolTipText = sInfo
                    If bThumbs Then
                        client.ThumbView.Title = tbsProfiles.TabPages.Item(i).Text & IIf(client.IsOnline, " - " & client.Channel, String.Empty)
                        client.ThumbView.Tooltip = sInfo
                    End If
                End If

                ' ImageKey holds the client's Status as text and names the status image in
                ' imlStatus. A missing or non-numeric key is first reset to "0"; later ticks
                ' compare it with Status and switch the image when they differ. Example: key "0"
                ' with Status 3 becomes key "3" and the thumbnail icon follows.
                If String.IsNullOrEmpty(tbsProfiles.TabPages.Item(i).ImageKey) OrElse Not IsNumeric(tbsProfiles.TabPages.Item(i).ImageKey) Then
                    tbsProfiles.TabPages.Item(i).ImageKey = 0
                    Using iStr As New System.Drawing.Bitmap(imlStatus.Images(tbsProfiles.TabPages.Item(i).ImageKey))
                        If bThumbs Then client.ThumbView.SetWindowIcon(iStr.GetHicon)
                    End Using
                Else
                    ' The selected tab reads pending messages only on ticks where its key is
                    ' already numeric.
                    If i = tbsProfiles.SelectedIndex Then client.ReadMessages()
                    If Not CDbl(tbsProfiles.TabPages.Item(i).ImageKey) = client.Status Then
                        tbsProfiles.TabPages.Item(i).ImageKey = client.Status
                        Using iStr As New System.Drawing.Bitmap(imlStatus.Images(tbsProfiles.TabPages.Item(i).ImageKey))
                            If bThumbs Then client.ThumbView.SetWindowIcon(iStr.GetHicon)
                        End Using
                    End If
                End If
            Next
            ' Menus follow the selected client: Status above 1 relabels Connect as Reconnect and
            ' enables Disconnect.
            mnuProfileAll.Enabled = True
            Dim selectedClient As BnetClient = tbsProfiles.SelectedTab.Tag
            If selectedClient.Status > 1 Then
                mnuProfileConnect.Enabled = True
                mnuProfileConnect.Text = ResMan.GetString("mnuProfileReconnect.Text")
                mnuProfileDisconnect.Enabled = True
            Else
                mnuProfileConnect.Enabled = True
                mnuProfileConnect.Text = ResMan.GetString("mnuProfileConnect.Text")
                mnuProfileDisconnect.Enabled = False
            End If
        Else
            mnuProfileAll.Enabled = False
            mnuProfileConnect.Enabled = False
            mnuProfileDisconnect.Enabled = False
        End If
        ' dLastCheck is static, so the first tick only starts the clock; the passive check runs
        ' once DateDiff reports more than 23 hours since the last one.
        If dLastCheck = Nothing Then dLastCheck = Now
        If Math.Abs(DateDiff(DateInterval.Hour, dLastCheck, Now)) > 23 Then
            dLastCheck = Now
            CheckUpdates(True)
        End If
    End Sub

    Private Sub mnuProfileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Connects only clients in Status 0 or 1; those already above 1 are left alone.
    ''' </summary>
    Private Sub mnuProfileAllConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileAllConnect.Click
        If tbsProfiles.TabCount > 0 Then
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                If client.Status = 0 Or client.Status = 1 Then client.BNCS_Connect()
            Next
        Else
            Using msg As New MessageFrame()
                msg.MsgBox(Me, My.Resources.MAIN_NOPROFILES, MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub

    Private Sub mnuProfileAllDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileAllDisconnect.Click
        If tbsProfiles.TabCount > 0 Then
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                If client.Status > 1 Then client.BNCS_Disconnect(False)
            Next
        Else
            Using msg As New MessageFrame()
                msg.MsgBox(Me, My.Resources.MAIN_NOPROFILES, MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Acts on selProfile, set by a right-click on a tab or by hovering a tray profile item, then
    ''' clears it; with -1 nothing happens.
    ''' </summary>
    Private Sub mnuTabConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabConnect.Click
        If selProfile > -1 Then
            Dim client As BnetClient = tbsProfiles.TabPages.Item(selProfile).Tag
            If client.Status > 1 Then client.BNCS_Disconnect(False)
            client.BNCS_Connect()
            selProfile = -1
        End If
    End Sub

    Private Sub mnuTabDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabDisconnect.Click
        If selProfile > -1 Then
            Dim client As BnetClient = tbsProfiles.TabPages.Item(selProfile).Tag
            If client.Status > 1 Then client.BNCS_Disconnect(False)
            selProfile = -1
        End If
    End Sub

    ''' <summary>
    ''' When the window is already open its Load handler runs again to reload it instead of showing
    ''' it twice.
    ''' </summary>
    Private Sub mnuTabOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabOptions.Click
        If frmAccountOptions.Visible Then
            frmAccountOptions.frmAccountOptions_Load(New Object, New EventArgs)
        Else
            frmAccountOptions.Show(Me)
        End If
    End Sub

    ''' <summary>
    ''' selProfile names the tab to delete; after Yes the profile is removed and the settings
    ''' rewritten at once, so the file no longer lists it.
    ''' </summary>
    Private Sub mnuTabDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTabDelete.Click
        Using msg As New MessageFrame
            If msg.MsgBox(Me, ResString(My.Resources.DELETE_CONFIRM, tbsProfiles.TabPages.Item(selProfile).Text), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                RemoveProfile(selProfile)
                SaveAllSettings(False)
            End If
        End Using
        selProfile = -1
    End Sub
#End Region

#Region "Tab Handlers"

    ''' <summary>
    ''' A left press records the pressed tab in selProfile as the source of a possible drag.
    ''' </summary>
    Private Sub tbsProfiles_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbsProfiles.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left And tbsProfiles.TabCount > 0 Then
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                If tbsProfiles.GetTabRect(i).Contains(e.Location) Then
                    selProfile = i
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' While the left button is held, works out where the dragged tab would land and draws a marker
    ''' there. lastDropIndex is static, so the strip is repainted and the marker redrawn only when
    ''' the target changes, not on every move.
    ''' </summary>
    Private Sub tbsProfiles_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbsProfiles.MouseMove
        Static lastDropIndex As Integer
        If e.Button = Windows.Forms.MouseButtons.Left And tbsProfiles.TabCount > 0 Then
            Dim dropIndex As Integer = -1
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                If tbsProfiles.GetTabRect(i).Contains(e.Location) Then
                    dropIndex = i
                    Exit For
                End If
            Next
            ' Beyond the right end of the last tab, within its height, the target is the last tab;
            ' anywhere else off the tabs it is the source tab, which means no move.
            If dropIndex = -1 Then
                Dim EndRect As Rectangle = tbsProfiles.GetTabRect(tbsProfiles.TabCount - 1)
                If EndRect.Right < e.Location.X And EndRect.Top < e.Location.Y And EndRect.Bottom > e.Location.Y Then
                    dropIndex = tbsProfiles.TabCount - 1
                Else
                    dropIndex = selProfile
                End If
            End If
            If selProfile = -1 Then Exit Sub
            If Not selProfile = dropIndex Then
                If Not lastDropIndex = dropIndex Then
                    tbsProfiles.Refresh()
                    Me.Cursor = Cursors.SizeAll
                    Dim cX As Integer
                    ' The marker sits at the target's right edge when moving right and at its left
                    ' edge when moving left, which is where Insert will place the tab.
                    If selProfile < dropIndex Then
                        cX = tbsProfiles.GetTabRect(dropIndex).Right
                    Else
                        cX = tbsProfiles.GetTabRect(dropIndex).Left
                    End If
                    Dim cY As Integer = tbsProfiles.GetTabRect(dropIndex).Top

                    Dim iGFX As Graphics = tbsProfiles.CreateGraphics
                    ' An I-shaped red polygon at alpha 160, 12 pixels wide and 20 tall from the
                    ' tab's top; the Refresh on the next target change erases it.
                    iGFX.FillPolygon(New SolidBrush(Color.FromArgb(160, 255, 0, 0)), {New Point(cX - 1, cY + 18), New Point(cX - 4, cY + 18), New Point(cX - 4, cY + 17), New Point(cX - 6, cY + 17), New Point(cX - 6, cY + 20), New Point(cX + 6, cY + 20), New Point(cX + 6, cY + 17), New Point(cX + 4, cY + 17), New Point(cX + 4, cY + 18), New Point(cX + 1, cY + 18), New Point(cX + 1, cY + 2), New Point(cX + 4, cY + 2), New Point(cX + 4, cY + 3), New Point(cX + 6, cY + 3), New Point(cX + 6, cY), New Point(cX - 6, cY), New Point(cX - 6, cY + 3), New Point(cX - 4, cY + 3), New Point(cX - 4, cY + 2), New Point(cX - 1, cY + 2), New Point(cX - 1, cY + 18)})
                    iGFX.Dispose()
                End If
            Else
                If Not lastDropIndex = dropIndex Then
                    tbsProfiles.Refresh()
                    ' Dragging back over the source tab shows the No cursor, since releasing there
                    ' moves nothing.
                    Me.Cursor = Cursors.No
                End If
            End If
            lastDropIndex = dropIndex
        End If
    End Sub

    ''' <summary>
    ''' A right release opens the tab's context menu, a left release completes a drag, and a middle
    ''' release toggles the clicked tab between connected and disconnected.
    ''' </summary>
    Private Sub tbsProfiles_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tbsProfiles.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right And tbsProfiles.TabCount > 0 Then
            tbsProfiles.Refresh()
            selProfile = -1
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                If tbsProfiles.GetTabRect(i).Contains(e.Location) Then
                    selProfile = i
                    Exit For
                End If
            Next
            If selProfile = -1 Then Exit Sub
            Dim client As BnetClient = tbsProfiles.TabPages.Item(selProfile).Tag
            ' The context menu's Connect item reads Reconnect while the client is connected, and
            ' Disconnect is enabled only then.
            If client.Status > 1 Then
                mnuTabConnect.Enabled = True
                mnuTabConnect.Text = ResMan.GetString("mnuTabReconnect.Text")
                mnuTabDisconnect.Enabled = True
            Else
                mnuTabConnect.Enabled = True
                mnuTabConnect.Text = ResMan.GetString("mnuTabConnect.Text")
                mnuTabDisconnect.Enabled = False
            End If
            mnuTab.Show(tbsProfiles, New Point(e.X, e.Y))
        ElseIf e.Button = Windows.Forms.MouseButtons.Left And tbsProfiles.TabCount > 0 Then
            Me.Cursor = Cursors.Default
            Dim dropIndex As Integer = -1
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                If tbsProfiles.GetTabRect(i).Contains(e.Location) Then
                    dropIndex = i
                    Exit For
                End If
            Next
            ' The drop target is found by the same rules as in MouseMove, so the tab lands where
            ' the marker was drawn.
            If dropIndex = -1 Then
                Dim EndRect As Rectangle = tbsProfiles.GetTabRect(tbsProfiles.TabCount - 1)
                If EndRect.Right < e.Location.X And EndRect.Top < e.Location.Y And EndRect.Bottom > e.Location.Y Then
                    dropIndex = tbsProfiles.TabCount - 1
                Else
                    dropIndex = selProfile
                End If
            End If
            If selProfile = -1 Then Exit Sub
            If Not selProfile = dropIndex Then
                ' The tab is taken out and put back at its new place (on Mono the TabPages(i) setter throws "Not a child control"), then
                ' the file, cfgProfiles and each client's Index follow the tabs.
                Dim originalTab As TabPage = tbsProfiles.TabPages(selProfile)
                tbsProfiles.TabPages.Remove(originalTab)
                ' Example: dragging tab 0 of A, B, C onto tab 2 gives B, C, A, and
                ' InsertSettings(0, 2) moves the saved entry the same way.
                tbsProfiles.TabPages.Insert(dropIndex, originalTab)
                InsertSettings(selProfile, dropIndex)
                cfgProfiles = tbsProfiles.TabPages.Cast(Of TabPage).Select(Function(t) DirectCast(t.Tag, BnetClient).Config).ToArray
                ReindexProfiles()
                tbsProfiles.SelectedIndex = dropIndex
                ' "Refresh" with a zero handle makes tmrTrayRefresh_Tick rebuild every thumbnail
                ' in the new tab order.
                tmrTrayRefresh.Tag = New Object() {"Refresh", IntPtr.Zero}
                tmrTrayRefresh.Enabled = True
            End If
            ' Cleared after every left release, dropped or not, so the next drag starts from a
            ' fresh press.
            selProfile = -1
        ElseIf e.Button = Windows.Forms.MouseButtons.Middle And tbsProfiles.TabCount > 0 Then
            Dim i2 As Integer = -1
            For i As Integer = 0 To tbsProfiles.TabCount - 1
                If tbsProfiles.GetTabRect(i).Contains(e.Location) Then
                    i2 = i
                    Exit For
                End If
            Next
            ' A middle click anywhere off the tabs leaves i2 at -1 and does nothing.
            If i2 > -1 Then
                Dim client As BnetClient = tbsProfiles.TabPages.Item(i2).Tag
                If client.Status > 1 Then
                    client.BNCS_Disconnect(False)
                Else
                    client.BNCS_Connect()
                End If
            End If
        End If
    End Sub
#End Region

#Region "Resizers"

    ''' <summary>
    ''' Handles minimise-to-tray, remembers the window state and redraws thumbnails once per switch
    ''' between maximised and normal. MAXED is static and records the last state seen, so repeated
    ''' Resize events in one state do not redraw again. Any exception is swallowed.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Static MAXED As Boolean
        Try
            If Me.Tag = "LOADED" Then
                If Me.WindowState = FormWindowState.Minimized Then
                    ' With MinToTray set, minimising hides the form through the tray Show/Hide
                    ' item, which toggles visibility.
                    If My.Settings.MinToTray Then mnuTrayShow.PerformClick()
                Else
                    trayIcon.Visible = My.Settings.TrayIcon
                    ' Only non-minimised states are stored, so showing the form from the tray
                    ' returns it to normal or maximised as last seen.
                    My.Settings.Main_State = Me.WindowState
                End If
                If Not tbsProfiles.TabPages Is Nothing AndAlso tbsProfiles.TabCount > 0 Then
                    If Me.WindowState = FormWindowState.Maximized And MAXED = False Then
                        MAXED = True
                        Dim selTab As TabPage = tbsProfiles.SelectedTab
                        For Each maxTab As TabPage In tbsProfiles.TabPages
                            If maxTab Is selTab Then
                                UpdatePreviewBitmap(maxTab)
                            Else
                                ' Other tabs' clients are undocked and sized to the selected tab
                                ' so their preview bitmap is drawn at the size the selected tab
                                ' now has, then docked again.
                                Dim client As BnetClient = maxTab.Tag
                                client.Dock = DockStyle.None
                                client.Size = selTab.Size
                                UpdatePreviewBitmap(maxTab)
                                client.Dock = DockStyle.Fill
                            End If
                        Next
                    ElseIf Me.WindowState = FormWindowState.Normal And MAXED = True Then
                        MAXED = False
                        Dim selTab As TabPage = tbsProfiles.SelectedTab
                        For Each maxTab As TabPage In tbsProfiles.TabPages
                            If maxTab Is selTab Then
                                UpdatePreviewBitmap(maxTab)
                            Else
                                Dim client As BnetClient = maxTab.Tag
                                client.Dock = DockStyle.None
                                client.Size = selTab.Size
                                UpdatePreviewBitmap(maxTab)
                                client.Dock = DockStyle.Fill
                            End If
                        Next
                    End If
                    ' bBottoms is Nothing until a first drag-resize has begun; until then no
                    ' scroll position is restored here.
                    If Not bBottoms Is Nothing Then
                        For i As Integer = 0 To tbsProfiles.TabPages.Count - 1
                            If bBottoms(i) Then
                                Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                                client.ToBottom()
                            End If
                        Next
                    End If
                End If
            End If
        Catch
            'Just in case it fails for some reason.
        End Try
    End Sub
    ''' <summary>
    ''' Records per client whether its view sits at the bottom before a drag-resize, so it can be
    ''' scrolled back down once the layout changes.
    ''' </summary>
    Private Sub frmMain_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        If Me.Tag = "LOADED" Then
            ReDim bBottoms(tbsProfiles.TabPages.Count - 1)
            For i As Integer = 0 To tbsProfiles.TabPages.Count - 1
                Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                bBottoms(i) = client.AtBottom()
            Next
        End If
    End Sub
    ''' <summary>
    ''' ResizeEnd also follows a plain move. Location and size are saved only in Normal state, so
    ''' maximised bounds never become the stored bounds. Thumbnails are then redrawn at the new
    ''' size, with hidden clients sized to the selected tab as in Resize.
    ''' </summary>
    Private Sub frmMain_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        If Me.Tag = "LOADED" Then
            If Me.WindowState = FormWindowState.Normal Then
                My.Settings.Main_Location = Me.Location
                My.Settings.Main_Size = Me.Size
                For i As Integer = 0 To tbsProfiles.TabPages.Count - 1
                    If bBottoms(i) Then
                        Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                        client.ToBottom()
                    End If
                Next
            End If
            If Not Me.WindowState = FormWindowState.Minimized Then
                Dim selectedTab As TabPage = tbsProfiles.SelectedTab
                For Each ttab As TabPage In tbsProfiles.TabPages
                    If ttab Is selectedTab Then
                        UpdatePreviewBitmap(ttab)
                    Else
                        Dim client As BnetClient = ttab.Tag
                        client.Dock = DockStyle.None
                        client.Size = selectedTab.Size
                        UpdatePreviewBitmap(ttab)
                        client.Dock = DockStyle.Fill
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Maximise, restore and minimise change the window without ResizeBegin or ResizeEnd, so the
    ''' same at-bottom capture and restore runs around window position messages.
    ''' WM_WINDOWPOSCHANGING records the state and each client's at-bottom flag; WM_WINDOWPOSCHANGED
    ''' scrolls clients back down only when the window state really changed. Base processing always
    ''' follows.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_WINDOWPOSCHANGING As Integer = &H46
        Const WM_WINDOWPOSCHANGED As Integer = &H47
        Static lastWindowState As FormWindowState
        Static wasAtBottom() As Boolean
        If m.Msg = WM_WINDOWPOSCHANGING Then
            lastWindowState = Me.WindowState
            ReDim wasAtBottom(tbsProfiles.TabPages.Count - 1)
            For i As Integer = 0 To tbsProfiles.TabPages.Count - 1
                Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                wasAtBottom(i) = client.AtBottom()
            Next
        End If
        If m.Msg = WM_WINDOWPOSCHANGED Then
            If Not lastWindowState = Me.WindowState Then
                lastWindowState = Me.WindowState
                For i As Integer = 0 To tbsProfiles.TabPages.Count - 1
                    If wasAtBottom(i) Then
                        Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
                        client.ToBottom()
                    End If
                Next
            End If
        End If
        MyBase.WndProc(m)
    End Sub
#End Region

    Private Sub mnuHelpConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpConfig.Click
        ' Opens the folder that holds Settings.xml and its backup; SaveAllSettings also uses this
        ' for its Cancel choice.
        OpenShell(AppData())
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpAbout.Click, mnuTrayAbout.Click
        ' Deleting ver.xml makes the next CheckUpdates download afresh, since a missing file
        ' counts as stale. An open About form is focused rather than shown twice.
        If My.Computer.FileSystem.FileExists(AppTemp() & "\ver.xml") Then My.Computer.FileSystem.DeleteFile(AppTemp() & "\ver.xml")
        If frmAbout.Visible Then
            frmAbout.Focus()
        Else
            frmAbout.Show(Me)
        End If
    End Sub

    Private Sub mnuHelpChat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelpChat.Click
        If tbsProfiles.TabPages.Count > 0 Then
            Dim client As BnetClient = tbsProfiles.SelectedTab.Tag
            ShowHelp(client, 0)
        End If
    End Sub

    ''' <summary>
    ''' Before the selection changes, the tab being left is redrawn into its thumbnail, so the
    ''' thumbnail shows its last state.
    ''' </summary>
    Private Sub tbsProfiles_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tbsProfiles.Selecting
        UpdatePreviewBitmap(tbsProfiles.SelectedTab)
    End Sub

    ''' <summary>
    ''' Focuses the send box, reads pending messages and, with thumbnails on, marks this tab's
    ''' thumbnail as active on the taskbar.
    ''' </summary>
    Private Sub tbsProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbsProfiles.SelectedIndexChanged
        If Not tbsProfiles.SelectedTab Is Nothing Then
            Dim client As BnetClient = tbsProfiles.SelectedTab.Tag
            client.txtSend.Focus()
            client.ReadMessages()
            If bThumbs AndAlso TaskbarManager.Instance.TabbedThumbnail.IsThumbnailPreviewAdded(client.ThumbView) Then TaskbarManager.Instance.TabbedThumbnail.SetActiveTab(client.ThumbView)
        End If
    End Sub
    ''' <summary>
    ''' Removes and re-adds the preview of every tab in tab order, then resets each title, tooltip
    ''' and icon. Runs after a tab drag and when closing a thumbnail was declined.
    ''' </summary>
    Public Sub RefreshPreviews()
        For Each ttab As TabPage In tbsProfiles.TabPages
            RemovePreviewBitmap(ttab)
            AddPreviewBitmap(ttab)
            If bThumbs Then
                Dim client As BnetClient = ttab.Tag
                If Not client.ThumbView Is Nothing Then
                    Dim title As String
                    If client.IsOnline Then
                        title = ResString(My.Resources.MAIN_TAB_TOOLTIP, client.BNetData.UniqueName, client.Config.Server, GameStringToName(client.Config.Account.Client.Product.ToString), client.Channel)
                    Else
                        title = My.Resources.MAIN_TAB_TOOLTIP_OFFLINE
                    End If
                    client.ThumbView.Title = ttab.Text & IIf(client.IsOnline, " - " & client.Channel, String.Empty)
                    client.ThumbView.Tooltip = title
                    Using iStr As New System.Drawing.Bitmap(imlStatus.Images(ttab.ImageKey))
                        If bThumbs Then client.ThumbView.SetWindowIcon(iStr.GetHicon)
                    End Using
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Works only when the platform supports taskbar thumbnails and the TaskbarThumbs setting is
    ''' on. Creates the tab's thumbnail, hooks its four events, adds it with the shared toolbar
    ''' buttons, then sets bThumbs True only if every tab's client now has a ThumbView.
    ''' </summary>
    Private Sub AddPreviewBitmap(ByVal tabPage As TabPage)
        If TaskbarManager.IsPlatformSupported And My.Settings.TaskbarThumbs Then
            Dim client As BnetClient = tabPage.Tag
            client.ThumbView = New TabbedThumbnail(Me.Handle, tabPage.Handle)
            AddHandler client.ThumbView.TabbedThumbnailActivated, AddressOf preview_TabbedThumbnailActivated
            AddHandler client.ThumbView.TabbedThumbnailClosed, AddressOf preview_TabbedThumbnailClosed
            AddHandler client.ThumbView.TabbedThumbnailMaximized, AddressOf preview_TabbedThumbnailMaximized
            AddHandler client.ThumbView.TabbedThumbnailMinimized, AddressOf preview_TabbedThumbnailMinimized
            TaskbarManager.Instance.TabbedThumbnail.AddThumbnailPreview(client.ThumbView)
            TaskbarManager.Instance.ThumbnailToolBars.AddButtons(tabPage.Handle, ttbConnect, ttbDisconnect)
            bThumbs = True
            For Each ttab As TabPage In tbsProfiles.TabPages
                If DirectCast(ttab.Tag, BnetClient).ThumbView IsNot Nothing Then Continue For
                bThumbs = False
                Exit For
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws the client into a new bitmap of its own size and hands it to the tab's thumbnail.
    ''' Zero-size clients are skipped because a Bitmap cannot have zero width or height; nothing
    ''' happens with thumbnails off or when the taskbar holds no preview for this tab.
    ''' </summary>
    Public Sub UpdatePreviewBitmap(ByVal tabPage As TabPage)
        If bThumbs AndAlso TaskbarManager.IsPlatformSupported AndAlso tabPage IsNot Nothing Then
            Dim preview As TabbedThumbnail = TaskbarManager.Instance.TabbedThumbnail.GetThumbnailPreview(tabPage)

            If preview IsNot Nothing Then
                Dim client As BnetClient = tabPage.Tag
                If Not client.Size.IsEmpty Then
                    Dim bmp As Bitmap = New Bitmap(client.Size.Width, client.Size.Height)
                    client.DrawToBitmap(bmp, New Rectangle(Point.Empty, client.Size))

                    preview.SetImage(bmp)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unhooks the four thumbnail events and clears ThumbView; the taskbar preview itself is
    ''' removed only where the platform supports it. bThumbs then becomes True if any remaining tab
    ''' still has a ThumbView.
    ''' </summary>
    Private Sub RemovePreviewBitmap(ByVal tabPage As TabPage)
        If TaskbarManager.IsPlatformSupported Then
            Dim client As BnetClient = tabPage.Tag
            If Not client.ThumbView Is Nothing Then
                If TaskbarManager.Instance.TabbedThumbnail.IsThumbnailPreviewAdded(client.ThumbView) Then TaskbarManager.Instance.TabbedThumbnail.RemoveThumbnailPreview(client.ThumbView)
                RemoveHandler client.ThumbView.TabbedThumbnailActivated, AddressOf preview_TabbedThumbnailActivated
                RemoveHandler client.ThumbView.TabbedThumbnailClosed, AddressOf preview_TabbedThumbnailClosed
                RemoveHandler client.ThumbView.TabbedThumbnailMaximized, AddressOf preview_TabbedThumbnailMaximized
                RemoveHandler client.ThumbView.TabbedThumbnailMinimized, AddressOf preview_TabbedThumbnailMinimized
                client.ThumbView = Nothing
            End If
        Else
            Dim client As BnetClient = tabPage.Tag
            If Not client.ThumbView Is Nothing Then
                RemoveHandler client.ThumbView.TabbedThumbnailActivated, AddressOf preview_TabbedThumbnailActivated
                RemoveHandler client.ThumbView.TabbedThumbnailClosed, AddressOf preview_TabbedThumbnailClosed
                RemoveHandler client.ThumbView.TabbedThumbnailMaximized, AddressOf preview_TabbedThumbnailMaximized
                RemoveHandler client.ThumbView.TabbedThumbnailMinimized, AddressOf preview_TabbedThumbnailMinimized
                client.ThumbView = Nothing
            End If
        End If
        bThumbs = False
        For Each ttab As TabPage In tbsProfiles.TabPages
            If Not DirectCast(ttab.Tag, BnetClient).ThumbView Is Nothing Then
                bThumbs = True
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Builds the console window only when none exists or the last one was closed and disposed;
    ''' every call shows it and navigates it to the Gecko error console page again.
    ''' </summary>
    Public Sub ShowErrorConsole()
        If gwError Is Nothing OrElse gwError.IsDisposed Then
            gwError = New ChromeDialog
            With gwError
                .FormBorderStyle = Windows.Forms.FormBorderStyle.Sizable
                .ShowIcon = True
                .MinimizeBox = True
                .MaximizeBox = True
                .ShowInTaskbar = True
                .Icon = My.Resources.Icon
            End With
        End If
        gwError.Show()
        gwError.WebBrowser.Navigate("chrome://global/content/console.xul")
    End Sub
#Region "Tray Handlers"
    Private Sub trayIcon_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles trayIcon.BalloonTipClicked
        ' A set Tag means the balloon was the passive update notice: the form is brought back from
        ' the tray or from minimised, the icon returns to its setting and the About form opens.
        ' Any other balloon click just toggles the form with the tray Show/Hide item.
        If trayIcon.Tag Is Nothing Then
            mnuTrayShow.PerformClick()
        Else
            trayIcon.Tag = Nothing
            If Me.Visible = False Then mnuTrayShow.PerformClick()
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = My.Settings.Main_State
            trayIcon.Visible = My.Settings.TrayIcon
            mnuAbout_Click(sender, e)
        End If
    End Sub

    Private Sub trayIcon_BalloonTipClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles trayIcon.BalloonTipClosed
        ' When the update balloon closes unclicked, the icon that CheckUpdates forced visible goes
        ' back to what the settings ask: TrayIcon while the form is visible, MinToTray or TrayIcon
        ' while it is hidden.
        If Not trayIcon.Tag Is Nothing Then
            trayIcon.Tag = Nothing
            If Me.Visible = True Then
                trayIcon.Visible = My.Settings.TrayIcon
            Else
                trayIcon.Visible = My.Settings.MinToTray Or My.Settings.TrayIcon
            End If
        End If
    End Sub

    Private Sub trayIcon_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles trayIcon.MouseClick
        ' A left click shows a balloon with one line per profile, naming its channel or saying it
        ' is offline; with no tabs it shows the no-profiles text instead.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Me.Visible Then Me.Activate()
            trayIcon.BalloonTipIcon = ToolTipIcon.Info
            trayIcon.BalloonTipTitle = My.Resources.MAIN_TRAY_BALLOON_TITLE
            Dim balloonText As String = String.Empty

            For Each ttab As TabPage In tbsProfiles.TabPages
                Dim client As BnetClient = ttab.Tag
                If client.IsOnline Then
                    balloonText &= ResString(My.Resources.MAIN_TRAY_BALLOON_TEXT, client.Config.Account.ProfileName, client.Channel)
                Else
                    balloonText &= ResString(My.Resources.MAIN_TRAY_BALLOON_TEXT_OFFLINE, client.Config.Account.ProfileName)
                End If
                balloonText &= vbNewLine
            Next
            If String.IsNullOrEmpty(balloonText) Then balloonText = My.Resources.MAIN_NOPROFILES

            trayIcon.BalloonTipText = balloonText
            trayIcon.ShowBalloonTip(45000)
        End If
    End Sub

    Private Sub mnuTrayShow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayShow.Click
        ' Each click flips visibility; the item's text then names the opposite action, and the
        ' icon stays visible while the form is hidden whenever MinToTray or TrayIcon is set.
        Me.Visible = Not Me.Visible
        If Me.Visible Then
            Me.Activate()
            mnuTrayShow.Text = ResMan.GetString("mnuTrayHide.Text")
            trayIcon.Visible = My.Settings.TrayIcon
            If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = My.Settings.Main_State
        Else
            mnuTrayShow.Text = ResMan.GetString("mnuTrayShow.Text")
            trayIcon.Visible = My.Settings.MinToTray Or My.Settings.TrayIcon
        End If
    End Sub

    Private Sub mnuTrayExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTrayExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the tray Profiles submenu on every opening, so it matches the current tabs and
    ''' their statuses. Each profile item's Name holds its client's Index; hovering it copies that
    ''' into selProfile, which the reused mnuTab handlers then act on. mnuTrayProfilesSpace is the
    ''' form's own item, cleared and added back each time.
    ''' </summary>
    Private Sub mnuTray_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuTray.Opening
        If Me.Visible Then
            mnuTrayShow.Text = ResMan.GetString("mnuTrayHide.Text")
        Else
            mnuTrayShow.Text = ResMan.GetString("mnuTrayShow.Text")
        End If
        mnuTrayProfiles.DropDownItems.Clear()
        Dim mnuTrayProfilesAll As New ToolStripMenuItem(ResMan.GetString("mnuProfileAll.Text"))
        Dim mnuTrayProfilesAllConnect As New ToolStripMenuItem(ResMan.GetString("mnuProfileAllConnect.Text"))
        AddHandler mnuTrayProfilesAllConnect.Click, AddressOf mnuProfileAllConnect_Click
        Dim mnuTrayProfilesAllDisconnect As New ToolStripMenuItem(ResMan.GetString("mnuProfileAllDisconnect.Text"))
        AddHandler mnuTrayProfilesAllDisconnect.Click, AddressOf mnuProfileAllDisconnect_Click
        mnuTrayProfilesAll.DropDownItems.Add(mnuTrayProfilesAllConnect)
        mnuTrayProfilesAll.DropDownItems.Add(mnuTrayProfilesAllDisconnect)
        mnuTrayProfiles.DropDownItems.Add(mnuTrayProfilesAll)
        mnuTrayProfiles.DropDownItems.Add(mnuTrayProfilesSpace)
        DirectCast(mnuTrayProfilesAll.DropDown, System.Windows.Forms.ToolStripDropDownMenu).ShowImageMargin = False

        For Each ttab As TabPage In tbsProfiles.TabPages
            Dim client As BnetClient = ttab.Tag
            Dim mnuTrayProfilesTab As New ToolStripMenuItem(client.Config.Account.ProfileName)
            AddHandler mnuTrayProfilesTab.MouseHover, AddressOf mnuTrayProfilesItem_MouseHover
            mnuTrayProfilesTab.Name = client.Index
            Dim mnuTrayProfilesTabConnect As New ToolStripMenuItem(ResMan.GetString(IIf(client.Status > 1, "mnuTabReconnect.Text", "mnuTabConnect.Text")))
            AddHandler mnuTrayProfilesTabConnect.Click, AddressOf mnuTabConnect_Click
            mnuTrayProfilesTab.DropDownItems.Add(mnuTrayProfilesTabConnect)
            Dim mnuTrayProfilesTabDisconnect As New ToolStripMenuItem(ResMan.GetString("mnuTabDisconnect.Text"))
            AddHandler mnuTrayProfilesTabDisconnect.Click, AddressOf mnuTabDisconnect_Click
            mnuTrayProfilesTabDisconnect.Enabled = (client.Status > 1)
            mnuTrayProfilesTab.DropDownItems.Add(mnuTrayProfilesTabDisconnect)
            mnuTrayProfilesTab.DropDownItems.Add(New ToolStripSeparator)
            Dim mnuTrayProfilesTabOptions As New ToolStripMenuItem(ResMan.GetString("mnuTabOptions.Text"))
            AddHandler mnuTrayProfilesTabOptions.Click, AddressOf mnuTabOptions_Click
            mnuTrayProfilesTab.DropDownItems.Add(mnuTrayProfilesTabOptions)
            mnuTrayProfilesTab.DropDownItems.Add(New ToolStripSeparator)
            Dim mnuTrayProfilesTabDelete As New ToolStripMenuItem(ResMan.GetString("mnuTabDelete.Text"))
            AddHandler mnuTrayProfilesTabDelete.Click, AddressOf mnuTabDelete_Click
            mnuTrayProfilesTab.DropDownItems.Add(mnuTrayProfilesTabDelete)
            mnuTrayProfiles.DropDownItems.Add(mnuTrayProfilesTab)
            DirectCast(mnuTrayProfilesTab.DropDown, System.Windows.Forms.ToolStripDropDownMenu).ShowImageMargin = False
        Next
    End Sub

    Private Sub mnuTrayProfilesItem_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        ' sender is late-bound; its Name string is converted to the Integer tab position.
        selProfile = sender.name
    End Sub

#End Region

#Region "Timers"
    Private Sub mnuProfileOptionsPasswordReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileOptionsPasswordReset.Click
        ' Asks over the client's own view, disconnects it if needed, then connects again with
        ' PassReset set on its account.
        If tbsProfiles.TabPages.Count > 0 Then
            Dim client As BnetClient = tbsProfiles.SelectedTab.Tag
            Using msg As New MessageFrame
                If msg.MsgBox(client, "Are you sure you want to reset " & client.Config.Account.Username & "'s Password?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Reset Password?", Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                    If client.Status > 1 Then client.BNCS_Disconnect(False)
                    client.Config.Account.Change.PassReset = True
                    client.BNCS_Connect()
                End If
            End Using
        Else
            Using msg As New MessageFrame()
                msg.MsgBox(Me, My.Resources.MAIN_NOPROFILES, MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub

    Private Sub mnuProfileOptionsEMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileOptionsEMail.Click
        If tbsProfiles.TabPages.Count > 0 Then
            Dim client As BnetClient = tbsProfiles.SelectedTab.Tag
            ' DontFocus is set before the change-e-mail form opens in the client's chat view,
            ' prefilled with the current address.
            client.gChat.DontFocus = True
            client.gChat.ShowChangeEMail(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, My.Resources.MAIN_CHANGE_EMAIL, client.Config.Account.EMail)
        Else
            Using msg As New MessageFrame()
                msg.MsgBox(Me, My.Resources.MAIN_NOPROFILES, MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub

    Private Sub mnuProfileOptionsPasswordChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuProfileOptionsPasswordChange.Click
        If tbsProfiles.TabPages.Count > 0 Then
            Dim client As BnetClient = tbsProfiles.SelectedTab.Tag
            ' Same pattern for the password, prefilled with the stored password.
            client.gChat.DontFocus = True
            client.gChat.ShowChangePassword(GeckoChat.ChatType.ServiceInfo, My.Resources.PROTOCOL_BNCS, My.Resources.MAIN_CHANGE_PASSWORD, client.Config.Account.Password)
        Else
            Using msg As New MessageFrame()
                msg.MsgBox(Me, My.Resources.MAIN_NOPROFILES, MsgBoxStyle.Critical, Nothing, Nothing, Nothing, Nothing)
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Side mouse buttons switch tabs while this form is active, wrapping at both ends. The
    ''' interval doubles as state: 10 ms while idle for quick detection; on the first tick of a
    ''' press the tab switches at once and the wait becomes 350 ms, then 200 ms while held; release
    ''' returns it to 10. Example: holding the forward button on the last of 3 tabs selects tab 0
    ''' next.
    ''' </summary>
    Private Sub tmrMouse_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMouse.Tick
        If Form.ActiveForm Is Me And tbsProfiles.TabCount > 0 Then
            If tmrMouse.Interval = 10 Then
                tmrMouse.Interval = 350
            ElseIf tmrMouse.Interval = 350 Then
                tmrMouse.Interval = 200
            End If
            If MouseButtons = Windows.Forms.MouseButtons.XButton1 Then
                If tbsProfiles.SelectedIndex = 0 Then
                    tbsProfiles.SelectedIndex = tbsProfiles.TabCount - 1
                Else
                    tbsProfiles.SelectedIndex -= 1
                End If
            ElseIf MouseButtons = Windows.Forms.MouseButtons.XButton2 Then
                If tbsProfiles.SelectedIndex = tbsProfiles.TabCount - 1 Then
                    tbsProfiles.SelectedIndex = 0
                Else
                    tbsProfiles.SelectedIndex += 1
                End If
            Else
                tmrMouse.Interval = 10
            End If
        End If
    End Sub

    ''' <summary>
    ''' One-shot: disables itself first, then connects each AutoConnect profile unless the command
    ''' line contains "/offline", pumping messages and pausing 100 ms between connects so they start
    ''' one after another.
    ''' </summary>
    Private Sub tmrInit_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrInit.Tick
        tmrInit.Enabled = False
        For i As Integer = 0 To tbsProfiles.TabPages.Count - 1
            Dim client As BnetClient = tbsProfiles.TabPages.Item(i).Tag
            If client.Config.AutoConnect And Not Command().Contains("/offline") Then
                client.BNCS_Connect()
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            End If
        Next
    End Sub
#End Region

    Private Sub SettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOptionsSettings.Click
        If Not frmSettings.Visible Then frmSettings.Show(Me)
    End Sub

    ''' <summary>
    ''' Carries out the thumbnail action queued in Tag as action name and tab window handle, once;
    ''' Tag is cleared afterwards. The handle is matched against the tab pages, and zero means no
    ''' particular tab.
    ''' </summary>
    Private Sub tmrTrayRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTrayRefresh.Tick
        tmrTrayRefresh.Enabled = False
        If Not tmrTrayRefresh.Tag Is Nothing Then
            Dim sAction As String = DirectCast(tmrTrayRefresh.Tag, Array)(0)
            Dim tabHandle As IntPtr
            Dim wtab As TabPage
            If CType(DirectCast(tmrTrayRefresh.Tag, Array)(1), IntPtr) = IntPtr.Zero Then
                tabHandle = IntPtr.Zero
                wtab = Nothing
            Else
                tabHandle = CType(DirectCast(tmrTrayRefresh.Tag, Array)(1), IntPtr)
                wtab = (From page As TabPage In tbsProfiles.TabPages Where page.Handle = tabHandle).FirstOrDefault
            End If
            Select Case sAction
                Case "Activated"
                    ' Activated restores and brings the form forward, selects the tab whose
                    ' thumbnail was clicked through SelectTab, marks it active on the taskbar and
                    ' redraws the selected tab's preview.
                    If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
                    If Me.Visible And Not WindowState = FormWindowState.Minimized Then Activate()
                    If Not wtab Is Nothing Then SelectTab(wtab)
                    TaskbarManager.Instance.TabbedThumbnail.SetActiveTab(tabHandle)
                    UpdatePreviewBitmap(tbsProfiles.SelectedTab)
                Case "Minimized"
                    WindowState = FormWindowState.Minimized
                Case "Maximized"
                    Me.WindowState = FormWindowState.Maximized
                    ' The redraw is skipped while the tab control has no size or no selected tab,
                    ' since UpdatePreviewBitmap needs a sized client.
                    If Not tbsProfiles.Size = System.Drawing.Size.Empty AndAlso tbsProfiles.TabPages.Count > 0 AndAlso Not tbsProfiles.SelectedTab Is Nothing Then UpdatePreviewBitmap(tbsProfiles.SelectedTab)
                Case "Closed"
                    ' Closing a thumbnail asks whether to delete that profile; No re-creates all
                    ' previews, which puts the closed thumbnail back.
                    If Not wtab Is Nothing Then
                        Dim wgui As BnetClient = wtab.Tag
                        Using msg As New MessageFrame
                            If msg.MsgBox(Me, ResString(My.Resources.DELETE_CONFIRM, wtab.Text), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing, Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                                RemoveProfile(wgui.Index)
                                tbsProfiles.TabPages.Remove(wtab)
                                SaveAllSettings(False)
                            Else
                                RefreshPreviews()
                            End If
                        End Using
                    End If
                Case "Refresh"
                    RefreshPreviews()
            End Select
        End If
        tmrTrayRefresh.Tag = Nothing
    End Sub
    ''' <summary>
    ''' Rebuilds the jump list tasks on each show: the settings file in Notepad, the website, a
    ''' separator, the program folder and the settings folder, with no recent or frequent category.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If TaskbarManager.IsPlatformSupported Then
            Dim Ti As JumpList = JumpList.CreateJumpList
            Ti.ClearAllUserTasks()

            Dim tBotFolder As New JumpListLink(Application.StartupPath, My.Resources.JUMPLIST_BOTFOLDER) With {.IconReference = New IconReference(Application.ExecutablePath, 0)}
            Dim tCfgFolder As New JumpListLink(AppData(), My.Resources.JUMPLIST_CONFIGFOLDER) With {.IconReference = New IconReference("explorer.exe", 0)}
            Dim tSettings As New JumpListLink("notepad.exe", My.Resources.JUMPLIST_SETTINGS) With {.Arguments = AppData() & "\Settings.xml", .IconReference = New IconReference("notepad.exe", 0)}
            Dim tWebsite As New JumpListLink("http://entelechy.example/", My.Resources.JUMPLIST_WEBSITE) With {.IconReference = New IconReference("shell32.dll", 135)}

            Ti.AddUserTasks({tSettings})
            Ti.AddUserTasks({tWebsite})
            Ti.AddUserTasks({New JumpListSeparator})
            Ti.AddUserTasks({tBotFolder})
            Ti.AddUserTasks({tCfgFolder})
            Ti.KnownCategoryToDisplay = JumpListKnownCategoryType.Neither
            Ti.Refresh()
        End If
    End Sub

#Region "Thumbnail Handlers"
    Private Sub ttbConnect_Click(ByVal sender As Object, ByVal e As ThumbnailButtonClickedEventArgs) Handles ttbConnect.Click
        ' The toolbar buttons are shared by all tabs; the tab is found from the window handle the
        ' click came from.
        Dim wtab As TabPage = (From page As TabPage In tbsProfiles.TabPages Where page.Handle = e.WindowHandle).FirstOrDefault
        Dim wgui As BnetClient = wtab.Tag
        wgui.BNCS_Connect()
    End Sub

    Private Sub ttbDisconnect_Click(ByVal sender As Object, ByVal e As ThumbnailButtonClickedEventArgs) Handles ttbDisconnect.Click
        Dim wtab As TabPage = (From page As TabPage In tbsProfiles.TabPages Where page.Handle = e.WindowHandle).FirstOrDefault
        Dim wgui As BnetClient = wtab.Tag
        wgui.BNCS_Disconnect(False)
    End Sub
#End Region

#Region "Menu Updates"
    Private Sub mnuHelpComment_Click(sender As Object, e As System.EventArgs) Handles mnuHelpComment.Click
        frmComment.Show(Me)
    End Sub

    Private Sub mnuProfileHistory_Click(sender As Object, e As System.EventArgs) Handles mnuProfileHistory.Click
        frmHistory.Show()
    End Sub

    Private Sub mnuOptions_DropDownOpening(sender As Object, e As System.EventArgs) Handles mnuOptions.DropDownOpening
        selProfile = -1
    End Sub

    Private Sub mnuHelp_DropDownOpening(sender As Object, e As System.EventArgs) Handles mnuHelp.DropDownOpening
        ' Help items are enabled only when a tab exists; the trouble item's text shows which of
        ' its two steps comes next, going by IsReadyForBan.
        If tbsProfiles.TabPages.Count > 0 Then
            mnuHelpTrouble.Enabled = True
            mnuHelpChat.Enabled = True
            mnuHelpTrouble.Text = IIf(DirectCast(tbsProfiles.SelectedTab.Tag, BnetClient).IsReadyForBan, My.Resources.MAIN_FTPBAN_MENU_GETBANNED, My.Resources.MAIN_FTPBAN_MENU_PREPARE)
        Else
            mnuHelpTrouble.Text = My.Resources.MAIN_FTPBAN_MENU_PREPARE
            mnuHelpTrouble.Enabled = False
            mnuHelpChat.Enabled = False
        End If
    End Sub

    Private Sub mnuHelpTrouble_Click(sender As Object, e As System.EventArgs) Handles mnuHelpTrouble.Click
        ' Two confirmed steps on the selected client: the first click runs ReadyBan, a later click
        ' runs GetBanned.
        If Not DirectCast(tbsProfiles.SelectedTab.Tag, BnetClient).IsReadyForBan Then
            Using msg As New MessageFrame
                If msg.MsgBox(Me, My.Resources.MAIN_FTPBAN_PREPARE, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.MAIN_FTPBAN_PREPARE_TITLE, Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                    DirectCast(tbsProfiles.SelectedTab.Tag, BnetClient).ReadyBan()
                    mnuHelpTrouble.Text = My.Resources.MAIN_FTPBAN_MENU_GETBANNED
                End If
            End Using
        Else
            Using msg As New MessageFrame
                If msg.MsgBox(Me, ResString(My.Resources.MAIN_FTPBAN_GETBANNED, DirectCast(tbsProfiles.SelectedTab.Tag, BnetClient).Config.Account.ProfileName), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Resources.MAIN_FTPBAN_GETBANNED_TITLE, Nothing, Nothing, Nothing) = MsgBoxResult.Yes Then
                    DirectCast(tbsProfiles.SelectedTab.Tag, BnetClient).GetBanned()
                End If
            End Using
        End If
    End Sub
#End Region

#Region "UI Updater"
    ''' <summary>
    ''' Redraws one tab's preview per tick, round-robin through Tag. After the first full pass the
    ''' interval becomes 5000 ms, so with 3 tabs each thumbnail is redrawn every 15 seconds.
    ''' Example: Tag goes 0, 1, 2, then at 3 resets to 0.
    ''' </summary>
    Private Sub tmrPreviews_Tick(sender As Object, e As System.EventArgs) Handles tmrPreviews.Tick
        If tbsProfiles.TabPages.Count > 0 Then
            If tmrPreviews.Tag < tbsProfiles.TabCount Then
                UpdatePreviewBitmap(tbsProfiles.TabPages(tmrPreviews.Tag))
            Else
                tmrPreviews.Interval = 5000
                tmrPreviews.Tag = 0
                UpdatePreviewBitmap(tbsProfiles.TabPages(tmrPreviews.Tag))
            End If
            tmrPreviews.Tag += 1
        End If
    End Sub
#End Region

#Region "Easter Eggs"
    Public Sub PlayDREAMS()
        ' Writes the MIDI resource to the temp folder and plays it through MCI, only when nothing
        ' is playing already. The one-shot timer calls StopDREAMS on a thread-pool thread; a
        ' period of -1 means it fires once.
        If DREAMS Is Nothing Then
            Try
                My.Computer.FileSystem.WriteAllBytes(AppTemp() & "\DREAMS.mid", My.Resources.DREAMS, False)
            Catch ex As Exception
                'nop?
            End Try
            If My.Computer.FileSystem.FileExists(AppTemp() & "\DREAMS.mid") Then
                DREAMS = New MCIPlayer(AppTemp() & "\DREAMS.mid")
                DREAMS.Play()
                dTimer = New Threading.Timer(New Threading.TimerCallback(AddressOf StopDREAMS), dTimer, 360000, -1) ' 6 minutes, should fit 5:41 (341s)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stops and releases the player, drops the timer and deletes the temp file, ignoring a failed
    ''' delete; it may be called when nothing is playing.
    ''' </summary>
    Public Sub StopDREAMS()
        If Not DREAMS Is Nothing Then
            DREAMS.Stop()
            DREAMS.Close()
            DREAMS.CloseAll()
            DREAMS.Dispose()
            DREAMS = Nothing
        End If
        If Not dTimer Is Nothing Then dTimer = Nothing
        If My.Computer.FileSystem.FileExists(AppTemp() & "\DREAMS.mid") Then
            Try
                My.Computer.FileSystem.DeleteFile(AppTemp() & "\DREAMS.mid")
            Catch ex As Exception
                'nop?
            End Try
        End If
    End Sub

    Private Sub mnuProfileRefresher_Click(sender As Object, e As System.EventArgs) Handles mnuProfileRefresher.Click
        frmRefresher.Show(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Wrapper that sends MCI command strings through winmm. The device alias is the file name
    ''' without extension, so each command names the device that New opened.
    ''' </summary>
    Private Class MCIPlayer
        Implements IDisposable
        <System.Runtime.InteropServices.DllImport("winmm.dll", EntryPoint:="mciSendString")> _
        Private Shared Function mciSendString(ByVal strCommand As String, ByVal strReturn As System.Text.StringBuilder, ByVal iReturnLength As Integer, ByVal hwndCallback As IntPtr) As Long
        End Function
        Private sAlias As String
        Public Sub New(ByVal sFileName As String)
            If Not Me.Status = "" Then Me.Close()
            sAlias = IO.Path.GetFileNameWithoutExtension(sFileName)
            Dim Cmd As String
            Cmd = "open """ & sFileName & """ alias " & sAlias
            Call mciSendString(Cmd, Nothing, 0, System.IntPtr.Zero)
        End Sub
        Public Sub Close()
            Dim Cmd As String
            Cmd = "close " & sAlias
            Call mciSendString(Cmd, Nothing, 0, System.IntPtr.Zero)
            sAlias = String.Empty
        End Sub
        Public Sub CloseAll()
            Dim Cmd As String
            Cmd = "close all wait"
            Call mciSendString(Cmd, Nothing, 0, System.IntPtr.Zero)
        End Sub
        Public Sub Pause()
            Dim Cmd As String
            Cmd = "pause " & sAlias
            Call mciSendString(Cmd, Nothing, 0, System.IntPtr.Zero)
        End Sub
        Public Sub Play()
            Dim Cmd As String
            Cmd = "play " & sAlias
            Call mciSendString(Cmd, Nothing, 0, System.IntPtr.Zero)
        End Sub
        Public Sub [Resume]()
            Dim Cmd As String
            Cmd = "play " & sAlias & " from " & CLng(Me.Status)
            Call mciSendString(Cmd, Nothing, 0, System.IntPtr.Zero)
        End Sub
        Public Sub [Stop]()
            Dim Cmd As String
            Cmd = "stop " & sAlias
            Call mciSendString(Cmd, Nothing, 0, System.IntPtr.Zero)
        End Sub
        ''' <summary>
        ''' Returns the device's mode text from "status alias mode", read into a 128-character
        ''' buffer.
        ''' </summary>
        Public Function Status() As String
            Dim sOut As New System.Text.StringBuilder(128)
            mciSendString("status " & sAlias & " mode", sOut, sOut.Capacity, System.IntPtr.Zero)
            Return sOut.ToString
        End Function

        Private disposedValue As Boolean

        ''' <summary>
        ''' Managed disposal stops and closes the device and all MCI devices; disposedValue keeps
        ''' this to one time.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    Me.Stop()
                    Me.Close()
                    Me.CloseAll()
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
End Class
