''' <summary>
''' Shows one person from the main family data as a small ancestor chart: the person, up to six
''' spouses, a grid of children, two parents and four grandparents, each in its own label. For each
''' box it shows the matching person from the alternative family data in a second label with a
''' colour for the match: light green when the UUID (column 16) and the text agree, dark orange for
''' a UUID-only match, orange-red when the focal person has no UUID match. SeeAscendants drives
''' everything and calls the formatting, spouse, layout and picture helpers. Every click handler
''' stores the chosen row in giFocalRow and then calls SeeAscendants again, so that global always
''' names the row on screen.
''' </summary>
Public Class fAscendantsAltFamily
    ''' <summary>
    ''' Keeps the picture that is on screen so the next ShowAscendantImage call can dispose it
    ''' before it loads another.
    ''' </summary>
    Dim MyImage As Bitmap
    ''' <summary>
    ''' Created once when the form loads. PositionTheChildren reads only its DpiY, to scale the
    ''' children list for the screen resolution.
    ''' </summary>
    Dim dpi As System.Drawing.Graphics

    ''' <summary>
    ''' Loads a picture from the family's "links" folder into PictureBox1, or clears the box when
    ''' the file is missing. Callers test PictureBox1.Image for Nothing to decide whether to try the
    ''' next file extension.
    ''' </summary>
    Private Sub ShowAscendantImage(ByVal fileToDisplay As String)

        'Displays a picture if one exists
        Dim folderToDraw As String

        ' The previous picture is released before the next one loads.
        If MyImage IsNot Nothing Then MyImage.Dispose() 'To help with recovering cases with large pictures and slower PCs?

        ' gsFamilyPath is joined without a separator, so it must already end in a backslash for
        ' the path to resolve inside the family folder.
        folderToDraw = gsFamilyPath & "links\"

        If My.Computer.FileSystem.FileExists(folderToDraw & fileToDisplay) Then
            PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
            ' The file is opened as a stream and closed by Using as soon as the bitmap is built,
            ' so the file is not held open while the picture is shown.
            Using stream As System.IO.Stream = System.IO.File.OpenRead(folderToDraw & fileToDisplay)
                MyImage = Drawing.Image.FromStream(stream)
            End Using
            PictureBox1.Image = MyImage
        Else
            ' Setting Nothing here is what lets SeeAscendants fall through to its .gif and .jpeg
            ' attempts.
            PictureBox1.Image = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Builds a display line from the two name columns, 4 then 2, joined by a space, then optional
    ''' " b:" and " d:" years taken through GetYear from columns 7 and 9. An empty date column adds
    ''' nothing. On any error it shows a message box and returns an empty string.
    ''' </summary>
    Private Function getPerson(ByVal iRow As Integer, Optional ByVal bWrap As Boolean = True) As String
        Dim strTemp As String = ""
        getPerson = ""
        Try


            strTemp = gArrPerson(4, iRow) & " " & gArrPerson(2, iRow)
            If bWrap Then
                ' With wrapping on, a name longer than 28 characters gets a line break before the
                ' dates. A 30-character name therefore shows its years on a second line, and a
                ' 28-character name stays on one line.
                If Len(strTemp) > 28 Then strTemp = strTemp & vbCrLf
            End If
            ' Only a non-empty date column produces its marker, so a person with only a death date
            ' gets just " d:" plus the year.
            If Len(gArrPerson(7, iRow)) <> 0 Then
                strTemp = strTemp & " b:" & GetYear(gArrPerson(7, iRow))
            End If
            If Len(gArrPerson(9, iRow)) <> 0 Then
                strTemp = strTemp & " d:" & GetYear(gArrPerson(9, iRow))
            End If
            getPerson = strTemp
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Formats a person from gArrPersonAltFamily in the same column layout as getPerson, but never
    ''' wraps. Callers therefore compare it only with getPerson(..., False) output, otherwise the
    ''' text comparison could never succeed for long names.
    ''' </summary>
    Private Function getPersonAltFamily(ByVal iRow As Integer) As String
        Dim strTemp As String = ""
        getPersonAltFamily = ""
        Try
            strTemp = gArrPersonAltFamily(4, iRow) & " " & gArrPersonAltFamily(2, iRow)

            If Len(gArrPersonAltFamily(7, iRow)) <> 0 Then
                strTemp = strTemp & " b:" & GetYear(gArrPersonAltFamily(7, iRow))
            End If
            If Len(gArrPersonAltFamily(9, iRow)) <> 0 Then
                strTemp = strTemp & " d:" & GetYear(gArrPersonAltFamily(9, iRow))
            End If
            getPersonAltFamily = strTemp
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Returns "M" or "F" as stored in column 6 and maps every other value to "U". If reading the
    ''' array throws, the message box shows and the initial empty string is returned.
    ''' </summary>
    Private Function getSex(ByVal iRow As Integer) As String
        Dim strTemp As String = ""
        Try
            strTemp = gArrPerson(6, iRow)
            Select Case strTemp
                Case "M", "F" 'Is it one of these?
                Case Else
                    strTemp = "U"
            End Select
            getSex = strTemp
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
        Return strTemp
    End Function

    ''' <summary>
    ''' Fills up to six spouse labels for the person at iRow by scanning gArrMarriage in both
    ''' directions. Each filled label keeps the spouse's gArrPerson row in Tag for its click
    ''' handler. A Tag of 0 marks an empty slot, which the handlers ignore.
    ''' </summary>
    Private Sub GetSpouseAscendantView(ByVal iRow As Integer)
        Dim iRowSpouse As Integer
        Dim iPersonID As Integer

        Dim cSex As Color

        ' An out-of-range row returns before the reset below, so the spouse labels keep whatever
        ' the previous person left in them.
        If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub

        'gather iPersonID, and iRowSpouse
        iPersonID = GetInteger(gArrPerson(0, iRow))
        ' All six slots are cleared first, so a person with fewer spouses than the previous one
        ' shows no leftover names.
        Lab20spouse.Text = ""           'None yet
        Lab20spouse.Tag = 0
        Lab20spouse.BackColor = Color.White
        Lab21spouse.Text = ""           'None yet
        Lab21spouse.Tag = 0
        Lab21spouse.BackColor = Color.White
        Lab22spouse.Text = ""           'None yet
        Lab22spouse.Tag = 0
        Lab22spouse.BackColor = Color.White
        Lab23spouse.Text = ""           'None yet
        Lab23spouse.Tag = 0
        Lab23spouse.BackColor = Color.White
        Lab24spouse.Text = ""           'None yet
        Lab24spouse.Tag = 0
        Lab24spouse.BackColor = Color.White
        Lab25spouse.Text = ""           'None yet
        Lab25spouse.Tag = 0
        Lab25spouse.BackColor = Color.White
        lblSpouseLabel.Visible = False
        PanelLinkSpouse.Visible = False
        Dim iSpouseCount As Integer = 0
        ' The person may be stored in either marriage column. When m is the column holding the
        ' person, mm is the other column, which holds the spouse: m = 1 gives mm = 2, and m = 2
        ' gives mm = 1.
        For m = 1 To 2
            Dim mm As Integer
            If m = 1 Then mm = 2 Else mm = 1
            ' Row 0 of gArrMarriage is skipped. Every matching row counts as a separate spouse
            ' entry, so a repeated marriage record shows the same spouse twice.
            For i = 1 To gArrMarriage.GetUpperBound(1)
                If Val(gArrMarriage(m, i)) = iPersonID Then 'Multiple
                    iRowSpouse = GetPersonRowFromID(gArrMarriage(mm, i))
                    ' A spouse ID that GetPersonRowFromID cannot resolve (result 0 or less) is
                    ' skipped and not counted.
                    If iRowSpouse > 0 Then
                        iSpouseCount += 1
                        lblSpouseLabel.Visible = True
                        PanelLinkSpouse.Visible = True
                        ' The heading becomes plural from the second spouse found.
                        Select Case iSpouseCount
                            Case 1
                                lblSpouseLabel.Text = "Spouse"
                            Case Else
                                lblSpouseLabel.Text = "Spouses"
                        End Select

                        ' getSex always returns one of these three codes, so cSex is set before it
                        ' is used.
                        Select Case getSex(iRowSpouse)
                            Case "M"
                                cSex = Drawing.Color.LightBlue
                            Case "F"
                                cSex = Drawing.Color.LightPink
                            Case "U"
                                cSex = Drawing.Color.LightGray
                        End Select

                        ' Only the first six spouses get a label. A seventh raises iSpouseCount
                        ' but matches no Case, so it is not shown.
                        Select Case iSpouseCount
                            Case 1
                                Lab20spouse.Text = getPerson(iRowSpouse)
                                Lab20spouse.Tag = iRowSpouse
                                Lab20spouse.BackColor = cSex
                            Case 2
                                Lab21spouse.Text = getPerson(iRowSpouse)
                                Lab21spouse.Tag = iRowSpouse
                                Lab21spouse.BackColor = cSex
                            Case 3
                                Lab22spouse.Text = getPerson(iRowSpouse)
                                Lab22spouse.Tag = iRowSpouse
                                Lab22spouse.BackColor = cSex
                            Case 4
                                Lab23spouse.Text = getPerson(iRowSpouse)
                                Lab23spouse.Tag = iRowSpouse
                                Lab23spouse.BackColor = cSex
                            Case 5
                                Lab24spouse.Text = getPerson(iRowSpouse)
                                Lab24spouse.Tag = iRowSpouse
                                Lab24spouse.BackColor = cSex
                            Case 6
                                Lab25spouse.Text = getPerson(iRowSpouse)
                                Lab25spouse.Tag = iRowSpouse
                                Lab25spouse.BackColor = cSex
                        End Select
                    End If
                End If
            Next i
        Next m

    End Sub

    ''' <summary>
    ''' Sizes the children grid at 22 pixels per row plus 2, scales that by the screen's vertical
    ''' DPI and centres the grid on the focal box Lab20. Very long lists are capped and pinned near
    ''' the top of the form.
    ''' </summary>
    Private Sub PositionTheChildren()

        Dim iBoxHeight As Integer = 0
        Dim iTopPosition As Integer = 0
        Dim iMiddle As Integer = 0

        iMiddle = CInt(Lab20.Top + Lab20.Height / 2)
        ' Rows.Count must not include the blank new-row line. SeeAscendants turns
        ' AllowUserToAddRows off before it calls this method, which makes sure of that.
        iBoxHeight = DataGridViewChildren.Rows.Count * 22 + 2
        ' The design size assumes 96 DPI. For example, 5 rows give 5 * 22 + 2 = 112 pixels, which
        ' becomes 112 * 144 / 96 = 168 pixels at 144 DPI.
        iBoxHeight = CInt(iBoxHeight * dpi.DpiY / 96.0!)
        ' The cap is applied after scaling, so 640 is in actual screen pixels, and the grid
        ' scrolls beyond it.
        If iBoxHeight > 640 Then
            iBoxHeight = 640
            iTopPosition = 25
        Else
            ' Centring example: with Lab20.Top 300 and Height 40 the middle is 320, so a 112-pixel
            ' box gets Top = 320 - 56 - 1 = 263.
            iTopPosition = CInt(iMiddle - iBoxHeight / 2 - 1)
        End If

        DataGridViewChildren.Height = iBoxHeight
        DataGridViewChildren.Top = iTopPosition

    End Sub

    ''' <summary>
    ''' Redraws the whole chart for gArrPerson row iRow. The steps run in order: focal person and
    ''' alt match, notes, spouses, children grid, parents, grandparents, and last the picture. Each
    ''' alt-family label is found by walking gArrPersonAltFamily's own parent columns from the focal
    ''' person's UUID match. The UUID comparison then checks whether the two trees agree at that
    ''' position. Any exception stops the redraw partway and shows a message.
    ''' </summary>
    Private Sub SeeAscendants(ByVal iRow As Integer)

        Try
            Dim iPersonID As Integer = 0
            Dim iRowPrimary As Integer = 0
            Dim strTempPerson As String = ""
            Dim strTempPersonAltFamily As String = ""
            Dim bAltFamilyFound As Boolean = False
            Dim iRowPrimaryAltFamily As Integer
            Dim iRowPersonAltFamily As Integer
            Dim iPersons As Integer
            Dim iRowPersons(0) As Integer
            Dim iChildrenCount As Integer

            Dim bAltFamilyPersonUUIDfound As Boolean = False

            'Add in alt family match logic and display of the person.
            Lab20.Text = getPerson(iRow, False)
            Lab20.Tag = iRow
            ' The focal person is paired with the alternative data only through its column 16
            ' UUID. If no row is found, every child and ancestor comparison below is skipped.
            iRowPersonAltFamily = GetAltFamilyPersonRowFromUUID(gArrPerson(16, iRow))
            If iRowPersonAltFamily > 0 Then
                bAltFamilyFound = True
                strTempPersonAltFamily = getPersonAltFamily(iRowPersonAltFamily)
                Lab20a.Text = strTempPersonAltFamily
                Lab20a.Visible = True
                ' Lab20 is built without wrapping, so it has the same format as
                ' getPersonAltFamily. Equal text here means both name and years agree.
                If Lab20.Text = Lab20a.Text Then
                    Lab20a.Text &= " [Matched UUID and Text]"
                    Lab20a.BackColor = Color.LightGreen
                Else
                    Lab20a.Text &= " [Matched UUID only]"
                    Lab20a.BackColor = Color.DarkOrange
                End If
            Else
                ' Tag is reset so nothing stale from a previous person remains attached to the
                ' label.
                Lab20a.Text = "No UUID match"
                Lab20a.Visible = True
                Lab20a.BackColor = Color.OrangeRed
                Lab20a.Tag = 0
                bAltFamilyFound = False
            End If


            ' Any sex value other than "M" or "F", including an empty one, gets grey.
            Select Case gArrPerson(6, iRow)
                Case "M"
                    Lab20.BackColor = Color.LightBlue
                Case "F"
                    Lab20.BackColor = Color.LightPink
                Case Else
                    Lab20.BackColor = Color.LightGray
            End Select
            Label1.BackColor = Color.Yellow

            ' Notes longer than 255 characters are cut to their first 255 and marked with "MORE
            ' >>>". Lab20Notes_Click shows the full text.
            If Len(gArrPerson(14, iRow)) > 255 Then
                Lab20Notes.Text = Microsoft.VisualBasic.Left(gArrPerson(14, iRow), 255) & "..." & vbCrLf & "                MORE >>>"
            Else
                Lab20Notes.Text = gArrPerson(14, iRow)
            End If

            ' Spouses are filled before the children so that a failure later in this method still
            ' leaves the spouse panel current.
            GetSpouseAscendantView(iRow)


            'Find the children rows and capture the array 

            iPersonID = gArrPerson(0, iRow)
            ' Collects the gArrPerson rows whose parent column 10 or 11 equals the focal ID,
            ' compared as strings. The array always keeps one unused last slot: 3 children leave 4
            ' elements with the children in positions 0 to 2.
            ReDim iRowPersons(0)
            For i = 1 To gArrPerson.GetUpperBound(1)
                ' Row 0 is never checked as a child, matching the row-0 skip used in the other
                ' scans.
                If gArrPerson(10, i) = CStr(iPersonID) Or gArrPerson(11, i) = CStr(iPersonID) Then  'Found a parent
                    iRowPersons(iChildrenCount) = i
                    iChildrenCount += 1
                    ' The array grows by one slot for each child found, which keeps the
                    ' one-spare-slot rule that the grid loop relies on.
                    ReDim Preserve iRowPersons(iChildrenCount)
                End If
            Next

            ' The window title names both family files and the person. With children the name
            ' parts are separated by " | ", and without children by a space.
            If iChildrenCount > 0 Then
                Text = gsFamilyName & " comparing " & gsFamilyNameAltFamily & " | " & gArrPerson(4, iRow) & " | " & gArrPerson(2, iRow) & " - Children and Ancestors"
            Else
                Text = gsFamilyName & " comparing " & gsFamilyNameAltFamily & " | " & gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " - Ancestors"
            End If


            'Define the children list if any
            DataGridViewChildren.Rows.Clear()
            ' The upper bound minus one is the last filled slot. With no children this is -1, so
            ' the loop does not run and the grid stays empty.
            iPersons = iRowPersons.GetUpperBound(0) - 1
            For i = 0 To iPersons
                DataGridViewChildren.Rows.Add(1)
                ' Column 0 holds the list position and column 1 holds the gArrPerson row that
                ' DataGridViewChildren_CellClick navigates to.
                DataGridViewChildren.Rows(i).Cells(0).Value = i
                DataGridViewChildren.Rows(i).Cells(1).Value = iRowPersons(i)
                strTempPerson = getPerson(iRowPersons(i))
                Dim strNameAddendum As String = ""
                ' The tag is chosen by three tests in rising order of strictness, and each later
                ' test overwrites the one before. So a child whose full name matches shows
                ' "[Matched UUID and NAME]" even though the weaker tests also passed.
                If bAltFamilyFound Then
                    Dim strChildUUID = gArrPerson(16, iRowPersons(i))
                    Dim strAltFamilyName = GetAltFamilyPersonFromUUID(strChildUUID)
                    If GetAltFamilyPersonRowFromUUID(strChildUUID) > 0 Then
                        strNameAddendum = "[Matched UUID only]"
                    End If
                    Dim strNameOfRowToAdd = gArrPerson(4, iRowPersons(i)) & " " & gArrPerson(2, iRowPersons(i))
                    ' The partial test compares only the first three and last three characters of
                    ' the two names. Two names that share a prefix and a suffix but differ in the
                    ' middle still pass.
                    If Microsoft.VisualBasic.Left(strAltFamilyName, 3) & Microsoft.VisualBasic.Right(strAltFamilyName, 3) = Microsoft.VisualBasic.Left(strNameOfRowToAdd, 3) & Microsoft.VisualBasic.Right(strNameOfRowToAdd, 3) Then
                        strNameAddendum = "[Matched UUID and partial name]"
                    End If
                    ' The full test compares the plain "given surname" string against the
                    ' alt-family name returned by the UUID lookup. Years play no part in this
                    ' test.
                    If strAltFamilyName = gArrPerson(4, iRowPersons(i)) & " " & gArrPerson(2, iRowPersons(i)) Then
                        strNameAddendum = "[Matched UUID and NAME]"
                    End If

                End If
                strTempPerson &= " " & strNameAddendum

                ' The child text is built with wrapping on, so any line break from a long name is
                ' turned into " - " to keep each grid row on a single line.
                strTempPerson = Replace(strTempPerson, vbCrLf, " - ")
                DataGridViewChildren.Rows(i).Cells(2).Value = strTempPerson
                Select Case gArrPerson(6, iRowPersons(i))
                    Case "M"
                        DataGridViewChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightBlue
                    Case "F"
                        DataGridViewChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightPink
                    Case "U"
                        DataGridViewChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightGray
                End Select
            Next
            ' Turning this off before PositionTheChildren runs keeps the blank new-row line out of
            ' the height calculation.
            DataGridViewChildren.AllowUserToAddRows = False
            DataGridViewChildren.AllowUserToDeleteRows = False

            If DataGridViewChildren.Rows.Count > 0 Then
                DataGridViewChildren.DefaultCellStyle.SelectionForeColor = Color.Black
                ' The selection colours are copied from the first row so that the first row looks
                ' the same when selected. Other rows show that same colour when selected.
                DataGridViewChildren.DefaultCellStyle.SelectionBackColor = DataGridViewChildren.Rows(0).DefaultCellStyle.BackColor
            End If

            'Position the children box for the best centering looking display
            PositionTheChildren()


            ' First parent, from column 10. Its row is kept in Lab31.Tag and the alt parent row in
            ' Lab31a.Tag, because the grandparent lookups further down read both Tags.
            iRowPrimary = GetPersonRowFromID(gArrPerson(10, iRow))
            If iRowPrimary > 0 Then
                Lab31.Text = getPerson(iRowPrimary, False)
                Lab31.Tag = iRowPrimary
                'Capture any similar data in gArrPersonAltFamily
                Lab31a.BackColor = Color.LightGray
                Lab31a.Visible = False
                Lab31a.Tag = 0
                bAltFamilyPersonUUIDfound = False
                If bAltFamilyFound Then
                    ' The alt parent comes from the alt family's own parent column, not from a
                    ' UUID search. The UUID test below then checks whether both trees point to the
                    ' same person.
                    iRowPrimaryAltFamily = GetPersonRowFromIDAltFamily(gArrPersonAltFamily(10, iRowPersonAltFamily))
                    If iRowPrimaryAltFamily > 0 Then
                        Lab31a.Text = getPersonAltFamily(iRowPrimaryAltFamily)
                        Lab31a.Visible = True
                        Lab31a.Tag = iRowPrimaryAltFamily
                        ' Both UUIDs are plain strings from column 16, so they are compared with
                        ' simple string equality.
                        If gArrPerson(16, iRowPrimary) = gArrPersonAltFamily(16, iRowPrimaryAltFamily) Then bAltFamilyPersonUUIDfound = True
                        ' The four outcomes are: UUID and text (green), text only (grey, tag
                        ' added), UUID only (orange), and neither (grey, no tag).
                        If Lab31.Text = Lab31a.Text Then
                            If bAltFamilyPersonUUIDfound = True Then
                                Lab31a.Text &= " [Matched UUID and Text]"
                                Lab31a.BackColor = Color.LightGreen
                            Else
                                Lab31a.Text &= " [Matched Text only]"
                            End If
                        Else
                            If bAltFamilyPersonUUIDfound Then
                                Lab31a.Text &= " [Matched UUID only]"
                                Lab31a.BackColor = Color.DarkOrange
                            End If
                        End If
                    End If
                End If
            Else
                Lab31.Text = ""
                Lab31.Tag = 0
                Lab31a.Visible = False
                Lab31a.Tag = 0
            End If

            ' Second parent, from column 11. It is handled the same way and stored in Lab32 and
            ' Lab32a for the next two grandparents.
            iRowPrimary = GetPersonRowFromID(gArrPerson(11, iRow))
            If iRowPrimary > 0 Then
                Lab32.Text = getPerson(iRowPrimary, False)
                Lab32.Tag = iRowPrimary

                'Capture any similar data in gArrPersonAltFamily
                Lab32a.BackColor = Color.LightGray
                Lab32a.Visible = False
                Lab32a.Tag = 0
                bAltFamilyPersonUUIDfound = False
                If bAltFamilyFound Then
                    iRowPrimaryAltFamily = GetPersonRowFromIDAltFamily(gArrPersonAltFamily(11, iRowPersonAltFamily))
                    'Also determine if the uuid matches to get the correct data match displayed
                    If iRowPrimaryAltFamily > 0 Then
                        Lab32a.Text = getPersonAltFamily(iRowPrimaryAltFamily)
                        Lab32a.Visible = True
                        Lab32a.Tag = iRowPrimaryAltFamily
                        If gArrPerson(16, iRowPrimary) = gArrPersonAltFamily(16, iRowPrimaryAltFamily) Then bAltFamilyPersonUUIDfound = True
                        If Lab32.Text = Lab32a.Text Then
                            If bAltFamilyPersonUUIDfound = True Then
                                Lab32a.Text &= " [Matched UUID and Text]"
                                Lab32a.BackColor = Color.LightGreen
                            Else
                                Lab32a.Text &= " [Matched Text only]"
                            End If
                        Else
                            If bAltFamilyPersonUUIDfound Then
                                Lab32a.Text &= " [Matched UUID only]"
                                Lab32a.BackColor = Color.DarkOrange
                            End If
                        End If
                    End If
                End If
            Else
                Lab32.Text = ""
                Lab32.Tag = 0
                Lab32a.Visible = False
                Lab32a.Tag = 0
            End If

            ' The grandparents read Lab31.Tag, Lab31a.Tag, Lab32.Tag and Lab32a.Tag set above, so
            ' the two parent blocks must run first. When a parent box is empty its Tag is 0, and
            ' row 0 is used for the lookup.
            iRowPrimary = GetPersonRowFromID(gArrPerson(10, CInt(Lab31.Tag)))
            If iRowPrimary > 0 Then
                Lab41.Text = getPerson(iRowPrimary, False)
                Lab41.Tag = iRowPrimary
                Lab41a.BackColor = Color.LightGray
                Lab41a.Visible = False
                Lab41a.Tag = 0
                bAltFamilyPersonUUIDfound = False
                If bAltFamilyFound Then
                    ' The alt grandparent is found from the alt parent's row saved in Lab31a.Tag,
                    ' so it follows the alt family's own chain of parent links.
                    iRowPrimaryAltFamily = GetPersonRowFromIDAltFamily(gArrPersonAltFamily(10, CInt(Lab31a.Tag)))
                    If iRowPrimaryAltFamily > 0 Then
                        Lab41a.Text = getPersonAltFamily(iRowPrimaryAltFamily)
                        Lab41a.Visible = True
                        If gArrPerson(16, iRowPrimary) = gArrPersonAltFamily(16, iRowPrimaryAltFamily) Then bAltFamilyPersonUUIDfound = True
                        If Lab41.Text = Lab41a.Text Then
                            If bAltFamilyPersonUUIDfound = True Then
                                Lab41a.Text &= " [Matched UUID and Text]"
                                Lab41a.BackColor = Color.LightGreen
                            Else
                                Lab41a.Text &= " [Matched Text only]"
                            End If
                        Else
                            If bAltFamilyPersonUUIDfound Then
                                Lab41a.Text &= " [Matched UUID only]"
                                Lab41a.BackColor = Color.DarkOrange
                            End If
                        End If
                    End If
                End If
            Else
                Lab41.Text = ""
                Lab41.Tag = 0
                Lab41a.Visible = False
                Lab41a.Tag = 0
            End If

            iRowPrimary = GetPersonRowFromID(gArrPerson(11, CInt(Lab31.Tag)))
            If iRowPrimary > 0 Then
                Lab42.Text = getPerson(iRowPrimary, False)
                Lab42.Tag = iRowPrimary
                Lab42a.BackColor = Color.LightGray
                Lab42a.Visible = False
                Lab42a.Tag = 0
                bAltFamilyPersonUUIDfound = False
                If bAltFamilyFound Then
                    iRowPrimaryAltFamily = GetPersonRowFromIDAltFamily(gArrPersonAltFamily(11, CInt(Lab31a.Tag)))
                    If iRowPrimaryAltFamily > 0 Then
                        Lab42a.Text = getPersonAltFamily(iRowPrimaryAltFamily)
                        Lab42a.Visible = True
                        If gArrPerson(16, iRowPrimary) = gArrPersonAltFamily(16, iRowPrimaryAltFamily) Then bAltFamilyPersonUUIDfound = True
                        If Lab42.Text = Lab42a.Text Then
                            If bAltFamilyPersonUUIDfound = True Then
                                Lab42a.Text &= " [Matched UUID and Text]"
                                Lab42a.BackColor = Color.LightGreen
                            Else
                                Lab42a.Text &= " [Matched Text only]"
                            End If
                        Else
                            If bAltFamilyPersonUUIDfound Then
                                Lab42a.Text &= " [Matched UUID only]"
                                Lab42a.BackColor = Color.DarkOrange
                            End If
                        End If
                    End If
                End If
            Else
                Lab42.Text = ""
                Lab42.Tag = 0
                Lab42a.Visible = False
                Lab42a.Tag = 0
            End If

            iRowPrimary = GetPersonRowFromID(gArrPerson(10, CInt(Lab32.Tag)))
            If iRowPrimary > 0 Then
                Lab43.Text = getPerson(iRowPrimary, False)
                Lab43.Tag = iRowPrimary
                Lab43a.BackColor = Color.LightGray
                Lab43a.Visible = False
                Lab43a.Tag = 0
                bAltFamilyPersonUUIDfound = False
                If bAltFamilyFound Then
                    iRowPrimaryAltFamily = GetPersonRowFromIDAltFamily(gArrPersonAltFamily(10, CInt(Lab32a.Tag)))
                    If iRowPrimaryAltFamily > 0 Then
                        Lab43a.Text = getPersonAltFamily(iRowPrimaryAltFamily)
                        Lab43a.Visible = True
                        If gArrPerson(16, iRowPrimary) = gArrPersonAltFamily(16, iRowPrimaryAltFamily) Then bAltFamilyPersonUUIDfound = True
                        If Lab43.Text = Lab43a.Text Then
                            If bAltFamilyPersonUUIDfound = True Then
                                Lab43a.Text &= " [Matched UUID and Text]"
                                Lab43a.BackColor = Color.LightGreen
                            Else
                                Lab43a.Text &= " [Matched Text only]"
                            End If
                        Else
                            If bAltFamilyPersonUUIDfound Then
                                Lab43a.Text &= " [Matched UUID only]"
                                Lab43a.BackColor = Color.DarkOrange
                            End If
                        End If
                    End If
                End If
            Else
                Lab43.Text = ""
                Lab43.Tag = 0
                Lab43a.Visible = False
                Lab43a.Tag = 0
            End If

            iRowPrimary = GetPersonRowFromID(gArrPerson(11, CInt(Lab32.Tag)))
            If iRowPrimary > 0 Then
                Lab44.Text = getPerson(iRowPrimary, False)
                Lab44.Tag = iRowPrimary
                Lab44a.BackColor = Color.LightGray
                Lab44a.Visible = False
                Lab44a.Tag = 0
                bAltFamilyPersonUUIDfound = False
                If bAltFamilyFound Then
                    iRowPrimaryAltFamily = GetPersonRowFromIDAltFamily(gArrPersonAltFamily(11, CInt(Lab32a.Tag)))
                    If iRowPrimaryAltFamily > 0 Then
                        Lab44a.Text = getPersonAltFamily(iRowPrimaryAltFamily)
                        Lab44a.Visible = True
                        If gArrPerson(16, iRowPrimary) = gArrPersonAltFamily(16, iRowPrimaryAltFamily) Then bAltFamilyPersonUUIDfound = True
                        If Lab44.Text = Lab44a.Text Then
                            If bAltFamilyPersonUUIDfound = True Then
                                Lab44a.Text &= " [Matched UUID and Text]"
                                Lab44a.BackColor = Color.LightGreen
                            Else
                                Lab44a.Text &= " [Matched Text only]"
                            End If
                        Else
                            If bAltFamilyPersonUUIDfound Then
                                Lab44a.Text &= " [Matched UUID only]"
                                Lab44a.BackColor = Color.DarkOrange
                            End If
                        End If
                    End If
                End If
            Else
                Lab44.Text = ""
                Lab44.Tag = 0
                Lab44a.Visible = False
                Lab44a.Tag = 0
            End If

            ' The picture name is "<column 4> <column 2> id<ID>" plus an extension. .jpg is tried
            ' first, then .gif, then .jpeg, and the first file that loads stops the search.
            ShowAscendantImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".jpg")
            If PictureBox1.Image Is Nothing Then ShowAscendantImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".gif")
            If PictureBox1.Image Is Nothing Then ShowAscendantImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".jpeg")

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub


    ''' <summary>
    ''' Makes the displayed person the focal row, passes it to Form1.DoubleClickPerson with 0 as the
    ''' second argument, and closes this form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        giFocalRow = CInt(Lab20.Tag)
        Form1.DoubleClickPerson(CInt(Lab20.Tag), 0)
        Me.Close()
    End Sub

    Private Sub Label_1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    ''' <summary>
    ''' Shared by the parent and grandparent labels. A Tag of 0 marks an empty box, so clicking it
    ''' does nothing. Otherwise the clicked ancestor becomes the new focal person.
    ''' </summary>
    Private Sub Label_345_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab31.Click, Lab32.Click, Lab41.Click, Lab42.Click, Lab43.Click, Lab44.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    Private Sub Label_6_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    ''' <summary>
    ''' Centres the form, records the starting person and draws the first chart.
    ''' </summary>
    Private Sub fAscendants_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Center the form
        Dim rBorder As System.Drawing.Rectangle
        rBorder = Screen.PrimaryScreen.WorkingArea
        ' Integer division centres the form in the primary screen's working area. For example, a
        ' 1080-pixel-high area and a 700-pixel form give Top = 540 - 350 = 190.
        Me.Top = rBorder.Height \ 2 - Me.Height \ 2
        Me.Left = rBorder.Width \ 2 - Me.Width \ 2
        ' Button2_Click uses this saved row to return to the person the form was opened for,
        ' however far the user has navigated since.
        Button2.Tag = giFocalRow 'never change this value
        ' The Graphics object must exist before SeeAscendants runs, because PositionTheChildren
        ' reads its DpiY. It is released in the Disposed handler.
        dpi = Me.CreateGraphics
        SeeAscendants(giFocalRow)
        ' Under Mono the focal box's yellow backdrop (Label1) is otherwise drawn over the match label.
        Lab20a.BringToFront()
    End Sub

    ''' <summary>
    ''' Each of the six spouse labels has its own handler with the same logic: an empty slot (Tag 0)
    ''' is ignored, and otherwise that spouse becomes the focal person.
    ''' </summary>
    Private Sub Lab20spouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab20spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    Private Sub Lab21spouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab21spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    Private Sub Lab22spouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab22spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    Private Sub Lab23spouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab23spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    Private Sub Lab24spouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab24spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    Private Sub Lab25spouse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab25spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag 'Set it to focus here
            SeeAscendants(giFocalRow)
        End If
    End Sub

    ''' <summary>
    ''' Opens the full notes text in a modal dialog. giFocalRow is used here, which matches the
    ''' person on screen because every path into SeeAscendants sets it first.
    ''' </summary>
    Private Sub Lab20Notes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Lab20Notes.Click
        Try
            Using frmNotes As New fNotes
            frmNotes.MdiParent = MdiParent
            frmNotes.TextBox1.Text = gArrPerson(14, giFocalRow)
            frmNotes.StartPosition = FormStartPosition.CenterScreen
            frmNotes.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Returns to the person stored in Button2.Tag when the form loaded.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        giFocalRow = CInt(Button2.Tag)
        SeeAscendants(CInt(Button2.Tag))
    End Sub

    ''' <summary>
    ''' Moves the chart to the child in the clicked row, using the gArrPerson row stored in column
    ''' 1.
    ''' </summary>
    Private Sub DataGridViewChildren_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewChildren.CellClick
        Try
            ' The cell value is compared late-bound, so an empty cell or a missing current row
            ' raises an exception instead of being skipped.
            If DataGridViewChildren.CurrentRow.Cells(1).Value > 0 Then
                giFocalRow = DataGridViewChildren.CurrentRow.Cells(1).Value
                SeeAscendants(giFocalRow)
            End If
        Catch ex As Exception
            ' Error 91 is VB's "object variable not set", raised here when there is no current
            ' row. It is ignored quietly, and any other error is shown.
            If Err.Number = 91 Then Exit Sub 'Clicked in a meaningless line
            MsgBox(Err.Description, MsgBoxStyle.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Releases the Graphics object created in the Load handler when the form is disposed.
    ''' </summary>
    Private Sub fAscendantsAltFamily_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If dpi IsNot Nothing Then dpi.Dispose()
    End Sub

End Class
