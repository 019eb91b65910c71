Public Class fColorScheme

End Class
