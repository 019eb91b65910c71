' Turns the in-memory family tables (gArrPerson, gArrMarriage, gArrOther, gArrSource and
' gArrLinkPersonSource, two-dimensional arrays indexed column first and row second) into upload
' text files and a GEDCOM file, and provides row and maximum-value lookups over them. Each upload
' writer opens a file in the upload folder under gsFilePath and writes one quoted, comma-separated
' line per qualifying row. The upload writers and ExportGedcom share one progress pattern: a table
' with more than 300 rows shows Form1's progress bar and stop button, pumps events with
' Application.DoEvents, and leaves the loop when gbStop is set. ExportGedcom writes persons, then
' marriages, then sources, and hands multi-line notes to GetNoteForGedcom. Each routine catches
' its own errors and shows them in a message box instead of rethrowing.
Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Math
Imports System.Web


Partial Module Module1

    ''' <summary>
    ''' Writes person_marriage_web.xyt with one line per person who has an ID, is not marked "Not
    ''' Web" or "Hide" in column 1, and is a partner in at least one marriage. The line holds the
    ''' person's ID followed by those marriage IDs, so person 12 in marriages 3 and 7 gives
    ''' "12","3","7", with a comma after the last field.
    ''' </summary>
    Sub SavePersonMarriageForUpload()
        Dim iPerson As Integer
        Dim i As Integer
        Dim sID As String
        Dim arr() As String
        Dim iFound As Integer
        Dim iCntr As Integer
        Dim bProgShow As Boolean
        Try
            ' The loops below start at row 1, so row 0 is never exported.
            Dim iMaxPerson As Integer = gArrPerson.GetUpperBound(1)
            Dim iMaxMarriage As Integer = gArrMarriage.GetUpperBound(1)
            ' Only tables larger than 300 rows show progress; smaller ones run without the bar or
            ' the stop button.
            If iMaxPerson > 300 Then
                bProgShow = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If
            Dim strFile As String = (gsFilePath & "upload\" & "person_marriage_web.xyt")
            Dim strQ As String = Chr(34)
            Dim strLine As String
            ' The False argument opens the file for overwrite, so each run replaces the previous
            ' upload file.
            Using writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFile, False)
                strLine = ""
                writer.Write(strLine, False)

                For iPerson = 1 To iMaxPerson
                    If gArrPerson(0, iPerson) <> "" And gArrPerson(1, iPerson) <> "Not Web" And gArrPerson(1, iPerson) <> "Hide" Then
                        sID = gArrPerson(0, iPerson)
                        ' arr is always one slot larger than the number of matches: each match
                        ' fills arr(iFound) and then grows the array, so only indexes 0 to iFound
                        ' - 1 hold IDs.
                        ReDim arr(0)
                        iFound = 0
                        For i = 1 To iMaxMarriage
                            ' A person matches a marriage when they are either partner (column 1
                            ' or 2), so every marriage they belong to is listed whichever side
                            ' they are on.
                            If gArrMarriage(1, i) = sID Or gArrMarriage(2, i) = sID Then
                                arr(iFound) = gArrMarriage(0, i)
                                iFound += 1
                                ReDim Preserve arr(iFound)
                            End If
                        Next
                        If iFound > 0 Then
                            strLine &= strQ & sID & strQ & ","
                            For iCntr = 0 To iFound - 1
                                strLine &= strQ & arr(iCntr) & strQ & ","
                            Next
                        End If
                    End If
                    If bProgShow Then
                        ' Scales the row number to the bar's range; with Maximum 100 and 600 rows,
                        ' row 150 sets the value to 25. DoEvents lets a stop-button click run, and
                        ' gbStop is then checked to end the loop early, leaving a partial file.
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * iPerson / iMaxPerson
                        Application.DoEvents()
                        If gbStop Then
                            Exit For
                        End If
                    End If
                    ' Persons that were skipped or have no marriage leave strLine empty, so they
                    ' produce no line at all.
                    If strLine <> "" Then
                        writer.WriteLine(strLine, True)
                    End If
                    strLine = ""
                Next
                writer.Close()
            End Using

        Catch ex As Exception
            ' Error number 5 goes to DoError5; any other error only shows its description, and the
            ' routine returns normally.
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Creates the association store only when associations.xml is missing from the family folder:
    ''' gArrOther is reset to eight columns holding only row 0, and SaveOtherXML is called with it.
    ''' </summary>
    Sub CreateEmptyOtherXML()
        'association
        If My.Computer.FileSystem.FileExists(gsFamilyPath & "associations.xml") = False Then
            ReDim gArrOther(7, 0)
            SaveOtherXML()
        End If
    End Sub
    ''' <summary>
    ''' Writes association.xyt containing only the header row, overwriting any existing file. The
    ''' column order matches how the code below reads gArrOther: 0 ID, 1 left person, 2 right
    ''' person, 3 start date, 4 end date, 5 left notes, 6 right notes.
    ''' </summary>
    Sub CreateEmptyOther()
        Try
            FileOpen(1, gsFamilyPath & "association.xyt", OpenMode.Output)
            ' Write puts each string in quotes with commas between them, and WriteLine(1) ends the
            ' row. File number 1 is fixed, so FileOpen fails if that number is already open.
            Write(1, "AssociationID")
            Write(1, "LeftID")
            Write(1, "RightID")
            Write(1, "DateOfAssociation")
            Write(1, "EndOfAssociation")
            Write(1, "LeftNotes")
            Write(1, "RightNotes")
            WriteLine(1)

            FileClose(1)
        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Writes other_web.xyt with one line per association row that has an ID. Each line holds
    ''' columns 0 to 5, each quoted and followed by a comma, so column 6 (right notes) is left out.
    ''' </summary>
    Sub SaveOtherForUpload()
        Dim iOther As Integer
        Dim i As Integer

        Dim bProgShow As Boolean
        Try
            Dim iMaxOther = gArrOther.GetUpperBound(1)
            If iMaxOther > 300 Then
                bProgShow = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If
            Dim strFile As String = (gsFilePath & "upload\" & "other_web.xyt")
            ' strQuote is two quote characters: the empty quoted field written in place of a cell
            ' holding the "#ERROR 448#" marker.
            Dim strQuote As String = Chr(34) & Chr(34)
            Dim strQ As String = Chr(34)
            Dim strLine As String
            Using writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFile, False)
                strLine = ""
                writer.Write(strLine, False)

                For iOther = 1 To iMaxOther
                    If gArrOther(0, iOther) <> "" Then
                        i = 0
                        ' The Do...Loop Until runs with i from 0 to 5, so every written line has
                        ' exactly six fields.
                        Do
                            If gArrOther(i, iOther) <> "#ERROR 448#" Then
                                ' StripQuotes is applied to the cell before it is wrapped in
                                ' quotes.
                                strLine &= strQ & StripQuotes(gArrOther(i, iOther)) & strQ & ","
                            Else
                                strLine &= strQuote & ","
                            End If
                            i += 1
                        Loop Until i > 5
                    End If
                    If bProgShow Then
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * iOther / iMaxOther
                        Application.DoEvents()
                        If gbStop Then
                            Exit For
                        End If
                    End If
                    If strLine <> "" Then
                        ' Curly braces in the finished line become round brackets before the line
                        ' is written.
                        strLine = Replace(Replace(strLine, "{", "("), "}", ")")
                        writer.WriteLine(strLine, True)
                    End If
                    strLine = ""
                Next
                writer.Close()
            End Using

        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works like SavePersonMarriageForUpload but against associations. For each visible person it
    ''' writes, to person_other_web.xyt, the IDs of the association rows whose left (column 1) or
    ''' right (column 2) person is that person.
    ''' </summary>
    Sub SavePersonOtherForUpload()
        Dim iPerson As Integer
        Dim i As Integer
        Dim sID As String
        Dim arr() As String
        Dim iFound As Integer
        Dim iCntr As Integer
        Dim bProgShow As Boolean
        Try
            Dim iMaxPerson As Integer = gArrPerson.GetUpperBound(1)
            If iMaxPerson > 300 Then
                bProgShow = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If
            Dim strFile As String = (gsFilePath & "upload\" & "person_other_web.xyt")
            Dim strQ As String = Chr(34)
            Dim strLine As String
            Using writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strFile, False)
                strLine = ""
                writer.Write(strLine, False)

                For iPerson = 1 To iMaxPerson
                    If gArrPerson(0, iPerson) <> "" And gArrPerson(1, iPerson) <> "Not Web" And gArrPerson(1, iPerson) <> "Hide" Then
                        sID = gArrPerson(0, iPerson)
                        ReDim arr(0)
                        iFound = 0
                        For i = 1 To gArrOther.GetUpperBound(1)
                            If gArrOther(1, i) = sID Or gArrOther(2, i) = sID Then
                                arr(iFound) = gArrOther(0, i)
                                iFound += 1
                                ReDim Preserve arr(iFound)
                            End If
                        Next
                        If iFound > 0 Then
                            strLine &= strQ & sID & strQ & ","
                            For iCntr = 0 To iFound - 1
                                strLine &= strQ & arr(iCntr) & strQ & ","
                            Next
                        End If
                    End If
                    If bProgShow Then
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * iPerson / iMaxPerson
                        Application.DoEvents()
                        If gbStop Then
                            Exit For
                        End If
                    End If
                    If strLine <> "" Then
                        writer.WriteLine(strLine, True)
                    End If
                    strLine = ""
                Next
                writer.Close()
            End Using

        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Builds a multi-line GEDCOM NOTE at level iLevel from free text. Line breaks become CONT
    ''' lines at iLevel + 1, and long text is split into CONC lines at the same level. Empty input
    ''' returns only the NOTE line, for example "2 NOTE". If anything throws, the message is shown
    ''' and the result is an empty string.
    ''' </summary>
    Public Function GetNoteForGedcom(strNote As String, iLevel As Integer) As String
        Dim sGedcom As String = ""
        GetNoteForGedcom = sGedcom
        Try
            sGedcom = iLevel & " NOTE"
            Dim strNoteToSplit As String = ""
            Dim iCutPos As Integer = 1
            Dim sCheckEndChar As String = "  "
            Dim bOk As Boolean = False
            strNoteToSplit = strNote
            ' Each CR LF pair is swapped for Chr(7) so the splitter sees one run of text. Chr(7)
            ' lies outside the 65 to 122 range, so it is never one of the two characters on either
            ' side of a cut. At the end it is swapped back into CONT lines.
            strNoteToSplit = Replace(strNoteToSplit, vbCrLf, Chr(7))
            Do Until strNoteToSplit = ""
                ' Searches backwards from position 79 for two adjacent characters whose codes are
                ' from 65 to 122 (letters plus a few punctuation marks) and splits between them.
                ' Each CONC line therefore ends, and the next begins, inside a run of such
                ' characters rather than at a space.
                iCutPos = 79
                Do Until bOk Or iCutPos < 2
                    sCheckEndChar = Mid(strNoteToSplit, iCutPos, 2)
                    If Len(sCheckEndChar) = 2 Then
                        If Asc(Left(sCheckEndChar, 1)) >= 65 And Asc(Left(sCheckEndChar, 1)) <= 122 Then
                            If Asc(Right(sCheckEndChar, 1)) >= 65 And Asc(Right(sCheckEndChar, 1)) <= 122 Then
                                bOk = True
                            End If
                        End If
                    End If
                    ' The decrement also runs on the pass that finds the pair, so iCutPos ends one
                    ' below the pair's first character. Example: with 100 letters, the pair at 79
                    ' and 80 is found and iCutPos becomes 78; the line gets characters 1 to 79,
                    ' and the rest starts at 80. If no pair is found, the loop stops at 1 and only
                    ' two characters are taken.
                    iCutPos -= 1
                Loop
                ' Trim drops spaces at the chunk's ends before it is written. Short text is split
                ' too: "Hello" yields the CONC lines "Hell" and "o".
                sGedcom &= vbCrLf & (iLevel + 1) & " CONC " & Trim(Left(strNoteToSplit, iCutPos + 1))
                strNoteToSplit = Mid(strNoteToSplit, iCutPos + 2)
                bOk = False
            Loop
            ' A Chr(7) marker can sit in the middle of a CONC line, so this replacement breaks
            ' that line there and starts a CONT line with the text that followed the original line
            ' break.
            sGedcom = Replace(sGedcom, Chr(7), vbCrLf & (iLevel + 1) & " CONT ")
            GetNoteForGedcom = sGedcom
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True when no file in the family's my_files folder matches strIn, or when the user
    ''' agrees to overwrite. It returns False only when a match exists and the user answers No. If
    ''' GetFiles throws, the message is shown and the result stays True, because it was set before
    ''' the search.
    ''' </summary>
    Function CheckBeforeExport(strIn As String) As Boolean
        'Find if file already exists
        Try
            CheckBeforeExport = True
            ' strIn is used as the GetFiles wildcard pattern, so a plain name matches only that
            ' file, while * or ? can match several; one match is enough.
            For Each strFile As String In My.Computer.FileSystem.GetFiles(gsFamilyPath & "my_files\",
                                                               Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, strIn)
                CheckBeforeExport = False
            Next strFile
            If CheckBeforeExport = False Then
                If MsgBox("Do you want replace the existing file?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Overwrite") = MsgBoxResult.Yes Then
                    CheckBeforeExport = True
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, , MB)
        End Try
    End Function
    ''' <summary>
    ''' Writes a GEDCOM 5.5 file: the header, one INDI per person, one FAM per marriage, one SOUR
    ''' per source, then TRLR. The file is str.ged in the family's my_files folder, where
    ''' CheckBeforeExport looks.
    ''' </summary>
    Public Sub ExportGedcom(str As String)
        Dim iPerson As Integer
        Dim sID As String
        Dim j As Integer
        Dim bProgShow As Boolean

        Try
            Dim bFoundLinks As Boolean = False
            Dim iMaxPerson As Integer = gArrPerson.GetUpperBound(1)
            If iMaxPerson > 300 Then
                bProgShow = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If

            ' The file is opened for overwrite with Encoding.Unicode (UTF-16), the encoding the "1
            ' CHAR UNICODE" header line declares.
            Dim writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(gsFamilyPath & "my_files\" & (str) & ".ged", False, Encoding.Unicode)
            writer.WriteLine("0 HEAD")
            writer.WriteLine("1 SOUR XY family Tree")
            ' The month is written as the current culture's abbreviated month name.
            writer.WriteLine("1 DATE " & Format(Now, "yyyy MMM dd"))
            writer.WriteLine("1 GEDC")
            writer.WriteLine("2 VERS 5.5")
            writer.WriteLine("1 CHAR UNICODE")
            ' Reads these person columns: 0 ID, 2 surname, 3 alias, 4 given name, 6 sex, 7 birth
            ' date, 9 death date, 10 and 11 parent IDs, 13 and 14 notes. Rows with an empty ID are
            ' skipped, but unlike in the upload files, persons marked "Not Web" or "Hide" are
            ' still exported.
            For iPerson = 1 To gArrPerson.GetUpperBound(1)
                If gArrPerson(0, iPerson) <> "" Then
                    sID = gArrPerson(0, iPerson)
                    writer.WriteLine("0 @I" & (sID) & "@ INDI")
                    ' The surname goes between slashes in the GEDCOM NAME form, so given name
                    ' "Ann" and surname "Lee" give "1 NAME Ann /Lee/".
                    writer.WriteLine("1 NAME " & (gArrPerson(4, iPerson)) & " /" & (gArrPerson(2, iPerson)) & "/")
                    writer.WriteLine("2 GIVN " & (gArrPerson(4, iPerson)))
                    'If the person has a unmarried surname
                    writer.WriteLine("2 SURN " & (gArrPerson(2, iPerson)))
                    If gArrPerson(3, iPerson) <> "" Then
                        'Add any surname
                        writer.WriteLine("2 ALIA " & (gArrPerson(3, iPerson)))
                    End If
                    writer.WriteLine("1 SEX " & (gArrPerson(6, iPerson)))
                    'Birth date
                    If (gArrPerson(7, iPerson)) <> "" Then
                        writer.WriteLine("1 BIRT")
                        writer.WriteLine("2 DATE " & (gArrPerson(7, iPerson)))
                    End If
                    'Date of Death
                    If gArrPerson(9, iPerson) <> "" Then
                        writer.WriteLine("1 DEAT")
                        writer.WriteLine("2 DATE " & (gArrPerson(9, iPerson)))
                    End If
                    'Spouse family
                    Dim sSpouse As String = (sID)
                    If sSpouse = "" Then sSpouse = "x"
                    ' Each marriage that names this person as either partner adds a FAMS pointer,
                    ' so someone married twice gets two FAMS lines.
                    For j = 1 To gArrMarriage.GetUpperBound(1)
                        If gArrMarriage(1, j) = sSpouse Or gArrMarriage(2, j) = sSpouse Then
                            'Add in this family event here
                            writer.WriteLine("1 FAMS @F" & (gArrMarriage(0, j)) & "@")
                        End If
                    Next
                    ' This reads person field 10, and field 11 is read
                    ' next. An empty id becomes "x" so it cannot match an empty marriage field.
                    Dim sPMum As String = gArrPerson(10, iPerson)
                    Dim sPDad As String = gArrPerson(11, iPerson)
                    If sPMum = "" Then
                        sPMum = "x"
                    End If
                    If sPDad = "" Then
                        sPDad = "x"
                    End If
                    ' A marriage gives a FAMC pointer when its column 1 equals this person's
                    ' column 10, or its column 2 equals column 11; one match is enough.
                    For j = 1 To gArrMarriage.GetUpperBound(1)
                        If gArrMarriage(1, j) = sPMum Or gArrMarriage(2, j) = sPDad Then
                            'Add in this family event here
                            writer.WriteLine("1 FAMC @F" & (gArrMarriage(0, j)) & "@")
                        End If
                    Next
                    ' Columns 13 and 14 each become a separate level-1 NOTE when not empty.
                    If gArrPerson(13, iPerson) <> "" Then
                        writer.WriteLine(GetNoteForGedcom(gArrPerson(13, iPerson), 1))
                    End If
                    If gArrPerson(14, iPerson) <> "" Then
                        writer.WriteLine(GetNoteForGedcom(gArrPerson(14, iPerson), 1))
                    End If
                    ' Where this person is the left side of an association, the ASSO points to the
                    ' right person and carries the left notes (column 5). The next loop does the
                    ' reverse with the right notes (column 6), so each association appears under
                    ' both people.
                    For j = 1 To gArrOther.GetUpperBound(1)
                        If gArrOther(1, j) = sSpouse Then
                            writer.WriteLine("1 ASSO @I" & (gArrOther(2, j)) & "@")
                            If gArrOther(5, j) <> "" Then
                                writer.WriteLine(GetNoteForGedcom(gArrOther(5, j), 2))
                            End If
                        End If
                    Next
                    For j = 1 To gArrOther.GetUpperBound(1)
                        If gArrOther(2, j) = sSpouse Then
                            writer.WriteLine("1 ASSO @I" & (gArrOther(1, j)) & "@")
                            If gArrOther(6, j) <> "" Then
                                writer.WriteLine(GetNoteForGedcom(gArrOther(6, j), 2))
                            End If
                        End If
                    Next
                    ' Each person-source link writes a SOUR pointer with the SRC prefix used by
                    ' the source records below, then the link's note at level 2. An empty note
                    ' still produces a bare "2 NOTE" line.
                    For j = 1 To gArrLinkPersonSource.GetUpperBound(1)
                        If gArrLinkPersonSource(0, j) = sSpouse Then
                            writer.WriteLine("1 SOUR @SRC" & (gArrLinkPersonSource(1, j)) & "@")
                            writer.WriteLine(GetNoteForGedcom(gArrLinkPersonSource(2, j), 2))
                        End If
                    Next
                End If
                If bProgShow Then
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * iPerson / iMaxPerson
                    Application.DoEvents()
                    If gbStop Then
                        Exit For
                    End If
                End If
            Next
            ' The marriage pass reuses iMaxPerson as its own row count for progress, and bProgShow
            ' stays on if the person pass turned it on.
            iMaxPerson = gArrMarriage.GetUpperBound(1)
            If iMaxPerson > 300 Then
                bProgShow = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If
            For iPerson = 1 To gArrMarriage.GetUpperBound(1)
                If gArrMarriage(0, iPerson) <> "" Then
                    ' Reads these marriage columns: 0 ID, 1 and 2 partners (written as HUSB and
                    ' WIFE), 3 marriage date, 4 end, 5 notes.
                    writer.WriteLine("0 @F" & (gArrMarriage(0, iPerson)) & "@ FAM")
                    Dim sPDad = gArrMarriage(1, iPerson)
                    Dim sPMum = gArrMarriage(2, iPerson)
                    ' An empty partner ID becomes "x". That suppresses its HUSB or WIFE line and
                    ' keeps the CHIL search below from matching persons whose parent columns are
                    ' empty.
                    If sPDad = "" Then sPDad = "x"
                    If sPMum = "" Then sPMum = "x"
                    If sPDad <> "x" Then
                        writer.WriteLine("1 HUSB @I" & (gArrMarriage(1, iPerson)) & "@")
                    End If
                    If sPMum <> "x" Then
                        writer.WriteLine("1 WIFE @I" & (gArrMarriage(2, iPerson)) & "@")
                    End If
                    For j = 1 To gArrPerson.GetUpperBound(1)
                        ' A person is listed as a child when their column 10 equals partner 1 or
                        ' their column 11 equals partner 2; as with FAMC, one match is enough.
                        If gArrPerson(10, j) = sPDad Or gArrPerson(11, j) = sPMum Then
                            writer.WriteLine("1 CHIL @I" & (gArrPerson(0, j)) & "@")
                        End If
                    Next
                    ' The end date and the notes are written only inside this block, so a marriage
                    ' with no date exports neither.
                    If gArrMarriage(3, iPerson) <> "" Then
                        writer.WriteLine("1 MARR")
                        writer.WriteLine("2 DATE " & gArrMarriage(3, iPerson))
                        If gArrMarriage(4, iPerson) <> "" Then
                            writer.WriteLine("2 NOTE Marriage ended " & gArrMarriage(4, iPerson))
                        End If
                        If gArrMarriage(5, iPerson) <> "" Then
                            writer.WriteLine("2 NOTE")
                            Dim sNote As String = ""
                            Dim iCutpos As Integer = 1
                            sNote = gArrMarriage(5, iPerson)
                            ' Line breaks are turned into CONT lines before wrapping, so the 220
                            ' count includes the inserted "3 CONT " text.
                            sNote = Replace(sNote, vbCrLf, vbCrLf & "3 CONT ")
                            iCutpos = 1
                            ' Each pass cuts at the last space at or before position 220 and
                            ' writes the text up to and including that space as a CONC line.
                            ' InStrRev returns 0 once the remaining text is shorter than 220
                            ' characters or has no space in its first 220. The remainder is then
                            ' written as the last CONC line.
                            While iCutpos > 0
                                iCutpos = InStrRev(sNote, " ", 220)
                                If iCutpos > 0 Then 'Found a space before position 220
                                    writer.WriteLine("3 CONC " & Left(sNote, iCutpos))
                                    sNote = Mid(sNote, iCutpos + 1)
                                End If
                            End While
                            writer.WriteLine("3 CONC " & sNote)
                        End If
                    End If
                End If
                If bProgShow Then
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * iPerson / iMaxPerson
                    Application.DoEvents()
                    If gbStop Then
                        Exit For
                    End If
                End If
            Next
            ' Reads these source columns: 0 ID, 1 file path, 2 note. Unlike in the person and
            ' marriage passes, rows with an empty ID are still written. bProgShow is not
            ' recalculated here, so progress shows only if an earlier pass turned it on.
            iMaxPerson = gArrSource.GetUpperBound(1)
            For iPerson = 1 To gArrSource.GetUpperBound(1)
                writer.WriteLine("0 SOUR @SRC" & (gArrSource(0, iPerson)) & "@")
                Dim ibit As Integer = 0
                ' When the path contains "links\", only the part after it is kept. InStr gives the
                ' 1-based position of the "l", and adding 6 skips the six matched characters, so
                ' "C:\fam\links\a.jpg" (match at 8) becomes "a.jpg", taken from position 14.
                ibit = InStr(gArrSource(1, iPerson), "links\")
                If ibit > 0 Then
                    ibit += 6
                    writer.WriteLine("1 FILE " & (Mid(gArrSource(1, iPerson), ibit)))
                    bFoundLinks = True
                Else
                    writer.WriteLine("1 FILE " & (gArrSource(1, iPerson)))
                End If
                If gArrSource(2, iPerson) <> "" Then
                    writer.WriteLine(GetNoteForGedcom(gArrSource(2, iPerson), 2))
                End If
                If bProgShow Then
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * iPerson / iMaxPerson
                    Application.DoEvents()
                    If gbStop Then
                        Exit For
                    End If
                End If

            Next
            writer.WriteLine("0 TRLR")
            writer.Close()
            ' Shown when at least one source path was shortened this way.
            If bFoundLinks Then MsgBox("had links")
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Runs on success, error or stop, so the bar and stop button are hidden and gbStop is
            ' cleared before the next long job.
            Form1.ProgressBar1.Visible = False
            Form1.btnStop.Visible = False
            gbStop = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns the largest value in column iCol of gArrPerson, as converted by GetInteger, scanning
    ''' every row including row 0. The result starts at 0, so it is never negative.
    ''' </summary>
    Function GetMaxPerson(iCol As Integer) As Integer
        GetMaxPerson = 0
        For i As Integer = 0 To gArrPerson.GetUpperBound(1)
            If GetInteger(gArrPerson(iCol, i)) > GetMaxPerson Then
                GetMaxPerson = GetInteger(gArrPerson(iCol, i))
            End If
        Next
    End Function
    ''' <summary>
    ''' Same scan and zero floor as GetMaxPerson, over gArrMarriage.
    ''' </summary>
    Function GetMaxMarriage(iCol As Integer) As Integer
        GetMaxMarriage = 0
        Dim i As Integer
        For i = 0 To gArrMarriage.GetUpperBound(1)
            If GetInteger(gArrMarriage(iCol, i)) > GetMaxMarriage Then
                GetMaxMarriage = GetInteger(gArrMarriage(iCol, i))
            End If
        Next
    End Function
    ''' <summary>
    ''' Same scan and zero floor as GetMaxPerson, over gArrOther.
    ''' </summary>
    Function GetMaxOther(iCol As Integer) As Integer
        GetMaxOther = 0
        Dim i As Integer
        For i = 0 To gArrOther.GetUpperBound(1)
            If GetInteger(gArrOther(iCol, i)) > GetMaxOther Then
                GetMaxOther = GetInteger(gArrOther(iCol, i))
            End If
        Next
    End Function
    ''' <summary>
    ''' Same scan and zero floor as GetMaxPerson, over gArrSource.
    ''' </summary>
    Function GetMaxSource(iCol As Integer) As Integer
        GetMaxSource = 0
        Dim i As Integer
        For i = 0 To gArrSource.GetUpperBound(1)
            If GetInteger(gArrSource(iCol, i)) > GetMaxSource Then
                GetMaxSource = GetInteger(gArrSource(iCol, i))
            End If
        Next

    End Function

    ''' <summary>
    ''' Converts sid with Val, which reads leading digits and ignores the rest ("12abc" gives 12,
    ''' "abc" gives 0). The number is then used as an index into garrID2Row. Any error, such as an
    ''' index outside that array, returns 0.
    ''' </summary>
    Function GetPersonRowFromID(sid As String) As Integer
        Try
            GetPersonRowFromID = garrID2Row(Val(sid))
        Catch ex As Exception
            GetPersonRowFromID = 0
        End Try
    End Function
    ''' <summary>
    ''' Returns the row stored for sUUID in dictRowFromUUID. An unknown key returns 0, and any
    ''' exception is shown and also returns 0.
    ''' </summary>
    Function GetPersonRowFromUUID(sUUID As String) As Integer
        GetPersonRowFromUUID = 0
        Try
            Dim iTemp As Integer
            If dictRowFromUUID.TryGetValue(sUUID, iTemp) Then
                GetPersonRowFromUUID = iTemp
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Same as GetPersonRowFromID, but indexes garrID2RowAltFamily.
    ''' </summary>
    Function GetPersonRowFromIDAltFamily(sid As String) As Integer
        Try
            GetPersonRowFromIDAltFamily = garrID2RowAltFamily(Val(sid))
        Catch ex As Exception
            GetPersonRowFromIDAltFamily = 0
        End Try
    End Function

    ''' <summary>
    ''' Searches column 0 of any two-dimensional table, including row 0, and returns the first
    ''' matching row. A miss also returns 0, the same value as a match in row 0.
    ''' </summary>
    Function GetGeneralRowFromID(arr As Array, sid As String) As Integer
        GetGeneralRowFromID = 0
        For i As Integer = 0 To arr.GetUpperBound(1)
            If sid = arr(0, i) Then
                GetGeneralRowFromID = i
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Same zero-floored maximum scan as GetMaxPerson, for any table passed in as arr.
    ''' </summary>
    Function GetMaxArray(arr As Array, iCol As Integer) As Integer
        GetMaxArray = 0
        For i As Integer = 0 To arr.GetUpperBound(1)
            Dim iTemp As Integer = GetInteger(arr(iCol, i))
            If iTemp > GetMaxArray Then
                GetMaxArray = iTemp
            End If
        Next
    End Function


End Module
