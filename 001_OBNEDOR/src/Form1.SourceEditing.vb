' Handles the source and media panel of the main form: linking local files or URLs to the current
' person, saving or undoing source edits, unlinking sources and removing the default picture,
' opening project notes and to-do files, and switching data sets. Two shared arrays hold the data,
' gArrSource and gArrLinkPersonSource, linked by the source id in column 0 of the first and column
' 1 of the second. Most handlers first refuse to run while gbChanged or gbSourceChanged is set, so
' edits must be saved or cancelled first. TidyUpSource prunes both arrays against the person array
' and the disk and writes them back to XML, and it runs after any unlink and after an add is
' cancelled. Option Compare Text makes every string "=" below case-insensitive, including URL and
' id matches.
Option Compare Text
Imports System.Windows.Forms
Imports System.IO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Public Source Event Handlers"
    ''' <summary>
    ''' Finds or creates a gArrSource row for strURL and a gArrLinkPersonSource row joining it to
    ''' the person shown, then opens a fresh fAddSource window on them. New rows are appended with
    ''' ReDim Preserve, which may only grow the last dimension, hence the (column, row) layout.
    ''' Because Option Compare Text applies, a URL differing only in letter case counts as already
    ''' present.
    ''' </summary>
    Private Sub AddURL(ByVal strURL As String)
        Try
            Dim bReuse As Boolean = False
            Dim bLink As Boolean = False

            'reuse the url if it is already in list elsewhere
            Dim lUpper As Long = gArrSource.GetUpperBound(1)
            Dim lSource As Long
            For lSource = 0 To lUpper
                If gArrSource(1, lSource) = strURL Then
                    MsgBox("This file is already linked to another person in OBNEDOR. It may already have notes about the file." _
                           & vbCrLf & "Please continue, and add notes about this person's link to the file.")
                    bReuse = True
                    Exit For
                End If
            Next

            ' Only one fAddSource window is open at a time.
            CloseForm("fAddSource")
            Dim FormNew As fAddSource = New fAddSource()
            FormNew.MdiParent = Me.MdiParent
            FormNew.Text = "Connecting to an URL"
            FormNew.Label1.Text = "URL"
            ' Saving as an id applies to local files and is disabled for a URL source.
            FormNew.btnSaveAsID.Enabled = False

            Dim iSource As Integer
            If bReuse Then
                iSource = lSource
            Else
                ' Appends a source row whose id is one more than GetMaxArray returns for column 0.
                ' For example, an upper bound of 7 and a highest id of 12 give row 8 with id 13.
                iSource = lUpper + 1
                ReDim Preserve gArrSource(3, iSource)
                gArrSource(0, iSource) = GetMaxArray(gArrSource, 0) + 1
                gArrSource(1, iSource) = strURL
                gArrSource(2, iSource) = "description of source"
            End If
            FormNew.TextBoxSourceID.Text = gArrSource(0, iSource)
            FormNew.TextBoxSourceFile.Text = gArrSource(1, iSource)
            FormNew.TextBoxSourceDescription.Text = gArrSource(2, iSource)
            FormNew.TextBoxFocalName.Text = TextBoxForename.Text + " " + TextBoxSurname.Text + " id" + TextBoxID.Text
            ' The form keeps the gArrSource row index it edits in Tag.
            FormNew.Tag = iSource

            'now look to see if there is a link person source thing from earlier...
            Dim iLinkSourcePerson As Integer
            lUpper = gArrLinkPersonSource.GetUpperBound(1)
            For lSource = 0 To lUpper
                ' A link row is reused only when both the person id and the source id match, so
                ' the same source can carry separate notes for each person.
                If gArrLinkPersonSource(0, lSource) = TextBoxID.Text _
                            And gArrLinkPersonSource(1, lSource) = FormNew.TextBoxSourceID.Text Then ' is it an existing link?
                    FormNew.TextBoxSourcePersonNotes.Text = gArrLinkPersonSource(2, lSource)
                    bLink = True
                    iLinkSourcePerson = lSource
                    Exit For
                End If
            Next

            If Not bLink Then
                iLinkSourcePerson = lUpper + 1
                ReDim Preserve gArrLinkPersonSource(3, iLinkSourcePerson)
                gArrLinkPersonSource(0, iLinkSourcePerson) = TextBoxID.Text
                gArrLinkPersonSource(1, iLinkSourcePerson) = FormNew.TextBoxSourceID.Text
                gArrLinkPersonSource(2, iLinkSourcePerson) = "description of link"
                ' Column 3 stamps the new link with the current time and gsMarkBy.
                gArrLinkPersonSource(3, iLinkSourcePerson) = Format(Now(), "yyyy-MM-dd HH:mm:ss") + " by: " + gsMarkBy
            End If
            FormNew.TextBoxPersonID.Text = TextBoxID.Text
            ' The form receives the link row index directly, so it does not have to search for it.
            FormNew.TextBoxLinkRow.Text = iLinkSourcePerson ' find this to save a .Find() in the new box which is probably obsolete.
            FormNew.TextBoxSourcePersonNotes.Text = gArrLinkPersonSource(2, iLinkSourcePerson)

            FormNew.StartPosition = FormStartPosition.CenterScreen
            FormNew.Show()

        Catch ex As Exception
            MsgBox("Can't add a source at this moment.", vbInformation, "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the panel's file name and caption into the gArrSource row named by TextBoxSourceRow,
    ''' and its link notes into the gArrLinkPersonSource row named by TextBoxLinkPersonSourceRow. It
    ''' saves to XML before reloading, so the redisplay reads the stored values. Any failure,
    ''' including a non-numeric row box or an empty grid, ends in the same message.
    ''' </summary>
    Private Sub btnSaveSource_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveSource.Click
        'save the changes on screen to the gArrSource array and also to the SourceXML file on disk. 
        Try

            'save the picture file name for an find in the idbox code
            gstrLastPictureID = DataGridViewSource.CurrentRow.Cells(0).Value
            ' btnFind.Tag carries the grid row's first cell, so a later find can return to it.
            btnFind.Tag = gstrLastPictureID

            Dim iSourceRow As Integer = GetInteger(TextBoxSourceRow.Text)
            gArrSource(1, iSourceRow) = TextBoxSourceFile.Text
            gArrSource(2, iSourceRow) = TextBoxSourceCaption.Text
            gArrLinkPersonSource(2, GetInteger(TextBoxLinkPersonSourceRow.Text)) = TextBoxLinkPersonSource.Text
            SaveSourceXML()
            gbSourceChanged = False
            btnSaveSource.Enabled = False
            btnSaveSource.BackColor = SystemColors.Control
            btnUndoSource.Enabled = False
            btnUndoSource.BackColor = SystemColors.Control

            ' GetSource reloads the current person's sources, then the previously selected grid
            ' row is selected again.
            GetSource(CInt(TextBoxCurrentRow.Text))
            Dim iRow As Integer = TextBoxDataGridViewSourceRow.Text
            DataGridViewSource.Rows(iRow).Selected = True
            DataGridRowMove(iRow)

        Catch ex As Exception
            MsgBox("SaveSource couldn't save the file.", vbExclamation, "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Writes nothing to the arrays. It drops the panel's edits by clearing gbSourceChanged and the
    ''' button states, then moves to the same grid row again.
    ''' </summary>
    Private Sub btnUndoSource_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUndoSource.Click
        'undo changes to current source
        Try
            If gbChanged Then
                MsgBox("Please cancel changes in the other panel first.", vbOKOnly, "OBNEDOR")
                Exit Sub
            End If
            gbSourceChanged = False
            btnSaveSource.Enabled = False
            btnSaveSource.BackColor = SystemColors.Control
            btnUndoSource.Enabled = False
            btnUndoSource.BackColor = SystemColors.Control

            Dim iRow As Integer = TextBoxDataGridViewSourceRow.Text
            DataGridViewSource.Rows(iRow).Selected = True
            DataGridRowMove(iRow)

        Catch ex As Exception
            MsgBox(Err.Description, vbOKOnly, "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Reuses the shared three-button dialog for adding media: Local, URL (with a text box in place
    ''' of the second label) and Cancel. The dialog's answer arrives through gsDialogueReturn, and
    ''' the URL through gsURL.
    ''' </summary>
    Private Sub HandleAddSourceButton()
        Try

            fDialogue3Buttons.Text = "Add Media"
            fDialogue3Buttons.Button1.Enabled = True
            fDialogue3Buttons.Button2.Enabled = True
            fDialogue3Buttons.Button3.Enabled = True
            fDialogue3Buttons.Button1.Text = "Local"
            fDialogue3Buttons.Label1.Text = "Add a link to a file on your PC"
            fDialogue3Buttons.Label1.Enabled = fDialogue3Buttons.Button1.Enabled
            fDialogue3Buttons.Button2.Text = "URL"
            fDialogue3Buttons.Label2.Visible = False
            fDialogue3Buttons.TextBox2.Visible = True
            fDialogue3Buttons.TextBox2.Text = "Paste an URL in here and click the URL button"
            fDialogue3Buttons.Label2.Enabled = fDialogue3Buttons.Button2.Enabled
            fDialogue3Buttons.Button3.Text = "Cancel"
            fDialogue3Buttons.Label3.Text = "Make no changes"
            fDialogue3Buttons.ShowDialog()

            ' gsDialogueReturn is set by the dialog; Cancel, or any other value, falls through
            ' with no change. After an Add, fAddSource's Save or Cancel decides what is kept, so
            ' tidying, which saves, runs only for the other choices.
            Select Case gsDialogueReturn
                Case "AddSource"
                    AddSource("Link")
                Case "AddURL"
                    AddURL(gsURL)
                Case Else
                    TidyUpSource()
            End Select

        Catch ex As Exception
            MsgBox(Err.Description, vbOKOnly, "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' The Yes result leads to the local-file or URL choice and No to adding the default picture.
    ''' Any other result, such as closing the dialog, does nothing.
    ''' </summary>
    Private Sub btnAddSource_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddSource.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", vbOKOnly, "OBNEDOR")
                Exit Sub
            End If

            Dim iDialogueReturn As Integer = fAddSourceDialog.ShowDialog()
            ' The dialog is disposed after each use, so the default instance is rebuilt on the
            ' next click.
            fAddSourceDialog.Dispose()

            Select Case iDialogueReturn
                Case DialogResult.Yes ' add source of file or URL
                    HandleAddSourceButton()

                Case DialogResult.No
                    AddSource("Default") ' add source of default picture

            End Select

        Catch ex As Exception
            MsgBox(Err.Description, vbOKOnly, "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Unlinks by blanking the person id and source id of the current link row. The row stays in
    ''' the array, and TidyUpSource then drops any source no longer linked to anyone and saves both
    ''' files. Row 0, and a row box that gives 0, are never unlinked.
    ''' </summary>
    Private Sub DeleteSource()
        Try
            Dim iSource As Integer = GetInteger(TextBoxLinkPersonSourceRow.Text)
            If iSource > 0 Then
                gArrLinkPersonSource(0, iSource) = ""
                gArrLinkPersonSource(1, iSource) = ""
                TidyUpSource()
                ' Reloads the current person so the panel no longer shows the unlinked source.
                DoubleClickPerson(TextBoxCurrentRow.Text, 0)
            End If
        Catch ex As Exception
            MsgBox("An error occurred trying to remove the link to the source file.", vbOKOnly, "OBNEDOR")
        End Try
    End Sub


    ''' <summary>
    ''' Sets up the three-button dialog for removal. Unlink is enabled only when a source file name
    ''' is shown, and Remove Default only when PictureBox1 holds an image.
    ''' </summary>
    Private Sub btnDeleteSource_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteSource.Click
        If gbChanged Or gbSourceChanged Then
            MsgBox("You cannot carry on until your earlier changes have been saved or cancelled.", _
                   vbOKOnly, "OBNEDOR")
            Exit Sub
        End If

        Try

            fDialogue3Buttons.Text = "Remove or Unlink Media"
            ' Len of an empty box is 0, which CBool turns into False.
            fDialogue3Buttons.Button1.Enabled = CBool(Len(TextBoxSourceFile.Text))

            fDialogue3Buttons.Button2.Enabled = Not IsNothing(PictureBox1.Image)
            fDialogue3Buttons.Button3.Enabled = True
            fDialogue3Buttons.Button1.Text = "Unlink"
            fDialogue3Buttons.Label1.Text = "Remove the link to the current source file"
            fDialogue3Buttons.Label1.Enabled = fDialogue3Buttons.Button1.Enabled
            fDialogue3Buttons.Button2.Text = "Remove Default"
            fDialogue3Buttons.Label2.Visible = True
            fDialogue3Buttons.Label2.Text = "Remove current default picture"
            fDialogue3Buttons.TextBox2.Visible = False
            fDialogue3Buttons.Label2.Enabled = fDialogue3Buttons.Button2.Enabled
            fDialogue3Buttons.Button3.Text = "Cancel"
            fDialogue3Buttons.Label3.Text = "Make no changes"
            fDialogue3Buttons.ShowDialog()

            Select Case gsDialogueReturn
                Case "DeleteSource"
                    DeleteSource()

                Case "DeleteDefault"

                    If MsgBox("Remove the default picture?", vbQuestion + vbOKCancel, "OBNEDOR") <> vbOK _
                                Then Exit Sub
                    Dim msg As String = "You are about to remove the picture on the Family tab?"
                    ' Tab index 2 gets a second, stronger warning before the picture is removed.
                    If TabControl1.SelectedIndex = 2 Then
                        If MsgBox(msg, vbQuestion + vbCritical + vbOKCancel, "Remove default picture?") = vbCancel Then Exit Sub
                    End If

                    ' The image is released before the file on disk is touched.
                    PictureBox1.Image.Dispose()
                    PictureBox1.Image = Nothing
                    Dim sBase As String = PictureBox1.Tag.ToString

                    ' Builds FullName plus Extension, so a Tag of C:\p\a.jpg gives C:\p\a.jpg.jpg.
                    ' Any such file is deleted, and the Tag file is then renamed to Name plus
                    ' Extension, a.jpg.jpg, in the same folder.
                    Dim sFile As String = My.Computer.FileSystem.GetFileInfo(sBase).FullName + _
                                          My.Computer.FileSystem.GetFileInfo(sBase).Extension
                    If My.Computer.FileSystem.FileExists(sFile) Then My.Computer.FileSystem.DeleteFile(sFile)
                    sFile = My.Computer.FileSystem.GetFileInfo(sBase).Name + _
                                          My.Computer.FileSystem.GetFileInfo(sBase).Extension
                    My.Computer.FileSystem.RenameFile(sBase, sFile)

            End Select
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Makes four passes, each skipping row 0. First it blanks sources whose local file is missing.
    ''' Next it unlinks links to missing people and saves. Then it blanks sources no live link uses
    ''' and saves. Last it unlinks links to blanked or missing sources and saves. The order matters
    ''' because each pass reads the blanks left by the one before it. Rows are blanked, never
    ''' removed, so array indices held elsewhere stay valid.
    ''' </summary>
    Private Sub TidyUpSource()
        Try
            Dim i As Integer

            'tidy up the sources array by blanking out any sources in which the local file does not exist.

            For i = 1 To gArrSource.GetUpperBound(1)
                Dim strFile As String = gArrSource(1, i)

                Dim strTest As String = Strings.Left(strFile, 4)
                ' A case-insensitive prefix test; any file name starting with http is also treated
                ' as a URL.
                If strTest = "www." Or strTest = "http" Then Continue For ' source is an URL so leave it alone.

                ' Accepts both absolute paths and paths relative to gsFamilyPath.
                If My.Computer.FileSystem.FileExists(strFile) Or _
                        My.Computer.FileSystem.FileExists(gsFamilyPath + strFile) Then
                    ' do nothing
                Else
                    '  blank out the source 
                    gArrSource(0, i) = ""
                    gArrSource(1, i) = ""
                End If
            Next

            ' A person id found in no gArrPerson row leaves i one past the upper bound, because
            ' the loop ends without Exit For; that link's person id is then blanked.
            For s As Integer = 1 To gArrLinkPersonSource.GetUpperBound(1)
                For i = 1 To gArrPerson.GetUpperBound(1)
                    If gArrLinkPersonSource(0, s) = gArrPerson(0, i) Then
                        Exit For
                    End If
                Next
                If i > gArrPerson.GetUpperBound(1) Then gArrLinkPersonSource(0, s) = ""
            Next
            SaveLinkPeopleSourcesXML()

            For s As Integer = 1 To gArrSource.GetUpperBound(1)
                For i = 1 To gArrLinkPersonSource.GetUpperBound(1)
                    ' A source survives only if some link row names it and still has a person id.
                    If gArrSource(0, s) = gArrLinkPersonSource(1, i) And gArrLinkPersonSource(0, i) <> "" Then
                        Exit For
                    End If
                Next
                ' Turns absolute paths inside the family links folder into relative ones. With
                ' gsFamilyPath C:\F\ (5 characters), C:\F\links\a.jpg matches its first 10
                ' characters and becomes links\a.jpg.
                If Strings.Left(gArrSource(1, s), Len(gsFamilyPath) + 5) = gsFamilyPath + "links" Then ' this gives circularity
                    gArrSource(1, s) = Mid(gArrSource(1, s), Len(gsFamilyPath) + 1)
                End If
                If i > gArrLinkPersonSource.GetUpperBound(1) Then
                    gArrSource(0, s) = "" : gArrSource(1, s) = ""
                End If
            Next
            SaveSourceXML()

            For s As Integer = 1 To gArrLinkPersonSource.GetUpperBound(1)
                For i = 1 To gArrSource.GetUpperBound(1)
                    ' A blanked source id never satisfies this test, so links to blanked sources
                    ' are caught too.
                    If gArrLinkPersonSource(1, s) = gArrSource(0, i) And gArrSource(0, i) <> "" Then
                        Exit For
                    End If
                Next
                If i > gArrSource.GetUpperBound(1) Then gArrLinkPersonSource(0, s) = ""
            Next
            SaveLinkPeopleSourcesXML()


        Catch ex As Exception
            ' On OK the error is passed to SendError with the form name and error number.
            If MsgBox(Err.Description + ERRORSUFFIX, _
                      vbCritical + vbQuestion + vbOKCancel, "Whoops! an error has occurred") = vbOK Then _
                       SendError(Me.Name, Err.Description, Err.Number)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by the project-notes and to-do menu items. The menu item's text decides which one is
    ''' meant. The file names remembered in projectfile.cnf seed the open dialog, the chosen file
    ''' opens in its default program, and both names are written back.
    ''' </summary>
    Private Sub ProjectNotesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ToolStripMenuItemProjectNotes.Click, _
        ToolStripMenuItemToDoList.Click
        ' OBNEDOR uses default file program to open project notes file, project file, note file ....
        Try
            Dim strSender As String = sender.ToString()
            Dim strProjectNotes As String = "ProjectNotes.txt"
            Dim strToDo As String = "ToDo.txt"
            Dim strProjectToDo As String
            ' ToString of a menu item gives its text, so any text containing "Project" picks the
            ' notes file and anything else picks the to-do file.
            If InStr(strSender, "Project", CompareMethod.Text) Then
                strProjectToDo = "project"
            Else
                strProjectToDo = "todo"
            End If

            If File.Exists(gsFilePath + "projectfile.cnf") Then
                ' File number 1 is used for the whole read and closed before the config is
                ' rewritten.
                FileOpen(1, gsFilePath + "projectfile.cnf", OpenMode.Input)
                Do While Not EOF(1)
                    Dim s As String = LineInput(1) ' loop thru the program file, line by line
                    Dim equals As Integer = InStr(1, s, "=", CompareMethod.Text)
                    If equals > 1 Then ' read the file title from the projectfile.cnf file
                        If InStr(Mid(s, 1, equals - 1), "ProjectNotes", CompareMethod.Text) Then
                            strProjectNotes = Trim(Mid(s, equals + 1)) ' return the file title to strProjectNotes
                        End If
                        If InStr(Mid(s, 1, equals - 1), "ToDo", CompareMethod.Text) Then
                            strToDo = Trim(Mid(s, equals + 1)) ' return the file title to strToDo
                        End If
                    End If
                Loop
                FileClose(1)
            Else 'projectfile.cnf does not exist so this must be the first time, show a helpful message
                MsgBox("You have not previously opened Project File or ToDo File. These can be anywhere on your PC. Once you have chosen these files they will be the default choices here.", vbInformation, "OBNEDOR")
            End If
            OpenFileDialog1.InitialDirectory = gsFilePath + "project\"
            If strProjectToDo = "project" Then
                OpenFileDialog1.FileName = strProjectNotes ' works when available
            Else
                OpenFileDialog1.FileName = strToDo
            End If
            OpenFileDialog1.Filter = "All files (*.*)|*.*|Document files (*.doc;*.rtf)|*.doc;*.rtf|Text files (*.txt)|*.txt"
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If strProjectToDo = "project" Then
                    strProjectNotes = OpenFileDialog1.FileName
                    Process.Start(strProjectNotes)
                Else
                    strToDo = OpenFileDialog1.FileName
                    Process.Start(strToDo)
                End If
            Else ' cancel
                ' Cancelling leaves projectfile.cnf untouched.
                Exit Sub
            End If
            Try
                ' Clears attributes such as read-only before overwriting. An error here, such as
                ' the file not existing on first use, is ignored.
                SetAttr(gsFilePath + "projectfile.cnf", FileAttribute.Normal)
            Catch ex As Exception
            End Try
            ' Rewrites the whole file with both entries, so the one not chosen keeps its earlier
            ' or default value.
            My.Computer.FileSystem.WriteAllText(gsFilePath + "projectfile.cnf", "ProjectNotes=" + strProjectNotes + vbNewLine + "ToDo=" + strToDo, False)

        Catch ex As Exception
            MessageBox.Show("Unrecognised file type. It couldn't be opened by OBNEDOR.", "OBNEDOR")
        End Try
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) _
            Handles PictureBox1.DoubleClick

        Try
            ' An empty or missing Tag has length 0, so nothing is opened.
            If Len(PictureBox1.Tag) Then Process.Start(PictureBox1.Tag)
        Catch
            MsgBox("Can't enlarge this picture.", vbInformation, "OBNEDOR")
        End Try
    End Sub

    Private Sub PictureBoxSource_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) _
            Handles PictureBoxSource.DoubleClick

        Try
            ' With no Tag set, Process.Start fails and the same message is shown.
            Process.Start(PictureBoxSource.Tag)
        Catch
            MsgBox("Can't enlarge this picture.", vbInformation, "OBNEDOR")
        End Try
    End Sub

#End Region

    Private Sub SeePictureFilesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItemSeePictureFiles.Click
        ' Shows the default frmOpenFile instance, titled with the current data set's links folder.
        frmOpenFile.Text = "Picture and source files in your " & gsFamilyName & "\links folder"
        frmOpenFile.Show()

    End Sub


#Region "Miscellaneous Menu Item Event Handlers"



    ''' <summary>
    ''' Switches the active data set, then rebuilds the form from disk through StartFromScratch.
    ''' </summary>
    Private Sub ChangeDataSet(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripCboNames.SelectedIndexChanged
        'reset the form and fill it with the data from the selected Data Set 
        'change selection of Data Set, and reload the data from disk
        Try
            If gbChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", vbOKOnly, "OBNEDOR")
                Exit Sub
            End If

            ' OpenForms by name returns one matching window at a time, so the loop repeats until
            ' no fAscendants window remains.
            While Not My.Application.OpenForms("fAscendants") Is Nothing
                My.Application.OpenForms("fAscendants").Close()
            End While
            DestroyEmptyLock()
            ' Clearing giFocalRow stops the old data set's focal row from being written into the
            ' new one.
            giFocalRow = -1 ' to avoid primary link form locking overwriting id of old default person even if their person is not in the dataset
            Select Case ToolStripCboNames.Text
                ' Sample_Data and CherishedData get their own label text and colour; any other
                ' name is used as typed, on white.
                Case "Sample_Data"
                    gsFamilyName = "Sample_Data"
                    lblLive.Text = "Sample Data"
                    lblLive.BackColor = Color.LightGreen
                    ToolStripCboNames.BackColor = Color.LightGreen
                Case "CherishedData"
                    gsFamilyName = "CherishedData"
                    lblLive.Text = "Cherished Data"
                    lblLive.BackColor = Color.Yellow
                    ToolStripCboNames.BackColor = Color.Yellow
                Case Else
                    gsFamilyName = ToolStripCboNames.Text
                    lblLive.Text = gsFamilyName
                    lblLive.BackColor = Color.White
                    ToolStripCboNames.BackColor = Color.White
            End Select

            StartFromScratch() ' begin again

            TextBoxForename.Select()
            ' Puts the caret at the start of the forename box.
            TextBoxForename.Select(0, 0)

            ' Empties the alternate family arrays, lookup dictionary and name after the reload, so
            ' nothing from the previous data set remains.
            ReDim gArrPersonAltFamily(0, 0) : ReDim garrID2RowAltFamily(0)
            dictAltFamilyRowFromUUID.Clear() : gsFamilyNameAltFamily = ""

        Catch ex As Exception
            MsgBox(Err.Description, vbOKOnly, "OBNEDOR")
        End Try

    End Sub



#End Region


End Class
