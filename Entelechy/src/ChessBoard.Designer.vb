<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChessBoard
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.pctG7 = New System.Windows.Forms.PictureBox()
        Me.pctH7 = New System.Windows.Forms.PictureBox()
        Me.pctA6 = New System.Windows.Forms.PictureBox()
        Me.pctB6 = New System.Windows.Forms.PictureBox()
        Me.pctC6 = New System.Windows.Forms.PictureBox()
        Me.pctD6 = New System.Windows.Forms.PictureBox()
        Me.pctE6 = New System.Windows.Forms.PictureBox()
        Me.pctF6 = New System.Windows.Forms.PictureBox()
        Me.pctG6 = New System.Windows.Forms.PictureBox()
        Me.pctH6 = New System.Windows.Forms.PictureBox()
        Me.pctA5 = New System.Windows.Forms.PictureBox()
        Me.pctB5 = New System.Windows.Forms.PictureBox()
        Me.pctC5 = New System.Windows.Forms.PictureBox()
        Me.pctD5 = New System.Windows.Forms.PictureBox()
        Me.pctE5 = New System.Windows.Forms.PictureBox()
        Me.pnlBoard = New System.Windows.Forms.TableLayoutPanel()
        Me.pctA8 = New System.Windows.Forms.PictureBox()
        Me.pctB8 = New System.Windows.Forms.PictureBox()
        Me.pctC8 = New System.Windows.Forms.PictureBox()
        Me.pctD8 = New System.Windows.Forms.PictureBox()
        Me.pctE8 = New System.Windows.Forms.PictureBox()
        Me.pctF8 = New System.Windows.Forms.PictureBox()
        Me.pctG8 = New System.Windows.Forms.PictureBox()
        Me.pctH8 = New System.Windows.Forms.PictureBox()
        Me.pctA7 = New System.Windows.Forms.PictureBox()
        Me.pctB7 = New System.Windows.Forms.PictureBox()
        Me.pctC7 = New System.Windows.Forms.PictureBox()
        Me.pctD7 = New System.Windows.Forms.PictureBox()
        Me.pctE7 = New System.Windows.Forms.PictureBox()
        Me.pctF7 = New System.Windows.Forms.PictureBox()
        Me.pctF5 = New System.Windows.Forms.PictureBox()
        Me.pctG5 = New System.Windows.Forms.PictureBox()
        Me.pctH5 = New System.Windows.Forms.PictureBox()
        Me.pctA4 = New System.Windows.Forms.PictureBox()
        Me.pctB4 = New System.Windows.Forms.PictureBox()
        Me.pctC4 = New System.Windows.Forms.PictureBox()
        Me.pctD4 = New System.Windows.Forms.PictureBox()
        Me.pctE4 = New System.Windows.Forms.PictureBox()
        Me.pctF4 = New System.Windows.Forms.PictureBox()
        Me.pctG4 = New System.Windows.Forms.PictureBox()
        Me.pctH4 = New System.Windows.Forms.PictureBox()
        Me.pctA3 = New System.Windows.Forms.PictureBox()
        Me.pctB3 = New System.Windows.Forms.PictureBox()
        Me.pctC3 = New System.Windows.Forms.PictureBox()
        Me.pctD3 = New System.Windows.Forms.PictureBox()
        Me.pctE3 = New System.Windows.Forms.PictureBox()
        Me.pctF3 = New System.Windows.Forms.PictureBox()
        Me.pctG3 = New System.Windows.Forms.PictureBox()
        Me.pctH3 = New System.Windows.Forms.PictureBox()
        Me.pctA2 = New System.Windows.Forms.PictureBox()
        Me.pctB2 = New System.Windows.Forms.PictureBox()
        Me.pctC2 = New System.Windows.Forms.PictureBox()
        Me.pctD2 = New System.Windows.Forms.PictureBox()
        Me.pctE2 = New System.Windows.Forms.PictureBox()
        Me.pctF2 = New System.Windows.Forms.PictureBox()
        Me.pctG2 = New System.Windows.Forms.PictureBox()
        Me.pctH2 = New System.Windows.Forms.PictureBox()
        Me.pctA1 = New System.Windows.Forms.PictureBox()
        Me.pctB1 = New System.Windows.Forms.PictureBox()
        Me.pctC1 = New System.Windows.Forms.PictureBox()
        Me.pctD1 = New System.Windows.Forms.PictureBox()
        Me.pctE1 = New System.Windows.Forms.PictureBox()
        Me.pctF1 = New System.Windows.Forms.PictureBox()
        Me.pctG1 = New System.Windows.Forms.PictureBox()
        Me.pctH1 = New System.Windows.Forms.PictureBox()
        Me.cmdResign = New System.Windows.Forms.Button()
        Me.cmdDraw = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.ttPiece = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblTurn = New System.Windows.Forms.Label()
        Me.lblMove = New System.Windows.Forms.Label()
        Me.pnlChessControl = New System.Windows.Forms.TableLayoutPanel()
        CType(Me.pctG7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctA6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctG6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctA5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBoard.SuspendLayout()
        CType(Me.pctA8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctG8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctA7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctG5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctA4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctG4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctA3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctG3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctA2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctG2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctA1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctB1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctC1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctD1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctE1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctF1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctG1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pctH1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlChessControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'pctG7
        '
        Me.pctG7.BackColor = System.Drawing.Color.Black
        Me.pctG7.Location = New System.Drawing.Point(192, 32)
        Me.pctG7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG7.Name = "pctG7"
        Me.pctG7.Size = New System.Drawing.Size(32, 32)
        Me.pctG7.TabIndex = 14
        Me.pctG7.TabStop = False
        '
        'pctH7
        '
        Me.pctH7.BackColor = System.Drawing.Color.White
        Me.pctH7.Location = New System.Drawing.Point(224, 32)
        Me.pctH7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH7.Name = "pctH7"
        Me.pctH7.Size = New System.Drawing.Size(32, 32)
        Me.pctH7.TabIndex = 15
        Me.pctH7.TabStop = False
        '
        'pctA6
        '
        Me.pctA6.BackColor = System.Drawing.Color.White
        Me.pctA6.Location = New System.Drawing.Point(0, 64)
        Me.pctA6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA6.Name = "pctA6"
        Me.pctA6.Size = New System.Drawing.Size(32, 32)
        Me.pctA6.TabIndex = 16
        Me.pctA6.TabStop = False
        '
        'pctB6
        '
        Me.pctB6.BackColor = System.Drawing.Color.Black
        Me.pctB6.Location = New System.Drawing.Point(32, 64)
        Me.pctB6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB6.Name = "pctB6"
        Me.pctB6.Size = New System.Drawing.Size(32, 32)
        Me.pctB6.TabIndex = 17
        Me.pctB6.TabStop = False
        '
        'pctC6
        '
        Me.pctC6.BackColor = System.Drawing.Color.White
        Me.pctC6.Location = New System.Drawing.Point(64, 64)
        Me.pctC6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC6.Name = "pctC6"
        Me.pctC6.Size = New System.Drawing.Size(32, 32)
        Me.pctC6.TabIndex = 18
        Me.pctC6.TabStop = False
        '
        'pctD6
        '
        Me.pctD6.BackColor = System.Drawing.Color.Black
        Me.pctD6.Location = New System.Drawing.Point(96, 64)
        Me.pctD6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD6.Name = "pctD6"
        Me.pctD6.Size = New System.Drawing.Size(32, 32)
        Me.pctD6.TabIndex = 19
        Me.pctD6.TabStop = False
        '
        'pctE6
        '
        Me.pctE6.BackColor = System.Drawing.Color.White
        Me.pctE6.Location = New System.Drawing.Point(128, 64)
        Me.pctE6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE6.Name = "pctE6"
        Me.pctE6.Size = New System.Drawing.Size(32, 32)
        Me.pctE6.TabIndex = 20
        Me.pctE6.TabStop = False
        '
        'pctF6
        '
        Me.pctF6.BackColor = System.Drawing.Color.Black
        Me.pctF6.Location = New System.Drawing.Point(160, 64)
        Me.pctF6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF6.Name = "pctF6"
        Me.pctF6.Size = New System.Drawing.Size(32, 32)
        Me.pctF6.TabIndex = 21
        Me.pctF6.TabStop = False
        '
        'pctG6
        '
        Me.pctG6.BackColor = System.Drawing.Color.White
        Me.pctG6.Location = New System.Drawing.Point(192, 64)
        Me.pctG6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG6.Name = "pctG6"
        Me.pctG6.Size = New System.Drawing.Size(32, 32)
        Me.pctG6.TabIndex = 22
        Me.pctG6.TabStop = False
        '
        'pctH6
        '
        Me.pctH6.BackColor = System.Drawing.Color.Black
        Me.pctH6.Location = New System.Drawing.Point(224, 64)
        Me.pctH6.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH6.Name = "pctH6"
        Me.pctH6.Size = New System.Drawing.Size(32, 32)
        Me.pctH6.TabIndex = 23
        Me.pctH6.TabStop = False
        '
        'pctA5
        '
        Me.pctA5.BackColor = System.Drawing.Color.Black
        Me.pctA5.Location = New System.Drawing.Point(0, 96)
        Me.pctA5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA5.Name = "pctA5"
        Me.pctA5.Size = New System.Drawing.Size(32, 32)
        Me.pctA5.TabIndex = 24
        Me.pctA5.TabStop = False
        '
        'pctB5
        '
        Me.pctB5.BackColor = System.Drawing.Color.White
        Me.pctB5.Location = New System.Drawing.Point(32, 96)
        Me.pctB5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB5.Name = "pctB5"
        Me.pctB5.Size = New System.Drawing.Size(32, 32)
        Me.pctB5.TabIndex = 25
        Me.pctB5.TabStop = False
        '
        'pctC5
        '
        Me.pctC5.BackColor = System.Drawing.Color.Black
        Me.pctC5.Location = New System.Drawing.Point(64, 96)
        Me.pctC5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC5.Name = "pctC5"
        Me.pctC5.Size = New System.Drawing.Size(32, 32)
        Me.pctC5.TabIndex = 26
        Me.pctC5.TabStop = False
        '
        'pctD5
        '
        Me.pctD5.BackColor = System.Drawing.Color.White
        Me.pctD5.Location = New System.Drawing.Point(96, 96)
        Me.pctD5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD5.Name = "pctD5"
        Me.pctD5.Size = New System.Drawing.Size(32, 32)
        Me.pctD5.TabIndex = 27
        Me.pctD5.TabStop = False
        '
        'pctE5
        '
        Me.pctE5.BackColor = System.Drawing.Color.Black
        Me.pctE5.Location = New System.Drawing.Point(128, 96)
        Me.pctE5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE5.Name = "pctE5"
        Me.pctE5.Size = New System.Drawing.Size(32, 32)
        Me.pctE5.TabIndex = 28
        Me.pctE5.TabStop = False
        '
        'pnlBoard
        '
        Me.pnlBoard.AutoSize = True
        Me.pnlBoard.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlBoard.ColumnCount = 8
        Me.pnlChessControl.SetColumnSpan(Me.pnlBoard, 3)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlBoard.Controls.Add(Me.pctA8, 0, 0)
        Me.pnlBoard.Controls.Add(Me.pctB8, 1, 0)
        Me.pnlBoard.Controls.Add(Me.pctC8, 2, 0)
        Me.pnlBoard.Controls.Add(Me.pctD8, 3, 0)
        Me.pnlBoard.Controls.Add(Me.pctE8, 4, 0)
        Me.pnlBoard.Controls.Add(Me.pctF8, 5, 0)
        Me.pnlBoard.Controls.Add(Me.pctG8, 6, 0)
        Me.pnlBoard.Controls.Add(Me.pctH8, 7, 0)
        Me.pnlBoard.Controls.Add(Me.pctA7, 0, 1)
        Me.pnlBoard.Controls.Add(Me.pctB7, 1, 1)
        Me.pnlBoard.Controls.Add(Me.pctC7, 2, 1)
        Me.pnlBoard.Controls.Add(Me.pctD7, 3, 1)
        Me.pnlBoard.Controls.Add(Me.pctE7, 4, 1)
        Me.pnlBoard.Controls.Add(Me.pctF7, 5, 1)
        Me.pnlBoard.Controls.Add(Me.pctG7, 6, 1)
        Me.pnlBoard.Controls.Add(Me.pctH7, 7, 1)
        Me.pnlBoard.Controls.Add(Me.pctA6, 0, 2)
        Me.pnlBoard.Controls.Add(Me.pctB6, 1, 2)
        Me.pnlBoard.Controls.Add(Me.pctC6, 2, 2)
        Me.pnlBoard.Controls.Add(Me.pctD6, 3, 2)
        Me.pnlBoard.Controls.Add(Me.pctE6, 4, 2)
        Me.pnlBoard.Controls.Add(Me.pctF6, 5, 2)
        Me.pnlBoard.Controls.Add(Me.pctG6, 6, 2)
        Me.pnlBoard.Controls.Add(Me.pctH6, 7, 2)
        Me.pnlBoard.Controls.Add(Me.pctA5, 0, 3)
        Me.pnlBoard.Controls.Add(Me.pctB5, 1, 3)
        Me.pnlBoard.Controls.Add(Me.pctC5, 2, 3)
        Me.pnlBoard.Controls.Add(Me.pctD5, 3, 3)
        Me.pnlBoard.Controls.Add(Me.pctE5, 4, 3)
        Me.pnlBoard.Controls.Add(Me.pctF5, 5, 3)
        Me.pnlBoard.Controls.Add(Me.pctG5, 6, 3)
        Me.pnlBoard.Controls.Add(Me.pctH5, 7, 3)
        Me.pnlBoard.Controls.Add(Me.pctA4, 0, 4)
        Me.pnlBoard.Controls.Add(Me.pctB4, 1, 4)
        Me.pnlBoard.Controls.Add(Me.pctC4, 2, 4)
        Me.pnlBoard.Controls.Add(Me.pctD4, 3, 4)
        Me.pnlBoard.Controls.Add(Me.pctE4, 4, 4)
        Me.pnlBoard.Controls.Add(Me.pctF4, 5, 4)
        Me.pnlBoard.Controls.Add(Me.pctG4, 6, 4)
        Me.pnlBoard.Controls.Add(Me.pctH4, 7, 4)
        Me.pnlBoard.Controls.Add(Me.pctA3, 0, 5)
        Me.pnlBoard.Controls.Add(Me.pctB3, 1, 5)
        Me.pnlBoard.Controls.Add(Me.pctC3, 2, 5)
        Me.pnlBoard.Controls.Add(Me.pctD3, 3, 5)
        Me.pnlBoard.Controls.Add(Me.pctE3, 4, 5)
        Me.pnlBoard.Controls.Add(Me.pctF3, 5, 5)
        Me.pnlBoard.Controls.Add(Me.pctG3, 6, 5)
        Me.pnlBoard.Controls.Add(Me.pctH3, 7, 5)
        Me.pnlBoard.Controls.Add(Me.pctA2, 0, 6)
        Me.pnlBoard.Controls.Add(Me.pctB2, 1, 6)
        Me.pnlBoard.Controls.Add(Me.pctC2, 2, 6)
        Me.pnlBoard.Controls.Add(Me.pctD2, 3, 6)
        Me.pnlBoard.Controls.Add(Me.pctE2, 4, 6)
        Me.pnlBoard.Controls.Add(Me.pctF2, 5, 6)
        Me.pnlBoard.Controls.Add(Me.pctG2, 6, 6)
        Me.pnlBoard.Controls.Add(Me.pctH2, 7, 6)
        Me.pnlBoard.Controls.Add(Me.pctA1, 0, 7)
        Me.pnlBoard.Controls.Add(Me.pctB1, 1, 7)
        Me.pnlBoard.Controls.Add(Me.pctC1, 2, 7)
        Me.pnlBoard.Controls.Add(Me.pctD1, 3, 7)
        Me.pnlBoard.Controls.Add(Me.pctE1, 4, 7)
        Me.pnlBoard.Controls.Add(Me.pctF1, 5, 7)
        Me.pnlBoard.Controls.Add(Me.pctG1, 6, 7)
        Me.pnlBoard.Controls.Add(Me.pctH1, 7, 7)
        Me.pnlBoard.Location = New System.Drawing.Point(0, 19)
        Me.pnlBoard.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlBoard.Name = "pnlBoard"
        Me.pnlBoard.RowCount = 8
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlBoard.Size = New System.Drawing.Size(256, 256)
        Me.pnlBoard.TabIndex = 1
        '
        'pctA8
        '
        Me.pctA8.BackColor = System.Drawing.Color.White
        Me.pctA8.Location = New System.Drawing.Point(0, 0)
        Me.pctA8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA8.Name = "pctA8"
        Me.pctA8.Size = New System.Drawing.Size(32, 32)
        Me.pctA8.TabIndex = 0
        Me.pctA8.TabStop = False
        '
        'pctB8
        '
        Me.pctB8.BackColor = System.Drawing.Color.Black
        Me.pctB8.Location = New System.Drawing.Point(32, 0)
        Me.pctB8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB8.Name = "pctB8"
        Me.pctB8.Size = New System.Drawing.Size(32, 32)
        Me.pctB8.TabIndex = 1
        Me.pctB8.TabStop = False
        '
        'pctC8
        '
        Me.pctC8.BackColor = System.Drawing.Color.White
        Me.pctC8.Location = New System.Drawing.Point(64, 0)
        Me.pctC8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC8.Name = "pctC8"
        Me.pctC8.Size = New System.Drawing.Size(32, 32)
        Me.pctC8.TabIndex = 2
        Me.pctC8.TabStop = False
        '
        'pctD8
        '
        Me.pctD8.BackColor = System.Drawing.Color.Black
        Me.pctD8.Location = New System.Drawing.Point(96, 0)
        Me.pctD8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD8.Name = "pctD8"
        Me.pctD8.Size = New System.Drawing.Size(32, 32)
        Me.pctD8.TabIndex = 3
        Me.pctD8.TabStop = False
        '
        'pctE8
        '
        Me.pctE8.BackColor = System.Drawing.Color.White
        Me.pctE8.Location = New System.Drawing.Point(128, 0)
        Me.pctE8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE8.Name = "pctE8"
        Me.pctE8.Size = New System.Drawing.Size(32, 32)
        Me.pctE8.TabIndex = 4
        Me.pctE8.TabStop = False
        '
        'pctF8
        '
        Me.pctF8.BackColor = System.Drawing.Color.Black
        Me.pctF8.Location = New System.Drawing.Point(160, 0)
        Me.pctF8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF8.Name = "pctF8"
        Me.pctF8.Size = New System.Drawing.Size(32, 32)
        Me.pctF8.TabIndex = 5
        Me.pctF8.TabStop = False
        '
        'pctG8
        '
        Me.pctG8.BackColor = System.Drawing.Color.White
        Me.pctG8.Location = New System.Drawing.Point(192, 0)
        Me.pctG8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG8.Name = "pctG8"
        Me.pctG8.Size = New System.Drawing.Size(32, 32)
        Me.pctG8.TabIndex = 6
        Me.pctG8.TabStop = False
        '
        'pctH8
        '
        Me.pctH8.BackColor = System.Drawing.Color.Black
        Me.pctH8.Location = New System.Drawing.Point(224, 0)
        Me.pctH8.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH8.Name = "pctH8"
        Me.pctH8.Size = New System.Drawing.Size(32, 32)
        Me.pctH8.TabIndex = 7
        Me.pctH8.TabStop = False
        '
        'pctA7
        '
        Me.pctA7.BackColor = System.Drawing.Color.Black
        Me.pctA7.Location = New System.Drawing.Point(0, 32)
        Me.pctA7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA7.Name = "pctA7"
        Me.pctA7.Size = New System.Drawing.Size(32, 32)
        Me.pctA7.TabIndex = 8
        Me.pctA7.TabStop = False
        '
        'pctB7
        '
        Me.pctB7.BackColor = System.Drawing.Color.White
        Me.pctB7.Location = New System.Drawing.Point(32, 32)
        Me.pctB7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB7.Name = "pctB7"
        Me.pctB7.Size = New System.Drawing.Size(32, 32)
        Me.pctB7.TabIndex = 9
        Me.pctB7.TabStop = False
        '
        'pctC7
        '
        Me.pctC7.BackColor = System.Drawing.Color.Black
        Me.pctC7.Location = New System.Drawing.Point(64, 32)
        Me.pctC7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC7.Name = "pctC7"
        Me.pctC7.Size = New System.Drawing.Size(32, 32)
        Me.pctC7.TabIndex = 10
        Me.pctC7.TabStop = False
        '
        'pctD7
        '
        Me.pctD7.BackColor = System.Drawing.Color.White
        Me.pctD7.Location = New System.Drawing.Point(96, 32)
        Me.pctD7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD7.Name = "pctD7"
        Me.pctD7.Size = New System.Drawing.Size(32, 32)
        Me.pctD7.TabIndex = 11
        Me.pctD7.TabStop = False
        '
        'pctE7
        '
        Me.pctE7.BackColor = System.Drawing.Color.Black
        Me.pctE7.Location = New System.Drawing.Point(128, 32)
        Me.pctE7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE7.Name = "pctE7"
        Me.pctE7.Size = New System.Drawing.Size(32, 32)
        Me.pctE7.TabIndex = 12
        Me.pctE7.TabStop = False
        '
        'pctF7
        '
        Me.pctF7.BackColor = System.Drawing.Color.White
        Me.pctF7.Location = New System.Drawing.Point(160, 32)
        Me.pctF7.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF7.Name = "pctF7"
        Me.pctF7.Size = New System.Drawing.Size(32, 32)
        Me.pctF7.TabIndex = 13
        Me.pctF7.TabStop = False
        '
        'pctF5
        '
        Me.pctF5.BackColor = System.Drawing.Color.White
        Me.pctF5.Location = New System.Drawing.Point(160, 96)
        Me.pctF5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF5.Name = "pctF5"
        Me.pctF5.Size = New System.Drawing.Size(32, 32)
        Me.pctF5.TabIndex = 29
        Me.pctF5.TabStop = False
        '
        'pctG5
        '
        Me.pctG5.BackColor = System.Drawing.Color.Black
        Me.pctG5.Location = New System.Drawing.Point(192, 96)
        Me.pctG5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG5.Name = "pctG5"
        Me.pctG5.Size = New System.Drawing.Size(32, 32)
        Me.pctG5.TabIndex = 30
        Me.pctG5.TabStop = False
        '
        'pctH5
        '
        Me.pctH5.BackColor = System.Drawing.Color.White
        Me.pctH5.Location = New System.Drawing.Point(224, 96)
        Me.pctH5.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH5.Name = "pctH5"
        Me.pctH5.Size = New System.Drawing.Size(32, 32)
        Me.pctH5.TabIndex = 31
        Me.pctH5.TabStop = False
        '
        'pctA4
        '
        Me.pctA4.BackColor = System.Drawing.Color.White
        Me.pctA4.Location = New System.Drawing.Point(0, 128)
        Me.pctA4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA4.Name = "pctA4"
        Me.pctA4.Size = New System.Drawing.Size(32, 32)
        Me.pctA4.TabIndex = 32
        Me.pctA4.TabStop = False
        '
        'pctB4
        '
        Me.pctB4.BackColor = System.Drawing.Color.Black
        Me.pctB4.Location = New System.Drawing.Point(32, 128)
        Me.pctB4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB4.Name = "pctB4"
        Me.pctB4.Size = New System.Drawing.Size(32, 32)
        Me.pctB4.TabIndex = 33
        Me.pctB4.TabStop = False
        '
        'pctC4
        '
        Me.pctC4.BackColor = System.Drawing.Color.White
        Me.pctC4.Location = New System.Drawing.Point(64, 128)
        Me.pctC4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC4.Name = "pctC4"
        Me.pctC4.Size = New System.Drawing.Size(32, 32)
        Me.pctC4.TabIndex = 34
        Me.pctC4.TabStop = False
        '
        'pctD4
        '
        Me.pctD4.BackColor = System.Drawing.Color.Black
        Me.pctD4.Location = New System.Drawing.Point(96, 128)
        Me.pctD4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD4.Name = "pctD4"
        Me.pctD4.Size = New System.Drawing.Size(32, 32)
        Me.pctD4.TabIndex = 35
        Me.pctD4.TabStop = False
        '
        'pctE4
        '
        Me.pctE4.BackColor = System.Drawing.Color.White
        Me.pctE4.Location = New System.Drawing.Point(128, 128)
        Me.pctE4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE4.Name = "pctE4"
        Me.pctE4.Size = New System.Drawing.Size(32, 32)
        Me.pctE4.TabIndex = 36
        Me.pctE4.TabStop = False
        '
        'pctF4
        '
        Me.pctF4.BackColor = System.Drawing.Color.Black
        Me.pctF4.Location = New System.Drawing.Point(160, 128)
        Me.pctF4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF4.Name = "pctF4"
        Me.pctF4.Size = New System.Drawing.Size(32, 32)
        Me.pctF4.TabIndex = 37
        Me.pctF4.TabStop = False
        '
        'pctG4
        '
        Me.pctG4.BackColor = System.Drawing.Color.White
        Me.pctG4.Location = New System.Drawing.Point(192, 128)
        Me.pctG4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG4.Name = "pctG4"
        Me.pctG4.Size = New System.Drawing.Size(32, 32)
        Me.pctG4.TabIndex = 38
        Me.pctG4.TabStop = False
        '
        'pctH4
        '
        Me.pctH4.BackColor = System.Drawing.Color.Black
        Me.pctH4.Location = New System.Drawing.Point(224, 128)
        Me.pctH4.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH4.Name = "pctH4"
        Me.pctH4.Size = New System.Drawing.Size(32, 32)
        Me.pctH4.TabIndex = 39
        Me.pctH4.TabStop = False
        '
        'pctA3
        '
        Me.pctA3.BackColor = System.Drawing.Color.Black
        Me.pctA3.Location = New System.Drawing.Point(0, 160)
        Me.pctA3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA3.Name = "pctA3"
        Me.pctA3.Size = New System.Drawing.Size(32, 32)
        Me.pctA3.TabIndex = 40
        Me.pctA3.TabStop = False
        '
        'pctB3
        '
        Me.pctB3.BackColor = System.Drawing.Color.White
        Me.pctB3.Location = New System.Drawing.Point(32, 160)
        Me.pctB3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB3.Name = "pctB3"
        Me.pctB3.Size = New System.Drawing.Size(32, 32)
        Me.pctB3.TabIndex = 41
        Me.pctB3.TabStop = False
        '
        'pctC3
        '
        Me.pctC3.BackColor = System.Drawing.Color.Black
        Me.pctC3.Location = New System.Drawing.Point(64, 160)
        Me.pctC3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC3.Name = "pctC3"
        Me.pctC3.Size = New System.Drawing.Size(32, 32)
        Me.pctC3.TabIndex = 42
        Me.pctC3.TabStop = False
        '
        'pctD3
        '
        Me.pctD3.BackColor = System.Drawing.Color.White
        Me.pctD3.Location = New System.Drawing.Point(96, 160)
        Me.pctD3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD3.Name = "pctD3"
        Me.pctD3.Size = New System.Drawing.Size(32, 32)
        Me.pctD3.TabIndex = 43
        Me.pctD3.TabStop = False
        '
        'pctE3
        '
        Me.pctE3.BackColor = System.Drawing.Color.Black
        Me.pctE3.Location = New System.Drawing.Point(128, 160)
        Me.pctE3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE3.Name = "pctE3"
        Me.pctE3.Size = New System.Drawing.Size(32, 32)
        Me.pctE3.TabIndex = 44
        Me.pctE3.TabStop = False
        '
        'pctF3
        '
        Me.pctF3.BackColor = System.Drawing.Color.White
        Me.pctF3.Location = New System.Drawing.Point(160, 160)
        Me.pctF3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF3.Name = "pctF3"
        Me.pctF3.Size = New System.Drawing.Size(32, 32)
        Me.pctF3.TabIndex = 45
        Me.pctF3.TabStop = False
        '
        'pctG3
        '
        Me.pctG3.BackColor = System.Drawing.Color.Black
        Me.pctG3.Location = New System.Drawing.Point(192, 160)
        Me.pctG3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG3.Name = "pctG3"
        Me.pctG3.Size = New System.Drawing.Size(32, 32)
        Me.pctG3.TabIndex = 46
        Me.pctG3.TabStop = False
        '
        'pctH3
        '
        Me.pctH3.BackColor = System.Drawing.Color.White
        Me.pctH3.Location = New System.Drawing.Point(224, 160)
        Me.pctH3.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH3.Name = "pctH3"
        Me.pctH3.Size = New System.Drawing.Size(32, 32)
        Me.pctH3.TabIndex = 47
        Me.pctH3.TabStop = False
        '
        'pctA2
        '
        Me.pctA2.BackColor = System.Drawing.Color.White
        Me.pctA2.Location = New System.Drawing.Point(0, 192)
        Me.pctA2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA2.Name = "pctA2"
        Me.pctA2.Size = New System.Drawing.Size(32, 32)
        Me.pctA2.TabIndex = 48
        Me.pctA2.TabStop = False
        '
        'pctB2
        '
        Me.pctB2.BackColor = System.Drawing.Color.Black
        Me.pctB2.Location = New System.Drawing.Point(32, 192)
        Me.pctB2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB2.Name = "pctB2"
        Me.pctB2.Size = New System.Drawing.Size(32, 32)
        Me.pctB2.TabIndex = 49
        Me.pctB2.TabStop = False
        '
        'pctC2
        '
        Me.pctC2.BackColor = System.Drawing.Color.White
        Me.pctC2.Location = New System.Drawing.Point(64, 192)
        Me.pctC2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC2.Name = "pctC2"
        Me.pctC2.Size = New System.Drawing.Size(32, 32)
        Me.pctC2.TabIndex = 50
        Me.pctC2.TabStop = False
        '
        'pctD2
        '
        Me.pctD2.BackColor = System.Drawing.Color.Black
        Me.pctD2.Location = New System.Drawing.Point(96, 192)
        Me.pctD2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD2.Name = "pctD2"
        Me.pctD2.Size = New System.Drawing.Size(32, 32)
        Me.pctD2.TabIndex = 51
        Me.pctD2.TabStop = False
        '
        'pctE2
        '
        Me.pctE2.BackColor = System.Drawing.Color.White
        Me.pctE2.Location = New System.Drawing.Point(128, 192)
        Me.pctE2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE2.Name = "pctE2"
        Me.pctE2.Size = New System.Drawing.Size(32, 32)
        Me.pctE2.TabIndex = 52
        Me.pctE2.TabStop = False
        '
        'pctF2
        '
        Me.pctF2.BackColor = System.Drawing.Color.Black
        Me.pctF2.Location = New System.Drawing.Point(160, 192)
        Me.pctF2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF2.Name = "pctF2"
        Me.pctF2.Size = New System.Drawing.Size(32, 32)
        Me.pctF2.TabIndex = 53
        Me.pctF2.TabStop = False
        '
        'pctG2
        '
        Me.pctG2.BackColor = System.Drawing.Color.White
        Me.pctG2.Location = New System.Drawing.Point(192, 192)
        Me.pctG2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG2.Name = "pctG2"
        Me.pctG2.Size = New System.Drawing.Size(32, 32)
        Me.pctG2.TabIndex = 54
        Me.pctG2.TabStop = False
        '
        'pctH2
        '
        Me.pctH2.BackColor = System.Drawing.Color.Black
        Me.pctH2.Location = New System.Drawing.Point(224, 192)
        Me.pctH2.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH2.Name = "pctH2"
        Me.pctH2.Size = New System.Drawing.Size(32, 32)
        Me.pctH2.TabIndex = 55
        Me.pctH2.TabStop = False
        '
        'pctA1
        '
        Me.pctA1.BackColor = System.Drawing.Color.Black
        Me.pctA1.Location = New System.Drawing.Point(0, 224)
        Me.pctA1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctA1.Name = "pctA1"
        Me.pctA1.Size = New System.Drawing.Size(32, 32)
        Me.pctA1.TabIndex = 56
        Me.pctA1.TabStop = False
        '
        'pctB1
        '
        Me.pctB1.BackColor = System.Drawing.Color.White
        Me.pctB1.Location = New System.Drawing.Point(32, 224)
        Me.pctB1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctB1.Name = "pctB1"
        Me.pctB1.Size = New System.Drawing.Size(32, 32)
        Me.pctB1.TabIndex = 57
        Me.pctB1.TabStop = False
        '
        'pctC1
        '
        Me.pctC1.BackColor = System.Drawing.Color.Black
        Me.pctC1.Location = New System.Drawing.Point(64, 224)
        Me.pctC1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctC1.Name = "pctC1"
        Me.pctC1.Size = New System.Drawing.Size(32, 32)
        Me.pctC1.TabIndex = 58
        Me.pctC1.TabStop = False
        '
        'pctD1
        '
        Me.pctD1.BackColor = System.Drawing.Color.White
        Me.pctD1.Location = New System.Drawing.Point(96, 224)
        Me.pctD1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctD1.Name = "pctD1"
        Me.pctD1.Size = New System.Drawing.Size(32, 32)
        Me.pctD1.TabIndex = 59
        Me.pctD1.TabStop = False
        '
        'pctE1
        '
        Me.pctE1.BackColor = System.Drawing.Color.Black
        Me.pctE1.Location = New System.Drawing.Point(128, 224)
        Me.pctE1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctE1.Name = "pctE1"
        Me.pctE1.Size = New System.Drawing.Size(32, 32)
        Me.pctE1.TabIndex = 60
        Me.pctE1.TabStop = False
        '
        'pctF1
        '
        Me.pctF1.BackColor = System.Drawing.Color.White
        Me.pctF1.Location = New System.Drawing.Point(160, 224)
        Me.pctF1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctF1.Name = "pctF1"
        Me.pctF1.Size = New System.Drawing.Size(32, 32)
        Me.pctF1.TabIndex = 61
        Me.pctF1.TabStop = False
        '
        'pctG1
        '
        Me.pctG1.BackColor = System.Drawing.Color.Black
        Me.pctG1.Location = New System.Drawing.Point(192, 224)
        Me.pctG1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctG1.Name = "pctG1"
        Me.pctG1.Size = New System.Drawing.Size(32, 32)
        Me.pctG1.TabIndex = 62
        Me.pctG1.TabStop = False
        '
        'pctH1
        '
        Me.pctH1.BackColor = System.Drawing.Color.White
        Me.pctH1.Location = New System.Drawing.Point(224, 224)
        Me.pctH1.Margin = New System.Windows.Forms.Padding(0)
        Me.pctH1.Name = "pctH1"
        Me.pctH1.Size = New System.Drawing.Size(32, 32)
        Me.pctH1.TabIndex = 63
        Me.pctH1.TabStop = False
        '
        'cmdResign
        '
        Me.cmdResign.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdResign.AutoSize = True
        Me.cmdResign.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdResign.BackColor = System.Drawing.Color.Black
        Me.cmdResign.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdResign.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdResign.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdResign.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdResign.ForeColor = System.Drawing.Color.White
        Me.cmdResign.Location = New System.Drawing.Point(201, 278)
        Me.cmdResign.Name = "cmdResign"
        Me.cmdResign.Size = New System.Drawing.Size(52, 25)
        Me.cmdResign.TabIndex = 64
        Me.cmdResign.Text = "Resign"
        Me.ttPiece.SetToolTip(Me.cmdResign, "Resign this game.")
        Me.cmdResign.UseVisualStyleBackColor = False
        '
        'cmdDraw
        '
        Me.cmdDraw.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdDraw.AutoSize = True
        Me.cmdDraw.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdDraw.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdDraw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdDraw.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdDraw.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdDraw.ForeColor = System.Drawing.Color.White
        Me.cmdDraw.Location = New System.Drawing.Point(80, 278)
        Me.cmdDraw.Name = "cmdDraw"
        Me.cmdDraw.Size = New System.Drawing.Size(96, 25)
        Me.cmdDraw.TabIndex = 65
        Me.cmdDraw.Text = "Request a Draw"
        Me.ttPiece.SetToolTip(Me.cmdDraw, "Ask your opponent for a Draw.")
        Me.cmdDraw.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.AutoSize = True
        Me.cmdSave.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.cmdSave.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.cmdSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.cmdSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdSave.Location = New System.Drawing.Point(3, 278)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(44, 25)
        Me.cmdSave.TabIndex = 66
        Me.cmdSave.Text = "Save"
        Me.ttPiece.SetToolTip(Me.cmdSave, "Save this game and continue later.")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'lblTurn
        '
        Me.lblTurn.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblTurn.AutoSize = True
        Me.pnlChessControl.SetColumnSpan(Me.lblTurn, 2)
        Me.lblTurn.Location = New System.Drawing.Point(3, 3)
        Me.lblTurn.Margin = New System.Windows.Forms.Padding(3)
        Me.lblTurn.Name = "lblTurn"
        Me.lblTurn.Size = New System.Drawing.Size(70, 13)
        Me.lblTurn.TabIndex = 67
        Me.lblTurn.Text = "It is your turn."
        '
        'lblMove
        '
        Me.lblMove.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMove.AutoSize = True
        Me.lblMove.Location = New System.Drawing.Point(184, 3)
        Me.lblMove.Margin = New System.Windows.Forms.Padding(3)
        Me.lblMove.Name = "lblMove"
        Me.lblMove.Size = New System.Drawing.Size(36, 13)
        Me.lblMove.TabIndex = 68
        Me.lblMove.Text = "A1 A1"
        '
        'pnlChessControl
        '
        Me.pnlChessControl.AutoSize = True
        Me.pnlChessControl.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlChessControl.ColumnCount = 3
        Me.pnlChessControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.pnlChessControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.pnlChessControl.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 75.0!))
        Me.pnlChessControl.Controls.Add(Me.lblMove, 2, 0)
        Me.pnlChessControl.Controls.Add(Me.pnlBoard, 0, 1)
        Me.pnlChessControl.Controls.Add(Me.cmdSave, 0, 2)
        Me.pnlChessControl.Controls.Add(Me.cmdDraw, 1, 2)
        Me.pnlChessControl.Controls.Add(Me.cmdResign, 2, 2)
        Me.pnlChessControl.Controls.Add(Me.lblTurn, 0, 0)
        Me.pnlChessControl.Location = New System.Drawing.Point(0, 0)
        Me.pnlChessControl.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlChessControl.Name = "pnlChessControl"
        Me.pnlChessControl.RowCount = 3
        Me.pnlChessControl.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlChessControl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlChessControl.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.pnlChessControl.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.pnlChessControl.Size = New System.Drawing.Size(256, 306)
        Me.pnlChessControl.TabIndex = 2
        '
        'ChessBoard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Black
        Me.Controls.Add(Me.pnlChessControl)
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "ChessBoard"
        Me.Size = New System.Drawing.Size(256, 306)
        CType(Me.pctG7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctA6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctG6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctA5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBoard.ResumeLayout(False)
        CType(Me.pctA8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctG8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctA7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctG5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctA4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctG4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctA3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctG3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctA2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctG2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctA1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctB1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctC1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctD1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctE1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctF1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctG1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pctH1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlChessControl.ResumeLayout(False)
        Me.pnlChessControl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pctG7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctA6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctG6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH6 As System.Windows.Forms.PictureBox
    Friend WithEvents pctA5 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB5 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC5 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD5 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE5 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlBoard As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pctA8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctG8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH8 As System.Windows.Forms.PictureBox
    Friend WithEvents pctA7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF7 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF5 As System.Windows.Forms.PictureBox
    Friend WithEvents pctG5 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH5 As System.Windows.Forms.PictureBox
    Friend WithEvents pctA4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctG4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH4 As System.Windows.Forms.PictureBox
    Friend WithEvents pctA3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctG3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH3 As System.Windows.Forms.PictureBox
    Friend WithEvents pctA2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctG2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH2 As System.Windows.Forms.PictureBox
    Friend WithEvents pctA1 As System.Windows.Forms.PictureBox
    Friend WithEvents pctB1 As System.Windows.Forms.PictureBox
    Friend WithEvents pctC1 As System.Windows.Forms.PictureBox
    Friend WithEvents pctD1 As System.Windows.Forms.PictureBox
    Friend WithEvents pctE1 As System.Windows.Forms.PictureBox
    Friend WithEvents pctF1 As System.Windows.Forms.PictureBox
    Friend WithEvents pctG1 As System.Windows.Forms.PictureBox
    Friend WithEvents pctH1 As System.Windows.Forms.PictureBox
    Friend WithEvents ttPiece As System.Windows.Forms.ToolTip
    Friend WithEvents cmdResign As System.Windows.Forms.Button
    Friend WithEvents cmdDraw As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents lblTurn As System.Windows.Forms.Label
    Friend WithEvents lblMove As System.Windows.Forms.Label
    Friend WithEvents pnlChessControl As System.Windows.Forms.TableLayoutPanel
End Class
