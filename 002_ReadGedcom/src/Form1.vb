Imports System.IO

''' <summary>
''' Imports one GEDCOM file in two passes. ExtractFromGEDCOM writes a normalised copy,
''' gedcom_import.txt, and ExtractFromGEDCOM2 reads it into the arrays below. The Write methods then
''' turn those arrays into quoted comma-separated files in the family folder.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Caption of every message box.
    ''' </summary>
    Public Const MB = "XY Family Tree"
    Private gsFilePath As String = Application.StartupPath & "\"
    Private gsConfigPath As String = Application.StartupPath & "\"
    Private gsFamilyName As String = ""
    ''' <summary>
    ''' Columns are the first index and rows the second, because ReDim Preserve can only grow the
    ''' last dimension. The last row is always a spare blank one waiting for the next record. Person
    ''' columns: 0 old ID, 1 FAMC family, 2 surname, 4 forenames, 5 birth place, 6 sex, 7 birth
    ''' date, 9 death date, 10 father, 11 mother, 12 death place, 14 notes, 15 private notes, 16
    ''' UID, 17 last modified.
    ''' </summary>
    Private garrPerson(18, 0) As String
    ''' <summary>
    ''' Family columns: 0 ID, 1 husband, 2 wife, 3 marriage date, 4 end date, 5 raw lines of the
    ''' record.
    ''' </summary>
    Private garrFamily(5, 0) As String
    ''' <summary>
    ''' Association columns: 0 row number, cleared when merged, 1 left person, 2 right person, 5
    ''' left note, 6 right note.
    ''' </summary>
    Private garrOther(6, 0) As String
    ''' <summary>
    ''' Note columns: 0 ID, 1 joined text.
    ''' </summary>
    Private garrNote(2, 0) As String
    Private garrSource(4, 0) As String
    ''' <summary>
    ''' Key of the latest line at each GEDCOM level, 0 to 10.
    ''' </summary>
    Private garrCurrentLevel(10) As String
    ''' <summary>
    ''' Old person IDs in row order. An ID's position plus 1 is its new ID in every file written.
    ''' </summary>
    Private garrSwapID(0) As String
    ''' <summary>
    ''' Each index copies column 0 of its array, so IndexOf gives the row in that array.
    ''' </summary>
    Private gidxFamily(0) As String
    Private gidxNote(0) As String
    Private gidxSource(0) As String
    ''' <summary>
    ''' Set by the Exit button during an import. Each step and each loop checks it.
    ''' </summary>
    Private gbExit As Boolean = False
    Private gbHasImages As Boolean = False
    Private gbSuccess As Boolean = True

#Region "File Handling"
#Region "Find the files to be changed"
    Private Sub GetFilePath()
        gsConfigPath = Application.StartupPath & "\"
        Try
            ' Default data folder. A filepath.cfg in the program folder can replace it, and every
            ' family folder is placed under families\ here.
            gsFilePath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\OBNEDOR\"

            Dim sLine As String = ""

            Dim iOpenFile As Integer
            iOpenFile = FreeFile()

            '--See if users have a special file location---------------
            If File.Exists(gsConfigPath & "filepath.cfg") Then
                FileOpen(iOpenFile, gsConfigPath & "filepath.cfg", OpenMode.Input)
                Do While Not EOF(iOpenFile)
                    sLine = LineInput(iOpenFile)
                    If InStr(sLine, "filepath=", CompareMethod.Binary) <> 0 Then
                        ' Mid from 10 skips the nine characters of filepath=, so the key is
                        ' expected at the very start of the line. For example, filepath=D:\Trees
                        ' gives D:\Trees\. If several lines match, the last one wins.
                        gsFilePath = Mid(sLine, 10) & "\"
                    End If
                Loop
                FileClose(iOpenFile)
            End If

        Catch ex As Exception
            MsgBox("Error in path to files", , MB)
        End Try
    End Sub
    Public Function ValidateName(ByVal strName As String) As Boolean
        Try
            ' Empty and one-letter names are rejected with their own message. A name containing
            ' characters not allowed in file names returns False without a message, and the caller
            ' explains.
            If Len(strName) < 2 Then
                MsgBox("File name must be at least 2 letters!", MsgBoxStyle.Information)
                ValidateName = False
                Exit Function
            End If
            Dim invChars() As Char = Path.GetInvalidFileNameChars()
            If strName.IndexOfAny(invChars) > -1 Then
                Return False
            End If
            ValidateName = True
        Catch
            MsgBox(Err.Description, , MB)
        End Try
    End Function
#End Region

#Region "Moved the file chosen to the new family"
    ''' <summary>
    ''' Tells the number of rows in a file.
    ''' For sure, the code to do this could be optimised
    ''' </summary>
    ''' <param name="fName">The file name, with path</param>
    ''' <returns>The number of rows in the file</returns>
    ''' <remarks></remarks>
    Public Function CountFileRows(ByVal fName As String) As Long
        Dim iCount As Long = 0
        Dim sLine As String
        Try
            Using srReader As New StreamReader(fName)
                ' The last ReadLine, which returns Nothing, is counted too, so a 3-line file gives
                ' 4 and an empty file gives 1. Callers use the count only for progress bars.
                Do
                    sLine = srReader.ReadLine()
                    iCount = iCount + 1
                Loop Until IsNothing(sLine)
                srReader.Close()
            End Using
            CountFileRows = iCount
        Catch ex As Exception
            ' On error the function returns 0. Callers then use 1, so the progress ratio always
            ' has a non-zero divisor.
            gbSuccess = False
            MsgBox(ex.Message, , MB)
        End Try
    End Function

#End Region
#End Region

