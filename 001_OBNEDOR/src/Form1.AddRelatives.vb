' Handles the main form's buttons that add relatives (sibling, father, mother, child, spouse,
' other associate) and open views of marriages, associations and ascendants. Each add handler runs
' a fixed sequence of gates: it stops while gbChanged or gbSourceChanged is set, often requires a
' surname, and applies the licence check. It then calls CloseForm and shows a fresh dialog
' modally, prefilled from the current person's gArrPerson row and the spouse grid. Every new ID is
' one more than GetMaxPerson(0), and the viewers reach gArrMarriage and gArrOther rows through the
' value in grid column 6. Option Compare Text makes the string comparisons here case-insensitive,
' so "m" matches "M".
Option Compare Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the add-person dialog in sibling mode, so the new person shares the current person's
    ''' parents and surname.
    ''' </summary>
    Private Sub btnSibling_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSibling.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            ' Under Option Compare Text a surname equal to SURNAME in any letter case is refused,
            ' as is an empty one.
            If TextBoxSurname.Text = "" Or TextBoxSurname.Text = SURNAME Then
                MsgBox("Please show a family name before continuing.", , "OBNEDOR")
                Exit Sub
            End If

            ' For an unlicensed copy, the number checked is the upper bound of gArrPerson's second
            ' dimension. A bound of 9 shows sNOTLICENSED and then carries on. A bound of 10 or
            ' more shows the upgrade text and stops.
            If gbLicensed = False Then
                If gArrPerson.GetUpperBound(1) < 10 Then
                    MsgBox(sNOTLICENSED, MsgBoxStyle.Information, "OBNEDOR")
                Else
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & _
                        "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
                        "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            CloseForm("fclsChildAddPerson")

            ' A new instance is built on every click, so values prefilled for an earlier opening
            ' never carry over.
            Dim fAddChild As New fclsChildAddPerson
            With fAddChild
                .Text = "Adding a Sibling"
                ' The proposed ID is one above what GetMaxPerson(0) returns, so a result of 41
                ' gives 42.
                .TextBoxNewID.Text = CStr(GetMaxPerson(0) + 1)
                ' The row boxes only decide whether a parent exists. The IDs themselves are copied
                ' from columns 10 and 11 of the current person's row, for father and mother.
                If Len(TextBoxFatherRow.Text) <> 0 Then
                    .TextBoxFatherID.Text = gArrPerson(10, GetInteger(TextBoxCurrentRow.Text))
                End If
                If Len(TextBoxMotherRow.Text) <> 0 Then
                    .TextBoxMotherID.Text = gArrPerson(11, GetInteger(TextBoxCurrentRow.Text))
                End If
                ' The no-parent notice shows only when both the father row box and the mother row
                ' box are empty.
                If Len(TextBoxFatherRow.Text) = 0 And Len(TextBoxMotherRow.Text) = 0 Then
                    .lblNoParent.Visible = True
                Else
                    .lblNoParent.Visible = False
                End If
                ' pstrOpenArgs tells the shared dialog which relationship it is adding. The values
                ' used in this file are "sibling", "father", "mother" and "child".
                .pstrOpenArgs = "sibling"
                .TextBoxSurname.Text = TextBoxSurname.Text
                ' The dialog opens 50 pixels below and right of this form. A form at Top 100, Left
                ' 200 puts the dialog at 150 and 250.
                .Top = Me.Top + 50
                .Left = Me.Left + 50
                ' ShowDialog is modal, so the lines below run only after the user closes the
                ' dialog.
                .ShowDialog()
                ' Maps the parent IDs left in the dialog's text boxes back to person rows. Only a
                ' row above 0 counts as found, and MakeComboItem builds the item selected in the
                ' matching combo.
                Dim iRow As Integer = GetPersonRowFromID(.TextBoxFatherID.Text)
                If iRow > 0 Then .ComboBoxFatherID.SelectedItem = MakeComboItem(iRow)
                iRow = 0
                iRow = GetPersonRowFromID(.TextBoxMotherID.Text)
                If iRow > 0 Then .ComboBoxMotherID.SelectedItem = MakeComboItem(iRow)
            End With

        Catch ex As Exception
            ' Any exception in the handler is shown through the VB Err object's description, and
            ' the handler ends with no further steps.
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
    ''' <summary>
    ''' Opens the add-person dialog in father mode, so the new person becomes the current person's
    ''' father.
    ''' </summary>
    Private Sub btnFather_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFather.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If TextBoxSurname.Text = "" Or TextBoxSurname.Text = SURNAME Then
                MsgBox("Please show a family name before continuing.", , "OBNEDOR")
                Exit Sub
            End If

            If gbLicensed = False Then
                If gArrPerson.GetUpperBound(1) < 10 Then
                    MsgBox(sNOTLICENSED, MsgBoxStyle.Information, "OBNEDOR")
                Else
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & _
                        "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
                        "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            ' A non-empty father row means a father is already linked, so adding another is
            ' refused.
            If TextBoxFatherRow.Text <> "" Then
                MsgBox("This person already has a father.", MsgBoxStyle.Exclamation, "OBNEDOR")
                Exit Sub
            End If
            CloseForm("fclsChildAddPerson")

            Dim fAddChild As New fclsChildAddPerson
            With fAddChild
                .Text = "Adding Father"
                ' The parent pickers and their labels are hidden because the person being added is
                ' the parent, not someone's child.
                .ComboBoxFatherID.Visible = False
                .ComboBoxMotherID.Visible = False
                .TextBoxFatherID.Visible = False
                .TextBoxMotherID.Visible = False
                .lblPresumed.Visible = False
                .Label5.Visible = False
                .Label9.Visible = False
                ' CInt throws on empty or non-numeric text, which ends in the Catch block. The
                ' dialog uses this row to attach the new father to the focal person.
                .piRowFocalPerson = CInt(TextBoxCurrentRow.Text)
                .pstrOpenArgs = "father"
                .TextBoxNewID.Text = CStr(GetMaxPerson(0) + 1)
                .ComboBoxSex.Text = "M"
                ' The surname is taken from column 2 of the current row rather than from the
                ' surname box. Column 2 is the column SeeMarriage places after column 4 in a
                ' display name.
                .TextBoxSurname.Text = gArrPerson(2, GetInteger(TextBoxCurrentRow.Text))

                ' lblNoParent is reused with new text. Here it warns against duplicating a father
                ' who already has an ID.
                .lblNoParent.Text = "Use this form if the father is not already in the system. " & vbCrLf & _
                    "If the father already has an ID, you should close this form and change father to that ID."
                .lblNoParent.Visible = True
                .Top = Me.Top + 50
                .Left = Me.Left + 50

                .ShowDialog()
            End With

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
    ''' <summary>
    ''' Mother mode mirrors father mode, except there is no surname check and no surname is
    ''' prefilled. Only the sex is preset, to "F".
    ''' </summary>
    Private Sub btnMother_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMother.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If gbLicensed = False Then
                If gArrPerson.GetUpperBound(1) < 10 Then
                    MsgBox(sNOTLICENSED, MsgBoxStyle.Information, "OBNEDOR")
                Else
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & _
                        "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
                        "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If
            ' A non-empty mother row means a mother is already linked, so the handler stops.
            If TextBoxMotherRow.Text <> "" Then
                MsgBox("This person already has a mother.", MsgBoxStyle.Exclamation, "OBNEDOR")
                Exit Sub
            End If

            CloseForm("fclsChildAddPerson")

            Dim fAddChild As New fclsChildAddPerson
            With fAddChild
                .Text = "Adding Mother"
                .piRowFocalPerson = CInt(TextBoxCurrentRow.Text)
                .pstrOpenArgs = "mother"
                .ComboBoxFatherID.Visible = False
                .ComboBoxMotherID.Visible = False
                .TextBoxFatherID.Visible = False
                .TextBoxMotherID.Visible = False
                .lblPresumed.Visible = False
                .Label5.Visible = False
                .Label9.Visible = False
                .TextBoxNewID.Text = CStr(GetMaxPerson(0) + 1)
                .ComboBoxSex.Text = "F"
                .lblNoParent.Text = "Use this form if the mother is not already in the system. " & vbCrLf & _
                    "If the mother already has an ID, you should close this form and change mother to that ID."
                .lblNoParent.Visible = True
                .Top = Me.Top + 50
                .Left = Me.Left + 50

                .ShowDialog()
            End With
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the add-person dialog in child mode. The focal person becomes one parent, and the
    ''' first listed spouse is offered as the other.
    ''' </summary>
    Private Sub btnChild_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChild.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If TextBoxSurname.Text = "" Or TextBoxSurname.Text = SURNAME Then
                MsgBox("Please show a family name before continuing.", , "OBNEDOR")
                Exit Sub
            End If
            If gbLicensed = False Then
                If gArrPerson.GetUpperBound(1) < 10 Then
                    MsgBox(sNOTLICENSED, MsgBoxStyle.Information, "OBNEDOR")
                Else
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & _
                        "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
                        "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            ' The focal person's sex decides which parent slot they fill, so "U" (or "u", as
            ' comparison ignores case) blocks the action.
            If ComboBoxSex.Text = "U" Then
                MsgBox("Please establish the sex of this person before adding a child.")
                Exit Sub
            End If

            CloseForm("fclsChildAddPerson")

            Dim fAddChild As New fclsChildAddPerson
            ' iRow first holds the focal person's row and is reused after the dialog closes for
            ' the parent lookups.
            Dim iRow As Integer = GetInteger(TextBoxCurrentRow.Text)
            With fAddChild
                .Text = "Adding a Child"
                .pstrOpenArgs = "child"
                .TextBoxNewID.Text = CStr(GetMaxPerson(0) + 1)

                ' With focal ID 7 and first spouse grid row cell 1 holding 12, a male gets father
                ' 7 and mother 12, with mother marked as presumed. Any sex other than M or U takes
                ' the else branch and fills mother instead.
                If ComboBoxSex.Text = "M" Then
                    .TextBoxFatherID.Text = gArrPerson(0, iRow)
                    .TextBoxSurname.Text = TextBoxSurname.Text

                    If DataGridViewSpouse.Rows.Count > 0 Then
                        .TextBoxMotherID.Text = DataGridViewSpouse.Rows(0).Cells(1).Value
                        ' lblPresumed is moved to sit 3 pixels below the top of whichever ID box
                        ' it qualifies, so one label serves both cases.
                        .lblPresumed.Top = .TextBoxMotherID.Top + 3
                        .lblPresumed.Visible = True
                    End If
                Else
                    ' In this branch the surname box is not prefilled. Only the male branch copies
                    ' the focal surname to the child.
                    .TextBoxMotherID.Text = gArrPerson(0, iRow)
                    If DataGridViewSpouse.Rows.Count > 0 Then
                        .TextBoxFatherID.Text = DataGridViewSpouse.Rows(0).Cells(1).Value
                        .lblPresumed.Top = .TextBoxFatherID.Top + 3
                        .lblPresumed.Visible = True
                    End If
                End If
                .Top = Me.Top + 50
                .Left = Me.Left + 50
                .ShowDialog()

                ' Same lookup as in the sibling handler: parent IDs left in the dialog are turned
                ' back into rows and selected in the combos.
                iRow = 0
                iRow = GetPersonRowFromID(.TextBoxFatherID.Text)
                If iRow > 0 Then .ComboBoxFatherID.SelectedItem = MakeComboItem(iRow)
                iRow = 0
                iRow = GetPersonRowFromID(.TextBoxMotherID.Text)
                If iRow > 0 Then .ComboBoxMotherID.SelectedItem = MakeComboItem(iRow)
            End With
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the add-marriage dialog for a new spouse. It is prefilled with the focal person's
    ''' details and a fresh ID the user cannot edit.
    ''' </summary>
    Private Sub btnSpouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSpouse.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If gbLicensed = False Then
                If gArrPerson.GetUpperBound(1) < 10 Then
                    MsgBox(sNOTLICENSED, MsgBoxStyle.Information, "OBNEDOR")
                Else
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & _
                        "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
                        "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            CloseForm("fclsChildMarriage")

            Dim fSpouse As New fclsChildAddMarriage
            With fSpouse
                .TextBoxNewID.Text = CStr(GetMaxPerson(0) + 1)
                .TextBoxNewID.Enabled = False
                'always default the spouse to the OPPOSITE sex. User can change it of course.
                If UCase$(ComboBoxSex.Text) = "M" Then
                    .ComboBoxSex.Text = "F"
                Else
                    .ComboBoxSex.Text = "M"
                End If
                ' The focal person's forename, surname and sex go into the Spouse-named fields.
                ' piRowSpouse hands the dialog the focal row.
                .TextBoxForenameSpouse.Text = TextBoxForename.Text
                .TextBoxSurnameSpouse.Text = TextBoxSurname.Text
                .ComboBoxSexSpouse.Text = ComboBoxSex.Text
                .piRowSpouse = CInt(TextBoxCurrentRow.Text)
                'present the spouse dialog with the focal person's DOB and DOD. User can totally change it
                .TextBoxFocalDOB.Text = TextBoxDOB.Text
                .TextBoxFocalDOD.Text = TextBoxDOD.Text
                .Top = Me.Top + 50
                .Left = Me.Left + 50
                .ShowDialog()
            End With
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
    ''' <summary>
    ''' Shows one marriage from gArrMarriage, where intRow is a row index into that array, not a
    ''' person ID.
    ''' </summary>
    Private Sub SeeMarriage(ByVal intRow As Integer)
        Try
            Dim iRowMale As Integer = 0
            Dim iRowFemale As Integer = 0

            CloseForm("fclsChildMarriage")
            Dim fMarriage As New fclsChildMarriage
            ' Columns 1 and 2 of the marriage row hold the two person IDs. Each is resolved to a
            ' person row, and a label is built from that row's columns 4 and 2.
            iRowMale = GetPersonRowFromID(gArrMarriage(1, intRow))
            iRowFemale = GetPersonRowFromID(gArrMarriage(2, intRow))
            With fMarriage
                .TextBoxMarriageRow.Text = CStr(intRow)
                .lblMale.Text = gArrPerson(4, iRowMale) & " " & gArrPerson(2, iRowMale)
                .lblFemale.Text = gArrPerson(4, iRowFemale) & " " & gArrPerson(2, iRowFemale)
                ' The remaining columns map as 0 ID, 3 date, 4 end, 5 notes and 6 last modified.
                .TextBoxMarriageID.Text = gArrMarriage(0, intRow)
                .TextBoxMarriageDate.Text = gArrMarriage(3, intRow)
                .TextBoxMarriageEnd.Text = gArrMarriage(4, intRow)
                .TextBoxMarriageNotes.Text = gArrMarriage(5, intRow)
                .TextBoxLastModified.Text = gArrMarriage(6, intRow)
                .Top = Me.Top + 50
                .Left = Me.Left + 50
                .ShowDialog()
            End With
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Lists or opens the focal person's marriages, using column 6 of the spouse grid as the
    ''' gArrMarriage row.
    ''' </summary>
    Private Sub btnSeeMarriage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSeeMarriage.Click
        Try

            ' Only gbChanged is tested here, unlike the add handlers, which also test
            ' gbSourceChanged.
            If gbChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            Dim iRow As Integer
            Dim iRowCount As Integer = Me.DataGridViewSpouse.Rows.Count

            ' An empty spouse grid does nothing.
            If iRowCount > 0 Then
                'number of marriages is > 1; user should select a marriage from a list.
                If iRowCount > 1 Then
                    CloseForm("fSeeReorderRelationship")
                    Dim fSeeReorder As New fSeeReorderRelationship
                    With fSeeReorder
                        .Text = "See Marriages or Re-Order Spouses"

                        ' TextBoxArray tells the shared reorder dialog which array its rows refer
                        ' to. ListBox2 holds the column 6 values parallel to ListBox1's display
                        ' names, so item k of one matches item k of the other.
                        .TextBoxArray.Text = "Marriage"
                        Dim i As Integer
                        ' Grid rows are zero-based, hence i - 1. With three rows, rows 0, 1 and 2
                        ' are read.
                        For i = 1 To iRowCount
                            .ListBox1.Items.Add(DataGridViewSpouse.Rows(i - 1).Cells(2).Value & " " & DataGridViewSpouse.Rows(i - 1).Cells(3).Value)
                            .ListBox2.Items.Add(Me.DataGridViewSpouse.Rows(i - 1).Cells(6).Value)
                        Next
                        .Top = Me.Top + 50
                        .Left = Me.Left + 50
                        .ShowDialog()
                    End With
                Else
                    ' With a single marriage, its column 6 value from the current grid row goes
                    ' straight to SeeMarriage, skipping the list.
                    iRow = GetInteger(Me.DataGridViewSpouse.Rows(Me.DataGridViewSpouse.CurrentCell.RowIndex).Cells(6).Value)
                    SeeMarriage(iRow)
                End If
            End If


        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Shows one association from gArrOther by array row index, in the same way SeeMarriage shows a
    ''' marriage.
    ''' </summary>
    Private Sub SeeOther(ByVal intRow As Integer)
        Try
            Dim iRowMale As Integer = 0
            Dim iRowFemale As Integer = 0

            CloseForm("fclsChildOther")
            Dim fOther As New fclsChildOther
            ' Columns 1 and 2 of the association row hold the two party IDs. They feed lblPartyA
            ' and lblPartyB in that order.
            iRowMale = GetPersonRowFromID(gArrOther(1, intRow))
            iRowFemale = GetPersonRowFromID(gArrOther(2, intRow))

            With fOther
                .TextBoxOtherRow.Text = CStr(intRow)
                .TextBoxOtherID.Text = gArrOther(0, intRow)
                .lblPartyA.Text = gArrPerson(4, iRowMale) & " " & gArrPerson(2, iRowMale)
                .lblPartyB.Text = gArrPerson(4, iRowFemale) & " " & gArrPerson(2, iRowFemale)
                ' Columns 5 and 6 hold the two sides' notes and column 7 the last-modified value.
                ' Columns 3 and 4 are not read here.
                .TextBoxOtherLeftNotes.Text = gArrOther(5, intRow)
                .TextBoxOtherRightNotes.Text = gArrOther(6, intRow)
                .TextBoxLastModified.Text = gArrOther(7, intRow)
                .Top = Me.Top + 50
                .Left = Me.Left + 50
                .ShowDialog()
            End With

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same flow as btnSeeMarriage_Click, but over DataGridViewOther and gArrOther,
    ''' tagging the list dialog with "Other".
    ''' </summary>
    Private Sub btnSeeOther_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSeeOther.Click
        Try

            If gbChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            Dim iRow As Integer = 0
            If gbChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            ' No rows does nothing, more than one opens the reorder list, and exactly one opens
            ' SeeOther directly.
            Dim iRowCount As Integer = Me.DataGridViewOther.Rows.Count
            If iRowCount > 0 Then
                If iRowCount > 1 Then
                    CloseForm("fSeeReorderRelationship")
                    Dim fSeeReorder As New fSeeReorderRelationship
                    With fSeeReorder
                        .Text = "See Associations or Re-Order Associates"
                        .TextBoxArray.Text = "Other"
                        Dim i As Integer
                        For i = 1 To iRowCount
                            .ListBox1.Items.Add(DataGridViewOther.Rows(i - 1).Cells(2).Value & " " & DataGridViewOther.Rows(i - 1).Cells(3).Value)
                            .ListBox2.Items.Add(Me.DataGridViewOther.Rows(i - 1).Cells(6).Value)
                        Next
                        .Top = Me.Top + 50
                        .Left = Me.Left + 50
                        .ShowDialog()
                    End With
                Else
                    ' Column 6 of the association grid is the gArrOther row index that SeeOther
                    ' expects.
                    iRow = GetInteger(Me.DataGridViewOther.Rows(Me.DataGridViewOther.CurrentCell.RowIndex).Cells(6).Value)
                    SeeOther(iRow)
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the ascendants view. It is shown modeless and centred on screen, unlike the other
    ''' dialogs, which are modal and offset from this form.
    ''' </summary>
    Private Sub seeAscendantsForm(ByVal iRow As Integer)
        Try
            If gbChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            ' Both variants are passed to CloseForm, whichever one will be opened.
            CloseForm("fAscendants")
            CloseForm("fAscendantsAltFamily")

            Dim frmAscendants As Form

            ' An upper bound above 0 in gArrPersonAltFamily's second dimension selects the
            ' alternate-family variant. Otherwise the standard form is used.
            If gArrPersonAltFamily.GetUpperBound(1) > 0 Then
                frmAscendants = New fAscendantsAltFamily
            Else
                frmAscendants = New fAscendants
            End If

            frmAscendants.StartPosition = FormStartPosition.CenterScreen
            frmAscendants.Show()
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
    ''' <summary>
    ''' Hides the notes indicator, then opens the ascendants view for giFocalRow once no unsaved
    ''' changes remain.
    ''' </summary>
    Private Sub btnAscendants_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAscendants.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            lblHasNotes.Visible = False
            seeAscendantsForm(giFocalRow)
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the add-associate dialog for a non-family link, prefilled like the spouse dialog but
    ''' with Focal-named fields.
    ''' </summary>
    Private Sub btnOther_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOther.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If gbLicensed = False Then
                If gArrPerson.GetUpperBound(1) < 10 Then
                    MsgBox(sNOTLICENSED, MsgBoxStyle.Information, "OBNEDOR")
                Else
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & _
                        "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
                        "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            CloseForm("fclsChildOther")
            Dim fOther As New fclsChildAddOther
            With fOther
                ' The new associate's ID is one above GetMaxPerson(0) and cannot be edited.
                .TextBoxNewID.Text = CStr(GetMaxPerson(0) + 1)
                .TextBoxNewID.Enabled = False
                .TextBoxForenameFocal.Text = TextBoxForename.Text
                .TextBoxSurnameFocal.Text = TextBoxSurname.Text
                .ComboBoxSexFocal.Text = ComboBoxSex.Text
                ' CInt fails on an empty current row, which ends in the Catch message. piRowOther
                ' tells the dialog which person the new association belongs to.
                .piRowOther = CInt(TextBoxCurrentRow.Text)
                .TextBoxFocalDOB.Text = TextBoxDOB.Text
                .TextBoxFocalDOD.Text = TextBoxDOD.Text
                .Top = Me.Top + 50
                .Left = Me.Left + 50
                .ShowDialog()
            End With

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

End Class
