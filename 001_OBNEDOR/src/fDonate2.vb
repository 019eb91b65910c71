Public Class fDonate2

    Private Sub btnBuy_Click(sender As Object, e As EventArgs) Handles btnBuy.Click
        ' Opens the page in the default browser, then closes this dialog.
        Process.Start("https://donations.example/donateinapp2.php")
        Close()
    End Sub
End Class
