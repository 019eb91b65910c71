' Event handlers for the person browse screen: they refill the edit boxes from the in-memory
' person table gArrPerson, follow relatives clicked in the relationship grids or parent boxes, and
' put the form into an edited state when any field changes. They also show person and source
' pictures and build the list in the find-results window. Every field's TextChanged handler leads
' to GoLive unless mbDoubleClickedPerson is set. GoLive sets gbChanged and lights the save and
' undo buttons, and btnUndo_Click reloads the boxes from the stored row and clears those flags.
' btnFind_Click will not run while gbChanged or gbSourceChanged is set. It gathers matching person
' rows into an array, drops repeats and fills a new fclsChildFind window. Option Compare Text
' makes every string =, Like and InStr default comparison here case-insensitive.
Option Compare Text

Imports System
Imports System.IO
Imports System.Xml.XPath
Imports Microsoft.VisualBasic.ControlChars

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region " *** Browse CLICKS tabs ***"

    ''' <summary>
    ''' Discards edits by reading the row number from TextBoxCurrentRow and copying each gArrPerson
    ''' column for that row back into its box, so the stored array is the source of truth for undo.
    ''' </summary>
    Private Sub btnUndo_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles btnUndo.Click
        Dim iRow As Integer
        Try
            iRow = GetInteger(TextBoxCurrentRow.Text)
            TextBoxSurname.Text = gArrPerson(2, iRow)
            TextBoxOtherSurname.Text = gArrPerson(3, iRow)
            TextBoxXML.Text = gArrPerson(3, iRow)
            TextBoxForename.Text = gArrPerson(4, iRow)
            TextBoxWhereBorn.Text = gArrPerson(5, iRow)
            ComboBoxSex.Text = gArrPerson(6, iRow)
            TextBoxDOB.Text = gArrPerson(7, iRow)
            TextBoxDOD.Text = gArrPerson(9, iRow)
            TextBoxFatherID.Text = gArrPerson(10, iRow)
            TextBoxMotherID.Text = gArrPerson(11, iRow)
            TextBoxWhereDied.Text = gArrPerson(12, iRow)
            TextBoxBriefNote.Text = gArrPerson(13, iRow)
            TextBoxNotes.Text = gArrPerson(14, iRow)
            TextBoxPrivateNotes.Text = gArrPerson(15, iRow)
            TextBoxUUID.Text = gArrPerson(16, iRow)
            TextBoxLastModified.Text = gArrPerson(17, iRow)
            ComboBoxHide.Text = gArrPerson(1, iRow)
            ' These flags must be cleared after the assignments above, because each assignment can
            ' raise a TextChanged handler that calls GoLive, which would set gbChanged back to
            ' True and re-enable the buttons.
            gbChanged = False
            gbSourceChanged = False

            ' The parent ID boxes go back to locked grey and the UUID box is made read-only, so
            ' only deliberate actions elsewhere can change them.
            TextBoxFatherID.ReadOnly = True
            TextBoxFatherID.Enabled = False
            TextBoxFatherID.BackColor = Color.LightGray
            TextBoxMotherID.ReadOnly = True
            TextBoxMotherID.Enabled = False
            TextBoxMotherID.BackColor = Color.LightGray
            TextBoxUUID.ReadOnly = True

            ' Save and undo go back to the unlit system colour, matching the state GoLive
            ' reverses.
            btnSave.Enabled = False
            btnSave.BackColor = SystemColors.Control
            btnUndo.Enabled = False
            btnUndo.BackColor = SystemColors.Control

        Catch Ex As Exception
            ' Any failure, such as a non-numeric row box or a row outside gArrPerson, is reported
            ' with the message of the current error.
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 of each relationship grid holds the person's row index in gArrPerson, which is
    ''' handed to DoubleClickPerson. This grid passes 1 as the second argument, while the children,
    ''' spouse, other and parent handlers pass 0.
    ''' </summary>
    Private Sub DataGridViewSiblings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewSiblings.Click

        'only exists to allow double click

        Dim lCurrentRow As Integer

        Try
            If DataGridViewSiblings.RowCount > 0 Then
                ' An empty grid is skipped by the RowCount test; a missing current cell would
                ' throw and end in the message below.
                lCurrentRow = GetInteger(DataGridViewSiblings.Rows(DataGridViewSiblings.CurrentCell.RowIndex).Cells(0).Value)
                DoubleClickPerson(lCurrentRow, 1)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as the siblings grid, but a failure here shows a fixed text instead of the
    ''' error description.
    ''' </summary>
    Private Sub DataGridViewChildren_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridViewChildren.Click
        Dim lCurrentRow As Integer
        Try
            If DataGridViewChildren.RowCount > 0 Then
                lCurrentRow = GetInteger(DataGridViewChildren.Rows(DataGridViewChildren.CurrentCell.RowIndex).Cells(0).Value)
                DoubleClickPerson(lCurrentRow, 0)
            End If
        Catch ex As Exception
            MsgBox("Can't sort. No records")
        End Try

    End Sub

    ''' <summary>
    ''' Follows the clicked spouse row to that person, passing 0 as the second argument.
    ''' </summary>
    Private Sub DataGridViewSpouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewSpouse.Click
        Dim lCurrentRow As Integer
        Try

            If DataGridViewSpouse.RowCount > 0 Then
                lCurrentRow = GetInteger(DataGridViewSpouse.Rows(DataGridViewSpouse.CurrentCell.RowIndex).Cells(0).Value)
                DoubleClickPerson(lCurrentRow, 0)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Follows the clicked row of the other-relations grid in the same way.
    ''' </summary>
    Private Sub DataGridViewOther_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridViewOther.Click
        Dim lCurrentRow As Integer

        Try
            If DataGridViewOther.RowCount > 0 Then
                lCurrentRow = GetInteger(DataGridViewOther.Rows(DataGridViewOther.CurrentCell.RowIndex).Cells(0).Value)
                DoubleClickPerson(lCurrentRow, 0)
            End If
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' The hidden TextBoxFatherRow box holds the father's row in gArrPerson; only a value of 0 or
    ''' more is followed. Focus then moves to the siblings grid in either case.
    ''' </summary>
    Private Sub TextBoxFather_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxFather.Click
        Dim lRow As Integer
        lRow = GetInteger(TextBoxFatherRow.Text)
        If lRow > -1 Then
            DoubleClickPerson(lRow, 0)
        End If
        DataGridViewSiblings.Focus()
    End Sub
    ''' <summary>
    ''' Mirror of the father handler, using the hidden mother row box.
    ''' </summary>
    Private Sub TextBoxMother_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxMother.Click
        Dim lRow As Integer
        lRow = GetInteger(TextBoxMotherRow.Text)
        If lRow > -1 Then
            DoubleClickPerson(lRow, 0)
        End If
        DataGridViewSiblings.Focus()
    End Sub
    ''' <summary>
    ''' Switches the form into the edited state. While Alt is held nothing happens, so text changes
    ''' made with Alt down do not mark the record as changed.
    ''' </summary>
    Private Sub GoLive()

        'made live by text change if required
        Try
            If My.Computer.Keyboard.AltKeyDown Then : Exit Sub : End If
            ' Pending source edits are only warned about, not blocked, so both change flags can be
            ' set at once.
            If gbSourceChanged Then
                MsgBox("Don't forget to save or cancel changes to Links.", , "OBNEDOR")
            End If
            ' CInt throws if the current row box is not numeric, and the error is shown by the
            ' catch below.
            giFocalRow = CInt(TextBoxCurrentRow.Text)
            gbChanged = True
            ' Stamps the record with the current time and editor, giving text such as "yyyy-MM-dd
            ' HH:mm:ss by: " followed by gsMarkBy.
            TextBoxLastModified.Text = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
            btnSave.Enabled = True
            btnSave.BackColor = Color.Lime
            btnUndo.Enabled = True
            btnUndo.BackColor = Color.OrangeRed
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Edited-state switch for the sources grid. The current source row index is kept in a hidden
    ''' box, and a grid with no current row throws and ends in the message below.
    ''' </summary>
    Private Sub GoLiveSource()

        'made live by text change if required
        Try
            TextBoxDataGridViewSourceRow.Text = DataGridViewSource.CurrentRow.Index
            giFocalRow = CInt(TextBoxCurrentRow.Text)
            gbSourceChanged = True
            btnSaveSource.Enabled = True
            btnSaveSource.BackColor = Color.Lime
            btnUndoSource.Enabled = True
            btnUndoSource.BackColor = Color.OrangeRed
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub


    ''' <summary>
    ''' Each field handler returns early while mbDoubleClickedPerson is set, so loading a person
    ''' into the boxes does not count as an edit.
    ''' </summary>
    Private Sub ComboBoxSex_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxSex.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxForename_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxForename.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        ' An empty forename, or text equal to the FORENAME constant (compared case-insensitively),
        ' does not mark the record as changed.
        If TextBoxForename.Text = "" Or TextBoxForename.Text = FORENAME Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxSurname_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxSurname.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        ' Same rule as the forename box, using the SURNAME constant.
        If TextBoxSurname.Text = "" Or TextBoxSurname.Text = SURNAME Then : Exit Sub : End If
        GoLive()

    End Sub

    ''' <summary>
    ''' The remaining field handlers have no text filter, so any change, including clearing the box,
    ''' calls GoLive.
    ''' </summary>
    Private Sub TextBoxOtherSurname_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxOtherSurname.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxWhereBorn_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxWhereBorn.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxWhereDied_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxWhereDied.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub
    Private Sub TextBoxDOB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDOB.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxDOD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxDOD.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxFatherID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxFatherID.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxMotherID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxMotherID.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxBriefNote_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxBriefNote.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxNotes.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    Private Sub TextBoxPrivateNotes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPrivateNotes.TextChanged

        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

    ''' <summary>
    ''' TextBoxXML is also filled from column 3 by btnUndo_Click, so it takes part in the same
    ''' change tracking.
    ''' </summary>
    Private Sub TextBoxXML_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxXML.TextChanged
        'made live by text change if required

        If mbDoubleClickedPerson Then : Exit Sub : End If
        GoLive()

    End Sub

