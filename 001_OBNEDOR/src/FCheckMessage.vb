' Message dialog: OK closes it, each combo box selection change is passed to SaveLastMessage, and
' clicked links in the label text are opened with the system's default handler.
Imports System.Windows.Forms

Public Class FCheckMessage

    Public DetectUrls() As Boolean
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.Close()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' message.cnf gets the date from which the message is checked again.
        SaveLastMessage(ComboBox1.SelectedItem.ToString)
    End Sub

    Private Sub LabelText_LinkClicked(sender As Object, e As LinkClickedEventArgs) Handles LabelText.LinkClicked
        Try
            ' Failures to launch the link are caught and shown in a message box.
            System.Diagnostics.Process.Start(e.LinkText)

        Catch ex As Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
End Class
