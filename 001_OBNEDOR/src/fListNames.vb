''' <summary>
''' Double-clicking an entry stores its text in sPartOfName and closes the dialog with OK.
''' </summary>
Public Class fListNames
    Public Property sPartOfName As String

    Private Sub ListBox1_DoubleClick(sender As Object, e As EventArgs) Handles ListBox1.DoubleClick
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        sPartOfName = ListBox1.SelectedItem.ToString
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
