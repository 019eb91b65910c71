''' <summary>
''' Dialog that adds a person and links them to an existing person, stored as rows in the shared
''' global arrays gArrPerson and gArrOther and written out through SavePersonXML and SaveOtherXML.
''' On load, three drop-downs are filled from gArrPerson, and the two check boxes switch the form
''' between entering a new person and picking an existing one. Save validates the input, appends a
''' person row only when no existing person ID is set, then always calls UpdateOtherFile to append
''' the link record. Save-without-relating appends only the person row. Both save buttons then call
''' Form1.DoubleClickPerson for the row in piRowOther, refresh the count label and close.
''' </summary>
Public Class fclsChildAddOther
    ''' <summary>
    ''' Column index in gArrPerson of the person the new link attaches to. It is never assigned in
    ''' this class, so whatever code opens the form must set it before either save button is used.
    ''' </summary>
    Public piRowOther As Integer

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        'Save this person as the new spouse
        Try
            'Check both boxes for input
            If Not CheckBox1.Checked And Not CheckBox2.Checked Then
                MsgBox("Please choose either a new person or an existing one.", MsgBoxStyle.Information, "OBNEDOR")
                Exit Sub
            End If
            If CheckBox1.Checked Then
                If Len(TextBoxForename.Text) = 0 Or Len(TextBoxSurname.Text) = 0 Then
                    MsgBox("Please show at least one given name and one family name.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If
            End If
            If CheckBox2.Checked Then
                If Len(TextBoxOtherPersonID.Text) = 0 Then
                    MsgBox("Please choose an existing person.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If
            End If
            ' An empty existing-person ID is what decides whether a new person row is created, not
            ' CheckBox1 itself.
            If TextBoxOtherPersonID.Text = "" Then
                If Len(TextBoxForename.Text) = 0 Or Len(TextBoxSurname.Text) = 0 Then
                    MsgBox("Please show at least one forename and one surname.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                ElseIf ComboBoxSex.Text = "M" Or ComboBoxSex.Text = "F" Or ComboBoxSex.Text = "U" Or CheckBox2.Checked = True Then
                    ' Each person is one column of gArrPerson, and the first index picks the
                    ' field. ReDim Preserve can only grow the last dimension, so the new person is
                    ' appended as column UBound+1 with 19 fields (0 to 18), all blanked first. For
                    ' example, with an upper bound of 10 the new person becomes column 11.
                    Dim i As Integer = gArrPerson.GetUpperBound(1) + 1
                    ReDim Preserve gArrPerson(18, i)
                    For j = 0 To 18
                        gArrPerson(j, i) = ""
                    Next j
                    gArrPerson(0, i) = Trim(TextBoxNewID.Text)
                    gArrPerson(2, i) = Trim(TextBoxSurname.Text)       'Surname
                    gArrPerson(3, i) = Trim(TextBoxOtherSurname.Text)  'OtherSurname
                    gArrPerson(4, i) = Trim(TextBoxForename.Text)      'Forenames
                    gArrPerson(6, i) = UCase(ComboBoxSex.Text)        'Sex
                    gArrPerson(7, i) = Trim(TextBoxDOB.Text)        'DOB
                    gArrPerson(9, i) = Trim(TextBoxDOD.Text)        'DOD
                    gArrPerson(10, i) = Trim(TextBoxFatherID.Text)   'FatherID
                    gArrPerson(11, i) = Trim(TextBoxMotherID.Text)   'MotherID
                    'write to XML file
                    SavePersonXML()
                    'Update Other.xml object
                    If CheckBox1.Checked Then
                        ' CInt throws if the typed new ID is not numeric; the Catch below then
                        ' shows the error, after the person row has already been saved.
                        UpdateOtherFile(CInt(TextBoxNewID.Text))
                    Else
                        UpdateOtherFile(GetInteger(TextBoxOtherPersonID.Text))
                    End If
                Else
                    'no sex selected
                    MsgBox("Please indicate the sex of this new person.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If
            Else
                'save Other.xml object for existing individual
                UpdateOtherFile(CInt(TextBoxOtherPersonID.Text))
            End If
            'redraw whole form
            Form1.DoubleClickPerson(piRowOther, 0)
            ' The label uses the upper bounds as counts. The loading loops skip index 0, so an
            ' upper bound of 11 is shown as "11 individuals".
            Form1.lblHowMany.Text = CStr(gArrPerson.GetUpperBound(1)) & " individuals, " & CStr(gArrMarriage.GetUpperBound(1)) & " marriages"
            Me.Close()
        Catch ex As Exception
            ' The legacy Err object reflects the caught exception, so its description is what the
            ' user sees.
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one link record to gArrOther that pairs iSpouse with the person in column
    ''' piRowOther, then writes it out with SaveOtherXML.
    ''' </summary>
    Private Sub UpdateOtherFile(ByVal iSpouse As Integer)
        'increment the new ID
        TextBoxOtherID.Text = CStr(GetMaxOther(0) + 1)
        'increment GEDCOM array by one record and write to file
        Dim x As Integer = gArrOther.GetUpperBound(1) + 1
        ' As with gArrPerson, only the last dimension can grow, so the link is added as a new
        ' column; fields 0 to 6 are blanked before being filled.
        ReDim Preserve gArrOther(7, x)
        For j = 0 To 6
            gArrOther(j, x) = ""
        Next j
        gArrOther(0, x) = TextBoxOtherID.Text  'Id
        ' The sex in the combo box decides the husband and wife slots. With "M", iSpouse goes into
        ' field 1 and the piRowOther person into field 2. Any other value, including "F", "U" or
        ' blank, swaps them.
        If UCase(ComboBoxSex.Text) = "M" Then
            gArrOther(1, x) = CStr(iSpouse)  'HusbID
            gArrOther(2, x) = gArrPerson(0, piRowOther) 'WifeID
        Else
            gArrOther(1, x) = gArrPerson(0, piRowOther) 'HusbID
            gArrOther(2, x) = CStr(iSpouse)  'WifeID
        End If
        gArrOther(5, x) = Trim(TextBoxLeftNotes.Text) 'LeftNotes
        gArrOther(6, x) = Trim(TextBoxRightNotes.Text)  'RightNotes
        SaveOtherXML()
        'reset form flags
        gbChanged = False
        gbSourceChanged = False
    End Sub


    Private Sub btnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        'End without changes
        Me.Close()
    End Sub

    Private Sub ComboBoxOtherID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxOtherID.SelectedIndexChanged
        ' Each item ends in "   ID=" followed by the person ID, as built in the Load handler.
        ' InStr gives the 1-based position of "I", and adding 3 points just past "=". For example,
        ' with "Smith, Ann 1900-1950   ID=42", Mid$ returns "42". The text box is then locked so
        ' the ID cannot be edited by hand.
        Dim i As Integer = InStr(ComboBoxOtherID.SelectedItem, "ID=") + 3
        TextBoxOtherPersonID.Text = Mid$(ComboBoxOtherID.SelectedItem, i)
        TextBoxOtherPersonID.Enabled = False
    End Sub

    Private Sub ComboBoxFatherID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxFatherID.SelectedIndexChanged
        Dim i As Integer = InStr(ComboBoxFatherID.SelectedItem, "ID=") + 3
        TextBoxFatherID.Text = Mid$(ComboBoxFatherID.SelectedItem, i)
        TextBoxFatherID.Enabled = False
    End Sub

    Private Sub ComboBoxMotherID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxMotherID.SelectedIndexChanged
        Dim i As Integer = InStr(ComboBoxMotherID.SelectedItem, "ID=") + 3
        TextBoxMotherID.Text = Mid$(ComboBoxMotherID.SelectedItem, i)
        TextBoxMotherID.Enabled = False
    End Sub

    ''' <summary>
    ''' Makes the new-person fields editable only when CheckBox1 is ticked, and the existing-person
    ''' picker editable only when CheckBox2 is ticked.
    ''' </summary>
    Private Sub EnableBoxes()
        'disable individual info when selecting from existing
        TextBoxForename.Enabled = CheckBox1.Checked
        TextBoxSurname.Enabled = CheckBox1.Checked
        TextBoxOtherSurname.Enabled = CheckBox1.Checked
        TextBoxDOB.Enabled = CheckBox1.Checked
        TextBoxDOD.Enabled = CheckBox1.Checked
        TextBoxNewID.Enabled = CheckBox1.Checked
        ComboBoxSex.Enabled = CheckBox1.Checked
        ComboBoxFatherID.Enabled = CheckBox1.Checked
        ComboBoxMotherID.Enabled = CheckBox1.Checked
        'disable existing drop down when typing in new info
        ComboBoxOtherID.Enabled = CheckBox2.Checked

        TextBoxOtherPersonID.Enabled = CheckBox2.Checked

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Setting CheckBox2 fires its handler, which sets CheckBox1 to its current value. That
        ' raises no further event, so the pair settles without looping.
        CheckBox2.Checked = Not CheckBox1.Checked
        EnableBoxes()
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        ' This handler does not call EnableBoxes itself; it runs through CheckBox1_CheckedChanged
        ' only when this assignment actually changes CheckBox1.
        CheckBox1.Checked = Not CheckBox2.Checked
    End Sub

    Private Sub fclsChildAddOther_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Sort other person combo boxes
        Dim i As Integer
        ' Index 0 is skipped; each entry ends with "ID=" and the person ID so the selection
        ' handlers can parse it back.
        For i = 1 To gArrPerson.GetUpperBound(1)
            ComboBoxOtherID.Items.Add(gArrPerson(2, i) & ", " & gArrPerson(4, i) & " " & GetYear(gArrPerson(7, i)) & "-" & GetYear(gArrPerson(9, i)) & "   ID=" & gArrPerson(0, i))
        Next i
        For i = 1 To gArrPerson.GetUpperBound(1)
            ' The father list takes only people whose sex field is exactly "M", and the mother
            ' list below only "F"; people marked "U" appear only in the first list.
            If gArrPerson(6, i) = "M" Then
                ComboBoxFatherID.Items.Add(gArrPerson(2, i) & ", " & gArrPerson(4, i) & " " & GetYear(gArrPerson(7, i)) & "-" & GetYear(gArrPerson(9, i)) & "   ID=" & gArrPerson(0, i))
            End If
        Next i
        For i = 1 To gArrPerson.GetUpperBound(1)
            If gArrPerson(6, i) = "F" Then
                ComboBoxMotherID.Items.Add(gArrPerson(2, i) & ", " & gArrPerson(4, i) & " " & GetYear(gArrPerson(7, i)) & "-" & GetYear(gArrPerson(9, i)) & "   ID=" & gArrPerson(0, i))
            End If
        Next i

        'Set radio buttons
        CheckBox1.Checked = False
        CheckBox1.Enabled = True
        ' The form opens in pick-an-existing-person mode.
        CheckBox2.Checked = True
        CheckBox2.Enabled = True

        ' Follows the global topmost setting so the dialog stays visible above the main form when
        ' that setting is on.
        Me.TopMost = gbTopmost
    End Sub

    ''' <summary>
    ''' Adds a new person without creating a link record in gArrOther; it has no Try block, so a
    ''' failure in the save propagates to the caller.
    ''' </summary>
    Private Sub btnSaveWithoutRelating_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveWithoutRelating.Click
        'Save new person only
        'Check both boxes for input
        If CheckBox2.Checked Then
            MsgBox("This only applies to new entries.", MsgBoxStyle.Information, "OBNEDOR")
            Exit Sub
        Else
            If CheckBox1.Checked Then
                If Len(TextBoxForename.Text) = 0 Or Len(TextBoxSurname.Text) = 0 Then
                    MsgBox("Please show at least one given name and one family name.", MsgBoxStyle.OkOnly, "OBNEDOR")
                    Exit Sub
                End If
            End If
            ' Unlike btnSave, there is no existing-ID check here: a sex of "M", "F" or "U" is
            ' required before the row is appended.
            If ComboBoxSex.Text = "M" Or ComboBoxSex.Text = "F" Or ComboBoxSex.Text = "U" Then
                Dim i As Integer = gArrPerson.GetUpperBound(1) + 1
                ReDim Preserve gArrPerson(18, i)
                For j = 0 To 18
                    gArrPerson(j, i) = ""
                Next j
                gArrPerson(0, i) = Trim(TextBoxNewID.Text)
                gArrPerson(2, i) = Trim(TextBoxSurname.Text)       'Surname
                gArrPerson(3, i) = Trim(TextBoxOtherSurname.Text)  'OtherSurname
                gArrPerson(4, i) = Trim(TextBoxForename.Text)      'Forenames
                gArrPerson(6, i) = UCase(ComboBoxSex.Text)        'Sex
                gArrPerson(7, i) = Trim(TextBoxDOB.Text)        'DOB
                gArrPerson(9, i) = Trim(TextBoxDOD.Text)        'DOD
                gArrPerson(10, i) = Trim(TextBoxFatherID.Text)   'FatherID
                gArrPerson(11, i) = Trim(TextBoxMotherID.Text)   'MotherID
                'write to XML file
                SavePersonXML()
            Else
                'no sex selected
                MsgBox("Please indicate the sex of this new person.", MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            End If
        End If
        'redraw whole form
        Form1.DoubleClickPerson(piRowOther, 0)
        Form1.lblHowMany.Text = CStr(gArrPerson.GetUpperBound(1)) & " individuals, " & CStr(gArrMarriage.GetUpperBound(1)) & " marriages"
        Me.Close()
    End Sub
End Class
