Public Class frmComment
    Inherits Form

End Class
