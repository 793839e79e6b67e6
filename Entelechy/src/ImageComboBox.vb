''' <summary>
''' Owner-draws a fixed 18-pixel-high list of BnetClient.W3IconList entries, each as an icon image
''' followed by its name. Entries whose Enabled is not 1 are drawn in gray. bEXP must be set before
''' drawing because it picks which icon set GetW3IcoName and GetW3IcoIcon resolve.
''' </summary>
Public Class ImageComboBox
    Inherits ComboBox

    Public bEXP As Boolean

    Public Sub New()
        MyBase.New()
        Me.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ItemHeight = 18
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index > -1 Then
            Dim i As BnetClient.W3IconList = Items.Item(e.Index)
            Dim sName As String = GetW3IcoName(bEXP, i.Icon)
            Dim bImage As Image = GetW3IcoIcon(bEXP, i.Icon, False)
            If String.IsNullOrEmpty(sName) Then Return
            Dim x, y As Integer
            x = e.Bounds.X + 2
            ' Centers the image vertically, e.g. a 16-pixel image in an 18-pixel row gets y = Top
            ' + 1.
            y = CInt(e.Bounds.Top + (e.Bounds.Height - bImage.Height) / 2)
            e.Graphics.DrawImage(bImage, x, y)
            Using br As New SolidBrush(If(i.Enabled = 1, ForeColor, Color.Gray))
                e.Graphics.DrawString(sName, Font, br, New Point(x + bImage.Width - 3, e.Bounds.Top + 2))
            End Using
        End If
        MyBase.OnDrawItem(e)
    End Sub

End Class
