' Handles the family-level actions of the main form: creating an empty family, copying the whole
' current family or an extract around the person on screen, renaming and deleting families,
' copying private notes to the clipboard, and preparing data for the website. Each family is a
' folder under gsFilePath\families with links and my_files subfolders. gsFamilyName, gsFamilyPath,
' giFocalRow and the family picker are updated together before StartFromScratch reloads the
' screen. The family and upload actions refuse to run while gbChanged (and for uploads
' gbSourceChanged) shows unsaved edits. Option Compare Text makes the = and <> string tests here
' case-insensitive, so "sample_data" is treated as the protected sample family.
Option Compare Text
Imports Microsoft.VisualBasic.Strings
Imports System.Xml.XPath
Imports System.IO
Imports Ionic.Zip

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub ToolStripMenuNew_Click(sender As Object, e As EventArgs) Handles ToolStripMenuNew.Click
        Try
            ' Blocks while unsaved edits exist, since the steps below replace the family shown on
            ' screen.
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            ' For unlicensed use, creation stops when giCountFamilies is greater than 2: 3 counted
            ' families stop here, 2 do not.
            If gbLicensed = False Then
                If giCountFamilies > 2 Then
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If
            ' InputBox returns an empty string both on Cancel and on an empty entry, so either one
            ' leaves without changing anything.
            Dim newname As String = InputBox("Please type a name for the new file.", "New Empty File")
            If Len(newname) = 0 Then Exit Sub
            ' The name becomes a folder name, so it must pass FileNameIsOk first. CheckFamilyNames
            ' returning True means a family of that name already exists, so nothing is
            ' overwritten.
            If FileNameIsOk(newname) = False Then
                MsgBox("This would not be a valid file name.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            If CheckFamilyNames(newname) = True Then
                MsgBox("This family name is already in use." & vbCrLf & vbCrLf & "Please delete the name " & newname & " before ceating a new family file.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            ' DestroyEmptyLock runs while gsFamilyName and gsFamilyPath still point at the current
            ' family, before they move to the new one.
            DestroyEmptyLock()
            gsFamilyName = newname
            ' gsFilePath must end with a backslash. The result also ends with one, so file names
            ' can be appended directly. Example: "C:\OBNEDOR\" and "Smith" give
            ' "C:\OBNEDOR\families\Smith\".
            gsFamilyPath = gsFilePath & "families\" & gsFamilyName & "\"
            ' CreateDirectory also creates missing parents such as families\, and does nothing if
            ' the folder already exists.
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath)
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath & "links\")
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath & "my_files\")
            ' The four empty XML stores are written into the new gsFamilyPath, which is why the
            ' path is set first.
            CreateEmptyPersonXML()
            CreateEmptyMarriageXML()
            CreateEmptyOtherXML()
            CreateEmptySourceXML()
            ' Reset to -1 because a row index from the previous family means nothing in the new
            ' one.
            giFocalRow = -1

            ' The picker is refilled before its Text is set, so the new name is among its entries;
            ' StartFromScratch then loads the new family.
            LoadFamilyNames()
            ToolStripCboNames.Text = newname
            lblLive.Text = newname
            StartFromScratch()
        Catch ex As Exception
            ' Err.Description holds the caught exception's message. Folders already created before
            ' a failure stay on disk.
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as ToolStripMenuNew_Click, but the new folder is filled by CreateCopyFile from the
    ''' old family's folder instead of with empty XML stores.
    ''' </summary>
    Private Sub ToolStripMenuItemNewCompleteCopy_Click(sender As Object, e As EventArgs) Handles NewCompleteCopyToolStripMenuItem.Click

        Try
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If gbLicensed = False Then
                If giCountFamilies > 2 Then
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            ' Pressing Cancel returns vbCancel and exits before any prompt for a name.
            If vbCancel = MsgBox("Proceeding with this choice will create a new file which will be a copy the current family." & vbCrLf & vbCrLf & "The original file will not be changed.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "OBNEDOR") Then
                Exit Sub
            End If

            ' Captured before gsFamilyPath is reassigned, so it is the source folder passed to
            ' CreateCopyFile. Example: "C:\OBNEDOR\families\Smith\" stays here while gsFamilyPath
            ' becomes "C:\OBNEDOR\families\Smith2\".
            Dim fileName As String = gsFamilyPath
            Dim newname As String = InputBox("Please type a name for the new file.", "New File based on " & gsFamilyName & " data")
            If Len(newname) = 0 Then Exit Sub
            If FileNameIsOk(newname) = False Then
                MsgBox("This would not be a valid file name.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            If CheckFamilyNames(newname) = True Then
                MsgBox("This family name is already in use." & vbCrLf & vbCrLf & "Please delete the name " & newname & " before ceating a new family file.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            DestroyEmptyLock()
            gsFamilyName = newname

            ' Rebuilt the same way as for an empty family, ending with a backslash.
            gsFamilyPath = gsFilePath & "families\" & gsFamilyName & "\"
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath)
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath & "links\")
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath & "my_files\")

            CreateCopyFile(fileName)
            giFocalRow = -1

            LoadFamilyNames()
            ToolStripCboNames.Text = newname
            lblLive.Text = newname
            StartFromScratch()

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Like the complete copy, but CreateExtractedFile builds the new family from the old folder,
    ''' starting from the person on screen as the confirmation text describes.
    ''' </summary>
    Private Sub ToolStripMenuNewCopy_Click(sender As Object, e As EventArgs) Handles ToolStripMenuNewCopy.Click

        Try
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If gbLicensed = False Then
                If giCountFamilies > 2 Then
                    MsgBox("The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & vbCrLf & vbCrLf & "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & "Using the menu bar above, click Help > Upgrade", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If

            If vbCancel = MsgBox("Proceeding with this choice will create a new file based on the person currently on the screen." & vbCrLf & vbCrLf & "The new file will include a fountain of direct ancestors, reaching to the very earliest" & vbCrLf & "and cascading to include all direct ancestors, their descendants and spouses." & vbCrLf & vbCrLf & "The original file will not be changed.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "OBNEDOR") Then
                Exit Sub
            End If
            ' The wait cursor is set before the name prompt, so each early exit below must restore
            ' the arrow itself; the Catch restores it too.
            Me.Cursor = Cursors.WaitCursor

            Dim fileName As String = gsFamilyPath
            ' The dialog title uses TextBoxName.Text, the name of the person on screen.
            Dim newname As String = InputBox("Please type a name for the new file.", "New File based on " & TextBoxName.Text)
            If Len(newname) = 0 Then
                Me.Cursor = Cursors.Arrow
                Exit Sub
            End If
            If FileNameIsOk(newname) = False Then
                Me.Cursor = Cursors.Arrow
                MsgBox("This would not be a valid file name.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            If CheckFamilyNames(newname) = True Then
                Me.Cursor = Cursors.Arrow
                MsgBox("This family name is already in use." & vbCrLf & vbCrLf & "Please delete the name " & newname & " before ceating a new family file.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            DestroyEmptyLock()
            gsFamilyName = newname

            gsFamilyPath = gsFilePath & "families\" & gsFamilyName & "\"
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath)
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath & "links\")
            My.Computer.FileSystem.CreateDirectory(gsFamilyPath & "my_files\")

            ' fileName still holds the old family folder; the new, empty folders were created just
            ' above.
            CreateExtractedFile(fileName)
            giFocalRow = -1

            LoadFamilyNames()
            ToolStripCboNames.Text = newname
            lblLive.Text = newname
            Me.Cursor = Cursors.Arrow
            StartFromScratch()

        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Renames the current family's folder in place and points the globals at it.
    ''' </summary>
    Private Sub ToolStripMenuItemRename_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemRename.Click

        Try
            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            ' Under Option Compare Text this also matches other casings such as "SAMPLE_DATA".
            If gsFamilyName = "Sample_Data" Then
                MsgBox("Sample Data cannot be renamed or deleted. Only 'user-added' data sets can be changed.", MsgBoxStyle.Information, "OBNEDOR")
                Exit Sub
            End If

            Dim newname As String = InputBox("Please type a name for the renamed file.", "Rename " & gsFamilyName & " File")
            If Len(newname) = 0 Then Exit Sub
            If FileNameIsOk(newname) = False Then
                MsgBox("Only letters and numbers are allowed in the family name.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            If CheckFamilyNames(newname) = True Then
                MsgBox("This family name is already in use.", MsgBoxStyle.Exclamation, newname)
                Exit Sub
            End If
            DestroyEmptyLock()
            ' The images in both picture boxes are disposed and cleared before the folder is
            ' renamed, so they hold no resources tied to files inside it.
            If PictureBox1.Image IsNot Nothing Then
                PictureBox1.Image.Dispose()
                PictureBox1.Image = Nothing
            End If
            If PictureBoxSource.Image IsNot Nothing Then
                PictureBoxSource.Image.Dispose()
                PictureBoxSource.Image = Nothing
            End If
            ' RenameDirectory takes the full current path but only a bare new name, so the folder
            ' stays under families\ and newname, already checked by FileNameIsOk, is passed as it
            ' is.
            My.Computer.FileSystem.RenameDirectory(gsFamilyPath, newname)

            ' The globals are rebuilt only after the rename succeeds. If RenameDirectory throws,
            ' Catch reports it and gsFamilyName still names the old folder.
            gsFamilyName = newname
            gsFamilyPath = gsFilePath & "families\" & gsFamilyName & "\"
            giFocalRow = -1

            LoadFamilyNames()
            ToolStripCboNames.Text = newname
            lblLive.Text = newname

            StartFromScratch()

        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the current family's folder after two confirmations. It first moves the program onto
    ''' Sample_Data, so the folder being removed is no longer the live family.
    ''' </summary>
    Private Sub ToolStripMenuItemDelete_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemDelete.Click

        Try

            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If gsFamilyName = "Sample_Data" Then
                MsgBox("Sample Data cannot be renamed or deleted. Only 'user-added' data sets can be changed.", MsgBoxStyle.Information, "OBNEDOR")
                Exit Sub
            End If
            ' Two confirmations follow: Yes/No, then OK/Cancel with Cancel as the default button
            ' (DefaultButton2), so pressing Enter on the second keeps the family.
            If MsgBox("Are you sure you want to delete the whole family " & gsFamilyName & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Delete " & gsFamilyName & " File") = vbNo Then Exit Sub
            If MsgBox("This action cannot be undone. Click OK to delete this file or Cancel to leave it intact.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Delete " & gsFamilyName & " File") = vbCancel Then Exit Sub

            DestroyEmptyLock()

            If PictureBox1.Image IsNot Nothing Then
                PictureBox1.Image.Dispose()
                PictureBox1.Image = Nothing
            End If
            If PictureBoxSource.Image IsNot Nothing Then
                PictureBoxSource.Image.Dispose()
                PictureBoxSource.Image = Nothing
            End If

            ' The path is kept aside because gsFamilyPath is switched to Sample_Data below, before
            ' the deletion.
            Dim sDelFamilyPath As String = gsFamilyPath
            gsFamilyName = "Sample_Data"
            gsFamilyPath = gsFilePath & "families\" & gsFamilyName & "\"
            giFocalRow = -1

            LoadFamilyNames()
            ' The picker lists folder names, so it takes Sample_Data; the label shows a space.
            ToolStripCboNames.Text = "Sample_Data"
            lblLive.Text = "Sample Data"
            ' StartFromScratch and DoEvents let the screen finish loading Sample_Data before the
            ' old folder is removed.
            StartFromScratch()
            My.Application.DoEvents()

            ' DeleteAllContents removes the folder together with its links and my_files subfolders
            ' and everything in them.
            My.Computer.FileSystem.DeleteDirectory(sDelFamilyPath, FileIO.DeleteDirectoryOption.DeleteAllContents)

            ' Refilled again so the deleted name leaves the picker; the earlier call ran while the
            ' folder still existed.
            LoadFamilyNames()
        Catch ex As Exception
            MsgBox(Err.Description, , "OBNEDOR")
        End Try
    End Sub

    Private Sub ToolStripCboNames_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripCboNames.MouseDown

        ' Pressing on the family picker first closes these four forms by name.
        CloseForm("fclsChildFind")
        CloseForm("frmCheckConnections")
        CloseForm("fAscendants")
        CloseForm("fAscendantsAltFamily")

    End Sub

    ''' <summary>
    ''' Gathers the private notes of every person who has one into a single text and puts it on the
    ''' clipboard for pasting.
    ''' </summary>
    Private Sub PutNotesOnClipboard()
        Try
            ' The clipboard is cleared first, so if the loop throws, Catch shows the error and the
            ' clipboard stays empty.
            My.Computer.Clipboard.Clear()
            Dim icount As Integer
            Dim S As String = ""
            ' Columns run from 1 to the upper bound of the second dimension, so column 0 is never
            ' read. Row 15 holds the note, and only people with a non-empty note are included.
            For icount = 1 To gArrPerson.GetUpperBound(1)
                If gArrPerson(15, icount) <> "" Then
                    ' Example: rows 4, 2, 3 and 7 holding "John", "Smith", "Jack" and "1900" give
                    ' the heading "John Smith  (Jack) b.1900". The note and a blank line follow
                    ' it.
                    S = S & gArrPerson(4, icount) & " " & gArrPerson(2, icount) & " "
                    If gArrPerson(3, icount) <> "" Then
                        S = S & " (" & gArrPerson(3, icount) & ")"
                    End If
                    If gArrPerson(7, icount) <> "" Then
                        S = S & " b." & gArrPerson(7, icount)
                    End If
                    If gArrPerson(9, icount) <> "" Then
                        S = S & " d." & gArrPerson(9, icount)
                    End If
                    S = S & vbCrLf
                    S = S & gArrPerson(15, icount) & vbCrLf & vbCrLf
                End If
            Next
            ' Clipboard.SetText rejects an empty string, so a placeholder is used when no one has
            ' notes.
            If S = "" Then S = "No private notes found."
            My.Computer.Clipboard.SetText(S)
            ' This message appears in both cases, including when only the placeholder was copied.
            MsgBox("All private notes are now on the clipboard. You can paste them into a document for printing.", MsgBoxStyle.Information, "OBNEDOR")

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub PrintPrivateNotesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintPrivateNotesToolStripMenuItem.Click

        PutNotesOnClipboard()

    End Sub

    Private Sub btnUploadFiles_Click(sender As Object, e As EventArgs) Handles btnUploadFiles.Click
        Try
            Dim sMsg As String = "This a trial version." & vbCrLf & "You must have a Key Code before you can" & vbCrLf & "upload anything to the website."

            If gbLicensed = False Then
                MsgBox(sMsg, MsgBoxStyle.Information)
                Exit Sub
            End If
            ' Both gbChanged and gbSourceChanged must be false here, while the new, rename and
            ' delete actions check only gbChanged.
            If gbChanged = True Or gbSourceChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            ' The confirmation is skipped when no family is named, but the export still runs.
            If gsFamilyName <> "" Then
                If vbCancel = MsgBox("You can upload your " & gsFamilyName & " files." & vbCrLf & "These will become the files in your XY Family Tree folder on the website." & vbCrLf & vbCrLf & "If you have set privacy rules (Tools>Options), these will be applied.", vbOKCancel Or vbCritical Or vbQuestion Or vbDefaultButton2, "Please check") Then
                    Exit Sub
                End If
            End If

            Me.Cursor = Cursors.WaitCursor
            Me.Refresh()

            ' The three XML stores are saved before the ForUpload steps. The part files under
            ' upload\ that are read below must exist once those steps finish.
            SavePersonXML()
            SaveMarriageXML()
            SaveOtherXML()
            SavePersonForUpload()
            ' A true gbStop ends the export between steps. It is reset so the next upload does not
            ' stop at once, and Finally still hides the progress bar and stop button and restores
            ' the cursor.
            If gbStop = True Then
                gbStop = False
                Exit Sub
            End If
            ' DoEvents lets queued clicks be handled between steps, so gbStop can change before
            ' the next check.
            My.Application.DoEvents()
            SaveChildrenForUpload()
            If gbStop = True Then
                gbStop = False
                Exit Sub
            End If
            My.Application.DoEvents()
            SaveMarriageForUpload()
            If gbStop = True Then
                gbStop = False
                Exit Sub
            End If
            My.Application.DoEvents()
            SavePersonMarriageForUpload()
            If gbStop = True Then
                gbStop = False
                Exit Sub
            End If
            My.Application.DoEvents()
            SaveOtherForUpload()
            If gbStop = True Then
                gbStop = False
                Exit Sub
            End If
            My.Application.DoEvents()
            SavePersonOtherForUpload()
            If gbStop = True Then
                gbStop = False
                Exit Sub
            End If
            My.Application.DoEvents()
            ' WriteAllText replaces any earlier upload.me. Each section is a separator line, then
            ' the part's file name on its own line, then that file's text. The upload folder must
            ' already exist, or this throws and Catch reports it.
            System.IO.File.WriteAllText(gsFilePath & "upload\upload.me", "xytxytxyt=========xytxytxyt" & vbCrLf)
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "person_web.xyt" & vbCrLf)
            My.Application.DoEvents()

            ' Example: upload.me now starts with "xytxytxyt=========xytxytxyt", then
            ' "person_web.xyt", then the whole contents of person_web.xyt. The five further parts
            ' follow in the same pattern.
            Dim s As String = System.IO.File.ReadAllText(gsFilePath & "upload\person_web.xyt")
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", s)
            My.Application.DoEvents()
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "xytxytxyt=========xytxytxyt" & vbCrLf)
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "person_children_web.xyt" & vbCrLf)
            s = System.IO.File.ReadAllText(gsFilePath & "upload\person_children_web.xyt")
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", s)
            My.Application.DoEvents()
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "xytxytxyt=========xytxytxyt" & vbCrLf)
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "marriage_web.xyt" & vbCrLf)
            s = System.IO.File.ReadAllText(gsFilePath & "upload\marriage_web.xyt")
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", s)
            My.Application.DoEvents()
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "xytxytxyt=========xytxytxyt" & vbCrLf)
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "person_marriage_web.xyt" & vbCrLf)
            s = System.IO.File.ReadAllText(gsFilePath & "upload\person_marriage_web.xyt")
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", s)
            My.Application.DoEvents()
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "xytxytxyt=========xytxytxyt" & vbCrLf)
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "other_web.xyt" & vbCrLf)
            s = System.IO.File.ReadAllText(gsFilePath & "upload\other_web.xyt")
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", s)
            My.Application.DoEvents()
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "xytxytxyt=========xytxytxyt" & vbCrLf)
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "person_other_web.xyt" & vbCrLf)
            s = System.IO.File.ReadAllText(gsFilePath & "upload\person_other_web.xyt")
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", s)
            My.Application.DoEvents()
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "xytxytxyt=========xytxytxyt" & vbCrLf)
            ' After the six parts, a last separator and "end.xyt" mark the end of the data. The
            ' contents of licence.xyx follow only if that file exists, and "stop.xyt" closes the
            ' file.
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "end.xyt" & vbCrLf)
            If My.Computer.FileSystem.FileExists(gsFilePath & "licence.xyx") = True Then
                s = System.IO.File.ReadAllText(gsFilePath & "licence.xyx")
                System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", s)
            End If
            System.IO.File.AppendAllText(gsFilePath & "upload\upload.me", "stop.xyt" & vbCrLf)
            ' The six part files are removed once they have been copied into upload.me; upload.me
            ' itself stays on disk.
            System.IO.File.Delete(gsFilePath & "upload\person_web.xyt")
            System.IO.File.Delete(gsFilePath & "upload\person_children_web.xyt")
            System.IO.File.Delete(gsFilePath & "upload\marriage_web.xyt")
            System.IO.File.Delete(gsFilePath & "upload\person_marriage_web.xyt")
            System.IO.File.Delete(gsFilePath & "upload\other_web.xyt")
            System.IO.File.Delete(gsFilePath & "upload\person_other_web.xyt")

            ProgressBar1.Visible = False
            btnStop.Visible = False
            gbStop = False
            Me.Cursor = Cursors.Arrow
            ' Process.Start with a web address opens it in the default browser under .NET
            ' Framework.
            System.Diagnostics.Process.Start("https://genealogy-site.example/uploaddata.php")

        Catch ex As Exception
            MsgBox(Err.Description)
        Finally
            ProgressBar1.Visible = False
            btnStop.Visible = False
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same licence and unsaved-change checks as the data upload, then only opens the
    ''' media upload page; nothing is written locally.
    ''' </summary>
    Private Sub btnUploadMedia_Click(sender As Object, e As EventArgs) Handles btnUploadMedia.Click
        Try
            Dim sMsg As String = "This is a trial version." & vbCrLf & "You must have a Key Code before you can" & vbCrLf & "upload anything to the website."

            If gbLicensed = False Then
                MsgBox(sMsg, MsgBoxStyle.Information)
                Exit Sub
            End If

            If gbChanged = True Or gbSourceChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If
            If gsFamilyName <> "" Then
                If vbCancel = MsgBox("Click OK upload " & gsFamilyName & " media files.", vbOKCancel Or vbCritical Or vbQuestion Or vbDefaultButton2, "Please check") Then
                    Exit Sub
                End If
            End If

            System.Diagnostics.Process.Start("https://genealogy-site.example/uploadmedia.php")

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btnSeeWebFolder_Click(sender As Object, e As EventArgs) Handles btnSeeWebFolder.Click
        Try
            Dim sMsg As String = "This is a trial version." & vbCrLf & "You must have a Key Code before you can" & vbCrLf & "have a folder at XY Family Tree."

            If gbLicensed = False Then
                MsgBox(sMsg, MsgBoxStyle.Information)
                Exit Sub
            End If

            If gbChanged = True Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", , "OBNEDOR")
                Exit Sub
            End If

            ' GetUserFolder returns the saved web folder name. An empty result means none is saved
            ' yet, so the user is sent to Tools > Options instead of browsing.
            Dim folder As String = GetUserFolder()
            If folder <> "" Then

                ' vbYesNo + vbQuestion adds the two flag values. Answering No exits without
                ' opening anything.
                If MsgBox("Browse to genealogy-site.example/family/" & folder & "  ", vbYesNo + vbQuestion, "OBNEDOR") = MsgBoxResult.Yes Then
                    System.Diagnostics.Process.Start("https://genealogy-site.example/family/" & folder)
                Else
                    Exit Sub
                End If
            Else
                MsgBox("You need to name a web folder. Use Tools > Options")
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Only shows an explanation; no date is parsed here.
    ''' </summary>
    Private Sub ToolStripMenuItemDateFormat_Click(sender As Object, e As EventArgs)
        MsgBox("Year is determined by a group of 4 numbers. Dates can be in any format but year is the first group of 4 consecutive digits in date of birth or date of death." & vbCrLf & vbCrLf & "Year is only used for display purposes.", MsgBoxStyle.Information)
    End Sub

    Private Sub ToolStripMenuItemWebFolder_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemWebFolder.Click
        Try
            Dim username As String = GetUserFolder()

            ' The saved folder is the InputBox default. Cancel or a cleared box returns "", which
            ' is never saved.
            Dim newfolder As String = InputBox("Please put the name of your XY Family Tree" & vbCrLf & "web folder in the box below." & vbCrLf & "If you do not have a folder please register at" & vbCrLf & "genealogy-site.example", "Current web folder is:" & username, username)
            ' Option Compare Text makes this <> case-insensitive, so changing only letter case,
            ' e.g. "Smith" to "smith", saves nothing. Any other new name is stored in lower case.
            If newfolder <> username And newfolder <> "" Then
                SaveUserFolder(LCase(newfolder))
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

End Class
