Imports System.IO
''' <summary>
''' Picks an XYXchange file (made by File > Export XYXchange) and unpacks it with UnzipXYX into a
''' new family folder under the name typed. Form1 reloads the family list when this closes.
''' </summary>
Public Class fImportXYX

    ''' <summary>
    ''' The dialog's file name goes into the file box, and a name is suggested only while the name
    ''' box is still empty, so a name typed before browsing is kept.
    ''' </summary>
    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Try
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                TextBoxFile.Text = OpenFileDialog1.FileName
                ' Offers the exported name, without the _zipped ending the export adds.
                If TextBoxName.Text = "" Then
                    ' Replace is case-sensitive here, so C:\x\smith_zipped.xyx gives "smith" but a
                    ' name ending "_ZIPPED" would be left whole.
                    TextBoxName.Text = Replace(Path.GetFileNameWithoutExtension(OpenFileDialog1.FileName), "_zipped", "")
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        ' The trimmed name is used for every check and for the folder, so spaces typed around it
        ' never reach the folder name.
        Dim sName As String = Trim(TextBoxName.Text)
        Try
            ' The checks run in this order: the file exists, the name is usable, the name is free;
            ' any failure returns before a folder is made, and the dialog stays open.
            If File.Exists(TextBoxFile.Text) = False Then
                MsgBox("Please choose the XYXchange file to import.", MsgBoxStyle.Exclamation, "OBNEDOR")
                Exit Sub
            End If
            If Len(sName) = 0 Or FileNameIsOk(sName) = False Then
                MsgBox("This would not be a valid file name.", MsgBoxStyle.Exclamation, sName)
                Exit Sub
            End If
            If CheckFamilyNames(sName) = True Then
                MsgBox("This family name is already in use." & vbCrLf & vbCrLf & "Please choose another name for the imported family.", MsgBoxStyle.Exclamation, sName)
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            ' gsFilePath must end with a backslash; for the name Back this gives gsFilePath &
            ' "families\Back\".
            Dim sFolder As String = gsFilePath & "families\" & sName & "\"
            ' The folder is made first because UnzipXYX is handed it as the place to unpack into.
            My.Computer.FileSystem.CreateDirectory(sFolder)
            Dim bDone As Boolean = UnzipXYX(TextBoxFile.Text, sFolder)
            Cursor = Cursors.Arrow
            ' When UnzipXYX returns False nothing is shown and DialogResult is left unset, so the
            ' dialog stays open.
            If bDone Then
                MsgBox("The XYXchange file has been imported as the family " & sName & "." & vbCrLf & vbCrLf & "Choose it from the list of families on the menu bar.", MsgBoxStyle.Information, "OBNEDOR")
                ' Setting DialogResult on a modal dialog closes it and hands OK back to the
                ' caller.
                DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            ' The cursor is reset here as well, since the error may come after the wait cursor was
            ' set.
            Cursor = Cursors.Arrow
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub

End Class