#Region "Other Functions and the Import"
#Region "Change to new line ...'"
    ''' <summary>
    ''' Replaces the <BR/> with a new line characters.
    ''' Helps avoid dealing with special characters later.
    ''' Note that <br/> has the ending / after BR, needed
    ''' for readability in the XY database using phpmyAdmin
    ''' </summary>
    ''' <param name="sIn">The string needing formatting</param>
    ''' <returns>The revised string</returns>
    ''' <remarks></remarks>
    Private Function Reformat(ByVal sIn As Object) As String
        Try
            ' Only the exact upper-case <BR/> is matched, since Replace compares case-sensitively
            ' by default.
            Reformat = Replace(sIn, "<BR/>", vbNewLine)
        Catch ex As Exception
            Reformat = sIn
            gbSuccess = False
            MsgBox(ex.Message, , MB)
        End Try
    End Function
#End Region

#Region "Building the Person.csv file, including name parsing and finding ID for links"
    ''' <summary>
    ''' Certain records need to be added. For example, if TREE is the husband, then we have a child
    ''' but no parent. In this situation, we need to add an 'UNKNOWN' man so that the information can
    ''' be stored in correct relationship to the child.
    ''' </summary>
    ''' <param name="sex">Marking the record as a M (man) or F (female)</param>
    ''' <returns>The new record ID</returns>
    ''' <remarks></remarks>
    Private Function ExtendPersonFile(ByVal sex As String) As String
        Try
            '------Assume records are stored as separate strings
            '----------Variable for the ultimate index------------------
            Dim iUpper As Integer = UBound(garrPerson, 2)

            '------For our purpose here, the ID is not the array number
            '------Because we have an unknown partner, the row there must be an unique ID
            Dim sID As String = "@IXYFT" & iUpper & "TFYX@"
            ' The new row's ID is built from its row number, so it cannot clash with another added
            ' row: row 42 gets @IXYFT42TFYX@. The record fills the spare blank row at the end, and
            ' a new spare row is then added.
            garrPerson(0, iUpper) = sID
            garrPerson(2, iUpper) = "UNKNOWN"
            garrPerson(4, iUpper) = "unknown"
            garrPerson(6, iUpper) = sex

            ReDim Preserve garrPerson(18, iUpper + 1)
            Return sID
        Catch ex As Exception
            ExtendPersonFile = "0"
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Function
    ''' <summary>
    ''' Checks whether a family folder with this name already exists.
    ''' </summary>
    ''' <param name="strIn">The family name to check</param>
    ''' <returns>True if the name is already used</returns>
    ''' <remarks></remarks>
    Private Function CheckFamilyNames(ByVal strIn As String) As Boolean
        Try
            For Each sFolder As String In My.Computer.FileSystem.GetDirectories(gsFilePath & "families\", FileIO.SearchOption.SearchTopLevelOnly)
                ' The folder name starts 10 characters after gsFilePath, past the nine characters
                ' of families\. With gsFilePath C:\A\ and folder C:\A\families\Smith, Mid starts
                ' at 15 and gives Smith.
                Dim sName As String = Mid(sFolder, Len(gsFilePath) + 10)
                ' The match ignores case, so Smith and SMITH count as the same family. No match
                ' leaves the default False, and so does a missing families folder, which raises an
                ' error.
                If LCase(sName) = LCase(strIn) Then CheckFamilyNames = True
            Next
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Function

    ''' <summary>
    ''' All the individual database files (.csv) are built here.
    ''' It calls the functions to make the .xyt (tab separated) files
    ''' </summary>
    ''' <param name="strIn">The text file to be read</param>
    ''' <remarks></remarks>
    Private Sub MakeTheNewFiles(ByVal strIn As String)
        Try
            Me.Cursor = Cursors.WaitCursor
            gsFamilyName = TextBox1.Text
            If Not ValidateName(gsFamilyName) Then
                MsgBox("Family name must be letters without spaces. Hyphens and underscores are permitted.", , MB)
                Exit Sub
            End If

            '---By this time the directory is available
            If Not My.Computer.FileSystem.DirectoryExists(gsFilePath & "families\" & gsFamilyName) Then
                ' Folders are created only when missing. An existing folder is reused, and each
                ' file in it is overwritten by the writers, which open with append set to False.
                My.Computer.FileSystem.CreateDirectory(gsFilePath & "families\" & gsFamilyName)
                My.Computer.FileSystem.CreateDirectory(gsFilePath & "families\" & gsFamilyName & "\links\")
                My.Computer.FileSystem.CreateDirectory(gsFilePath & "families\" & gsFamilyName & "\my_files\")
            End If

            '------Show that changes are being made
            btnOpenFile.Enabled = False
            btnOpenFile.Text = "Step 1 of 4"

            ' ExtractFromGEDCOM writes gedcom_import.txt in the family folder, and
            ' ExtractFromGEDCOM2 then reads it, so the two must run in this order.
            If Not ExtractFromGEDCOM(strIn) Then
                MsgBox("The file could not be imported.", , MB)
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End If

            If Not gbExit Then
                btnOpenFile.Text = "Step 2 of 4"
                If Not ExtractFromGEDCOM2() Then
                    MsgBox("Import failed.", , MB)
                    Me.Cursor = Cursors.Arrow
                    Exit Sub
                End If
            End If
            '----Parts of the array are not put into the other files

            If Not gbExit Then
                '---Step two is the sort of the arrays
                RationaliseSource()

                RationaliseOther()

                ' The index arrays below hold row positions. They are built after
                ' RationaliseSource has reordered garrSource and before any writer looks IDs up in
                ' them.
                btnOpenFile.Text = "Step 3 of 4"
                '---Set link IDs (so new IDs can be used, rather than 
                '---those from the source files.
                MakeSwapIDArray()
                MakeFamilyIndex()
                MakeNoteIndex()
                MakeSourceIndex()
            End If

            '---Do the conversion

            If Not gbExit Then
                btnOpenFile.Text = "Step 3 of 4"
                WritePerson_csv()
            End If

            If Not gbExit Then
                btnOpenFile.Text = "Step 4 of 4"
                WriteFamily_csv()
            End If

            If Not gbExit Then
                btnOpenFile.Text = "Step 5 of 5"
                WriteOther_csv()
            End If
            ' Not guarded by gbExit, so the two media files are written even after the user quits.
            WriteSource_csv()
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Arrow

            If Not gbExit Then
                ' gbSuccess starts True and is only ever cleared. Any error caught along the way
                ' reports a failed import here, although the files written so far remain.
                If gbSuccess Then
                    MsgBox("Finished importing", , MB)
                    If gbHasImages Then MsgBox("This GEDCOM file refers to some media files." & vbNewLine & vbNewLine & _
                        "If you have these files, you should place them in the 'Links' folder.", vbInformation, MB)
                Else
                    MsgBox("Import Failed", , MB)
                End If
            End If

        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    ''' <summary>
    ''' All csv files have individual names, so this takes the individual
    ''' name (ending in //) and parses into first names and surname.
    ''' It does assume no middle names and goes for first and last.
    ''' Reconstruction of the name is part of displaying the information
    ''' in the obnedor (family tree viewer)
    '''     Returns the name_short and the forenames for the Person list
    ''' </summary>
    ''' <param name="sIn">The full name (including number suffix)</param>
    ''' <param name="iRow">Which row in the array holds the data for this person</param>
    ''' <remarks></remarks>
    Private Sub ExtractPersonName(ByVal sIn As String, ByVal iRow As Integer)
        Try
            ' Names shorter than 3 characters are cleared rather than parsed.
            If Len(sIn) < 3 Then
                garrPerson(2, iRow) = ""
                garrPerson(4, iRow) = ""
                Exit Sub
            End If

            '------Very normal for first name, surname format, as in 'Bob Hope/'
            '------Note that married women often have the same maiden names
            '------'Elaine Jones/Winchester/' handled by adding /.../ to surname
            '------and taking out of the forenames
            Dim i1 As Integer = InStr(sIn, "/", CompareMethod.Binary)

            '------Note that people don't always have two names
            '------So 'Cromwell/', with one slash, is taken as a name with none
            Dim i2 As Integer = InStrRev(sIn, "/", , CompareMethod.Binary)

            If i1 = i2 Then
                '------Handles some names with crazy use of /
                garrPerson(2, iRow) = ""
                ' Without two slashes, the whole text is taken as forenames and the surname is
                ' empty.
                garrPerson(4, iRow) = sIn
            ElseIf i1 < 3 Then
                '----Then assume it is a surname------------------
                garrPerson(2, iRow) = Mid(sIn, i1 + 1, i2 - i1 - 1)
                ' A first slash at position 1 or 2 means the name starts with the surname:
                ' /Cromwell/ gives surname Cromwell and no forenames.
                garrPerson(4, iRow) = "" '----------EMPTY-----------
            Else            '-----Assume fore and surname-------
                ' The surname is the text between the first and last slash. Elaine
                ' /Jones/Winchester/ keeps Jones/Winchester as the surname, and Bob /Hope/ gives
                ' surname Hope and forenames Bob.
                garrPerson(2, iRow) = Mid(sIn, i1 + 1, i2 - i1 - 1)
                garrPerson(4, iRow) = Trim(Strings.Left(sIn, i1 - 1))

            End If
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub
#End Region

#Region "Source and Association record cleanup and sorting"
    ''' <summary>
    ''' Source records have a problem linking correctly to the people.
    ''' It came from the GEDCOM file [1 OBJE [2 TITL]].
    ''' In the middle of getting the final text (older), we changed to 
    ''' to 'missing'person. Then we came back to the older text
    ''' but the array ([1, size]) values were one less. In fact, we
    ''' should be testing a level higher up than the scan value, as we 
    ''' cannot get the title if we are still seeing the Note of the source.
    ''' So the idea was to keep the last non-blank values in temp variables
    ''' and insert them if needed, but this meant that the records could not
    ''' be sorted on PersonID but had to be 'corrected' in another way.
    ''' Just out far too complicated, and corrected below.
    ''' </summary>
    Private Sub RationaliseSource()
        Dim c As Integer
        Dim vNext As Integer
        Dim iEndE As Integer
        Dim j As Integer
        Dim i As Integer
        Dim arrTempRow(4, 0) As String

        Try
            iEndE = garrSource.GetUpperBound(1)

            For j = 0 To iEndE
                For vNext = 0 To iEndE - j - 1
                    ' Bubble sort on column 1, the file name, moving all five columns of a row
                    ' together through arrTempRow. Nothing compares as an empty string, so rows
                    ' without a file, including the spare blank row, sort first.
                    If garrSource(1, vNext) > garrSource(1, vNext + 1) Then

                        For c = 0 To 4
                            arrTempRow(c, 0) = garrSource(c, (vNext + 1))
                        Next
                        For c = 0 To 4
                            garrSource(c, (vNext + 1)) = garrSource(c, vNext)
                        Next
                        For c = 0 To 4
                            garrSource(c, vNext) = arrTempRow(c, 0)
                        Next
                    End If
                Next
            Next
            '---Now the array is sorted on the file name
            For i = 0 To iEndE - 1
                ' Rows are sorted on file name, so equal names are neighbours. Copying forward row
                ' by row gives the whole run the first row's link ID: rows for a.jpg with IDs 3, 7
                ' and 9 all end with 3.
                If (garrSource(1, i) = garrSource(1, i + 1)) Then
                    garrSource(4, i + 1) = garrSource(4, i)
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    ''' <summary>
    ''' The other array has three rows for each association.
    ''' Row 1 is the association ID, and presumably, rows 2 and 3 make a unique
    ''' combination. This routine moves the note one from the LHS (the one with the note)
    ''' to RHS (6) - the one to match. Then the ROW 0 (name) in the LHS row (1) is null.
    '''     e.g. father, son;  son, son, son with different notes entered always for father.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RationaliseOther()
        Dim c1, c2 As Integer
        Dim s1 As String
        Dim s2 As String

        Try
            For c1 = 0 To garrOther.GetUpperBound(1)
                s1 = garrOther(1, c1)
                s2 = garrOther(2, c1)
                For c2 = c1 To garrOther.GetUpperBound(1)
                    ' A pair such as (I1, I2, note godfather) and a later (I2, I1, note godson) is
                    ' merged. The earlier row takes the later row's note as its right-hand note in
                    ' column 6, and the later row's column 0 is cleared so WriteOther_csv skips
                    ' it. Because c2 starts at c1, the earlier row of each pair is the one kept.
                    If s2 = garrOther(1, c2) And s1 = garrOther(2, c2) Then
                        garrOther(6, c1) = garrOther(5, c2)
                        garrOther(0, c2) = ""
                    End If
                Next
            Next
        Catch ex As Exception
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub
#End Region

#Region "Write the destination files"
    ''' <summary>
    ''' Writes the main file
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WritePerson_csv()
        Dim bar As Double
        Dim strDestPath As String
        Dim i As Integer
        Dim j As Integer
        Dim ip As Integer
        Dim ifam As Integer
        Dim sData As String
        Dim sIDline As String
        Dim sRecordField As String
        Dim n As Integer
        Dim iEnd1 As Integer

        Try

            iEnd1 = garrPerson.GetUpperBound(1)
            ' With only the spare row the bound is 0, and the first ratio would be 0 / 0. Using 1
            ' keeps the ratio a number that CInt can convert.
            If iEnd1 = 0 Then iEnd1 = 1

            bar = 0
            ProgressBar1.Visible = True

            strDestPath = gsFilePath & "families\" & gsFamilyName & "\person.xyt"
            '----Although the file is opened with sw, begin overwrites----------
            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strDestPath, False)

                '---XY row titles (short and unique)-------
                '-----and the same as the original file---
                sw.WriteLine("""IDofPerson"",""LevelOfHide"",""SurnameBorn""," & _
                    """NotUsed"",""Forenames"",""PlaceOfBirth"",""Sex""," & _
                    """DateOfBirth"",""YearOfBirth"",""DateOfDeath""," & _
                    """IDOfFather"",""IDOfMother"",""PlaceOfDeath""," & _
                    """BriefNote"",""Notes"",""PrivateNotes"",""UUID""," & _
                    """LastModified"",")

                For i = 0 To garrPerson.GetUpperBound(1)
                    '----Some rows have no records in the array
                    '----These were rows not relevant to this export----
                    If garrPerson(0, i) <> "" Then

                        '-----The rows (18 records)------------
                        For j = 0 To 17
                            '-------Is the record in the source?---
                            If garrPerson(j, i) Is Nothing Or garrPerson(j, i) = "#ERROR 448#" Then
                                ' Missing columns and the #ERROR 448# marker are both written as
                                ' empty quoted fields. This keeps 18 fields per row to match the
                                ' header. Column 18 of the array is never written.
                                sw.Write("""" & """,")
                            Else
                                sData = garrPerson(j, i)  'Does not change content of array
                                '----From test data, each record looks different----
                                '----Identifiers must be same as y axis aliases in xy database---
                                '----IDs are the first record----------------
                                If j = 0 Then
                                    ' The new ID is the person's position in garrSwapID plus 1, so
                                    ' the third person read gets ID 3. An ID that is not found is
                                    ' written unchanged.
                                    ip = System.Array.IndexOf(garrSwapID, sData)
                                    If ip > -1 Then
                                        sData = ip + 1
                                    End If
                                End If

                                '----Parents----
                                If j = 1 Then
                                    ' Column 1 holds the FAMC family ID, which is not written to
                                    ' the file. Instead, that family's husband and wife fill
                                    ' columns 10 and 11. This works only because j reaches 1
                                    ' before 10 and 11 in the same row. For example, a FAMC of
                                    ' @F5@ whose HUSB is the second person read gives IDOfFather
                                    ' 2. A person with no FAMC skips this, since column 1 is then
                                    ' Nothing.
                                    sData = ""
                                    ifam = System.Array.IndexOf(gidxFamily, garrPerson(1, i))
                                    If ifam > -1 Then
                                        '----------Husband-----------
                                        sIDline = garrFamily(1, ifam)
                                        If sIDline <> "" Then
                                            ip = System.Array.IndexOf(garrSwapID, sIDline)
                                            If ip > -1 Then
                                                garrPerson(10, i) = ip + 1
                                            End If
                                        Else
                                            ' A family without a husband clears any father already
                                            ' set.
                                            garrPerson(10, i) = ""
                                        End If

                                        '----------Wife----------
                                        sIDline = garrFamily(2, ifam)
                                        If sIDline <> "" Then
                                            ip = System.Array.IndexOf(garrSwapID, sIDline)
                                            If ip > -1 Then
                                                garrPerson(11, i) = ip + 1
                                            End If
                                        Else
                                            garrPerson(11, i) = ""
                                        End If

                                    End If
                                End If

                                '-----Sex ---------
                                If j = 6 Then
                                    ' Only an empty sex becomes U. A person with no SEX line never
                                    ' reaches here and is written with an empty field.
                                    If sData = "" Then sData = "U"
                                End If

                                '----MUST be done with last tests Notes and Private Notes---
                                If j = 14 Or j = 15 Then
                                    ' Each note ID found in the text is replaced by that note's
                                    ' text before Reformat runs, so <BR/> breaks inside note texts
                                    ' also become line breaks.
                                    sRecordField = ""
                                    For n = 0 To garrNote.GetUpperBound(1)
                                        sRecordField = garrNote(0, n)
                                        sData = Replace(sData, sRecordField, garrNote(1, n))
                                    Next
                                    sData = Reformat(sData)
                                End If

                                If IsNothing(sData) Then sData = ""
                                '-----This must be always last of the ifs---------
                                sw.Write("""" & sData & """,")
                            End If
                        Next
                        ' Every field, the last one included, ends with a comma, matching the
                        ' header line, which also ends with a comma.
                        sw.WriteLine()
                    End If

                    '-------------This bit implements a progress bar--------------------
                    bar = i / iEnd1
                    If bar > 1 Then bar = 1
                    ProgressBar1.Value = CInt(ProgressBar1.Maximum * bar)
                    ' DoEvents lets the Exit button run during the loop. The button sets gbExit,
                    ' which stops the loop, and Using closes the file written so far.
                    Application.DoEvents()

                    If gbExit Then Exit For
                Next

                '-----Clean up results----
            End Using
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the marriage.xyt file, for marriage records
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WriteFamily_csv()
        Dim bar As Double
        Dim strDestPath As String
        Dim i As Integer
        Dim j As Integer
        Dim ip As Integer
        Dim iMax As Integer
        Dim sData As String
        Dim strReformatted As String = ""

        Try
            iMax = garrFamily.GetUpperBound(1)
            If iMax = 0 Then iMax = 1

            bar = 0
            ProgressBar1.Visible = True

            strDestPath = gsFilePath & "families\" & gsFamilyName & "\marriage.xyt"
            '----Although the file is opened with sw, begin overwrites----------
            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strDestPath, False)

                '---XY row titles (short and unique)-------
                '-----and the same as the original file---
                sw.WriteLine("""MarriageID"",""MaleID"",""FemaleID""," & _
                    """DateOfMarriage"",""EndOfMarriage"",""Notes"",")


                For i = 0 To garrFamily.GetUpperBound(1)
                    '---0=FAmily ID; 1=husband; 2=wife, 3=date of marriage; 4=date ended
                    '----As only 6 columns, stores array notes 

                    '----Do only complete marriages at the moment
                    '------For the name and expansion, which link column is empty?
                    If garrFamily(0, i) = "" Or garrFamily(1, i) = "" Or garrFamily(2, i) = "" Then
                        ' A family missing its ID, husband or wife goes to discards.csv, not to
                        ' marriage.xyt.
                        If IsNothing(garrFamily(5, i)) Then sData = "" Else sData = Reformat(garrFamily(5, i))

                        '----------Use the index and get the relevant associated notes---
                        ip = System.Array.IndexOf(gidxNote, garrFamily(5, i))
                        If ip > -1 Then
                            sData = sData & Reformat(garrNote(1, ip))
                        End If

                        If IsNothing(sData) Then
                            sData = ""
                        Else
                            sData = Reformat(garrFamily(5, i))
                            ' Discarded rows follow the column order of the header added later:
                            ' family, husband, wife, married, ended, notes, with the old GEDCOM
                            ' IDs unchanged.
                            strReformatted = strReformatted & """" & garrFamily(0, i) & """,""" & _
                                garrFamily(1, i) & """,""" & _
                                garrFamily(2, i) & """,""" & _
                                garrFamily(3, i) & """,""" & _
                                garrFamily(4, i) & """,""" & sData & """," & vbNewLine
                        End If
                    Else
                        ' MarriageID is the row position plus 1, not a value from the GEDCOM file.
                        sw.Write("""" & CStr(i + 1) & """,")
                        For j = 1 To 5
                            '-------Is the record in the source?---
                            If garrFamily(j, i) Is Nothing Or garrFamily(j, i) = "#ERROR 448#" Then
                                sw.Write("""" & """,")
                            Else
                                sData = Reformat(garrFamily(j, i))

                                '----It is <3 because the other columns are names and date
                                If j < 3 Then
                                    ' Husband and wife become new person IDs. An ID that is not
                                    ' found leaves the field empty rather than keeping the old
                                    ' one.
                                    ip = System.Array.IndexOf(garrSwapID, sData)
                                    If ip > -1 Then
                                        sData = ip + 1
                                    Else
                                        sData = ""
                                    End If
                                End If

                                If j = 5 Then
                                    ' Column 5 holds the raw lines of the family record. Note text
                                    ' is added only when the whole column equals a note ID in
                                    ' gidxNote.
                                    If IsNothing(garrFamily(j, i)) Then sData = "" Else sData = Reformat(garrFamily(j, i))


                                    '----------Use the index and get the relevant associated notes---
                                    ip = System.Array.IndexOf(gidxNote, garrFamily(j, i))
                                    If ip > -1 Then
                                        sData = sData & Reformat(garrNote(1, ip))
                                    End If
                                End If

                                If IsNothing(sData) Then sData = ""

                                '-----This must be always last of the ifs---------
                                sw.Write("""" & sData & """,")
                            End If
                        Next
                        sw.WriteLine()

                    End If

                    '-------------This bit implements a progress bar--------------------
                    bar = i / iMax
                    If bar > 1 Then bar = 1
                    ProgressBar1.Value = CInt(ProgressBar1.Maximum * bar)
                    Application.DoEvents()

                    If gbExit Then Exit For
                Next
                '-----Clean up results----
            End Using

            '--The 'extra' file is now closed

            '-----This needs additional work but works
            If Len(strReformatted) > 20 Then
                ' The spare blank row at the end of garrFamily always lands here as six empty
                ' quoted fields and a newline, which is 20 characters. So more than 20 means at
                ' least one real family was discarded.
                strReformatted = """Family"",""Husband"",""Wife"",""Married"",""Ended""," & _
                    """Notes, may be on multiple lines. Please check.""," & vbNewLine & strReformatted
                ' Written as ASCII, so characters outside ASCII are saved as question marks.
                My.Computer.FileSystem.WriteAllText(gsFilePath & "families\" & gsFamilyName & "\discards.csv", strReformatted, False, System.Text.Encoding.ASCII)
                If MsgBox("Some 'marriages' could not be used and have been discarded." & vbNewLine & _
                        "They were saved as " & gsFilePath & "families\" & gsFamilyName & "\discards.csv" & vbNewLine & _
                        "Do you want to see them? They may have useful notes.", MsgBoxStyle.YesNo Or MsgBoxStyle.Information, _
                        "Marriages discarded because a spouse is not known.") = MsgBoxResult.Yes Then
                    ' Opens the file with the program Windows associates with csv files.
                    Process.Start(gsFilePath & "families\" & gsFamilyName & "\discards.csv")
                End If
            End If
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the associations file.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WriteOther_csv()
        Dim bar As Double
        Dim strDestPath As String
        Dim i As Integer
        Dim j As Integer
        Dim ip As Integer
        Dim iMax As Integer
        Dim sData As String

        Try

            iMax = garrOther.GetUpperBound(1)
            If iMax = 0 Then iMax = 1

            bar = 0
            ProgressBar1.Visible = True

            strDestPath = gsFilePath & "families\" & gsFamilyName & "\association.xyt"
            '----Although the file is opened with sw, begin overwrites----------

            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strDestPath, False)

                '---XY row titles (short and unique)-------
                '-----and the same as the original file---
                sw.WriteLine("""AssociationID"",""LeftID"",""RightID"",""DateOfAssociation"",""EndOfAssociation"",""LeftNotes"",""RightNotes"",")

                For i = 0 To garrOther.GetUpperBound(1)

                    ' Rows whose column 0 was cleared by RationaliseOther are skipped, and so is
                    ' the spare blank row.
                    If garrOther(0, i) = "" Then

                    Else
                        ' AssociationID is the row position plus 1, so IDs have gaps where rows
                        ' were merged.
                        sw.Write("""" & CStr(i + 1) & """,")
                        For j = 1 To 6
                            '-------Is the record in the source?---
                            If garrOther(j, i) Is Nothing Or garrOther(j, i) = "#ERROR 448#" Then
                                sw.Write("""" & """,")
                            Else
                                sData = Reformat(garrOther(j, i))
                                If j < 3 Then
                                    ' As in the marriage file, unknown person IDs are written
                                    ' empty.
                                    ip = System.Array.IndexOf(garrSwapID, sData)
                                    If ip > -1 Then
                                        sData = ip + 1
                                    Else
                                        sData = ""
                                    End If
                                End If

                                If IsNothing(sData) Then sData = ""

                                '-----This must be always last of the ifs---------
                                sw.Write("""" & sData & """,")
                            End If
                        Next
                        sw.WriteLine()
                    End If

                    '-------------This bit implements a progress bar--------------------
                    bar = i / iMax
                    If bar > 1 Then bar = 1
                    ProgressBar1.Value = CInt(ProgressBar1.Maximum * bar)
                    Application.DoEvents()

                    If gbExit Then Exit For
                Next

                '-----Clean up results----
            End Using
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the files that link each person to the media files
    ''' (linkpersonsource.xyt) and list the media files (source.xyt).
    ''' No record adjustments are made.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub WriteSource_csv()
        Dim strDestPath As String

        Dim sRecord As String = ""
        Dim i As Integer
        '------Destination for array position----------
        Dim ip As Integer = 0
        Dim c As Integer
        Dim n As Integer

        Try

            '---------Field numbers for each file----
            i = 0

            ProgressBar1.Visible = True
            strDestPath = gsFilePath & "families\" & gsFamilyName & "\linkpersonsource.xyt"
            '----Although the file is opened with sw, begin overwrites----------

            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strDestPath, False)
                '---XY row titles (short and unique)-------
                '-----and the same as the original file---

                sw.WriteLine("""PersonID"",""SourceID"",""Comment"",")
                '------------Ready to go through source array-----
                '---i = the position in the source array-------
                For i = 0 To garrSource.GetUpperBound(1)
                    '-------------Get the ID from the old file----
                    If garrSource(0, i) = "" Or garrSource(1, i) = "" Then

                    Else
                        '------------ip in array garrSwapID is the new person number-------
                        ip = System.Array.IndexOf(garrSwapID, garrSource(c, i))
                        ' The lookup above uses c, which is still 0 in Part I, so it reads column
                        ' 0, the old person ID. A person not in garrSwapID gets no link row.
                        If ip > -1 Then
                            sw.Write("""" & CStr(ip + 1) & """,")

                            ' Column 4 is the shared link ID set by RationaliseSource, so every
                            ' person linked to the same file points at the same source row.
                            If garrSource(4, i) <> "" Then
                                sw.Write("""" & garrSource(4, i) & """,")
                            Else
                                sw.Write("""" & """,")    '--Not in original
                            End If

                            If garrSource(3, i) <> "" Then
                                sw.Write("""" & garrSource(3, i) & """,")
                            Else
                                sw.Write("""" & """,")    '--Not in original
                            End If

                            sw.WriteLine()
                        End If
                    End If
                Next
            End Using

            '-----Part II---------
            '-----Keep track of file so each file copied once only------
            '-----Link IDs start at 0, so -1 stands for none written yet------
            c = -1
            strDestPath = gsFilePath & "families\" & gsFamilyName & "\source.xyt"
            '----Although the file is opened with sw, begin overwrites----------
            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(strDestPath, False)
                sw.WriteLine("""ID"",""SourcePath"",""Text"",")
                '-----garrSource: 0: Person ID; 1 = filname; 2 = title; 3 = Note; 4 = ID for link
                '----Write only the four continuous data - sorted earlier on filename/title---
                '----File names without a drive are taken to be in the links folder
                For n = 0 To garrSource.GetUpperBound(1)
                    ' Rows without a person or a file are skipped, as in Part I.
                    If garrSource(0, n) = "" Or garrSource(1, n) = "" Then
                    Else
                        '-----This is a duplicated file, as with several persons on a ceremony---
                        If c <> garrSource(4, n) Then
                            ' c holds the last link ID written. After RationaliseSource, rows with
                            ' the same file name sit together and share one ID, so each file is
                            ' written once. c is compared as a number with the text ID.
                            sw.Write("""" & garrSource(4, n) & """,")
                            If garrSource(1, n) <> "" Then
                                If InStr(garrSource(1, n), ":", CompareMethod.Binary) <> 0 Then
                                    sw.Write("""" & garrSource(1, n) & """,")
                                Else
                                    ' A name containing a colon, such as one with a drive letter,
                                    ' is kept as it is. Any other name is taken to be in the links
                                    ' folder, so photo.jpg becomes links\photo.jpg.
                                    sw.Write("""links\" & garrSource(1, n) & """,")
                                End If
                            Else
                                sw.Write("""" & """,")
                            End If

                            If garrSource(2, n) <> "" Then
                                sw.Write("""" & garrSource(2, n) & """,")
                            Else
                                sw.Write("""" & """,")    '--Not in original
                            End If

                            sw.WriteLine()
                            c = garrSource(4, n)
                        End If
                    End If
                Next
            End Using

        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub
#End Region

#Region "Sort by date, read best dates and times and make array handles"
    ''' <summary>
    ''' Builds the array of the old person IDs, so that the position
    ''' of an ID in the array gives the new ID
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeSwapIDArray()
        Dim i As Integer
        Try
            For i = 0 To garrPerson.GetUpperBound(1)
                garrSwapID(i) = garrPerson(0, i)
                ReDim Preserve garrSwapID(i + 1)
            Next

            ' The loop leaves i one past the last row and the array two slots longer than the rows
            ' it filled, so cutting to i - 2 also drops the spare blank row kept at the end of
            ' garrPerson. For example, 3 people give an upper bound of 3, the loop ends with i =
            ' 4, and indices 0 to 2 remain. With no people the bound becomes -1, an empty array.
            ReDim Preserve garrSwapID(i - 2)
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    Private Sub MakeFamilyIndex()
        Dim i As Integer
        Try
            For i = 0 To garrFamily.GetUpperBound(1)
                gidxFamily(i) = garrFamily(0, i)
                ReDim Preserve gidxFamily(i + 1)
            Next
            ReDim Preserve gidxFamily(i - 2)
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    Private Sub MakeNoteIndex()
        Dim i As Integer
        Try
            For i = 0 To garrNote.GetUpperBound(1)
                gidxNote(i) = garrNote(0, i)
                ReDim Preserve gidxNote(i + 1)
            Next

            ReDim Preserve gidxNote(i - 2)
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    Private Sub MakeSourceIndex()
        Dim i As Integer
        Try
            For i = 0 To garrSource.GetUpperBound(1)
                gidxSource(i) = garrSource(0, i)
                ReDim Preserve gidxSource(i + 1)
            Next
            ReDim Preserve gidxSource(i - 2)
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub
#End Region

#End Region

#Region "Changes made to the GEDCOM file"
    ''' <summary>
    ''' By this time, we should have the import file just with information about people
    ''' This file extracts the information and fills arrays awaiting the building of the
    ''' database.
    ''' </summary>
    ''' <returns>Success value</returns>
    ''' <remarks></remarks>
    Private Function ExtractFromGEDCOM2() As Boolean
        Dim bar As Double
        Dim lCount As Long = 0
        Dim iEndFile As Long
        Dim iPerson As Integer
        Dim iSource As Integer
        Dim iOther As Integer
        Dim sCurLevel As String
        Dim s0 As String
        Dim iStart As Integer
        Dim sInline As String
        Dim sKey As String       '---Stores the heading for the individual line
        Dim sPrevKey As String
        Dim sPerson As String
        Dim arrFamilyMembers() As String
        Dim i As Integer
        Dim iLevel As Integer
        Dim z As Integer
        Dim sParentOfSpouse As String

        iEndFile = CountFileRows(gsFilePath & "families\" & gsFamilyName & "\gedcom_import.txt")
        If iEndFile = 0 Then iEndFile = 1
        bar = 0

        Try
            Using srReader As New StreamReader(gsFilePath & "families\" & gsFamilyName & "\gedcom_import.txt", System.Text.Encoding.Default)
                sKey = ""
                sPerson = ""
                iStart = 0
                s0 = ""
                sPrevKey = ""
                sCurLevel = "zz"
                ' arrFamilyMembers holds the husband, wife and children of the current family in the
                ' order read, so a family media file can be linked to each of them. Only slots 0
                ' to 30 are cleared and scanned.
                ReDim arrFamilyMembers(30000)
                i = 0

                Do
                    sInline = srReader.ReadLine()
                    If IsNothing(sInline) Then Exit Do
                    ' A line of dashes starts a new level 0 record, so the list of family members
                    ' is emptied.
                    If sInline = "" Or Strings.Left(sInline, 4) = "----" Then
                        If Strings.Left(sInline, 4) = "----" Then
                            For i = 0 To 30
                                arrFamilyMembers(i) = ""
                            Next
                            i = 0
                        End If

                    Else
                        ' The first character must be a digit. Any other line makes CInt throw,
                        ' and the import stops with a failure.
                        iLevel = CInt(Strings.Left(sInline, 1))
                        Select Case iLevel
                            Case 0
                                garrCurrentLevel(0) = Mid(sInline, 3, 4)
                                For z = 1 To 10
                                    garrCurrentLevel(z) = ""
                                Next
                            Case 1
                                garrCurrentLevel(1) = Mid(sInline, 3, 4)
                                For z = 2 To 10
                                    garrCurrentLevel(z) = ""
                                Next
                            Case 2
                                garrCurrentLevel(2) = Mid(sInline, 3, 4)
                                For z = 3 To 10
                                    garrCurrentLevel(z) = ""
                                Next
                            Case 3
                                garrCurrentLevel(3) = Mid(sInline, 3, 4)
                                For z = 4 To 10
                                    garrCurrentLevel(z) = ""
                                Next
                            Case 4
                                garrCurrentLevel(4) = Mid(sInline, 3, 4)
                                For z = 5 To 10
                                    garrCurrentLevel(z) = ""
                                Next
                            Case 5
                                garrCurrentLevel(5) = Mid(sInline, 3, 4)
                                For z = 6 To 10
                                    garrCurrentLevel(z) = ""
                                Next
                        End Select
                        ' The first pass normalised every line to a level, a space, a
                        ' four-character key and a space. So the key is always at columns 3 to 6
                        ' and the value starts at 8: 1 SEX_ M gives SEX_ and M.
                        sKey = Mid(sInline, 3, 4)
                        iStart = 8  '---Not sure this works with various GEDCOM (GED) files----
                        If Strings.Left(sInline, 2) = "0 " Then
                            s0 = sKey           '---So we have FAM and INDI
                            Select Case s0
                                Case "INDI"
                                    ' Each new record fills the spare blank row at the end of its
                                    ' array, and ReDim Preserve adds a new spare row. iPerson then
                                    ' stays the row of the current record, whichever array that
                                    ' record is in.
                                    iPerson = UBound(garrPerson, 2)
                                    garrPerson(0, iPerson) = Trim(Mid(sInline, iStart))
                                    sPerson = garrPerson(0, iPerson)
                                    ReDim Preserve garrPerson(18, iPerson + 1)
                                Case "FAM_"
                                    iPerson = UBound(garrFamily, 2)
                                    garrFamily(0, iPerson) = Trim(Mid(sInline, iStart))
                                    ReDim Preserve garrFamily(5, iPerson + 1)
                                Case "NOTE"
                                    iPerson = UBound(garrNote, 2)
                                    garrNote(0, iPerson) = Trim(Mid(sInline, iStart))
                                    ReDim Preserve garrNote(2, iPerson + 1)
                            End Select
                        Else
                            ' Every OBJE line below level 0 starts a source row tied to
                            ' garrPerson(0, iPerson), with its own row number as a provisional
                            ' link ID. Later TITL, FILE and NOTE lines under that OBJE fill row
                            ' iSource.
                            If sKey = "OBJE" Then
                                iSource = UBound(garrSource, 2)
                                garrSource(0, iSource) = garrPerson(0, iPerson)
                                garrSource(4, iSource) = CStr(iSource)
                                ReDim Preserve garrSource(4, iSource + 1)
                            End If

                            '/---This part looks to see that the heading is the one relating to
                            '----the key needed for a record
                            '-----s0 = heading for the record 0 INDI, 0 FAM_
                            Select Case s0
                                Case "INDI"
                                    '-----We are in the person part of the document
                                    Select Case sKey
                                        Case "NAME"
                                            ' Only a NAME directly under INDI counts. The first
                                            ' one is split into surname and forenames, and later
                                            ' ones are kept in the notes.
                                            If garrCurrentLevel(iLevel - 1) = "INDI" Then
                                                If garrPerson(2, iPerson) = "" Then
                                                    ExtractPersonName(Mid(sInline, iStart), iPerson)
                                                Else
                                                    garrPerson(14, iPerson) = garrPerson(14, iPerson) & "Alternative name: " _
                                                        & Mid(sInline, iStart) & vbNewLine
                                                End If
                                            End If
                                        Case "OTHN", "_AKA", "_FRK", "NICK", "ALIA", "_OTH", _
                                                "AKAN", "ADPN"
                                            ' These keys are read only at level 2 under INDI. The
                                            ' iLevel > 1 test keeps iLevel - 2 from going below 0.
                                            If iLevel > 1 Then
                                                '---If not indi then change name part of NAME field----
                                                If garrCurrentLevel(iLevel - 2) = "INDI" Then
                                                    garrPerson(14, iPerson) = garrPerson(14, iPerson) _
                                                        & "Alternative name: " & Mid(sInline, iStart) & vbNewLine
                                                End If
                                            End If
                                        Case "SEX_"
                                            garrPerson(6, iPerson) = Mid(sInline, iStart)
                                        Case "_UID"
                                            garrPerson(16, iPerson) = Mid(sInline, iStart)

                                        Case "FAMC"
                                            ' Only the first FAMC is kept, so a person linked to
                                            ' several families takes parents from the first one.
                                            If garrPerson(1, iPerson) = "" Then
                                                garrPerson(1, iPerson) = Mid(sInline, iStart)
                                            End If

                                        Case "DATE"
                                            Select Case garrCurrentLevel(iLevel - 1)
                                                Case "BIRT"
                                                    garrPerson(7, iPerson) = Mid(sInline, iStart)
                                                Case "DEAT"
                                                    garrPerson(9, iPerson) = Mid(sInline, iStart)
                                            End Select

                                        Case "PLAC"
                                            Select Case garrCurrentLevel(iLevel - 1)
                                                Case "BIRT"
                                                    garrPerson(5, iPerson) = Mid(sInline, iStart)
                                                Case "DEAT"
                                                    garrPerson(12, iPerson) = Mid(sInline, iStart)
                                            End Select

                                        Case "NOTE"
                                            '-----At the level 2----
                                            If garrCurrentLevel(iLevel - 1) = "OBJE" Then
                                                garrSource(3, iSource) = Mid(sInline, iStart)
                                            ElseIf garrCurrentLevel(iLevel - 1) = "ASSO" Then
                                                garrOther(5, iOther) = Mid(sInline, iStart)
                                            End If

                                        Case "TITL"
                                            If garrCurrentLevel(iLevel - 1) = "OBJE" Then
                                                garrSource(2, iSource) = Mid(sInline, iStart)
                                            End If

                                        Case "FILE"
                                            If garrCurrentLevel(iLevel - 1) = "OBJE" Then
                                                garrSource(1, iSource) = Mid(sInline, iStart)
                                            End If

                                        Case "ASSO"
                                            If sKey = "ASSO" Then
                                                '/----If this was an association, make a record of it----
                                                iOther = UBound(garrOther, 2)
                                                garrOther(0, iOther) = CStr(iOther)
                                                garrOther(1, iOther) = sPerson
                                                garrOther(2, iOther) = Trim(Mid(sInline, 8))
                                                ReDim Preserve garrOther(6, iOther + 1)
                                            End If
                                    End Select

                                    '----Keep the original lines in the private notes----
                                    If IsNothing(garrPerson(15, iPerson)) Then
                                        ' The first line of each person's private notes records
                                        ' the old GEDCOM ID and the import date. After that, every
                                        ' raw line of the INDI record is appended.
                                        garrPerson(15, iPerson) = "[Gedcom ID was " & sPerson & " " & Trim(Mid(sInline, 3)) _
                                            & " at import to XY " & Format(Now, "yyyy-MM-dd") & " ]" & vbNewLine & sInline
                                    Else
                                        garrPerson(15, iPerson) = garrPerson(15, iPerson) & vbNewLine & sInline
                                    End If

                                    '-----16 columns + 1 set in the other function-----
                                    garrPerson(17, iPerson) = Format(Now, "yyyy-MM-dd HH:mm:ss")

                                Case "FAM_"
                                    '-----We are in the Family part of moving the information---
                                    Select Case sKey
                                        '----NOTE: All families at current level, but need to continue
                                        '----      down the hierarchy to get date and place of marriage---
                                        Case "HUSB"
                                            ' Only the first HUSB and the first WIFE are kept.
                                            ' Each kept spouse, and every CHIL, also goes into
                                            ' arrFamilyMembers for family media links.
                                            If garrFamily(1, iPerson) = "" Then
                                                garrFamily(1, iPerson) = Mid(sInline, iStart)
                                                arrFamilyMembers(i) = garrFamily(1, iPerson)
                                                i = i + 1
                                            Else
                                                '----SKIP
                                            End If
                                            '------Expect a record on each line, 1 ...1 2 ...2, etc-----
                                        Case "WIFE"
                                            If garrFamily(2, iPerson) = "" Then
                                                garrFamily(2, iPerson) = Mid(sInline, iStart)
                                                arrFamilyMembers(i) = garrFamily(2, iPerson)
                                                i = i + 1
                                            Else
                                                '--SKIP -----
                                            End If

                                        Case "CHIL"
                                            arrFamilyMembers(i) = Mid(sInline, iStart)
                                            i = i + 1

                                        Case "DATE"
                                            sParentOfSpouse = garrCurrentLevel(iLevel - 1)
                                            ' Only a DATE under MARR is kept, as the marriage
                                            ' date.
                                            If sParentOfSpouse = "MARR" Then garrFamily(3, iPerson) = Mid(sInline, iStart)

                                        Case "FILE"

                                            '-----The family media file is linked to each member of the family----
                                            i = 0
                                            ' A family media file is linked to every member in
                                            ' arrFamilyMembers. Each member gets its own source row
                                            ' and link ID, and RationaliseSource later gives rows
                                            ' with the same file one shared ID.
                                            Do
                                                If arrFamilyMembers(i) <> "" Then
                                                    iSource = UBound(garrSource, 2)
                                                    ReDim Preserve garrSource(4, iSource + 1)
                                                    garrSource(0, iSource) = arrFamilyMembers(i)
                                                    garrSource(4, iSource) = CStr(iSource)
                                                    garrSource(1, iSource) = Mid(sInline, iStart)
                                                End If
                                                i = i + 1
                                            Loop Until i > 30
                                    End Select

                                    '-----Putting all notes together if more than one line----
                                    '_____Should be in an array sent to the separate table---
                                    If IsNothing(garrFamily(5, iPerson)) Then
                                        ' Column 5 collects every raw line of the family record,
                                        ' separated by line breaks. WriteFamily_csv writes it as
                                        ' the marriage notes.
                                        garrFamily(5, iPerson) = sInline
                                    Else
                                        garrFamily(5, iPerson) = garrFamily(5, iPerson) & vbNewLine & sInline
                                    End If

                                Case "NOTE"
                                    '-----We are in the note part of moving the information---
                                    Select Case sKey
                                            '-----More things ahead, like a record identity (excluding DATE etc)
                                            '------the parent record (administrative, citation, citation to other citation)
                                            '------where a citation has a map in the record, ... So we need the data
                                            '----OR better still, return to the main document if on this level---
                                            '------and put the note as THE source record to which others can link
                                        Case "CHAN", "DATE", "TIME"
                                        ' Change and date lines are skipped. All other lines of a
                                        ' note record, including their level and key, are joined
                                        ' without a separator.
                                        Case Else
                                            '----Just join the bits that make sense together---
                                            garrNote(1, iPerson) = garrNote(1, iPerson) & sInline

                                    End Select
                            End Select
                        End If

                        sPrevKey = sKey
                    End If
                    '-------------This bit implements a progress bar--------------------
                    lCount = lCount + 1
                    bar = lCount / iEndFile
                    If bar > 1 Then bar = 1
                    ProgressBar1.Value = CInt(ProgressBar1.Maximum * bar)
                    ' DoEvents keeps the form responsive so the Exit button can set gbExit, which
                    ' ends this loop.
                    Application.DoEvents()
                    If gbExit Then Exit Do
                Loop Until IsNothing(sInline) = True

                '-----Clean up results----
                srReader.Close()
            End Using
            ' Also reached when the user quits part way through. MakeTheNewFiles checks gbExit
            ' before the next step.
            Return True

        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Lines longer than 250 must have 'run-ons' each starting with CONC.
    ''' This routine takes each true new line and writes the text file
    ''' gedcom_import.txt without the run-on lines: CONC lines are joined
    ''' to the line before, and CONT lines are joined with a <BR/>.
    ''' Each level 0 record is preceded by a line of dashes, keys are
    ''' padded to four characters (FAM becomes FAM_) and quotes are doubled.
    ''' It relies heavily on the structure of a GEDCOM file for its
    ''' success. 1 Lines will hold most fields, while 2 lines hold
    ''' adjectives that modify the main title.
    ''' </summary>
    ''' <param name="sFileIn">The input GEDCOM</param>
    ''' <returns>False if an abend</returns>
    ''' <remarks></remarks>
    Private Function ExtractFromGEDCOM(ByVal sFileIn As String) As Boolean
        Dim bar As Double
        Dim sNew As String
        Dim sOld As String
        Dim strDestPath As String
        Dim lCount As Long
        Dim iEndFile As Long
        Dim swWriter As StreamWriter

        Try
            lCount = 0
            iEndFile = CountFileRows(sFileIn)
            If iEndFile = 0 Then iEndFile = 1

            bar = 0
            sOld = """"
            sNew = """"""

            ProgressBar1.Visible = True

            strDestPath = gsFilePath & "families\" & gsFamilyName & "\gedcom_import.txt"

            swWriter = My.Computer.FileSystem.OpenTextFileWriter(strDestPath, False)
            Using srReader As New StreamReader(sFileIn, System.Text.Encoding.Default)
                Using swWriter
                    Dim sNewLine As String = ""
                    Dim sGotKey As String = ""
                    Dim iStart As Integer = 0
                    Dim iLen As Integer
                    Dim sFullLine As String
                    Do
                        sFullLine = srReader.ReadLine()
                        If IsNothing(sFullLine) Then
                            Exit Do
                        End If
                        ' Leading spaces are removed so the level digit is always the first
                        ' character and the key starts at column 3.
                        sFullLine = Trim(sFullLine)

                        '/--------------Do not write run-on lines as new lines----------------------
                        If Mid(sFullLine, 3, 4) = "CONC" Then

                        ElseIf Mid(sFullLine, 3, 4) = "CONT" Then
                            ' No line break is written here, so the continued text stays on the
                            ' same line. Reformat turns the <BR/> back into a line break when the
                            ' csv files are written.
                            swWriter.Write("<BR/>")
                        Else
                            ' Every other line first ends the one before it, so the file begins
                            ' with an empty line. The second pass ignores empty lines.
                            swWriter.WriteLine()
                        End If

                        If Strings.Left(sFullLine, 2) = "0 " Then
                            ' The line of dashes marks the start of each level 0 record. The
                            ' second pass uses it to reset the list of family members.
                            swWriter.WriteLine("-------------------------------------------------------------")
                            swWriter.WriteLine()

                            Dim iPos4 As Integer = 0
                            ' iPos4 becomes the start of the record type, just after the xref and
                            ' its space. For 0 @I12@ INDI it is 9, giving INDI. A line without an
                            ' xref, such as 0 HEAD, uses position 3.
                            iPos4 = InStr(sFullLine, "@ ", CompareMethod.Binary)
                            If iPos4 > 0 Then
                                iPos4 = iPos4 + 2
                            Else
                                iPos4 = 3
                            End If
                            sGotKey = Mid(sFullLine, iPos4, 4)

                            ' FAM is padded to FAM_ so that every key is four characters and every
                            ' value starts at column 8 in the second pass.
                            If sGotKey = "FAM" Then
                                sGotKey = "FAM_"
                                iStart = 5
                            Else
                                iStart = 6
                            End If

                            iLen = Len(sFullLine)
                            If sGotKey = "NOTE" Then
                                sNewLine = "0 NOTE " & Mid(sFullLine, 3, iPos4 - 4) & vbNewLine & "1 NOTE " & Mid(sFullLine, iPos4 + 5)
                            Else
                                ' iStart counts the key and its space, so iLen - iStart is the
                                ' length of the xref plus one space. For example, 0 @I12@ INDI (12
                                ' characters) becomes 0 INDI @I12@, and 0 @F3@ FAM becomes 0 FAM_
                                ' @F3@.
                                sNewLine = Strings.Left(sFullLine, 2) & sGotKey & " " & Mid(sFullLine, 3, iLen - iStart)
                            End If
                        Else
                            sGotKey = Mid(sFullLine, 3, 4)
                            If Strings.Right(sGotKey, 1) = " " Or Len(sGotKey) = 3 Then
                                ' Three-letter keys are padded the same way. In 1 SEX M the key
                                ' reads as SEX plus a space and becomes SEX_, and iStart 7 takes
                                ' the value M, giving 1 SEX_ M.
                                sGotKey = Strings.Left(sGotKey, 3) & "_"
                                iStart = 7
                            Else
                                iStart = 8
                            End If

                            If sGotKey = "CONC" Or sGotKey = "CONT" Then
                                ' CONC and CONT lines keep only their text, which is appended to
                                ' the line already written. With CONC, 1 NOTE Born in Yo followed
                                ' by 2 CONC rk gives 1 NOTE Born in York. With CONT, the text
                                ' follows a <BR/>.
                                sNewLine = Mid(sFullLine, iStart)
                            Else
                                sNewLine = Strings.Left(sFullLine, 2) & sGotKey & " " & Mid(sFullLine, iStart)
                            End If
                        End If

                        '---Quotes are doubled for the csv files
                        sNewLine = Replace(sNewLine, sOld, sNew)
                        ' Quotes were doubled above, so every writer can wrap fields in quotes
                        ' without escaping them again. He said "hi" is stored as He said ""hi"".
                        swWriter.Write(Trim(sNewLine))
                        If sGotKey = "NOTE" Then
                            ' A note line with no text yet ends in NOTE after trimming. The space
                            ' keeps any text that arrives by CONC or CONT starting at column 8.
                            If Strings.Right(Trim(sNewLine), 4) = "NOTE" Then swWriter.Write(" ")
                        End If

                        '-------------This bit implements a progress bar--------------------
                        lCount = lCount + 1
                        bar = lCount / iEndFile
                        If bar > 1 Then bar = 1
                        ProgressBar1.Value = CInt(ProgressBar1.Maximum * bar)

                        Application.DoEvents()
                        If gbExit Then Exit Do

                    Loop Until IsNothing(sFullLine) = True

                    '-----Clean up results----
                    swWriter.Close()
                    srReader.Close()
                End Using
            End Using
            Return True
        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
        Return False
    End Function
#End Region


#Region "Get file and exit"
    ''' <summary>
    ''' This gets the name of a GEDCOM file to be read - not the .temp file
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenFile.Click
        Try
            gsFamilyName = TextBox1.Text
            If Not ValidateName(gsFamilyName) Then
                MsgBox("This family name is not allowed as a file name.", , MB)
                Exit Sub
            End If

            If CheckFamilyNames(gsFamilyName) Then
                MsgBox("The name '" & gsFamilyName & "' is already being used. Please choose another name for your new file.", , MB)
                Exit Sub
            End If


            '----Using a dialog box, now see if we can get a good name-------
            Dim myStream As Stream = Nothing
            Dim openFileDialog1 As New OpenFileDialog()

            openFileDialog1.Filter = "Gedcom files (*.ged *.txt)|*.ged;*.txt"
            openFileDialog1.FilterIndex = 1
            openFileDialog1.RestoreDirectory = True

            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Try
                    ' The stream is opened only to check that the file can be read. It is closed
                    ' in Finally, also when the user cancels, and MakeTheNewFiles reopens the file
                    ' by name.
                    myStream = openFileDialog1.OpenFile()
                    If (myStream IsNot Nothing) Then
                        If MsgBox(openFileDialog1.FileName, MsgBoxStyle.OkCancel, "Import this file?") = MsgBoxResult.Cancel Then Exit Sub

                        MakeTheNewFiles(openFileDialog1.FileName)
                        ' The form closes after the import whatever the outcome, so each run of
                        ' the form handles one file.
                        Me.Close()
                    End If
                Catch Ex As Exception
                    MessageBox.Show("Cannot read file from disk. Original error: " & Ex.Message)
                Finally
                    If (myStream IsNot Nothing) Then
                        myStream.Close()
                    End If
                End Try
            End If

        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub

    ''' <summary>
    ''' Action when cancel button clicked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            ' The import disables btnOpenFile, so a disabled button means an import is running.
            ' Exit then only asks and sets gbExit, which the loops check after DoEvents. The form
            ' has no control box, so this button is the only way to close it.
            If btnOpenFile.Enabled = True Then
                Me.Close()
            Else

                If MsgBox("Quit this import?", MsgBoxStyle.YesNo, MB) = MsgBoxResult.Yes Then
                    gbExit = True
                End If

            End If

        Catch ex As Exception
            gbSuccess = False
            MsgBox(ex.Message(), , MB)
        End Try
    End Sub
#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' gsFilePath must be set before any name check or import, since every path is built from
        ' it.
        GetFilePath()
        ProgressBar1.Visible = False
    End Sub
End Class
