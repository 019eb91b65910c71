Public Class fKinship

End Class
