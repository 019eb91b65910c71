Public Class fDonate2

    Private Sub btnBuy_Click(sender As Object, e As EventArgs) Handles btnBuy.Click
        ' Opens the page in the default browser, then closes this dialog. A failure to open it
        ' shows a message instead of escaping the handler and ending the program.
        Try
            Process.Start("https://donations.example/donateinapp2.php")
        Catch ex As Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
        Close()
    End Sub
End Class
