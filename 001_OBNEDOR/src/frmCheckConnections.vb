' Runs data-integrity checks over the global person, marriage, relationship and person-source
' arrays, with the check chosen by four radio buttons and started from btnCheckConnections. Two
' options collect matching person rows by index and list them in a new fclsChildFind grid. One
' builds a text report of parent, marriage and relationship IDs that match no person, and one
' walks each person's ancestry looking for a path back to that same person. Every array is read
' from row 1 upward, and gArrPerson keeps the person ID in field 0. The connection and ID scans
' drive Form1's progress bar, call DoEvents, and end early once the shared gbStop flag is true.
Imports System.Math

Public Class frmCheckConnections

#Region " Functions"

    ''' <summary>
    ''' Linear search of gArrPerson for a row whose field 0 equals sID. The result is False unless a
    ''' match is found, so an error during the scan also leaves it False.
    ''' </summary>
    Private Function PersonExists(ByVal sID As String) As Boolean
        Try
            PersonExists = False

            ' Row 0 is skipped here and in every other loop in this form, so person records occupy
            ' rows 1 to the upper bound of dimension 1.
            For i As Integer = 1 To gArrPerson.GetUpperBound(1)
                If gArrPerson(0, i) = sID Then
                    PersonExists = True
                    Exit For
                End If
            Next

        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Serves both RadioButton1 (no father and no mother) and RadioButton3 (no connection of any
    ''' kind). It gathers qualifying gArrPerson row indices into arr, using k as the count, and then
    ''' writes one grid row per index into the new result form.
    ''' </summary>
    Private Sub Check1()
        Try
            ' Any result form that is already open is closed, so only one fclsChildFind list is
            ' shown at a time.
            CloseForm("fclsChildFind")

            Dim arr(0) As String
            Dim k As Integer = 0
            Dim iPerson As Integer = 0

            Dim frm As New fclsChildFind

            frm.Tag = Form1.TextBoxCurrentRow.Text
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.Show()

            Dim kk As Integer = 0
            frm.DataGridViewFound.Rows.Clear()

            Dim i As Integer

            'People without parents
            If Me.RadioButton1.Checked Then
                frm.Text = "People Without Parents"
                ' arr is sized to the person count, so it can hold every row index if every person
                ' qualifies.
                ReDim arr(gArrPerson.GetUpperBound(1))

                For i = 1 To gArrPerson.GetUpperBound(1)
                    ' Fields 10 and 11 hold the father and mother IDs, and an empty string means
                    ' no parent is recorded.
                    If gArrPerson(10, i) = "" And gArrPerson(11, i) = "" Then
                        arr(k) = i : k += 1
                    End If
                Next

            End If

            If Me.RadioButton3.Checked Then

                '********************************************************************************
                '************  People Without Any Connections
                '********************************************************************************

                frm.Text = "People Without Any Connections"

                Dim bNoParents As Boolean = False
                Dim bNoMarriage As Boolean = False
                Dim bNoChildren As Boolean = False
                Dim bNoRelationship As Boolean = False
                Dim bNoSource As Boolean = False

                Dim rChk As Integer

                ' Each test below ends with Continue For as soon as it finds a link, so later and
                ' longer scans run only for people who have passed all the earlier tests.
                ReDim arr(gArrPerson.GetUpperBound(1))
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
                Dim iPersonMaxChecks = gArrPerson.GetUpperBound(1)
                For i = 1 To iPersonMaxChecks
                    If i <= iPersonMaxChecks Then
                        ' The / operator gives a fractional value, which is rounded when stored.
                        ' For example, with Maximum 100, i 1 and 3 people, 33.33 becomes 33.
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * i / iPersonMaxChecks
                    Else
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                    End If
                    ' DoEvents lets the Stop button be clicked during the scan. If it sets gbStop,
                    ' the partly built result form is closed and nothing is listed.
                    My.Application.DoEvents()
                    If gbStop Then
                        Form1.ProgressBar1.Visible = False
                        Form1.btnStop.Visible = False
                        frm.Close()
                        Exit Sub
                    End If


                    bNoParents = True
                    If gArrPerson(10, i) <> "" Or gArrPerson(11, i) <> "" Then
                        bNoParents = False
                    End If
                    If bNoParents = False Then Continue For

                    ' The person counts as married if their ID appears as either partner, in field
                    ' 1 or field 2 of any gArrMarriage row.
                    bNoMarriage = True
                    Dim iMaxChecks = gArrMarriage.GetUpperBound(1)
                    For rChk = 1 To iMaxChecks
                        If gArrMarriage(1, rChk) = gArrPerson(0, i) Or gArrMarriage(2, rChk) = gArrPerson(0, i) Then
                            bNoMarriage = False
                            Exit For
                        End If
                    Next
                    If bNoMarriage = False Then Continue For

                    ' gArrOther is searched the same way as marriages, using partner IDs in fields
                    ' 1 and 2.
                    bNoRelationship = True
                    Dim iRelChk = gArrOther.GetUpperBound(1)
                    For rChk = 1 To iRelChk
                        If gArrOther(1, rChk) = gArrPerson(0, i) Or gArrOther(2, rChk) = gArrPerson(0, i) Then
                            bNoRelationship = False
                            Exit For
                        End If
                    Next
                    If bNoRelationship = False Then Continue For

                    'A person may be no one's child but may have children
                    bNoChildren = True
                    ' This searches every person's father and mother fields for this ID, so the
                    ' full person table is read again for each candidate.
                    For rChk = 1 To iPersonMaxChecks
                        If gArrPerson(10, rChk) = gArrPerson(0, i) Or gArrPerson(11, rChk) = gArrPerson(0, i) Then
                            bNoChildren = False
                            Exit For
                        End If
                    Next
                    If bNoChildren = False Then Continue For

                    'A person may be not be linked to any sources
                    bNoSource = True
                    ' Only field 0 of each person-source link is compared, against the person ID.
                    Dim iSourceMaxChecks = gArrLinkPersonSource.GetUpperBound(1)
                    For rChk = 1 To iSourceMaxChecks
                        If gArrLinkPersonSource(0, rChk) = gArrPerson(0, i) Then
                            bNoSource = False
                            Exit For
                        End If
                    Next
                    If bNoSource = False Then Continue For


                    ' The person is recorded only after passing all five tests: no parents, no
                    ' marriage, no relationship, no children and no source.
                    arr(k) = i : k += 1

                Next
            End If

            ' This keeps k+1 slots, but only indices 0 to k-1 are read below.
            ReDim Preserve arr(k)
            If k = 0 Then
                MsgBox("All people in this family have a connection to a person or a source.")
            End If
            ' When this loop finishes, i equals k. For example, with k = 3 it runs i = 0, 1, 2 and
            ' exits with i = 3, and the titles set at the end use that count.
            For i = 0 To k - 1
                iPerson = arr(i)
                frm.DataGridViewFound.Rows.Add(1)
                frm.DataGridViewFound.Rows.Item(kk).Cells.Item(0).Value = iPerson
                frm.DataGridViewFound.Rows.Item(kk).Cells.Item(1).Value = gArrPerson(0, iPerson)
                ' Column 0 holds the array row index, column 1 the ID, column 2 fields 4 and 2
                ' joined by a space, and column 3 the years from fields 7 and 9.
                frm.DataGridViewFound.Rows.Item(kk).Cells.Item(2).Value = gArrPerson(4, iPerson) & " " & gArrPerson(2, iPerson)
                frm.DataGridViewFound.Rows.Item(kk).Cells.Item(3).Value = GetYear(gArrPerson(7, iPerson)) & "-" & GetYear(gArrPerson(9, iPerson))
                frm.DataGridViewFound.Rows.Item(kk).Cells.Item(4).Value = gArrPerson(10, iPerson)
                frm.DataGridViewFound.Rows.Item(kk).Cells.Item(5).Value = gArrPerson(11, iPerson)

                ' Field 6 is the sex code: "M" colours columns 1 to 3 light blue, "F" light pink,
                ' and any other value light gray.
                Select Case gArrPerson(6, iPerson)
                    Case "M"
                        frm.DataGridViewFound.Rows(kk).Cells(1).Style.BackColor = System.Drawing.Color.LightBlue
                        frm.DataGridViewFound.Rows(kk).Cells(2).Style.BackColor = System.Drawing.Color.LightBlue
                        frm.DataGridViewFound.Rows(kk).Cells(3).Style.BackColor = System.Drawing.Color.LightBlue
                    Case "F"
                        frm.DataGridViewFound.Rows(kk).Cells(1).Style.BackColor = System.Drawing.Color.LightPink
                        frm.DataGridViewFound.Rows(kk).Cells(2).Style.BackColor = System.Drawing.Color.LightPink
                        frm.DataGridViewFound.Rows(kk).Cells(3).Style.BackColor = System.Drawing.Color.LightPink
                    Case Else
                        frm.DataGridViewFound.Rows(kk).Cells(1).Style.BackColor = System.Drawing.Color.LightGray
                        frm.DataGridViewFound.Rows(kk).Cells(2).Style.BackColor = System.Drawing.Color.LightGray
                        frm.DataGridViewFound.Rows(kk).Cells(3).Style.BackColor = System.Drawing.Color.LightGray

                End Select

                kk += 1
            Next

            frm.DataGridViewFound.AllowUserToAddRows = False
            frm.DataGridViewFound.AllowUserToDeleteRows = False

            If kk > 0 Then
                frm.DataGridViewFound.DefaultCellStyle.SelectionForeColor = Color.Black
                ' This runs only when at least one row was added. It gives the selection the
                ' colour of the current row's column 3, with black text, so the colour coding
                ' stays visible when a row is selected.
                frm.DataGridViewFound.DefaultCellStyle.SelectionBackColor = frm.DataGridViewFound.CurrentRow.Cells(3).Style.BackColor
            End If

            ' This form closes, but the result form stays open and receives its final title below.
            Me.Close()
            Form1.ProgressBar1.Visible = False
            Form1.btnStop.Visible = False

            'finished search of this set of people
            If Me.RadioButton1.Checked Then
                frm.Text = "There are " & i & " people without parents."
            ElseIf Me.RadioButton3.Checked Then
                frm.Text = "There are " & i & " people not connected!"
            End If

        Catch Ex As Exception
            MsgBox(Err.Description)

        End Try
    End Sub

    ''' <summary>
    ''' Builds a report with one line for each broken reference. It checks father IDs, then mother
    ''' IDs, then marriage partners, then relationship partners, calling PersonExists for each one,
    ''' so each pass takes time proportional to the square of the row counts. An empty result means
    ''' nothing is missing.
    ''' </summary>
    Private Function CheckAllIDsExist() As String
        CheckAllIDsExist = ""
        Try
            Dim bMissing As Boolean = False

            Form1.ProgressBar1.Visible = True
            Form1.btnStop.Visible = True

            Dim rChk As Integer
            Dim iPersonMaxChecks = gArrPerson.GetUpperBound(1)
            For rChk = 1 To iPersonMaxChecks
                ' Parent IDs are checked only when they are filled in, so an empty father or
                ' mother field is never reported.
                If gArrPerson(10, rChk) <> "" And PersonExists(gArrPerson(10, rChk)) = False Then
                    CheckAllIDsExist &= "Person with ID " & gArrPerson(0, rChk) & " indicates a father with ID " & _
                         gArrPerson(10, rChk) & " but there is no one with this ID." & vbCrLf
                End If
                If rChk <= iPersonMaxChecks Then
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * rChk / iPersonMaxChecks
                Else
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                End If
                My.Application.DoEvents()
                ' Exit Function returns the text gathered so far, and Finally still hides the
                ' progress controls. The caller checks gbStop to say that the report is partial.
                If gbStop Then Exit Function
            Next
            iPersonMaxChecks = gArrPerson.GetUpperBound(1)
            For rChk = 1 To iPersonMaxChecks
                If gArrPerson(11, rChk) <> "" And PersonExists(gArrPerson(11, rChk)) = False Then
                    CheckAllIDsExist &= "Person with ID " & gArrPerson(0, rChk) & " indicates a mother with ID " & _
                         gArrPerson(11, rChk) & " but there is no one with this ID." & vbCrLf
                End If
                If rChk <= iPersonMaxChecks Then
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * rChk / iPersonMaxChecks
                Else
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                End If
                My.Application.DoEvents()
                If gbStop Then Exit Function
            Next
            iPersonMaxChecks = gArrMarriage.GetUpperBound(1)
            For rChk = 1 To iPersonMaxChecks
                ' Both partners of a marriage are checked whether or not they are filled in, and a
                ' failure here also sets bMissing.
                If PersonExists(gArrMarriage(1, rChk)) = False Or PersonExists(gArrMarriage(2, rChk)) = False Then
                    CheckAllIDsExist &= "Marriage between ID " & gArrMarriage(1, rChk) & " and ID " & gArrMarriage(2, rChk) & _
                         ", at least one of these IDs doesn't exist." & vbCrLf
                    bMissing = True
                End If
                If rChk <= iPersonMaxChecks Then
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * rChk / iPersonMaxChecks
                Else
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                End If
                My.Application.DoEvents()
                If gbStop Then Exit Function
            Next
            iPersonMaxChecks = gArrOther.GetUpperBound(1)
            For rChk = 1 To iPersonMaxChecks
                ' Broken relationships are reported in the same way, but they do not set bMissing,
                ' so they alone never add the explanatory header.
                If PersonExists(gArrOther(1, rChk)) = False Or PersonExists(gArrOther(2, rChk)) = False Then
                    CheckAllIDsExist &= "Relationship between ID " & gArrOther(1, rChk) & " and ID " & gArrOther(2, rChk) & _
                         ", at least one of these IDs doesn't exist." & vbCrLf
                End If
                If rChk <= iPersonMaxChecks Then
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * rChk / iPersonMaxChecks
                Else
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                End If
                My.Application.DoEvents()
                If gbStop Then Exit Function
            Next
            ' The explanation is placed before the report, and only when at least one marriage
            ' failed.
            If bMissing Then
                CheckAllIDsExist = "There are missing people in some marriages. This is commonly caused when" & vbCrLf & _
                    "importing from GEDCOM, where children are born into one-parent families." & vbCrLf & vbCrLf & CheckAllIDsExist
            End If
        Catch Ex As Exception
            MsgBox(Err.Description)
        Finally
            Form1.ProgressBar1.Visible = False
            Form1.btnStop.Visible = False
        End Try
    End Function

    ''' <summary>
    ''' Reports whether any person appears among their own ancestors. Each person reached through
    ''' such a loop gets its own message box, and the returned string says whether any were found.
    ''' </summary>
    Private Function DuplicatedAncestor() As String
        Dim strResult = "No problems found."
        DuplicatedAncestor = strResult
        Try
            Dim vPointers(,) As Integer
            ' vPointers(0, r) and vPointers(1, r) hold the father and mother row numbers for
            ' person row r. A value of 0 means no row was found.
            ReDim vPointers(1, gArrPerson.GetUpperBound(1))

            Dim rChk As Integer

            'Set up the temporary pointers array once per run to save processing in the persons loop
            For rChk = 1 To vPointers.GetUpperBound(1)
                Dim iFather = GetPersonRowFromID(gArrPerson(10, rChk))
                Dim iMother = GetPersonRowFromID(gArrPerson(11, rChk))
                vPointers(0, rChk) = iFather
                vPointers(1, rChk) = iMother
            Next
            '
            For rChk = 1 To gArrPerson.GetUpperBound(1)

                'Move the GUI thread on after every iteration which avoids
                'the form freezing e.g. from "not responding" warnings
                Application.DoEvents()

                TextBoxProgress.Text = rChk

                ' For the person being tested, vProcessed counts how many times each row has been
                ' queued, and vToBeProcessed is the queue of rows still to visit, read in order
                ' through iPointer.
                Dim vProcessed() As Integer
                Dim vToBeProcessed() As Integer
                ReDim vProcessed(vPointers.GetUpperBound(1))
                ReDim vToBeProcessed(0)

                Dim iPointer As Integer = 0
                Dim iCount As Integer = 0
                Dim ii As Integer = 0

                'Set up a starting point iteration
                ii = rChk
                vToBeProcessed(0) = ii
                vProcessed(ii) += 1

                'vToBeProcessed is a working list that is added to in Case 1, below, when and only when new parents are added.
                'It is iterated via iCount until no more iterations.
                'Each new parent processed increments the processed list. If that is already more than 1 then we have looped once already.
                iCount = vToBeProcessed.GetUpperBound(0)
                ' A row's parents are queued only when its count is exactly 1 at the moment it is
                ' taken from the queue, and counts only rise. So each row is expanded at most once
                ' and the loop ends even when the ancestry contains a cycle.
                Do Until iPointer > iCount
                    ii = vToBeProcessed(iPointer)

                    Select Case vProcessed(ii)

                        Case 1
                            'First time only, meaning that vPointers.... has been newly added to the array

                            'So add father and mother FIRST TIME ONLY, i.e. when the marker is passed as 1

                            'But first check that failure to find a father and mother (i.e. an entry in the children not the parent's sheet)
                            'returns index zero, i.e. the empty row which should never have a key, so we DON'T want these as a person without parents.
                            If vPointers(0, ii) > 0 Then

                                ' The queue grows by one slot for each parent added, and iCount
                                ' moves with it so the Do Until condition sees the new entry.
                                iCount += 1
                                ReDim Preserve vToBeProcessed(iCount)
                                vToBeProcessed(iCount) = vPointers(0, ii)

                                vProcessed(vPointers(0, ii)) += 1 'Add father to processed list

                            End If
                            '

                            'So add father and mother FIRST TIME ONLY, i.e. when the marker is passed as 1

                            'But first check that failure to find a father and mother (i.e. an entry in the children not the parent's sheet)
                            'returns index as zero, i.e. the empty row which should never have a key, so we DON'T want these as a person without parents.
                            If vPointers(1, ii) > 0 Then

                                iCount += 1
                                ReDim Preserve vToBeProcessed(iCount)
                                vToBeProcessed(iCount) = vPointers(1, ii)

                                vProcessed(vPointers(1, ii)) += 1 'Add mother to processed list

                            End If
                            '

                    End Select

                    iPointer += 1
                Loop
                ' Only the starting person's own count is tested, so a shared ancestor reached by
                ' two routes is not reported. Example: A's father is B and B's father is A. A is
                ' queued (count 1), which queues B, which queues A again (count 2), so A is
                ' reported. B is reported the same way on its own pass.
                If vProcessed(rChk) > 1 Then
                    strResult = "There is at least one person who is an ancestor of themselves!"
                    MsgBox("Person with ID: " & gArrPerson(0, rChk) & " - " & gArrPerson(4, rChk) & " " & gArrPerson(2, rChk) & " - is an ancestor of himself/herself.")
                End If
            Next

            DuplicatedAncestor = strResult

        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Select Case True runs the branch for the first checked radio button. Options 1 and 3 both go
    ''' through Check1, which works out which list to build from the radio buttons itself.
    ''' </summary>
    Private Sub btnCheckConnections_Click( _
                ByVal sender As System.Object, _
                ByVal e As System.EventArgs _
            ) Handles btnCheckConnections.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim sResult As String
            Select Case True
                Case RadioButton1.Checked
                    Call Check1()

                Case RadioButton2.Checked
                    sResult = CheckAllIDsExist()
                    ' gbStop is tested before the result text, so a stopped run is reported as
                    ' partial even if nothing was found.
                    If gbStop Then
                        MsgBox("The check was stopped before all records were checked." & vbCrLf & vbCrLf & sResult)
                    ElseIf sResult = "" Then
                        MsgBox("Congratulations, all your connected IDs exist.")
                    Else
                        MsgBox(sResult)
                    End If

                Case RadioButton3.Checked
                    Call Check1()

                Case RadioButton4.Checked
                    ' DuplicatedAncestor has already shown a message for each offending person,
                    ' and this shows its summary string.
                    MsgBox(DuplicatedAncestor())

            End Select

            Me.Cursor = Cursors.Default
        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btnDone_Click( _
                ByVal sender As System.Object, _
                ByVal e As System.EventArgs _
            ) Handles btnDone.Click
        ' Only this check form is closed, so any fclsChildFind result window stays open.
        Me.Close()
    End Sub

End Class
