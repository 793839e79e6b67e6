<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSplash
    Inherits Entelechy.AlphaForm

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
    Friend WithEvents lblVer As System.Windows.Forms.Label
    Friend WithEvents lblDetails As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplash))
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblDetails = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.pctAppTitle = New System.Windows.Forms.PictureBox()
        Me.lblVer = New System.Windows.Forms.Label()
        Me.pbLoader = New System.Windows.Forms.PictureBox()
        Me.pctMozilla = New System.Windows.Forms.PictureBox()
        Me.pctBNET = New System.Windows.Forms.PictureBox()
        Me.pctDRTL = New System.Windows.Forms.PictureBox()
        Me.pctD2DV = New System.Windows.Forms.PictureBox()
        Me.pctSTAR = New System.Windows.Forms.PictureBox()
        Me.pctW2BN = New System.Windows.Forms.PictureBox()
        Me.pctWAR3 = New System.Windows.Forms.PictureBox()
        Me.pctBLIZ = New System.Windows.Forms.PictureBox()
        Me.tmrUpdate = New System.Windows.Forms.Timer(Me.components)
        Me.pctBattleNet = New System.Windows.Forms.PictureBox()
        Me.lblMozVer = New System.Windows.Forms.Label()
        CType(Me.pctAppTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbLoader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctMozilla, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctBNET, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctDRTL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD2DV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctSTAR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctW2BN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctWAR3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctBLIZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctBattleNet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.BackColor = System.Drawing.Color.Transparent
        Me.lblStatus.Name = "lblStatus"
        '
        'lblDetails
        '
        resources.ApplyResources(Me.lblDetails, "lblDetails")
        Me.lblDetails.BackColor = System.Drawing.Color.Transparent
        Me.lblDetails.Name = "lblDetails"
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Maroon
        resources.ApplyResources(Me.cmdClose, "cmdClose")
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabStop = False
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'pctAppTitle
        '
        Me.pctAppTitle.BackColor = System.Drawing.Color.Transparent
        Me.pctAppTitle.Image = My.Resources.Resources.BANNER_ENTELECHY
        resources.ApplyResources(Me.pctAppTitle, "pctAppTitle")
        Me.pctAppTitle.Name = "pctAppTitle"
        Me.pctAppTitle.TabStop = False
        '
        'lblVer
        '
        resources.ApplyResources(Me.lblVer, "lblVer")
        Me.lblVer.BackColor = System.Drawing.Color.Transparent
        Me.lblVer.Name = "lblVer"
        '
        'pbLoader
        '
        Me.pbLoader.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pbLoader, "pbLoader")
        Me.pbLoader.Name = "pbLoader"
        Me.pbLoader.TabStop = False
        '
        'pctMozilla
        '
        Me.pctMozilla.BackColor = System.Drawing.Color.Transparent
        Me.pctMozilla.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pctMozilla.Image = My.Resources.Resources.MOZILLA
        resources.ApplyResources(Me.pctMozilla, "pctMozilla")
        Me.pctMozilla.Name = "pctMozilla"
        Me.pctMozilla.TabStop = False
        '
        'pctBNET
        '
        Me.pctBNET.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pctBNET, "pctBNET")
        Me.pctBNET.Name = "pctBNET"
        Me.pctBNET.TabStop = False
        '
        'pctDRTL
        '
        Me.pctDRTL.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pctDRTL, "pctDRTL")
        Me.pctDRTL.Name = "pctDRTL"
        Me.pctDRTL.TabStop = False
        '
        'pctD2DV
        '
        Me.pctD2DV.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pctD2DV, "pctD2DV")
        Me.pctD2DV.Name = "pctD2DV"
        Me.pctD2DV.TabStop = False
        '
        'pctSTAR
        '
        Me.pctSTAR.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pctSTAR, "pctSTAR")
        Me.pctSTAR.Name = "pctSTAR"
        Me.pctSTAR.TabStop = False
        '
        'pctW2BN
        '
        Me.pctW2BN.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pctW2BN, "pctW2BN")
        Me.pctW2BN.Name = "pctW2BN"
        Me.pctW2BN.TabStop = False
        '
        'pctWAR3
        '
        Me.pctWAR3.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pctWAR3, "pctWAR3")
        Me.pctWAR3.Name = "pctWAR3"
        Me.pctWAR3.TabStop = False
        '
        'pctBLIZ
        '
        Me.pctBLIZ.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.pctBLIZ, "pctBLIZ")
        Me.pctBLIZ.Name = "pctBLIZ"
        Me.pctBLIZ.TabStop = False
        '
        'tmrUpdate
        '
        Me.tmrUpdate.Interval = 250
        '
        'pctBattleNet
        '
        Me.pctBattleNet.BackColor = System.Drawing.Color.Transparent
        Me.pctBattleNet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pctBattleNet.Image = My.Resources.Resources.BANNER_BATTLENET
        resources.ApplyResources(Me.pctBattleNet, "pctBattleNet")
        Me.pctBattleNet.Name = "pctBattleNet"
        Me.pctBattleNet.TabStop = False
        '
        'lblMozVer
        '
        resources.ApplyResources(Me.lblMozVer, "lblMozVer")
        Me.lblMozVer.BackColor = System.Drawing.Color.Transparent
        Me.lblMozVer.Name = "lblMozVer"
        '
        'frmSplash
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Fuchsia
        Me.BlendedBackground = My.Resources.Resources.splash
        Me.Controls.Add(Me.lblMozVer)
        Me.Controls.Add(Me.pctBattleNet)
        Me.Controls.Add(Me.pctWAR3)
        Me.Controls.Add(Me.pctW2BN)
        Me.Controls.Add(Me.pctSTAR)
        Me.Controls.Add(Me.pctD2DV)
        Me.Controls.Add(Me.pctDRTL)
        Me.Controls.Add(Me.pctBLIZ)
        Me.Controls.Add(Me.pctBNET)
        Me.Controls.Add(Me.pctMozilla)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.pbLoader)
        Me.Controls.Add(Me.lblDetails)
        Me.Controls.Add(Me.pctAppTitle)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.lblVer)
        Me.DrawControlBackgrounds = True
        Me.EnhancedRendering = True
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = My.Resources.Resources.Icon
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplash"
        Me.SizeMode = Entelechy.AlphaForm.SizeModes.Clip
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        CType(Me.pctAppTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbLoader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctMozilla, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctBNET, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctDRTL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD2DV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctSTAR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctW2BN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctWAR3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctBLIZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctBattleNet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents pctAppTitle As System.Windows.Forms.PictureBox
    Friend WithEvents pbLoader As System.Windows.Forms.PictureBox
    Friend WithEvents pctMozilla As System.Windows.Forms.PictureBox
    Friend WithEvents pctBNET As System.Windows.Forms.PictureBox
    Friend WithEvents pctDRTL As System.Windows.Forms.PictureBox
    Friend WithEvents pctD2DV As System.Windows.Forms.PictureBox
    Friend WithEvents pctSTAR As System.Windows.Forms.PictureBox
    Friend WithEvents pctW2BN As System.Windows.Forms.PictureBox
    Friend WithEvents pctWAR3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctBLIZ As System.Windows.Forms.PictureBox
    Friend WithEvents tmrUpdate As System.Windows.Forms.Timer
    Friend WithEvents pctBattleNet As System.Windows.Forms.PictureBox
    Friend WithEvents lblMozVer As System.Windows.Forms.Label
End Class
