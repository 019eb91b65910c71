Public Class frmBuy

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim s As String

        Try
            ' Any non-empty text passes, including spaces only, since the length is checked before
            ' Trim.
            If Len(TextBoxLicence.Text) Then
                'Write to the Licence file
                s = gsFilePath & "licence.xyx"
                ' Output mode replaces the whole file. If an earlier entry left it read-only, this
                ' open fails and the outer handler closes the form.
                FileOpen(1, s, OpenMode.Output)
                PrintLine(1, UCase(Trim(TextBoxLicence.Text)))
                PrintLine(1, "Licensed to: v" & My.Application.Info.Version.ToString)
                FileClose(1)
                Try
                    'Trying to set the file to not writeable and hide it may fail in Vista
                    Dim FI As IO.FileInfo
                    FI = My.Computer.FileSystem.GetFileInfo(gsFilePath & "licence.xyx")
                    ' Only a missing file is ignored here. Other failures go to the outer handler.
                    FI.Attributes = IO.FileAttributes.Hidden Or IO.FileAttributes.ReadOnly
                Catch ex2 As IO.FileNotFoundException

                End Try
                Form1.CheckLicence()
                If gbLicensed Then
                    ' The form closes only when Form1's caption is exactly "OBNEDOR". Otherwise
                    ' it stays open with no message.
                    If Form1.Text = "OBNEDOR" Then
                        MsgBox("Thank you. The Key Code is now registered.", , "OBNEDOR")
                        Me.Close()
                    End If
                End If
            Else
                MsgBox("The Key Code was not recognised")
            End If

        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
            Me.Close()
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
End Class
