Public Class fCheckVersion

End Class
