Public Class frmRefresher
    Inherits Form

End Class
