<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSettings))
        Me.pnlSettings = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdApply = New System.Windows.Forms.Button()
        Me.chkUpdates = New System.Windows.Forms.CheckBox()
        Me.chkTaskbarThumbnails = New System.Windows.Forms.CheckBox()
        Me.chkAppData = New System.Windows.Forms.CheckBox()
        Me.chkSplash = New System.Windows.Forms.CheckBox()
        Me.chkTray = New System.Windows.Forms.CheckBox()
        Me.chkTrayMin = New System.Windows.Forms.CheckBox()
        Me.chk5ButtonMouse = New System.Windows.Forms.CheckBox()
        Me.pnlPlayer = New System.Windows.Forms.TableLayoutPanel()
        Me.lblPlayer = New System.Windows.Forms.Label()
        Me.cmbPlayer = New System.Windows.Forms.ComboBox()
        Me.pnlPath = New System.Windows.Forms.TableLayoutPanel()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.cmdPath = New System.Windows.Forms.Button()
        Me.pnlSettings.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlPlayer.SuspendLayout()
        Me.pnlPath.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlSettings
        '
        resources.ApplyResources(Me.pnlSettings, "pnlSettings")
        Me.pnlSettings.Controls.Add(Me.pnlButtons, 1, 4)
        Me.pnlSettings.Controls.Add(Me.chkUpdates, 0, 0)
        Me.pnlSettings.Controls.Add(Me.chkTaskbarThumbnails, 1, 0)
        Me.pnlSettings.Controls.Add(Me.chkAppData, 0, 2)
        Me.pnlSettings.Controls.Add(Me.chkSplash, 0, 1)
        Me.pnlSettings.Controls.Add(Me.chkTray, 1, 1)
        Me.pnlSettings.Controls.Add(Me.chkTrayMin, 1, 2)
        Me.pnlSettings.Controls.Add(Me.chk5ButtonMouse, 1, 3)
        Me.pnlSettings.Controls.Add(Me.pnlPlayer, 0, 3)
        Me.pnlSettings.Controls.Add(Me.pnlPath, 0, 4)
        Me.pnlSettings.Name = "pnlSettings"
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.pnlButtons.Controls.Add(Me.cmdOK, 0, 0)
        Me.pnlButtons.Controls.Add(Me.cmdCancel, 1, 0)
        Me.pnlButtons.Controls.Add(Me.cmdApply, 2, 0)
        Me.pnlButtons.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.pnlButtons.Name = "pnlButtons"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCancel.Name = "cmdCancel"
        '
        'cmdApply
        '
        resources.ApplyResources(Me.cmdApply, "cmdApply")
        Me.cmdApply.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdApply.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdApply.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdApply.Name = "cmdApply"
        '
        'chkUpdates
        '
        resources.ApplyResources(Me.chkUpdates, "chkUpdates")
        Me.chkUpdates.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkUpdates.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.chkUpdates.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chkUpdates.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkUpdates.Name = "chkUpdates"
        '
        'chkTaskbarThumbnails
        '
        resources.ApplyResources(Me.chkTaskbarThumbnails, "chkTaskbarThumbnails")
        Me.chkTaskbarThumbnails.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkTaskbarThumbnails.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.chkTaskbarThumbnails.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chkTaskbarThumbnails.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkTaskbarThumbnails.Name = "chkTaskbarThumbnails"
        '
        'chkAppData
        '
        resources.ApplyResources(Me.chkAppData, "chkAppData")
        Me.chkAppData.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkAppData.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.chkAppData.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chkAppData.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkAppData.Name = "chkAppData"
        '
        'chkSplash
        '
        resources.ApplyResources(Me.chkSplash, "chkSplash")
        Me.chkSplash.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkSplash.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.chkSplash.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chkSplash.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkSplash.Name = "chkSplash"
        '
        'chkTray
        '
        resources.ApplyResources(Me.chkTray, "chkTray")
        Me.chkTray.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkTray.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.chkTray.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chkTray.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkTray.Name = "chkTray"
        '
        'chkTrayMin
        '
        resources.ApplyResources(Me.chkTrayMin, "chkTrayMin")
        Me.chkTrayMin.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chkTrayMin.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.chkTrayMin.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chkTrayMin.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkTrayMin.Name = "chkTrayMin"
        '
        'chk5ButtonMouse
        '
        resources.ApplyResources(Me.chk5ButtonMouse, "chk5ButtonMouse")
        Me.chk5ButtonMouse.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.chk5ButtonMouse.FlatAppearance.CheckedBackColor = System.Drawing.Color.Black
        Me.chk5ButtonMouse.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.chk5ButtonMouse.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chk5ButtonMouse.Name = "chk5ButtonMouse"
        '
        'pnlPlayer
        '
        resources.ApplyResources(Me.pnlPlayer, "pnlPlayer")
        Me.pnlPlayer.Controls.Add(Me.lblPlayer, 0, 0)
        Me.pnlPlayer.Controls.Add(Me.cmbPlayer, 1, 0)
        Me.pnlPlayer.Name = "pnlPlayer"
        '
        'lblPlayer
        '
        resources.ApplyResources(Me.lblPlayer, "lblPlayer")
        Me.lblPlayer.Name = "lblPlayer"
        '
        'cmbPlayer
        '
        resources.ApplyResources(Me.cmbPlayer, "cmbPlayer")
        Me.cmbPlayer.BackColor = System.Drawing.Color.Black
        Me.cmbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPlayer.ForeColor = System.Drawing.Color.White
        Me.cmbPlayer.FormattingEnabled = True
        Me.cmbPlayer.Items.AddRange(New Object() {resources.GetString("cmbPlayer.Items"), resources.GetString("cmbPlayer.Items1"), resources.GetString("cmbPlayer.Items2"), resources.GetString("cmbPlayer.Items3")})
        Me.cmbPlayer.Name = "cmbPlayer"
        '
        'pnlPath
        '
        resources.ApplyResources(Me.pnlPath, "pnlPath")
        Me.pnlPath.Controls.Add(Me.lblPath, 0, 0)
        Me.pnlPath.Controls.Add(Me.txtPath, 1, 0)
        Me.pnlPath.Controls.Add(Me.cmdPath, 2, 0)
        Me.pnlPath.Name = "pnlPath"
        '
        'lblPath
        '
        resources.ApplyResources(Me.lblPath, "lblPath")
        Me.lblPath.Name = "lblPath"
        '
        'txtPath
        '
        resources.ApplyResources(Me.txtPath, "txtPath")
        Me.txtPath.BackColor = System.Drawing.Color.Black
        Me.txtPath.BorderStyle = modConstants.TextBoxBorder
        Me.txtPath.ForeColor = System.Drawing.Color.White
        Me.txtPath.Name = "txtPath"
        Me.txtPath.ReadOnly = True
        '
        'cmdPath
        '
        resources.ApplyResources(Me.cmdPath, "cmdPath")
        Me.cmdPath.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdPath.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdPath.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdPath.Name = "cmdPath"
        Me.cmdPath.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ControlBox = False
        Me.Controls.Add(Me.pnlSettings)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = My.Resources.Resources.Icon
        Me.Name = "frmSettings"
        Me.pnlSettings.ResumeLayout(False)
        Me.pnlSettings.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlPlayer.ResumeLayout(False)
        Me.pnlPlayer.PerformLayout()
        Me.pnlPath.ResumeLayout(False)
        Me.pnlPath.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlSettings As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents chkUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents chkTaskbarThumbnails As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppData As System.Windows.Forms.CheckBox
    Friend WithEvents chkSplash As System.Windows.Forms.CheckBox
    Friend WithEvents chkTray As System.Windows.Forms.CheckBox
    Friend WithEvents chkTrayMin As System.Windows.Forms.CheckBox
    Friend WithEvents chk5ButtonMouse As System.Windows.Forms.CheckBox
    Friend WithEvents pnlPlayer As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblPlayer As System.Windows.Forms.Label
    Friend WithEvents cmbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents pnlPath As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents txtPath As System.Windows.Forms.TextBox
    Friend WithEvents cmdPath As System.Windows.Forms.Button
End Class
