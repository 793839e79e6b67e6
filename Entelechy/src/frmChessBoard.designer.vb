<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChessBoard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChessBoard))
        Me.tbsChess = New System.Windows.Forms.TabControl()
        Me.pnlBoardGames = New System.Windows.Forms.TableLayoutPanel()
        Me.cmbSize = New System.Windows.Forms.ComboBox()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.pnlBoardGames.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbsChess
        '
        Me.pnlBoardGames.SetColumnSpan(Me.tbsChess, 2)
        resources.ApplyResources(Me.tbsChess, "tbsChess")
        Me.tbsChess.Name = "tbsChess"
        Me.tbsChess.SelectedIndex = 0
        '
        'pnlBoardGames
        '
        resources.ApplyResources(Me.pnlBoardGames, "pnlBoardGames")
        Me.pnlBoardGames.Controls.Add(Me.cmbSize, 1, 1)
        Me.pnlBoardGames.Controls.Add(Me.tbsChess, 0, 0)
        Me.pnlBoardGames.Controls.Add(Me.lblSize, 0, 1)
        Me.pnlBoardGames.Name = "pnlBoardGames"
        '
        'cmbSize
        '
        resources.ApplyResources(Me.cmbSize, "cmbSize")
        Me.cmbSize.BackColor = System.Drawing.Color.Black
        Me.cmbSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSize.ForeColor = System.Drawing.Color.White
        Me.cmbSize.FormattingEnabled = True
        Me.cmbSize.Name = "cmbSize"
        '
        'lblSize
        '
        resources.ApplyResources(Me.lblSize, "lblSize")
        Me.lblSize.Name = "lblSize"
        '
        'frmChessBoard
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.pnlBoardGames)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmChessBoard"
        Me.pnlBoardGames.ResumeLayout(False)
        Me.pnlBoardGames.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tbsChess As System.Windows.Forms.TabControl
    Friend WithEvents pnlBoardGames As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmbSize As System.Windows.Forms.ComboBox
    Friend WithEvents lblSize As System.Windows.Forms.Label
End Class
