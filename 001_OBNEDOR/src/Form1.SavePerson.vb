Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the focus boxes back into the current person's row of gArrPerson (the reverse of
    ''' btnUndo_Click), stamps LastModified, writes people.xml and shows the person again.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim iRow As Integer
        Try
            iRow = GetInteger(TextBoxCurrentRow.Text)
            gArrPerson(1, iRow) = ComboBoxHide.Text
            gArrPerson(2, iRow) = Trim(TextBoxSurname.Text)
            ' Column 3 comes from TextBoxXML; TextBoxOtherSurname, which Undo also fills from
            ' column 3, is not read here.
            gArrPerson(3, iRow) = TextBoxXML.Text
            gArrPerson(4, iRow) = Trim(TextBoxForename.Text)
            gArrPerson(5, iRow) = Trim(TextBoxWhereBorn.Text)
            ' Sex is stored upper case, so a typed m is kept as M, matching the M and F cases used
            ' for shading in the find results.
            gArrPerson(6, iRow) = UCase(ComboBoxSex.Text)
            gArrPerson(7, iRow) = Trim(TextBoxDOB.Text)
            gArrPerson(9, iRow) = Trim(TextBoxDOD.Text)
            gArrPerson(10, iRow) = Trim(TextBoxFatherID.Text)
            gArrPerson(11, iRow) = Trim(TextBoxMotherID.Text)
            gArrPerson(12, iRow) = Trim(TextBoxWhereDied.Text)
            gArrPerson(13, iRow) = Trim(TextBoxBriefNote.Text)
            gArrPerson(14, iRow) = Trim(TextBoxNotes.Text)
            gArrPerson(15, iRow) = Trim(TextBoxPrivateNotes.Text)
            gArrPerson(16, iRow) = Trim(TextBoxUUID.Text)
            ' The stamp is rebuilt at save time rather than read from TextBoxLastModified.
            gArrPerson(17, iRow) = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
            SavePersonXML()

            ' If SavePersonXML throws, the catch skips these lines, so the edit stays marked as
            ' unsaved.
            gbChanged = False
            gbSourceChanged = False
            DoubleClickPerson(iRow, 0)
            ' The upper bound is shown as the count, which matches the search loops that start at
            ' row 1.
            lblHowMany.Text = gArrPerson.GetUpperBound(1) & " individuals, " & gArrMarriage.GetUpperBound(1) & " marriages"
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

End Class
