''' <summary>
''' Saves the user's browser choice to browser.cnf under gsFilePath when Save is clicked. An empty
''' choice is refused with a message, and the form closes only after the file is written.
''' </summary>
Public Class fBrowser

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If cboBrowser.Text = "" Then
                MsgBox("Please select a browser", MsgBoxStyle.OkOnly, "Browser Choice")
                Exit Sub
            End If
            ' The print dialog reads the value after "=" on the Browser line, spelled as listed.
            Dim iFile As Integer = FreeFile()
            ' OpenMode.Output replaces any earlier browser.cnf, so only the latest choice is kept.
            FileOpen(iFile, gsFilePath & "browser.cnf", OpenMode.Output)
            PrintLine(iFile, "[Browser: Firefox, Opera, Chrome, Safari or Internet Explorer]")
            PrintLine(iFile, "Browser=" & cboBrowser.Text)
            FileClose(iFile)
            Close()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
End Class
