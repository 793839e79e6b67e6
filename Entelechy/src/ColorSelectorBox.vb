''' <summary>
''' A text box showing a colour: double-click picks one with the colour dialog. SelectedColor holds it and
''' SelectColor is raised whenever it changes, by a pick or from code (the form's handlers tell the two apart).
''' </summary>
Public Class ColorSelectorBox
    Inherits TextBox

    Public Event SelectColor(ByVal sender As Object, ByVal e As EventArgs)

    Private _Color As Color = Color.Empty

    Public Property SelectedColor As Color
        Get
            Return _Color
        End Get
        Set(value As Color)
            Dim Changed As Boolean = value <> _Color
            _Color = value
            BackColor = If(value.IsEmpty, SystemColors.Window, Color.FromArgb(255, value))
            ForeColor = If(value.GetBrightness > 0.5, Color.Black, Color.White)
            Text = If(value.IsEmpty, String.Empty, ColorTranslator.ToHtml(Color.FromArgb(255, value)))
            If Changed Then RaiseEvent SelectColor(Me, EventArgs.Empty)
        End Set
    End Property

    Public Sub New()
        Me.ReadOnly = True
    End Sub

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        Using cd As New ColorDialog
            cd.Color = If(_Color.IsEmpty, Color.Black, _Color)
            If cd.ShowDialog(Me) = DialogResult.OK Then
                SelectedColor = cd.Color
            End If
        End Using
    End Sub

End Class
