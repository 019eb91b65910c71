Public Class fBrowser

End Class
