''' <summary>
''' A window whose only code closes it when Start is clicked.
''' </summary>
Public Class frmStart

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Me.Close()
    End Sub

End Class
