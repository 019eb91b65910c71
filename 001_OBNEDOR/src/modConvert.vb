''' <summary>
''' Converts family-tree data from the old flat data\ layout into one folder per family under
''' families\, and can also import family folders from another installation path.
''' ConvertFileStructure takes each person*.xyt file and derives a family name from its suffix. It
''' creates that family's folders and copies its data files there, then calls MoveOtherNames to
''' rewrite the copied person file into the new column layout. It then rewrites source link paths,
''' copies linked files and portrait images into the family's links folder, and finally renames the
''' old data, links and my_files folders out of the way. The CSV rewrites share the arrays
''' gArrPerson and gArrSource and legacy file number 1, so the steps must run one after another.
''' CopyFiles is separate: it copies whole family folders from an older path and leaves a hidden
''' marker file.
''' </summary>
Module ModConvert
    ''' <summary>
    ''' Overwrites the person CSV at sPerson. Every row is read into gArrPerson, and the NotUsed
    ''' column (3) is folded into Notes (14). The file is then written back with a fixed header, and
    ''' missing UUID and LastModified values are filled in. ConvertFileStructure passes it the copy
    ''' in the family folder, so the file in data\ is not touched.
    ''' </summary>
    Sub MoveOtherNames(ByVal sPerson As String)
        ' iRow starts at 0 and counts stored rows. The file's own header line takes slot 0 like
        ' any other row.
        Dim iRow As Integer
        Dim iCol As Integer
        Try
            'open the source file for input 
            Using parser As New FileIO.TextFieldParser(sPerson, System.Text.Encoding.Default)
                parser.TextFieldType = FileIO.FieldType.Delimited
                parser.SetDelimiters(",")
                Dim currentRow As String()
                Dim nextField As String
                'create array of correct size
                ReDim gArrPerson(18, 0)
                'parse the file and copy it into the array
                Do While Not parser.EndOfData
                    Try
                        currentRow = parser.ReadFields()
                        iCol = 0
                        For Each nextField In currentRow
                            ' Columns are filled by position into the 19 columns set up before the
                            ' loop; ReDim Preserve can only grow the row dimension.
                            gArrPerson(iCol, iRow) = nextField
                            iCol = iCol + 1
                        Next
                        ' Example: column 3 "Jack" and Notes "Born abroad" become Notes "Other
                        ' Names: Jack", a line break, then "Born abroad", and column 3 is cleared.
                        ' With empty Notes the result ends in a bare line break. Row 0 also passes
                        ' through here, but it is never written back.
                        If gArrPerson(3, iRow) <> "" Then
                            gArrPerson(14, iRow) = "Other Names: " & gArrPerson(3, iRow) & vbCrLf & gArrPerson(14, iRow)
                            gArrPerson(3, iRow) = ""
                        End If
                        ' The array grows by one after each good row, so a blank slot always
                        ' follows the last filled row. If a row throws, iRow is not advanced and
                        ' the next row reuses that slot.
                        iRow = iRow + 1
                        'Expand the array
                        ReDim Preserve gArrPerson(18, iRow)
                    Catch ex As Exception
                        MsgBox(Err.Description)
                    End Try
                Loop
            End Using
            'remove last empty row from array
            ReDim Preserve gArrPerson(18, iRow - 1)
            'put data back into file
            Try
                ' OpenMode.Output truncates the file that was just parsed. This is only possible
                ' because the Using block above has already closed the parser. File number 1 is
                ' also used by ConvertFileStructure, so the two writes must not overlap.
                FileOpen(1, sPerson, OpenMode.Output)
                ' Write separates values with commas and quotes strings, and WriteLine(1) ends the
                ' record. These eighteen names cover columns 0 to 17, so column 18 of the array is
                ' never written.
                Write(1, "IDofPerson")
                Write(1, "LevelOfHide")
                Write(1, "SurnameBorn")
                Write(1, "NotUsed")
                Write(1, "Forenames")
                Write(1, "PlaceOfBirth")
                Write(1, "Sex")
                Write(1, "DateOfBirth")
                Write(1, "YearOfBirth")
                Write(1, "DateOfDeath")
                Write(1, "IDofFather")
                Write(1, "IDofMother")
                Write(1, "PlaceOfDeath")
                Write(1, "BriefNote")
                Write(1, "Notes")
                Write(1, "PrivateNotes")
                Write(1, "UUID")
                Write(1, "LastModified")
                WriteLine(1)
                ' Starting at 1 drops row 0, the header read from the file, in favour of the one
                ' just written. Rows with an empty ID in column 0 are skipped.
                For iRow = 1 To gArrPerson.GetUpperBound(1)
                    If gArrPerson(0, iRow) <> "" Then
                        For iCol = 0 To 15
                            ' A cell holding the "#ERROR 448#" marker is written as an empty
                            ' string. Columns 16 and 17 below make the same test before their own
                            ' defaults.
                            If gArrPerson(iCol, iRow) <> "#ERROR 448#" Then
                                Write(1, gArrPerson(iCol, iRow))
                            Else
                                Write(1, "")
                            End If
                        Next
                        '16 - UUID - generate if necessary
                        iCol = 16
                        If gArrPerson(iCol, iRow) = "#ERROR 448#" Then gArrPerson(iCol, iRow) = ""
                        ' Existing UUIDs are kept and only empty ones get a new random GUID.
                        ' Running the conversion twice therefore does not change a person's id.
                        If gArrPerson(iCol, iRow) = "" Then gArrPerson(iCol, iRow) = System.Guid.NewGuid.ToString
                        Write(1, gArrPerson(iCol, iRow))
                        '17 - LastModified - change to now if ""
                        iCol = 17
                        If gArrPerson(iCol, iRow) = "#ERROR 448#" Then gArrPerson(iCol, iRow) = ""
                        ' An empty LastModified becomes the current local time as year-month-day
                        ' and 24-hour time, which sorts as text.
                        If gArrPerson(iCol, iRow) = "" Then gArrPerson(iCol, iRow) = Format(Now, "yyyy-MM-dd HH:mm:ss")
                        Write(1, gArrPerson(iCol, iRow))
                        WriteLine(1)
                    End If
                Next
                FileClose(1)
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        Catch ex As Exception
            ' Failures opening or parsing the file arrive here, before the output is opened, so
            ' the file keeps its old content.
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one family folder per old data set. Copy failures are skipped one file at a time, and
    ''' the cleanup in Finally runs whether or not the loop completed.
    ''' </summary>
    Sub ConvertFileStructure()
        Try
            Dim sStr As String = "err"
            ' Only top-level files matching person*.xyt are scanned. Each one defines a data set,
            ' and that set's other files share the same suffix.
            For Each foundFile As String In My.Computer.FileSystem.GetFiles( _
                            gsFilePath & "data\", _
                            FileIO.SearchOption.SearchTopLevelOnly, _
                            "person*.xyt")

                Dim sTemp As String
                ' Mid is 1-based. Skipping Len(gsFilePath) plus the 11 characters of "data\person"
                ' lands on the suffix, and Left drops ".xyt". Example: data\person_example.xyt
                ' gives "_example", and plain person.xyt gives "".
                sTemp = Mid(foundFile, Len(gsFilePath) + 12)
                sTemp = Left(sTemp, Len(sTemp) - 4)

                ' The "_web" data set gets no family folder and no link or image copying.
                If sTemp = "_web" Then
                    'Do nothing
                Else
                    Try

                        ' Maps the suffix to the family folder name. "" becomes CherishedData,
                        ' "_example" becomes Sample_Data_Original, and any other suffix is used as
                        ' it stands.
                        If sTemp = "" Then
                            sStr = "CherishedData"
                        ElseIf sTemp = "_example" Then
                            sStr = "Sample_Data_Original"
                        Else
                            sStr = sTemp
                        End If

                        'create new directories and copy files to them
                        My.Computer.FileSystem.CreateDirectory(gsFilePath & "families\" & sStr & "\")
                        My.Computer.FileSystem.CreateDirectory(gsFilePath & "families\" & sStr & "\links\")
                        My.Computer.FileSystem.CreateDirectory(gsFilePath & "families\" & sStr & "\my_files\")
                        'copy and change data files
                        Try
                            ' Each copy has its own empty Catch, so a missing source or an
                            ' existing destination only skips that file. CopyFile does not
                            ' overwrite, so on a rerun MoveOtherNames is skipped for a person file
                            ' already in place.
                            My.Computer.FileSystem.CopyFile(gsFilePath & "data\" & "person" & sTemp & ".xyt", gsFilePath & "families\" & sStr & "\person.xyt")
                            MoveOtherNames(gsFilePath & "families\" & sStr & "\person.xyt")
                        Catch
                        End Try
                        Try
                            My.Computer.FileSystem.CopyFile(gsFilePath & "data\" & "marriage" & sTemp & ".xyt", gsFilePath & "families\" & sStr & "\marriage.xyt")
                        Catch
                        End Try
                        Try
                            ' The old other*.xyt file is stored as association.xyt in the new
                            ' layout.
                            My.Computer.FileSystem.CopyFile(gsFilePath & "data\" & "other" & sTemp & ".xyt", gsFilePath & "families\" & sStr & "\association.xyt")
                        Catch
                        End Try
                        Try
                            ' This copy is replaced further down by the rewritten rows held in
                            ' gArrSource.
                            My.Computer.FileSystem.CopyFile(gsFilePath & "data\" & "source" & sTemp & ".xyt", gsFilePath & "families\" & sStr & "\source.xyt")
                        Catch
                        End Try
                        Try
                            My.Computer.FileSystem.CopyFile(gsFilePath & "data\" & "linkpersonsource" & sTemp & ".xyt", gsFilePath & "families\" & sStr & "\linkpersonsource.xyt")
                        Catch
                        End Try
                    Catch ex As Exception
                        If Err.Number = 57 Then
                            'if some directories already exist then ignore and keep going
                        Else
                            MsgBox(Err.Description & " " & Err.Number, , "OBNEDOR")
                        End If
                    End Try

                    '###############################################################
                    'Copy links and change to new style.  Change name of source file.
                    Dim sFileP As String = gsFilePath & "data\" & "source" & sTemp & ".xyt"
                    Dim iRo As Integer
                    Dim iCo As Integer
                    Try
                        'open the source file for input 
                        Using parser As New FileIO.TextFieldParser(sFileP, System.Text.Encoding.Default)
                            parser.TextFieldType = FileIO.FieldType.Delimited
                            parser.SetDelimiters(",")
                            Dim currentRow As String()
                            Dim sNewFilename As String = ""
                            'create array of correct size
                            ReDim gArrSource(3, 0)
                            iRo = 0
                            'parse the file
                            Do While Not parser.EndOfData
                                Try
                                    currentRow = parser.ReadFields()
                                    ' Only the first three fields are kept. A row with fewer
                                    ' fields throws before iRo is advanced, so the next row reuses
                                    ' that slot.
                                    gArrSource(0, iRo) = currentRow(0)
                                    gArrSource(1, iRo) = currentRow(1)
                                    gArrSource(2, iRo) = currentRow(2)
                                    iRo = iRo + 1
                                    'Expand the array
                                    ReDim Preserve gArrSource(3, iRo)
                                    Dim sFilename As String = currentRow(1)

                                    ' Case 1 is a path relative to gsFilePath. Mid from 7 skips
                                    ' "links\" (6 characters), so "links\deed.pdf" gives
                                    ' "deed.pdf".
                                    If (Left(sFilename, 5) = "links") Then


                                        sNewFilename = Mid(sFilename, 7)

                                        If My.Computer.FileSystem.FileExists(gsFilePath & sFilename) Then
                                            ' If the destination already exists, CopyFile throws
                                            ' before the path is rewritten, and the Catch below
                                            ' leaves the row with its old value.
                                            My.Computer.FileSystem.CopyFile(gsFilePath & "links\" & sNewFilename, gsFilePath & "families\" & sStr & "\links\" & sNewFilename)
                                            gArrSource(1, iRo - 1) = "links\" & sNewFilename
                                        End If

                                    ElseIf (Left(sFilename, Len(gsFilePath) + 5) = gsFilePath & "links") Then

                                        sNewFilename = Mid(sFilename, Len(gsFilePath) + 7)

                                        If My.Computer.FileSystem.FileExists(sFilename) Then
                                            My.Computer.FileSystem.CopyFile(sFilename, gsFilePath & "families\" & sStr & "\links\" & sNewFilename)
                                            gArrSource(1, iRo - 1) = "links\" & sNewFilename
                                        End If

                                    ElseIf My.Computer.FileSystem.FileExists(sFilename) Then

                                        sNewFilename = System.IO.Path.GetFileName(sFilename)

                                        'Don't copy over existing files
                                        If My.Computer.FileSystem.FileExists(gsFilePath & "families\" & sStr & "\links\" & sNewFilename) Then
                                        Else
                                            My.Computer.FileSystem.CopyFile(sFilename, gsFilePath & "families\" & sStr & "\links\" & sNewFilename)
                                            gArrSource(1, iRo - 1) = "links\" & sNewFilename
                                        End If
                                    End If

                                Catch ex As Exception
                                    If Err.Number = 57 Then
                                        'if some directories already exist then ignore and keep going
                                    ElseIf Err.Number = 53 Then
                                        'if file doesn't exist then skip it
                                    End If
                                End Try
                            Loop
                            'write the file to disk
                            FileOpen(1, gsFilePath & "families\" & sStr & "\source.xyt", OpenMode.Output)
                            For iRo = 0 To gArrSource.GetUpperBound(1)
                                If gArrSource(0, iRo) <> "" Then
                                    For iCo = 0 To 2
                                        If gArrSource(iCo, iRo) <> "#ERROR 448#" Then
                                            Write(1, gArrSource(iCo, iRo))
                                        Else
                                            Write(1, "")
                                        End If
                                    Next
                                    WriteLine(1)
                                End If
                            Next
                            FileClose(1)
                        End Using
                    Catch ex As Exception
                    End Try

                    '##################################################################################################
                    'Copy pictures
                    Dim sFile As String = gsFilePath & "data\" & "person" & sTemp & ".xyt"
                    ' This parser has no Try of its own. An error opening it falls to the outer
                    ' Catch and ends the loop over the remaining data sets.
                    Using parser As New FileIO.TextFieldParser(sFile, System.Text.Encoding.Default)
                        parser.TextFieldType = FileIO.FieldType.Delimited
                        parser.SetDelimiters(",")
                        Dim currentRow As String()
                        Dim sImageFilename As String = ""
                        Dim sNewFilename As String = ""
                        Do While Not parser.EndOfData
                            Try
                                currentRow = parser.ReadFields()
                                sImageFilename = currentRow(4) & " " & currentRow(2) & " id" & currentRow(0)
                                sNewFilename = sImageFilename & ".jpg"
                                If My.Computer.FileSystem.FileExists(gsFilePath & "links\" & sNewFilename) Then
                                    My.Computer.FileSystem.CopyFile(gsFilePath & "links\" & sNewFilename, gsFilePath & "families\" & sStr & "\links\" & sNewFilename)
                                End If
                                sNewFilename = sImageFilename & ".jpeg"
                                If My.Computer.FileSystem.FileExists(gsFilePath & "links\" & sNewFilename) Then
                                    My.Computer.FileSystem.CopyFile(gsFilePath & "links\" & sNewFilename, gsFilePath & "families\" & sStr & "\links\" & sNewFilename)
                                End If
                                sNewFilename = sImageFilename & ".gif"
                                If My.Computer.FileSystem.FileExists(gsFilePath & "links\" & sNewFilename) Then
                                    My.Computer.FileSystem.CopyFile(gsFilePath & "links\" & sNewFilename, gsFilePath & "families\" & sStr & "\links\" & sNewFilename)
                                End If
                            Catch ex As Exception
                                If Err.Number = 57 Then
                                    'if some directories already exist then ignore and keep going
                                ElseIf Err.Number = 53 Then
                                    'if file doesn't exist then skip it
                                End If
                            End Try
                        Loop
                    End Using
                End If
            Next
        Catch ex As Exception
            ' Errors whose description contains "Could not find" are passed over silently. Any
            ' other error offers to send a report tagged "modConvert1".
            If InStr(Err.Description, "Could not find") Then
            Else
                If MsgBox(Err.Description & ERRORSUFFIX, vbCritical + vbOKCancel + vbQuestion, "Whoops! an error has occurred") = vbOK Then SendError("modConvert1", Err.Description, Err.Number)
            End If
        Finally
            'delete do_not_delete file
            Try
                ' Every step of this cleanup shares one Try. A failure here, such as the marker
                ' file being absent, jumps to the Catch and skips all the renames below.
                My.Computer.FileSystem.DeleteFile(gsFilePath & "families\" & "do_not_delete.me")
                My.Computer.FileSystem.DeleteDirectory(gsFilePath & "families\" & "Your_name_here\", Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                Dim iTi As Integer
                iTi = 1
                ' Moves data aside without clobbering earlier backups by finding the first free
                ' numbered name. Example: if old_data and old_data(1) exist, iTi ends at 2 and
                ' data becomes old_data(2). RenameDirectory takes only the new name, so the folder
                ' stays beside the others.
                If My.Computer.FileSystem.DirectoryExists(gsFilePath & "old_data") Then
                    Do While True
                        If My.Computer.FileSystem.DirectoryExists(gsFilePath & "old_data" & "(" & iTi & ")") Then
                            iTi = iTi + 1
                        Else
                            Exit Do
                        End If
                    Loop
                    My.Computer.FileSystem.RenameDirectory(gsFilePath & "data", "old_data(" & iTi & ")")
                Else
                    If My.Computer.FileSystem.DirectoryExists(gsFilePath & "data") Then My.Computer.FileSystem.RenameDirectory(gsFilePath & "data", "old_data")
                End If
                iTi = 1
                ' Same numbering for the links folder, with iTi reset to 1 first.
                If My.Computer.FileSystem.DirectoryExists(gsFilePath & "old_links") Then
                    Do While True
                        If My.Computer.FileSystem.DirectoryExists(gsFilePath & "old_links" & "(" & iTi & ")") Then
                            iTi = iTi + 1
                        Else
                            Exit Do
                        End If
                    Loop
                    My.Computer.FileSystem.RenameDirectory(gsFilePath & "links", "old_links(" & iTi & ")")
                Else
                    If My.Computer.FileSystem.DirectoryExists(gsFilePath & "links") Then My.Computer.FileSystem.RenameDirectory(gsFilePath & "links", "old_links")
                End If
                iTi = 1
                ' Same numbering for the my_files folder.
                If My.Computer.FileSystem.DirectoryExists(gsFilePath & "old_my_files") Then
                    Do While True
                        If My.Computer.FileSystem.DirectoryExists(gsFilePath & "old_my_files" & "(" & iTi & ")") Then
                            iTi = iTi + 1
                        Else
                            Exit Do
                        End If
                    Loop
                    My.Computer.FileSystem.RenameDirectory(gsFilePath & "my_files", "old_my_files(" & iTi & ")")
                Else
                    If My.Computer.FileSystem.DirectoryExists(gsFilePath & "my_files") Then My.Computer.FileSystem.RenameDirectory(gsFilePath & "my_files", "old_my_files")
                End If
            Catch ex As Exception
                If InStr(Err.Description, "Could not find") Then
                Else
                    If Err.Number = 5 Then
                        MsgBox("An error has occurred." & vbCrLf & "The most likely reason is that you have installed XY Family Tree" & vbCrLf & "into the Program Files folder on your PC and it runs Windows Vista or Windows 7." & vbCrLf & "XY Family Tree needs full access to all it's own files" & vbCrLf & "and cannot work in the Program Files folder because of restrictions on that folder." & vbCrLf & "You can install it in any other folder on your PC that does not have restrictions." & vbCrLf & "Best to use the default installation location or create a new folder of your own." & vbCrLf & "Alternatively, find " & gsFilePath & "families\" & "do_not_delete.me " & vbCrLf & "and delete it manually.")
                    End If
                    ' Any error except one whose description contains "Could not find" offers a
                    ' report tagged "modConvert2".
                    If MsgBox(Err.Description & ERRORSUFFIX, vbCritical + vbOKCancel + vbQuestion, "Whoops! an error has occurred") = vbOK Then SendError("modConvert2", Err.Description, Err.Number)
                End If
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Imports family folders from another installation whose root is sFilePathOld. That path must
    ''' end with a backslash, because "families\" is appended directly. A folder whose name already
    ''' exists under this gsFilePath is left alone, and only new ones are counted.
    ''' </summary>
    Sub CopyFiles(ByVal sFilePathOld As String)
        Dim iCount As Integer
        Try
            For Each foundFile As String In My.Computer.FileSystem.GetDirectories(sFilePathOld & "families\")

                'get last part of path name
                Dim sFile As String = foundFile.Substring(InStrRev(foundFile, "\"))

                If My.Computer.FileSystem.DirectoryExists(gsFilePath & "families\" & sFile) Then
                    'directory already exists
                Else
                    'new directory
                    My.Computer.FileSystem.CopyDirectory(foundFile, gsFilePath & "families\" & sFile)
                    iCount = iCount + 1
                End If

            Next
            MsgBox(iCount & " family files copied to OBNEDOR", MsgBoxStyle.Information, "OBNEDOR")

            ' Writes a marker holding the current time and this application's version. Its own
            ' text says it records that the old files were copied and need not be checked again.
            ' It is then made read-only and hidden.
            Dim sFilePath As String = gsFilePath & "copied_do_not_delete.txt"
            FileOpen(1, sFilePath, OpenMode.Output)
            PrintLine(1, UCase(Now))
            PrintLine(1, "To: v" & My.Application.Info.Version.ToString)
            PrintLine(1, "Do not delete this file, it indicates that your old files have been copied to OBNEDOR and do not need to be checked again.")
            FileClose(1)
            Try
                Dim file As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(gsFilePath & "copied_do_not_delete.txt")
                ' Only FileNotFoundException is swallowed here. Any other failure setting the
                ' attributes reaches the outer Catch and is shown.
                file.Attributes = IO.FileAttributes.ReadOnly Or IO.FileAttributes.Hidden
            Catch ex As IO.FileNotFoundException
            End Try

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

End Module
