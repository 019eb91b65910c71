Public Class frmOpenFamily

    Public Sub Populate(ByVal sText As String)
    End Sub

End Class
