''' <summary>
''' Help ▸ Comment: a comment typed here is sent to the bug tracker (MantisReporter.SendComment) and the tracker's
''' answer, or why it was not sent, is shown below it.
''' </summary>
Public Class frmComment
    Inherits Form

    Private ReadOnly txtComment As New TextBox
    Private ReadOnly lblAnswer As New Label
    Private WithEvents cmdSend As New Button
    Private WithEvents cmdClose As New Button

    Public Sub New()
        Text = "Comment on " & Application.ProductName
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(400, 250)
        txtComment.SetBounds(10, 10, 380, 140)
        txtComment.Multiline = True
        txtComment.ScrollBars = ScrollBars.Vertical
        lblAnswer.SetBounds(10, 155, 380, 55)
        cmdSend.SetBounds(234, 217, 75, 23)
        cmdSend.Text = "Send"
        cmdClose.SetBounds(315, 217, 75, 23)
        cmdClose.Text = "Close"
        Controls.AddRange(New Control() {txtComment, lblAnswer, cmdSend, cmdClose})
        CancelButton = cmdClose
    End Sub

    Private Sub cmdSend_Click(sender As Object, e As EventArgs) Handles cmdSend.Click
        If txtComment.Text.Trim.Length = 0 Then Return
        lblAnswer.Text = MantisReporter.SendComment(txtComment.Text)
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Close()
    End Sub

End Class
