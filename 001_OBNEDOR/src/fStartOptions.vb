''' <summary>
''' Shows and saves the start-up settings: the family and person opened at start, whether the
''' ancestral view is used and whether the window starts maximized. Load copies the global settings
''' into the controls; Save copies them back to the globals and writes the config file.
''' </summary>
Public Class fStartOptions

    Private Sub fStartOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The families offered are those the program itself lists, since only those are
            ' accepted as the start family.
            cboFamily.Items.Clear()
            For Each sName As String In Form1.ToolStripCboNames.Items
                cboFamily.Items.Add(sName)
            Next
            cboFamily.SelectedItem = gsStartFamilyName
            TextBoxStartID.Text = giStartPersonID
            CheckBoxAncestralView.Checked = gbStartAncestralView
            CheckBoxStartMaximized.Checked = gbStartMaximized
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            ' Val reads only the leading number, so "12a" gives 12 and text with no leading digits
            ' gives 0.
            giStartPersonID = Val(TextBoxStartID.Text)
            gsStartFamilyName = cboFamily.Text
            gbStartAncestralView = CheckBoxAncestralView.Checked
            gbStartMaximized = CheckBoxStartMaximized.Checked
            ' Read at the next start.
            WriteConfigFile()
            Close()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
End Class
