' Builds a smaller family folder from the loaded one, and manages the lock files that mark a
' family folder as open. CreateExtractedFile climbs from the person in giFocalRow to every topmost
' ancestor and walks back down through all their descendants. It then adds partners from marriages
' and people linked through gArrOther, replaces the global person, marriage and other arrays with
' just those rows, and saves them. After that it prunes person-source links and sources, and
' copies the needed source files and picture links from strOldPath to gsFamilyPath.
' CreateEmptyLock, OtherLocksExist, DestroyAllLocks and DestroyEmptyLock share gsFamilyPath and
' giFileNum: a session's lock is named from giFileNum when created and is deleted by rebuilding
' the same name.
Imports System.Reflection
Imports System.IO
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath

Partial Module Module1


    ''' <summary>
    ''' Reads and rewrites module-level state: gArrPerson rows are keyed by the ID in column 0, and
    ''' when the arrays are rebuilt row 0 is left empty. strOldPath is joined to file names by plain
    ''' concatenation, so it needs a trailing separator, as gsFamilyPath does. Most list arrays here
    ''' keep one spare slot at the end: an item is written into the last slot and the array is then
    ''' grown by one.
    ''' </summary>
    Public Sub CreateExtractedFile(ByVal strOldPath As String)
        ' li holds the rows of the current generation, with a trailing spare slot that stays 0;
        ' lok collects the IDs of people with no recorded parents, the tops of the tree.
        Dim li(0) As Int32
        Dim lok(0) As Int32
        Dim lParents(0) As Int32
        Dim i As Int32
        Dim m As Int32
        Dim n As Int32
        Dim iDepth As Int32
        Dim sInclude(0) As String
        Dim sMarriageInclude(0) As String
        Dim sOtherInclude(0) As String
        Dim strOld As String = ""
        Dim arrPersonSave(18, 0) As String
        Dim arrMarrSave0(7, 0) As String
        Dim arrOtherSave0(7, 0) As String
        Dim bMoreThanOne As Boolean = True
        Dim bProgress As Boolean
        Dim lpt As Int32
        Dim lpt0 As Int32
        Dim sRecord As String
        Dim bInclude As Boolean
        Dim sSourcesInclude(0) As String
        Dim lpt1 As Int32
        Dim bFound As Boolean
        Dim lpt2 As Int32

        Try

            ' Starts with the focal person plus a spare 0 slot; a pass whose people have no
            ' parents leaves li as just {0}, which ends the loop.
            li(0) = giFocalRow
            ReDim Preserve li(1)
            Do While li(0) > 0

                ' include parents of these people
                m = 0
                ' Each pass replaces li with the parents of the current generation, so the loop
                ' climbs one generation per pass; a person with both parents recorded adds two
                ' rows.
                For n = 0 To li.GetUpperBound(0) - 1

                    i = li(n)
                    bInclude = False
                    ' if there are parents
                    If gArrPerson(10, i) <> "" Then
                        ' add fathers to the list
                        bInclude = True
                        ' Column 10 holds the father's ID and column 11 the mother's, as
                        ' the comments say. Both are turned into row indices for the next pass up.
                        lParents(m) = GetPersonRowFromID(gArrPerson(10, i))
                        m += 1
                        ReDim Preserve lParents(m)

                    End If

                    ' add mothers
                    If gArrPerson(11, i) <> "" Then
                        bInclude = True
                        lParents(m) = GetPersonRowFromID(gArrPerson(11, i))
                        m += 1
                        ReDim Preserve lParents(m)
                    End If

                    ' A person with neither parent is a top; the ID from column 0, not the row, is
                    ' stored, so lok and later li hold IDs converted to Int32, which needs numeric
                    ' IDs.
                    If Not bInclude Then
                        lok(lok.GetUpperBound(0)) = gArrPerson(0, i)
                        ReDim Preserve lok(lok.GetUpperBound(0) + 1)
                    End If

                Next

                ' li now refers to the old lParents array, and the ReDim gives lParents a fresh
                ' empty array for the next pass.
                li = lParents
                ReDim lParents(0)
            Loop

            ' all relevent people in list now but no marriage info
            iDepth = 0
            ' The bar and Stop button appear only for more than 300 person rows; the Finally block
            ' hides them again on every exit.
            If gArrPerson.GetUpperBound(1) > 300 Then
                bProgress = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If
            ' lok(0) is non-zero when at least one top was found. Otherwise it is the spare slot.
            If lok(0) <> 0 Then
                ' Copies the top IDs into sInclude, the running list of everyone to keep, leaving
                ' the usual empty spare slot.
                For m = 0 To lok.GetUpperBound(0) - 1
                    sInclude(m) = lok(m)
                    ReDim Preserve sInclude(sInclude.GetUpperBound(0) + 1)
                Next
            End If
            ' From here on li holds IDs rather than row numbers.
            li = lok

            ' Down one generation a pass, until a generation has no children and li holds only 0.
            Do While li(0) > 0
                iDepth += 1

                ReDim sOtherInclude(0)
                For n = 0 To li.GetUpperBound(0)
                    If li(n) <> 0 Then
                        sRecord = li(n)
                        ' Children are found by a full scan of rows from 1, comparing the parent
                        ' ID with both parent columns, so each generation costs one scan per
                        ' parent.
                        For m = 1 To gArrPerson.GetUpperBound(1)
                            If gArrPerson(10, m) = sRecord Or gArrPerson(11, m) = sRecord Then
                                sOtherInclude(sOtherInclude.GetUpperBound(0)) = gArrPerson(0, m)
                                ReDim Preserve sOtherInclude(sOtherInclude.GetUpperBound(0) + 1)
                            End If
                        Next
                        If sOtherInclude(sOtherInclude.GetUpperBound(0)) <> "" Then
                            For m = 0 To CInt(sOtherInclude(sOtherInclude.GetUpperBound(0)))
                                Write(1, sOtherInclude(m))
                            Next
                            WriteLine(1)
                        End If

                    End If
                Next

                ' Sorting puts the empty spare entries first and groups repeated children, such as
                ' a child reached through both parents, so comparing with the previous value skips
                ' both empties and duplicates. Example: {"7","5","7",empty} sorts to
                ' {empty,"5","7","7"} and yields li {5,7}.
                Array.Sort(sOtherInclude)
                ReDim li(0)
                strOld = ""
                For m = 0 To sOtherInclude.GetUpperBound(0)
                    If strOld <> sOtherInclude(m) Then
                        strOld = sOtherInclude(m)
                        sInclude(sInclude.GetUpperBound(0)) = strOld
                        ReDim Preserve sInclude(sInclude.GetUpperBound(0) + 1)
                        li(li.GetUpperBound(0)) = strOld
                        ReDim Preserve li(li.GetUpperBound(0) + 1)
                    End If
                Next
                ' Drops the trailing spare slot so the next pass has no 0 after the IDs; when no
                ' child was found li stays {0} and the loop ends.
                If li.GetUpperBound(0) > 0 Then ReDim Preserve li(li.GetUpperBound(0) - 1)

                If bProgress Then
                    ' Example: with 400 person rows, at depth 10 the bar is set to Maximum*10/800,
                    ' an eighth of the way.
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * iDepth / (gArrPerson.GetUpperBound(1) * 2)
                    ' DoEvents lets a click on the Stop button set gbStop; leaving with Exit Sub
                    ' still runs the Finally block, but nothing is saved.
                    My.Application.DoEvents()
                    If gbStop Then Exit Sub
                End If

            Loop


            ' Runs only when at least one ID was collected beyond the spare slot; otherwise no
            ' data files are rewritten and only the picture-link copy below runs.
            If sInclude.GetUpperBound(0) > 0 Then

                ' add marriages to sOtherInclude
                Array.Sort(sInclude)
                strOld = ""
                For m = 0 To sInclude.GetUpperBound(0)
                    If strOld = sInclude(m) Then
                        sInclude(m) = ""
                    Else
                        strOld = sInclude(m)
                    End If
                Next
                Array.Sort(sInclude)
                Array.Reverse(sInclude)
                m = 0
                Do While Not sInclude(m) = ""
                    m += 1
                Loop
                ReDim Preserve sInclude(m)

                ReDim sOtherInclude(0)
                ' lpt0 is fixed first. An appended partner is searched only when it lands in the
                ' slot at lpt0, the original spare; later additions are kept but not searched for
                ' their own marriages.
                lpt0 = sInclude.GetUpperBound(0)
                For lpt = 0 To lpt0
                    lpt1 = gArrMarriage.GetUpperBound(1)
                    For m = 0 To lpt1
                        ' Columns 1 and 2 of a marriage hold the two partners' IDs and column 0
                        ' holds its own ID; a match on either side keeps the marriage and adds the
                        ' other partner to sInclude.
                        If sInclude(lpt) = gArrMarriage(1, m) Then
                            sOtherInclude(sOtherInclude.GetUpperBound(0)) = gArrMarriage(0, m)
                            ReDim Preserve sOtherInclude(sOtherInclude.GetUpperBound(0) + 1)
                            sInclude(sInclude.GetUpperBound(0)) = gArrMarriage(2, m)
                            ReDim Preserve sInclude(sInclude.GetUpperBound(0) + 1)
                        End If
                        If sInclude(lpt) = gArrMarriage(2, m) Then
                            sOtherInclude(sOtherInclude.GetUpperBound(0)) = gArrMarriage(0, m)
                            ReDim Preserve sOtherInclude(sOtherInclude.GetUpperBound(0) + 1)
                            sInclude(sInclude.GetUpperBound(0)) = gArrMarriage(1, m)
                            ReDim Preserve sInclude(sInclude.GetUpperBound(0) + 1)
                        End If
                    Next
                Next

                Array.Sort(sOtherInclude)
                strOld = ""
                lpt0 = sOtherInclude.GetUpperBound(0)
                For lpt = 0 To lpt0
                    If strOld = sOtherInclude(lpt) Then
                        sOtherInclude(lpt) = ""
                    Else
                        strOld = sOtherInclude(lpt)
                    End If
                Next
                Array.Sort(sOtherInclude)
                Array.Reverse(sOtherInclude)
                lpt = 0
                Do While Not (sOtherInclude(lpt) = "")
                    lpt += 1
                Loop
                ReDim Preserve sOtherInclude(lpt)

                ' Each marriage row is compared with every kept marriage ID, and matching rows are
                ' copied whole, columns 0 to 7, in their original order.
                lpt1 = gArrMarriage.GetUpperBound(1)
                For lpt = 0 To lpt1
                    strOld = gArrMarriage(0, lpt)
                    lpt2 = sOtherInclude.GetUpperBound(0)
                    For lpt0 = 0 To lpt2
                        If sOtherInclude(lpt0) = strOld Then
                            For m = 0 To 7
                                arrMarrSave0(m, arrMarrSave0.GetUpperBound(1)) = gArrMarriage(m, lpt)
                            Next
                            ReDim Preserve arrMarrSave0(7, arrMarrSave0.GetUpperBound(1) + 1)
                        End If
                    Next
                Next
                ' Removes the spare column; if nothing matched, the second dimension becomes
                ' empty.
                ReDim Preserve arrMarrSave0(7, arrMarrSave0.GetUpperBound(1) - 1)

                ' add Others to OtherInclude
                ReDim sOtherInclude(0)
                ' gArrOther is searched like the marriages, with columns 1 and 2 compared against
                ' sInclude and column 0 kept as its ID; this time the bound covers all partners
                ' added above.
                lpt0 = sInclude.GetUpperBound(0)
                For lpt = 0 To lpt0
                    lpt1 = gArrOther.GetUpperBound(1)
                    For m = 0 To lpt1
                        If sInclude(lpt) = gArrOther(1, m) Then
                            sOtherInclude(sOtherInclude.GetUpperBound(0)) = gArrOther(0, m)
                            ReDim Preserve sOtherInclude(sOtherInclude.GetUpperBound(0) + 1)
                            sInclude(sInclude.GetUpperBound(0)) = gArrOther(2, m)
                            ReDim Preserve sInclude(sInclude.GetUpperBound(0) + 1)
                        End If
                        If sInclude(lpt) = gArrOther(2, m) Then
                            sOtherInclude(sOtherInclude.GetUpperBound(0)) = gArrOther(0, m)
                            ReDim Preserve sOtherInclude(sOtherInclude.GetUpperBound(0) + 1)
                            sInclude(sInclude.GetUpperBound(0)) = gArrOther(1, m)
                            ReDim Preserve sInclude(sInclude.GetUpperBound(0) + 1)
                        End If
                    Next
                Next

                Array.Sort(sOtherInclude)
                strOld = ""
                lpt1 = sOtherInclude.GetUpperBound(0)
                For lpt = 0 To lpt1
                    If strOld = sOtherInclude(lpt) Then
                        sOtherInclude(lpt) = ""
                    Else
                        strOld = sOtherInclude(lpt)
                    End If
                Next
                Array.Sort(sOtherInclude)
                Array.Reverse(sOtherInclude)
                lpt = 0
                Do While Not sOtherInclude(lpt) = ""
                    lpt += 1
                Loop
                ReDim Preserve sOtherInclude(lpt)

                lpt1 = gArrOther.GetUpperBound(1)
                For lpt = 0 To lpt1
                    strOld = gArrOther(0, lpt)
                    lpt2 = sOtherInclude.GetUpperBound(0)
                    For lpt0 = 0 To lpt2
                        If sOtherInclude(lpt0) = strOld Then
                            For m = 0 To 7
                                arrOtherSave0(m, arrOtherSave0.GetUpperBound(1)) = gArrOther(m, lpt)
                            Next
                            ReDim Preserve arrOtherSave0(7, arrOtherSave0.GetUpperBound(1) + 1)
                        End If
                    Next
                Next
                ReDim Preserve arrOtherSave0(7, arrOtherSave0.GetUpperBound(1) - 1)


                ' Final dedupe of sInclude; unlike the earlier passes it trims to lpt - 1 and
                ' leaves no spare slot, so the loops below treat every entry as a real ID.
                Array.Sort(sInclude)
                strOld = ""
                lpt1 = sInclude.GetUpperBound(0)
                For lpt = 0 To lpt1
                    If strOld = sInclude(lpt) Then
                        sInclude(lpt) = ""
                    Else
                        strOld = sInclude(lpt)
                    End If
                Next
                Array.Sort(sInclude)
                Array.Reverse(sInclude)
                lpt = 0
                Do While Not sInclude(lpt) = ""
                    lpt += 1
                Loop
                ReDim Preserve sInclude(lpt - 1)


                ' Copies full person rows, columns 0 to 18, for every kept ID, keeping the order
                ' of gArrPerson.
                lpt1 = gArrPerson.GetUpperBound(1)
                For lpt = 0 To lpt1
                    strOld = gArrPerson(0, lpt)
                    lpt2 = sInclude.GetUpperBound(0)
                    For lpt0 = 0 To lpt2
                        If sInclude(lpt0) = strOld Then
                            For n = 0 To 18
                                arrPersonSave(n, arrPersonSave.GetUpperBound(1)) = gArrPerson(n, lpt)
                            Next
                            ReDim Preserve arrPersonSave(18, arrPersonSave.GetUpperBound(1) + 1)
                        End If
                    Next
                Next
                ReDim Preserve arrPersonSave(18, arrPersonSave.GetUpperBound(1) - 1)

                ' sSourcesInclude lists the IDs of the copied people; it is used both to prune
                ' parent links and to filter person-source links.
                ReDim sSourcesInclude(0)
                lpt0 = arrPersonSave.GetUpperBound(1)
                For lpt = 0 To lpt0
                    sSourcesInclude(lpt) = arrPersonSave(0, lpt)
                    ReDim Preserve sSourcesInclude(sSourcesInclude.GetUpperBound(0) + 1)
                Next
                ReDim Preserve sSourcesInclude(sSourcesInclude.GetUpperBound(0) - 1)

                lpt0 = arrPersonSave.GetUpperBound(1)
                ' Example: if a kept child has father ID 12 but 12 is not in sSourcesInclude,
                ' column 10 becomes empty, so the extracted data holds no reference to a person it
                ' lacks.
                For lpt = 0 To lpt0 ' remove parents who are not included
                    strOld = arrPersonSave(10, lpt)
                    arrPersonSave(10, lpt) = ""
                    lpt1 = sSourcesInclude.GetUpperBound(0)
                    For lpt2 = 0 To lpt1
                        If sSourcesInclude(lpt2) = strOld Then
                            arrPersonSave(10, lpt) = strOld
                            Exit For
                        End If
                    Next
                    strOld = arrPersonSave(11, lpt)
                    arrPersonSave(11, lpt) = ""
                    lpt1 = sSourcesInclude.GetUpperBound(0)
                    For lpt2 = 0 To lpt1
                        If sSourcesInclude(lpt2) = strOld Then
                            arrPersonSave(11, lpt) = strOld
                            Exit For
                        End If
                    Next
                Next

                m = arrPersonSave.GetUpperBound(1)
                ' The global arrays are replaced before each save, so the Save routines see only
                ' the extracted rows, placed from row 1 with row 0 empty; person columns 0 to 17
                ' are copied and column 18 is left empty.
                ReDim gArrPerson(18, m + 1)
                lpt0 = m
                For lpt = 0 To lpt0
                    For n = 0 To 17
                        gArrPerson(n, lpt + 1) = arrPersonSave(n, lpt)
                    Next
                Next

                SavePersonXML()

                ' save new marriage xml file
                m = arrMarrSave0.GetUpperBound(1)
                ' gArrMarriage is rebuilt with columns 0 to 6 but only 0 to 4 are filled;
                ' gArrOther below gets columns 0 to 7 with only 0 to 5 filled.
                ReDim gArrMarriage(6, m + 1)
                lpt0 = m
                For lpt = 0 To lpt0
                    For n = 0 To 4
                        gArrMarriage(n, lpt + 1) = arrMarrSave0(n, lpt)
                    Next
                Next

                SaveMarriageXML()

                ' save new other xml file
                m = arrOtherSave0.GetUpperBound(1)
                ReDim gArrOther(7, m + 1)
                lpt0 = m
                For lpt = 0 To lpt0
                    For n = 0 To 5
                        gArrOther(n, lpt + 1) = arrOtherSave0(n, lpt)
                    Next
                Next

                SaveOtherXML()

                ' save new linkpeoplesources file
                m = gArrLinkPersonSource.GetUpperBound(1)
                ' Link rows are not removed: a row whose person ID in column 0 is not a kept
                ' person has that column blanked and stays in place. Row 0 is skipped.
                bFound = False
                lpt = sSourcesInclude.GetUpperBound(0)
                lpt0 = m
                For lpt1 = 1 To lpt0
                    lpt2 = lpt
                    For n = 0 To lpt2
                        If gArrLinkPersonSource(0, lpt1) = sSourcesInclude(n) Then
                            bFound = True
                            Exit For
                        End If
                    Next
                    If bFound Then
                        ' this is a good link
                    Else
                        gArrLinkPersonSource(0, lpt1) = ""
                    End If
                    bFound = False
                Next

                SaveLinkPeopleSourcesXML()

                ' save sources xml file with links only to files we have got
                bFound = False
                ' A source survives only if some link row with a non-empty person column names it
                ' in column 1; otherwise its ID in column 0 is blanked, which depends on the link
                ' blanking just above.
                m = gArrSource.GetUpperBound(1)
                lpt = gArrLinkPersonSource.GetUpperBound(1)
                lpt0 = m
                For lpt1 = 1 To lpt0
                    lpt2 = lpt
                    For n = 1 To lpt2
                        If gArrSource(0, lpt1) = gArrLinkPersonSource(1, n) Then
                            If gArrLinkPersonSource(0, n) <> "" Then
                                bFound = True
                                Exit For
                            End If
                        End If
                    Next

                    If bFound Then
                        ' this is a good link
                    Else
                        gArrSource(0, lpt1) = ""
                    End If
                    bFound = False
                Next

                SaveSourceXML()
                ' gArrSource is reloaded by ReadSourceXML before the file copy below reads it.
                ReadSourceXML()

                ' copy only required sources to new file
                m = gArrSource.GetUpperBound(1)
                lpt0 = m
                For lpt = 0 To lpt0
                    ' Column 1 of a source holds a file name relative to the family folder; the
                    ' target must not already exist, or CopyFile throws and control passes to the
                    ' Catch.
                    If My.Computer.FileSystem.FileExists(strOldPath & gArrSource(1, lpt)) Then
                        My.Computer.FileSystem.CopyFile(strOldPath & gArrSource(1, lpt),
                                                        gsFamilyPath & gArrSource(1, lpt))
                    End If
                Next


            End If

            ' copy the links required to new file
            Dim sRow As String = ""
            ' Runs even when the If above was skipped, in which case arrPersonSave holds only its
            ' initial empty row. Picture names come from person columns 4 and 2 and the ID, e.g.
            ' "X Y id12.jpg" in the links folder, and each of .jpg, .jpeg and .gif is copied if
            ' present.
            m = arrPersonSave.GetUpperBound(1)
            lpt0 = m
            For lpt = 0 To lpt0
                sRow = arrPersonSave(4, lpt) & " " & _
                    arrPersonSave(2, lpt) & " id" & arrPersonSave(0, lpt)
                If My.Computer.FileSystem.FileExists(strOldPath & "links\" & sRow & ".jpg") Then
                    My.Computer.FileSystem.CopyFile(strOldPath & "links\" & sRow & ".jpg", _
                                                gsFamilyPath & "links\" & sRow & ".jpg")
                End If
                If My.Computer.FileSystem.FileExists(strOldPath & "links\" & sRow & ".jpeg") Then
                    My.Computer.FileSystem.CopyFile(strOldPath & "links\" & sRow & ".jpeg", _
                                                gsFamilyPath & "links\" & sRow & ".jpeg")
                End If
                If My.Computer.FileSystem.FileExists(strOldPath & "links\" & sRow & ".gif") Then
                    My.Computer.FileSystem.CopyFile(strOldPath & "links\" & sRow & ".gif", _
                                                gsFamilyPath & "links\" & sRow & ".gif")
                End If
            Next


        Catch ex As Exception
            ' Any error, including a failed copy, ends the whole extraction with a message; files
            ' already saved stay written.
            MsgBox(Err.Description)
        Finally
            ' Finally runs after errors, after Exit Sub on Stop, and on success, so the progress
            ' controls are hidden again on every path.
            Form1.ProgressBar1.Visible = False
            Form1.btnStop.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Offers to clear other locks first, then writes this session's own lock, so OtherLocksExist
    ''' runs before the new lock exists and does not see it.
    ''' </summary>
    Public Sub CreateEmptyLock()
        ' when someone opens a file a lock is placed on the folder to warn off others
        Dim bFlag As Boolean
        Dim iFNum As Integer
        Try

            bFlag = OtherLocksExist()

            If bFlag Then
                If MsgBox("This file is possibly in use by another user, or in use" & vbCrLf &
                          "in another window. If you're confident that you are" & vbCrLf &
                          "the only user you can remove the other locks." & vbCrLf &
                          vbCrLf & _
                          "There is no risk if you are the only current user." & vbCrLf &
                          vbCrLf &
                          "Do you want to remove the other locks?", _
                          (MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.Question),
                          MB) _
                = MsgBoxResult.Yes Then DestroyAllLocks()
            End If

            ' The stamp is 16 digits: year, month, day, hour, minute, second and hundredths.
            ' giFileNum must keep it until DestroyEmptyLock rebuilds the same name.
            giFileNum = CStr(Format(Now, "yyyyMMddHHmmssff"))

            ' FreeFile returns a file number not currently open, so this write does not clash with
            ' other open file numbers.
            iFNum = FreeFile()
            FileOpen(iFNum, gsFamilyPath & "~lock" & giFileNum & ".lck", OpenMode.Output)
            Write(iFNum, "This file thinks that the family is being edited. If this is not the case this file may be deleted.")
            FileClose(iFNum)

        Catch ex As Exception
            MsgBox(Err.Description & Err.Number,,"On Create Lock")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only this session's lock, rebuilt from giFileNum; File.Delete raises no error when
    ''' the file itself is missing, so it also runs cleanly when no lock was made.
    ''' </summary>
    Public Sub DestroyEmptyLock()
        Try
            System.IO.File.Delete(gsFamilyPath & "~lock" & giFileNum & ".lck")
            ' if ephemeral.xml exists then delete
            System.IO.File.Delete(gsFamilyPath & "ephemeral.xml")
        Catch ex As Exception
            MsgBox(Err.Description & Err.Number,,"On Destroy Lock")
        End Try
    End Sub

    ''' <summary>
    ''' Searches gsFamilyPath and all its subfolders, testing the full path, so a file under a
    ''' folder whose name contains "~lock" also counts. InStr returns the match position, and any
    ''' non-zero position counts as True. Errors are swallowed and the value set so far is returned.
    ''' </summary>
    Public Function OtherLocksExist() As Boolean
        Dim filename As String
        Try
            OtherLocksExist = False
            For Each filename In My.Computer.FileSystem.GetFiles(gsFamilyPath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If InStr(filename, "~lock") Then OtherLocksExist = True
            Next
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Deletes every file whose full path contains "~lock", including this session's own lock; the
    ''' first error ends the loop silently, leaving later locks in place.
    ''' </summary>
    Public Sub DestroyAllLocks()
        Dim filename As String
        Try
            For Each filename In My.Computer.FileSystem.GetFiles(gsFamilyPath, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                If InStr(filename, "~lock") Then System.IO.File.Delete(filename)
            Next
        Catch ex As Exception

        End Try
    End Sub



    'XML FILES
    Public Sub CreateEmptyPersonXML()
        ' Writes a people file holding only the empty row 0, and only when none exists, so an
        ' existing file is not replaced here; errors are ignored.
        Try
            If Not My.Computer.FileSystem.FileExists(gsFamilyPath & "people.xml") Then
                ' create empty record
                ReDim gArrPerson(18, 0)
                SavePersonXML()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Len of Nothing is 0, so Nothing returns "". The replacement texts contain no quote
    ''' characters, so the order of the replacements does not change the result.
    ''' </summary>
    Public Function StripQuotes(ByVal sin As String) As String
        Dim s As String
        If Len(sin) = 0 Then
            StripQuotes = ""
        Else
            s = Replace(sin, "'", "&rsquo;")
            s = Replace(s, """", "&quot;")
            ' Only CR LF pairs become <br>; a lone CR or LF passes through unchanged. Worked
            ' example: "it's" becomes "it&rsquo;s".
            s = Replace(s, vbCrLf, "<br>")
            StripQuotes = s
        End If
    End Function


    ''' <summary>
    ''' gbReadOnly makes the warning appear once; after the flag is set, later calls only return.
    ''' </summary>
    Public Sub DoError5()
        ' advise about read only folder
        If Not gbReadOnly Then
            MsgBox("It seems that your folder is Read Only." & vbCrLf & _
                   "You will not be able to save any changes.", _
                   MsgBoxStyle.Information, MB)
            gbReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps scanning after a match, so each clash shows its own message, and returns True when
    ''' none is found. An empty sUUID matches every other row whose column 16 is empty. On an error,
    ''' the value set before it is returned.
    ''' </summary>
    Public Function CheckNotDuplicateUUIDThis(ByVal sUUID As String) As Boolean
        Dim m As Int32
        Dim iUUIDCol As Int32
        Try
            ' Column 16 holds the UUID. Row 0 and the person on screen (giFocalRow) are not checked.
            iUUIDCol = 16
            CheckNotDuplicateUUIDThis = True
            For m = 1 To gArrPerson.GetUpperBound(1)
                If m <> giFocalRow And gArrPerson(iUUIDCol, m) = sUUID Then
                    CheckNotDuplicateUUIDThis = False
                    MsgBox(gArrPerson(4, m) & " " & gArrPerson(2, m) & " (ID " & gArrPerson(0, m) & ") already has this UUID" & vbCrLf & _
                           "Two people cannot have the same UUID.", MsgBoxStyle.Exclamation, MB)
                End If
            Next
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Function

End Module
