' Builds HTML pages for one person or for one married couple by reading a template from the
' templates folder and replacing placeholder tokens such as aaaperson1, aaaparents1, aaanotes1,
' aaasiblings1 and aaachildrenlist with HTML fragments. It then writes the result into my_files
' under the family path and opens it with ReadInBrowser. The single person comes from Form1's ID
' text box, while the couple comes from a row of Form1's spouse grid whose cell 6 indexes
' gArrMarriage. The load handler decides whether to show a browser warning and sets up the page
' size fields. GetParents, GetChildren and RemoveDuplicates share m_arrList and m_iListRow: the
' first two append rows, and the third blanks repeated person IDs.
Imports System.IO
Partial Public Class fDialogueExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills a single-person template named by sHTM, giving each token either a fragment or a
    ''' fallback text such as "unknown" or "Parents not known".
    ''' </summary>
    Private Sub ExportHTM_style1(ByVal sHTM As String)
        Try
            Dim iID As Integer = 0
            ' The ID text is converted implicitly to an Integer, so text that is not a number
            ' throws and ends up in the message box in the Catch block.
            iID = Form1.TextBoxID.Text
            ' i is this person's row in gArrPerson; it supplies the notes (column 14), the name
            ' shown in the notes heading (column 4) and the sibling lookup.
            Dim i As Integer = GetPersonRowFromID(iID)
            ' Row 0 holds the father in column 0 and the mother in column 1; both stay 0 when the
            ' ID is not positive.
            Dim iParent(1, 1) As Integer
            If iID > 0 Then
                iParent(0, 0) = GetFatherIDFromID(iID)
                iParent(0, 1) = GetMotherIDFromID(iID)
            End If

            Dim sPath As String = gsFilePath & "templates\" & sHTM
            ' File number 1 is used for reading. LineInput drops line endings, so the template's
            ' lines are joined with nothing between them.
            FileOpen(1, sPath, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Dim sline As String = ""
            Dim sAll As String = ""
            Dim sTmp As String = ""
            Do While Not EOF(1)
                sline = LineInput(1)
                sAll = sAll & sline
            Loop
            FileClose(1)

            Dim sTitle As String = ""
            sTitle = "Person " & getTitleFromID(iID)
            ' Colons become spaces and slashes or backslashes become dashes, because the same
            ' title later forms part of the output file name.
            sTitle = Replace(Replace(Replace(sTitle, ":", " "), "/", "-"), "\", "-")
            ' Replace changes every occurrence, so each place the template holds "Document Title"
            ' receives the title.
            sAll = Replace(sAll, "Document Title", sTitle)

            If iID > 0 Then
                sTmp = getPersonFromID(iID, True, False, False, 40, True, 1, True)
                ' Len used as a condition is True for any non-empty text.
                If Len(sTmp) Then
                    sAll = Replace(sAll, "aaaperson1", sTmp)
                Else
                    sAll = Replace(sAll, "aaaperson1", "unknown")
                End If
                sTmp = ""

                ' Father and mother are separated by two line breaks, giving the fixed pattern
                ' that the test below compares against.
                sTmp = getPersonFromID(iParent(0, 0), True, False, False, 40, True, 1, True) & "<br><br>" & getPersonFromID(iParent(0, 1), True, False, False, 40, True, 1, True)
                ' getPersonFromID gives "&nbsp;" for no person, so this test means neither parent
                ' is known.
                If sTmp <> "&nbsp;<br><br>&nbsp;" Then
                    sAll = Replace(sAll, "aaaparents1", "<span class='subheading'>Parents</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaaparents1", "Parents not known")
                End If
                sTmp = ""

                ' Line breaks in the notes become <br> so they still show in the page.
                sTmp = gArrPerson(14, i)
                If Len(sTmp) Then
                    sTmp = Replace(sTmp, vbCrLf, "<br>")
                    sAll = Replace(sAll, "aaanotes1", "<span class='subheading'>Notes about " & gArrPerson(4, i) & "</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaanotes1", "&nbsp;")
                End If
                sTmp = ""
            End If

            ' Siblings are looked up from row i even when the ID is not positive, so the
            ' aaasiblings1 token is always replaced.
            sTmp = GetSiblingsForOutput(i)
            If sTmp <> "" Then
                sAll = Replace(sAll, "aaasiblings1", "<span class='subheading'>Siblings <small>(all)</small></span><br>" & sTmp)
            Else
                sAll = Replace(sAll, "aaasiblings1", "Siblings not known")
            End If
            sTmp = ""

            ' The sex box decides which argument slot receives the ID, with -1 in the other slot.
            ' For example, ID 12 with "M" calls GetChildrenForOutput(12, -1), and any other value,
            ' blank included, calls GetChildrenForOutput(-1, 12).
            If Form1.ComboBoxSex.Text = "M" Then
                sTmp = GetChildrenForOutput(iID, -1)
                If sTmp <> "" Then
                    sAll = Replace(sAll, "aaachildrenlist", "<span class='subheading'>Children</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaachildrenlist", "Children not known")
                End If
            Else
                sTmp = GetChildrenForOutput(-1, iID)
                If sTmp <> "" Then
                    sAll = Replace(sAll, "aaachildrenlist", "<span class='subheading'>Children</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaachildrenlist", "Children not known")
                End If
            End If
            sTmp = ""

            ' Every backslash in the finished page becomes a forward slash, including any inside
            ' inserted notes or names.
            sAll = Replace(sAll, "\", "/")

            ' Besides the earlier cleanup, each character that Path.GetInvalidFileNameChars lists
            ' is swapped for a dash. For example, "A?B" becomes "A-B".
            sTitle = Replace(Replace(Replace(sTitle, ":", " "), "/", "-"), "\", "-")
            For Each c As Char In Path.GetInvalidFileNameChars()
                sTitle = sTitle.Replace(c, "-"c)
            Next
            ' The file name is the title, a space and the template name, e.g. "<title> view1.htm".
            Dim sFile As String = gsFamilyPath & "my_files\" & sTitle & " " & sHTM
            ' False means overwrite, so exporting the same person again replaces the earlier page.
            Using MyWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sFile, False)
                MyWriter.WriteLine(sAll)
                MyWriter.Close()
            End Using

            ReadInBrowser(sFile)

        Catch ex As Exception
            ' Any failure, such as a missing template or a bad ID, ends here; if it happens before
            ' the writer opens, no page is written.
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Fills a couple template from one marriage, with the ...1 tokens taken from the first partner
    ''' and the ...2 tokens from the second.
    ''' </summary>
    Private Sub ExportHTM_style2(ByVal sHTM As String)
        Try
            Dim iMarriageRow As Integer
            Dim iIndex As Integer
            ' The spouse grid's row count picks the path: no rows shows a message and exits, one
            ' row uses the current cell's row, and more rows asks the user.
            Dim iRows As Integer = Form1.DataGridViewSpouse.Rows.Count
            If iRows > 0 Then
                If iRows > 1 Then
                    ' A result of -1 ends without a message. For example, with 3 rows an answer of
                    ' 2 becomes index 1, which is the second grid row.
                    iIndex = GetInteger(InputBox("Please select a row between 1 and " & iRows, "Please select which marriage for this view"))
                    If iIndex = -1 Then Exit Sub
                    If iIndex < 1 Or iIndex > iRows Then
                        MsgBox("Please choose a number between 1 and " & iRows, , "OBNEDOR")
                        Exit Sub
                    End If
                    iIndex -= 1
                    ' Cell 6 of the chosen grid row holds the column index of this marriage in
                    ' gArrMarriage.
                    iMarriageRow = GetInteger(Form1.DataGridViewSpouse.Rows(iIndex).Cells(6).Value)
                Else
                    ' With a single row, the row of the grid's current cell is used; if there is
                    ' no current cell, this throws and the Catch block reports it.
                    iMarriageRow = GetInteger(Form1.DataGridViewSpouse.Rows(Form1.DataGridViewSpouse.CurrentCell.RowIndex).Cells(6).Value)
                End If
            Else
                If sHTM = "View1" Then
                    MsgBox("This layout is um view 1", MsgBoxStyle.Information, "OBNEDOR")
                Else
                    MsgBox("This person is not married. Please use a different template.", MsgBoxStyle.Information, "OBNEDOR")
                End If
                Exit Sub
            End If

            ' Columns 1 and 2 of the marriage hold the two partners' IDs, which are turned into
            ' gArrPerson rows; column 0 of those rows then gives back the IDs p1 and p2.
            Dim iPerson1 As Integer = GetPersonRowFromID(gArrMarriage(1, iMarriageRow))
            Dim iPerson2 As Integer = GetPersonRowFromID(gArrMarriage(2, iMarriageRow))

            Dim p1 As Integer = CInt(gArrPerson(0, iPerson1))
            Dim p2 As Integer = CInt(gArrPerson(0, iPerson2))

            ' Row 0 holds p1's father and mother, and row 1 holds p2's.
            Dim iParent(1, 1) As Integer
            If p1 > 0 Then
                iParent(0, 0) = GetFatherIDFromID(p1)
                iParent(0, 1) = GetMotherIDFromID(p1)
            End If
            If p2 > 0 Then
                iParent(1, 0) = GetFatherIDFromID(p2)
                iParent(1, 1) = GetMotherIDFromID(p2)
            End If

            Dim sPath As String = gsFilePath & "templates\" & sHTM
            FileOpen(1, sPath, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Dim sline As String = ""
            Dim sAll As String = ""
            Dim sTmp As String = ""
            Do While Not EOF(1)
                sline = LineInput(1)
                sAll = sAll & sline
            Loop
            FileClose(1)

            Dim sTitle As String = "default=nothing"
            ' The title joins both partners' titles after the word "Family".
            sTitle = "Family " & getTitleFromID(p1) & " " & getTitleFromID(p2)
            sTitle = Replace(Replace(Replace(sTitle, ":", " "), "/", "-"), "\", "-")
            sAll = Replace(sAll, "Document Title", sTitle)

            If p1 > 0 Then
                sTmp = getPersonFromID(p1, True, False, False, 40, True, 1, True)
                If Len(sTmp) Then
                    sAll = Replace(sAll, "aaaperson1", sTmp)
                Else
                    sAll = Replace(sAll, "aaaperson1", "unknown")
                End If
                sTmp = ""

                sTmp = getPersonFromID(iParent(0, 0), True, False, False, 40, True, 1, True) & "<br><br>" & getPersonFromID(iParent(0, 1), True, False, False, 40, True, 1, True)
                If sTmp <> "&nbsp;<br><br>&nbsp;" Then
                    sAll = Replace(sAll, "aaaparents1", "<span class='subheading'>Parents</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaaparents1", "Parents not known")
                End If
                sTmp = ""

                sTmp = gArrPerson(14, iPerson1)
                ' Line breaks are converted before the length test here; the outcome is the same,
                ' since replacing them never empties non-empty text.
                sTmp = Replace(sTmp, vbCrLf, "<br>")
                If Len(sTmp) Then
                    sAll = Replace(sAll, "aaanotes1", "<span class='subheading'>Notes about " & gArrPerson(4, iPerson1) & "</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaanotes1", "&nbsp;")
                End If
                sTmp = ""
            End If

            ' When p2 is not positive, the aaaperson2, aaaparents2 and aaanotes2 tokens are left
            ' as they are in the template.
            If p2 > 0 Then
                sTmp = getPersonFromID(p2, True, False, False, 40, True, 1, True)
                If Len(sTmp) Then
                    sAll = Replace(sAll, "aaaperson2", sTmp)
                Else
                    sAll = Replace(sAll, "aaaperson2", "unknown")
                End If
                sTmp = ""

                sTmp = getPersonFromID(iParent(1, 0), True, False, False, 40, True, 1, True) & "<br><br>" & getPersonFromID(iParent(1, 1), True, False, False, 40, True, 1, True)
                If sTmp <> "&nbsp;<br><br>&nbsp;" Then
                    sAll = Replace(sAll, "aaaparents2", "<span class='subheading'>Parents</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaaparents2", "Parents not known")
                End If
                sTmp = ""

                sTmp = gArrPerson(14, iPerson2)
                sTmp = Replace(sTmp, vbCrLf, "<br>")
                If Len(sTmp) Then
                    sAll = Replace(sAll, "aaanotes2", "<span class='subheading'>Notes about " & gArrPerson(4, iPerson2) & "</span><br>" & sTmp)
                Else
                    sAll = Replace(sAll, "aaanotes2", "&nbsp;")
                End If
                sTmp = ""
            End If

            ' Siblings are filled for both partners whatever p1 and p2 are.
            sTmp = GetSiblingsForOutput(iPerson1)
            If sTmp <> "" Then
                sAll = Replace(sAll, "aaasiblings1", "<span class='subheading'>Siblings <small>(all)</small></span><br>" & sTmp)
            Else
                sAll = Replace(sAll, "aaasiblings1", "Siblings not known")
            End If
            sTmp = ""
            sTmp = GetSiblingsForOutput(iPerson2)
            If sTmp <> "" Then
                sAll = Replace(sAll, "aaasiblings2", "<span class='subheading'>Siblings <small>(all)</small></span><br>" & sTmp)
            Else
                sAll = Replace(sAll, "aaasiblings2", "Siblings not known")
            End If
            sTmp = ""

            ' Both IDs are passed together, so the list comes from GetChildrenForOutput given both
            ' partners.
            sTmp = GetChildrenForOutput(p1, p2)
            If sTmp <> "" Then
                sAll = Replace(sAll, "aaachildrenlist", "<span class='subheading'>Children</span><br>" & sTmp)
            Else
                sAll = Replace(sAll, "aaachildrenlist", "Children not known")
            End If
            sTmp = ""

            ' Example: date "1900", end "1950" and notes "N" give "Married:
            ' 1900&nbsp;&nbsp;Marriage ended: 1950<br>N". With notes only, no leading <br> is
            ' added.
            If gArrMarriage(3, iMarriageRow) <> "" Then
                sTmp = sTmp & "Married: " & gArrMarriage(3, iMarriageRow) & "&nbsp;&nbsp;"
            End If
            If gArrMarriage(4, iMarriageRow) <> "" Then
                sTmp = sTmp & "Marriage ended: " & gArrMarriage(4, iMarriageRow)
            End If
            If sTmp <> "" Then
                sTmp = sTmp & "<br>"
            End If
            ' Column 5 holds the marriage notes, which are appended after the dates. Their line
            ' breaks are converted just below, together with the rest.
            sTmp = sTmp & gArrMarriage(5, iMarriageRow)
            If sTmp <> "" Then
                sTmp = Replace(sTmp, vbCrLf, "<br>")
                sAll = Replace(sAll, "aaamarriage", "<span class='subheading'>Notes about the marriage</span><br>" & sTmp)
            Else
                sAll = Replace(sAll, "aaamarriage", "&nbsp;")
            End If
            sTmp = ""

            sAll = Replace(sAll, "\", "/")

            ' Only colons and slashes are replaced in this title; unlike the single-person page,
            ' there is no pass over the invalid file name characters.
            sTitle = Replace(Replace(Replace(sTitle, ":", " "), "/", "-"), "\", "-")
            Dim sFile As String = gsFamilyPath & "my_files\" & sTitle & " " & sHTM
            Using MyWriter As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sFile, False)
                MyWriter.WriteLine(sAll)
                MyWriter.Close()
            End Using

            ReadInBrowser(sFile)

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Each grid button passes only a template file name to ExportHTM; the remaining buttons follow
    ''' the same pattern.
    ''' </summary>
    Private Sub btn32L_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn32L.Click
        ExportHTM("grid32_left.htm")
    End Sub
    Private Sub btn32R_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn32R.Click
        ExportHTM("grid32_right.htm")
    End Sub
    Private Sub btn16L_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn16L.Click
        ExportHTM("grid16_left.htm")
    End Sub
    Private Sub btn16R_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn16R.Click
        ExportHTM("grid16_right.htm")
    End Sub
    Private Sub btn8L_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8L.Click
        ExportHTM("grid8_left.htm")
    End Sub
    Private Sub btn8R_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8R.Click
        ExportHTM("grid8_right.htm")
    End Sub
    Private Sub btn8T_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8T.Click
        ExportHTM("grid8_top.htm")
    End Sub
    Private Sub btn8B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn8B.Click
        ExportHTM("grid8_bottom.htm")
    End Sub
    Private Sub btn16T_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn16T.Click
        ExportHTM("grid16_top.htm")
    End Sub
    Private Sub btn16B_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn16B.Click
        ExportHTM("grid16_bottom.htm")
    End Sub
    ''' <summary>
    ''' ExportHTM_style2 already catches its own errors, so this outer handler only sees failures
    ''' that escape it.
    ''' </summary>
    Private Sub btnFamily_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFamily.Click
        Try
            ' load template
            ' read person1
            ' read person1's parents
            ' read person1's notes
            ' read person1's siblings
            ' read person2
            ' read person2's parents
            ' read person2's notes
            ' read person2's siblings
            ' read marriage notes
            ' merge all
            ' write to my_files
            ExportHTM_style2("view2.htm")
        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Same arrangement as the family button, using the single-person template.
    ''' </summary>
    Private Sub btnPerson_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPerson.Click
        Try
            ' load template
            ' read person
            ' read person's parents
            ' read person's notes
            ' read person's siblings
            ' merge all
            ' write to my_files
            ExportHTM_style1("view1.htm")
        Catch Ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub fDialogueExport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            btnGoPro.Text = "I want to help"
            ' The extra button gets its text but stays hidden.
            btnGoPro.Visible = False

            Dim sBrowser As String = ""
            Dim sline As String = ""
            lblWarnIE.Visible = False
            ' A browser.cnf file takes priority over asking Windows for the file association.
            If File.Exists(gsFilePath & "browser.cnf") Then
                FileOpen(1, gsFilePath & "browser.cnf", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                Do While Not EOF(1)
                    sline = LineInput(1)
                    ' A line counts when the text before its first "=" contains "Browser", and
                    ' later matches override earlier ones. For example, "Browser = x" gives "x".
                    Dim i As Integer = InStr(1, sline, "=")
                    ' i > 1 skips lines that have no "=" (i is 0) or that start with "=" (i is 1).
                    If i > 1 Then
                        If InStr(Mid(sline, 1, i - 1), "Browser") Then
                            sBrowser = Trim(Mid(sline, i + 1))
                        End If
                    End If
                Loop
                FileClose(1)
            Else
                ' Without the config file, the warning depends on the application associated with
                ' this template file.
                Dim st As String = gsFilePath & "templates\grid8_left.htm"
                If Not My.Computer.FileSystem.FileExists(st) Then
                    MsgBox("Your template file, grid8_left.htm, is missing. XY might have a problem.")
                End If
                Try
                    ' The warning shows when the associated application's path contains "xplore";
                    ' InStr compares case-sensitively under the default text comparison.
                    If InStr(FindAssociatedApplication(st), "xplore") Then
                        lblWarnIE.Visible = True
                    Else
                        lblWarnIE.Visible = False
                    End If
                Catch ex2 As DllNotFoundException
                    ' No shell32 (Mono): no file association to ask, so no warning, and the
                    ' page settings below are still read.
                End Try
            End If
            ' This check also covers the browser name read from browser.cnf; when there is no
            ' config file, sBrowser is empty and the check changes nothing.
            If InStr(sBrowser, "xplore") Then
                lblWarnIE.Visible = True
            End If

            btnPerson.Enabled = True
            btnFamily.Enabled = True
            btn8L.Focus()
            ' The A4 handler runs first and ReadSettings second, so any field that both of them
            ' set ends with the value from ReadSettings.
            btnA4_Click(Me, e)
            ReadSettings()

            ' The preview box is one fifth of the width and height boxes. For example, 210 and 297
            ' give 42 and 59, because 59.4 is rounded by CInt.
            PictureBox1.Width = CInt(CDbl(TextBoxWidth.Text) / 5)
            PictureBox1.Height = CInt(CDbl(TextBoxHeight.Text) / 5)
            ' The inch boxes mirror the millimetre values through ConvertUnits with "mmtoinch".
            TextBoxWidthInches.Text = ConvertUnits(TextBoxWidth.Text, "mmtoinch")
            TextBoxHeightInches.Text = ConvertUnits(TextBoxHeight.Text, "mmtoinch")
        Catch ex As Exception
            ' most likely to be error setting browser to default
            MsgBox("Your default browser is not available." & vbCrLf & _
                "Something is wrong but carry on and see what happens.")
        End Try
    End Sub
    ''' <summary>
    ''' Appends two rows to m_arrList, father then mother, each holding x and y in columns 0 and 1,
    ''' the parent ID in column 2 and a label in column 7; FillNameYOBYOD is called with each parent
    ''' ID. m_iListRow is raised before each ReDim, so it always points at the last row. Rows are
    ''' the second index because ReDim Preserve can only grow the last dimension.
    ''' </summary>
    Private Sub GetParents(ByVal iID As Integer, ByVal x As Integer, ByVal y As Integer, ByVal sMale As String, ByVal sFemale As String)
        Try
            Dim iParentID As Integer
            m_iListRow = m_iListRow + 1
            ReDim Preserve m_arrList(7, m_iListRow)
            iParentID = GetFatherIDFromID(iID)
            m_arrList(0, m_iListRow) = x
            m_arrList(1, m_iListRow) = y
            m_arrList(2, m_iListRow) = iParentID
            FillNameYOBYOD(iParentID)
            m_arrList(7, m_iListRow) = sMale

            m_iListRow = m_iListRow + 1
            ReDim Preserve m_arrList(7, m_iListRow)
            iParentID = GetMotherIDFromID(iID)
            m_arrList(0, m_iListRow) = x
            m_arrList(1, m_iListRow) = y
            m_arrList(2, m_iListRow) = iParentID
            FillNameYOBYOD(iParentID)
            m_arrList(7, m_iListRow) = sFemale
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Scans gArrPerson from row 1 and appends a row for each person whose column 10 or 11 equals
    ''' iID, choosing the label from column 6: "M" gives sMale, "F" gives sFemale and anything else
    ''' gives sNeuter. For example, with iID 7, a row whose column 10 is "7" is added. An iID that
    ''' is not positive adds nothing.
    ''' </summary>
    Private Sub GetChildren(ByVal iID As Integer, ByVal x As Integer, ByVal y As Integer, ByVal sMale As String, ByVal sFemale As String, ByVal sNeuter As String)
        Dim i As Integer
        Try
            For i = 1 To gArrPerson.GetUpperBound(1)
                If iID > 0 Then
                    ' Val turns the stored text into a number before comparing, so a blank parent
                    ' field reads as 0.
                    If Val(gArrPerson(10, i)) = iID Or Val(gArrPerson(11, i)) = iID Then
                        m_iListRow = m_iListRow + 1
                        ReDim Preserve m_arrList(7, m_iListRow)
                        m_arrList(0, m_iListRow) = x
                        m_arrList(1, m_iListRow) = y
                        m_arrList(2, m_iListRow) = gArrPerson(0, i)
                        FillNameYOBYOD(gArrPerson(0, i))
                        If gArrPerson(6, i) = "M" Then
                            m_arrList(7, m_iListRow) = sMale
                        ElseIf gArrPerson(6, i) = "F" Then
                            m_arrList(7, m_iListRow) = sFemale
                        Else
                            m_arrList(7, m_iListRow) = sNeuter
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps the first row for each person ID in column 2 and sets the ID of every later repeat to
    ''' "0"; no rows are removed, so the count and positions stay the same. For example, IDs 5, 9, 5
    ''' become 5, 9, 0. Every row is compared with each row after it.
    ''' </summary>
    Private Sub RemoveDuplicates()
        Dim i As Integer
        Dim j As Integer
        Dim iPerson As Integer

        For i = 0 To m_arrList.GetUpperBound(1)
            iPerson = CInt(m_arrList(2, i))
            For j = i + 1 To m_arrList.GetUpperBound(1)
                ' The column may hold text or numbers; under implicit conversion, the comparison
                ' with the Integer is numeric.
                If m_arrList(2, j) = iPerson Then
                    m_arrList(2, j) = CStr(0)
                End If
            Next j
        Next i
    End Sub

End Class
