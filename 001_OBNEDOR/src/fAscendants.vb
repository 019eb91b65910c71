''' <summary>
''' Shows one person from gArrPerson at the centre of a family view: spouses in six labels, children
''' and grandchildren in two grids, and five generations of ancestors in the Lab3x to Lab6x labels,
''' with a picture loaded from disk. seeAscendants does all the drawing for a given row of
''' gArrPerson, and every click handler first stores the clicked person's row in the shared
''' giFocalRow and then calls it, so navigation redraws the same form in place. Each label's Tag and
''' each grid row's second cell hold a gArrPerson row index, with 0 meaning an empty slot. The Load
''' handler must create the dpi Graphics before the first seeAscendants, because PositionTheChildren
''' reads its DpiY, and the Disposed handler releases it.
''' </summary>
Public Class fAscendants
    ''' <summary>
    ''' Holds the picture currently shown, so ShowAscendantImage can dispose it before loading the
    ''' next one.
    ''' </summary>
    Private MyImage As Bitmap
    ''' <summary>
    ''' Graphics object created in the Load handler and used only to read DpiY when sizing the
    ''' grids. It is disposed when the form is disposed.
    ''' </summary>
    Private dpi As System.Drawing.Graphics
    '***************************************************************
    Private Sub ShowAscendantImage(ByVal fileToDisplay As String)
        ' The previous picture is disposed before the next is loaded.
        If MyImage Is Nothing Then
        Else
            MyImage.Dispose()
        End If
        Dim myPath As String

        ' Pictures are looked up in a "links" subfolder of gsFamilyPath. Because the two strings
        ' are joined directly, gsFamilyPath has to end with a path separator.
        myPath = gsFamilyPath & "links" & "\"

        ' A missing file is not an error. The box is simply cleared in the Else branch.
        If My.Computer.FileSystem.FileExists(myPath & fileToDisplay) Then

            PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
            ' The file is opened read-only, and the image is decoded from the open stream.
            Using stream As System.IO.Stream = System.IO.File.OpenRead(myPath & fileToDisplay)
                MyImage = Drawing.Image.FromStream(stream)
            End Using
            PictureBox1.Image = MyImage
        Else
            ' seeAscendants checks for this Nothing to decide whether to try the next file
            ' extension.
            PictureBox1.Image = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Builds the text for a person: column 4 and column 2 joined by a space, then the year texts
    ''' from columns 7 and 9. If the name is 28 characters or shorter, the years go on a second
    ''' line, for example "Ann Lee" becomes "Ann Lee" &amp; vbCrLf &amp; "b:..  d:..". A longer name
    ''' keeps the years on the same line after a space. An empty date column adds nothing. If an
    ''' error occurs, a message is shown and the text built so far is returned.
    ''' </summary>
    Private Function getPerson(ByVal iRow As Integer) As String
        getPerson = ""

        Try

            getPerson = gArrPerson(4, iRow) & " " & gArrPerson(2, iRow)
            ' The length includes the joining space, so 28 counts both name parts plus one.
            If Len(getPerson) > 28 Then
                getPerson = gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " "
            Else
                getPerson = gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & vbCrLf
            End If

            ' The "b:" and "d:" prefixes are added only when the column is non-empty. Their values
            ' come from GetYear.
            If Len(gArrPerson(7, iRow)) <> 0 Then getPerson = getPerson & "b:" & GetYear(gArrPerson(7, iRow))
            If Len(gArrPerson(9, iRow)) <> 0 Then getPerson = getPerson & "  d:" & GetYear(gArrPerson(9, iRow))

        Catch ex As Exception
            MsgBox(Err.Description)

        End Try
    End Function
    ''' <summary>
    ''' Returns the column 6 code when it is exactly "M" or "F", and "U" for anything else,
    ''' including lowercase or blank values. Callers can therefore rely on one of three codes. If
    ''' the lookup throws, a message is shown and an empty string is returned.
    ''' </summary>
    Private Function getSex(ByVal iRow As Integer) As String
        getSex = ""
        Try
            getSex = gArrPerson(6, iRow)
            If getSex = "M" Or getSex = "F" Then
            Else
                getSex = "U"
            End If

        Catch ex As Exception
            MsgBox(Err.Description)

        End Try
    End Function
    ''' <summary>
    ''' Fills up to six spouse labels for the person in iRow. It searches gArrMarriage, whose first
    ''' two rows hold the two partners' IDs. Each partnership in which this person's ID appears on
    ''' either side adds the other partner as the next label. A label's Tag keeps the partner's
    ''' gArrPerson row so the spouse click handlers can move to that person. Matches beyond the
    ''' sixth are counted but not shown.
    ''' </summary>
    Private Sub GetSpouseAscendantView(ByVal iRow As Integer)
        ' Guards against a row past the end of the person table before any column is read.
        If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub
        Dim iPartnership As Integer
        Dim iMeID As Integer = GetInteger(gArrPerson(0, iRow))
        Dim iSpouseRow As Integer
        Dim mySex As String = gArrPerson(6, iRow)
        Dim spouseCol As Color
        ' All six labels are reset and the spouse panel is hidden first, so a person with fewer
        ' spouses shows no leftover entries from the previous person.
        Lab20spouse.Text = "" : Lab20spouse.Tag = 0 : Lab20spouse.BackColor = Color.White
        Lab21spouse.Text = "" : Lab21spouse.Tag = 0 : Lab21spouse.BackColor = Color.White
        Lab22spouse.Text = "" : Lab22spouse.Tag = 0 : Lab22spouse.BackColor = Color.White
        Lab23spouse.Text = "" : Lab23spouse.Tag = 0 : Lab23spouse.BackColor = Color.White
        Lab24spouse.Text = "" : Lab24spouse.Tag = 0 : Lab24spouse.BackColor = Color.White
        Lab25spouse.Text = "" : Lab25spouse.Tag = 0 : Lab25spouse.BackColor = Color.White
        lblSpouseLabel.Visible = False
        PanelLinkSpouse.Visible = False
        Dim iSpouse As Integer = 0
        For j = 1 To 2
            Dim k As Integer
            ' k is the opposite side of the partnership. When the ID matches in row 1, the partner
            ' is read from row 2, and the other way round.
            If j = 1 Then k = 2 Else k = 1
            ' The search starts at index 1, so partnership 0 is never read.
            For iPartnership = 1 To gArrMarriage.GetUpperBound(1)
                ' Val turns non-numeric text into 0, so a blank partner column can only match a
                ' person whose ID is 0.
                If Val(gArrMarriage(j, iPartnership)) = iMeID Then
                    iSpouseRow = GetPersonRowFromID(gArrMarriage(k, iPartnership))
                    ' A partner ID that GetPersonRowFromID cannot resolve (result 0 or less) is
                    ' skipped and does not use up a label.
                    If iSpouseRow > 0 Then
                        iSpouse = iSpouse + 1
                        lblSpouseLabel.Visible = True
                        PanelLinkSpouse.Visible = True
                        ' The caption changes to the plural as soon as a second partner is found.
                        If iSpouse = 1 Then
                            lblSpouseLabel.Text = "Spouse"
                        Else
                            lblSpouseLabel.Text = "Spouses"
                        End If
                        ' The colour comes from getSex, so unknown codes get grey. spouseCol is
                        ' declared outside the loop and is not reset, so a spouse whose getSex
                        ' call fails keeps the previous spouse's colour.
                        Select Case getSex(iSpouseRow)
                            Case "M" : spouseCol = Color.LightBlue
                            Case "F" : spouseCol = Color.LightPink
                            Case "U" : spouseCol = Color.LightGray
                        End Select
                        ' iSpouse counts only resolved partners, so the labels fill in order
                        ' without gaps.
                        Select Case iSpouse
                            Case 1 : Lab20spouse.Text = getPerson(iSpouseRow) : Lab20spouse.Tag = iSpouseRow : Lab20spouse.BackColor = spouseCol
                            Case 2 : Lab21spouse.Text = getPerson(iSpouseRow) : Lab21spouse.Tag = iSpouseRow : Lab21spouse.BackColor = spouseCol
                            Case 3 : Lab22spouse.Text = getPerson(iSpouseRow) : Lab22spouse.Tag = iSpouseRow : Lab22spouse.BackColor = spouseCol
                            Case 4 : Lab23spouse.Text = getPerson(iSpouseRow) : Lab23spouse.Tag = iSpouseRow : Lab23spouse.BackColor = spouseCol
                            Case 5 : Lab24spouse.Text = getPerson(iSpouseRow) : Lab24spouse.Tag = iSpouseRow : Lab24spouse.BackColor = spouseCol
                            Case 6 : Lab25spouse.Text = getPerson(iSpouseRow) : Lab25spouse.Tag = iSpouseRow : Lab25spouse.BackColor = spouseCol
                        End Select
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Gives each grid a height of 22 pixels per row plus 2, scaled from 96 dpi to the screen's
    ''' DpiY, and centres it vertically on Lab20's midline. For example, 5 rows at 96 dpi gives 112.
    ''' With Lab20.Top 300 and Height 40, the centre is 320, so Top = 320 - 56 - 1 = 263. At 144 dpi
    ''' the same height becomes 168. Heights over 640 are capped at 640 and pinned at Top 25. The
    ''' cap itself is not scaled. The method must run after the grids are filled, because it reads
    ''' their row counts.
    ''' </summary>
    Private Sub PositionTheChildren()
        Dim iHeight As Integer = 0
        Dim iTop As Integer = 0
        Dim iCentre As Integer = 0

        iCentre = Lab20.Top + Lab20.Height / 2
        iHeight = (DataGridViewChildren.Rows.Count * 22) + 2
        ' The division gives a Double, and assigning it to an Integer rounds the result.
        iHeight = iHeight * dpi.DpiY / 96
        If iHeight > 640 Then
            iHeight = 640
            iTop = 25
        Else
            iTop = iCentre - iHeight / 2 - 1
        End If
        DataGridViewChildren.Height = iHeight
        DataGridViewChildren.Top = iTop

        iCentre = Lab20.Top + Lab20.Height / 2
        iHeight = (DataGridViewGrandChildren.Rows.Count * 22) + 2
        iHeight = iHeight * dpi.DpiY / 96
        If iHeight > 640 Then
            iHeight = 640
            iTop = 25
        Else
            iTop = iCentre - iHeight / 2 - 1
        End If
        DataGridViewGrandChildren.Height = iHeight
        DataGridViewGrandChildren.Top = iTop
    End Sub
    ''' <summary>
    ''' Redraws the whole form around the person in iRow. It collects children and grandchildren by
    ''' scanning the parent ID columns, then fills both grids and sizes them. Next it fills the
    ''' central label, notes, spouses and title, walks up the parent columns for five generations,
    ''' and finally loads a picture. Any exception shows its message and stops the redraw, so the
    ''' controls not yet reached keep their earlier contents.
    ''' </summary>
    Private Sub seeAscendants(ByVal iRow As Integer)
        Try
            Dim i As Integer = 0
            Dim k As Integer = 0
            Dim iChildCounter As Integer = 0
            Dim iGrandChildCounter As Integer = 0
            Dim iUbg, iUbc As Integer
            Dim imeID, iRow2n3 As Integer
            Dim sPerson As String = ""
            ' The person's ID from column 0 is converted to an Integer. It is turned back into
            ' text for the parent comparison below.
            imeID = gArrPerson(0, iRow)
            ' Each array starts with one slot. Every hit fills the current slot and then grows the
            ' array by one, so the last element is always an unused spare. That is why the grid
            ' loops stop at the upper bound minus one.
            Dim aArrChildren(0) As Integer
            Dim aArrGrandChildren(0) As Integer

            ' Scanning starts at row 1, so row 0 is never treated as a child.
            For i = 1 To gArrPerson.GetUpperBound(1)
                ' Children are rows whose column 10 or column 11 equals the person's ID as text.
                ' This is a string comparison, so "07" would not match 7.
                If gArrPerson(10, i) = CStr(imeID) Or gArrPerson(11, i) = CStr(imeID) Then
                    aArrChildren(iChildCounter) = i
                    ' For each child found, the whole table is scanned again for rows that name
                    ' that child in column 10 or column 11. Those rows become grandchildren. The
                    ' cost is one full pass per child.
                    For k = 1 To gArrPerson.GetUpperBound(1)
                        If gArrPerson(10, k) = (gArrPerson(0, i)) Or gArrPerson(11, k) = (gArrPerson(0, i)) Then
                            aArrGrandChildren(iGrandChildCounter) = k
                            iGrandChildCounter = iGrandChildCounter + 1
                            ReDim Preserve aArrGrandChildren(iGrandChildCounter)
                        End If
                    Next
                    iChildCounter = iChildCounter + 1
                    ReDim Preserve aArrChildren(iChildCounter)
                End If
            Next

            ''''''''''''''''''' CHILDREN
            Me.DataGridViewChildren.Rows.Clear()
            ' Example: two children leave the array with upper bound 2, so iUbc is 1 and rows 0
            ' and 1 are written. With no children, iUbc is -1 and the loop does not run.
            iUbc = aArrChildren.GetUpperBound(0) - 1
            For i = 0 To iUbc
                Me.DataGridViewChildren.Rows.Add(1)
                ' Cell 0 holds the display position and cell 1 holds the gArrPerson row, which
                ' DataGridViewChildren_CellClick reads to navigate. Cell 2 holds the person's text
                ' with the line break replaced by " - " so it fits on one row.
                Me.DataGridViewChildren.Rows(i).Cells(0).Value = i
                Me.DataGridViewChildren.Rows(i).Cells(1).Value = aArrChildren(i)
                sPerson = getPerson(aArrChildren(i))
                sPerson = Replace(sPerson, vbCrLf, " - ")
                Me.DataGridViewChildren.Rows(i).Cells(2).Value = sPerson

                ' The raw column 6 code is tested here instead of getSex. A code other than M, F
                ' or U leaves the grid's default row colour.
                Select Case gArrPerson(6, aArrChildren(i))
                    Case "M" : Me.DataGridViewChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightBlue ' MALE
                    Case "F" : Me.DataGridViewChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightPink ' FEMALE
                    Case "U" : Me.DataGridViewChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightGray 'UNKNOWN, or student etc.
                End Select
            Next

            DataGridViewChildren.AllowUserToAddRows = False
            DataGridViewChildren.AllowUserToDeleteRows = False

            If Me.DataGridViewChildren.Rows.Count > 0 Then
                Me.DataGridViewChildren.DefaultCellStyle.SelectionForeColor = Color.Black
                ' The selection colour is copied from the first row, so a selected row of any sex
                ' shows that first row's colour with black text.
                Me.DataGridViewChildren.DefaultCellStyle.SelectionBackColor = Me.DataGridViewChildren.Rows(0).DefaultCellStyle.BackColor
            End If
            ''''''''''''''''''''' GRANDCHILDREN ''''''''''''''''''''''''''''

            Me.DataGridViewGrandChildren.Rows.Clear()
            ' The same spare-slot rule applies: the upper bound minus one is the last filled
            ' grandchild.
            iUbg = aArrGrandChildren.GetUpperBound(0) - 1
            For i = 0 To iUbg
                Me.DataGridViewGrandChildren.Rows.Add(1)
                Me.DataGridViewGrandChildren.Rows(i).Cells(0).Value = i
                Me.DataGridViewGrandChildren.Rows(i).Cells(1).Value = aArrGrandChildren(i)
                sPerson = getPerson(aArrGrandChildren(i))
                sPerson = Replace(sPerson, vbCrLf, " - ")
                Me.DataGridViewGrandChildren.Rows(i).Cells(2).Value = sPerson

                Select Case gArrPerson(6, aArrGrandChildren(i))
                    Case "M" : Me.DataGridViewGrandChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightBlue ' MALE
                    Case "F" : Me.DataGridViewGrandChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightPink ' FEMALE
                    Case "U" : Me.DataGridViewGrandChildren.Rows(i).DefaultCellStyle.BackColor = Color.LightGray 'UNKNOWN, or student etc.
                End Select

            Next
            DataGridViewGrandChildren.AllowUserToAddRows = False
            DataGridViewGrandChildren.AllowUserToDeleteRows = False

            If Me.DataGridViewGrandChildren.Rows.Count > 0 Then
                Me.DataGridViewGrandChildren.DefaultCellStyle.SelectionForeColor = Color.Black
                Me.DataGridViewGrandChildren.DefaultCellStyle.SelectionBackColor = Me.DataGridViewGrandChildren.Rows(0).DefaultCellStyle.BackColor
            End If


            ' Called only after both grids are filled, because the heights depend on their final
            ' row counts.
            PositionTheChildren()
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Lab20.Text = getPerson(iRow)
            ' Lab20's Tag keeps the focal row so Button1 can pass it back to Form1.
            Lab20.Tag = iRow

            Select Case gArrPerson(6, iRow)
                Case "M" : Lab20.BackColor = Color.LightBlue '  MALE
                Case "F" : Lab20.BackColor = Color.LightPink ' FEMALE
                Case Else : Lab20.BackColor = Color.LightGray 'UNKNOWN, or student etc.
            End Select

            Label1.BackColor = Color.Yellow
            ' Notes longer than 255 characters are cut to 255, with a "MORE >>>" hint added. The
            ' full text is shown by Lab20Notes_Click.
            If Len(gArrPerson(14, iRow)) > 255 Then
                Lab20Notes.Text = Strings.Left(gArrPerson(14, iRow), 255) & "..." & vbCrLf & "                MORE >>>"
            Else
                Lab20Notes.Text = gArrPerson(14, iRow)
            End If
            GetSpouseAscendantView(iRow)
            ' The title mentions children only when at least one child row was found.
            If iChildCounter > 0 Then
                Me.Text = gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " - Children and Ancestors"
            Else
                Me.Text = gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " - Ancestors"
            End If

            ' Parents come from column 10 (shown in Lab31) and column 11 (shown in Lab32). An
            ' unresolved ID leaves the label blank with Tag 0.
            iRow2n3 = GetPersonRowFromID(gArrPerson(10, iRow))
            If iRow2n3 > 0 Then
                Lab31.Text = getPerson(iRow2n3)
                Lab31.Tag = iRow2n3
            Else
                Lab31.Text = ""
                Lab31.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, iRow))
            If iRow2n3 > 0 Then
                Lab32.Text = getPerson(iRow2n3)
                Lab32.Tag = iRow2n3
            Else
                Lab32.Text = ""
                Lab32.Tag = 0
            End If

            ' Each later slot reads its parents from the row stored in an earlier label's Tag.
            ' Slot m in one generation feeds slots 2m-1 (column 10) and 2m (column 11) in the
            ' next. For example, Lab32 is slot 2, so it feeds Lab43 and Lab44. An empty slot has
            ' Tag 0, so its parents are looked up from row 0, and that branch stays blank only
            ' while row 0's parent columns do not resolve to a person.
            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab31.Tag))
            If iRow2n3 > 0 Then
                Lab41.Text = getPerson(iRow2n3)
                Lab41.Tag = iRow2n3
            Else
                Lab41.Text = ""
                Lab41.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab31.Tag))
            If iRow2n3 > 0 Then
                Lab42.Text = getPerson(iRow2n3)
                Lab42.Tag = iRow2n3
            Else
                Lab42.Text = ""
                Lab42.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab32.Tag))
            If iRow2n3 > 0 Then
                Lab43.Text = getPerson(iRow2n3)
                Lab43.Tag = iRow2n3
            Else
                Lab43.Text = ""
                Lab43.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab32.Tag))
            If iRow2n3 > 0 Then
                Lab44.Text = getPerson(iRow2n3)
                Lab44.Tag = iRow2n3
            Else
                Lab44.Text = ""
                Lab44.Tag = 0
            End If

            ' This starts the fifth generation, built from the four Lab4x labels. Lab41 feeds
            ' Lab51 and Lab52, and Lab44 feeds Lab57 and Lab58.
            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab41.Tag))
            If iRow2n3 > 0 Then
                Lab51.Text = getPerson(iRow2n3)
                Lab51.Tag = iRow2n3
            Else
                Lab51.Text = ""
                Lab51.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab41.Tag))
            If iRow2n3 > 0 Then
                Lab52.Text = getPerson(iRow2n3)
                Lab52.Tag = iRow2n3
            Else
                Lab52.Text = ""
                Lab52.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab42.Tag))
            If iRow2n3 > 0 Then
                Lab53.Text = getPerson(iRow2n3)
                Lab53.Tag = iRow2n3
            Else
                Lab53.Text = ""
                Lab53.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab42.Tag))
            If iRow2n3 > 0 Then
                Lab54.Text = getPerson(iRow2n3)
                Lab54.Tag = iRow2n3
            Else
                Lab54.Text = ""
                Lab54.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab43.Tag))
            If iRow2n3 > 0 Then
                Lab55.Text = getPerson(iRow2n3)
                Lab55.Tag = iRow2n3
            Else
                Lab55.Text = ""
                Lab55.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab43.Tag))
            If iRow2n3 > 0 Then
                Lab56.Text = getPerson(iRow2n3)
                Lab56.Tag = iRow2n3
            Else
                Lab56.Text = ""
                Lab56.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab44.Tag))
            If iRow2n3 > 0 Then
                Lab57.Text = getPerson(iRow2n3)
                Lab57.Tag = iRow2n3
            Else
                Lab57.Text = ""
                Lab57.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab44.Tag))
            If iRow2n3 > 0 Then
                Lab58.Text = getPerson(iRow2n3)
                Lab58.Tag = iRow2n3
            Else
                Lab58.Text = ""
                Lab58.Tag = 0
            End If

            ' This starts the sixth and last generation, 16 labels built from the eight Lab5x
            ' labels. For example, Lab53 (slot 3) feeds Lab65 and Lab66, and Lab58 feeds Lab615
            ' and Lab616. No lookup goes past these labels, but their Tags still allow a click to
            ' re-centre on them.
            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab51.Tag))
            If iRow2n3 > 0 Then
                Lab61.Text = getPerson(iRow2n3)
                Lab61.Tag = iRow2n3
            Else
                Lab61.Text = ""
                Lab61.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab51.Tag))
            If iRow2n3 > 0 Then
                Lab62.Text = getPerson(iRow2n3)
                Lab62.Tag = iRow2n3
            Else
                Lab62.Text = ""
                Lab62.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab52.Tag))
            If iRow2n3 > 0 Then
                Lab63.Text = getPerson(iRow2n3)
                Lab63.Tag = iRow2n3
            Else
                Lab63.Text = ""
                Lab63.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab52.Tag))
            If iRow2n3 > 0 Then
                Lab64.Text = getPerson(iRow2n3)
                Lab64.Tag = iRow2n3
            Else
                Lab64.Text = ""
                Lab64.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab53.Tag))
            If iRow2n3 > 0 Then
                Lab65.Text = getPerson(iRow2n3)
                Lab65.Tag = iRow2n3
            Else
                Lab65.Text = ""
                Lab65.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab53.Tag))
            If iRow2n3 > 0 Then
                Lab66.Text = getPerson(iRow2n3)
                Lab66.Tag = iRow2n3
            Else
                Lab66.Text = ""
                Lab66.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab54.Tag))
            If iRow2n3 > 0 Then
                Lab67.Text = getPerson(iRow2n3)
                Lab67.Tag = iRow2n3
            Else
                Lab67.Text = ""
                Lab67.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab54.Tag))
            If iRow2n3 > 0 Then
                Lab68.Text = getPerson(iRow2n3)
                Lab68.Tag = iRow2n3
            Else
                Lab68.Text = ""
                Lab68.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab55.Tag))
            If iRow2n3 > 0 Then
                Lab69.Text = getPerson(iRow2n3)
                Lab69.Tag = iRow2n3
            Else
                Lab69.Text = ""
                Lab69.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab55.Tag))
            If iRow2n3 > 0 Then
                Lab610.Text = getPerson(iRow2n3)
                Lab610.Tag = iRow2n3
            Else
                Lab610.Text = ""
                Lab610.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab56.Tag))
            If iRow2n3 > 0 Then
                Lab611.Text = getPerson(iRow2n3)
                Lab611.Tag = iRow2n3
            Else
                Lab611.Text = ""
                Lab611.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab56.Tag))
            If iRow2n3 > 0 Then
                Lab612.Text = getPerson(iRow2n3)
                Lab612.Tag = iRow2n3
            Else
                Lab612.Text = ""
                Lab612.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab57.Tag))
            If iRow2n3 > 0 Then
                Lab613.Text = getPerson(iRow2n3)
                Lab613.Tag = iRow2n3
            Else
                Lab613.Text = ""
                Lab613.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab57.Tag))
            If iRow2n3 > 0 Then
                Lab614.Text = getPerson(iRow2n3)
                Lab614.Tag = iRow2n3
            Else
                Lab614.Text = ""
                Lab614.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(10, Lab58.Tag))
            If iRow2n3 > 0 Then
                Lab615.Text = getPerson(iRow2n3)
                Lab615.Tag = iRow2n3
            Else
                Lab615.Text = ""
                Lab615.Tag = 0
            End If

            iRow2n3 = GetPersonRowFromID(gArrPerson(11, Lab58.Tag))
            If iRow2n3 > 0 Then
                Lab616.Text = getPerson(iRow2n3)
                Lab616.Tag = iRow2n3
            Else
                Lab616.Text = ""
                Lab616.Tag = 0
            End If

            ' The picture file name is columns 4 and 2, then " id", the person's ID and an
            ' extension. .jpg is tried first, then .gif, then .jpeg, and each later attempt runs
            ' only if the previous one left the box empty.
            ShowAscendantImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".jpg")
            If PictureBox1.Image Is Nothing Then ShowAscendantImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".gif")
            If PictureBox1.Image Is Nothing Then ShowAscendantImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".jpeg")

        Catch ex As Exception
            ' The error message is taken from the VB Err object rather than from ex.
            MsgBox(Err.Description)

        End Try
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The focal row is stored again before the person's row is handed to
        ' Form1.DoubleClickPerson with a second argument of 0. The form then closes.
        giFocalRow = Lab20.Tag
        Form1.DoubleClickPerson(Lab20.Tag, 0)
        Me.Close()
    End Sub
    Private Sub Label_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Empty ancestor and spouse slots carry Tag 0, so clicks on them are ignored. The same
        ' check appears in every label click handler below.
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    ''' <summary>
    ''' Handles the labels of the second to fourth ancestor generations. Clicking one makes that
    ''' ancestor the new centre, so their own children and ancestors are shown.
    ''' </summary>
    Private Sub Label_345_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab44.Click, Lab43.Click, Lab42.Click, Lab41.Click, Lab32.Click, Lab31.Click, Lab56.Click, Lab55.Click, Lab54.Click, Lab53.Click, Lab52.Click, Lab51.Click, Lab58.Click, Lab57.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    ''' <summary>
    ''' Handles the 16 sixth-generation labels in the same way, so the view can move past the last
    ''' generation that is drawn.
    ''' </summary>
    Private Sub Label_6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab69.Click, Lab68.Click, Lab67.Click, Lab66.Click, Lab65.Click, Lab616.Click, Lab615.Click, Lab614.Click, Lab613.Click, Lab612.Click, Lab611.Click, Lab610.Click, Lab64.Click, Lab63.Click, Lab62.Click, Lab61.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    Private Sub fAscendants_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim workingRectangle As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' Integer division centres the form within the width and height of the primary screen's
        ' working area.
        Me.Top = (workingRectangle.Height \ 2) - (Me.Height \ 2)
        Me.Left = (workingRectangle.Width \ 2) - (Me.Width \ 2)
        ' Button2.Tag keeps the row the form was opened with, so Button2 can return to it after
        ' any amount of navigation.
        Button2.Tag = giFocalRow
        ' The Graphics object must exist before seeAscendants runs, because PositionTheChildren
        ' reads its DpiY.
        dpi = Me.CreateGraphics

        seeAscendants(giFocalRow)
    End Sub
    ''' <summary>
    ''' Each spouse label has its own handler with the same rule: move only when the Tag holds a
    ''' row.
    ''' </summary>
    Private Sub Lab20spouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab20spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    Private Sub Lab21spouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab21spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    Private Sub Lab22spouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab22spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    Private Sub Lab23spouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab23spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    Private Sub Lab24spouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab24spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    Private Sub Lab25spouse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab25spouse.Click
        If sender.Tag > 0 Then
            giFocalRow = sender.Tag
            seeAscendants(giFocalRow)
        End If
    End Sub
    ''' <summary>
    ''' Shows the full notes in a modal fNotes window. It reads giFocalRow, which is the displayed
    ''' person because every navigation sets it before calling seeAscendants. Using disposes the
    ''' window after the dialog closes.
    ''' </summary>
    Private Sub Lab20Notes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Lab20Notes.Click
        Try

            Using fNotes As New fNotes
            fNotes.MdiParent = MdiParent
            fNotes.TextBox1.Text = gArrPerson(14, giFocalRow)
            fNotes.StartPosition = FormStartPosition.CenterScreen
            fNotes.ShowDialog()
            End Using
        Catch ex As Exception
            MsgBox(Err.Description)

        End Try
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Returns to the person the form was opened with, as stored in the Load handler.
        giFocalRow = Button2.Tag
        seeAscendants(giFocalRow)
    End Sub
    ''' <summary>
    ''' Cell 1 of the clicked row holds the gArrPerson row index written by seeAscendants. A
    ''' positive value makes that grandchild the new centre.
    ''' </summary>
    Private Sub DataGridViewGrandChildren_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewGrandChildren.CellClick
        Try
            If DataGridViewGrandChildren.CurrentRow.Cells(1).Value > 0 Then
                giFocalRow = DataGridViewGrandChildren.CurrentRow.Cells(1).Value
                seeAscendants(giFocalRow)
            End If
        Catch ex As Exception
            ' Err.Number 91 is the VB "object variable not set" error, which occurs here when
            ' there is no current row. It is ignored silently, and other errors are shown.
            If Err.Number = 91 Then
            Else
                MsgBox(Err.Description, MsgBoxStyle.Information)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Works the same way for the children grid. Cell 1 holds the child's row index.
    ''' </summary>
    Private Sub DataGridViewChildren_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewChildren.CellClick
        Try
            If DataGridViewChildren.CurrentRow.Cells(1).Value > 0 Then
                giFocalRow = DataGridViewChildren.CurrentRow.Cells(1).Value
                seeAscendants(giFocalRow)
            End If
        Catch ex As Exception
            If Err.Number = 91 Then
            Else
                MsgBox(Err.Description, MsgBoxStyle.Information)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Releases the Graphics object created in the Load handler, if one was created.
    ''' </summary>
    Private Sub fAscendants_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If dpi IsNot Nothing Then dpi.Dispose()
    End Sub
End Class
