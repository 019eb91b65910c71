''' <summary>
''' Attaches a source, either a file path or a web address, to the current person, or sets an image
''' as that person's picture. Save writes the description into gArrSource at the column held in the
''' form's Tag and the person-specific notes into gArrLinkPersonSource at the column given by
''' TextBoxLinkRow. It then stores both through SaveSourceXML and SaveLinkPeopleSourcesXML and
''' refreshes Form1 with DoubleClickPerson. The picture button copies the image into the links
''' subfolder under the name in TextBoxFocalName, replacing an existing .jpg, .jpeg or .gif first,
''' then calls ReadArray. Each button closes the form even after an error, except the early exits in
''' Save.
''' </summary>
Public Class fAddSource

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try

            ' An empty entry returns without closing the form, so the user can fill it in.
            If TextBoxSourceFile.Text = "" Then
                MsgBox("You have not given a file or URL.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            End If

            Dim sSource As String = Microsoft.VisualBasic.Left(TextBoxSourceFile.Text, 4)
            If sSource = "www." Or sSource = "http" Then
                'This text marks the source as a URL or web page path.
            Else
                'a file is saved in the LINKS folder.

                If TextBoxSourceDescription.Enabled Then
                    ' Only the bare file name is kept, so "C:\pics\a.jpg" is checked and stored as
                    ' gsFamilyPath & "links\a.jpg".
                    Dim sNewFileName As String = TextBoxSourceFile.Text 'full path
                    Dim oFinfo As IO.FileInfo
                    oFinfo = My.Computer.FileSystem.GetFileInfo(sNewFileName)
                    sNewFileName = oFinfo.Name 'file name of chosen file
                    Dim vFileExists As Boolean = My.Computer.FileSystem.FileExists(gsFamilyPath & "links\" & sNewFileName)

                    ' If a file of that name is already in links, nothing is copied and the stored
                    ' path is left unchanged.
                    If vFileExists = False Then
                        'I can't track successful salvaging of image locations and must require
                        'users to save images to the LINKS folder by active copying.
                        'copy the file if the user wants to do so.
                        Select Case MsgBox("Do you want to MAKE A COPY OF this file in your local folder?" & vbCrLf & _
                        "Choose No if only you want to POINT TO the the original file.", MsgBoxStyle.Question + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, "Copy this file?")
                            ' Cancel returns before anything is saved, and the form stays open.
                            Case MsgBoxResult.Cancel
                                Exit Sub
                            Case MsgBoxResult.Yes
                                ' A path already starting with "links" is relative to
                                ' gsFamilyPath, so it is stored as typed instead of being copied.
                                If Microsoft.VisualBasic.Left(TextBoxSourceFile.Text, 5) <> "links" Then
                                    If My.Computer.FileSystem.FileExists(gsFamilyPath & "links\" & sNewFileName) = False Then
                                        My.Computer.FileSystem.CopyFile(TextBoxSourceFile.Text, gsFamilyPath & "links\" & sNewFileName)
                                    End If
                                    ' The stored path is relative, e.g. "links\a.jpg", so it
                                    ' depends on gsFamilyPath when it is read back.
                                    gArrSource(1, Tag) = "links\" & sNewFileName
                                Else
                                    gArrSource(1, Tag) = TextBoxSourceFile.Text
                                End If
                        End Select
                    End If
                End If
            End If

            ' The description is saved on every path that reaches here, including web addresses
            ' and files that were not copied.
            gArrSource(2, Tag) = TextBoxSourceDescription.Text
            SaveSourceXML()

            ' The text of TextBoxLinkRow is converted to an array index; if it is not numeric, the
            ' conversion raises an error that the Catch reports.
            gArrLinkPersonSource(2, TextBoxLinkRow.Text) = TextBoxSourcePersonNotes.Text
            SaveLinkPeopleSourcesXML()

            ' Redisplays the current person so the new source shows at once.
            Form1.DoubleClickPerson(Form1.TextBoxCurrentRow.Text, 0)
        Catch ex As Exception
            MsgBox("An error has occurred in the add source module. " & vbCrLf & Err.Description & Err.Number, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try

        Me.Close()
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' Errors from ReadArray are only reported, and the form still closes.
            ReadArray()
        Catch ex As Exception
            MsgBox("An error has occurred in the add module.", MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
        Me.Close()
    End Sub
    Private Sub btnSaveAsID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveAsID.Click

        Try
            Dim sSourcePath As String = TextBoxSourceFile.Text
            Dim sId As String
            ' The extension is lowercased, so ".JPG" matches ".jpg".
            Dim sExt As String = LCase(My.Computer.FileSystem.GetFileInfo(sSourcePath).Extension)
            If sExt = ".jpg" Or sExt = ".jpeg" Or sExt = ".gif" Then
            Else
                MsgBox("Only jpg, png and gif files may be used here.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "OBNEDOR")
                Exit Sub
            End If

            ' Paths relative to the family folder are resolved against it before copying.
            If Microsoft.VisualBasic.Left(sSourcePath, 5) = "links" OrElse (Not System.IO.File.Exists(sSourcePath) AndAlso System.IO.File.Exists(gsFamilyPath & sSourcePath)) Then
                sSourcePath = gsFamilyPath & sSourcePath
            End If
            ' sId has no extension, and the copy takes the source's extension, so a jpg source for
            ' "Ann" becomes "Ann.jpg" even when "Ann.gif" was the one deleted.
            sId = gsFamilyPath & "links\" & TextBoxFocalName.Text
            ' The extensions are tested in the order jpg, jpeg, gif, and only the first one found
            ' is deleted.
            If My.Computer.FileSystem.FileExists(sId & ".jpg") = True Then
                If MsgBox("Do you want to replace the existing picture?", MsgBoxStyle.OkCancel, "OBNEDOR") = MsgBoxResult.Ok Then
                    ' The shown image is disposed and cleared first so that its file is released
                    ' before it is deleted.
                    Form1.PictureBox1.Image.Dispose()
                    Form1.PictureBox1.Image = Nothing
                    My.Computer.FileSystem.DeleteFile(sId & ".jpg")
                    FileSystem.FileCopy(sSourcePath, sId & sExt)
                End If
            ElseIf My.Computer.FileSystem.FileExists(sId & ".jpeg") = True Then
                If MsgBox("Do you want to replace the existing picture?", MsgBoxStyle.OkCancel, "OBNEDOR") = MsgBoxResult.Ok Then
                    Form1.PictureBox1.Image.Dispose()
                    Form1.PictureBox1.Image = Nothing
                    My.Computer.FileSystem.DeleteFile(sId & ".jpeg")
                    FileSystem.FileCopy(sSourcePath, sId & sExt)
                End If
            ElseIf My.Computer.FileSystem.FileExists(sId & ".gif") = True Then
                If MsgBox("Do you want to replace the existing picture?", MsgBoxStyle.OkCancel, "OBNEDOR") = MsgBoxResult.Ok Then
                    Form1.PictureBox1.Image.Dispose()
                    Form1.PictureBox1.Image = Nothing
                    My.Computer.FileSystem.DeleteFile(sId & ".gif")
                    FileSystem.FileCopy(sSourcePath, sId & sExt)
                End If
            Else
                ' With no existing picture, the file is copied without asking.
                FileSystem.FileCopy(sSourcePath, sId & sExt)
            End If
            ReadArray()
            Form1.DoubleClickPerson(Form1.TextBoxCurrentRow.Text, 0)

        Catch ex As Exception
            Select Case Err.Number
                Case 5
                    MsgBox("Unfortunately it is not possible to copy the picture this way." & vbCrLf & _
                    "Please save the picture using your browser then find it on your PC.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "OBNEDOR")
                Case 53
                    MsgBox("The file could not be found.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "OBNEDOR")
                ' Form1 is refreshed here because its picture may already have been cleared before
                ' the failure.
                Case 57
                    MsgBox("The default picture is in use by another program at this moment" & vbCrLf & _
                    "and cannot be changed.", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "OBNEDOR")
                    Form1.DoubleClickPerson(Form1.TextBoxCurrentRow.Text, 0)
                Case Else
                    ' The error number is used as the message box title.
                    MsgBox(Err.Description, MsgBoxStyle.OkOnly, Err.Number)
            End Select
        End Try
        Me.Close()
    End Sub
End Class
