Public Class fColorScheme

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If cboScheme.Text = "" Then
                MsgBox("Please select a colour scheme", MsgBoxStyle.OkOnly, "Colour Scheme")
                Exit Sub
            End If
            ' GetColors finds a scheme in colors.cnf by the first two characters of its heading
            ' line, so only the two-digit number is saved.
            Dim iFile As Integer = FreeFile()
            FileOpen(iFile, gsFilePath & "colorscheme.cnf", OpenMode.Output)
            PrintLine(iFile, "[Colour scheme: a two-digit number from colors.cnf]")
            PrintLine(iFile, "Scheme=" & Strings.Left(cboScheme.Text, 2))
            FileClose(iFile)
            GetColorScheme()
            Close()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
End Class
