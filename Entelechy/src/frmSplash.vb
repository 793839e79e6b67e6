' A splash form that shows startup progress and version details while other code loads. Background
' threads call SetStatus and SetMozVer, which re-post themselves onto the UI thread with
' BeginInvoke. Each status advances a step counter kept in pbLoader.Tag and redraws a tiled bar
' out of seven steps, mirrored on the Windows taskbar where supported. The status "OFF" closes the
' form, and its closing handler restores the settings backup. On load, seven icons are hidden and
' then revealed one per timer tick.
Imports Microsoft.WindowsAPICodePack.Taskbar

Public NotInheritable Class frmSplash

    Private Delegate Sub SetStatusCallBack(ByVal Status As String, ByVal NoIncr As Boolean)
    Private Delegate Sub SetVerCallBack(ByVal Version As String)

    ''' <summary>
    ''' BeginInvoke queues the call and returns without waiting, so a worker thread is never blocked
    ''' by the UI. Queued calls still run in the order they were posted. Pass NoIncr True to change
    ''' only the text and keep the bar at its current step.
    ''' </summary>
    Public Sub SetStatus(ByVal Status As String, Optional ByVal NoIncr As Boolean = False)
        If Me.InvokeRequired Then
            Dim d As New SetStatusCallBack(AddressOf SetStatus)
            Me.BeginInvoke(d, New Object() {Status, NoIncr})
        ElseIf Status = "OFF" Then
            Me.Close()
        Else
            If NoIncr = False Then pbLoader.Tag += 1
            ' The bar and the taskbar progress both use the same Tag/7 ratio, so they stay in step
            ' with each other.
            SetProgress(pbLoader.Tag, 7)
            If TaskbarManager.IsPlatformSupported Then
                TaskbarManager.Instance.SetProgressState(TaskbarProgressBarState.Normal)
                TaskbarManager.Instance.SetProgressValue(pbLoader.Tag, 7)
            End If
            lblStatus.Text = Status
        End If
    End Sub

    ''' <summary>
    ''' Each call draws a fresh transparent bitmap and fills its left part with the tiled texture.
    ''' In VB, / is floating-point division, so the width is not cut to zero. For example, Value 3
    ''' and Max 7 on a 210-pixel-wide box give CInt(210 * 3 / 7) = 90 pixels.
    ''' </summary>
    Private Sub SetProgress(Value As Integer, Max As Integer)
        Dim bmpPreview As New Bitmap(pbLoader.Width, pbLoader.Height)
        Using g = Graphics.FromImage(bmpPreview)
            g.Clear(Color.Transparent)
            Dim tBrush As New TextureBrush(My.Resources.RECORD_WAR3_EXPBAR, System.Drawing.Drawing2D.WrapMode.Tile)
            g.FillRectangle(tBrush, 0, 0, CInt(pbLoader.Width * (Value / Max)), pbLoader.Height)
        End Using
        pbLoader.Image = bmpPreview
    End Sub

    ''' <summary>
    ''' The backup goes back into Settings.xml before End stops the process. The current file must
    ''' move aside first because RenameFile will not overwrite an existing file. Closed by Application.Exit, the
    ''' program is already ending: End there would wait (Mono) for finalizers that need the forms Exit holds.
    ''' </summary>
    Private Sub frmSplash_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If My.Computer.FileSystem.FileExists(AppData & "\Settings.bak") Then
            If My.Computer.FileSystem.FileExists(AppData & "\Settings.xml") Then
                My.Computer.FileSystem.RenameFile(AppData & "\Settings.xml", "Settings.old")
                My.Computer.FileSystem.RenameFile(AppData & "\Settings.bak", "Settings.xml")
            Else
                My.Computer.FileSystem.RenameFile(AppData & "\Settings.bak", "Settings.xml")
            End If
        End If
        If e.CloseReason <> CloseReason.ApplicationExitCall Then End
    End Sub

    ''' <summary>
    ''' The label only changes, and only fades, when the version text differs from what it already
    ''' shows. The loop runs S = 0, 8, …, 248, which is 32 steps of 50 ms, about 1.6 seconds on the
    ''' UI thread. DoEvents repaints the label between steps so the fade from black toward white is
    ''' visible.
    ''' </summary>
    Public Sub SetMozVer(ByVal Version As String)
        If Me.InvokeRequired Then
            Dim d As New SetVerCallBack(AddressOf SetMozVer)
            Me.BeginInvoke(d, New Object() {Version})
        Else
            If lblMozVer.Text <> "XULRunner v" + Version Then
                lblMozVer.ForeColor = Color.Black
                lblMozVer.Text = "XULRunner v" + Version
                For S As Integer = 0 To 255 Step 8
                    lblMozVer.ForeColor = Color.FromArgb(255, S, S, S)
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(50)
                Next
            End If
        End If
    End Sub

    Private Sub frmSplash_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' With the Splash setting off, no setup runs and the labels and icons keep their designer
        ' values.
        If My.Settings.Splash = False Then Exit Sub
        UpdateLayeredBackground()
        lblVer.Text = Version
        ' XULRunnerDir is joined to "platform.ini" with no separator, so it must already end with
        ' one.
        If My.Computer.FileSystem.FileExists(XULRunnerDir & "platform.ini") Then
            Using Moz As New INIReader(XULRunnerDir & "platform.ini")
                lblMozVer.Text = "XULRunner v" & Moz.GetValue("Build", "Milestone")
            End Using
        Else
            lblMozVer.Text = ""
        End If
        ParseIconsDefault()
        If My.Computer.FileSystem.DirectoryExists(Icons_Temp & "\icons\") Then
            ' The icons are hidden before their images load, so the timer can reveal them in a
            ' fixed order.
            pctBLIZ.Visible = False
            pctBNET.Visible = False
            pctDRTL.Visible = False
            pctD2DV.Visible = False
            pctSTAR.Visible = False
            pctW2BN.Visible = False
            pctWAR3.Visible = False
            ' The bytes are read into a MemoryStream so the PNG file on disk stays unlocked. The
            ' stream is left open because GDI+ needs it for as long as the image exists.
            pctBLIZ.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\" + "FLAG_1.png")))
            pctBNET.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\" + "FLAG_8.png")))
            pctDRTL.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\" + "DRTL.png")))
            pctD2DV.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\" + "D2DV.png")))
            pctSTAR.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\" + "STAR.png")))
            pctW2BN.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\" + "W2BN.png")))
            pctWAR3.Image = Image.FromStream(New IO.MemoryStream(My.Computer.FileSystem.ReadAllBytes(Icons_Temp & "\icons\" + "WAR3.png")))
            tmrUpdate.Start()
        End If
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

    Private Sub pctMozilla_Click(sender As System.Object, e As System.EventArgs) Handles pctMozilla.Click
        OpenShell("http://www.mozilla.org/poweredby")
    End Sub

    Private Sub pctBattleNet_Click(sender As System.Object, e As System.EventArgs) Handles pctBattleNet.Click
        OpenShell("http://www.battle.net/")
    End Sub

    ''' <summary>
    ''' Each tick shows the first hidden icon in the fixed order. Once all seven are visible, the
    ''' eighth tick stops the timer.
    ''' </summary>
    Private Sub tmrUpdate_Tick(sender As System.Object, e As System.EventArgs) Handles tmrUpdate.Tick
        If pctBLIZ.Visible = False Then
            pctBLIZ.Visible = True
        ElseIf pctBNET.Visible = False Then
            pctBNET.Visible = True
        ElseIf pctDRTL.Visible = False Then
            pctDRTL.Visible = True
        ElseIf pctD2DV.Visible = False Then
            pctD2DV.Visible = True
        ElseIf pctSTAR.Visible = False Then
            pctSTAR.Visible = True
        ElseIf pctW2BN.Visible = False Then
            pctW2BN.Visible = True
        ElseIf pctWAR3.Visible = False Then
            pctWAR3.Visible = True
        Else
            tmrUpdate.Stop()
        End If
    End Sub


End Class
