''' <summary>
''' Records a new marriage for the person at row piRowSpouse of gArrPerson, with a partner who is
''' either picked from the existing people or entered as a new person. On load, the picker lists
''' everyone whose sex column is the opposite of the focal person's, and each item ends in "ID="
''' followed by that person's ID; choosing an item copies the ID into TextBoxSpouseID. The two check
''' boxes are kept opposite each other and decide, on save, whether a new column is first added to
''' gArrPerson and saved. After that, UpdateMarriageFile adds a column to gArrMarriage and saves it.
''' piRowSpouse must be set before saving, because both the marriage row and the refresh of Form1
''' read it.
''' </summary>
Public Class fclsChildAddMarriage
    Public piRowSpouse As Integer

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim iSpouse As Integer, iNew As Integer, sNewSex As String
        Try
            ' The CheckedChanged handlers keep the boxes opposite, so this message only shows if
            ' both are cleared some other way.
            If CheckBox1.Checked = False And CheckBox2.Checked = False Then
                MsgBox("Please choose either a new person or an existing one.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            End If
            If CheckBox1.Checked = True Then 'Check that new person's name fits in
                If Len(TextBoxForename.Text) = 0 Or Len(TextBoxSurname.Text) = 0 Then
                    MsgBox("Please show at least one given name and one family name.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If
            End If
            If CheckBox2.Checked = True Then 'Must be a TextBoxSpouseID
                If Len(TextBoxSpouseID.Text) = 0 Then
                    MsgBox("Please choose an existing person.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If
            End If
            
            ' This branch follows the check boxes, not TextBoxSpouseID.
            If CheckBox1.Checked = True Then 'New partner
                If Len(TextBoxForename.Text) = 0 Or Len(TextBoxSurname.Text) = 0 Then
                    MsgBox("Please show at least one given name and one family name.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If

                sNewSex = ComboBoxSex.Text
                If sNewSex = "M" Or sNewSex = "F" Or sNewSex = "U" Then
                    ' ReDim Preserve can only grow the last dimension, so each person is a column
                    ' and each field is a row index from 0 to 18.
                    iNew = gArrPerson.GetUpperBound(1) + 1 : ReDim Preserve gArrPerson(18, iNew) : 'Make room for a new person
                    ' Clears all 19 fields of the new column so that the fields not filled below
                    ' hold empty strings.
                    For i = 0 To 18 : gArrPerson(i, iNew) = "" : Next
                    gArrPerson(0, iNew) = Trim(TextBoxNewID.Text)
                    gArrPerson(2, iNew) = Trim(TextBoxSurname.Text) 'Family name
                    gArrPerson(3, iNew) = Trim(TextBoxOtherSurname.Text) 'A working space is holding another family name at present
                    gArrPerson(4, iNew) = Trim(TextBoxForename.Text) 'Given names
                    gArrPerson(6, iNew) = UCase(ComboBoxSex.Text) 'Sex is "M", "F" or "U"
                    gArrPerson(7, iNew) = Trim(TextBoxDOB.Text) 'DOB
                    gArrPerson(9, iNew) = Trim(TextBoxDOD.Text) 'DOD
                    SavePersonXML() 'Save person to XML

                    If CheckBox1.Checked = True Then
                        ' The new person's ID is read from TextBoxNewID, which EnableBoxes keeps
                        ' disabled so the user cannot edit it.
                        UpdateMarriageFile(CInt(TextBoxNewID.Text))
                    Else 'CheckBox2.Checked = True
                        UpdateMarriageFile(GetInteger(TextBoxSpouseID.Text))
                    End If
                Else
                    MsgBox("Please indicate the sex of this new person.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If
            Else 'Existing person
                ' CInt throws on blank or non-numeric text; the Catch below reports the error, and
                ' the form stays open without a marriage being written.
                iSpouse = CInt(TextBoxSpouseID.Text)
                UpdateMarriageFile(iSpouse)
            End If
            Form1.DoubleClickPerson(piRowSpouse, 0) 'Display partner's screen
            Form1.lblHowMany.Text = gArrPerson.GetUpperBound(1) & " individuals, " & gArrMarriage.GetUpperBound(1) & " marriages" 'Update the number of individuals and marriages in the dataset
            Me.Close()
        Catch ex As Exception
            ' Any failure in the steps above, such as a bad ID conversion or an error while
            ' saving, ends up here.
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub fclsChildAddMarriage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sPossSex As String, iRow As Integer
        'Partners are of the opposite sex to the person we're showing
        If gArrPerson(6, giFocalRow) = "M" Then sPossSex = "F" Else sPossSex = "M"
        'Populate list of marriage partners
        For iRow = 1 To gArrPerson.GetUpperBound(1) 'Start at 1 to ignore the dummy row 0.
            If gArrPerson(6, iRow) = sPossSex Then
                Me.ComboBoxSpouseID.Items.Add(gArrPerson(2, iRow) & ", " & gArrPerson(4, iRow) & " " & GetYear(gArrPerson(7, iRow)) & "-" & GetYear(gArrPerson(9, iRow)) & "   ID=" & gArrPerson(0, iRow))
            End If
        Next iRow
        Me.CheckBox1.Checked = False : Me.CheckBox1.Enabled = True
        Me.CheckBox2.Checked = True : Me.CheckBox2.Enabled = True
        Me.TopMost = gbTopmost
    End Sub

    Private Sub ComboBoxSpouseID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSpouseID.SelectedIndexChanged
        Dim iIDStart As Integer
        ' InStr is 1-based, so adding 3 skips past "ID=". For "Smith, Ann 1900-1970   ID=42", Mid
        ' then returns "42".
        iIDStart = InStr(ComboBoxSpouseID.SelectedItem, "ID=") + 3
        Me.TextBoxSpouseID.Text = Mid(ComboBoxSpouseID.SelectedItem, iIDStart)
        Me.TextBoxSpouseID.Enabled = False
    End Sub

    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        Me.Close()
    End Sub

    Private Sub UpdateMarriageFile(ByVal iSpouse As Integer)
        Dim iRow As Integer
        ' The new marriage ID is one more than the value GetMaxMarriage(0) returns, and it is
        ' shown in the text box before being stored.
        Me.TextBoxMarriageID.Text = GetMaxMarriage(0) + 1
        iRow = gArrMarriage.GetUpperBound(1) + 1
        ReDim Preserve gArrMarriage(7, iRow)
        ' Only fields 0 to 6 of the new column are cleared here.
        For i = 0 To 6 : gArrMarriage(i, iRow) = "" : Next
        gArrMarriage(0, iRow) = Me.TextBoxMarriageID.Text
        'Sort out husband and wife
        If UCase(Me.ComboBoxSex.Text) = "M" Then
            gArrMarriage(1, iRow) = iSpouse
            gArrMarriage(2, iRow) = gArrPerson(0, piRowSpouse)
        Else
            gArrMarriage(1, iRow) = gArrPerson(0, piRowSpouse)
            gArrMarriage(2, iRow) = iSpouse
        End If
        gArrMarriage(3, iRow) = Me.TextBoxMarriageStart.Text
        gArrMarriage(4, iRow) = Me.TextBoxMarriageEnd.Text
        gArrMarriage(5, iRow) = Me.TextBoxMarriageNotes.Text
        SaveMarriageXML() 'Save marriage to XML
        ' Both change flags are cleared once the marriage has been written.
        gbChanged = False : gbSourceChanged = False
    End Sub

    Private Sub EnableBoxes()
        ' The new-person fields are only editable while CheckBox1 is ticked, and the ID boxes are
        ' always locked.
        Me.TextBoxForename.Enabled = Me.CheckBox1.Checked
        Me.TextBoxSurname.Enabled = Me.CheckBox1.Checked
        Me.TextBoxOtherSurname.Enabled = Me.CheckBox1.Checked
        Me.TextBoxDOB.Enabled = Me.CheckBox1.Checked
        Me.TextBoxDOD.Enabled = Me.CheckBox1.Checked
        Me.ComboBoxSex.Enabled = Me.CheckBox1.Checked
        Me.TextBoxNewID.Enabled = False
        Me.ComboBoxSpouseID.Enabled = Me.CheckBox2.Checked
        Me.TextBoxSpouseID.Enabled = False
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Setting Checked to the value it already has raises no CheckedChanged event, so the two
        ' handlers stop after one round. EnableBoxes runs from here only, but any change to
        ' CheckBox2 also flips CheckBox1, so it still runs.
        Me.CheckBox2.Checked = Not Me.CheckBox1.Checked
        EnableBoxes()
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        Me.CheckBox1.Checked = Not Me.CheckBox2.Checked
    End Sub
End Class
