Option Compare Text
Imports System.Text.RegularExpressions
Imports System.Web.HttpUtility
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub GetTheChildren()
        'This gets all the controls on the Form.
        Try
            Dim ctls() As Control = GetAllControls(Me)
            Dim ctl As Control
            ' Direct children of the form and the TabPages themselves are left out. Every other
            ' control, named or not, goes into CtlArray, whose order the saved sizes depend on.
            For Each ctl In ctls
                If ctl.Parent Is Me Then

                ElseIf TypeOf ctl.Parent Is System.Windows.Forms.TabPage Then
                    If ctl.Name = "" Then
                        CtlArray.Add(ctl)
                    Else
                        CtlArray.Add(ctl)
                    End If
                Else
                    If TypeOf ctl Is System.Windows.Forms.TabPage Then

                    ElseIf ctl.Name = "" Then
                        CtlArray.Add(ctl)
                    Else
                        'Need to get child controls in the TabControl
                        CtlArray.Add(ctl)
                    End If
                End If
            Next ctl

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    Function GetAllControls(ByVal container As Control) As Control()
        'This gets all the controls on the form and sets her child if a child
        'Call with all the Forms's Controls
        Dim alControls As New ArrayList
        Dim ctrl As Control
        For Each ctrl In container.Controls
            'Calls the subroutine below to test if a child - if so recusrively calls itself
            Call GetControlsWithChildren(ctrl, alControls)
        Next
        Return CType(alControls.ToArray(GetType(Control)), Control())
    End Function

    Public Sub GetControlsWithChildren(ByVal container As Control, ByVal al As ArrayList)
        'recursive routine to get controls with children - we want a one dimension array
        Try
            ' Each parent is added before its children, giving a depth-first, flat order. The
            ' starting container is not added by GetAllControls.
            al.Add(container)
            Dim ctrl As Control
            For Each ctrl In container.Controls
                GetControlsWithChildren(ctrl, al)
            Next
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    Private Sub CaptureInitialSizes()
        'This takes all the size and placements of all controls on the Form and saves them
        Try
            Dim i As Integer
            For i = 0 To CtlArray.Count - 1
                ' Preserve can only grow the last dimension, so each pass widens the column count
                ' to i + 1. Column i lines up with CtlArray(i). Row 0 is never written, and rows 1
                ' to 4 hold width, left, height and top.
                ReDim Preserve garrMyControls(4, i + 1)

                ' Menu strips and panels nested inside other controls keep empty slots and are
                ' skipped again in ResizeThem, so both loops must use the same tests.
                If TypeOf CtlArray(i) Is MenuStrip Then
                    'This is a menustrip
                ElseIf TypeOf CtlArray(i) Is Panel And CtlArray(i).parent IsNot Me Then

                Else
                    garrMyControls(1, i) = CtlArray(i).width
                    garrMyControls(2, i) = CtlArray(i).left
                    garrMyControls(3, i) = CtlArray(i).height
                    garrMyControls(4, i) = CtlArray(i).top
                End If
            Next i

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub ResizeThem()
        'This resizes all the controls on the Form
        Try
            Dim i As Integer
            For i = 0 To CtlArray.Count - 1
                If TypeOf CtlArray(i) Is MenuStrip Then
                    'This is a menustrip
                ElseIf TypeOf CtlArray(i) Is Panel And CtlArray(i).parent IsNot Me Then

                Else
                    ' AutoSize and docking would override the explicit size and position set
                    ' below, so both are turned off first.
                    CtlArray(i).autosize = False
                    CtlArray(i).dock = 0
                    ' Sizes are always scaled from the captured originals, never from the current
                    ' size, so repeated resizes do not compound. A width of 200 at an Xratio of
                    ' 1.5 becomes 300.
                    CtlArray(i).width = garrMyControls(1, i) * Xratio
                    CtlArray(i).left = garrMyControls(2, i) * Xratio
                    CtlArray(i).height = garrMyControls(3, i) * Yratio
                    CtlArray(i).top = garrMyControls(4, i) * Yratio
                End If

            Next i
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    Private Sub CheckOrCreateSubFolders()
        'The links and my_files subfolder may or may not exist in the family folder
        ' Windows will not allow a chld directory of a file that does not exist
        ' So we look for these subfolders and if not found, we create them so the
        ' user does not get an error
        Try
            If Len(gsFamilyPath) > 0 Then
                ' gsFamilyPath must already end with a backslash because the folder names are
                ' appended directly. An empty path creates nothing.
                If Not IO.Directory.Exists(gsFamilyPath & "my_files\") Then
                    'Checking my_files
                    IO.Directory.CreateDirectory(gsFamilyPath & "my_files\")
                End If
                If Not IO.Directory.Exists(gsFamilyPath & "links\") Then
                    'Checking links
                    IO.Directory.CreateDirectory(gsFamilyPath & "links\")
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR Create Dir: " & gsFamilyPath & "my_files\")
        End Try

    End Sub
    Public Sub MakeStartFile()
        'We give the user a blank file to get started
        Try
            Dim i As Integer
            For i = 0 To 18
                gArrPerson(i, 0) = "0"
            Next i
            ' Preserve keeps the 19 field rows and cuts the array to two columns. Column 0 is
            ' filled with "0" above, and column 1 is a person with ID "0" and empty fields.
            ReDim Preserve gArrPerson(18, 1)
            gArrPerson(0, 1) = "0"
            For i = 1 To 18
                gArrPerson(i, 1) = ""
            Next i
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    Private Sub zzShowAltNamesAll(ByVal sText As String)
    End Sub

    Private Sub ShowAltNames(ByVal sFile As String, ByVal iRow As Integer)
        '1 2 3 4 5 6
        '5 4 2 Given Family PlaceOfBirth PlaceOfDeath
        Try
            Dim i As Integer
            Dim iGivenGroup As Integer = 0
            Dim iFamilyGroup As Integer = 0
            Dim iPOBGroup As Integer = 0
            Dim iPODGroup As Integer = 0
            Select Case sFile
                Case "Given"
                    ListBoxNamesGiven.Items.Clear()
                    TextBoxNamesGivenGroup.Text = ""
                    Dim strS As String
                    Dim strSS() As String
                    strS = StripBrackets(gArrPerson(4, iRow), True)
                    ' Splitting on a single space means a multi-word name is matched one word at a
                    ' time.
                    strSS = strS.Split(" ")
                    Dim iWords As Integer
                    Dim j As Integer
                    ' For each table entry, the GoTo skips its remaining words, but the label sits
                    ' before Next i, so the outer loop goes on. A later entry that matches any
                    ' word overwrites the group, so the last matching entry in table order wins.
                    ' Option Compare Text makes the match case-insensitive.
                    For i = 1 To garrNamesGiven.GetUpperBound(1) 'Yes the genNamesGiven is one less than the actual number
                        iWords = strSS.Length - 1
                        For j = 0 To iWords
                            If strSS(j) = garrNamesGiven(1, i) Then
                                iGivenGroup = garrNamesGiven(0, i)
                                TextBoxNamesGivenGroup.Text = iGivenGroup
                                GoTo lblNextGiven
                            End If
                        Next j
lblNextGiven:
                    Next i
                    ' When no word matched, the group stays 0 and the list below shows every entry
                    ' whose group is 0.
                    TextBoxNamesGivenGroup.Text = iGivenGroup
                    For i = 1 To garrNamesGiven.GetUpperBound(1) 'Yes the genNamesGiven is one less than the actual number
                        If garrNamesGiven(0, i) = iGivenGroup Then
                            ListBoxNamesGiven.Items.Add(garrNamesGiven(1, i))
                        End If
                    Next i
                Case "Family"
                    ListBoxNamesFamily.Items.Clear()
                    TextBoxNamesFamilyGroup.Text = ""
                    Dim strS As String
                    Dim strSS() As String
                    strS = StripBrackets(gArrPerson(2, iRow), True)
                    strSS = strS.Split(" ")
                    Dim iWords As Integer
                    Dim j As Integer
                    For i = 1 To garrNamesFamily.GetUpperBound(1) 'Yes the genNamesGiven is one less than the actual number
                        iWords = strSS.Length - 1
                        For j = 0 To iWords
                            If strSS(j) = garrNamesFamily(1, i) Then
                                iFamilyGroup = garrNamesFamily(0, i)
                                TextBoxNamesFamilyGroup.Text = iFamilyGroup
                                GoTo lblNextFamily
                            End If
                        Next j
lblNextFamily:
                    Next i
                    TextBoxNamesFamilyGroup.Text = iFamilyGroup
                    For i = 1 To garrNamesFamily.GetUpperBound(1) 'Yes the genNamesGiven is one less than the actual number
                        If garrNamesFamily(0, i) = iFamilyGroup Then
                            ListBoxNamesFamily.Items.Add(garrNamesFamily(1, i))
                        End If
                    Next i
                Case "PlaceOfBirth"
                    ListBoxNamesPlaceOfBirth.Items.Clear()
                    TextBoxNamesPlaceOBGroup.Text = ""
                    Dim sPlace As String = StripBrackets(gArrPerson(5, iRow), True)
                    'Why do we only look for a full match here?
                    For i = 1 To garrNamesPlace.GetUpperBound(1)
                        If garrNamesPlace(1, i) = sPlace Then
                            iPOBGroup = garrNamesPlace(0, i)
                            TextBoxNamesPlaceOBGroup.Text = iPOBGroup
                            GoTo lblNextPlace
                        End If
                    Next i
lblNextPlace:
                    TextBoxNamesPlaceOBGroup.Text = iPOBGroup
                    For i = 1 To garrNamesPlace.GetUpperBound(1)
                        If garrNamesPlace(0, i) = iPOBGroup Then
                            ListBoxNamesPlaceOfBirth.Items.Add(garrNamesPlace(1, i))
                        End If
                    Next i

                Case "PlaceOfDeath"
                    ListBoxNamesPlaceOfDeath.Items.Clear()
                    TextBoxNamesPlaceODGroup.Text = ""
                    Dim sPlace As String = StripBrackets(gArrPerson(12, iRow), True)
                    'Why do we only look for a full match here?
                    For i = 1 To garrNamesPlace.GetUpperBound(1)
                        If garrNamesPlace(1, i) = sPlace Then
                            iPODGroup = garrNamesPlace(0, i)
                            TextBoxNamesPlaceODGroup.Text = iPODGroup
                            GoTo lblNextPlaceD
                        End If
                    Next i
lblNextPlaceD:
                    TextBoxNamesPlaceODGroup.Text = iPODGroup
                    For i = 1 To garrNamesPlace.GetUpperBound(1)
                        If garrNamesPlace(0, i) = iPODGroup Then
                            ListBoxNamesPlaceOfDeath.Items.Add(garrNamesPlace(1, i))
                        End If
                    Next i

            End Select
        Catch ex As Exception
            ' Error 91 is taken to mean an empty name in a list. The warning is shown at most
            ' twice while iEmptyNames counts up.
            If Err.Number = 91 Then
                'Empty Forename or Surname was in a name list
                If iEmptyNames < 2 Then
                    MsgBox("It seems you have some empty Given Names or Family Names in this family.", vbExclamation, "OBNEDOR")
                    iEmptyNames += 1
                End If
            Else
                MsgBox(Err.Description, , "OBNEDOR")
            End If
        End Try
    End Sub
    Public Sub DoubleClickPerson(ByVal i As Integer, Optional ByVal LastClick As Integer = 0)
        ' This flag is true only while a person is being loaded. It is reset after the Try block,
        ' so an error does not leave it set.
        mbDoubleClickedPerson = True
        Try
            TextBoxDataGridViewSourceRow.Text = 0
            Dim sTemp As String
            Dim iRow As Integer
            Dim j As Integer
            ' The stub row is appended only when there are no unsaved changes, because the move
            ' below is refused otherwise.
            If i > gArrPerson.GetUpperBound(1) AndAlso Not (gbChanged Or gbSourceChanged) Then
                'Case where We have created a New Stub for a new Person
                iRow = gArrPerson.GetUpperBound(1)
                iRow = iRow + 1
                ReDim Preserve gArrPerson(18, iRow)
                For j = 0 To 18
                    gArrPerson(j, iRow) = ""
                Next j
                ' The new ID is one above the highest existing ID.
                gArrPerson(0, iRow) = GetMaxPerson(0) + 1
                gArrPerson(4, iRow) = FORENAME
                gArrPerson(2, iRow) = SURNAME
            Else
                iRow = i
            End If

            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot move until your changes have been saved or cancelled.", , "OBNEDOR")
            Else
                'Turn Off any lingering SAVE and UNDO
                btnSave.Enabled = False
                btnSave.BackColor = SystemColors.Control
                btnUndo.Enabled = False
                btnUndo.BackColor = SystemColors.Control
                btnSaveSource.Enabled = False
                btnSaveSource.BackColor = SystemColors.Control
                btnUndoSource.Enabled = False
                btnUndoSource.BackColor = SystemColors.Control
                Call GetFather(iRow)
                Call GetMother(iRow)
                Call GetSiblings(iRow, LastClick)
                Call GetChildren(iRow)
                Call GetSpouse(iRow)
                Call GetOther(iRow)
                Call GetSource(iRow)
                ' The padded name gets a birth or death year only when that date has more than
                ' three characters.
                sTemp = " " & gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " "


                If chkAltNames.Checked Then
                    'Whenever we double click a person, we refresh any associated AltName ListBox.
                End If
                'Placing this code here protects us from duplicate key error in frmAltNames
                Call ShowAltNames("Given", iRow)
                Call ShowAltNames("Family", iRow)
                Call ShowAltNames("PlaceOfBirth", iRow)
                Call ShowAltNames("PlaceOfDeath", iRow)
                'End of if-check-altnames-true

                If Len(gArrPerson(7, iRow)) > 3 Then
                    sTemp = sTemp & " b:" & GetYear(gArrPerson(7, iRow))
                End If
                If Len(gArrPerson(9, iRow)) > 3 Then
                    sTemp = sTemp & " d:" & GetYear(gArrPerson(9, iRow))
                End If
                TextBoxName.Text = sTemp
                TextBoxCurrentRow.Text = iRow
                TextBoxID.Text = gArrPerson(0, iRow)
                ' Missing values for visibility and sex are written back into gArrPerson as
                ' defaults.
                If Len(gArrPerson(1, iRow)) < 3 Then
                    'Ensure we have a Visibilty
                    gArrPerson(1, iRow) = "Show"
                End If
                ComboBoxHide.Text = gArrPerson(1, iRow)
                If gArrPerson(1, iRow) = "Hide" Then
                    TextBoxName.ForeColor = Color.LightGray
                    Me.BackColor = System.Drawing.Color.DarkGray
                Else
                    TextBoxName.ForeColor = Color.Black
                    Me.BackColor = ToolStripMenuItem1.BackColor '  The right hand box.
                End If
                TextBoxForename.Text = gArrPerson(4, iRow)
                TextBoxSurname.Text = gArrPerson(2, iRow)
                TextBoxOtherSurname.Text = gArrPerson(3, iRow)
                TextBoxWhereBorn.Text = gArrPerson(5, iRow)
                If gArrPerson(6, iRow) = "" Then
                    'Ensure we have a Sex
                    gArrPerson(6, iRow) = "U"
                End If
                ComboBoxSex.Text = gArrPerson(6, iRow)
                TextBoxDOB.Text = gArrPerson(7, iRow)
                TextBoxDOD.Text = gArrPerson(9, iRow)
                TextBoxFatherID.Text = gArrPerson(10, iRow)
                TextBoxMotherID.Text = gArrPerson(11, iRow)
                TextBoxWhereDied.Text = gArrPerson(12, iRow)
                TextBoxBriefNote.Text = gArrPerson(13, iRow)
                TextBoxNotes.Text = gArrPerson(14, iRow)
                TextBoxPrivateNotes.Text = gArrPerson(15, iRow)
                lblHasNotes.Text = ""
                If gArrPerson(14, iRow) <> "" Then
                    lblHasNotes.Text = gArrPerson(14, iRow)
                End If
                lblHasNotes.Visible = gArrPerson(14, iRow) <> "" Or gArrPerson(15, iRow) <> ""
                TextBoxUUID.Text = gArrPerson(16, iRow)
                TextBoxLastModified.Text = gArrPerson(17, iRow)
                'Clear out next box
                lblNoPicture.Visible = False
                'Does not handle two files with the same name but a different type
                ShowMyImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".jpg")
                If PictureBox1.Image Is Nothing Then
                    ShowMyImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".gif")
                End If
                If PictureBox1.Image Is Nothing Then
                    ShowMyImage(gArrPerson(4, iRow) & " " & gArrPerson(2, iRow) & " id" & gArrPerson(0, iRow) & ".jpeg")
                End If
                If PictureBox1.Image Is Nothing Then
                    lblNoPicture.Visible = True
                End If
                TextBoxLinkPersonSourceRow.Text = ""
                TextBoxSourceRow.Text = ""
                TextBoxSourceFile.Text = ""
                TextBoxSourceCaption.Text = ""
                TextBoxLinkPersonSource.Text = ""
                btnSeeFile.Text = "No file selected"
                btnSeeFile.Visible = False
                btnSeeOthersLinkedToSource.Text = "No link yet"
                btnSeeOthersLinkedToSource.Visible = False
                TextBoxSourceCaption.Enabled = False
                TextBoxLinkPersonSource.Enabled = False
                PictureBoxSource.Image = Nothing
                'Configure which Parents Fields to expose
                'Get Father and/or Mother and show
                TextBoxFatherID.ReadOnly = True
                TextBoxFatherID.Enabled = False
                TextBoxFatherID.BackColor = System.Drawing.Color.LightGray
                TextBoxMotherID.ReadOnly = True
                TextBoxMotherID.Enabled = False
                TextBoxMotherID.BackColor = System.Drawing.Color.LightGray
                TextBoxUUID.ReadOnly = True
                'Get XML
                TextBoxXML.Text = gArrPerson(3, iRow)
                ' Both change flags are cleared only after every box has been filled for this
                ' person.
                gbChanged = False
                gbSourceChanged = False
                giFocalRow = iRow
                'Need to work out the Enabled Status of btnBack and btnForward
                If gbArrowClickedForward Or gbArrowClickedBackward Then
                    btnForward.Enabled = False
                    If giPointer < garrVisitedPerson.GetUpperBound(0) Then
                        ' A nonzero row in the next slot means there is somewhere to go forward
                        ' to.
                        If garrVisitedPerson(giPointer + 1) Then
                            btnForward.Enabled = True
                        End If
                    End If
                    btnBack.Enabled = giPointer > 0
                    gbArrowClickedForward = False
                    gbArrowClickedBackward = False
                Else
                    ' A new visit is recorded only when it differs from the entry at the pointer,
                    ' so opening the same person again adds nothing. Zero marks an empty slot,
                    ' which is why rows counted from 1 can be stored here.
                    If garrVisitedPerson(giPointer) <> iRow Then
                        'Requires some logic when we have arrived here from a
                        'recently clicked person such as from ancestors, children, spouse, other, sources
                        giPointer += 1
                        ' The history is full, so the oldest entry is dropped. With upper bound 4,
                        ' pointer 4 and history [3,7,9,2,5], visiting row 8 gives [7,9,2,5,8] with
                        ' the pointer still at 4.
                        If giPointer > garrVisitedPerson.GetUpperBound(0) Then
                            'Shuffle down by one and set giPointer to be the last item
                            For j = 0 To garrVisitedPerson.GetUpperBound(0) - 1
                                garrVisitedPerson(j) = garrVisitedPerson(j + 1)
                            Next j
                            giPointer = garrVisitedPerson.GetUpperBound(0)
                        End If
                        garrVisitedPerson(giPointer) = iRow
                        ' Everything after the new entry is zeroed, so forward history is
                        ' discarded whenever a person is reached other than by the arrows.
                        For j = giPointer + 1 To garrVisitedPerson.GetUpperBound(0)
                            garrVisitedPerson(j) = 0
                        Next j
                        btnForward.Enabled = False
                        btnBack.Enabled = giPointer > 0
                    End If
                End If
                ProgressBar1.Visible = False
                btnStop.Visible = False
                gbStop = False
                'We need to make sure that the Sources tab is populated with the relevant links
                DataGridRowMove(-1)
                ' The XML view is refreshed only when the tab named TabPage8 is selected.
                If TabControl1.SelectedTab.Name = "TabPage8" Then
                    'The XML Box is visible, so populate it with this person's XML
                    ShowXML()
                End If
            End If
            ' This runs even when the move is refused because of unsaved changes.
            Call CloseForm("fAscendants")
        Catch ex As Exception
            MsgBox("DCP - " & Err.Description)
        End Try
        mbDoubleClickedPerson = False
    End Sub


    Public Sub ShowXML()
        'Pops the XML into a Web Browserto avoid ugly escaped characters
        Try
            Dim sEphemeral As String = "<!-- Read Only. To edit use the box below. -->"
            ' The custom fields are wrapped in a single CustomFields root so the file is one XML
            ' document. It is written to ephemeral.xml in the family folder and then shown in the
            ' browser.
            sEphemeral = sEphemeral & "<CustomFields>" & gArrPerson(3, giFocalRow) & "</CustomFields>"
            SaveEphemeral(sEphemeral)
            WebBrowser2.Navigate(gsFamilyPath & "ephemeral.xml")
        Catch ex As Exception
            ' Error 9 is a subscript out of range, for example when giFocalRow is past the end of
            ' gArrPerson. It is ignored without a message.
            If Err.Number = 9 Then
            Else
                MsgBox("Glitch in ShowXML - " & Err.Description & " " & Err.Number)
            End If
        End Try
    End Sub

    Private Sub GetFather(ByVal iRow As Integer)
        'TEXT - NO JUMPS POSSIBLE
        Try
            TextBoxFather.Text = ""
            TextBoxFatherRow.Text = ""
            If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub
            Dim i As Integer
            Dim iFather As Integer = GetInteger(gArrPerson(10, iRow))
            Dim sTitle As String = ""
            For i = 1 To gArrPerson.GetUpperBound(1)
                ' Parents are found by comparing the stored ID with column 0, not by row number.
                ' The first row with that ID wins, and TextBoxFatherRow keeps the row index it was
                ' found at.
                If Val(gArrPerson(0, i)) = iFather Then     'Replace ID with ROW
                    sTitle = gArrPerson(4, i) & " " & gArrPerson(2, i) & " " & GetYear(gArrPerson(7, i)) & "-" & GetYear(gArrPerson(9, i))
                    TextBoxFather.Text = sTitle
                    TextBoxFatherRow.Text = i
                    Exit For
                End If
            Next i
        Catch ex As Exception
            MsgBox(Err.Description, , "Get Father")
        End Try
    End Sub
    Private Sub GetMother(ByVal iRow As Integer)
        Try
            TextBoxMother.Text = ""
            TextBoxMotherRow.Text = ""
            If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub
            Dim i As Integer
            Dim iMother As Integer = GetInteger(gArrPerson(11, iRow))
            Dim sTitle As String = ""
            For i = 1 To gArrPerson.GetUpperBound(1)
                ' Like GetFather, this compares the ID in column 0 and takes the first match.
                If Val(gArrPerson(0, i)) = iMother Then     'Replace ID with ROW
                    sTitle = gArrPerson(4, i) & " " & gArrPerson(2, i) & " " & GetYear(gArrPerson(7, i)) & "-" & GetYear(gArrPerson(9, i))
                    TextBoxMother.Text = sTitle
                    TextBoxMotherRow.Text = i
                    Exit For
                End If
            Next i
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
End Class
