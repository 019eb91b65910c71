Public Class fSeeReorderRelationship

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the marriage form from row intRow of gArrMarriage: field 0 is the ID, 1 and 2 the two
    ''' person IDs, 3 the date, 4 the end, 5 the notes, 6 last modified.
    ''' </summary>
    Private Sub SeeMarriage(ByVal intRow As Integer)
        Try
            ' create a new child form
            Dim frm As New fclsChildMarriage
            Dim intWifeRow As Integer
            Dim intHusRow As Integer

            ' make it a child of this MDI form before showing it.
            frm.MdiParent = Me.MdiParent

            ' The arrays are indexed field first, row second.
            intHusRow = GetPersonRowFromID(gArrMarriage(1, intRow))
            intWifeRow = GetPersonRowFromID(gArrMarriage(2, intRow))

            frm.TextBoxMarriageRow.Text = intRow
            ' Each name is person fields 4 and 2 joined by a space.
            frm.lblMale.Text = gArrPerson(4, intHusRow) & " " & gArrPerson(2, intHusRow)
            frm.lblFemale.Text = gArrPerson(4, intWifeRow) & " " & gArrPerson(2, intWifeRow)
            frm.TextBoxMarriageID.Text = gArrMarriage(0, intRow)
            frm.TextBoxMarriageDate.Text = gArrMarriage(3, intRow)
            frm.TextBoxMarriageEnd.Text = gArrMarriage(4, intRow)
            frm.TextBoxMarriageNotes.Text = gArrMarriage(5, intRow)
            frm.TextBoxLastModified.Text = gArrMarriage(6, intRow)

            ' Offset 50 pixels down and right from this dialog.
            frm.Top = Me.Top + 50
            frm.Left = Me.Left + 50

            frm.ShowDialog()

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Same for gArrOther, which uses fields 0 for the ID, 1 and 2 for the persons, 5 and 6 for
    ''' notes, and 7 for last modified.
    ''' </summary>
    Private Sub SeeOther(ByVal intRow As Integer)
        Try

            Dim frm As New fclsChildOther
            Dim intAPersonRow As Integer
            Dim intBPersonRow As Integer

            intAPersonRow = GetPersonRowFromID(gArrOther(1, intRow))
            intBPersonRow = GetPersonRowFromID(gArrOther(2, intRow))

            frm.TextBoxOtherRow.Text = intRow
            frm.TextBoxOtherID.Text = gArrOther(0, intRow)
            frm.lblPartyA.Text = gArrPerson(4, intAPersonRow) & " " & gArrPerson(2, intAPersonRow)
            frm.lblPartyB.Text = gArrPerson(4, intBPersonRow) & " " & gArrPerson(2, intBPersonRow)
            frm.TextBoxOtherLeftNotes.Text = gArrOther(5, intRow)
            frm.TextBoxOtherRightNotes.Text = gArrOther(6, intRow)
            frm.TextBoxLastModified.Text = gArrOther(7, intRow)

            frm.Top = Me.Top + 50
            frm.Left = Me.Left + 50

            ' The form is modal, so this dialog waits until it closes.
            frm.ShowDialog()

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Moves the selected entry one place up, swaps the matching array rows, saves and refreshes.
    ''' The first entry, or no selection, only shows a message.
    ''' </summary>
    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click


        Try
            ' if the currently selected item is not the first item
            If ListBox1.SelectedIndex > 0 Then

                ' assign the text of the selected item to a 'string' variable
                Dim HoldString As String = ListBox1.SelectedItem.ToString
                ' assign the index of the selected item to an 'integer' variable
                Dim HoldNum As Integer = ListBox1.SelectedIndex

                ' remove the selected item from the listbox
                ListBox1.Items.RemoveAt(HoldNum)
                ' insert the selected item back into the listbox one index above its previous position
                ListBox1.Items.Insert(HoldNum - 1, HoldString)

                ' ListBox2 is a hidden list, parallel to ListBox1, that holds each entry's array
                ' row. It is not reordered, so indexes HoldNum and HoldNum - 1 still give the keys
                ' of the two positions being exchanged.
                Dim A1 As String = ListBox2.Items(HoldNum).ToString
                Dim B1 As String = ListBox2.Items(HoldNum - 1).ToString

                ' The hidden TextBoxArray chooses the array. Exactly "Other" means gArrOther; any
                ' other text, including empty, means gArrMarriage.
                If TextBoxArray.Text = "Other" Then
                    ' The swap result is ignored, so the save and refresh below run either way.
                    If SwapRowsAnyArray(A1, B1, gArrOther) = True Then
                    End If
                Else
                    If SwapRowsAnyArray(A1, B1, gArrMarriage) = True Then
                    End If
                End If

                ' Save straight after the swap so the stored order matches the list, then redraw
                ' the main form's relationships for the focal person.
                If TextBoxArray.Text = "Other" Then
                    Call SaveOtherXML()
                    My.Forms.Form1.GetOther(giFocalRow)
                Else
                    Call SaveMarriageXML()
                    My.Forms.Form1.GetSpouse(giFocalRow)
                End If

                ' set the selected index to the new index
                ListBox1.SelectedIndex = HoldNum - 1

            ElseIf ListBox1.SelectedIndex = 0 Then
                ' if the selected item is the first in the list display a message.
                MsgBox("You can't move the item up any further.")

            ElseIf ListBox1.SelectedIndex = -1 Then
                'if no item is selected
                MsgBox("Please select which to move.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "OBNEDOR")

            End If

        Catch ex As Exception

            MsgBox(Err.Description)

        End Try
    End Sub

    ''' <summary>
    ''' Moves the selected entry one place down. The last entry, or no selection, only shows a
    ''' message.
    ''' </summary>
    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        Try
            ' if an item is not selected
            If ListBox1.SelectedIndex < 0 Then
                ' display a message
                MsgBox("Please select which to move down.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            Else
                ' if the selected item is not the last item in the listbox
                Dim intItemCount As Integer
                ' This is the last index. An empty list never gets here because its SelectedIndex
                ' is -1.
                intItemCount = ListBox1.Items.Count - 1
                If ListBox1.SelectedIndex < intItemCount Then
                    ' assign the text of the selected item to a 'string' variable
                    Dim HoldString As String = ListBox1.SelectedItem.ToString
                    ' assign the index of the selected item to an 'integer' variable
                    Dim HoldNum As Integer = ListBox1.SelectedIndex

                    ' remove the selected item from the listbox
                    ListBox1.Items.RemoveAt(HoldNum)
                    ' insert the selected item back into the listbox one index below its previous position
                    ListBox1.Items.Insert(HoldNum + 1, HoldString)

                    ' Same parallel lookup as moving up, but with the entry below.
                    Dim A1 As String = ListBox2.Items(HoldNum).ToString
                    Dim B1 As String = ListBox2.Items(HoldNum + 1).ToString

                    If TextBoxArray.Text = "Other" Then
                        If SwapRowsAnyArray(A1, B1, gArrOther) = True Then
                        End If
                    Else
                        If SwapRowsAnyArray(A1, B1, gArrMarriage) = True Then
                        End If
                    End If

                    If TextBoxArray.Text = "Other" Then
                        Call SaveOtherXML()
                        My.Forms.Form1.GetOther(giFocalRow)
                    Else
                        Call SaveMarriageXML()
                        My.Forms.Form1.GetSpouse(giFocalRow)
                    End If

                    ' set the selected index to the new index
                    ListBox1.SelectedIndex = HoldNum + 1
                ElseIf ListBox1.SelectedIndex = intItemCount Then
                    ' The selected item is at the end of the list
                    MsgBox("You can't move the item down any further.")
                End If
            End If

        Catch ex As Exception
            ' Error 91 is an unset object reference, and it is reported as no selection.
            If Err.Number = 91 Then
                'if an item is not selected
                MsgBox("Please select which to move.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "OBNEDOR")
            Else
                MsgBox(Err.Description)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Shared by double-click and See Item. It opens the detail form for the selected entry's array
    ''' row.
    ''' </summary>
    Private Sub See()
        If ListBox1.SelectedIndex < 0 Then
            'if an item is not selected
            MsgBox("Please select which to see.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "OBNEDOR")
            Exit Sub
        Else
            Try
                ' Val reads the leading number of the stored text and gives 0 when there is none,
                ' so such an entry opens row 0.
                Dim i As Integer = Val(ListBox2.Items.Item(ListBox1.SelectedIndex).ToString)

                If TextBoxArray.Text = "Other" Then
                    SeeOther(i)
                Else
                    SeeMarriage(i)
                End If

            Catch ex As Exception
                Select Case MsgBox(Err.Description & ERRORSUFFIX, _
                          MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, _
                          "Whoops! error " & Err.Number & " has occurred")
                    Case MsgBoxResult.Ok
                        ' The error is sent only on OK; Cancel does nothing.
                        SendError(Me.Name, Err.Description, Err.Number)
                    Case MsgBoxResult.Cancel
                    Case Else
                End Select
            End Try
        End If

    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Call See()
    End Sub

    Private Sub cmdSee_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSee.Click
        Call See()
    End Sub
End Class
