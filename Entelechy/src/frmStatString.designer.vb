<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatString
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmStatString))
        Me.imlDRTLChars = New System.Windows.Forms.ImageList(Me.components)
        Me.pctCharacter = New System.Windows.Forms.PictureBox()
        Me.pnlStatstring = New System.Windows.Forms.TableLayoutPanel()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblLevel = New System.Windows.Forms.Label()
        Me.txtLevel = New System.Windows.Forms.TextBox()
        Me.lblDots = New System.Windows.Forms.Label()
        Me.txtDots = New System.Windows.Forms.TextBox()
        Me.txtGold = New System.Windows.Forms.TextBox()
        Me.lblGold = New System.Windows.Forms.Label()
        Me.txtStrength = New System.Windows.Forms.TextBox()
        Me.lblStrength = New System.Windows.Forms.Label()
        Me.txtMagic = New System.Windows.Forms.TextBox()
        Me.lblMagic = New System.Windows.Forms.Label()
        Me.txtDexterity = New System.Windows.Forms.TextBox()
        Me.lblDexterity = New System.Windows.Forms.Label()
        Me.pctDiablo = New System.Windows.Forms.PictureBox()
        Me.txtVitality = New System.Windows.Forms.TextBox()
        Me.lblVitality = New System.Windows.Forms.Label()
        Me.cmbClass = New System.Windows.Forms.ComboBox()
        Me.lblStatstring = New System.Windows.Forms.Label()
        Me.txtStatstring = New System.Windows.Forms.TextBox()
        CType(Me.pctCharacter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStatstring.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.pctDiablo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'imlDRTLChars
        '
        Me.imlDRTLChars.ImageStream = CType(resources.GetObject("imlDRTLChars.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlDRTLChars.TransparentColor = System.Drawing.Color.Transparent
        Me.imlDRTLChars.Images.SetKeyName(0, "Warrior")
        Me.imlDRTLChars.Images.SetKeyName(1, "Rogue")
        Me.imlDRTLChars.Images.SetKeyName(2, "Sorcerer")
        Me.imlDRTLChars.Images.SetKeyName(3, "Other")
        '
        'pctCharacter
        '
        Me.pnlStatstring.SetColumnSpan(Me.pctCharacter, 2)
        resources.ApplyResources(Me.pctCharacter, "pctCharacter")
        Me.pctCharacter.Name = "pctCharacter"
        Me.pctCharacter.TabStop = False
        '
        'pnlStatstring
        '
        resources.ApplyResources(Me.pnlStatstring, "pnlStatstring")
        Me.pnlStatstring.Controls.Add(Me.lblClass, 0, 2)
        Me.pnlStatstring.Controls.Add(Me.pnlButtons, 3, 5)
        Me.pnlStatstring.Controls.Add(Me.lblLevel, 0, 1)
        Me.pnlStatstring.Controls.Add(Me.txtLevel, 1, 1)
        Me.pnlStatstring.Controls.Add(Me.lblDots, 0, 3)
        Me.pnlStatstring.Controls.Add(Me.txtDots, 1, 3)
        Me.pnlStatstring.Controls.Add(Me.txtGold, 1, 4)
        Me.pnlStatstring.Controls.Add(Me.lblGold, 0, 4)
        Me.pnlStatstring.Controls.Add(Me.txtStrength, 3, 1)
        Me.pnlStatstring.Controls.Add(Me.lblStrength, 2, 1)
        Me.pnlStatstring.Controls.Add(Me.txtMagic, 3, 2)
        Me.pnlStatstring.Controls.Add(Me.lblMagic, 2, 2)
        Me.pnlStatstring.Controls.Add(Me.txtDexterity, 3, 3)
        Me.pnlStatstring.Controls.Add(Me.lblDexterity, 2, 3)
        Me.pnlStatstring.Controls.Add(Me.pctCharacter, 2, 0)
        Me.pnlStatstring.Controls.Add(Me.pctDiablo, 0, 0)
        Me.pnlStatstring.Controls.Add(Me.txtVitality, 3, 4)
        Me.pnlStatstring.Controls.Add(Me.lblVitality, 2, 4)
        Me.pnlStatstring.Controls.Add(Me.cmbClass, 1, 2)
        Me.pnlStatstring.Controls.Add(Me.lblStatstring, 0, 5)
        Me.pnlStatstring.Controls.Add(Me.txtStatstring, 1, 5)
        Me.pnlStatstring.Name = "pnlStatstring"
        '
        'lblClass
        '
        resources.ApplyResources(Me.lblClass, "lblClass")
        Me.lblClass.Name = "lblClass"
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.pnlButtons.Controls.Add(Me.cmdOK, 0, 0)
        Me.pnlButtons.Controls.Add(Me.cmdCancel, 1, 0)
        Me.pnlButtons.Name = "pnlButtons"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lblLevel
        '
        resources.ApplyResources(Me.lblLevel, "lblLevel")
        Me.lblLevel.Name = "lblLevel"
        '
        'txtLevel
        '
        resources.ApplyResources(Me.txtLevel, "txtLevel")
        Me.txtLevel.BackColor = System.Drawing.Color.Black
        Me.txtLevel.BorderStyle = modConstants.TextBoxBorder
        Me.txtLevel.ForeColor = System.Drawing.Color.White
        Me.txtLevel.Name = "txtLevel"
        '
        'lblDots
        '
        resources.ApplyResources(Me.lblDots, "lblDots")
        Me.lblDots.Name = "lblDots"
        '
        'txtDots
        '
        resources.ApplyResources(Me.txtDots, "txtDots")
        Me.txtDots.BackColor = System.Drawing.Color.Black
        Me.txtDots.BorderStyle = modConstants.TextBoxBorder
        Me.txtDots.ForeColor = System.Drawing.Color.White
        Me.txtDots.Name = "txtDots"
        '
        'txtGold
        '
        resources.ApplyResources(Me.txtGold, "txtGold")
        Me.txtGold.BackColor = System.Drawing.Color.Black
        Me.txtGold.BorderStyle = modConstants.TextBoxBorder
        Me.txtGold.ForeColor = System.Drawing.Color.White
        Me.txtGold.Name = "txtGold"
        '
        'lblGold
        '
        resources.ApplyResources(Me.lblGold, "lblGold")
        Me.lblGold.Name = "lblGold"
        '
        'txtStrength
        '
        resources.ApplyResources(Me.txtStrength, "txtStrength")
        Me.txtStrength.BackColor = System.Drawing.Color.Black
        Me.txtStrength.BorderStyle = modConstants.TextBoxBorder
        Me.txtStrength.ForeColor = System.Drawing.Color.White
        Me.txtStrength.Name = "txtStrength"
        '
        'lblStrength
        '
        resources.ApplyResources(Me.lblStrength, "lblStrength")
        Me.lblStrength.Name = "lblStrength"
        '
        'txtMagic
        '
        resources.ApplyResources(Me.txtMagic, "txtMagic")
        Me.txtMagic.BackColor = System.Drawing.Color.Black
        Me.txtMagic.BorderStyle = modConstants.TextBoxBorder
        Me.txtMagic.ForeColor = System.Drawing.Color.White
        Me.txtMagic.Name = "txtMagic"
        '
        'lblMagic
        '
        resources.ApplyResources(Me.lblMagic, "lblMagic")
        Me.lblMagic.Name = "lblMagic"
        '
        'txtDexterity
        '
        resources.ApplyResources(Me.txtDexterity, "txtDexterity")
        Me.txtDexterity.BackColor = System.Drawing.Color.Black
        Me.txtDexterity.BorderStyle = modConstants.TextBoxBorder
        Me.txtDexterity.ForeColor = System.Drawing.Color.White
        Me.txtDexterity.Name = "txtDexterity"
        '
        'lblDexterity
        '
        resources.ApplyResources(Me.lblDexterity, "lblDexterity")
        Me.lblDexterity.Name = "lblDexterity"
        '
        'pctDiablo
        '
        Me.pnlStatstring.SetColumnSpan(Me.pctDiablo, 2)
        resources.ApplyResources(Me.pctDiablo, "pctDiablo")
        Me.pctDiablo.Image = My.Resources.Resources.BANNER_DIABLO
        Me.pctDiablo.Name = "pctDiablo"
        Me.pctDiablo.TabStop = False
        '
        'txtVitality
        '
        resources.ApplyResources(Me.txtVitality, "txtVitality")
        Me.txtVitality.BackColor = System.Drawing.Color.Black
        Me.txtVitality.BorderStyle = modConstants.TextBoxBorder
        Me.txtVitality.ForeColor = System.Drawing.Color.White
        Me.txtVitality.Name = "txtVitality"
        '
        'lblVitality
        '
        resources.ApplyResources(Me.lblVitality, "lblVitality")
        Me.lblVitality.Name = "lblVitality"
        '
        'cmbClass
        '
        resources.ApplyResources(Me.cmbClass, "cmbClass")
        Me.cmbClass.BackColor = System.Drawing.Color.Black
        Me.cmbClass.ForeColor = System.Drawing.Color.White
        Me.cmbClass.FormattingEnabled = True
        Me.cmbClass.Items.AddRange(New Object() {resources.GetString("cmbClass.Items"), resources.GetString("cmbClass.Items1"), resources.GetString("cmbClass.Items2")})
        Me.cmbClass.Name = "cmbClass"
        '
        'lblStatstring
        '
        resources.ApplyResources(Me.lblStatstring, "lblStatstring")
        Me.lblStatstring.Name = "lblStatstring"
        '
        'txtStatstring
        '
        resources.ApplyResources(Me.txtStatstring, "txtStatstring")
        Me.txtStatstring.BackColor = System.Drawing.Color.Black
        Me.txtStatstring.BorderStyle = modConstants.TextBoxBorder
        Me.pnlStatstring.SetColumnSpan(Me.txtStatstring, 2)
        Me.txtStatstring.ForeColor = System.Drawing.Color.White
        Me.txtStatstring.Name = "txtStatstring"
        '
        'frmStatString
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.pnlStatstring)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStatString"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        CType(Me.pctCharacter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStatstring.ResumeLayout(False)
        Me.pnlStatstring.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.pctDiablo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imlDRTLChars As System.Windows.Forms.ImageList
    Friend WithEvents pctCharacter As System.Windows.Forms.PictureBox
    Friend WithEvents pnlStatstring As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblLevel As System.Windows.Forms.Label
    Friend WithEvents txtLevel As System.Windows.Forms.TextBox
    Friend WithEvents lblDots As System.Windows.Forms.Label
    Friend WithEvents txtDots As System.Windows.Forms.TextBox
    Friend WithEvents txtGold As System.Windows.Forms.TextBox
    Friend WithEvents lblGold As System.Windows.Forms.Label
    Friend WithEvents txtStrength As System.Windows.Forms.TextBox
    Friend WithEvents lblStrength As System.Windows.Forms.Label
    Friend WithEvents txtMagic As System.Windows.Forms.TextBox
    Friend WithEvents lblMagic As System.Windows.Forms.Label
    Friend WithEvents txtDexterity As System.Windows.Forms.TextBox
    Friend WithEvents lblDexterity As System.Windows.Forms.Label
    Friend WithEvents pctDiablo As System.Windows.Forms.PictureBox
    Friend WithEvents txtVitality As System.Windows.Forms.TextBox
    Friend WithEvents lblVitality As System.Windows.Forms.Label
    Friend WithEvents cmbClass As System.Windows.Forms.ComboBox
    Friend WithEvents lblStatstring As System.Windows.Forms.Label
    Friend WithEvents txtStatstring As System.Windows.Forms.TextBox
End Class
