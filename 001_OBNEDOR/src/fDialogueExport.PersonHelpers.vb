' Builds HTML fragments, plain-text titles and ancestor lookups for people held in the shared
' gArrPerson and gArrMarriage arrays. Every person helper first turns an ID into a row with
' GetPersonRowFromID and then reads fixed columns: 4 and 2 are joined for the name, 0 is the ID, 7
' and 9 are dates passed through GetYear, 10 and 11 are parent IDs, 6 is gender and 1 holds the
' "Not Print"/"Hide" flag. The HTML builders ask getPersonPicture for a .jpg and then a .gif, and
' fall back to text when neither exists. The parent lookups feed MakeAncestorArray, which fills a
' generation grid starting from TextBoxTitle.Tag. Errors are shown with MsgBox, and the function
' keeps whatever value it had already assigned.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Math
Imports VB = Microsoft.VisualBasic


Partial Public Class fDialogueExport
    Inherits System.Windows.Forms.Form

#Region "Helpers"

    ' A CONST for MAX_PATH for FindExecutable. '
    Private Const MAX_PATH As Integer = 260


    ' This wrapper for FindExecutable '
    ' will retrieve the default Windows program file association for a specified filetype. '
    Private Function FindAssociatedApplication(ByVal FileName As String) As String

        ' The buffer is sized to MAX_PATH so that FindExecutable has room to write any full
        ' program path into AppPath.
        Dim AppPath As New Text.StringBuilder(MAX_PATH)
        Dim Result As Int32
        ' Dir stays Nothing, so no default directory is passed with the file name.
        Dim Dir As String = Nothing

        Result = FindExecutable(FileName, Dir, AppPath)

        ' FindExecutable reports success with a value greater than 32; a value of 32 or less is an
        ' error code.
        If Result > 32 Then

            ' Success. '
            Return AppPath.ToString()

        Else

            Dim ErrorMessage As String = "Unknown error."

            ' Only three codes are mapped to text, and any other failure code keeps "Unknown
            ' error.".
            Select Case Result
                Case SE_ERR_FNF
                    ErrorMessage = "File not found."
                Case SE_ERR_NOASSOC
                    ErrorMessage = "No file association found."
                Case SE_ERR_OOM
                    ErrorMessage = "Out of memory."
            End Select

            ' Failure is thrown rather than returned as an empty string, so callers must catch it.
            Throw New Exception(ErrorMessage)

        End If

    End Function
    ''' <summary>
    ''' Returns an img tag when the file exists in the links folder under gsFamilyPath, and returns
    ''' "" otherwise; callers treat "" as "no picture" and try the next extension or a text layout.
    ''' gsFamilyPath is concatenated directly, so it needs a trailing backslash. Only spaces are
    ''' escaped in the file URL, for example "Ann Lee id12.jpg" becomes "Ann%20Lee%20id12.jpg".
    ''' </summary>
    Private Function getPersonPicture(ByVal fileToDisplay As String, Optional ByVal iPicWidth As Integer = 40) As String

        ' --- USER defined options : begin --- '
        Dim baseFolder As String = gsFamilyPath & "links\"
        ' --- USER defined options : end --- '
        getPersonPicture = ""

        Try

            If My.Computer.FileSystem.FileExists(baseFolder & fileToDisplay) Then
                getPersonPicture = "<img src=" & Chr(34) & Replace("file:///" & baseFolder & fileToDisplay, " ", "%20") & Chr(34) & " width='" & iPicWidth & "' class='lft' alt=''>"
            End If
        Catch ex As Exception
            ' On any exception the message is shown and "" is still returned, so the caller falls
            ' back to text.
            MsgBox(Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' bNameOnly takes priority over every other flag and returns only columns 4 and 2 with no
    ''' HTML. Otherwise bPicture chooses the picture layout, where bOneLine has no effect, and the
    ''' text layout uses a single div. iClass supplies the CSS suffix, so the value 1 gives td1 and
    ''' dat1.
    ''' </summary>
    Private Function getPersonFromID(ByVal iID As Integer, Optional ByVal bPicture As Boolean = True, Optional ByVal bOneLine As Boolean = False, Optional ByVal bNameOnly As Boolean = False, Optional ByVal iPicWidth As Integer = 40, Optional ByVal bShowDates As Boolean = True, Optional ByVal iClass As Integer = 1, Optional ByVal bSimple As Boolean = False) As String
        ' "&nbsp;" is returned for a non-positive ID or an unknown person, so a table cell is
        ' never completely empty.
        Dim sReturn As String = "&nbsp;"
        ' The default is assigned first so that every early exit through endFunction returns
        ' "&nbsp;".
        getPersonFromID = sReturn
        Try
            Dim p As Integer
            p = 0
            If iID > 0 Then

                ' get the next person ' 
                p = GetPersonRowFromID(iID)
                ' GetPersonRowFromID gives 0 for an unknown ID, and the cell then stays "&nbsp;".
                If p = 0 Then GoTo endFunction

                If bNameOnly Then
                    sReturn = gArrPerson(4, p) & " " & gArrPerson(2, p)
                    getPersonFromID = sReturn
                    GoTo endFunction
                End If

                ' the picture ' 
                If bPicture Then

                    ' add the picture ' 
                    '--------------------'
                    sReturn = getPersonPicture(gArrPerson(4, p) & " " & gArrPerson(2, p) & " id" & gArrPerson(0, p) & ".jpg", iPicWidth)
                    ' The picture file name is column 4, a space, column 2, " id" and column 0,
                    ' with .jpg tried before .gif. For columns "Ann", "Lee" and "12" the first try
                    ' is "Ann Lee id12.jpg".
                    If sReturn = "" Then
                        sReturn = getPersonPicture(gArrPerson(4, p) & " " & gArrPerson(2, p) & " id" & gArrPerson(0, p) & ".gif", iPicWidth)
                    End If

                    ' add in the name and ID ' 
                    '----------------------'
                    If sReturn = "" Then
                        ' With no picture, the non-simple form also shows the ID and the two
                        ' parent columns, for example "id12 (5, 6)".
                        If bSimple Then
                            sReturn = "<div class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "</div>"
                        Else
                            sReturn = "<div class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br><span class='idlist'>id" & gArrPerson(0, p) & " (" & gArrPerson(10, p) & ", " & gArrPerson(11, p) & ")</span></div>"
                        End If
                    Else
                        ' When a picture is found, bSimple puts the name in a div after the image,
                        ' while the full form places the image and the text in a two-cell table.
                        If bSimple Then
                            sReturn = sReturn & "<div class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "</div>"
                        Else
                            sReturn = "<table><tr><td>" & sReturn & "<td class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br><div class='ctr'><span class='idlist'>id" & gArrPerson(0, p) & " (" & gArrPerson(10, p) & ", " & gArrPerson(11, p) & ")</span></div></tr></table>"
                        End If

                    End If

                    ' add in the dates
                    '----------------- '
                    If bShowDates Then
                        ' The date div is padded with &nbsp; on both sides so that it is not empty
                        ' when both dates are blank, and each year is added only when its column
                        ' is non-empty.
                        sReturn = sReturn & "<div class='dat" & iClass & "'>&nbsp;"
                        If Len(gArrPerson(7, p)) <> 0 Then sReturn = sReturn & " b:" & GetYear(gArrPerson(7, p))
                        If Len(gArrPerson(9, p)) <> 0 Then sReturn = sReturn & " d:" & GetYear(gArrPerson(9, p))
                        sReturn = sReturn & "&nbsp;</div>"
                    End If
                Else

                    ' add the name and ID '
                    '-----------------'
                    sReturn = "<div class='td" & iClass & "'>"
                    ' bOneLine ends the name with &nbsp; so that the dates stay on the same line;
                    ' otherwise a <br> puts them below.
                    If bOneLine Then
                        sReturn = sReturn & gArrPerson(4, p) & " " & gArrPerson(2, p) & "&nbsp;"
                    Else
                        sReturn = sReturn & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br>"
                    End If

                    ' add in the dates'
                    ' ----------------'
                    If bShowDates Then
                        If Len(gArrPerson(7, p)) <> 0 Then sReturn = sReturn & " b:" & GetYear(gArrPerson(7, p))
                        If Len(gArrPerson(9, p)) <> 0 Then sReturn = sReturn & " d:" & GetYear(gArrPerson(9, p))
                    End If

                    sReturn = sReturn & "</div>"
                End If

                ' The result is stored only after the whole fragment is built, so an exception
                ' part way through still returns "&nbsp;".
                getPersonFromID = sReturn
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
' Jump target for the early exits on an unknown ID and on bNameOnly.
endFunction:
    End Function
    ''' <summary>
    ''' Builds the same person block as getPersonFromID and appends one block per marriage found in
    ''' gArrMarriage. The dates here use "b." and "d." with no &amp;nbsp; padding. bNameOnly returns
    ''' the plain name without any spouses.
    ''' </summary>
    Private Function getPersonAndSpousesFromID(ByVal iID As Integer, Optional ByVal bPicture As Boolean = True, Optional ByVal bOneLine As Boolean = False, Optional ByVal bNameOnly As Boolean = False, Optional ByVal iPicWidth As Integer = 40, Optional ByVal bShowDates As Boolean = True, Optional ByVal iClass As Integer = 1, Optional ByVal bSimple As Boolean = False) As String
        Dim sReturn As String = "&nbsp;"
        getPersonAndSpousesFromID = sReturn
        Try
            Dim p As Integer
            p = 0
            If iID > 0 Then

                ' get the next person ' 
                p = GetPersonRowFromID(iID)
                If p = 0 Then GoTo endFunction

                If bNameOnly Then
                    sReturn = gArrPerson(4, p) & " " & gArrPerson(2, p)
                    getPersonAndSpousesFromID = sReturn
                    GoTo endFunction
                End If

                ' the picture ' 
                If bPicture Then

                    ' add the picture ' 
                    '--------------------'
                    sReturn = getPersonPicture(gArrPerson(4, p) & " " & gArrPerson(2, p) & " id" & gArrPerson(0, p) & ".jpg", iPicWidth)
                    If sReturn = "" Then
                        sReturn = getPersonPicture(gArrPerson(4, p) & " " & gArrPerson(2, p) & " id" & gArrPerson(0, p) & ".gif", iPicWidth)
                    End If

                    ' add in the name and ID ' 
                    '----------------------'
                    If sReturn = "" Then
                        If bSimple Then
                            sReturn = "<div class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "</div>"
                        Else
                            sReturn = "<div class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br><span class='idlist'>id" & gArrPerson(0, p) & " (" & gArrPerson(10, p) & ", " & gArrPerson(11, p) & ")</span></div>"
                        End If
                    Else
                        If bSimple Then
                            ' This differs from getPersonFromID: with a picture and bSimple, the
                            ' name goes into the table's second cell and not into a following div.
                            sReturn = "<table><tr><td>" & sReturn & "<td class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "</td></tr></table>"
                        Else
                            sReturn = "<table><tr><td>" & sReturn & "<td class='td" & iClass & "'>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br><div class='ctr'><span class='idlist'>id" & gArrPerson(0, p) & " (" & gArrPerson(10, p) & ", " & gArrPerson(11, p) & ")</span></div></td></tr></table>"
                        End If
                    End If

                    ' add in the dates
                    '----------------- '
                    If bShowDates Then
                        sReturn = sReturn & "<div class='dat" & iClass & "'>"
                        If Len(gArrPerson(7, p)) <> 0 Then sReturn = sReturn & " b." & GetYear(gArrPerson(7, p))
                        If Len(gArrPerson(9, p)) <> 0 Then sReturn = sReturn & " d." & GetYear(gArrPerson(9, p))
                        sReturn = sReturn & "</div>"
                    End If
                Else

                    ' add the name and ID '
                    '-----------------'
                    sReturn = "<div class='td" & iClass & "'>"
                    If bOneLine Then
                        sReturn = sReturn & gArrPerson(4, p) & " " & gArrPerson(2, p) & "&nbsp;"
                    Else
                        sReturn = sReturn & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br>"
                    End If

                    ' add in the dates'
                    ' ----------------'
                    If bShowDates Then
                        If Len(gArrPerson(7, p)) <> 0 Then sReturn = sReturn & " b." & GetYear(gArrPerson(7, p))
                        If Len(gArrPerson(9, p)) <> 0 Then sReturn = sReturn & " d." & GetYear(gArrPerson(9, p))
                    End If

                    sReturn = sReturn & "</div>"
                End If

                ' ---------------------------- '
                ' add in the spouses           '
                ' ---------------------------- '
                Dim sSpouses, sSpouse As String
                ' Spouse fragments are collected separately and appended after the person's own
                ' block at the end.
                sSpouses = ""
                sSpouse = ""
                Dim PID As Integer = 1
                Dim p1, p2 As Integer
                ' The loop makes two passes. Pass 1 matches iID against row 1 of gArrMarriage and
                ' takes the partner from row 2, and pass 2 does the reverse, so a marriage is
                ' found whichever side the person was recorded on.
                Do ' 1 then  2, 2 then 1

                    p1 = PID
                    If PID = 1 Then
                        p2 = 2
                    Else
                        p2 = 1
                    End If

                    Dim mm As Integer
                    ' Marriage columns are scanned from 1, so column 0 of gArrMarriage is never
                    ' examined.
                    For mm = 1 To gArrMarriage.GetUpperBound(1)
                        ' Val turns the stored value into a number, and a non-numeric entry gives
                        ' 0, which can never equal a positive iID.
                        If Val(gArrMarriage(p1, mm)) = iID Then

                            ' p is reused for the spouse's row, and a spouse ID with no matching
                            ' row (0) adds nothing.
                            p = GetPersonRowFromID(gArrMarriage(p2, mm))

                            ' get the next person ' 
                            If p > 0 Then

                                ' the picture ' 
                                If bPicture Then

                                    ' add the picture ' 
                                    '--------------------'
                                    sSpouse = getPersonPicture(gArrPerson(4, p) & " " & gArrPerson(2, p) & " id" & gArrPerson(0, p) & ".jpg", iPicWidth * 0.7)
                                    ' Spouse pictures are drawn at 70% of iPicWidth, so the
                                    ' default width of 40 becomes 28.
                                    If sSpouse = "" Then
                                        sSpouse = getPersonPicture(gArrPerson(4, p) & " " & gArrPerson(2, p) & " id" & gArrPerson(0, p) & ".gif", iPicWidth * 0.7)
                                    End If

                                    ' add in the name and ID ' 
                                    '----------------------'
                                    If sSpouse = "" Then
                                        ' Spouse entries are prefixed "M:" and use the next CSS
                                        ' class; iClass + 1 binds before &, so iClass 1 gives td2
                                        ' and dat2. bSimple does not apply to spouses, so the ID
                                        ' and the parents are always shown.
                                        sSpouses = sSpouses & "<div class='td" & iClass + 1 & "'>M:<br>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br><span class='idlist'>id" & gArrPerson(0, p) & " (" & gArrPerson(10, p) & ", " & gArrPerson(11, p) & ")</span></div>"
                                    Else
                                        sSpouses = sSpouses & "<table><tr><td>" & sSpouse & "<td class='td" & iClass + 1 & "'>M:<br>" & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br><div class='ctr'><span class='idlist'>id" & gArrPerson(0, p) & " (" & gArrPerson(10, p) & ", " & gArrPerson(11, p) & ")</span></div></tr></table>"
                                    End If

                                    ' add in the dates
                                    '----------------- '
                                    If bShowDates Then
                                        sSpouses = sSpouses & "<div class='dat" & iClass + 1 & "'>"
                                        If Len(gArrPerson(7, p)) <> 0 Then sSpouses = sSpouses & " b." & GetYear(gArrPerson(7, p))
                                        If Len(gArrPerson(9, p)) <> 0 Then sSpouses = sSpouses & " d." & GetYear(gArrPerson(9, p))
                                        sSpouses = sSpouses & "</div>"
                                    End If

                                Else
                                    ' add the name and ID '
                                    '-----------------'
                                    sSpouses = sSpouses & "<div class='td" & iClass + 1 & "'>M:<br>"
                                    ' The text layout for a spouse follows the same bOneLine rule
                                    ' as the main person.
                                    If bOneLine Then
                                        sSpouses = sSpouses & gArrPerson(4, p) & " " & gArrPerson(2, p) & "&nbsp;"
                                    Else
                                        sSpouses = sSpouses & gArrPerson(4, p) & " " & gArrPerson(2, p) & "<br>"
                                    End If


                                    ' add in the dates'
                                    ' ----------------'
                                    If bShowDates Then
                                        If Len(gArrPerson(7, p)) <> 0 Then sSpouses = sSpouses & " b." & GetYear(gArrPerson(7, p))
                                        If Len(gArrPerson(9, p)) <> 0 Then sSpouses = sSpouses & " d." & GetYear(gArrPerson(9, p))
                                    End If

                                    sSpouses = sSpouses & "</div>"
                                End If

                            End If
                        End If
                    Next mm
                    ' PID moves from 1 to 2, so the loop runs exactly twice.
                    PID = PID + 1
                Loop While PID <= 2
                ' Spouses appear in the order they were found: the pass-1 columns in ascending
                ' order, then the pass-2 columns.
                getPersonAndSpousesFromID = sReturn & sSpouses
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
endFunction:
    End Function
    ''' <summary>
    ''' Returns plain text made of column 4, column 2, then "b" plus the birth year and "d" plus the
    ''' death year when those columns are present. It returns "" for a non-positive or unknown ID or
    ''' after an error.
    ''' </summary>
    Private Function getTitleFromID(ByVal iID As Integer) As String

        Dim sTitle As String = ""
        getTitleFromID = sTitle

        Try
            Dim p As Integer
            p = 0
            If iID > 0 Then
                p = GetPersonRowFromID(iID)
                ' sTitle is still "" at this point, so an unknown ID gives an empty title.
                If p = 0 Then Return sTitle

                sTitle = sTitle & gArrPerson(4, p) & " " & gArrPerson(2, p)
                If Len(gArrPerson(7, p)) <> 0 Then sTitle = sTitle & " b" & GetYear(gArrPerson(7, p))
                If Len(gArrPerson(9, p)) <> 0 Then sTitle = sTitle & " d" & GetYear(gArrPerson(9, p))


                getTitleFromID = sTitle
            End If
        Catch
            MsgBox(Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Returns the column-10 parent ID as an integer, or 0 when the person is unknown, the column
    ''' is empty, or that parent's column 1 is "Not Print" or "Hide". The 0 stops MakeAncestorArray
    ''' from expanding that branch.
    ''' </summary>
    Private Function GetFatherIDFromID(ByVal iID As Integer) As Integer
        Dim sFatherID As String

        Try
            Dim p, ip As Integer
            p = 0
            sFatherID = ""
            p = GetPersonRowFromID(iID)

            ' p should now hold the row' 
            If p > 0 Then sFatherID = gArrPerson(10, p)

            If sFatherID <> "" Then
                ' CInt throws on a non-numeric value; the handler then shows the message and the
                ' function returns its default of 0.
                GetFatherIDFromID = CInt(sFatherID)

                ip = GetPersonRowFromID(sFatherID)
                ' A hidden parent is reported as 0, so the branch is treated exactly like a
                ' missing parent.
                If gArrPerson(1, ip) = "Not Print" Or gArrPerson(1, ip) = "Hide" Then
                    GetFatherIDFromID = 0
                End If
            Else
                GetFatherIDFromID = 0
            End If
        Catch
            MsgBox(Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Mirrors GetFatherIDFromID using column 11, with the same rules for hidden and empty values.
    ''' </summary>
    Private Function GetMotherIDFromID(ByVal iID As Integer) As Integer
        Dim sMotherID As String

        Try
            Dim p, ip As Integer
            p = 0
            sMotherID = ""
            p = GetPersonRowFromID(iID)

            ' p should now hold the row' 
            If p > 0 Then sMotherID = gArrPerson(11, p)

            If sMotherID <> "" Then
                GetMotherIDFromID = CInt(sMotherID)

                ip = GetPersonRowFromID(sMotherID)
                If gArrPerson(1, ip) = "Not Print" Or gArrPerson(1, ip) = "Hide" Then
                    GetMotherIDFromID = 0
                End If
            Else
                GetMotherIDFromID = 0
            End If
        Catch
            MsgBox(Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Returns column 6 for the person, or "u" when the ID is unknown, the column is empty, or an
    ''' error occurs.
    ''' </summary>
    Private Function GetGenderFromID(ByVal iID As Integer) As String
        GetGenderFromID = "u"
        Try
            Dim p As Integer
            Dim sGender As String
            p = 0
            sGender = ""
            p = GetPersonRowFromID(iID)

            ' p should now hold the row' 
            If p > 0 Then sGender = gArrPerson(6, p)

            If sGender <> "" Then
                GetGenderFromID = sGender
            End If
        Catch
            MsgBox(Err.Description)
        End Try

    End Function
    ''' <summary>
    ''' Returns a grid indexed by (generation, position), with row 0 and column 0 unused. Generation
    ''' 1 holds the root at position 1, and the entry at position ii has its father at 2ii-1 and its
    ''' mother at 2ii in the next generation. For iGen 3 the last row is father's father, father's
    ''' mother, mother's father, mother's mother.
    ''' </summary>
    Private Function MakeAncestorArray(ByVal iGen As Integer) As Array
        Dim arrTemp As Array
        ' The width of the grid is the size of the last generation, for example 4 when iGen is 3
        ' and 1 when iGen is 1.
        Dim iColCount As Integer = 2 ^ (iGen - 1)
        Dim iData0(iGen, iColCount) As Integer
        arrTemp = iData0

        Try
            ' Tag is converted implicitly to an integer, and a non-numeric Tag throws into the
            ' handler below.
            iData0(1, 1) = TextBoxTitle.Tag

            ' fill array with IDs ' 
            Dim i, ii As Integer
            ' Only generations 1 to iGen-1 are expanded, because each step writes generation i+1.
            ' Columns past 2^(i-1) are still 0 and are skipped by the > 0 test, which keeps 2ii
            ' within iColCount. Entries that are 0, whether unknown or hidden, leave all their
            ' ancestors at 0.
            For i = 1 To iGen - 1
                For ii = 1 To iColCount
                    If iData0(i, ii) > 0 Then
                        iData0(i + 1, ii * 2 - 1) = GetFatherIDFromID(iData0(i, ii))
                        iData0(i + 1, ii * 2) = GetMotherIDFromID(iData0(i, ii))
                    End If
                Next
            Next

            arrTemp = iData0
        Catch
            MsgBox(Err.Description)
        End Try

        ' arrTemp refers to the same array as iData0, so after an error the caller receives the
        ' partly filled grid.
        Return arrTemp
    End Function

#End Region

End Class
