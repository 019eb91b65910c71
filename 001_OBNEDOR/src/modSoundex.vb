''' <summary>
''' Computes Soundex-style phonetic codes and uses them to find people in gArrPerson whose names
''' sound like the search text, listing the matches in a new fclsChildFind grid. Compute keeps the
''' first letter, appends a digit for each following consonant group and pads the result with zeros
''' to the requested length. SearchNames compares the code of each person's given and family name
''' columns with the code of the search text. StripBrackets is a separate helper that removes
''' bracket and comma characters.
''' </summary>
Module ModSoundex

    Public Function Compute(ByVal Word As String) As String
        Return Compute(Word, 4)
    End Function

    Public Function Compute(ByVal Word As String, ByVal Length As Integer) As String
        Dim strReturn As String = ""

        Try
            Dim intLen As Integer = Word.Length

            ' The result is an empty string when Word has fewer than two characters, or when it is
            ' Nothing, because reading Length then throws and the exception is swallowed.
            If intLen > 1 Then
                Word = Word.ToUpper()

                Dim LetArr() As Char = Word.ToCharArray()
                Dim strbuf As New System.Text.StringBuilder() With {.Length = 0}
                ' intAccm remembers the previous letter's code, so a run of equal codes adds only
                ' one digit. It starts at 0, so the first letter's own code is not counted, and a
                ' following letter with the same code still adds a digit: PF gives P100.
                Dim intAccm As Integer = 0
                Dim intCurr As Integer = 0

                strbuf.Append(LetArr(0))
                For index As Integer = 1 To intLen - 1
                    ' Characters outside these groups, including H, digits and spaces, match no
                    ' Case and leave intCurr at the previous code, so they neither add a digit nor
                    ' separate equal codes on either side.
                    Select Case LetArr(index)
                        Case "A"c, "E"c, "I"c, "O"c, "U"c, "W"c, "Y"c
                            intCurr = 0
                        Case "B"c, "F"c, "P"c, "V"c
                            intCurr = 1
                        Case "C"c, "G"c, "J"c, "K"c, "Q"c, "S"c, "X"c, "Z"c
                            intCurr = 2
                        Case "D"c, "T"c
                            intCurr = 3
                        Case "L"c
                            intCurr = 4
                        Case "M"c, "N"c
                            intCurr = 5
                        Case "R"c
                            intCurr = 6
                    End Select
                    ' Trace for ROBERT: R is kept, O gives 0, B appends 1, E gives 0, R appends 6
                    ' and T appends 3, so the buffer reaches four characters and gives R163.
                    If intCurr <> intAccm Then
                        If intCurr <> 0 Then
                            strbuf.Append(intCurr)
                        End If
                    End If
                    intAccm = intCurr

                    ' A kludge to see if building should stop.

                    If strbuf.Length = Length Then Exit For
                Next index

                intLen = strbuf.Length

                If intLen < Length Then
                    ' Short codes are padded with zeros, so BOB gives B1 and then B100.
                    strbuf.Append("0"c, Length - intLen)
                End If

                strReturn = strbuf.ToString()
            End If
        Catch ex As Exception
        End Try
        Return strReturn
    End Function

    Public Function StripBrackets(ByVal str As String, Optional ByVal DropSpaces As Boolean = False) As String
        Try
            str = Replace(str, "(", "", 1, -1, CompareMethod.Binary)
            str = Replace(str, ")", "", 1, -1, CompareMethod.Binary)
            str = Replace(str, "{", "", 1, -1, CompareMethod.Binary)
            str = Replace(str, "}", "", 1, -1, CompareMethod.Binary)
            ' Each call removes every occurrence of one character, covering round brackets, curly
            ' brackets and commas.
            str = Replace(str, ",", "", 1, -1, CompareMethod.Binary)
        Catch ex As Exception
            ' Sod it!
        End Try
        Return str
    End Function

    Public Sub SearchNames(ByVal str1 As String, ByVal str2 As String)
        Dim lMatchCount As Integer
        Dim lTemp As Integer
        Dim arrMatches(0) As String
        Dim lPosn As Integer
        Dim lNewSize As Integer
        Dim lIndex As Integer
        Dim lRow As Integer

        Dim i As Integer = 0

        ' The search reads gArrPerson directly, so it is refused while either change flag shows
        ' unsaved edits.
        If (gbChanged Or gbSourceChanged) Then
            MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
            Exit Sub
        End If

        Try
            ' Any open fclsChildFind is closed first so results go to a fresh grid; the new form's
            ' Tag keeps the current row text.
            CloseForm("fclsChildFind")

            Dim frm As New fclsChildFind

            frm.StartPosition = FormStartPosition.CenterScreen
            frm.Show()
            frm.Tag = Form1.TextBoxCurrentRow.Text
            lMatchCount = 0
            Dim strSoundex1 As String = ""
            Dim strSoundex2 As String = ""
            If str1 <> "" Then

                ' The trailing space lets a one-letter name pass Compute's length check, and since
                ' a space matches no Case, A gives A000 rather than an empty string.
                strSoundex1 = Compute(str1 & " ")
            End If

            If str2 <> "" Then

                strSoundex2 = Compute(str2 & " ")
            End If
            frm.DataGridViewFound.Rows.Clear()

            lIndex = gArrPerson.GetUpperBound(1)
            ' Row 0 is never searched. Given-name text (str1) is matched against column 4 and
            ' family-name text (str2) against column 2; if both are empty, no branch runs and the
            ' grid stays empty.
            For lRow = 1 To lIndex

                If str1 <> "" And str2 = "" Then

                    If Compute(gArrPerson(4, lRow) & " ") = strSoundex1 Then
                        'Cant int size as success may happen twice
                        lNewSize = arrMatches.GetUpperBound(0) + 1
                        ' arrMatches grows by one slot per match and leaves slot 0 unused, so
                        ' lNewSize ends as both the last index and the match count.
                        ReDim Preserve arrMatches(lNewSize)
                        arrMatches(lNewSize) = lRow
                    End If
                End If

                If str1 = "" And str2 <> "" Then

                    If Compute(gArrPerson(2, lRow) & " ") = strSoundex2 Then
                        'Cant int size as success may happen twice
                        lNewSize = arrMatches.GetUpperBound(0) + 1
                        ReDim Preserve arrMatches(lNewSize)
                        arrMatches(lNewSize) = lRow
                    End If
                End If

                If str1 <> "" And str2 <> "" Then

                    If Compute(gArrPerson(4, lRow) & " ") = strSoundex1 And
                        Compute(gArrPerson(2, lRow) & " ") = strSoundex2 Then
                        'Cant int size as success may happen twice
                        lNewSize = arrMatches.GetUpperBound(0) + 1
                        ReDim Preserve arrMatches(lNewSize)
                        arrMatches(lNewSize) = lRow
                    End If
                End If

            Next lRow

            ' With no matches lNewSize is still 0, so the loop below does not run.
            lTemp = lNewSize
            For lMatchCount = 1 To lTemp
                lPosn = arrMatches(lMatchCount)
                frm.DataGridViewFound.Rows.Add(1)
                frm.DataGridViewFound.Rows(i).Cells(0).Value = lPosn
                frm.DataGridViewFound.Rows(i).Cells(1).Value = gArrPerson(0, lPosn)
                frm.DataGridViewFound.Rows(i).Cells(2).Value = gArrPerson(4, lPosn) & " " & gArrPerson(2, lPosn)
                frm.DataGridViewFound.Rows(i).Cells(3).Value = GetYear(gArrPerson(7, lPosn)) & "-" & GetYear(gArrPerson(9, lPosn))
                frm.DataGridViewFound.Rows(i).Cells(4).Value = gArrPerson(10, lPosn)
                frm.DataGridViewFound.Rows(i).Cells(5).Value = gArrPerson(11, lPosn)

                ' Column 6 picks the colour for cells 1 to 3: M gives light blue, F gives light
                ' pink, and anything else gives light grey.
                Select Case gArrPerson(6, lPosn)
                    Case Is = "M"
                        frm.DataGridViewFound.Rows(i).Cells(1).Style.BackColor = Color.LightBlue
                        frm.DataGridViewFound.Rows(i).Cells(2).Style.BackColor = Color.LightBlue
                        frm.DataGridViewFound.Rows(i).Cells(3).Style.BackColor = Color.LightBlue
                    Case Is = "F"
                        frm.DataGridViewFound.Rows(i).Cells(1).Style.BackColor = Color.LightPink
                        frm.DataGridViewFound.Rows(i).Cells(2).Style.BackColor = Color.LightPink
                        frm.DataGridViewFound.Rows(i).Cells(3).Style.BackColor = Color.LightPink
                    Case Else
                        frm.DataGridViewFound.Rows(i).Cells(1).Style.BackColor = Color.LightGray
                        frm.DataGridViewFound.Rows(i).Cells(2).Style.BackColor = Color.LightGray
                        frm.DataGridViewFound.Rows(i).Cells(3).Style.BackColor = Color.LightGray
                End Select
                i += 1

            Next lMatchCount

            frm.DataGridViewFound.AllowUserToAddRows = False
            frm.DataGridViewFound.AllowUserToDeleteRows = False
            If i > 0 Then
                frm.DataGridViewFound.DefaultCellStyle.SelectionForeColor = Color.Black
                ' Selected rows take the colour of the current row's years cell; this runs only
                ' when rows were added, because it needs CurrentRow.
                frm.DataGridViewFound.DefaultCellStyle.SelectionBackColor = frm.DataGridViewFound.CurrentRow.Cells(3).Style.BackColor
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

End Module
