''' <summary>
''' Three-choice dialogue shared by Add Media and Remove or Unlink Media. The caller sets the
''' captions, shows it with ShowDialog and then reads gsDialogueReturn (and gsURL for a web
''' address). The choice is told by the button captions the caller gave.
''' </summary>
Public Class fDialogue3Buttons

    Private Sub fDialogue3Buttons_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' A dialogue closed without a button must not repeat the previous choice.
        If Me.Visible Then gsDialogueReturn = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Button1.Text = "Unlink" Then
            gsDialogueReturn = "DeleteSource"
        Else
            gsDialogueReturn = "AddSource"
        End If
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Button2.Text = "URL" Then
            gsURL = Trim(TextBox2.Text)
            gsDialogueReturn = "AddURL"
        Else
            gsDialogueReturn = "DeleteDefault"
        End If
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        gsDialogueReturn = "Cancel"
        Me.Close()
    End Sub

End Class
