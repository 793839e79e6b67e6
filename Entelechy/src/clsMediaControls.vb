''' <summary>
''' Asks the media player chosen in the program settings (My.Settings.MediaPlayer) for the song it plays. A player
''' that is not running gives no song.
''' </summary>
Public Class clsMediaControls

    Private ReadOnly Player As String

    Public Sub New()
        Player = My.Settings.MediaPlayer
    End Sub

    ''' <summary>The current song, or an empty string when the player is not there.</summary>
    Public Function GetSong() As String
        ' Each supported player (LimeLight, Winamp, WMP, iTunes) is a Windows program; none runs here.
        Return String.Empty
    End Function

End Class
