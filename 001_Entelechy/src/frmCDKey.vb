''' <summary>
''' Asks for a new product key for a game. CDKey holds the key typed when the dialog closes with OK.
''' </summary>
Public Class frmCDKey
    Inherits Form

    Private ReadOnly Product As BnetClient.GameType
    Private ReadOnly txtKey As New TextBox
    Private ReadOnly cmdOK As New Button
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
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.SetBounds(215, 40, 75, 23)
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {txtKey, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public ReadOnly Property CDKey As String
        Get
            Return CDLegal(txtKey.Text)
        End Get
    End Property

End Class
