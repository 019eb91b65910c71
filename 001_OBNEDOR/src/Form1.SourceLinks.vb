' Handlers for a person form: adding an unconnected person, deleting the focal person, choosing
' the opening person, unlocking the parent ID boxes, menu actions, and showing or attaching source
' files. Most handlers first refuse to run while gbChanged or gbSourceChanged is set. The data
' lives in shared 2-D arrays indexed (column, row), such as gArrPerson, gArrMarriage, gArrOther,
' gArrSource and gArrLinkPersonSource, and changes are written back through the Save*XML routines.
' Option Compare Text makes =, Left(...) = and Select Case string tests case-insensitive, but .NET
' StartsWith/EndsWith calls stay case-sensitive.
Option Compare Text

Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in a fixed order: the pending-change guard, the trial-size check, two confirmations,
    ''' then a fresh add-person dialog opened with the next free ID.
    ''' </summary>
    Private Sub btnOtherNotRelated_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOtherNotRelated.Click
        '
        '***************************************************************************************************
        'Procedure:   btnOtherNotRelated_Click
        'Date:        27-Dec-09
        'Description: Allows a person to be added as an unconnected person
        '***************************************************************************************************
        '
        Dim iNewID As Integer
        Dim iResult1 As Integer
        Dim ifrmChildAddPerson As fclsChildAddPerson
        '
        Try
            '
            '---- no changes must be pending
            If gbChanged Or gbSourceChanged Then
                ' Exits before anything is read, so the arrays never change while edits are
                ' unsaved.
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, MB)
                Exit Sub
            End If
            '
            If Not gbLicensed Then
                ' GetUpperBound(1) is the highest row index. With rows 0 to 9 (upper bound 9), the
                ' licence notice appears and the add continues. At 10 or more, the limit message
                ' appears and the sub exits.
                If gArrPerson.GetUpperBound(1) < 10 Then
                    MsgBox(sNOTLICENSED, MsgBoxStyle.Information, MB)
                Else
                    '
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & _
                            vbNewLine & vbNewLine & "By upgrading you will receive a Key Code that will remove these limitations." & _
                            vbNewLine & vbNewLine & "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, MB)
                    Exit Sub
                    '
                End If
            End If
            '
            iResult1 = MsgBox("Only use this option if the person you are adding HAS NO RELATIONSHIP with any other person in this family." & _
                     vbNewLine & "Your safest option is to cancel - unless you really intend to add an unconnected person.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel)
            ' The first prompt is OK/Cancel. The second is Yes/No with No as the default button,
            ' so pressing Enter there declines.
            If iResult1 = MsgBoxResult.Cancel Then Exit Sub
            '
            iResult1 = MsgBox("This option is for advanced users who expect to connect this person later." & _
                        vbNewLine & "Do you really intend to add an unconnected person.", MsgBoxStyle.Information + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2)
            If iResult1 = MsgBoxResult.No Then Exit Sub
            '
            '---- Close it and reopen it
            CloseForm("fclsChildAddPerson")
            '
            ifrmChildAddPerson = New fclsChildAddPerson
            '
            iNewID = GetMaxPerson(0) + 1
            ' The new ID is one more than the largest value GetMaxPerson(0) returns, so a highest
            ' ID of 57 gives 58. The Integer is converted implicitly to text for the box.
            ifrmChildAddPerson.TextBoxNewID.Text = iNewID
            ' The mode string is set before ShowDialog so the dialog has it when it opens.
            ifrmChildAddPerson.pstrOpenArgs = "other"
            '
            ifrmChildAddPerson.Top = Me.Top + 50
            ifrmChildAddPerson.Left = Me.Left + 50
            ' Opens 50 pixels below and right of this form. ShowDialog blocks until the dialog
            ' closes.
            ifrmChildAddPerson.ShowDialog()
            '
        Catch ex As Exception
            ' Err.Description holds the message of the exception just caught.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
        End Try
        '
    End Sub

    Private Sub lblHasNotes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblHasNotes.Click
        '
        '***************************************************************************************************
        'Procedure:   lblHasNotes_Click
        'Date:        03-Jan-2010
        'Description: Swap to Notes tab
        '***************************************************************************************************
        '
        TabControl1.SelectTab(1)            'Go to Notes tab
        ' After switching to tab index 1, a zero selection length stops the notes text from
        ' appearing highlighted.
        TextBoxNotes.SelectionLength = 0
        '
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        '
        '***************************************************************************************************
        'Procedure:   btnDelete_Click
        'Date:        31-Dec-09
        'Description: Delete a person
        'Modification history:
        '
        ' Date          Reason
        ' 16-Mar-13     After delete, start from scratch
        ' 10Feb14       Remove ID from spouse/children
        '***************************************************************************************************
        '
        Dim i As Integer
        Dim iResult1 As Integer
        Dim sID As String
        '
        Try
            '
            '---- no changes must be pending
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, MB)
                Exit Sub
            End If
            '
            iResult1 = MsgBox("Are you sure you want to delete " & TextBoxName.Text & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, _
                                 "OBNEDOR - Delete")
            If iResult1 = MsgBoxResult.No Then Exit Sub
            ' A second confirmation. Answering No to either prompt leaves every array untouched.
            If MsgBox("Are you absolutely sure? This action cannot be undone.", MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, MB) = MsgBoxResult.No Then Exit Sub
            '
            sID = gArrPerson(0, giFocalRow)
            '
            '--- if the person to be Deleted is also a child or spouse, remove the ID
            For i = 1 To gArrPerson.GetUpperBound(1)
                ' sID is read before any blanking, so the focal row's ID is still present. The
                ' sweep starts at row 1, so row 0 is never scanned. Any other person whose column
                ' 10 or 11 equals the ID, for example "42", has that column set to "" so no
                ' dangling reference is left.
                If gArrPerson(10, i) = sID Then gArrPerson(10, i) = ""
                If gArrPerson(11, i) = sID Then gArrPerson(11, i) = ""
            Next
            '
            '----
            For i = 1 To gArrMarriage.GetUpperBound(1)
                ' Marriage rows naming the person in column 1 or 2 are marked removed by clearing
                ' their ID in column 0, so the array keeps its size. Each array is saved straight
                ' after its own sweep.
                If gArrMarriage(1, i) = sID Or gArrMarriage(2, i) = sID Then gArrMarriage(0, i) = ""
            Next
            SaveMarriageXML()
            '
            '----
            For i = 1 To gArrOther.GetUpperBound(1)
                ' The same clear-the-ID rule is applied to gArrOther, keyed on columns 1 and 2.
                If gArrOther(1, i) = sID Or gArrOther(2, i) = sID Then gArrOther(0, i) = ""
            Next
            SaveOtherXML()
            '
            '---- Deletion of Person comes last
            gArrPerson(0, giFocalRow) = ""
            ' The person row is blanked and saved only after the related arrays, so those sweeps
            ' could still match sID. TidyUpSource then runs against the saved state, and
            ' StartFromScratch resets the display.
            SavePersonXML()
            ' drops the links of people who no longer exist
            TidyUpSource()
            '
            StartFromScratch()
            '
        Catch ex As Exception
            ' Any exception in the sequence stops the remaining steps. Arrays already saved stay
            ' saved.
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
        End Try
        '
    End Sub

    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        '
        '***************************************************************************************************
        'Procedure:   btnStart_Click
        'Date:        04-Jan-2010
        'Description: Name the current person as the start of the database
        '***************************************************************************************************
        '
        Dim iResult1 As Integer
        Dim sMessage As String
        '
        Try
            '
            '---- no changes must be pending
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, MB)
                Exit Sub
            End If
            '
            'The person is appointed to be the Start Person for the current family
            '
            sMessage = "Set this person as the person you always start with." & vbCrLf & vbCrLf & "You can set the style of your opening screen using Tools > Options > Start  "
            iResult1 = MsgBox(sMessage, MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "Set opening person")
            If iResult1 = MsgBoxResult.Ok Then
                ' Only an OK answer stores the current ID and family name and persists them with
                ' WriteConfigFile. TextBoxID.Text is converted implicitly to the Integer global,
                ' so non-numeric text would raise and land in the Catch.
                giStartPersonID = TextBoxID.Text
                gsStartFamilyName = gsFamilyName
                WriteConfigFile()
                '
            End If
            '
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
        End Try
        '
    End Sub

    Private Sub btnChangeFather_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeFather.Click
        '
        '***************************************************************************************************
        'Procedure:   btnChangeFather_Click
        'Date:        11-Jan-2010
        'Description: Change the ID of the person father to another ID
        '***************************************************************************************************
        '
        Dim iResult1 As Integer
        Dim sMessage As String
        '
        Try
            '
            '---- no changes must be pending
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, MB)
                Exit Sub
            End If
            '
            sMessage = "Be aware that a mistake here will have serious consequences - your tree will be WRONG!" & vbCrLf & vbCrLf & _
                           "This option is only appropriate if the father of this person is already in the database." & vbCrLf & vbCrLf & _
                            "Do you want to change the ID of this person's father?"
            iResult1 = MsgBox(sMessage, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, MB)
            If iResult1 = MsgBoxResult.Yes Then
                ' Only the box is unlocked: writable, enabled and white so it looks editable. The
                ' father's ID itself changes only when the user edits it, which later sets the
                ' change flags.
                TextBoxFatherID.ReadOnly = False
                TextBoxFatherID.Enabled = True
                TextBoxFatherID.BackColor = Color.White
            End If
            '
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
        End Try
        '
    End Sub
    Private Sub btnChangeMother_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChangeMother.Click
        '
        '***************************************************************************************************
        'Procedure:   btnChangeMother_Click
        'Date:        11-Jan-2010
        'Description: Change the ID of the person mother to another ID
        '***************************************************************************************************
        '
        Dim iResult1 As Integer
        Dim sMessage As String
        '
        Try
            '
            '---- no changes must be pending
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, MB)
                Exit Sub
            End If
            '
            sMessage = "Be aware that a mistake here will have serious consequences - your tree will be WRONG!" & vbCrLf & vbCrLf & _
                           "This option is only appropriate if the mother of this person is already in the database." & vbCrLf & vbCrLf & _
                            "Do you want to change the ID of this person's mother?"
            iResult1 = MsgBox(sMessage, MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, MB)
            If iResult1 = MsgBoxResult.Yes Then
                ' Mirrors the father handler for the mother ID box.
                TextBoxMotherID.ReadOnly = False
                TextBoxMotherID.Enabled = True
                TextBoxMotherID.BackColor = Color.White
            End If
            '
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
        End Try
        '
    End Sub

    Private Sub btbHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '
        '***************************************************************************************************
        'Procedure:   btbHelp_Click
        'Date:        07-Dec-2010
        'Description: show the help screen
        '***************************************************************************************************
        '

        Try
            ' Any open help form is closed first, so only one instance exists, then a new one is
            ' shown modally.
            CloseForm("frmHelp")
            Dim ihelp As frmHelp
            ihelp = New frmHelp
            '
            ihelp.ShowDialog()
            '
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
        '
    End Sub

    '------- File Menu   --------
    Private Sub CloseMe(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExit.Click
        ' Closes this form through the shared CloseForm routine, passing its own name.
        CloseForm(Me.Name)
    End Sub

    Private Sub ShowAbout(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemAbout.Click
        '
        Try
            '
            fAboutBox1.Top = Me.Top + 50
            ' The shared about box is placed 50 pixels offset from this form and shown modally.
            fAboutBox1.Left = Me.Left + 50
            fAboutBox1.ShowDialog()
            '
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, MB)
        End Try
        '
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            '
            HelpProvider1.HelpNamespace = gsFilePath & "obnedor_help.pdf"
            ' The help path is the PDF in gsFilePath. Setting HelpNamespace here is what points
            ' the index handler at that file.
            Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
            '
        Catch
            ' Err.Number is passed as the message box title.
            MsgBox(Err.Description, , Err.Number)
        End Try

    End Sub

    ''' <summary>
    ''' Uses whatever HelpNamespace currently holds. It points at the PDF only once the contents
    ''' handler has run.
    ''' </summary>
    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '
        Help.ShowHelpIndex(Me, HelpProvider1.HelpNamespace)
        '
    End Sub

    ''' <summary>
    ''' Refreshes the source panel for one grid row in three guarded stages: pick the row, show its
    ''' file, scroll it into view. Save and Undo always end disabled.
    ''' </summary>
    Private Sub DataGridRowMove(Optional ByVal iCurrentRow As Integer = -1)
        '
        '***************************************************************************************************
        'Procedure:   DataGridRowMove
        'Date:        January 2010
        'Modification history:
        '
        ' Date          Reason
        ' 30Aug11       Add protection routine to prevent "operation conflict" i.e. if the
        '               clicks come too fast.
        '***************************************************************************************************
        '
        Dim sPicFile As String
        ' The extension is read from grid column 2 rather than from the file name, and chooses
        ' between the image and non-image branches.
        Dim sUploadExt As String
        ' iFirstEntry is Static, so a row found by ID survives between calls and is handed out
        ' once to a later call made without a row.
        Static iFirstEntry As Integer = -1
        '
        Dim iRelatedPerson As Integer
        '
        Try
            '
            '*** highlight the row with the last picture ID and focus on that one
            '
            If DataGridViewSource.RowCount < 1 Then Exit Sub
            '
            btnSeeFile.Visible = False
            ' Both buttons start hidden and are shown again only by the branches that need them.
            btnSeeOthersLinkedToSource.Visible = False
            '
            If DataGridViewSource.Rows.Count > 0 Then
                ' "-2" means no pending ID. The pending value is copied and reset before the
                ' search, so it is used once, whether or not a matching row exists.
                If gstrLastPictureID <> "-2" Then
                    Dim sLastID As String = gstrLastPictureID
                    gstrLastPictureID = "-2"
                    For i1 As Integer = 0 To DataGridViewSource.Rows.Count - 1
                        ' Trace: with grid IDs "12","17" and gstrLastPictureID "17", row 1 is
                        ' selected and iFirstEntry becomes 1. A later call with no row and no
                        ' pending ID then gets row 1 and resets iFirstEntry to -1.
                        If DataGridViewSource.Rows(i1).Cells.Item(0).Value = sLastID Then
                            iCurrentRow = DataGridViewSource.Rows(i1).Index
                            DataGridViewSource.Rows(iCurrentRow).Selected = True
                            iFirstEntry = iCurrentRow
                            Exit For
                        End If
                    Next
                End If
            Else
                ' Unreachable while the RowCount guard above has already exited on an empty grid.
                iFirstEntry = -1
            End If
            '
            If iCurrentRow = -1 Then    'for unlucky clicks
                ' A caller with no row first takes the remembered entry, which is consumed here.
                iCurrentRow = iFirstEntry
                iFirstEntry = -1
            End If
            '
            If iCurrentRow = -1 Then
                ' Last fallback is the grid's current row. If CurrentRow is Nothing, the error
                ' raised here is number 91, which the Catch below suppresses.
                iCurrentRow = DataGridViewSource.CurrentRow.Index
                DataGridViewSource.Rows(iCurrentRow).Selected = True
            End If
            '
            If gbSourceChanged Then
                ' Exits before the panel is refreshed, so unsaved source edits are not
                ' overwritten.
                MsgBox("Please save or cancel changes.", MsgBoxStyle.OkOnly, MB)
                Exit Sub
            End If
            '
            '---- change selection color to match the non-selected rows - otherwise it looks like the wrong row is selected
            DataGridViewSource.RowsDefaultCellStyle.SelectionBackColor = Color.AntiqueWhite
            ' Selected rows are drawn in the same colours the handler's comment gives for
            ' unselected ones, so the highlight does not mislead.
            DataGridViewSource.RowsDefaultCellStyle.SelectionForeColor = Color.Blue
            '
            If DataGridViewSource.RowCount < iCurrentRow + 1 Then
                ' An index past the end falls back to row 0. For example, 3 rows and index 5 gives
                ' 3 < 6, so row 0. iRelatedPerson then stays 0, hiding the linked-people button.
                iCurrentRow = 0
            Else
                ' Column 6 holds the number of people linked to this source. CInt raises on
                ' non-numeric text.
                iRelatedPerson = CInt(DataGridViewSource.Rows(iCurrentRow).Cells(6).Value)
            End If
            '
            TextBoxSourceCaption.Enabled = True
            If iRelatedPerson > 1 Then
                ' For example, 3 linked people shows "See all 3 linked". A count of 0 or 1 hides
                ' the button and disables the link notes box.
                btnSeeOthersLinkedToSource.Text = "See all " & iRelatedPerson & " linked"
                btnSeeOthersLinkedToSource.Visible = True
                TextBoxLinkPersonSource.Enabled = True
            Else
                btnSeeOthersLinkedToSource.Text = "File is only for me"
                btnSeeOthersLinkedToSource.Visible = False
                TextBoxLinkPersonSource.Enabled = False
            End If
            '
        Catch ex As Exception
            ' Error 91 (object not set) is ignored silently. Any other error is reported, and the
            ' later stages still run.
            If Err.Number <> 91 Then MsgBox("DataGridRowMove 0 " & Err.Description, MsgBoxStyle.OkOnly, Err.Number)
        End Try
        '
        '-----------------------------------------------
        Try
            '
            My.Application.DoEvents()       '  In case the click came too soon: slow down the operation conflicts
            '
            lblNoImage.Visible = False
            If DataGridViewSource.RowCount > 0 AndAlso iCurrentRow >= 0 Then
                sPicFile = DataGridViewSource.Rows(iCurrentRow).Cells(1).Value
                sUploadExt = DataGridViewSource.Rows(iCurrentRow).Cells(2).Value
                ' Column 0 is the source ID. GetGeneralRowFromID turns it into the matching row in
                ' gArrSource for the hidden row box.
                TextBoxSourceRow.Text = GetGeneralRowFromID(gArrSource, DataGridViewSource.Rows(iCurrentRow).Cells(0).Value)
                TextBoxLinkPersonSourceRow.Text = DataGridViewSource.Rows(iCurrentRow).Cells(5).Value
                '---- show the results in this section - rows according to criteria.
                TextBoxSourceFile.Text = sPicFile
                TextBoxSourceCaption.Text = DataGridViewSource.Rows(iCurrentRow).Cells(3).Value
                ' Caption and link notes are editable only when the row names a file.
                TextBoxSourceCaption.Enabled = Len(sPicFile) > 0
                TextBoxLinkPersonSource.Text = DataGridViewSource.Rows(iCurrentRow).Cells(4).Value
                TextBoxLinkPersonSource.Enabled = Len(sPicFile) > 0
                '
                If Microsoft.VisualBasic.Left(sPicFile, 5) = "links" OrElse (Not System.IO.File.Exists(sPicFile) AndAlso System.IO.File.Exists(gsFamilyPath & sPicFile)) Then
                    sPicFile = gsFamilyPath & sPicFile
                End If
                '
                If System.IO.File.Exists(sPicFile) Then
                    ' Delete is enabled only when the resolved file exists on disk.
                    btnDeleteSource.Enabled = True
                    btnSeeFile.Tag = sPicFile
                    '
                    Select Case sUploadExt
                        '
                        Case ".jpg", ".jpeg", ".gif", ".tif", ".tiff", ".bmp", ".png"
                            '
                            '--- CHANGE THE SEE FILE BUTTON TO PLAY
                            btnSeeFile.Text = "See/Play File"
                            btnSeeFile.Visible = True
                            btnSeeFile.Tag = sPicFile
                            Try
                                ' The Select Case above is case-insensitive, so ".JPG" takes this
                                ' branch. If ShowSourceImage throws, the view button is hidden
                                ' instead of failing the stage.
                                ShowSourceImage(sPicFile)
                            Catch ex As Exception
                                btnSeeFile.Text = "------------"
                                btnSeeFile.Visible = False
                            End Try
                            '
                        Case Else
                            ' Non-image files show the no-image label. The full path is kept in
                            ' the button and picture tags for opening later.
                            PictureBoxSource.Image = Nothing
                            lblNoImage.Visible = True
                            PictureBoxSource.Tag = sPicFile
                            btnSeeFile.Text = "See/Play File"
                            btnSeeFile.Visible = True
                        End Select
                    '
                Else
                    '
                    PictureBoxSource.Image = Nothing
                    ' No local file: the text is treated as a possible web link.
                    lblNoImage.Visible = True
                    '
                    Try
                        '
                        If sPicFile.StartsWith("http://") Or sPicFile.StartsWith("https://") Then
                            btnSeeFile.Tag = sPicFile
                            '
                            PictureBoxSource.Image = Nothing
                            lblNoImage.Visible = True
                            btnSeeFile.Text = "See File"
                            btnSeeFile.Visible = True
                            '
                        ElseIf sPicFile.StartsWith("www.") Or sPicFile.EndsWith(".co.uk") Or sPicFile.EndsWith(".com") Then
                            btnSeeFile.Tag = "http://" & sPicFile
                            '
                            PictureBoxSource.Image = Nothing
                            lblNoImage.Visible = True
                            btnSeeFile.Text = "See File"
                            btnSeeFile.Visible = True
                            '
                        Else
                            ' Anything else is only remembered in sHyperlink, and the view button
                            ' stays hidden.
                            If sHyperlink <> sPicFile Then
                                sHyperlink = sPicFile
                            End If
                        End If
                        '
                    Catch ex As Exception
                        MsgBox("hyperlink doesn't work")
                    End Try
                End If
                '
            End If
            '
        Catch ex As Exception
            ' Errors in the display stage show a generic message. Scrolling and button resets
            ' still follow.
            MsgBox("DataGridRowMove: 1 A problem has occurred trying to show the Source.", MsgBoxStyle.OkOnly, MB)
        End Try
        '
        '----------------------------------------------------------
        '
        Try
            If iCurrentRow >= 3 Then
                ' Keeps two rows above the selection visible: row 5 makes row 3 the first
                ' displayed. Rows 0 to 2 leave the scroll position alone.
                DataGridViewSource.FirstDisplayedScrollingRowIndex = iCurrentRow - 2
            End If
        Catch ex As Exception
            MsgBox("DataGridRowMove: 2 " & Err.Description, MsgBoxStyle.OkOnly)
        End Try
        '
        btnSaveSource.Enabled = False
        ' Save and Undo end disabled on every path that reaches here, because the panel now
        ' matches the stored data.
        btnUndoSource.Enabled = False
        '
    End Sub

    '
    '-----------------------------
    Private Sub AddSource(Optional ByVal sLocation As String = "Link")
        ' Lets the user pick a file and ties it to the focal person through gArrSource and
        ' gArrLinkPersonSource. Missing rows are added to the in-memory arrays, then fAddSource is
        ' opened with them. "Link" mode hides Save As; any other value hides the notes fields and
        ' Save.
        Dim sFile As String                                 'Full path of file
        Dim sLinkFile As String
        Dim bSourceExists As Boolean
        Dim bLikePerson As Boolean      'Link to this person already exists
        Dim iSourceRow As Integer           'Row pointer to same file name in the Source array
        Dim iLinkPersonSourceRow As Integer     'Row pointer to link name in the link array
        Dim ifrmAddSource As fAddSource         'Form
        Dim iFolderLen As Integer           'Length of common path
        ' Declared Long, so the matching row copied to iSourceRow below is narrowed to Integer.
        Dim lCount1 As Long         'upper bound of the array being searched
        Dim lCount2 As Long         'counts the rows

        '
        '***************************************************************************************************
        'Procedure:   AddSource
        'Date:        08-Jan-2010
        'Description: Add to link table to show links to another object via the source table
        '***************************************************************************************************
        '
        '
        Try
            '
            '------- Start in the links folder and show all files
            sFile = ""
            sLinkFile = ""
            bSourceExists = False
            bLikePerson = False
            '
            If Len(sLinkFile) = 0 Then
                ' The picker starts in the family's links folder and lists every file type. Cancel
                ' exits before any array changes.
                OpenFileDialog1.InitialDirectory = gsFamilyPath & "links\"
                OpenFileDialog1.Filter = "All files (*.*)|*.*"
                If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                    sFile = OpenFileDialog1.FileName
                Else
                    Exit Sub
                End If
                '
            Else
                sFile = sLinkFile
            End If
            '
            '---- get the file path after the family path has been subtracted
            iFolderLen = Len(gsFamilyPath)
            ' Makes the path relative when it lies under the family folder. For example, with
            ' gsFamilyPath "D:\Tree\", "D:\Tree\links\a.jpg" becomes "links\a.jpg". Files
            ' elsewhere keep their full path.
            If Microsoft.VisualBasic.Left(sFile, iFolderLen) = gsFamilyPath Then
                sFile = Mid(sFile, iFolderLen + 1)
            End If
            '
            '---- Use original title etc unless it is a new file
            If sLocation = "Default" Then
                '
            Else
                '
                lCount1 = gArrSource.GetUpperBound(1)
                ' Row 0 is included in this scan. Exit For leaves lCount2 on the matching row,
                ' which becomes iSourceRow below. In "Default" mode the scan is skipped, so a new
                ' source row is always appended.
                For lCount2 = 0 To lCount1
                    If gArrSource(1, lCount2) = sFile Then
                        MsgBox("This file is already linked to another person in OBNEDOR. " & vbCrLf & "It may already have notes about the file." & vbCrLf & "Please continue, and add notes about this person's link to the file.", MsgBoxStyle.OkOnly)
                        bSourceExists = True
                        Exit For
                    End If
                Next
                '
            End If
            '
            '---- ensure there are no other entries before showing the form
            CloseForm("fAddSource")
            ifrmAddSource = New fAddSource
            With ifrmAddSource
                .Text = "Connecting to a source"
                If bSourceExists Then
                    ' Reuses the existing source and locks its description, so that text is not
                    ' changed from this dialog.
                    iSourceRow = lCount2
                    .TextBoxSourceDescription.Enabled = False
                Else
                    iSourceRow = gArrSource.GetUpperBound(1) + 1
                    '
                    '---- create the new array entries
                    ReDim Preserve gArrSource(3, iSourceRow)
                    gArrSource(0, iSourceRow) = GetMaxArray(gArrSource, 0) + 1                ' New ID
                    gArrSource(1, iSourceRow) = sFile
                    gArrSource(2, iSourceRow) = "description of source"
                    '
                End If
                .TextBoxSourceID.Text = gArrSource(0, iSourceRow)
                .TextBoxSourceFile.Text = gArrSource(1, iSourceRow)
                .TextBoxSourceDescription.Text = gArrSource(2, iSourceRow)
                '
                '---- tidy up the display: Name and ID
                .TextBoxFocalName.Text = TextBoxForename.Text & " " & TextBoxSurname.Text & " id" & TextBoxID.Text
                '
                'Display the image in the picture box
                Try
                    ' Tries the family-relative path first, then the stored path as an absolute
                    ' one. If neither exists, the picture and its tag are cleared.
                    If My.Computer.FileSystem.FileExists(gsFamilyPath & gArrSource(1, iSourceRow)) Then
                        .PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
                        Using stream As System.IO.Stream = System.IO.File.OpenRead(gsFamilyPath & gArrSource(1, iSourceRow))
                            MyImage = Drawing.Image.FromStream(stream)
                        End Using
                        .PictureBox1.Image = MyImage
                        '
                        .PictureBox1.Tag = gsFamilyPath & gArrSource(1, iSourceRow)
                    ElseIf My.Computer.FileSystem.FileExists(gArrSource(1, iSourceRow)) Then
                        .PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
                        Using stream As System.IO.Stream = System.IO.File.OpenRead(gArrSource(1, iSourceRow))
                            MyImage = Drawing.Image.FromStream(stream)
                        End Using
                        .PictureBox1.Image = MyImage
                        '
                        .PictureBox1.Tag = gArrSource(1, iSourceRow)
                    Else
                        .PictureBox1.Image = Nothing
                        .PictureBox1.Tag = ""
                        '
                    End If
                Catch ex As Exception
                    '
                End Try
                ' The form receives the gArrSource row index through its Tag.
                .Tag = iSourceRow
                '
                '----- see whether the source is already connected to this person
                lCount1 = gArrLinkPersonSource.GetUpperBound(1)
                For lCount2 = 0 To lCount1
                    ' Looks for an existing row pairing this person ID (column 0) with this source
                    ' ID (column 1). If found, its notes in column 2 are reused rather than adding
                    ' a duplicate link.
                    If gArrLinkPersonSource(0, lCount2) = TextBoxID.Text And gArrLinkPersonSource(1, lCount2) = .TextBoxSourceID.Text Then
                        .TextBoxSourcePersonNotes.Text = gArrLinkPersonSource(2, lCount2)
                        bLikePerson = True
                        iLinkPersonSourceRow = lCount2
                        Exit For
                    End If
                Next
                If bLikePerson = False Then
                    ' A new link row is appended with placeholder notes and a stamp in column 3,
                    ' "yyyy-MM-dd HH:mm:ss by: " followed by gsMarkBy. It stays only in memory
                    ' here; nothing in this routine saves it.
                    iLinkPersonSourceRow = lCount1 + 1
                    ReDim Preserve gArrLinkPersonSource(3, iLinkPersonSourceRow)
                    gArrLinkPersonSource(0, iLinkPersonSourceRow) = TextBoxID.Text                   'Central person
                    gArrLinkPersonSource(1, iLinkPersonSourceRow) = .TextBoxSourceID.Text            'Source to link to person
                    gArrLinkPersonSource(2, iLinkPersonSourceRow) = "description of link"            'Reason for linking
                    gArrLinkPersonSource(3, iLinkPersonSourceRow) = Format(Now(), "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
                End If
                '
                .TextBoxPersonID.Text = TextBoxID.Text
                ' The form gets the link row index as text so its own code can locate the row.
                .TextBoxLinkRow.Text = iLinkPersonSourceRow
                .TextBoxSourcePersonNotes.Text = gArrLinkPersonSource(2, iLinkPersonSourceRow)
                '
                '----- hide the save-as button to prevent loss of information
                If sLocation = "Link" Then
                    .btnSaveAsID.Visible = False
                Else
                    .Label2.Visible = False
                    .Label3.Visible = False
                    .TextBoxSourceDescription.Visible = False
                    .TextBoxSourcePersonNotes.Visible = False
                    .btnSave.Visible = False
                End If
                '---- show it
                .StartPosition = FormStartPosition.CenterScreen
                ' Shown modelessly, unlike the other dialogs here, so AddSource returns while the
                ' form is still open.
                .Show()
            End With
            '
        Catch ex As Exception
            ' Any failure, including array growth or form set-up, shows one generic message. Rows
            ' already appended stay in the arrays.
            MsgBox("Can't add a source like this.", MsgBoxStyle.Information, MB)
        End Try
        '
    End Sub

End Class
