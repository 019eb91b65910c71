Public Class fStartOptions

End Class
