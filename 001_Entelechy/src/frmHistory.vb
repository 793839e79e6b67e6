Public Class frmHistory
    Inherits Form

End Class
