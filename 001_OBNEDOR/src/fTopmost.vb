Public Class fTopmost

End Class
