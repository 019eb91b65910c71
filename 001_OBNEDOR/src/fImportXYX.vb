Public Class fImportXYX

End Class
