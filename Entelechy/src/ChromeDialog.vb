''' <summary>
''' A window holding a browser control, for the engine's own chrome pages (the error console).
''' </summary>
Public Class ChromeDialog
    Inherits Form

    Public ReadOnly WebBrowser As New Gecko.GeckoWebBrowser

    Public Sub New()
        WebBrowser.Dock = DockStyle.Fill
        Controls.Add(WebBrowser)
        Size = New Size(640, 480)
        Icon = My.Resources.Icon
    End Sub

End Class
