' Writes the in-memory person, marriage and association tables to people.xml, marriages.xml and
' associations.xml. It also provides a duplicate-UUID check, a once-a-day backup folder and a move
' of an old file into a dated folder. Each Save routine calls SaveBackup before its writer
' truncates the target file. Each row is built as text with |L and |R standing for < and >, then
' the whole row is escaped, so angle brackets and ampersands in the data become entities while the
' markers become real tags. Saving also stamps empty UUID and LastModified cells back into the
' global arrays, so those values outlive the save.
Imports System.IO
Imports System.Text
Imports System.Xml


Partial Module Module1

    '================================================================================
    Public Function CheckNotDuplicateUUID() As Boolean
        ' Compares column 16 of every pair of person rows from row 1 upward and returns False when
        ' any non-empty UUID occurs twice; row 0 is never checked. With three rows sharing one
        ' UUID, pairs (a,b), (a,c) and (b,c) each raise a message, so three boxes appear. Each
        ' person is named by columns 4 and 2, which SavePersonXML writes as GivenNames and
        ' FamilyName.
        Try
            Dim i As Integer
            Dim j As Integer = 0
            Dim UUIDcol As Integer = 16
            Dim sUUID As String = ""
            ' Set before the loops, so an exception inside them still returns True unless a
            ' duplicate was already found.
            CheckNotDuplicateUUID = True

            For j = 1 To gArrPerson.GetUpperBound(1)
                sUUID = gArrPerson(UUIDcol, j)
                ' Each pair is compared once and every matching pair is reported. An empty UUID
                ' is not compared with others.
                For i = j + 1 To gArrPerson.GetUpperBound(1)
                    If sUUID <> "" AndAlso gArrPerson(UUIDcol, i) = sUUID Then
                        CheckNotDuplicateUUID = False
                        MsgBox(gArrPerson(4, j) & " " & gArrPerson(2, j) & " and " & gArrPerson(4, i) & " " & gArrPerson(2, i) & _
                        " have the same UUID" & vbCrLf & _
                        "This is a serious problem that needs fixing." & vbCrLf & _
                        "Two people cannot have the same UUID.", vbExclamation, MB)
                    End If
                Next
            Next
        Catch ex As Exception
            ' The error is shown, not rethrown, so callers only see the return value.
            MsgBox(Err.Description)
        End Try
    End Function
    '================================================================================
    Public Sub MoveAfterConversionToXML(ByVal fName As String)
        ' Moves fName out of the family folder into a folder named with today's date, creating
        ' that folder first. If the file is absent, nothing happens. MoveFile without an overwrite
        ' argument raises an error when today's folder already holds a file of that name, and the
        ' Catch below only shows it.
        Try
            Dim sFolder As String = gsFamilyPath & "XY last xyt before XML " & Format(Now, "yyyy-MM-dd") & "\"
            If Not Directory.Exists(sFolder) Then Directory.CreateDirectory(sFolder)
            If My.Computer.FileSystem.FileExists(gsFamilyPath & fName) Then
                My.Computer.FileSystem.MoveFile(gsFamilyPath & fName, sFolder & fName)
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    '================================================================================
    Public Sub SaveBackup()
        ' Copies whichever of the five XML files exist into a dated backup folder and skips the
        ' missing ones. Every Save routine calls this before opening its writer, so the copies
        ' hold the files as they were before that day's first save.
        Try
            Dim sFolder As String = gsFamilyPath & "XY backup XML " & Format(Now, "yyyy-MM-dd") & "\"
            ' The folder's existence is the only once-a-day flag. If the folder is made but a copy
            ' then fails, no later save that day tries the copies again.
            If Not Directory.Exists(sFolder) Then
                'There'll only be a backup done the first time on any day that the XML is saved
                Directory.CreateDirectory(sFolder)

                If My.Computer.FileSystem.FileExists(gsFamilyPath & "people.xml") Then
                    My.Computer.FileSystem.CopyFile(gsFamilyPath & "people.xml", sFolder & "people.xml")
                End If
                If My.Computer.FileSystem.FileExists(gsFamilyPath & "marriages.xml") Then
                    My.Computer.FileSystem.CopyFile(gsFamilyPath & "marriages.xml", sFolder & "marriages.xml")
                End If
                If My.Computer.FileSystem.FileExists(gsFamilyPath & "sources.xml") Then
                    My.Computer.FileSystem.CopyFile(gsFamilyPath & "sources.xml", sFolder & "sources.xml")
                End If
                If My.Computer.FileSystem.FileExists(gsFamilyPath & "associations.xml") Then
                    My.Computer.FileSystem.CopyFile(gsFamilyPath & "associations.xml", sFolder & "associations.xml")
                End If
                If My.Computer.FileSystem.FileExists(gsFamilyPath & "linkpeoplesources.xml") Then
                    My.Computer.FileSystem.CopyFile(gsFamilyPath & "linkpeoplesources.xml", sFolder & "linkpeoplesources.xml")
                End If

            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    '================================================================================
    Public Sub SavePersonXML()
        ' Overwrites people.xml with every person row whose ID is non-empty, showing progress on
        ' Form1, and then calls MakeGarrID2 and Form1.ShowXML.
        Try
            Dim i As Integer
            Dim Icol As Integer
            Dim sFile As String = gsFamilyPath & "people.xml"
            Dim strOut As String
            Dim sTagName As String

            SaveBackup()
            ' Row 0 of this table holds a gArrPerson column as text and row 1 holds its tag name;
            ' entries 0 to 14 are filled. Tag order differs from column order, for example entry 4
            ' writes column 5 as PlaceOfBirth.
            Dim ArrXMLFields(1, 18) As String

            ArrXMLFields(0, 0) = "0" : ArrXMLFields(1, 0) = "ID"
            ArrXMLFields(0, 1) = "2" : ArrXMLFields(1, 1) = "FamilyName"
            ArrXMLFields(0, 2) = "4" : ArrXMLFields(1, 2) = "GivenNames"
            ArrXMLFields(0, 3) = "6" : ArrXMLFields(1, 3) = "Sex"
            ArrXMLFields(0, 4) = "5" : ArrXMLFields(1, 4) = "PlaceOfBirth"
            ArrXMLFields(0, 5) = "7" : ArrXMLFields(1, 5) = "DateOfBirth"
            ArrXMLFields(0, 6) = "12" : ArrXMLFields(1, 6) = "PlaceOfDeath"
            ArrXMLFields(0, 7) = "9" : ArrXMLFields(1, 7) = "DateOfDeath"
            ArrXMLFields(0, 8) = "10" : ArrXMLFields(1, 8) = "IDofFather"
            ArrXMLFields(0, 9) = "11" : ArrXMLFields(1, 9) = "IDofMother"
            ArrXMLFields(0, 10) = "14" : ArrXMLFields(1, 10) = "Notes"
            ArrXMLFields(0, 11) = "1" : ArrXMLFields(1, 11) = "LevelOfHide"
            ArrXMLFields(0, 12) = "13" : ArrXMLFields(1, 12) = "BriefNote"
            ArrXMLFields(0, 13) = "15" : ArrXMLFields(1, 13) = "PrivateNotes"
            ArrXMLFields(0, 14) = "3" : ArrXMLFields(1, 14) = "CustomFields"

            Dim bUpdateForm As Boolean = True
            ' The stop button is hidden; the loop below checks no stop flag.
            Form1.ProgressBar1.Visible = True : Form1.btnStop.Visible = False
            ' Opened with append False, so people.xml is emptied here; SaveBackup has already run.
            Dim DBOpen As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sFile, False)
            strOut = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & _
                "<!-- You may edit the text but DO NOT alter any XML tags except within CustomFields. -->" & vbLf & _
                "<!-- CustomFields is for other fields extending your data in your own XML. -->" & vbLf & _
                "<people>"

            Using DBOpen
                ' This is the StreamWriter.WriteLine(format, arg) overload: the string is read as
                ' a format string and False or True is just an unused argument, not a flag. The
                ' header holds no braces, so it is written unchanged.
                DBOpen.WriteLine(strOut, False)
                strOut = ""

                ' Rows start at 1. When the upper bound is 0 the loop body never runs, which also
                ' keeps the progress division below from dividing by zero.
                Dim MaxRec As Integer = gArrPerson.GetUpperBound(1)
                For j As Integer = 1 To MaxRec
                    ' A row with an empty ID leaves strOut empty, so nothing is written for it,
                    ' but the progress bar still advances.
                    If gArrPerson(0, j) <> "" Then

                        Icol = 0 : sTagName = "ID"
                        ' The ID goes out as an attribute of the person element rather than as a
                        ' child tag, unlike the ten fields that follow.
                        strOut = "|Lperson ID=" & """" & gArrPerson(Icol, j) & """" & "|R" & vbLf
                        ' Entries 1 to 10 are plain fields. Entries 11 to 13 go
                        ' inside DisplayOptions and 14 is CustomFields, so the loop bounds must
                        ' change together with the table.
                        For i = 1 To 10
                            Icol = CInt(ArrXMLFields(0, i))
                            sTagName = ArrXMLFields(1, i)
                            strOut = strOut & "|L" & sTagName & "|R" & gArrPerson(Icol, j) & "|L/" & sTagName & "|R" & vbLf
                        Next
                        'UUID must be placed before DisplayOptions to keep the algorithm happy
                        Icol = 16 : sTagName = "UUID"
                        ' The new GUID is stored in gArrPerson, so it stays the same in later
                        ' saves and is seen by CheckNotDuplicateUUID.
                        If gArrPerson(Icol, j) = "" Then gArrPerson(Icol, j) = System.Guid.NewGuid.ToString 'and new UUID if it is ever empty
                        strOut = strOut & "|L" & sTagName & "|R" & Replace(Replace(gArrPerson(Icol, j), "<", "|L"), ">", "|R") & "|L/" & sTagName & "|R" & vbLf

                        'LastModified must be before DisplayOptions to keep the algorithm from getting in a loop
                        Icol = 17 : sTagName = "LastModified"
                        ' Stamped only when the cell is empty, so an existing LastModified is kept
                        ' unchanged; the stamp is the current time as yyyy-MM-dd HH:mm:ss, then "
                        ' by: " and gsMarkBy, and it is stored back into gArrPerson.
                        If gArrPerson(Icol, j) = "" Then gArrPerson(Icol, j) = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
                        strOut = strOut & "|L" & sTagName & "|R" & gArrPerson(Icol, j) & "|L/" & sTagName & "|R" & vbLf

                        'DisplayOptions must be located at this location to keep the algorithm happy
                        sTagName = "DisplayOptions"
                        strOut = strOut & "|L" & sTagName & "|R" & vbLf
                        ' Entries 11 to 13 write columns 1, 13 and 15 as LevelOfHide, BriefNote
                        ' and PrivateNotes nested inside DisplayOptions.
                        For i = 11 To 13
                            Icol = CInt(ArrXMLFields(0, i))
                            sTagName = ArrXMLFields(1, i)
                            strOut = strOut & "|L" & sTagName & "|R" & gArrPerson(Icol, j) & "|L/" & sTagName & "|R" & vbLf
                        Next
                        sTagName = "DisplayOptions"
                        strOut = strOut & "|L/" & sTagName & "|R" & vbLf 'close displayoptions
                        'CustomFields keep their own XML tags: their <> become the |L and |R markers
                        i = 14
                        Icol = CInt(ArrXMLFields(0, i))
                        sTagName = ArrXMLFields(1, i)
                        ' Angle brackets in CustomFields are turned into markers before escaping,
                        ' so they come out as real XML tags rather than &lt; text.
                        strOut = strOut & "|L" & sTagName & "|R" & Replace(Replace(gArrPerson(Icol, j), "<", "|L"), ">", "|R") & "|L/" & sTagName & "|R" & vbLf

                        strOut = strOut & "|L/person|R"
                    End If

                    ' The & must be escaped first, or the &lt; and &gt; added next would become
                    ' &amp;lt;. Only then are the |L and |R markers turned into real tags. For
                    ' example, the data "Tom & Jerry <Jr>" becomes "Tom &amp; Jerry &lt;Jr&gt;",
                    ' while "|LNotes|R" becomes "<Notes>".
                    strOut = Replace(strOut, "&", "&amp;")

                    strOut = Replace(strOut, "<", "&lt;")
                    strOut = Replace(strOut, ">", "&gt;")
                    strOut = Replace(strOut, "|L", "<")
                    strOut = Replace(strOut, "|R", ">")

                    If strOut <> "" Then
                        'Replace any { and } with ( and )
                        strOut = Replace(Replace(strOut, "{", "("), "}", ")")

                        DBOpen.WriteLine(strOut, True)
                    End If
                    strOut = ""
                    If bUpdateForm = True Then
                        ' Scales the row number to the bar, e.g. Maximum 100, j 50 and MaxRec 200
                        ' give CInt(100 * 50 / 200) = 25. DoEvents lets the form repaint, and it
                        ' also lets other UI events run while the file is still open.
                        Form1.ProgressBar1.Value = CInt(Form1.ProgressBar1.Maximum * j / MaxRec)
                        My.Application.DoEvents()
                    End If
                Next
                strOut = "</people>"
                ' Written only after every row, so a file cut short by an error has no closing
                ' people tag.
                DBOpen.WriteLine(strOut, True)
                strOut = ""
                DBOpen.Close()
            End Using

            'Make gArrID (ID with 0070 etc for spaces) for use in the Export Links form
            MakeGarrID2()
            ' Reached only when the whole write succeeded; an error above skips both this call and
            ' MakeGarrID2.
            Form1.ShowXML()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    '================================================================================
    Public Sub SaveMarriageXML()
        ' Overwrites marriages.xml with each marriage row whose ID is non-empty, using the same
        ' marker-and-escape method as SavePersonXML but with no progress bar and no Form1 refresh.
        Try
            Dim i As Integer
            Dim Icol As Integer
            Dim sFile As String = gsFamilyPath & "marriages.xml"
            Dim strOut As String
            Dim sTagName As String


            Dim Maxrec As Integer
            ' Entries 0 to 6 are filled, and column n of gArrMarriage is written under tag n, for
            ' example column 3 as DateOfMarriage.
            Dim ArrXMLFields(1, 7) As String
            SaveBackup()

            ArrXMLFields(0, 0) = "0" : ArrXMLFields(1, 0) = "ID"
            ArrXMLFields(0, 1) = "1" : ArrXMLFields(1, 1) = "MaleID"
            ArrXMLFields(0, 2) = "2" : ArrXMLFields(1, 2) = "FemaleID"
            ArrXMLFields(0, 3) = "3" : ArrXMLFields(1, 3) = "DateOfMarriage"
            ArrXMLFields(0, 4) = "4" : ArrXMLFields(1, 4) = "EndOfMarriage"
            ArrXMLFields(0, 5) = "5" : ArrXMLFields(1, 5) = "Notes"

            ArrXMLFields(0, 6) = "6" : ArrXMLFields(1, 6) = "LastModified"

            ' Truncates marriages.xml; SaveBackup has already run above.
            Dim DBOpen As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sFile, False)
            strOut = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & _
                                        "<!-- You may edit the text but DO NOT alter any XML tags -->" & vbLf & _
                                        "<marriages>"
            Using DBOpen
                DBOpen.WriteLine(strOut, False)
                strOut = ""
                Maxrec = gArrMarriage.GetUpperBound(1)
                For j As Integer = 1 To Maxrec
                    If gArrMarriage(0, j) <> "" Then
                        Icol = 0 : sTagName = "ID"
                        ' The ID becomes an attribute of the marriage element; columns 1 to 5
                        ' follow as child tags.
                        strOut = "|Lmarriage ID=" & """" & gArrMarriage(Icol, j) & """" & "|R" & vbLf

                        For i = 1 To 5
                            Icol = CInt(ArrXMLFields(0, i))
                            sTagName = ArrXMLFields(1, i)
                            strOut = strOut & "|L" & sTagName & "|R" & gArrMarriage(Icol, j) & "|L/" & sTagName & "|R" & vbLf
                        Next

                        i = 6
                        Icol = CInt(ArrXMLFields(0, i))
                        sTagName = ArrXMLFields(1, i)
                        ' Stamped only when empty and stored back into gArrMarriage, so the same
                        ' value is written on later saves.
                        If gArrMarriage(Icol, j) = "" Then gArrMarriage(Icol, j) = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
                        strOut = strOut & "|L" & sTagName & "|R" & gArrMarriage(Icol, j) & "|L/" & sTagName & "|R" & vbLf

                        strOut = strOut & "|L/marriage|R"
                    End If

                    ' Same escape order as in SavePersonXML. There is no CustomFields block here,
                    ' so every < or > in the data comes out as &lt; or &gt;.
                    strOut = Replace(strOut, "&", "&amp;")
                    strOut = Replace(strOut, "<", "&lt;")
                    strOut = Replace(strOut, ">", "&gt;")
                    strOut = Replace(strOut, "|L", "<")
                    strOut = Replace(strOut, "|R", ">")

                    If strOut <> "" Then
                        'Replace any { and } with ( and )
                        strOut = Replace(Replace(strOut, "{", "("), "}", ")")

                        DBOpen.WriteLine(strOut, True)
                    End If
                    strOut = ""
                Next

                strOut = "</marriages>"
                ' Closing tag, written only when every row has been written without error.
                DBOpen.WriteLine(strOut, True)
                strOut = ""
                DBOpen.Close()
            End Using
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ' ================================================================================
    Public Sub SaveOtherXML()
        ' Overwrites associations.xml with each row of gArrOther whose ID is non-empty, built and
        ' escaped exactly as in SaveMarriageXML.
        Try
            Dim i As Integer
            Dim Icol As Integer
            Dim sFile As String = gsFamilyPath & "associations.xml"
            Dim strOut As String
            Dim sTagName As String


            Dim Maxrec As Integer
            Dim ArrXMLFields(1, 7) As String
            SaveBackup()

            ArrXMLFields(0, 0) = "0" : ArrXMLFields(1, 0) = "ID"
            ArrXMLFields(0, 1) = "1" : ArrXMLFields(1, 1) = "LeftID"
            ArrXMLFields(0, 2) = "2" : ArrXMLFields(1, 2) = "RightID"
            ArrXMLFields(0, 3) = "3" : ArrXMLFields(1, 3) = "DateOfAssociation"
            ArrXMLFields(0, 4) = "4" : ArrXMLFields(1, 4) = "EndOfAssociation"
            ArrXMLFields(0, 5) = "5" : ArrXMLFields(1, 5) = "Notes"
            ' LastModified is read from column 7, not 6, so column 6 of gArrOther never reaches
            ' the file.
            ArrXMLFields(0, 6) = "7" : ArrXMLFields(1, 6) = "LastModified"

            Dim DBOpen As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sFile, False)
            strOut = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & _
                                        "<!-- You may edit the text but DO NOT alter any XML tags -->" & vbLf & _
                                        "<associations>"

            Using DBOpen
                DBOpen.WriteLine(strOut, False)
                strOut = ""
                Maxrec = gArrOther.GetUpperBound(1)
                For j As Integer = 1 To Maxrec
                    If gArrOther(0, j) <> "" Then
                        Icol = 0 : sTagName = "ID"
                        ' The ID becomes an attribute of the association element, ahead of the
                        ' five child tags.
                        strOut = "|Lassociation ID=" & """" & gArrOther(Icol, j) & """" & "|R" & vbLf

                        For i = 1 To 5
                            Icol = CInt(ArrXMLFields(0, i))
                            sTagName = ArrXMLFields(1, i)
                            strOut = strOut & "|L" & sTagName & "|R" & gArrOther(Icol, j) & "|L/" & sTagName & "|R" & vbLf
                        Next

                        i = 6
                        Icol = CInt(ArrXMLFields(0, i))
                        sTagName = ArrXMLFields(1, i)
                        ' Stamped only when empty and stored back into gArrOther at column 7.
                        If gArrOther(Icol, j) = "" Then gArrOther(Icol, j) = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
                        strOut = strOut & "|L" & sTagName & "|R" & gArrOther(Icol, j) & "|L/" & sTagName & "|R" & vbLf

                        strOut = strOut & "|L/association|R"
                    End If

                    strOut = Replace(strOut, "&", "&amp;")
                    strOut = Replace(strOut, "<", "&lt;")
                    strOut = Replace(strOut, ">", "&gt;")
                    strOut = Replace(strOut, "|L", "<")
                    strOut = Replace(strOut, "|R", ">")

                    If strOut <> "" Then
                        'Replace any { and } with ( and )
                        strOut = Replace(Replace(strOut, "{", "("), "}", ")")

                        DBOpen.WriteLine(strOut, True)
                    End If
                    strOut = ""
                Next

                strOut = "</associations>"
                ' Closes the root element after the last row.
                DBOpen.WriteLine(strOut, True)
                strOut = ""
                DBOpen.Close()
            End Using
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

End Module
