''' <summary>
''' Edits one row of the shared gArrOther array, whose index is read from TextBoxOtherRow on every
''' write, so the caller must fill that box first. Changing either notes box stamps the time and
''' gsMarkBy and enables Save. Save copies the notes and stamp into columns 5–7 and persists them
''' with SaveOtherXML. Delete, after confirmation, blanks columns 0–2, persists, and refreshes Form1
''' for giFocalRow. Undo only closes, because the array changes only on Save or Delete.
''' </summary>
Public Class fclsChildOther

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        gArrOther(5, GetInteger(TextBoxOtherRow.Text)) = TextBoxOtherLeftNotes.Text
        gArrOther(6, GetInteger(TextBoxOtherRow.Text)) = TextBoxOtherRightNotes.Text
        gArrOther(7, GetInteger(TextBoxOtherRow.Text)) = TextBoxLastModified.Text
        SaveOtherXML()
        Me.Close()
    End Sub
    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If MsgBox("Are you sure you want to delete this association?", MsgBoxStyle.YesNo, "OBNEDOR") = MsgBoxResult.No Then Exit Sub

        ' Only columns 0–2 are cleared, so notes and stamp in 5–7 stay in the array.
        gArrOther(0, GetInteger(TextBoxOtherRow.Text)) = ""
        gArrOther(1, GetInteger(TextBoxOtherRow.Text)) = ""
        gArrOther(2, GetInteger(TextBoxOtherRow.Text)) = ""
        SaveOtherXML()
        Form1.DoubleClickPerson(giFocalRow, 0)
        Me.Close()
    End Sub

    Private Sub fclsChildOther_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TopMost = gbTopmost
        ' Save stays disabled until a notes box changes, so an unedited form cannot overwrite the
        ' row.
        btnSave.Enabled = False
        btnSave.BackColor = Color.LightGray
        btnUndo.BackColor = Color.LightGray
    End Sub


    Private Sub TextBoxOtherLeftNotes_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxOtherLeftNotes.TextChanged, TextBoxOtherRightNotes.TextChanged
        ' The handler serves both notes boxes, and this stamp becomes column 7 when saved.
        TextBoxLastModified.Text = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
        btnSave.Enabled = True
        btnSave.BackColor = Color.Lime
        btnUndo.BackColor = Color.OrangeRed
    End Sub

End Class
