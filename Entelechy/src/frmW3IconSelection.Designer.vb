<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmW3IconSelection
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmW3IconSelection))
        Me.pnlIcons = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdDefault = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.pctIcon = New System.Windows.Forms.PictureBox()
        Me.cmdSet = New System.Windows.Forms.Button()
        Me.cmbIcons = New Entelechy.ImageComboBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.pnlIcons.SuspendLayout()
        CType(Me.pctIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlIcons
        '
        resources.ApplyResources(Me.pnlIcons, "pnlIcons")
        Me.pnlIcons.Controls.Add(Me.cmdDefault, 0, 2)
        Me.pnlIcons.Controls.Add(Me.cmdClose, 2, 2)
        Me.pnlIcons.Controls.Add(Me.pctIcon, 0, 0)
        Me.pnlIcons.Controls.Add(Me.cmdSet, 1, 2)
        Me.pnlIcons.Controls.Add(Me.cmbIcons, 1, 0)
        Me.pnlIcons.Controls.Add(Me.lblInfo, 1, 1)
        Me.pnlIcons.Name = "pnlIcons"
        '
        'cmdDefault
        '
        resources.ApplyResources(Me.cmdDefault, "cmdDefault")
        Me.cmdDefault.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdDefault.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdDefault.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdDefault.Name = "cmdDefault"
        Me.cmdDefault.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cmdClose, "cmdClose")
        Me.cmdClose.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'pctIcon
        '
        resources.ApplyResources(Me.pctIcon, "pctIcon")
        Me.pctIcon.ErrorImage = My.Resources.Resources.W3ERR
        Me.pctIcon.InitialImage = My.Resources.Resources.W3UNK
        Me.pctIcon.Name = "pctIcon"
        Me.pnlIcons.SetRowSpan(Me.pctIcon, 2)
        Me.pctIcon.TabStop = False
        '
        'cmdSet
        '
        Me.cmdSet.DialogResult = System.Windows.Forms.DialogResult.OK
        resources.ApplyResources(Me.cmdSet, "cmdSet")
        Me.cmdSet.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdSet.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdSet.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSet.Name = "cmdSet"
        Me.cmdSet.UseVisualStyleBackColor = True
        '
        'cmbIcons
        '
        resources.ApplyResources(Me.cmbIcons, "cmbIcons")
        Me.cmbIcons.BackColor = System.Drawing.Color.Black
        Me.pnlIcons.SetColumnSpan(Me.cmbIcons, 2)
        Me.cmbIcons.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbIcons.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbIcons.ForeColor = System.Drawing.Color.White
        Me.cmbIcons.FormattingEnabled = True
        Me.cmbIcons.Name = "cmbIcons"
        '
        'lblInfo
        '
        Me.pnlIcons.SetColumnSpan(Me.lblInfo, 2)
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.Name = "lblInfo"
        '
        'frmW3IconSelection
        '
        Me.AcceptButton = Me.cmdSet
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.cmdClose
        Me.Controls.Add(Me.pnlIcons)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmW3IconSelection"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.pnlIcons.ResumeLayout(False)
        CType(Me.pctIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlIcons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents pctIcon As System.Windows.Forms.PictureBox
    Friend WithEvents cmdSet As System.Windows.Forms.Button
    Friend WithEvents cmbIcons As Entelechy.ImageComboBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cmdDefault As System.Windows.Forms.Button
End Class
