Public Class frmFindHelp

End Class
