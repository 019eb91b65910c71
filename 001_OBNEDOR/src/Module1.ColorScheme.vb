' Helpers that build display strings from person-array rows, swap rows in 2-D arrays, manage open
' forms by name, validate file and family-folder names, bubble-sort ListView rows and load
' settings from .cnf files under gsFilePath. GetColorScheme reads the chosen scheme from
' colorscheme.cnf and hands it to GetColors, which looks that scheme up in colors.cnf and paints
' the panels of Form1. GetUser fills the shared gsMarkBy from markchangesby.cnf. Every method
' catches its own exceptions and reports them with MsgBox, so callers get default return values,
' not exceptions.
Imports System.IO
Imports System.IO.Compression

Partial Module Module1

    ''' <summary>
    ''' iCount selects the second-dimension index of gArrPerson. The string is column 2, a comma,
    ''' column 4, GetYear of columns 7 and 9 joined by "-", then three spaces and "ID=" with column
    ''' 0, e.g. "Surname, Given 1850-1920   ID=12". On an error the message is shown and an empty
    ''' string is returned.
    ''' </summary>
    Public Function MakeComboItem(ByVal iCount As Integer) As String

        'get the adapted in a string format
        Dim sList As String = ""
        Try
            sList = gArrPerson(2, iCount) & ", " & gArrPerson(4, iCount) & _
            " " & GetYear(gArrPerson(7, iCount)) & "-" & GetYear(gArrPerson(9, iCount)) & _
            "   ID=" & gArrPerson(0, iCount)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
        Return (sList)

    End Function

    ''' <summary>
    ''' The first dimension of aArr is the column and the second is the row, so each loop walks
    ''' every column of the two rows. The row arguments are strings and are converted to integer
    ''' indexes when used. Returns True on success; on failure it returns False and, if the user
    ''' picks OK, reports the error through SendError.
    ''' </summary>
    Public Function SwapRowsAnyArray(ByVal iRow1 As String, ByVal iRow2 As String, ByVal aArr As System.Array) As Boolean
        ' Swaps any 2 rows of a 2 D array

        Try
            ' The buffer has one slot per column (upper bound of dimension 0, plus one) and holds
            ' row 1 while row 2 is copied over it.
            Dim sTemp(aArr.GetUpperBound(0)) As String
            Dim i As Integer
            For i = 0 To aArr.GetUpperBound(0)
                sTemp(i) = aArr(i, iRow1)   ' save row1
            Next
            For i = 0 To aArr.GetUpperBound(0)
                aArr(i, iRow1) = aArr(i, iRow2) 'copy row 2 to row 1
            Next
            For i = 0 To aArr.GetUpperBound(0)
                aArr(i, iRow2) = sTemp(i)  ' overwrite row 2 with saved rows 1
            Next
            SwapRowsAnyArray = True
        Catch ex As Exception
            SwapRowsAnyArray = False
            If MsgBox(Err.Description & ERRORSUFFIX, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, _
            "Whoops! an error has occurred") = MsgBoxResult.Ok Then SendError("SwapRowsAnyArray", Err.Description, Err.Number)
        End Try
    End Function

    ''' <summary>
    ''' Looks the form up by name in the open-forms collection and closes that instance if there is
    ''' one; a name with no open form does nothing.
    ''' </summary>
    Public Sub CloseForm(ByVal sfrm As String)
        ' Use instead of Unload(frmName)
        Try
            If My.Application.OpenForms.Item(sfrm) Is Nothing Then
            Else
                My.Application.OpenForms.Item(sfrm).Close()
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False as soon as any character from Path.GetInvalidFileNameChars appears in the
    ''' name. If an exception is raised, for example on a Nothing argument, the message is shown and
    ''' the function returns its default, False.
    ''' </summary>
    Public Function FileNameIsOk(ByVal fileName As String) As Boolean
        'DESCRIPTION: Checks that a file name has no invalid characters
        'PARAMETERS: File name (string)
        'RETURNS: True if filename OK, false otherwise

        Try
            Dim fileNameChars As Char() = Path.GetInvalidFileNameChars()
            If fileName.IndexOfAny(fileNameChars) > -1 Then
                FileNameIsOk = False
                Exit Function
            End If
            FileNameIsOk = True
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
            Exit Function
        End Try
        
    End Function

    ''' <summary>
    ''' Compares case-insensitively, because both the input and each folder name are upper-cased. If
    ''' nothing matches, or the folder lookup fails, the function falls through and returns its
    ''' default, False.
    ''' </summary>
    Public Function CheckFamilyNames(ByVal strIn As String) As Boolean
        Dim s As String
        Try

            'Check if the family name entered is a duplicate of an existing family name
            'If a duplicate is found return true, else return false
            strIn = UCase(strIn)
            For Each dir As String In My.Computer.FileSystem.GetDirectories( _
                gsFilePath & "families\")
                ' Mid is 1-based and the prefix is gsFilePath plus "families\" (9 characters), so
                ' starting at Len(gsFilePath)+10 gives the bare folder name.
                s = UCase(Mid(dir, Len(gsFilePath) + 10))

                If s = strIn Then
                    Return True
                End If
            Next

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
            Exit Function
        End Try

    End Function

    ''' <summary>
    ''' Sorts ascending on the given column by comparing neighbours as dates, integers or strings,
    ''' depending on compareType. Any other compareType leaves the list unchanged. Cell text that
    ''' cannot be converted to the chosen type raises an exception, which this sub does not catch.
    ''' </summary>
    Public Sub ListViewSort(ByRef lv As ListView, ByVal col As Integer, ByVal compareType As VariantType)
        ' Sub to sort a listview by column
        Dim i As Integer 'loop counter
        Select Case compareType

            Case VariantType.Date
                For i = 0 To lv.Items.Count - 2
                    If CDate(lv.Items(i).SubItems(col).Text) > CDate(lv.Items(i + 1).SubItems(col).Text) Then
                        Dim lvi As ListViewItem
                        lvi = lv.Items(i)
                        ' The item is removed and then inserted one place lower, which swaps it
                        ' with its neighbour.
                        lv.Items(i).Remove()
                        lv.Items.Insert(i + 1, lvi)
                        ' Setting i to -1 makes Next continue from 0, so each swap restarts the
                        ' scan from the top. The list is sorted once a full pass makes no swap.
                        ' For items 3,1,2: 3>1 swaps to 1,3,2 and restarts; 3>2 swaps to 1,2,3 and
                        ' restarts; the next pass makes no swap.
                        i = -1
                    End If
                Next

            Case VariantType.Integer
                For i = 0 To lv.Items.Count - 2
                    If CInt(lv.Items(i).SubItems(col).Text) > _
                            CInt(lv.Items(i + 1).SubItems(col).Text) Then
                        Dim lvi As ListViewItem
                        lvi = lv.Items(i)
                        lv.Items(i).Remove()
                        lv.Items.Insert(i + 1, lvi)
                        i = -1
                    End If
                Next

            Case VariantType.String
                For i = 0 To lv.Items.Count - 2
                    If lv.Items(i).SubItems(col).Text > _
                    lv.Items(i + 1).SubItems(col).Text Then
                        Dim lvi As ListViewItem
                        lvi = lv.Items(i)
                        lv.Items(i).Remove()
                        lv.Items.Insert(i + 1, lvi)
                        i = -1
                    End If
                Next

        End Select
    End Sub

    ''' <summary>
    ''' Counts every open form whose Name equals frmname, ignoring case, so several instances of the
    ''' same form are each counted.
    ''' </summary>
    Public Function FormCount(ByVal frmname As String) As Long
        'Returns number of instances of specific form loaded
        Dim frm As Form
        Dim lngTemp As Long
        For Each frm In My.Application.OpenForms
            If StrComp(frm.Name, frmname, CompareMethod.Text) = 0 Then lngTemp = lngTemp + 1
        Next
        Return lngTemp

    End Function

    ''' <summary>
    ''' True when at least one form with this name is open.
    ''' </summary>
    Public Function IsLoaded(ByVal frmname As String) As Boolean
        Return (FormCount(frmname) > 0)
    End Function

    ''' <summary>
    ''' Each line is split at its first "=". When the line starts with "LastModifiedBy", gsMarkBy
    ''' takes the text after the "=". If several lines match, the last one wins. If the file is
    ''' missing, the user is only prompted and gsMarkBy is left unchanged.
    ''' </summary>
    Public Sub GetUser()
        'Populates global variable gsMarkBy

        Dim sMarkByFile As String = gsFilePath & "markchangesby.cnf"
        Dim strLine As String
        Dim getIt As Integer

        Try
            If File.Exists(sMarkByFile) Then
                Dim objSR As New StreamReader(sMarkByFile, System.Text.Encoding.Default)
                Do
                    strLine = objSR.ReadLine()
                    ' When ReadLine hits the end of the file it returns Nothing, InStr gives 0,
                    ' the line is skipped, and the Until test then ends the loop.
                    getIt = InStr(strLine, "=")
                    If getIt > 0 Then
                        If Left(strLine, 14) = "LastModifiedBy" Then gsMarkBy = Mid(strLine, getIt + 1)
                    End If
                Loop Until strLine Is Nothing
                objSR.Close()
            Else
                MsgBox("Please use Tools > Options > Mark edits with - and give a name that will be used to mark all changes.", _
                MsgBoxStyle.Information, "For marking changes")
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
            Exit Sub
        End Try

    End Sub


    ''' <summary>
    ''' The text before the first "=" must be exactly "Scheme". Its value is passed to GetColors,
    ''' which compares it with the first two characters of each line in colors.cnf. Each matching
    ''' line applies a scheme, so a later Scheme line can overwrite the colours set by an earlier
    ''' one.
    ''' </summary>
    Public Sub GetColorScheme()
        'Provide option for altering colour scheme
        Dim iColSchFile As String = gsFilePath & "colorscheme.cnf"
        Dim strLine As String
        Dim getIt As Integer
        Try
            If File.Exists(iColSchFile) Then
                Dim objSR As New StreamReader(iColSchFile, System.Text.Encoding.Default)
                Do
                    strLine = objSR.ReadLine()
                    getIt = InStr(strLine, "=")
                    If getIt > 0 Then
                        If Left(strLine, getIt - 1) = "Scheme" Then
                            GetColors(Mid(strLine, getIt + 1))
                        End If
                    End If
                Loop Until strLine Is Nothing
                objSR.Close()

            Else
                MsgBox("You're using the default colour scheme. If you wish to try other colour schemes use Tools > Options > Screen colours", _
                MsgBoxStyle.Information, "Colour Scheme")
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
            'blocked by zonealarm or security program
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Each colour line has the form Key=RRGGBB. The three two-digit hex pairs after the "=" become
    ''' "&amp;H.." strings that CInt turns into 0-255 values. The keys Background, ActionPanel,
    ''' ActionBoxes, FocusPanel and TabBox each set specific Form1 controls, and any other key still
    ''' counts toward the five lines.
    ''' </summary>
    Public Sub GetColors(ByVal iScheme As String)
        'Populates rgb as it reads record, for current styles
        Dim sRB As String
        Dim sGB As String
        Dim sBB As String
        Dim iKount As Integer
        Dim strLine As String
        Dim getIt As Integer

        Try
            Dim sColorsFile As String = gsFilePath & "colors.cnf"
            iKount = 0
            If File.Exists(sColorsFile) Then
                Dim objSR As New StreamReader(sColorsFile, System.Text.Encoding.Default)
                Do
                    strLine = objSR.ReadLine()
                    ' This line is a scheme header. The colour lines that follow it are read by
                    ' the inner loop, and the outer loop then reads on to the end of the file.
                    If Left(strLine, 2) = iScheme Then
                        ' Reading continues until five lines containing "=" have been seen or the
                        ' file ends, and lines without "=" do not count. iKount is never reset, so
                        ' only the first matching scheme section is applied.
                        Do While iKount < 5 And strLine IsNot Nothing
                            strLine = objSR.ReadLine()
                            getIt = InStr(strLine, "=")
                            If getIt > 0 Then
                                If Left(strLine, getIt - 1) = "Background" Then
                                    ' For "Background=FF8000", getIt is 11, so the pairs are at
                                    ' 12, 14 and 16: "&HFF"=255, "&H80"=128 and "&H00"=0.
                                    sRB = "&H" & Mid(strLine, getIt + 1, 2)
                                    sGB = "&H" & Mid(strLine, getIt + 3, 2)
                                    sBB = "&H" & Mid(strLine, getIt + 5, 2)
                                    'make compatible with earlier windows format
                                    Form1.ToolStripContainer1.ContentPanel.BackColor = _
                                    Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    ' The count label takes the inverse of the background colour
                                    ' so it stays readable. In the example above it becomes
                                    ' (0,127,255).
                                    Form1.lblHowMany.ForeColor = _
                                    Color.FromArgb(255 - (CInt(sRB)), 255 - (CInt(sGB)), 255 - (CInt(sBB)))
                                End If
                                If Left(strLine, getIt - 1) = "ActionPanel" Then
                                    sRB = "&H" & Mid(strLine, getIt + 1, 2)
                                    sGB = "&H" & Mid(strLine, getIt + 3, 2)
                                    sBB = "&H" & Mid(strLine, getIt + 5, 2)
                                    'make compatible with earlier windows format
                                    Form1.GroupBox5.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                End If
                                If Left(strLine, getIt - 1) = "ActionBoxes" Then
                                    sRB = "&H" & Mid(strLine, getIt + 1, 2)
                                    sGB = "&H" & Mid(strLine, getIt + 3, 2)
                                    sBB = "&H" & Mid(strLine, getIt + 5, 2)
                                    'make compatible with earlier windows format
                                    Form1.GroupBox1.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.GroupBox2.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.GroupBox3.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                End If
                                If Left(strLine, getIt - 1) = "FocusPanel" Then
                                    sRB = "&H" & Mid(strLine, getIt + 1, 2)
                                    sGB = "&H" & Mid(strLine, getIt + 3, 2)
                                    sBB = "&H" & Mid(strLine, getIt + 5, 2)
                                    'make compatible with earlier windows format
                                    Form1.GroupBox4.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                End If
                                If Left(strLine, getIt - 1) = "TabBox" Then
                                    sRB = "&H" & Mid(strLine, getIt + 1, 2)
                                    sGB = "&H" & Mid(strLine, getIt + 3, 2)
                                    sBB = "&H" & Mid(strLine, getIt + 5, 2)
                                    'make compatible with earlier windows format
                                    Form1.TabControl1.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.TabPage1.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.TabPage2.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.TabPage3.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.TabPage5.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.TabPage6.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.TabPage7.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                    Form1.TabPage8.BackColor = Color.FromArgb(CInt(sRB), CInt(sGB), CInt(sBB))
                                End If
                                iKount = iKount + 1

                            End If
                        Loop

                    End If
                Loop Until strLine Is Nothing
                objSR.Close()
            Else
                MsgBox("You don't have a colour configuration file.", _
                MsgBoxStyle.Information, "OBNEDOR Colours")

            End If

        Catch ex As Exception
            ' Error 13 is a type mismatch. CInt raises it when a pair is not valid hex, for
            ' example "ZZ". This error gets a specific message; all others show their own
            ' description.
            If Err.Number = 13 Then
                MsgBox("One of your colours is not valid. It must be between 000000 and FFFFFF. Search the Internet for 'valid hex colors'", _
                MsgBoxStyle.Information, MB)
                'zone alarm may block security program
            Else
                MsgBox(Err.Description)
            End If
            Exit Sub
        End Try

    End Sub

End Module
