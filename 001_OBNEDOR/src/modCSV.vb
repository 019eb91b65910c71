' Exports the family data held in the global arrays gArrPerson, gArrMarriage and gArrOther to CSV
' files in the my_files folder under gsFamilyPath. It also builds a separate relationship list
' from CreateKinshipArray. The arrays are indexed (column, row), and rows whose column 0 is empty
' are skipped. Every field is written quoted, with embedded quotes doubled. SaveFamilyCSV asks
' before overwriting person.csv, calls SaveMarriageCSV and SaveOtherCSV, and then writes
' person.csv itself, with all three sharing Form1's progress bar.
Option Explicit On
Module modCSV

    Public Sub SaveFamilyCSV()

        Dim lRow As Integer
        Dim lCol As Integer
        Dim lFamilySize As Integer

        Dim sFileAddress As String
        Dim oFileObject As System.IO.StreamWriter

        Dim sDataRecord As String
        ' strBlock2 holds one double-quote character and strBlock1 holds two, so replacing the
        ' first with the second escapes any quote inside a field by doubling it.
        Dim strBlock1 As String = """"""
        Dim strBlock2 As String = """"

        Try
            sFileAddress = gsFamilyPath & "my_files\person.csv"

            ' Only person.csv is checked here; once the user agrees, marriage.csv and
            ' association.csv are overwritten without a prompt of their own.
            If My.Computer.FileSystem.FileExists(sFileAddress) Then
                If MsgBox("Overwrite existing files?", _
                  MsgBoxStyle.Critical Or _
                  MsgBoxStyle.YesNo Or _
                  MsgBoxStyle.Question, _
                  "Files already exist!") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            ' The two companion files are written before person.csv, and each catches its own
            ' errors, so a failure in either does not stop this export.
            SaveMarriageCSV()
            SaveOtherCSV()

            Form1.ProgressBar1.Visible = True
            Form1.btnStop.Visible = False
            oFileObject = My.Computer.FileSystem.OpenTextFileWriter(sFileAddress, False)

            sDataRecord = ""  ' clear it

            Using oFileObject
                ' With an empty format string this writes nothing; the writer was opened with
                ' append set to False, so the file already starts empty.
                oFileObject.Write(sDataRecord, False)
                lFamilySize = gArrPerson.GetUpperBound(1)

                For lRow = 0 To lFamilySize
                    If gArrPerson(0, lRow) <> "" Then
                        lCol = 0
                        ' Columns 0 to 17 are written for each kept row, and every field ends with
                        ' a quote and a comma, so each line ends with a trailing comma.
                        Do
                            ' A cell holding the marker text #ERROR 448# is exported as an empty
                            ' quoted field instead of its content.
                            If gArrPerson(lCol, lRow) <> "#ERROR 448#" Then
                                sDataRecord = sDataRecord & """" & _
                                Replace(gArrPerson(lCol, lRow), strBlock2, strBlock1, 1, -1, CompareMethod.Binary) & ""","
                            Else
                                sDataRecord = sDataRecord & """"","
                            End If
                            lCol += 1
                        Loop Until lCol = 18
                    End If
                    If sDataRecord <> "" Then
                        ' WriteLine(String, Object) treats the record as a composite format
                        ' string, where a literal brace would be read as a format item and raise
                        ' FormatException, so braces become parentheses first; the True argument
                        ' is never inserted because no format item remains.
                        sDataRecord = Replace(Replace(sDataRecord, "{", "("), "}", ")")
                        oFileObject.WriteLine(sDataRecord, True)
                    End If
                    sDataRecord = "" ' clear it
                    If lFamilySize > 0 Then
                        ' Scales the row index to the bar's range: with Maximum 100 and an upper
                        ' bound of 40, row 10 gives 100 * 10 / 40 = 25. The check skips this when
                        ' only row 0 exists.
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * lRow / lFamilySize
                    End If
                    ' Lets the form repaint the progress bar while this loop runs on the UI
                    ' thread.
                    My.Application.DoEvents()
                Next
                oFileObject.Close()
            End Using
            Form1.ProgressBar1.Visible = False

            MsgBox("All 3 files exported to " & gsFamilyPath & "my_files folder", MsgBoxStyle.OkOnly, "OBNEDOR")
            If MsgBox("Would you like to view the main file  ", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "OBNEDOR") = MsgBoxResult.Yes Then
                ' The file URI is handed to the shell, which opens person.csv in its associated
                ' program.
                Process.Start("file:///" & sFileAddress)
            End If
        Catch ex As Exception
            ' VB runtime error 75 is the path/file access error, which is why its message asks the
            ' user to close the files; any other error shows its description.
            If Err.Number = 75 Then
                MsgBox("Please close the csv files before continuing." & vbCrLf & "They cannot be replaced while in use.")
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub

    Public Sub SaveMarriageCSV()
        Dim lRow As Integer
        Dim lCol As Integer
        Dim lFamilySize As Integer

        Dim sFileAddress As String
        Dim oFileObject As System.IO.StreamWriter
        Dim sDataRecord As String

        Dim strBlock1 As String = """"""
        Dim strBlock2 As String = """"

        Try
            sFileAddress = gsFamilyPath & "my_files\marriage.csv"
            sDataRecord = ""
            oFileObject = My.Computer.FileSystem.OpenTextFileWriter(sFileAddress, False)
            Using oFileObject
                oFileObject.Write(sDataRecord, False)

                lFamilySize = gArrMarriage.GetUpperBound(1)
                For lRow = 0 To lFamilySize
                    ' Uses the same encoding as person.csv but writes six columns (0 to 5) per
                    ' kept row, with no #ERROR 448# substitution.
                    If gArrMarriage(0, lRow) <> "" Then
                        lCol = 0
                        Do
                            sDataRecord = sDataRecord & """" & _
                          Replace(gArrMarriage(lCol, lRow), strBlock2, strBlock1, 1, -1, CompareMethod.Binary) & ""","
                            lCol += 1
                        Loop Until lCol = 6
                    End If
                    If sDataRecord <> "" Then
                        sDataRecord = Replace(Replace(sDataRecord, "{", "("), "}", ")")
                        oFileObject.WriteLine(sDataRecord, True)
                    End If
                    sDataRecord = "" ' clear it
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * lRow / lFamilySize
                    My.Application.DoEvents()
                Next
                oFileObject.Close()
            End Using
        Catch ex As Exception
            ' Error 6 ends the export silently; any other error is shown with its number appended
            ' to the description.
            If Err.Number = 6 Then
                'Disregard Marriages losing the place data
            Else
                MsgBox(Err.Description & Err.Number)
            End If
        End Try
    End Sub

    Public Sub SaveOtherCSV()
        Dim lRow As Integer
        Dim lCol As Integer
        Dim lFamilySize As Integer

        Dim sFileAddress As String
        Dim oFileObject As System.IO.StreamWriter
        Dim sDataRecord As String
        Dim strBlock1 As String = """"""
        Dim strBlock2 As String = """"

        Try
            sFileAddress = gsFamilyPath & "my_files\association.csv"
            sDataRecord = ""
            oFileObject = My.Computer.FileSystem.OpenTextFileWriter(sFileAddress, False)
            Using oFileObject
                oFileObject.Write(sDataRecord, False)

                lFamilySize = gArrOther.GetUpperBound(1)
                For lRow = 0 To lFamilySize
                    ' Writes seven columns (0 to 6) per kept row, encoded the same way as the
                    ' other two exports.
                    If gArrOther(0, lRow) <> "" Then
                        lCol = 0
                        Do
                            sDataRecord = sDataRecord & """" & _
                          Replace(gArrOther(lCol, lRow), strBlock2, strBlock1, 1, -1, CompareMethod.Binary) & ""","
                            lCol += 1
                        Loop Until lCol = 7
                    End If
                    If sDataRecord <> "" Then
                        sDataRecord = Replace(Replace(sDataRecord, "{", "("), "}", ")")
                        oFileObject.WriteLine(sDataRecord, True)
                    End If
                    sDataRecord = "" ' clear it
                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * lRow / lFamilySize
                    My.Application.DoEvents()
                Next
                oFileObject.Close()
            End Using
        Catch ex As Exception
            If Err.Number = 6 Then
                'Disregard associations losing the place data
            Else
                MsgBox(Err.Description & Err.Number)
            End If
        End Try
    End Sub
    Public Sub CreateFamilyList()
        Dim lRow As Integer
        Dim lCol As Integer
        Dim lPersonRow As Integer
        Dim lFamilySize As Integer

        Dim sFileAddress As String
        Dim sDataRecord As String
        Dim sName As String
        Dim sRelDesc As String
        Dim strKinship(,) As String = New String(3, 0) {}

        Try
            sDataRecord = ""
            ' Each kinship row holds, in columns 0 to 3, the values written under the header's ID,
            ' X, Y and Gender; the upper bound of dimension 1 is the last row.
            strKinship = CreateKinshipArray()
            sFileAddress = gsFamilyPath & "my_files\list.csv"
            sDataRecord = "ID,X,Y,Gender,Name,Relationship,Family Name,Given name," & vbLf
            Dim oFileObject As System.IO.StreamWriter

            lFamilySize = strKinship.GetUpperBound(1)
            For lRow = 0 To lFamilySize
                ' The kinship ID is mapped to its row in gArrPerson, whose column 4 is written as
                ' the given name and column 2 as the family name.
                lPersonRow = GetPersonRowFromID(strKinship(0, lRow))
                sName = gArrPerson(4, lPersonRow) & " " & gArrPerson(2, lPersonRow)
                sName = Replace(sName, """", """""")
                lCol = 0
                Do 'X.Y.ID
                    sDataRecord = sDataRecord & """" & strKinship(lCol, lRow) & _
                        ""","
                    lCol += 1
                Loop Until lCol = 3

                'Gender
                sDataRecord = sDataRecord & """" & strKinship(3, lRow) & _
                            ""","

                'Name
                sDataRecord = sDataRecord & """" & sName & _
                            ""","

                'Relationship
                sRelDesc = GetRelationshipDesc(CInt(strKinship(1, lRow)), CInt(strKinship(2, lRow)), strKinship(3, lRow))
                ' X and Y pass through CInt before the lookup, so a non-numeric value raises an
                ' error that the Catch block reports.
                sDataRecord = sDataRecord & """" & sRelDesc & _
                            ""","

                'Family name
                sDataRecord = sDataRecord & """" & Replace(gArrPerson(2, lPersonRow), """", """""") & _
                            ""","

                'Given Name
                sDataRecord = sDataRecord & """" & Replace(gArrPerson(4, lPersonRow), """", """""") & _
                        ""","

                sDataRecord = sDataRecord & vbLf
                ' Next Record
            Next
            ' The whole list is built in memory with vbLf line ends and written in one call; the
            ' single-argument WriteLine does not parse braces, so names keep them.
            oFileObject = My.Computer.FileSystem.OpenTextFileWriter(sFileAddress, False)
            Using oFileObject
                oFileObject.WriteLine(sDataRecord)
                oFileObject.Close()
            End Using
            Process.Start("file:///" & sFileAddress)
        Catch ex As Exception
            If Err.Number = 75 Then
                MsgBox("Please close the list.csv file before continuing." & vbCrLf & "It cannot be replaced while it's in use.")
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub

End Module
