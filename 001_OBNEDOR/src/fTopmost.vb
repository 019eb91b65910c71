Public Class fTopmost

    Private Sub fTopmost_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CheckBoxTopmost.Checked = gbTopmost
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            ' Edit windows read gbTopmost as they open, so the choice applies from the next one;
            ' topmost.cnf keeps it for the next start.
            gbTopmost = CheckBoxTopmost.Checked
            SaveTopmost(gbTopmost)
            Close()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
End Class