#End Region


#Region " *** Browse people tools *** "

    ''' <summary>
    ''' Shows a person picture stored in the links folder under gsFamilyPath. The previous MyImage
    ''' object is disposed first so its resources are released before a new picture is loaded.
    ''' </summary>
    Private Sub ShowMyImage(ByVal fileToDisplay As String)

        Dim sFolder As String

        Try
            If Not MyImage Is Nothing Then
                MyImage.Dispose()
                MyImage = Nothing
            End If

            sFolder = gsFamilyPath & "links\"

            If My.Computer.FileSystem.FileExists(sFolder & fileToDisplay) Then
                PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
                With PictureBox1
                    ' Reading all the bytes into a MemoryStream means the image does not keep the
                    ' file open, so the file can still be moved or replaced while it is displayed.
                    .Image = Drawing.Image.FromStream(New System.IO.MemoryStream(System.IO.File.ReadAllBytes(sFolder & fileToDisplay)))
                    ' Tag keeps the full path of the shown picture and is emptied when no file
                    ' exists, so other code can tell whether a picture is present.
                    .Tag = sFolder & fileToDisplay
                End With
            Else
                PictureBox1.Image = Nothing
                PictureBox1.Tag = ""
            End If

        Catch ex As Exception
            MsgBox("There is something wrong with the picture: " & fileToDisplay, , "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike ShowMyImage, this takes a full path rather than a name inside the links folder, and
    ''' it toggles lblNoImage to show whether a picture is present.
    ''' </summary>
    Private Sub ShowSourceImage(ByVal fileToDisplay As String)

        Try
            If Not MySourceImage Is Nothing Then
                MySourceImage.Dispose()
                MySourceImage = Nothing
            End If

            If My.Computer.FileSystem.FileExists(fileToDisplay) Then
                PictureBoxSource.SizeMode = PictureBoxSizeMode.Zoom
                With PictureBoxSource
                    Using stream As System.IO.Stream = System.IO.File.OpenRead(fileToDisplay)
                        .Image = Drawing.Image.FromStream(stream)
                    End Using
                    .Tag = fileToDisplay
                End With
                lblNoImage.Visible = False
            Else
                PictureBoxSource.Image = Nothing
                PictureBoxSource.Tag = ""
                lblNoImage.Visible = True
            End If

        Catch ex As Exception
            ' A file that exists but cannot be decoded as an image ends here. The picture and two
            ' button captions are cleared, and the path in btnSeeFile.Tag is handed to the shell
            ' to open in its associated program, with a message if that also fails.
            PictureBoxSource.Image = Nothing
            lblNoImage.Visible = True
            btnSeeFile.Text = ""
            btnSeeOthersLinkedToSource.Text = ""
            Try
                Process.Start(btnSeeFile.Tag)
            Catch ex2 As Exception
                MsgBox("XY cannot display this type of file.", , "OBNEDOR")
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Builds the find-results window. The branch taken depends on sender.ToString matching
    ''' "System.Windows.Forms.Button, Text: " plus a button's caption, so renaming a caption changes
    ''' which branch runs. In the final branch sender.ToString itself is used as a source file name,
    ''' so a caller can pass a plain string as sender.
    ''' </summary>
    Public Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click, btnSeeOthersLinkedToSource.Click
        'called from main menu
        Dim fcResults As fclsChildFind
        Dim sFind As String
        Dim c, r, i, j As Integer
        Dim new_count As Integer
        Dim JustFound As Integer
        Dim NewFind As Boolean
        Dim z As Integer

        ' Blocks any search while person or source edits are unsaved, because opening a found
        ' person would replace the boxes being edited.
        If gbChanged Or gbSourceChanged Then
            MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
            Exit Sub
        End If

        ' Any earlier results window is closed first, so only one is open at a time.
        CloseForm("fclsChildFind")

        Try
            ' btnFind.Tag holding "nowt" acts as an unset marker. The first search stores the
            ' current source row's ID in it, and later searches reuse that ID instead of reading
            ' the grid again.
            If DataGridViewSource.Rows.Count > 0 Then
                If btnFind.Tag = "nowt" Then
                    gstrLastPictureID = DataGridViewSource.CurrentRow.Cells(0).Value
                    btnFind.Tag = gstrLastPictureID
                Else
                    gstrLastPictureID = btnFind.Tag
                End If
            End If
            ' Slot 0 stays empty, and matches are appended from index 1 upward, so new_count is
            ' always the index of the last match.
            Dim arrFoundRows(0) As String
            fcResults = New fclsChildFind
            fcResults.Show()
            fcResults.Tag = TextBoxCurrentRow.Text
            'so now we have 3 or 4 instances of space to replace with a wildcard *

            sFind = TextBoxFind.Text
            ' Five passes of replacing double spaces with one shorten runs of spaces. For example,
            ' "John   Smith" with three spaces becomes "John  Smith" and then "John Smith".
            For z = 1 To 5
                sFind = Replace(sFind, "  ", " ")
            Next z

            ' Each space becomes a wildcard, so "John Smith" becomes "*John*Smith*" and matches
            ' any text with "John" somewhere before "Smith". An empty box gives "**", which the
            ' standard find rejects below.
            sFind = "*" & Replace(sFind, " ", "*") & "*"
            fcResults.DataGridViewFound.Rows.Clear()

            'Which button?
            If sender.ToString = "System.Windows.Forms.Button, Text: " & btnFind.Text Then
                'Standard find
                'Is anything to be found?
                If sFind = "**" Then
                    fcResults.Close()
                    MsgBox("Please put some text in the box")
                    Exit Sub
                End If

                ' Row 0 of gArrPerson is never searched. For every other row, the names, dates,
                ' places, notes and UUID are joined with spaces and tested with Like, so the
                ' search words may fall in different fields as long as they appear in this order.
                For r = 1 To gArrPerson.GetUpperBound(1)
                    If gArrPerson(4, r) & " " & gArrPerson(2, r) & " " & gArrPerson(3, r) & " " & gArrPerson(7, r) & " " & gArrPerson(9, r) & " " & gArrPerson(13, r) & " " & gArrPerson(5, r) & " " & gArrPerson(12, r) & " " & gArrPerson(14, r) & " " & gArrPerson(15, r) & " " & gArrPerson(16, r) Like sFind Then

                        'need to check it is NOT already in the list
                        new_count = arrFoundRows.GetUpperBound(0) + 1
                        ReDim Preserve arrFoundRows(new_count)
                        arrFoundRows(new_count) = CStr(r)

                    End If
                Next r

                ' Alternative names come from name groups. WhichGroupHasNameInList gives the group
                ' number for the search text, and every person whose field contains any name
                ' listed in that group is added. Repeats are allowed here and removed later.
                If chkAltNames.Checked = True Then

                    '1. GivenNames
                    i = WhichGroupHasNameInList("Given", TextBoxFind.Text)
                    If i > 0 Then
                        MsgBox("Will also find in Given Names: " & vbCrLf & vbCrLf & AllNamesInGroup("Given", i))
                    End If
                    For r = 1 To garrNamesGiven.GetUpperBound(1)
                        If i = garrNamesGiven(0, r) Then
                            For c = 1 To gArrPerson.GetUpperBound(1)
                                ' InStr finds a substring anywhere, so a listed given name "Ann"
                                ' also matches a forename "Anne" or "Joanna".
                                If InStr(gArrPerson(4, c) & " ", garrNamesGiven(1, r), CompareMethod.Text) <> 0 Then
                                    'need to check it is NOT already in the list
                                    new_count = arrFoundRows.GetUpperBound(0) + 1
                                    ReDim Preserve arrFoundRows(new_count)
                                    arrFoundRows(new_count) = CStr(c)
                                End If
                            Next c
                        End If
                    Next r

                    '2. FamilyNames
                    i = WhichGroupHasNameInList("Family", TextBoxFind.Text)
                    If i > 0 Then
                        MsgBox("Will also find in Family Names: " & vbCrLf & vbCrLf & AllNamesInGroup("Family", i))
                    End If
                    For r = 1 To garrNamesFamily.GetUpperBound(1)
                        If i = garrNamesFamily(0, r) Then
                            For c = 1 To gArrPerson.GetUpperBound(1)
                                ' Family names are matched against the surname column 2 only, not
                                ' the other surname column.
                                If InStr(gArrPerson(2, c) & " ", garrNamesFamily(1, r), CompareMethod.Text) <> 0 Then
                                    'need to check it is NOT already in the list
                                    new_count = arrFoundRows.GetUpperBound(0) + 1
                                    ReDim Preserve arrFoundRows(new_count)
                                    arrFoundRows(new_count) = CStr(c)
                                End If
                            Next c
                        End If
                    Next r

                    '3. Place of birth
                    i = WhichGroupHasNameInList("PlaceOfBirth", TextBoxFind.Text)
                    If i > 0 Then
                        MsgBox("Will also find in Places of Birth and Death: " & vbCrLf & vbCrLf & AllNamesInGroup("PlaceOfBirth", i))
                    End If
                    For r = 1 To garrNamesPlace.GetUpperBound(1)
                        If i = garrNamesPlace(0, r) Then
                            For c = 1 To gArrPerson.GetUpperBound(1)
                                ' One place group is tested against the places of birth and death
                                ' together, so a match in either adds the person.
                                If InStr(gArrPerson(5, c) & " " & gArrPerson(12, c) & " ", garrNamesPlace(1, r), CompareMethod.Text) <> 0 Then
                                    'need to check it is NOT already in the list
                                    new_count = arrFoundRows.GetUpperBound(0) + 1
                                    ReDim Preserve arrFoundRows(new_count)
                                    arrFoundRows(new_count) = CStr(c)
                                End If
                            Next c
                        End If
                    Next r

                End If

            ElseIf sender.ToString = "System.Windows.Forms.Button, Text: " & btnFindSource.Text Then
                'from within Sources. This can be multiple records
                'Is anything to be found?
                If TextBoxFindSource.Text = "" Then
                    fcResults.Close()
                    MsgBox("Please put something in the box.", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If

                'in this case we use the source table
                fcResults.Text = "People sharing a source"
                ' Lists everyone linked to the source shown in the sources tab. The link table
                ' pairs a person ID (column 0) with a source ID (column 1), and GetPersonRowFromID
                ' turns each person ID into a gArrPerson row.
                For j = 1 To gArrLinkPersonSource.GetUpperBound(1)
                    If gArrLinkPersonSource(1, j) = gArrSource(0, CInt(TextBoxSourceRow.Text)) Then
                        r = GetPersonRowFromID(gArrLinkPersonSource(0, j))
                        new_count = arrFoundRows.GetUpperBound(0) + 1
                        ReDim Preserve arrFoundRows(new_count)
                        arrFoundRows(new_count) = CStr(r)
                    End If
                Next j
            ElseIf sender.ToString = "System.Windows.Forms.Button, Text: " & btnSeeOthersLinkedToSource.Text Then
                'from within FACTS   
                'in this case we use the source table
                fcResults.Text = "People sharing a source"
                ' Same lookup as the Sources tab branch, started from the facts side through
                ' btnSeeOthersLinkedToSource.
                For j = 1 To gArrLinkPersonSource.GetUpperBound(1)
                    If gArrLinkPersonSource(1, j) = gArrSource(0, CInt(TextBoxSourceRow.Text)) Then
                        r = GetPersonRowFromID(gArrLinkPersonSource(0, j))
                        new_count = arrFoundRows.GetUpperBound(0) + 1
                        ReDim Preserve arrFoundRows(new_count)
                        arrFoundRows(new_count) = CStr(r)
                    End If
                Next j
            Else
                fcResults.Text = "People sharing a source file"

                'in this case we still use the LINK TABLE 
                'but we enter with a filename rather than an ID
                For j = 1 To gArrLinkPersonSource.GetUpperBound(1)
                    ' Here column 1 of the link table is compared with the sender string, so a
                    ' file name passed in as sender selects the people linked to it.
                    If gArrLinkPersonSource(1, j) = sender.ToString Then
                        r = GetPersonRowFromID(gArrLinkPersonSource(0, j))
                        new_count = arrFoundRows.GetUpperBound(0) + 1
                        ReDim Preserve arrFoundRows(new_count)
                        arrFoundRows(new_count) = CStr(r)
                    End If
                Next j
            End If

            ' Removes repeats by comparing each entry with every earlier one, keeping only the
            ' first. For example, found rows [empty, 5, 9, 5] give two result lines, for rows 5
            ' and 9. With no matches new_count is 0 and the loop does not run.
            JustFound = 0
            For z = 1 To new_count
                'z is to_find
                j = CInt(arrFoundRows(z))
                'r is found
                NewFind = True
                For r = 0 To z - 1
                    If j = arrFoundRows(r) Then
                        NewFind = False
                        Exit For
                    End If
                Next r

                If NewFind Then
                    ' JustFound counts the rows added so far, so it is also the index of the row
                    ' just added to the cleared grid.
                    fcResults.DataGridViewFound.Rows.Add(1)
                    fcResults.DataGridViewFound.Rows(JustFound).Cells(0).Value = j
                    ' The result columns are: gArrPerson row, column 0 of that row, forename and
                    ' surname, life span, and the father and mother IDs.
                    fcResults.DataGridViewFound.Rows(JustFound).Cells(1).Value = gArrPerson(0, j)
                    fcResults.DataGridViewFound.Rows(JustFound).Cells(2).Value = gArrPerson(4, j) & " " & gArrPerson(2, j)

                    ' The life span is the GetYear result for the birth date and for the death
                    ' date, joined by a hyphen.
                    fcResults.DataGridViewFound.Rows(JustFound).Cells(3).Value = GetYear(gArrPerson(7, j)) & "-" & GetYear(gArrPerson(9, j))
                    fcResults.DataGridViewFound.Rows(JustFound).Cells(4).Value = gArrPerson(10, j)
                    fcResults.DataGridViewFound.Rows(JustFound).Cells(5).Value = gArrPerson(11, j)

                    ' The name and date cells are coloured by the sex column: light blue for "M",
                    ' pink for "F" and grey for anything else, including empty.
                    Select Case gArrPerson(6, j)
                        Case "M"
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(1).Style.BackColor = Color.LightBlue
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(2).Style.BackColor = Color.LightBlue
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(3).Style.BackColor = Color.LightBlue
                        Case "F"
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(1).Style.BackColor = Color.LightPink
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(2).Style.BackColor = Color.LightPink
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(3).Style.BackColor = Color.LightPink
                        Case Else
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(1).Style.BackColor = Color.LightGray
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(2).Style.BackColor = Color.LightGray
                            fcResults.DataGridViewFound.Rows(JustFound).Cells(3).Style.BackColor = Color.LightGray
                    End Select
                    JustFound = JustFound + 1
                End If
            Next z

            fcResults.DataGridViewFound.AllowUserToAddRows = False
            fcResults.DataGridViewFound.AllowUserToDeleteRows = False

            ' Yellow selection colours are set only when at least one person was listed.
            If JustFound > 0 Then
                fcResults.DataGridViewFound.DefaultCellStyle.SelectionForeColor = Color.Black
                fcResults.DataGridViewFound.DefaultCellStyle.SelectionBackColor = Color.Yellow
            End If


            ' Clearing AcceptButton stops Enter from starting another search until the user types
            ' in TextBoxFind again, which sets it back. The Finally block repeats this so an error
            ' cannot leave it set.
            Me.AcceptButton = Nothing
            'the user is then able to view the details by double clicking a line
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        Finally
            Me.AcceptButton = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Any keypress in the find box makes btnFind the form's default button, so Enter runs the
    ''' search.
    ''' </summary>
    Private Sub TextBoxFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxFind.KeyPress
        Me.AcceptButton = btnFind
    End Sub

#End Region


End Class
