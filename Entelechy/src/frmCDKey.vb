''' <summary>
''' Asks for a new product key for a game. CDKey holds the key typed when the dialog closes with OK; OK refuses a key
''' that clsKey finds invalid or that belongs to another game (neither the game's own nor its expansion key).
''' </summary>
Public Class frmCDKey
    Inherits Form

    Private ReadOnly Product As BnetClient.GameType
    Private ReadOnly txtKey As New TextBox
    Private WithEvents cmdOK As New Button
    Private ReadOnly cmdCancel As New Button

    Public Sub New(ByVal Product As BnetClient.GameType)
        Me.Product = Product
        Text = GameStringToName(Product.ToString)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 70)
        txtKey.SetBounds(10, 10, 280, 20)
        txtKey.CharacterCasing = CharacterCasing.Upper
        cmdOK.SetBounds(134, 40, 75, 23)
        cmdOK.Text = "OK"
        cmdCancel.SetBounds(215, 40, 75, 23)
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {txtKey, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Dim Key As New clsKey(txtKey.Text)
        If Key.IsValid AndAlso (ProdMatch(Product, Key.Product, False) OrElse ProdMatch(Product, Key.Product, True)) Then
            DialogResult = DialogResult.OK
        Else
            txtKey.BackColor = Color.MistyRose
            txtKey.SelectAll()
            txtKey.Focus()
        End If
    End Sub

    Public ReadOnly Property CDKey As String
        Get
            Return CDLegal(txtKey.Text)
        End Get
    End Property

End Class
