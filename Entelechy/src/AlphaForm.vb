''' <summary>
''' A borderless form drawn over a blended (alpha) background image, as the splash uses it. The background is
''' painted behind the form and, with DrawControlBackgrounds, shows through its controls.
''' </summary>
Public Class AlphaForm
    Inherits Form

    Public Enum SizeModes
        None
        Clip
        Stretch
    End Enum

    Private _Background As Bitmap

    Public Property DrawControlBackgrounds As Boolean
    Public Property EnhancedRendering As Boolean
    Public Property SizeMode As SizeModes = SizeModes.Clip

    Public Sub New()
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
    End Sub

    Public Property BlendedBackground As Bitmap
        Get
            Return _Background
        End Get
        Set(value As Bitmap)
            _Background = value
            UpdateLayeredBackground()
        End Set
    End Property

    ''' <summary>Sizes the form to the background (Clip) and repaints it.</summary>
    Public Sub UpdateLayeredBackground()
        If _Background Is Nothing Then Exit Sub
        If SizeMode = SizeModes.Clip Then ClientSize = _Background.Size
        If DrawControlBackgrounds Then
            For Each c As Control In Controls
                If TypeOf c Is Label OrElse TypeOf c Is PictureBox Then c.BackColor = Color.Transparent
            Next
        End If
        Invalidate(True)
    End Sub

    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        ' No layered window here: what the background leaves transparent shows black, not the transparency key.
        e.Graphics.Clear(Color.Black)
        If _Background Is Nothing Then Exit Sub
        If EnhancedRendering Then e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        If SizeMode = SizeModes.Stretch Then
            e.Graphics.DrawImage(_Background, ClientRectangle)
        Else
            e.Graphics.DrawImage(_Background, 0, 0, _Background.Width, _Background.Height)
        End If
    End Sub

End Class
