Public Class fCheckVersion

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start(GetWebSite() & "download.htm")
        Catch ex As Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' update.cnf gets the date of the next check: a week ahead, or a month ahead.
        SaveUpdateVersion(RadioButton1.Checked)
        Me.Close()
    End Sub

End Class
