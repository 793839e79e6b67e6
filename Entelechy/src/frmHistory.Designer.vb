<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHistory

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmbProfile = New System.Windows.Forms.ComboBox()
        Me.lstDays = New System.Windows.Forms.ListBox()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmbProfile
        '
        Me.cmbProfile.Dock = System.Windows.Forms.DockStyle.Top
        Me.cmbProfile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfile.Name = "cmbProfile"
        '
        'lstDays
        '
        Me.lstDays.Dock = System.Windows.Forms.DockStyle.Left
        Me.lstDays.IntegralHeight = False
        Me.lstDays.Name = "lstDays"
        Me.lstDays.Width = 110
        '
        'txtLog
        '
        Me.txtLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ReadOnly = True
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtLog.WordWrap = False
        '
        'frmHistory
        '
        Me.ClientSize = New System.Drawing.Size(640, 420)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.lstDays)
        Me.Controls.Add(Me.cmbProfile)
        Me.Name = "frmHistory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Chat History"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents cmbProfile As System.Windows.Forms.ComboBox
    Friend WithEvents lstDays As System.Windows.Forms.ListBox
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
End Class
