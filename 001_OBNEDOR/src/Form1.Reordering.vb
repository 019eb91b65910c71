' Handles the main form's navigation, reordering and menu commands: home and back/forward history,
' moving a person among siblings or a source link among a person's sources, GEDCOM import and
' export, printing, find by ID, default-picture removal and a background message check. Most
' handlers refuse to run while gbChanged or gbSourceChanged is set, because they redisplay through
' DoubleClickPerson, StartFromScratch or GetSource. Reordering swaps entries in the shared arrays
' gArrPerson or gArrLinkPersonSource, saves them to XML, then redisplays. Option Compare Text
' makes string tests such as the ID match and the hide check case-insensitive.
Option Compare Text
Option Explicit On
Option Strict Off
Imports System.IO
Imports System.Windows.Forms.DataGridView
Imports System.ComponentModel
Imports System.Drawing.Printing
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns to the configured start person by clearing the focal row and start person and
    ''' rebuilding the whole view.
    ''' </summary>
    Private Sub btnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHome.Click

        Try
            ' Pending person or source edits block the move, since rebuilding the view would
            ' reload the display over them.
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            giFocalRow = 0
            giStartPerson = 0   'so that StartFromScratch reads the start person from obnedor.cnf again
            StartFromScratch()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' History navigation: giPointer indexes garrVisitedPerson, and Back steps it down by one
    ''' before showing the stored person.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click

        'For user arrow navigation through history

        'Alert if person(s) have been inserted or modded
        'prevent jumping over changes

        Try

            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            ' The flag is raised before DoubleClickPerson runs and is not cleared anywhere in this
            ' handler.
            gbArrowClickedBackward = True

            If giPointer > 0 Then
                giPointer -= 1
                Dim lngPerson As Integer = garrVisitedPerson(giPointer)
                ' Entries of zero or less are empty slots; the pointer still moves but nothing is
                ' shown. For example, pointer 3 with entry 57 at index 2 becomes pointer 2 and
                ' shows person 57.
                If lngPerson <= 0 Then
                    'the start - no more back arrow
                Else
                    'still got array to go back
                    DoubleClickPerson(lngPerson, 0)
                End If

            End If

            ' Back is disabled at index 0; this handler never re-enables it.
            If giPointer = 0 Then btnBack.Enabled = False

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    Private Sub btnForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnForward.Click

        'For user arrow navigation through history

        'Alert if person(s) have been inserted or modded
        'prevent jumping over changes

        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            gbArrowClickedForward = True

            ' GetUpperBound(0) is the last valid index, so the pointer never passes the end.
            ' Trailing slots that hold 0 are stepped over without a redisplay.
            If giPointer < garrVisitedPerson.GetUpperBound(0) Then
                giPointer += 1
                Dim lngPerson As Integer = garrVisitedPerson(giPointer)
                If lngPerson <= 0 Then
                    'the end - no more forward arrow
                Else
                    'still got array to go forward
                    DoubleClickPerson(lngPerson, 0)
                End If

            End If

            ' Forward is disabled once the pointer sits on the last slot, even if that slot is
            ' empty.
            If giPointer = garrVisitedPerson.GetUpperBound(0) Then btnForward.Enabled = False

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    Private Sub ToolStripMenuItemImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemImport.Click

        ' Only gbChanged blocks an import here; pending source edits do not.
        Try
            'Embargo if changes
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            'Trial constraint
            If Not gbLicensed Then
                ' An unlicensed copy may import only while giCountFamilies is at most 2. With 3
                ' families, the trial message is shown and nothing is imported.
                If giCountFamilies > 2 Then
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbNewLine & vbNewLine & _
                           "By upgrading you will receive a Key Code that will remove these limitations." & vbNewLine & vbNewLine & _
                           "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            DestroyEmptyLock()

            Dim sText As String = "When you import a GEDCOM file you will also get a text version of the original GEDCOM file "
            sText &= "and a CSV file of any marriages where there is only one person. You can check these to be sure the import has worked. "
            sText &= "They will be in the new family folder." & vbNewLine & vbNewLine
            sText &= "Additionally, the original GEDCOM detail of each person is placed in the notes as a further check."
            MsgBox(sText, MsgBoxStyle.Information, "OBNEDOR importing GEDCOM")
            ' Repaints the form after the message box closes, before the blocking external
            ' importer starts.
            Refresh()
            'display Read Gedcom form

            Shell(gsConfigPath & "ReadGedcom.exe", AppWinStyle.NormalFocus, True)
            ' Shell was called with Wait set to True, so the family list reloads only after the
            ' importer process exits. Any family folder it created is then picked up.
            LoadFamilyNames()

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    ''' <summary>
    ''' Order matters: the view is built first, sizes are captured before any maximizing, and only
    ''' then does the modal start dialog appear over the finished form.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        gbLoaded = False 'Do at form level so that PictureBox form is not loaded and tries to show caption/link to firstrun pic
        StartFromScratch()
        ' Runs before the window is maximized, so whatever it captures reflects the unmaximized
        ' layout.
        CaptureInitialSizes()
        If gbStartMaximized Then
            Me.WindowState = FormWindowState.Maximized
        End If
        Dim frmS As New frmStart
        With frmS
            .StartPosition = FormStartPosition.CenterScreen
            ' ShowDialog blocks, so the Shown handler returns only after the start dialog closes.
            .ShowDialog()
        End With
    End Sub

    Private Sub ToolStripMenuItemPrivacyRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemPrivacyRules.Click
        fPrivacy.ShowDialog()
    End Sub
    ''' <summary>
    ''' Exchanges all 19 fields (indexes 0 to 18) of two person columns in gArrPerson. The string
    ''' IDs are used as column indexes through implicit conversion under Option Strict Off.
    ''' </summary>
    Private Function SwapIDs(ByVal ID1 As String, ByVal ID2 As String) As Boolean
        'receiving ID
        'giving ID
        'switching to ID

        Dim arrSwitching(18) As String
        Dim i As Integer

        ' An out-of-range column fails on the first read of that column, before any cell is
        ' written. False therefore means the array is unchanged.
        Try

            'Swap all fields

            For i = 0 To 18
                arrSwitching(i) = gArrPerson(i, ID1)
            Next
            For i = 0 To 18
                gArrPerson(i, ID1) = gArrPerson(i, ID2)
            Next
            For i = 0 To 18
                gArrPerson(i, ID2) = arrSwitching(i)
            Next

            'Did it work?
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Moves the focal person one place up by swapping their gArrPerson column with that of the
    ''' sibling shown above. The swap exchanges stored contents, so the moved person ends up in the
    ''' receiving column.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        'Move the person up among the siblings

        Dim i As Integer
        Dim lngRowReceiving As Integer = 0
        Dim lngRowGiving As Integer = 0

        'DO SWITCH

        Try

            ' Grid column 0 holds the gArrPerson column number, and grid column 1 holds the ID
            ' matched against the displayed person.
            If DataGridViewSiblings.RowCount > 0 Then

                'Find row with highlighted Child ID

                For i = 0 To DataGridViewSiblings.RowCount - 1
                    ' The loop keeps scanning after a match. If no row matches, both columns stay
                    ' 0 and the swap exchanges column 0 with itself.
                    If DataGridViewSiblings.Rows(i).Cells(1).Value = TextBoxID.Text Then
                        'Can't se it back
                        If i > 0 Then
                            lngRowGiving = CInt(DataGridViewSiblings.Rows(i).Cells(0).Value)
                            lngRowReceiving = CInt(DataGridViewSiblings.Rows(i - 1).Cells(0).Value)
                        Else
                            MsgBox("Can't move " & TextBoxForename.Text & " " & TextBoxSurname.Text & " up.", MsgBoxStyle.Exclamation, "OBNEDOR")
                            Exit Sub
                        End If
                    End If
                Next

                Refresh()
                Cursor = Cursors.WaitCursor

                ' Example: siblings in columns 12, 15 and 20 with the person at grid index 1.
                ' Giving is 15 and receiving is 12; after the swap the person's data sits in
                ' column 12, which is then saved and redisplayed.
                If SwapIDs(CStr(lngRowGiving), CStr(lngRowReceiving)) Then

                    SavePersonXML()

                    ' Redisplays the receiving column because that is where the moved person's
                    ' data now lives.
                    DoubleClickPerson(lngRowReceiving, 0)

                End If

                Cursor = Cursors.Arrow

            End If

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    ''' <summary>
    ''' Mirror of the move-up handler, swapping with the sibling shown below.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        'Move the person down among the siblings

        Dim i As Integer
        Dim lngRowReceiving As Integer = 0
        Dim lngRowGiving As Integer = 0

        'DO SWITCH

        Try

            If DataGridViewSiblings.RowCount > 0 Then

                'Find row with highlighted Child ID

                For i = 0 To DataGridViewSiblings.RowCount - 1
                    If DataGridViewSiblings.Rows(i).Cells(1).Value = TextBoxID.Text Then
                        'Can't se it back

                        If i < DataGridViewSiblings.RowCount - 1 Then
                            lngRowGiving = CInt(DataGridViewSiblings.Rows(i).Cells(0).Value)
                            lngRowReceiving = CInt(DataGridViewSiblings.Rows(i + 1).Cells(0).Value)
                        Else
                            MsgBox("Can't move " & TextBoxForename.Text & " " & TextBoxSurname.Text & " down.", MsgBoxStyle.Exclamation, "OBNEDOR")
                            Exit Sub
                        End If
                    End If
                Next

                Refresh()
                Cursor = Cursors.WaitCursor

                If SwapIDs(CStr(lngRowGiving), CStr(lngRowReceiving)) Then

                    SavePersonXML()

                    DoubleClickPerson(lngRowReceiving, 0)

                End If

                Cursor = Cursors.Arrow

            End If

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click

        'Test for file

        Try
            ' Cancel leaves the picture and its file untouched.
            Select Case MsgBox("Remove the default picture?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, _
                               "OBNEDOR")
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select

            'Free up the picture
            PictureBox1.Image.Dispose()

            PictureBox1.Image = Nothing

            ' The control's Tag carries the path of the shown picture file.
            Dim sPathName As String = PictureBox1.Tag.ToString
            ' The full path has the extension appended again. For example, a Tag of
            ' "dir\firstpic.jpg" gives "dir\firstpic.jpg.jpg", which is deleted only if it exists.
            Dim sImageFileName As String = My.Computer.FileSystem.GetFileInfo(sPathName).FullName & _
                My.Computer.FileSystem.GetFileInfo(sPathName).Extension

            If My.Computer.FileSystem.FileExists(sImageFileName) Then
                My.Computer.FileSystem.DeleteFile(sImageFileName)
            End If

            sImageFileName = My.Computer.FileSystem.GetFileInfo(sPathName).Name & _
                My.Computer.FileSystem.GetFileInfo(sPathName).Extension
            ' RenameFile takes a bare new name, so the picture stays in its folder. Following the
            ' example above, it is renamed to "firstpic.jpg.jpg" rather than deleted.
            My.Computer.FileSystem.RenameFile(sPathName, sImageFileName)

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    ''' <summary>
    ''' Stopping only sets the shared gbStop flag and hides the progress controls. Any running
    ''' process ends only where its own code checks gbStop.
    ''' </summary>
    Private Sub btnStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click

        'Emergency stop
        Try
            If MsgBox("Quit the process?", MsgBoxStyle.YesNo, "OBNEDOR") = MsgBoxResult.Yes Then

                gbStop = True
                ProgressBar1.Visible = False
                btnStop.Visible = False

                Me.Cursor = Cursors.Arrow

            End If

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click

        'Load Dialogue Box on Export Page

        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            ' Any open export dialog is closed before a fresh one is created and filled for the
            ' current person.
            CloseForm("fDialogueExport")

            Dim fD As New fDialogueExport

            With fD
                .TextBoxTitle.Text = TextBoxForename.Text & " " & TextBoxSurname.Text
                ' The Tag passes the person's ID to the dialog alongside the display title.
                .TextBoxTitle.Tag = TextBoxID.Text
            End With

            'Verify Hidden
            Dim iRow As Integer = GetGeneralRowFromID(gArrPerson, TextBoxID.Text)
            ' Field 1 of the person's column holds the hide setting. "Not Print" or "Hide", in any
            ' letter case, blocks printing, and the prepared dialog is then never shown.
            Dim sHide As String = gArrPerson(1, iRow)

            Select Case sHide
                Case "Not Print", "Hide"
                    MsgBox("This person cannot be printed", MsgBoxStyle.Information, "OBNEDOR")
                Case Else
                    fD.ShowDialog()
            End Select

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    Private Sub ToolStripMenuItemExportGedcom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemExportGedcom.Click


        Try
            'Embargo if changes
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            'Are you sure msgbox 

            Dim sInfo As String = "GEDCOM assumes all children descend from a family. Exporting from OBNEDOR works fine if all children in OBNEDOR are either descended from a married couple or from a single parent. However, if a child is descended from two parents who are not married GEDCOM will only show the mother as the parent - no marriage, no father." & _
                vbNewLine & vbNewLine & _
                "GEDCOM's last released specification was in 1995 and is obsolete. Most genealogy programs use their own implementations of GEDCOM - not a standard - so there is no guarantee that exported data from any genealogy program will work with any other program without some loss." & _
                vbNewLine & vbNewLine & _
                "If you want to be sure to send ALL your family data, without any loss, it's better to use XYXchange and send it to another OBNEDOR user."

            If MsgBox(sInfo, MsgBoxStyle.OkCancel + MsgBoxStyle.Information, "OBNEDOR export to GEDCOM") = MsgBoxResult.Ok Then

                Dim answer As String = InputBox("Please type a name for the exported GEDCOM file.", "Export as Gedcom File")
                ' InputBox returns an empty string on Cancel too, so both cancelling and a blank
                ' name silently end the export.
                If Len(answer) = 0 Then
                    ' User pressed OK button without specifying name.
                ElseIf CheckBeforeExport(answer & ".ged") Then
                    'Export data
                    ExportGedcom(answer)
                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message, , "OBNEDOR")
        End Try

    End Sub
    Private Sub ComboBoxHide_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxHide.SelectedIndexChanged

        'PURPOSE: flag page as changed

        Try
            ' Selection changes made while mbDoubleClickedPerson is set are ignored, so only other
            ' changes mark the page live.
            If mbDoubleClickedPerson Then
                Exit Sub
            End If
            'Make the change live
            GoLive()
        Catch ex As Exception
            MsgBox(ex.Message, , "OBNEDOR")
        End Try

    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Contact author
        Try
            'Embargo if changes
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            If MsgBox("Visit genealogy-app.example" & vbNewLine & "Make contact...", MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
                      "OBNEDOR") = MsgBoxResult.Yes Then
                Process.Start("https://genealogy-app.example/")
            Else
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
    Private Sub btnFindID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindID.Click

        'LOGIC:
        ' tryctch
        ' find ID
        ' if found, send focus

        If gbChanged Or gbSourceChanged Then
            MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
            Exit Sub
        End If
        Try
            If TextBoxFindID.Text = "" Then
                MsgBox("Please put something in the box", MsgBoxStyle.Information, "OBNEDOR")
                Exit Sub
            End If

            'check exists
            Dim lngRow As Integer = GetPersonRowFromID(TextBoxFindID.Text)
            ' A found row must lie between 1 and the last gArrPerson column. Zero, negatives or
            ' larger values report that no person has this ID.
            If lngRow > 0 And lngRow <= gArrPerson.GetUpperBound(1) Then
                DoubleClickPerson(lngRow, 0)
            Else
                MsgBox("There is no person with this ID", MsgBoxStyle.Information, "OBNEDOR")
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        Finally
            ' Clearing AcceptButton undoes the KeyPress handler below, so Enter triggers the
            ' search only while the user is typing in the find box.
            AcceptButton = Nothing

        End Try

    End Sub
    Private Sub lblNoPicture_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblNoPicture.DoubleClick

        'Overwrite existing firstpic

        'if file path + "firstpic" doesn't exist
        'set file path + "firstpic" - can only be an image
        '   .Tag = firstpic

        Try
            'Embargo if changes
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            ' Adds the default picture through the shared AddSource path, using the "default"
            ' kind.
            AddSource("default")
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    Private Sub TextBoxFindID_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxFindID.KeyPress
        ' Typing in the find box makes Enter press the Find button until the search runs and
        ' clears it again.
        Me.AcceptButton = btnFindID
    End Sub

    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click
        Try
            ' Any failure from either call lands in the one catch and shows the same link message.
            frmBuy.Show()
            System.Diagnostics.Process.Start("https://genealogy-app.example/goproxml.php")
        Catch
            MessageBox.Show("Unable to open link that was clicked.")
        End Try
    End Sub
    ''' <summary>
    ''' Mark source and dgv version changed
    ''' </summary>
    Private Sub TextBoxSourceCaption_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxSourceCaption.TextChanged

        'ID     Source  notes

        If gbChanged Then
            ' Source edits are refused while person edits are pending, so the two kinds of change
            ' are never live together.
            MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
            Exit Sub
        End If

        ' Only text typed by the user stamps the row; programmatic fills of an unfocused box
        ' return here.
        If TextBoxSourceCaption.Focused = False Then Exit Sub

        ' Column 3 of the gArrSource row named in TextBoxSourceRow gets a stamp in the form
        ' "yyyy-MM-dd HH:mm:ss by: " followed by gsMarkBy.
        gArrSource(3, GetInteger(TextBoxSourceRow.Text)) = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
        GoLiveSource()

    End Sub
    ''' <summary>
    ''' Mark source and dgv version changed
    ''' </summary>
    Private Sub TextBoxLinkPersonSource_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxLinkPersonSource.TextChanged

        'ID Person ID, Source Code  comment Date Time entered

        If gbChanged Then
            MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
            Exit Sub
        End If

        ' As with the caption box, programmatic text changes while the box is unfocused leave the
        ' stamp alone.
        If TextBoxLinkPersonSource.Focused = False Then Exit Sub

        ' The stamp is written to the link row being edited.
        gArrLinkPersonSource(3, GetInteger(TextBoxLinkPersonSourceRow.Text)) = Format(Now, "yyyy-MM-dd HH:mm:ss") & " by: " & gsMarkBy
        GoLiveSource()

    End Sub
    Private Sub TopmostToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TopmostToolStripMenuItem.Click
        Try
            fTopmost.ShowDialog()
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub
    Private Sub CheckForUpdatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        'Will show Latest version

        miFlagLatest = 1
        ' miFlagLatest is set to 1 before the check, and the check runs with False.
        CheckVersion(False)
    End Sub
    Private Sub CheckForMessagesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckForMessagesToolStripMenuItem.Click
        CheckMessage(False)
    End Sub
    ''' <summary>
    ''' Moves the selected source link up one grid row by swapping the two gArrLinkPersonSource
    ''' entries. The grid is then rebuilt and the selection follows the moved item.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        'types are not the same as gArrlinkPersonSource
        'Move page (link to person, source) up

        Dim i As Integer
        Dim iRowSwapping As Integer = 0
        Dim iRowSwappingWith As Integer = 0

        'DO SWITCH

        Try

            If gbSourceChanged Then
                MsgBox("Please save or cancel changes.", , "OBNEDOR")
                Exit Sub
            End If

            ' SelectedRows(0) throws when nothing is selected; the catch reports it. A selection
            ' at index 0 does nothing and shows no message.
            If DataGridViewSource.RowCount > 0 Then

                'Find the selected row

                i = DataGridViewSource.SelectedRows(0).Index

                If i > 0 Then
                    ' Grid column 5 values convert implicitly to Integer under Option Strict Off.
                    iRowSwapping = DataGridViewSource.Rows(i).Cells(5).Value '5=RowSource
                    iRowSwappingWith = DataGridViewSource.Rows(i - 1).Cells(5).Value
                    'ID Person ID, Source Code  comment Date Time entered	rowsource

                    SwapRowsAnyArray(iRowSwapping, iRowSwappingWith, gArrLinkPersonSource)
                    SaveSourceXML()

                    ' Rebuilding the grid from the swapped array replaces its rows, so the
                    ' selection must be restored afterwards.
                    GetSource(giFocalRow)

                    'take the focus back to row higher
                    TextBoxDataGridViewSourceRow.Text = CStr(i - 1)
                    ' Example: selected index 2 is swapped with index 1, so index 1 is reselected
                    ' and DataGridRowMove is given 1.
                    DataGridViewSource.Rows(i - 1).Selected = True
                    DataGridRowMove(i - 1)

                End If


            End If

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    ''' <summary>
    ''' Mirror of the move-up handler. A selection on the last row does nothing and shows no
    ''' message.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        'Move page (link to person, source) down

        Dim i As Integer
        Dim iRowSwapping As Integer = 0
        Dim iRowSwappingWith As Integer = 0

        'DO SWITCH

        Try

            If gbSourceChanged Then
                MsgBox("Please save or cancel changes.", , "OBNEDOR")
                Exit Sub
            End If

            If DataGridViewSource.RowCount > 0 Then

                'Find the selected row
                i = DataGridViewSource.SelectedRows(0).Index

                If i < DataGridViewSource.RowCount - 1 Then
                    iRowSwapping = DataGridViewSource.Rows(i).Cells(5).Value
                    iRowSwappingWith = DataGridViewSource.Rows(i + 1).Cells(5).Value
                    'ID Person ID, Source Code  comment Date Time entered	rowsource
                    'Row(5)=rowsource

                    SwapRowsAnyArray(iRowSwapping, iRowSwappingWith, gArrLinkPersonSource)
                    SaveSourceXML()

                    GetSource(giFocalRow)

                    'take the focus to row lower
                    TextBoxDataGridViewSourceRow.Text = CStr(i + 1)
                    ' Example: with four rows and index 1 selected, the swap uses index 2, and
                    ' index 2 is then reselected.
                    DataGridViewSource.Rows(i + 1).Selected = True
                    DataGridRowMove(i + 1)

                End If


            End If

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub
    ''' <summary>
    ''' With CheckLast False, the background fetch always starts. Otherwise it starts only when the
    ''' last recorded run is earlier than today.
    ''' </summary>
    Public Sub CheckMessage(Optional ByVal CheckLast As Boolean = True)

        'CheckLast is an optional parameter - default checks last to see if needed
        'CheckLast can be set false to check anyway

        Try
            'Request run asynch
            If CheckLast = False Then
                ' RunWorkerAsync throws if the worker is still busy; the catch shows that error.
                BackgroundWorker1.RunWorkerAsync()
                Exit Sub
            End If

            'not false - so check
            Dim lToday As Long = Format(Now, "yyyyMMdd")
            Dim lMessageRun As Long = CheckLastMessage()

            'Read web site to obtain latest messages
            If lMessageRun < lToday Then
                BackgroundWorker1.RunWorkerAsync()
            End If

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It only stores the fetched text in msMessage; nothing in this
    ''' handler displays it.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        'Latest messages
        Try
            Dim sMessages As String = " "

            sMessages = IsMessage()

            ' A result equal to the fixed string on this line leaves msMessage unchanged.
            If Not sMessages = "20110101" Then
                msMessage = sMessages
            End If

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

End Class
