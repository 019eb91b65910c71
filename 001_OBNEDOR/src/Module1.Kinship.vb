Imports System.IO

Partial Module Module1

#Region "File Folder Code"

    Public Function GetYearFormat() As Boolean
        Dim sPath As String = gsFilePath & "year.cfg"
        Dim sIn As String
        Dim iPos As Integer
        Dim sLeft As String

        Try

            GetYearFormat = False

            If System.IO.File.Exists(sPath) = True Then

                ' File number 2 is fixed, and FileOpen fails if that number is already open
                ' elsewhere; the Catch only shows the message, and the result stays False.
                FileOpen(2, sPath, OpenMode.Input)
                Do While EOF(2) = False
                    sIn = LineInput(2)

                    ' Only the text before the first '=' is the key, so a line with no '=' (iPos
                    ' 0) or one starting with '=' (iPos 1) is skipped. The header that
                    ' SaveYearFormat writes, "[Year Format 0=Left 1=Right]", yields the key "[Year
                    ' Format 0" and is ignored.
                    iPos = InStr(1, sIn, "=")
                    If iPos > 1 Then
                        sLeft = Mid(sIn, 1, iPos - 1)
                        Select Case sLeft
                            Case "YearPos"
                                ' giYearPos takes whatever Val reads, even a value outside 0..1:
                                ' "YearPos=7" stores 7 but leaves the result False, while
                                ' "YearPos=abc" gives Val 0 and so returns True. Once any YearPos
                                ' line passes, the result stays True even if a later line
                                ' overwrites giYearPos.
                                giYearPos = Val(Trim(Mid(sIn, iPos + 1)))
                                If giYearPos = 0 Or giYearPos = 1 Then
                                    GetYearFormat = True
                                End If
                        End Select
                    End If
                Loop
                FileClose(2)
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Writes update.cnf as a header plus "Check=" and the next check date in yyyyMMdd form. True
    ''' schedules it 7 days from now and False one calendar month from now, so a run on day 15 gives
    ''' day 22 of the same month or day 15 of the next.
    ''' </summary>
    Public Sub SaveUpdateVersion(boo As Boolean)
        'c:\users\Public\Documents\My Apps\XYF\update.cnf
        Try
            ' Output mode replaces any existing update.cnf, so only the latest choice is kept.
            FileOpen(7, gsFilePath & "update.cnf", OpenMode.Output)
            PrintLine(7, "[Check for latest version when]")
            Dim dateValue As Date
            If boo = True Then
                dateValue = DateAdd(DateInterval.Day, 7, Now())
                PrintLine(7, "Check=" & Format(dateValue, "yyyyMMdd"))
            Else
                dateValue = DateAdd(DateInterval.Month, 1, Now())
                PrintLine(7, "Check=" & Format(dateValue, "yyyyMMdd"))
            End If
            FileClose(7)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Maps one of four exact prompt strings to an offset from now and stores the result as
    ''' "Last=yyyyMMdd" in message.cnf, replacing the file.
    ''' </summary>
    Public Sub SaveLastMessage(str As String)
        Try

            Dim dateValue As Date
            ' Text matching none of the four cases leaves dateValue at the Date default, so
            ' "Last=00010101" is written.
            Select Case str
                Case "Check again tomorrow" : dateValue = DateAdd(DateInterval.Day, 1, Now())
                Case "Check again next week" : dateValue = DateAdd(DateInterval.Day, 7, Now())
                Case "Check again next month" : dateValue = DateAdd(DateInterval.Month, 1, Now())
                Case "Check again in 3 months" : dateValue = DateAdd(DateInterval.Month, 3, Now())
            End Select

            Dim strDate As String = Format(dateValue, "yyyyMMdd")
            FileOpen(8, gsFilePath & "message.cnf", OpenMode.Output)
            PrintLine(8, "[Check for message on startup: date as YYYYMMDD (20001122 will force check next time)]")
            PrintLine(8, "Last=" & strDate)
            FileClose(8)
        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Replaces topmost.cnf with a header line and either "Topmost=True" or "Topmost=False", in the
    ''' same key=value layout as the other settings files.
    ''' </summary>
    Public Sub SaveTopmost(boo As Boolean)
        Try
            FileOpen(6, gsFilePath & "topmost.cnf", OpenMode.Output)
            PrintLine(6, "[Topmost: True or False]")
            If boo = True Then
                PrintLine(6, "Topmost=True")
            Else
                PrintLine(6, "Topmost=False")
            End If
            FileClose(6)
        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes year.cfg in the key=value form that GetYearFormat reads back. The value is stored as
    ''' given, so a position other than 0 or 1 is saved but makes GetYearFormat return False.
    ''' </summary>
    Public Sub SaveYearFormat(iYearPos As Integer)

        Try
            'iYearPos: LEFT=0, RIGHT=1
            FileOpen(1, gsFilePath & "year.cfg", OpenMode.Output)
            PrintLine(1, "[Year Format 0=Left 1=Right]")
            PrintLine(1, "YearPos=" & iYearPos)

            FileClose(1)
        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try


    End Sub

#End Region
#Region "Utilities"
    ''' <summary>
    ''' Returns the first run of four consecutive characters that IsNumeric accepts, scanning left
    ''' to right; any other character resets the run. "abt 1845-1850" gives "1845", "18456" also
    ''' gives "1845" because the scan stops at the fourth digit, and "12 May 183" has no such run
    ''' and gives a single space.
    ''' </summary>
    Public Function GetYear(sIn As String) As String
        Try
            Dim iLoop As Integer
            Dim iMatch As Integer = 0
            ' A null input fails here and the Catch returns "-". An empty string has upper bound
            ' -1, so the loop never runs and " " is returned.
            Dim arr As Char() = sIn.ToCharArray()
            Dim iUpper As Integer = arr.GetUpperBound(0)
            Dim tmp As String = ""

            GetYear = " "
            iLoop = 0
            Do While iLoop <= iUpper
                If IsNumeric(arr(iLoop)) = True Then
                    tmp = tmp & arr(iLoop)
                    iMatch += 1
                Else
                    tmp = ""
                    iMatch = 0
                End If

                If iMatch >= 4 Then
                    GetYear = tmp
                    Exit Do
                End If

                iLoop += 1
            Loop
        Catch ex As Exception
            GetYear = "-"
        End Try
    End Function

    ''' <summary>
    ''' Reads folder.cnf as one UTF-8 string rather than line by line, so the value is everything
    ''' after the first '=', trimmed. Returns "" when the file is missing or the key is not exactly
    ''' "UserFolder".
    ''' </summary>
    Public Function GetUserFolder() As String

        Dim sPath As String = gsFamilyPath & "folder.cnf"
        Dim sIn As String
        Dim iPos As Integer
        Dim sLeft As String

        GetUserFolder = ""

        Try
            If IO.File.Exists(sPath) = True Then
                sIn = My.Computer.FileSystem.ReadAllText(sPath, System.Text.Encoding.UTF8)

                iPos = InStr(sIn, "=")
                If iPos > 1 Then
                    sLeft = Mid(sIn, 1, iPos - 1)
                    Select Case sLeft
                        Case "UserFolder"
                            GetUserFolder = Trim(Mid(sIn, iPos + 1))
                    End Select
                End If

            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Overwrites folder.cnf with the single "UserFolder=" entry that GetUserFolder parses. There
    ''' is no Try here, so a write failure reaches the caller.
    ''' </summary>
    Public Sub SaveUserFolder(sFolder As String)
        My.Computer.FileSystem.WriteAllText(gsFamilyPath & "folder.cnf", "UserFolder=" & sFolder, False)
    End Sub
    ''' <summary>
    ''' Copies the whole folder tree at strOldPath into gsFamilyPath, overwriting files of the same
    ''' name. A failure is only reported in a message box.
    ''' </summary>
    Public Sub CreateCopyFile(strOldPath As String)
        Try
            My.Computer.FileSystem.CopyDirectory(strOldPath, gsFamilyPath, True)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' iX is the sideways distance (0 direct line, 2 sibling line, 4, 6 and 8 cousin lines) and iY
    ''' the generation offset, negative for ancestors. These match the grid CreateKinshipArray
    ''' builds: its (4,-1) for a grandparent's child is Uncle/Aunt here. Sex "M" or "F" picks the
    ''' gendered word and anything else the neutral one; cousin labels ignore it.
    ''' </summary>
    Public Function GetRelationshipDesc(iX As Integer, iY As Integer, sSex As String) As String
        Try
            Dim sRelation As String = ""
            Dim sBase As String = ""
            Dim iLevel As Integer = 0

            Select Case iX
                Case 0
                    Select Case iY
                        Case 0 : sRelation = "Focus"
                        Case -1
                            If sSex = "M" Then
                                sRelation = "Father"
                            ElseIf sSex = "F" Then
                                sRelation = "Mother"
                            Else
                                sRelation = "Parent"
                            End If
                        Case 1
                            If sSex = "M" Then
                                sRelation = "Son"
                            ElseIf sSex = "F" Then
                                sRelation = "Daughter"
                            Else
                                sRelation = "Child"
                            End If
                        Case -2
                            If sSex = "M" Then
                                sRelation = "Grandfather"
                            ElseIf sSex = "F" Then
                                sRelation = "Grandmother"
                            Else
                                sRelation = "Grandparent"
                            End If
                        Case 2
                            If sSex = "M" Then
                                sRelation = "Grandson"
                            ElseIf sSex = "F" Then
                                sRelation = "Granddaughter"
                            Else
                                sRelation = "Grandchild"
                            End If
                        Case -3
                            If sSex = "M" Then
                                sRelation = "Great Grandfather"
                            ElseIf sSex = "F" Then
                                sRelation = "Great Grandmother"
                            Else
                                sRelation = "Great Grandparent"
                            End If
                        Case 3
                            If sSex = "M" Then
                                sRelation = "Great Grandson"
                            ElseIf sSex = "F" Then
                                sRelation = "Great Granddaughter"
                            Else
                                sRelation = "Great Grandchild"
                            End If
                        Case Else
                            If iY < 0 Then
                                If sSex = "M" Then
                                    sBase = " Grandfather"
                                ElseIf sSex = "F" Then
                                    sBase = " Grandmother"
                                Else
                                    sBase = " Grandparent"
                                End If
                            Else
                                If sSex = "M" Then
                                    sBase = " Grandson"
                                ElseIf sSex = "F" Then
                                    sBase = " Granddaughter"
                                Else
                                    sBase = " Grandchild"
                                End If
                            End If
                            ' Beyond three generations the number of greats is |iY|-2: iY -5 gives
                            ' iLevel 3 and "Great x3 Grandfather", and iY 4 gives "Great x2
                            ' Grandson".
                            iLevel = Math.Abs(iY) - 2
                            sRelation = "Great" & " x" & iLevel & sBase
                    End Select


                Case 2
                    Select Case iY
                        Case 0
                            If sSex = "M" Then
                                sRelation = "Brother"
                            ElseIf sSex = "F" Then
                                sRelation = "Sister"
                            Else
                                sRelation = "Sibling"
                            End If
                        Case 1
                            If sSex = "M" Then
                                sRelation = "Nephew"
                            ElseIf sSex = "F" Then
                                sRelation = "Niece"
                            Else
                                sRelation = "Niece/Nephew"
                            End If
                        Case 2
                            If sSex = "M" Then
                                sRelation = "Grand-Nephew"
                            ElseIf sSex = "F" Then
                                sRelation = "Grand-Niece"
                            Else
                                sRelation = "Grand-Niece/Nephew"
                            End If
                        Case 3
                            If sSex = "M" Then
                                sRelation = "Great Grand-Nephew"
                            ElseIf sSex = "F" Then
                                sRelation = "Great Grand-Niece"
                            Else
                                sRelation = "Great Grand-Niece/Nephew"
                            End If
                        Case Else
                            sRelation = "other close relative"
                            If sSex = "M" Then
                                sBase = " Grand-Nephew"
                            ElseIf sSex = "F" Then
                                sBase = " Grand-Niece"
                            Else
                                sBase = " Grand-Niece/Nephew"
                            End If
                            ' Same count as the direct line: iY 5 gives "Great x3 Grand-Nephew".
                            iLevel = Math.Abs(iY) - 2
                            sRelation = "Great" & " x" & iLevel & sBase
                    End Select


                Case 4

                    Select Case iY
                        Case -1
                            If sSex = "M" Then
                                sRelation = "Uncle"
                            ElseIf sSex = "F" Then
                                sRelation = "Aunt"
                            Else
                                sRelation = "Aunt/Uncle"
                            End If
                        Case 0
                            sRelation = "First Cousin"
                        ' Other offsets are printed as given, so iY 2 gives "First Cousin, 2x
                        ' removed" and a negative offset keeps its minus sign.
                        Case Else
                            sRelation = "First Cousin, " & iY & "x removed"
                    End Select

                Case 6
                    Select Case iY
                        Case 0 : sRelation = "Second Cousin"
                        ' One or two generations up, a cousin line names the nearer cousin
                        ' removed: (6,-1) is First Cousin, 1x removed, and (8,-2) First Cousin, 2x
                        ' removed.
                        Case -1 : sRelation = "First Cousin, 1x removed"
                        Case 1 : sRelation = "Second Cousin, 1x removed"
                        Case -2
                            If sSex = "M" Then
                                sRelation = "Great Uncle"
                            ElseIf sSex = "F" Then
                                sRelation = "Great Aunt"
                            Else
                                sRelation = "Great Aunt/Uncle"
                            End If
                        Case Else
                            sRelation = "Second Cousin, " & iY & "x removed"
                    End Select

                Case 8
                    Select Case iY
                        Case 0 : sRelation = "Third Cousin"
                        Case -1 : sRelation = "Second Cousin, 1x removed"
                        Case -2 : sRelation = "First Cousin, 2x removed"
                        Case -3
                            If sSex = "M" Then
                                sRelation = "Great x2 Uncle"
                            ElseIf sSex = "F" Then
                                sRelation = "Great x2 Aunt"
                            Else
                                sRelation = "Great x2 Aunt/Uncle"
                            End If
                        Case Else
                            sRelation = "Third Cousin, " & iY & "x removed"
                    End Select

                ' Any other iX, odd values included, only reports the sum: iX 10 with iY 1 gives
                ' "Related at distance 11".
                Case Else
                    sRelation = "Related at distance " & iX + iY
            End Select

            Return sRelation
        Catch ex As Exception
            GetRelationshipDesc = ""
            MsgBox(Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Returns the two parent IDs held in rows 10 and 11 of the person's column. When
    ''' GetPersonRowFromID gives a row not above 0, both slots stay Nothing, which compares equal to
    ''' "" in Visual Basic string comparison, so CreateKinshipArray adds no parent for them.
    ''' </summary>
    Private Function GetParentArray(sMeID As String) As Array
        Try
            Dim tmp(1) As String
            Dim iRow As Integer = GetPersonRowFromID(sMeID)
            If iRow > 0 Then
                tmp(0) = gArrPerson(10, iRow)
                tmp(1) = gArrPerson(11, iRow)
            End If
            Return tmp
        Catch ex As Exception
            MsgBox(Err.Description)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Collects every person whose row 10 or row 11 equals sParentID, as a 2 by n array holding the
    ''' child's ID (row 0) and its row 6 value.
    ''' </summary>
    Private Function GetChildrenArray(sParentID As String) As Array
        Try
            Dim tmp(,) As String = New String(1, 0) {}
            Dim iLoop, iUpper As Integer
            For iLoop = 0 To gArrPerson.GetUpperBound(1)
                If gArrPerson(10, iLoop) = sParentID Or gArrPerson(11, iLoop) = sParentID Then
                    ' Each match fills the current last column and then grows the array by one, so
                    ' one empty spare column always trails the results.
                    iUpper = tmp.GetUpperBound(1)
                    tmp(0, iUpper) = gArrPerson(0, iLoop)
                    tmp(1, iUpper) = gArrPerson(6, iLoop)
                    iUpper += 1
                    ReDim Preserve tmp(1, iUpper)
                End If
            Next
            ' Drops the spare column. Two matches leave iUpper at 2 and final bounds (1,1). No
            ' match leaves iUpper at 0, so the second dimension becomes empty (upper bound -1) and
            ' callers' loops run zero times.
            iUpper -= 1
            ReDim Preserve tmp(1, iUpper)
            Return tmp
        Catch ex As Exception
            MsgBox(Err.Description)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' The IDs of the children of every ID in aParentIDs, in turn, followed by one spare slot, for
    ''' the large page's generations below the centre person. A 0 is a spare slot, not a person.
    ''' </summary>
    Public Function GetChildrenArray(ByVal aParentIDs() As Integer) As Integer()
        ' Starts with one empty slot. Each child is written into the last slot and then a new slot
        ' is appended, so the spare 0 is always last, even when no parent has children.
        Dim aChildren(0) As Integer
        For Each iParentID As Integer In aParentIDs
            ' IDs of 0 or below, such as a spare slot passed back in from an earlier call, are
            ' skipped.
            If iParentID > 0 Then
                ' CStr makes this call resolve to the private String overload. CInt on a
                ' non-numeric ID throws, and with no Try here the exception reaches the caller.
                Dim tmp(,) As String = GetChildrenArray(CStr(iParentID))
                For iLoop As Integer = 0 To tmp.GetUpperBound(1)
                    aChildren(aChildren.GetUpperBound(0)) = CInt(tmp(0, iLoop))
                    ReDim Preserve aChildren(aChildren.GetUpperBound(0) + 1)
                Next
            End If
        Next
        Return aChildren
    End Function
    ''' <summary>
    ''' Builds a 4 by n String array of the focal person's relatives: row 0 ID, row 1 sideways
    ''' distance, row 2 generation (negative for ancestors), row 3 sex. The first phase climbs the
    ''' direct line; the second walks down from every collected person to add descendants and side
    ''' lines. Numbers are stored as strings and compared through implicit conversion.
    ''' </summary>
    Public Function CreateKinshipArray() As Array
        Try
            Dim tmp(,) As String = New String(3, 0) {}
            Dim iIndex As Integer = 0
            Dim iLoop, iParents, iLevel, iYloop, iIndexAtPassStart As Integer
            Dim pArray As Array
            Dim bKeepRunning As Boolean = True
            ' Both phases stop once the array holds more than 2000 rows, and the ancestor phase
            ' also stops once it reaches a generation past -3.
            Dim iMaxRecords As Integer = 2000
            Dim iMaxGenerations As Integer = 3

            ' Column 0 is the focal person at (0,0), with sex taken from row 6 of gArrPerson.
            tmp(0, iIndex) = gArrPerson(0, giFocalRow)
            tmp(1, iIndex) = 0
            tmp(2, iIndex) = 0
            tmp(3, iIndex) = gArrPerson(6, giFocalRow)

            iLevel = 0

            'PARENTS
            Do While bKeepRunning = True

                ' Each pass expands only the rows at iLevel, the lowest generation reached so far,
                ' and appends their parents one generation up with sideways distance 0.
                iIndex = tmp.GetUpperBound(1)

                iYloop = iLevel
                ' The For limit is evaluated once, so parents appended during this pass are not
                ' scanned until the next pass, even though iIndex is reassigned inside.
                For iLoop = 0 To iIndex
                    If tmp(2, iLoop) = iYloop Then
                        pArray = GetParentArray(tmp(0, iLoop))

                        For iParents = 0 To pArray.GetUpperBound(0)
                            If pArray(iParents) <> "" Then
                                iIndex = tmp.GetUpperBound(1) + 1
                                ReDim Preserve tmp(3, iIndex)
                                tmp(0, iIndex) = pArray(iParents)
                                tmp(1, iIndex) = 0
                                tmp(2, iIndex) = iYloop - 1
                                ' Slot 0 comes from row 10 and is stored as "M"; slot 1
                                ' comes from row 11 and is stored as "F".
                                If iParents = 0 Then
                                    tmp(3, iIndex) = "M"
                                Else
                                    tmp(3, iIndex) = "F"
                                End If
                            End If
                        Next
                    End If
                Next

                'find lowest 
                iIndex = tmp.GetUpperBound(1)
                For iLoop = 0 To iIndex
                    ' If this pass added no parent, the lowest generation is still iLevel and the
                    ' phase ends; otherwise the next pass starts from the new lowest level.
                    If tmp(2, iLoop) < iYloop Then iYloop = CInt(tmp(2, iLoop))
                Next
                If iYloop = iLevel Then
                    bKeepRunning = False
                Else
                    iLevel = iYloop
                End If


                ' Worked limit: the pass from -3 adds great-great-grandparents at -4, and -4 < -3
                ' ends the phase, so ancestors reach at most four generations up. Generations only
                ' decrease in this phase, so only the lower bound can fire.
                If iYloop > iMaxGenerations Or iYloop < -iMaxGenerations Or iIndex > iMaxRecords Then bKeepRunning = False
            Loop


            bKeepRunning = True
            'decendants
            Do While bKeepRunning = True

                iIndex = tmp.GetUpperBound(1)
                ' A pass that ends with no more rows than iIndexAtPassStart ends the phase.
                iIndexAtPassStart = iIndex

                ' Every pass rescans all rows from column 0, ancestors included. The duplicate
                ' test below keeps known children, such as the focal person under its own parents,
                ' from being added twice.
                For iLoop = 0 To iIndex

                    pArray = GetChildrenArray(tmp(0, iLoop))

                    For iParents = 0 To pArray.GetUpperBound(1)
                        Dim bMatch As Boolean = False
                        ' This inner test uses the current iIndex, so children added earlier in
                        ' the same pass are matched too.
                        For iYloop = 0 To iIndex
                            If pArray(0, iParents) = tmp(0, iYloop) Then
                                bMatch = True
                                Exit For
                            End If
                        Next
                        If Not bMatch Then
                            iIndex = iIndex + 1
                            ReDim Preserve tmp(3, iIndex)
                            tmp(0, iIndex) = pArray(0, iParents)
                            ' A child of a direct ancestor at generation y<0 gets distance -2y, so
                            ' a parent's other children land at 2 and a grandparent's at 4.
                            ' Children of the focal person or below keep 0, and anyone already off
                            ' the direct line passes their distance down. Example: grandparent
                            ' (0,-2), then uncle (4,-1), then cousin (4,0).
                            If tmp(1, iLoop) = 0 Then
                                If tmp(2, iLoop) < 0 Then
                                    tmp(1, iIndex) = -(2 * tmp(2, iLoop))
                                Else
                                    tmp(1, iIndex) = tmp(1, iLoop)
                                End If
                            Else
                                tmp(1, iIndex) = tmp(1, iLoop)
                            End If
                            tmp(2, iIndex) = tmp(2, iLoop) + 1
                            tmp(3, iIndex) = pArray(1, iParents)
                        End If
                    Next
                    ' The cap is checked only after all of one person's children are added, so the
                    ' array can end somewhat above 2000 rows.
                    If iIndex > iMaxRecords Then Exit For
                Next

                If iIndex > iIndexAtPassStart Then
                Else
                    bKeepRunning = False
                End If

                'stop loop
                If iIndex > iMaxRecords Then bKeepRunning = False

            Loop

            Return tmp
        Catch ex As Exception
            MsgBox(Err.Description)
            Return Nothing
        End Try
    End Function
End Module
