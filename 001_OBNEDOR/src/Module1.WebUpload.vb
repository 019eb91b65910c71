Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO
Imports System.Xml
Imports System.Drawing.Text
Imports System.Text.RegularExpressions

Partial Module Module1

    ''' <summary>
    ''' Writes one quoted comma-separated line per exported person to upload\person_web.xyt,
    ''' replacing names and birth years of possibly living people as set in xyprivacy.cnf.
    ''' </summary>
    Public Sub SavePersonForUpload()
        Try
            Dim i As Integer
            Dim iYearDOB As Integer
            Dim iYearDOD As Integer
            Dim iYearsAgo As Integer = 120
            Dim bReplaceDOB As Boolean = True
            Dim sReplaceYear As String = "xxxx"
            Dim bReplaceForenames As Boolean = False
            Dim sReplaceForenamesWith As String = "hidden"
            Dim bReplaceFamilyName As Boolean = False
            Dim sReplaceFamilyNameWith As String = "HIDDEN"
            Dim bAssumeUpdatedAreliving As Boolean = True

            Dim sFilename As String = gsFilePath & "upload\person_web.xyt"
            Dim objWriter As StreamWriter
            Dim strToWrite As String
            Dim strLine As String
            Dim iLine As Integer
            Dim bNotDead As Boolean
            Dim sBlankField As String = """"""

            'Load xyprivacy.cnf settings to decide what data is kept private and hidden in the web file
            'These defaults are changed for families where copyright %is not controlled, or may be shared,
            ' where a proper legal agreement is in place with relation to copyright

            objWriter = My.Computer.FileSystem.OpenTextFileWriter(sFilename, False)
            strToWrite = ""

            Try
                Dim strConfName As String = gsFilePath & "xyprivacy.cnf"
                ' File number 1 is also used by CreateEmptyLinkPersonSource, so the two must not
                ' have it open at the same time.
                FileOpen(1, strConfName, OpenMode.Input)

                Do While Not EOF(1)
                    strLine = LineInput(1)
                    iLine = InStr(1, strLine, "=")
                    If iLine > 1 Then
                        ' Keys must match exactly, with no space before the =, so "YearsAgo = 100"
                        ' is not recognised. Unknown keys are ignored, and a later line overrides
                        ' an earlier one.
                        Select Case Mid(strLine, 1, iLine - 1)
                            Case "YearsAgo"
                                ' Val gives 0 for text that does not start with a number. A
                                ' YearsAgo of 0 leaves only people with neither year known counted
                                ' as possibly living.
                                iYearsAgo = Val(Trim(Mid(strLine, iLine + 1)))
                            Case "ReplaceDOB"
                                ' Any nonzero number turns the option on; 0, an empty value or
                                ' non-numeric text turns it off.
                                bReplaceDOB = Not (Val(Trim(Mid(strLine, iLine + 1))) = 0)
                            Case "YearReplace"
                                sReplaceYear = Trim(Mid(strLine, iLine + 1))
                            Case "ReplaceForenames"
                                bReplaceForenames = Not (Val(Trim(Mid(strLine, iLine + 1))) = 0)
                            Case "ReplaceForenamesWith"
                                sReplaceForenamesWith = Trim(Mid(strLine, iLine + 1))
                            Case "ReplaceFamilyName"
                                bReplaceFamilyName = Not (Val(Trim(Mid(strLine, iLine + 1))) = 0)
                            Case "ReplaceFamilyNameWith"
                                sReplaceFamilyNameWith = Trim(Mid(strLine, iLine + 1))
                            Case "AssumeUdatedAreLiving"
                                ' Assigning text to a Boolean relies on Option Strict Off. True,
                                ' False or a number converts; other text throws into the Catch
                                ' below, which reports it, and the remaining settings lines are
                                ' not read.
                                bAssumeUpdatedAreliving = Trim(Mid(strLine, iLine + 1))
                                ' The setting is stored inverted, so 1 or True turns the
                                ' assumption off and 0 or False turns it on. The key must be
                                ' spelled AssumeUdatedAreLiving as written above.
                                bAssumeUpdatedAreliving = Not bAssumeUpdatedAreliving
                        End Select
                    End If
                Loop
                FileClose(1)
            Catch ex As Exception
                ' Error 53 means the privacy file was not found, so the defaults above apply
                ' without a message.
                If Err.Number = 53 Then
                    'file not found
                ElseIf Err.Number = 5 Then
                    DoError5()
                Else
                    MsgBox(Err.Description)
                End If
            End Try

            ' Dimension 1 counts rows. Progress is shown only above 300 rows, for the reason given
            ' in SaveMarriageForUpload.
            Dim iMax As Integer = gArrPerson.GetUpperBound(1)
            Dim bDoProgress As Boolean
            If iMax > 300 Then
                bDoProgress = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If

            Using objWriter
                objWriter.Write(strToWrite, False)

                Dim j As Integer
                For i = 1 To iMax
                    'If gArrPerson(ID) column has no value then the row is empty so do not process it
                    If gArrPerson(0, i) <> "" And gArrPerson(1, i) <> "Not Web" And gArrPerson(1, i) <> "Hide" Then

                        iYearDOB = Val(GetYear(gArrPerson(7, i)))
                        iYearDOD = Val(GetYear(gArrPerson(9, i)))
                        ' A person counts as possibly living when there is no death year (0 or any
                        ' year up to 1000 counts as unknown) and the birth year is either within
                        ' the last iYearsAgo years or also unknown. With the default of 120,
                        ' someone born 80 years ago with no death year is possibly living and
                        ' someone born 130 years ago is not.
                        If (iYearDOD <= 1000 And iYearDOB > Year(Now()) - iYearsAgo) _
                        Or (iYearDOD <= 1000 And iYearDOB <= 1000) Then
                            bNotDead = True
                        Else
                            bNotDead = False
                        End If

                        'ID column and blank columns GEID, LastModified
                        For j = 0 To 1
                            ' Every field is written as "value", followed by a comma, so each line
                            ' ends with a trailing comma.
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(j, i)) & ""","
                        Next

                        'Family name
                        If iYearDOB = 0 And iYearDOD = 0 And bAssumeUpdatedAreliving Then
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(2, i)) & ""","
                        ElseIf bNotDead And bReplaceFamilyName Then
                            strToWrite = strToWrite & """" & sReplaceFamilyNameWith & ""","
                        Else
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(2, i)) & ""","
                        End If

                        'Custom fields (column 3), hidden as the family name is
                        If gArrPerson(3, i) = "" Then
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(3, i)) & ""","
                        ElseIf iYearDOB = 0 And iYearDOD = 0 And bAssumeUpdatedAreliving Then
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(3, i)) & ""","
                        ElseIf bNotDead And bReplaceFamilyName Then
                            strToWrite = strToWrite & """" & sReplaceFamilyNameWith & ""","
                        Else
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(3, i)) & ""","
                        End If

                        'Forenames (column 4)
                        If iYearDOB = 0 And iYearDOD = 0 And bAssumeUpdatedAreliving Then
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(4, i)) & ""","
                        ElseIf bNotDead And bReplaceForenames Then
                            strToWrite = strToWrite & """" & sReplaceForenamesWith & ""","
                        Else
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(4, i)) & ""","
                        End If

                        For j = 5 To 6
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(j, i)) & ""","
                        Next

                        'Year of birth and death
                        If iYearDOB > 1000 And iYearDOB < 2100 Then
                            If bNotDead And bReplaceDOB Then
                                strToWrite = strToWrite & """" & sReplaceYear & ""","
                            Else
                                strToWrite = strToWrite & """" & iYearDOB & ""","
                            End If
                        Else
                            strToWrite = strToWrite & sBlankField & ","
                        End If

                        ' The death year is never hidden. A year above 1000 already makes bNotDead
                        ' False, so no possibly living person reaches here with a real death year.
                        If iYearDOD > 1000 And iYearDOD < 2100 Then
                            strToWrite = strToWrite & """" & iYearDOD & ""","
                        Else
                            strToWrite = strToWrite & sBlankField & ","
                        End If

                        'Footnotes
                        For j = 10 To 14
                            ' Cells holding the #ERROR 448# marker are written as empty fields,
                            ' not as that text.
                            If gArrPerson(j, i) <> "#ERROR 448#" Then
                                strToWrite = strToWrite + """" & StripQuotes(gArrPerson(j, i)) & ""","
                            Else
                                strToWrite = strToWrite & sBlankField & ","
                            End If
                        Next

                        'Last modified
                        j = 16
                        If gArrPerson(j, i) <> "#ERROR 448#" Then
                            strToWrite = strToWrite & """" & StripQuotes(gArrPerson(j, i)) & ""","
                        Else
                            strToWrite = strToWrite & sBlankField & ","
                        End If

                    End If


                    If bDoProgress Then
                        ' Maximum * i / iMax divides as Double and is rounded on assignment. With
                        ' Maximum 100, i 150 and iMax 600 the bar shows 25. Because i never
                        ' exceeds iMax, the value never exceeds Maximum.
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * i / iMax
                        ' Allow the UI to repaint. 
                        My.Application.DoEvents()
                        ' gbStop is read after DoEvents so a Stop click is seen. Exit For leaves
                        ' the file holding only the rows written so far, and Using still closes
                        ' it.
                        If gbStop Then Exit For
                    End If

                    ' Skipped rows leave strToWrite empty, so no line is written for them.
                    If strToWrite <> "" Then
                        ' Besides the ged reason, WriteLine(String, Object) below treats the line
                        ' as a composite format string with True as argument 0. A brace left in
                        ' the data would throw FormatException or be replaced by a value, so
                        ' removing braces keeps the line literal.
                        strToWrite = Replace(Replace(strToWrite, "{", "("), "}", ")") 'need to do this for updating to ged file
                        objWriter.WriteLine(strToWrite, True)
                    End If
                    strToWrite = ""
                Next
                objWriter.Close()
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
    ''' Writes one line per person who has children: that person's ID, then the ID of every exported
    ''' row whose column 10 or 11 holds it. Each person scans every row, so the work grows with the
    ''' square of the row count.
    ''' </summary>
    Public Sub SaveChildrenForUpload()

        Dim i, j, k, iMax As Integer
        Dim sSearchParentID As String
        Dim bDoProgress As Boolean

        Dim sArrChildRefs() As String

        Dim sFilename As String = gsFilePath & "upload\person_children_web.xyt"
        Dim objWriter As StreamWriter
        Dim strToWrite As String
        Dim iCounter As Integer

        Try
            iMax = gArrPerson.GetUpperBound(1)
            If iMax > 300 Then
                bDoProgress = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If

            objWriter = My.Computer.FileSystem.OpenTextFileWriter(sFilename, False)
            strToWrite = ""

            Using objWriter
                objWriter.Write(strToWrite, False)
                For i = 1 To iMax
                    'If gArrPerson(ID) column has no value then the row is empty so do not process it
                    If gArrPerson(0, i) <> "" And gArrPerson(1, i) <> "Not Web" And gArrPerson(1, i) <> "Hide" Then

                        sSearchParentID = gArrPerson(0, i)

                        ' The array always has one spare slot. After two matches it has three
                        ' elements with only 0 and 1 filled, so iCounter, not the array length, is
                        ' the child count.
                        ReDim sArrChildRefs(0)
                        iCounter = 0
                        For k = 1 To gArrPerson.GetUpperBound(1)
                            ' Children marked Not Web or Hide are left out even when the parent is
                            ' exported.
                            If gArrPerson(1, k) <> "Not Web" And gArrPerson(1, k) <> "Hide" Then
                                If gArrPerson(10, k) = sSearchParentID Or gArrPerson(11, k) = sSearchParentID Then
                                    'we have a match
                                    sArrChildRefs(iCounter) = gArrPerson(0, k)
                                    iCounter = iCounter + 1
                                    ReDim Preserve sArrChildRefs(iCounter)
                                End If
                            End If
                        Next

                        ' A person with no matching children gives no line.
                        If iCounter > 0 Then
                            'Spouse ID - zero-padded Person's ID
                            strToWrite = strToWrite + """" & gArrPerson(0, i) & ""","

                            'For every child or children
                            For j = 0 To iCounter - 1
                                strToWrite = strToWrite + """" & sArrChildRefs(j) & ""","
                            Next
                        End If
                    End If


                    If bDoProgress Then
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * i / iMax
                        ' Allow the UI to repaint. 
                        My.Application.DoEvents()
                        If gbStop Then Exit For
                    End If

                    If strToWrite <> "" Then
                        ' No braces are replaced here, so IDs must not contain { or }, since
                        ' WriteLine(String, Object) parses them as format items.
                        objWriter.WriteLine(strToWrite, True)
                    End If
                    strToWrite = ""
                Next
                objWriter.Close()
            End Using
            Exit Sub
        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' This runs only when sources.xml is missing. Both arrays are reset to row 0 alone, which the
    ''' save loops skip, so both XML files get their root elements only. Errors are swallowed
    ''' without a message.
    ''' </summary>
    Public Sub CreateEmptySourceXML()
        Try
            If Not My.Computer.FileSystem.FileExists(gsFamilyPath & "sources.xml") Then
                'if there is no source data to save then create an empty array to save with an 
                'entry to ensure that saving the array will work 
                ReDim gArrSource(3, 0)
                ' Link data already in memory is discarded, and SaveSourceXML then overwrites
                ' linkpeoplesources.xml even if that file existed.
                ReDim gArrLinkPersonSource(3, 0)
                SaveSourceXML()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Overwrites linkpersonsource.xyt with a header only. Write quotes each value and separates
    ''' them with commas, giving "PersonID","SourceID","Comment".
    ''' </summary>
    Public Sub CreateEmptyLinkPersonSource()
        Try
            FileOpen(1, gsFamilyPath & "linkpersonsource.xyt", OpenMode.Output)

            Write(1, "PersonID")
            Write(1, "SourceID")
            Write(1, "Comment")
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

    Public Sub CreateEmptyAltNames(ByVal sFile As String)
        'Create a Text file to save Alternate names in 
        'names-filebase.txt
        'We create the text file because we do not list this file or load it at startup
        'we will load into a data set or xml file adapter so that it wjll be loaded when needed
        'It will be named the same as the Family database but with -names, and a Text file extnsion
        'When we load it we rename the file with an xml extension

        Try
            ' Any existing names file for this family is overwritten with only the header line.
            Dim sFilename As String = gsFilePath & "families\names-" & sFile & ".xyt"
            Dim objWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sFilename, False)
            Using objWriter
                objWriter.WriteLine("Group, Name", False)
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
    ''' Rewrites sources.xml from gArrSource, one source element per non-empty row with the ID as an
    ''' attribute, then always rewrites linkpeoplesources.xml. Rows with an empty LastModified are
    ''' stamped in gArrSource itself, so the in-memory data changes as a side effect.
    ''' </summary>
    Public Sub SaveSourceXML()
        Try
            Dim i, iMax As Integer
            Dim j As Integer
            Dim k As Integer
            Dim sArrSourceXML(1, 3) As String

            Dim sFilename As String = gsFamilyPath & "sources.xml"
            Dim objWriter As StreamWriter
            Dim strToWrite As String
            Dim sTag As String

            SaveBackup()

            sArrSourceXML(0, 0) = "0"   'column # for ID field
            sArrSourceXML(1, 0) = "ID"      'XML tag for column 0

            sArrSourceXML(0, 1) = "1"   'column # for SourcePath
            sArrSourceXML(1, 1) = "SourcePath"         'XML tag for column 1

            sArrSourceXML(0, 2) = "2"   'column # for Text
            sArrSourceXML(1, 2) = "Text"

            sArrSourceXML(0, 3) = "3"   'column # for LastModified
            sArrSourceXML(1, 3) = "LastModified"         'XML tag for column 3

            objWriter = My.Computer.FileSystem.OpenTextFileWriter(sFilename, False)
            strToWrite = "<?xml version=" & """1.0""" & " encoding=" & """UTF-8""" & " standalone=" & """yes""" & "?>" & vbLf
            strToWrite = strToWrite & "<!-- You may edit the text but DO NOT alter any XML tags -->" & vbLf
            strToWrite = strToWrite & "<sources>"

            Using objWriter
                objWriter.WriteLine(strToWrite, False)

                'reset to begin building literal XML strings
                strToWrite = ""
                iMax = gArrSource.GetUpperBound(1)
                For i = 1 To iMax
                    'If gArrSource(ID) column has no value then the row is empty so do not process it
                    If gArrSource(0, i) <> "" Then
                        If gArrSource(3, i) = "" Then
                            gArrSource(3, i) = Format(Now(), "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
                        End If
                        'Indivdual ID tag and columns other columns 

                        j = 0
                        sTag = "ID"
                        strToWrite = "|Lsource ID=" & """" & gArrSource(j, i) & """" & "|R" & vbLf

                        For k = 1 To 3
                            ' The column number is stored as a string and converts to Integer
                            ' implicitly under Option Strict Off.
                            j = sArrSourceXML(0, k)
                            sTag = sArrSourceXML(1, k)
                            strToWrite = strToWrite & "|L" & sTag & "|R" & gArrSource(j, i) & "|L/" & sTag & "|R" & vbLf
                        Next

                        'wrap up the XMl entry       
                        strToWrite = strToWrite & "|L/source|R"

                    End If

                    ' Escape order matters. The & goes first so the &lt; and &gt; made next are
                    ' not escaped again. The |L and |R placeholders become < and > last, so only
                    ' the tags built above stay as markup and any < or > in the data becomes an
                    ' entity.
                    strToWrite = Replace(strToWrite, "&", "&amp;")
                    strToWrite = Replace(strToWrite, "<", "&lt;")
                    strToWrite = Replace(strToWrite, ">", "&gt;")
                    strToWrite = Replace(strToWrite, "|L", "<")
                    strToWrite = Replace(strToWrite, "|R", ">")
                    If strToWrite <> "" Then
                        strToWrite = Replace(Replace(strToWrite, "{", "("), "}", ")") 'need to do this for updating to ged file
                        objWriter.WriteLine(strToWrite, True)
                    End If
                    strToWrite = ""
                Next

                'wrap up the XML document
                strToWrite = "</sources>"

                objWriter.WriteLine(strToWrite, True)

                'reset to begin building literal XML strings
                strToWrite = ""

                objWriter.Close()

            End Using
            'this is needed here in case we move sources to a single file in the future
            SaveLinkPeopleSourcesXML()

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Public Sub SaveLinkPeopleSourcesXML()
        Try
            Dim i, iMax As Integer
            Dim j As Integer
            Dim k As Integer
            Dim sArrXML(1, 2) As String

            Dim sFilename As String = gsFamilyPath & "sources.xml"
            Dim objWriter As StreamWriter
            Dim strToWrite As String
            Dim sTag As String

            SaveBackup()
            ' sArrXML is declared with tag slots 0 to 2, and this adds slot 3 for LastModified.
            ' ReDim without Preserve clears the array, so the tags must be filled after this line.
            ReDim sArrXML(1, 3)

            sArrXML(0, 0) = "0"   'column # for PersonID
            sArrXML(1, 0) = "PersonID"      'XML tag for column 0

            sArrXML(0, 1) = "1"   'column # for SourceID
            sArrXML(1, 1) = "SourceID"         'XML tag for column 1

            sArrXML(0, 2) = "2"   'column # for Comment
            sArrXML(1, 2) = "Comment"

            sArrXML(0, 3) = "3"   'column # for LastModified
            sArrXML(1, 3) = "LastModified"         'XML tag for column 3

            sFilename = gsFamilyPath & "linkpeoplesources.xml"
            objWriter = My.Computer.FileSystem.OpenTextFileWriter(sFilename, False)
            strToWrite = "<?xml version=" & """1.0""" & " encoding=" & """UTF-8""" & " standalone=" & """yes""" & "?>" & vbLf
            strToWrite = strToWrite & "<!-- You can edit text but DO NOT alter XML tags in this file. -->" & vbLf
            strToWrite = strToWrite & "<links>"

            Using objWriter
                objWriter.WriteLine(strToWrite, False)

                'reset to begin building literal XML strings
                strToWrite = ""
                iMax = gArrLinkPersonSource.GetUpperBound(1)
                For i = 1 To iMax
                    ' Unlike in SaveSourceXML, the stamp is applied before the empty-row check.
                    ' Blank rows are stamped in memory too but are still not written.
                    If gArrLinkPersonSource(3, i) = "" Then
                        gArrLinkPersonSource(3, i) = Format(Now(), "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
                    End If
                    'Indivdual ID tag and columns other columns 

                    If gArrLinkPersonSource(0, i) <> "" Then
                        strToWrite = strToWrite & "|Llink|R" & vbLf

                        For k = 0 To 3
                            j = sArrXML(0, k)
                            sTag = sArrXML(1, k)
                            strToWrite = strToWrite & "|L" & sTag & "|R" & gArrLinkPersonSource(j, i) & "|L/" & sTag & "|R" & vbLf
                        Next

                        'wrap up the XMl entry       
                        strToWrite = strToWrite & "|L/link|R"
                    End If

                    strToWrite = Replace(strToWrite, "&", "&amp;")
                    strToWrite = Replace(strToWrite, "<", "&lt;")
                    strToWrite = Replace(strToWrite, ">", "&gt;")
                    strToWrite = Replace(strToWrite, "|L", "<")
                    strToWrite = Replace(strToWrite, "|R", ">")
                    If strToWrite <> "" Then
                        strToWrite = Replace(Replace(strToWrite, "{", "("), "}", ")") 'need to do this for updating to ged file
                        objWriter.WriteLine(strToWrite, True)
                    End If
                    strToWrite = ""
                Next

                'wrap up the XML document
                strToWrite = "</links>"

                objWriter.WriteLine(strToWrite, True)

                'reset to begin building literal XML strings
                strToWrite = ""

                objWriter.Close()

            End Using

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub


    Public Sub CreateEmptyMarriageXML()
        Try
            If Not My.Computer.FileSystem.FileExists(gsFamilyPath & "marriages.xml") Then
                'if there is no marriage data to save then create an empty array to save with an 
                'entry to ensure that saving the array will work 
                ReDim gArrMarriage(7, 0)
                SaveMarriageXML()
            End If
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes columns 0 to 5 of each non-empty marriage row to upload\marriage_web.xyt. Columns
    ''' after 5 are not exported.
    ''' </summary>
    Public Sub SaveMarriageForUpload()
        Dim i, j, iMax As Integer
        Dim bDoProgress As Boolean

        Try
            iMax = gArrMarriage.GetUpperBound(1)
            If iMax > 300 Then
                bDoProgress = True
                Form1.ProgressBar1.Visible = True
                Form1.btnStop.Visible = True
            End If

            Dim sFilename As String = gsFilePath & "upload\marriage_web.xyt"
            Dim objWriter As StreamWriter
            Dim strToWrite As String
            Dim sBlankField As String = """"""

            objWriter = My.Computer.FileSystem.OpenTextFileWriter(sFilename, False)
            strToWrite = ""

            Using objWriter
                objWriter.Write(strToWrite, False)
                With gArrMarriage
                    For i = 1 To iMax
                        'If gArrMarriage(ID) column has no value then the row is empty so do not process it
                        If gArrMarriage(0, i) <> "" Then

                            For j = 0 To 5
                                If gArrMarriage(j, i) <> "#ERROR 448#" Then
                                    strToWrite = strToWrite & """" & StripQuotes(gArrMarriage(j, i)) & ""","
                                Else
                                    strToWrite = strToWrite & sBlankField & ","
                                End If
                            Next

                        End If
                        'The progress bar is only used for more than 300 entries because if the progress bar tries to
                        'update on every entry (particularlarly when working swithin in a grid view with filtered data) processing can take several minutes
                        If bDoProgress Then
                            Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * i / iMax
                            ' Allow the UI to repaint. 
                            My.Application.DoEvents()
                            If gbStop Then Exit For
                        End If
                        If strToWrite <> "" Then
                            strToWrite = Replace(Replace(strToWrite, "{", "("), "}", ")") 'need to do this for updating to ged file
                            objWriter.WriteLine(strToWrite, True)
                        End If
                        strToWrite = ""
                    Next
                End With

                objWriter.Close()
            End Using

        Catch ex As Exception
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub


End Module
