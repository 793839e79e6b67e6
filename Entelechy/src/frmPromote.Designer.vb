<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPromote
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPromote))
        Me.pnlPromote = New System.Windows.Forms.TableLayoutPanel()
        Me.pctQueen = New System.Windows.Forms.PictureBox()
        Me.pctBishop = New System.Windows.Forms.PictureBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.pctRook = New System.Windows.Forms.PictureBox()
        Me.pctKnight = New System.Windows.Forms.PictureBox()
        Me.ttPromote = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlPromote.SuspendLayout()
        CType(Me.pctQueen, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctBishop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctRook, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctKnight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlPromote
        '
        resources.ApplyResources(Me.pnlPromote, "pnlPromote")
        Me.pnlPromote.Controls.Add(Me.pctQueen, 0, 0)
        Me.pnlPromote.Controls.Add(Me.pctBishop, 0, 1)
        Me.pnlPromote.Controls.Add(Me.cmdCancel, 0, 2)
        Me.pnlPromote.Controls.Add(Me.pctRook, 1, 0)
        Me.pnlPromote.Controls.Add(Me.pctKnight, 1, 1)
        Me.pnlPromote.Name = "pnlPromote"
        '
        'pctQueen
        '
        resources.ApplyResources(Me.pctQueen, "pctQueen")
        Me.pctQueen.Name = "pctQueen"
        Me.pctQueen.TabStop = False
        Me.ttPromote.SetToolTip(Me.pctQueen, resources.GetString("pctQueen.ToolTip"))
        '
        'pctBishop
        '
        resources.ApplyResources(Me.pctBishop, "pctBishop")
        Me.pctBishop.Name = "pctBishop"
        Me.pctBishop.TabStop = False
        Me.ttPromote.SetToolTip(Me.pctBishop, resources.GetString("pctBishop.ToolTip"))
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.pnlPromote.SetColumnSpan(Me.cmdCancel, 2)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdCancel.ForeColor = System.Drawing.Color.White
        Me.cmdCancel.Name = "cmdCancel"
        Me.ttPromote.SetToolTip(Me.cmdCancel, resources.GetString("cmdCancel.ToolTip"))
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'pctRook
        '
        resources.ApplyResources(Me.pctRook, "pctRook")
        Me.pctRook.Name = "pctRook"
        Me.pctRook.TabStop = False
        Me.ttPromote.SetToolTip(Me.pctRook, resources.GetString("pctRook.ToolTip"))
        '
        'pctKnight
        '
        resources.ApplyResources(Me.pctKnight, "pctKnight")
        Me.pctKnight.Name = "pctKnight"
        Me.pctKnight.TabStop = False
        Me.ttPromote.SetToolTip(Me.pctKnight, resources.GetString("pctKnight.ToolTip"))
        '
        'frmPromote
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.pnlPromote)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmPromote"
        Me.pnlPromote.ResumeLayout(False)
        Me.pnlPromote.PerformLayout()
        CType(Me.pctQueen, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctBishop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctRook, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctKnight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlPromote As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pctQueen As System.Windows.Forms.PictureBox
    Friend WithEvents pctBishop As System.Windows.Forms.PictureBox
    Friend WithEvents pctRook As System.Windows.Forms.PictureBox
    Friend WithEvents pctKnight As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents ttPromote As System.Windows.Forms.ToolTip
End Class
