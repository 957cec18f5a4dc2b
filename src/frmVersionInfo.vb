Public Class frmVersionInfo
    Inherits Form
End Class
