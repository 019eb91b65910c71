''' <summary>
''' A form that adds one person row to the shared table gArrPerson, in one of four modes set by the
''' caller. The modes are "father" and "mother", where the new person becomes a parent of the focal
''' row; "other", where the person has no links; and any other value, which is treated as a sibling.
''' On load, the father and mother combo boxes are filled from rows of sex M and F, and choosing an
''' item copies its ID into the matching text box. Save checks the input, appends rows and may
''' append unknown-parent rows and marriage rows to gArrMarriage. It then writes both tables through
''' SaveMarriageXML and SavePersonXML and refreshes Form1. The caller must set pstrOpenArgs and
''' piRowFocalPerson before showing the form.
''' </summary>
Public Class fclsChildAddPerson
    ''' <summary>
    ''' Row index in gArrPerson whose father column (10) or mother column (11) gets the new ID, and
    ''' whose parent IDs feed the optional parents' marriage.
    ''' </summary>
    Public piRowFocalPerson As Integer 'when creating father or mother treat this person as child
    ''' <summary>
    ''' Mode string read by Load, Shown and Save; only "father", "mother" and "other" are tested
    ''' for, and every other value takes the sibling path.
    ''' </summary>
    Public pstrOpenArgs As String

    ''' <summary>
    ''' Nothing is written until both checks pass: forename and surname must be non-empty, and the
    ''' sex text must be M, F or U.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            'check inputs
            If Len(TextBoxForename.Text) = 0 Or Len(TextBoxSurname.Text) = 0 Then
                MsgBox("Please show at least one given name and one family name.", , "OBNEDOR")
                Exit Sub
            End If
            If ComboBoxSex.Text = "M" Or ComboBoxSex.Text = "F" Or ComboBoxSex.Text = "U" Then
            Else
                MsgBox("Please indicate the sex of this new person as M, F or U.", , "OBNEDOR")
                Exit Sub
            End If

            Dim iNewRow As Integer
            ' Rows are the second dimension because ReDim Preserve can resize only the last
            ' dimension, so each new person is one more column index past the current upper bound.
            iNewRow = gArrPerson.GetUpperBound(1) + 1

            ReDim Preserve gArrPerson(18, iNewRow)

            Dim iID As Integer
            ' The unknown parents are numbered from this parsed ID, so typing 120 gives the
            ' placeholder father ID 121 and the placeholder mother ID 122.
            iID = GetInteger(TextBoxNewID.Text)

            Dim iCol As Integer
            iCol = 0
            ' Fill all 19 columns (0 to 18) with empty strings so fields not set below, such as 8
            ' and 16 to 18, are "" rather than Nothing.
            Do
                gArrPerson(iCol, iNewRow) = ""
                iCol = iCol + 1
            Loop Until iCol > 18
            gArrPerson(0, iNewRow) = Trim(TextBoxNewID.Text)
            gArrPerson(1, iNewRow) = "Show"
            gArrPerson(2, iNewRow) = Trim(TextBoxSurname.Text)
            gArrPerson(3, iNewRow) = Trim(TextBoxOtherSurname.Text)
            gArrPerson(4, iNewRow) = Trim(TextBoxForename.Text)
            gArrPerson(5, iNewRow) = Trim(TextBoxWhereBorn.Text)
            gArrPerson(6, iNewRow) = UCase(ComboBoxSex.Text)
            gArrPerson(7, iNewRow) = Trim(TextBoxDOB.Text)
            gArrPerson(9, iNewRow) = Trim(TextBoxDOD.Text)
            gArrPerson(10, iNewRow) = Trim(TextBoxFatherID.Text)
            gArrPerson(11, iNewRow) = Trim(TextBoxMotherID.Text)
            gArrPerson(12, iNewRow) = Trim(TextBoxWhereDied.Text)
            gArrPerson(13, iNewRow) = Trim(TextBoxBriefNote.Text)
            gArrPerson(14, iNewRow) = Trim(TextBoxNotes.Text)
            gArrPerson(15, iNewRow) = Trim(TextBoxPrivateNotes.Text)

            'if this is a new father or mother we must set that field in the focal person
            If pstrOpenArgs = "father" Then
                ' Link the focal row to the new person by writing the new ID into its father or
                ' mother column.
                gArrPerson(10, piRowFocalPerson) = TextBoxNewID.Text
            End If
            If pstrOpenArgs = "mother" Then
                gArrPerson(11, piRowFocalPerson) = TextBoxNewID.Text
            End If

            'if this is not a sibling, treat this differently to avoid creating unwanted parents
            If TextBoxFatherID.TextLength = 0 And TextBoxMotherID.TextLength = 0 Then
                If pstrOpenArgs = "father" Or pstrOpenArgs = "mother" Or pstrOpenArgs = "other" Then
                Else
                    'if both parents are unknown we must create unknown parents
                    'make new person unknown father
                    Dim iUnknownCount As Integer
                    For iCol = 0 To gArrPerson.GetUpperBound(1)
                        If InStr(gArrPerson(4, iCol), "unknown") Then
                            iUnknownCount = iUnknownCount + 1
                        End If
                    Next iCol
                    Dim iPersonRow As Integer
                    ' The unknown father takes the row after the new person and the unknown mother
                    ' the row after that, and the array is grown once for each.
                    iPersonRow = iNewRow + 1

                    ReDim Preserve gArrPerson(18, iPersonRow)
                    iCol = 0
                    Do
                        gArrPerson(iCol, iPersonRow) = ""
                        iCol = iCol + 1
                    Loop Until iCol > 18

                    gArrPerson(0, iPersonRow) = iID + 1
                    gArrPerson(1, iPersonRow) = "Show"
                    gArrPerson(2, iPersonRow) = TextBoxSurname.Text
                    gArrPerson(4, iPersonRow) = "unknown father of " + Trim(TextBoxForename.Text) + " " + Trim(TextBoxSurname.Text) + " and siblings"
                    gArrPerson(6, iPersonRow) = "M"
                    'set the unknown father into the new person
                    gArrPerson(10, iNewRow) = (iID + 1)
                    'set the unknown father into the focal person
                    gArrPerson(10, giFocalRow) = (iID + 1)

                    'make new person unknown mother
                    Dim iPersonRow2 As Integer
                    iPersonRow2 = iNewRow + 2

                    ReDim Preserve gArrPerson(18, iPersonRow2)
                    iCol = 0
                    Do
                        gArrPerson(iCol, iPersonRow2) = ""
                        iCol = iCol + 1
                    Loop Until iCol > 18
                    gArrPerson(0, iPersonRow2) = iID + 2
                    gArrPerson(1, iPersonRow2) = "Show"
                    gArrPerson(2, iPersonRow2) = TextBoxSurname.Text
                    gArrPerson(4, iPersonRow2) = "unknown mother of " + Trim(TextBoxForename.Text) + " " + Trim(TextBoxSurname.Text) + " and siblings"
                    gArrPerson(6, iPersonRow2) = "F"
                    'set the unknown mother into the new person
                    gArrPerson(11, iNewRow) = (iID + 2)
                    'set the unknown mother into the focal person
                    gArrPerson(11, giFocalRow) = (iID + 2)

                    'make new marriage between unknown parents
                    Dim sMarriageID As String
                    ' The new marriage ID is one more than GetMaxMarriage(0); column 1 holds the
                    ' unknown father's ID and column 2 the unknown mother's.
                    sMarriageID = GetMaxMarriage(0) + 1

                    Dim iMarriageRow As Integer
                    iMarriageRow = gArrMarriage.GetUpperBound(1) + 1
                    ReDim Preserve gArrMarriage(7, iMarriageRow)

                    iCol = 0
                    Do
                        gArrMarriage(iCol, iMarriageRow) = ""
                        iCol = iCol + 1
                    Loop Until iCol > 6
                    gArrMarriage(0, iMarriageRow) = sMarriageID
                    gArrMarriage(1, iMarriageRow) = gArrPerson(0, iPersonRow)
                    gArrMarriage(2, iMarriageRow) = gArrPerson(0, iPersonRow2)
                    ' The marriage table is saved here, while the person table is saved once below
                    ' for every path.
                    SaveMarriageXML()

                    Dim sMessage As String
                    sMessage = "When creating this sibling it was necessary to create unknown parents." + vbCrLf + "To help distinguish between unknowns a description was added automatically."
                    MsgBox(sMessage)
                End If
            End If

            SavePersonXML()

            ' Both change flags are cleared after the person save.
            gbChanged = False
            gbSourceChanged = False

            If pstrOpenArgs = "father" Or pstrOpenArgs = "mother" Then
                ' A marriage is offered only when the row giFocalRow has both a father and a
                ' mother after this save; the IDs stored come from piRowFocalPerson.
                If gArrPerson(10, giFocalRow) = "" Or gArrPerson(11, giFocalRow) = "" Then
                Else
                    'ask if a marriage needs to be created
                    Dim rslt As Microsoft.VisualBasic.MsgBoxResult
                    Dim sMsg As String
                    sMsg = "Do you want to show a marriage for the parents of " & Form1.TextBoxName.Text & "?"
                    rslt = MsgBox(sMsg, vbYesNo)
                    If rslt = vbYes Then
                        Dim sMarriageID As String
                        sMarriageID = GetMaxMarriage(0) + 1

                        Dim iMarriageRow As Integer
                        iMarriageRow = gArrMarriage.GetUpperBound(1) + 1

                        ReDim Preserve gArrMarriage(7, iMarriageRow)

                        iCol = 0
                        Do
                            gArrMarriage(iCol, iMarriageRow) = ""
                            iCol = iCol + 1
                        Loop Until iCol > 6
                        gArrMarriage(0, iMarriageRow) = sMarriageID
                        gArrMarriage(1, iMarriageRow) = gArrPerson(10, piRowFocalPerson)
                        gArrMarriage(2, iMarriageRow) = gArrPerson(11, piRowFocalPerson)
                        SaveMarriageXML()
                    End If
                End If
            End If

            ' Redisplay the focal person on the main form. Load reads rows from index 1, so the
            ' upper bounds used in the label match the number of rows from 1 upward.
            Form1.DoubleClickPerson(giFocalRow, 0)
            Form1.lblHowMany.Text = gArrPerson.GetUpperBound(1) & " individuals, " & gArrMarriage.GetUpperBound(1) & " marriages"

            Me.Close()
        Catch ex As Exception
            ' On any exception the message is shown and the form stays open; rows already appended
            ' in memory are not removed.
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        ' Nothing has been written yet, because the arrays change only in Save, so closing is
        ' enough to discard the input.
        Me.Close()
    End Sub

    Private Sub fclsChildAddPerson_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Row 0 is skipped and only rows with sex M are listed; persons with sex U appear in
        ' neither combo box.
        For i = 1 To gArrPerson.GetUpperBound(1)
            If gArrPerson(6, i) = "M" Then
                'add row to fathers combobox
                ComboBoxFatherID.Items.Add(MakeComboItem(i))
            End If
        Next i

        'if the father ID is filled, select the appropriate row
        If Len(TextBoxFatherID.Text) Then
            Dim iFatherRow As Integer
            iFatherRow = GetGeneralRowFromID(gArrPerson, TextBoxFatherID.Text)
            ComboBoxFatherID.Text = MakeComboItem(iFatherRow)
        End If

        ' The same scan as for fathers, keeping rows whose sex is F.
        For i = 1 To gArrPerson.GetUpperBound(1)
            If gArrPerson(6, i) = "F" Then
                'add row to mothers combobox
                ComboBoxMotherID.Items.Add(MakeComboItem(i))
            End If
        Next i

        'if the mother Id is filled, select the appropriate row
        If Len(TextBoxMotherID.Text) Then
            Dim iMotherRow As Integer
            iMotherRow = GetGeneralRowFromID(gArrPerson, TextBoxMotherID.Text)
            ComboBoxMotherID.Text = MakeComboItem(iMotherRow)
        End If

        'next inform the user in the layout if they are creating separate individual (unlinked)
        If pstrOpenArgs = "other" Then
            ' In "other" mode the label explains that the new person will be unlinked.
            lblNoParent.Text = "This person will not be connected to any other and will only be found by searching. It will be possible to make links later if this is your intention."
            lblNoParent.Visible = True
        End If

        ' Whether the form stays on top follows the global setting gbTopMost.
        Me.TopMost = gbTopMost
    End Sub

    Private Sub ComboBoxFatherID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxFatherID.SelectedIndexChanged
        Dim i As Integer
        ' The ID is everything after the first "ID=" in the item, so an item ending "ID=42" gives
        ' "42". The text box is then disabled so the ID is taken from the combo selection.
        i = InStr(ComboBoxFatherID.SelectedItem, "ID=") + 3
        TextBoxFatherID.Text = Mid(ComboBoxFatherID.SelectedItem, i)
        TextBoxFatherID.Enabled = False
    End Sub

    Private Sub ComboBoxMotherID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxMotherID.SelectedIndexChanged
        Dim i As Integer
        ' The same extraction as for the father combo, filling the mother ID text box.
        i = InStr(ComboBoxMotherID.SelectedItem, "ID=") + 3
        TextBoxMotherID.Text = Mid(ComboBoxMotherID.SelectedItem, i)
        TextBoxMotherID.Enabled = False
    End Sub

    Private Sub fclsChildAddPerson_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'put the focus in the name control when called for parents as it is not done automatically
        If pstrOpenArgs = "father" Or pstrOpenArgs = "mother" Then
            TextBoxForename.Focus()
        End If
    End Sub

End Class
