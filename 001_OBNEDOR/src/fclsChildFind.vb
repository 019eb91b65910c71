''' <summary>
''' When a results-grid row is clicked, its first cell's value is stored as an integer in Tag and,
''' unless frmCheckConnections is open, passed to Form1, which then shows its XML.
''' </summary>
Public Class fclsChildFind

    Private Sub DataGridViewFound_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewFound.CellClick, DataGridViewFound.CellContentClick
        Try
            Dim iPerson As Integer
            iPerson = GetInteger(CStr(DataGridViewFound.Rows.Item(DataGridViewFound.CurrentCell.RowIndex).Cells(0).Value))
            ' Tag keeps the chosen value even when the check below skips Form1.
            Me.Tag = iPerson
            If IsLoaded("frmCheckConnections") Then Exit Sub

            Form1.DoubleClickPerson(GetInteger(Me.Tag.ToString), 0)
            Form1.ShowXML()
        Catch
            ' Any failure, such as no current cell, ends with this message and the form closing.
            MsgBox("An error has occurred in the find module.", MsgBoxStyle.OkOnly, "OBNEDOR")
            Me.Close()
        End Try
    End Sub

End Class
