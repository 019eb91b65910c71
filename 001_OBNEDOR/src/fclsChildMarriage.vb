''' <summary>
''' Edits one marriage entry in the shared gArrMarriage array, whose second index is the row number
''' in TextBoxMarriageRow. Save copies the edited fields into that row and persists via
''' SaveMarriageXML. Delete blanks the row after confirmation. Either path then closes the form.
''' </summary>
Public Class fclsChildMarriage

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        gArrMarriage(3, GetInteger(TextBoxMarriageRow.Text)) = TextBoxMarriageDate.Text
        gArrMarriage(4, GetInteger(TextBoxMarriageRow.Text)) = TextBoxMarriageEnd.Text
        gArrMarriage(5, GetInteger(TextBoxMarriageRow.Text)) = TextBoxMarriageNotes.Text
        gArrMarriage(6, GetInteger(TextBoxMarriageRow.Text)) = TextBoxLastModified.Text
        Call SaveMarriageXML()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing without writing to gArrMarriage discards any edits.
    ''' </summary>
    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If MsgBox("Are you sure you want to delete this marriage?", MsgBoxStyle.YesNo, "OBNEDOR") = MsgBoxResult.No Then Exit Sub
        ' Only columns 0 to 2 are blanked; columns 3 to 6 keep their values.
        gArrMarriage(0, GetInteger(TextBoxMarriageRow.Text)) = ""
        gArrMarriage(1, GetInteger(TextBoxMarriageRow.Text)) = ""
        gArrMarriage(2, GetInteger(TextBoxMarriageRow.Text)) = ""
        Call SaveMarriageXML()
        Form1.DoubleClickPerson(giFocalRow, 0)
        Me.Close()
    End Sub

    Private Sub fclsChildMarriage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = gbTopmost
        Me.TextBoxMarriageNotes.SelectionLength = 0
        ' Save stays disabled until the TextChanged handler sees an edit, so an untouched form
        ' cannot overwrite the row.
        btnSave.Enabled = False
        btnSave.BackColor = System.Drawing.Color.LightGray
        btnUndo.BackColor = System.Drawing.Color.LightGray
    End Sub


    Private Sub TextBoxMarriageNotes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMarriageNotes.TextChanged, TextBoxMarriageDate.TextChanged, TextBoxMarriageEnd.TextChanged
        ' Shared by the date, end and notes boxes, so any edit restamps the last-modified text
        ' with the time and gsMarkBy.
        TextBoxLastModified.Text = Format(Now(), "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
        btnSave.Enabled = True
        btnSave.BackColor = System.Drawing.Color.Lime
        btnUndo.BackColor = System.Drawing.Color.OrangeRed
    End Sub

End Class
