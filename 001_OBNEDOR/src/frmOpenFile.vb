Option Compare Text
Public Class frmOpenFile

    Private Sub ShowListedImage(ByVal fileToDisplay As String)
        'Open an image file in a picturebox
        'Open the matching text in a textbox
        Try

            ' Files that are not readable images make Image.FromStream throw, and the catch
            ' below clears the picture instead.
            If My.Computer.FileSystem.FileExists(fileToDisplay) Then
                Me.PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
                Dim bmp1 As Bitmap
                Using stream As System.IO.Stream = System.IO.File.OpenRead(fileToDisplay)
                    bmp1 = Drawing.Image.FromStream(stream)
                End Using
                Me.PictureBox1.Image = bmp1
            Else
                Me.PictureBox1.Image = Nothing
            End If
        Catch ex As Exception
            Try
                Me.PictureBox1.Image = Nothing
            Catch ex2 As Exception
                MsgBox(Err.Description, , Err.Number)
            End Try
        End Try

        Try
            Me.TextBox1.Text = ""

            CloseForm("fclsChildFind")
            'Send the file name to find in the Source array, and then return a text
            Dim lCount As Integer
            Dim sFile As String
            ' Field 1 of each record is the file path, field 2 the description, and field 0 the
            ' code passed to Form1. Only the first matching record is used, so a path listed twice
            ' shows the first record's text.
            For lCount = 0 To gArrSource.GetUpperBound(1) Step 1
                'If filepath starts with links/ then prepend the gsPath; otherwise leave it alone
                If Microsoft.VisualBasic.Left(Me.ListBox1.SelectedItem.ToString, 6) = "links/" Then
                    sFile = gsFamilyPath & Me.ListBox1.SelectedItem.ToString
                Else
                    sFile = Me.ListBox1.SelectedItem.ToString
                End If

                'Check for text match after the gsPath has been taken into account
                If gArrSource(1, lCount) = sFile Then
                    Me.TextBox1.Text = gArrSource(2, lCount)
                    'Send the time-code to Form1 for textbox.find and selectionstart
                    Form1.btnFind_Click(gArrSource(0, lCount), Form1.Tag)
                    Exit For
                End If
            Next lCount

        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
        End Try

    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Dim sPath As String
        If Me.ListBox1.SelectedItem Is Nothing Then Exit Sub
        If Microsoft.VisualBasic.Left(Me.ListBox1.SelectedItem.ToString, 6) = "links\" Then
            sPath = gsFamilyPath & Me.ListBox1.SelectedItem.ToString
        Else
            sPath = Me.ListBox1.SelectedItem.ToString
        End If
        EnlargePicture(sPath)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim sPath As String
        ' Clearing the list leaves no item selected.
        If Me.ListBox1.SelectedItem Is Nothing Then Exit Sub

        If Microsoft.VisualBasic.Left(Me.ListBox1.SelectedItem.ToString, 6) = "links\" Then
            sPath = gsFamilyPath & Me.ListBox1.SelectedItem.ToString
        Else
            sPath = Me.ListBox1.SelectedItem.ToString
        End If

        ShowListedImage(sPath)
    End Sub

    Private Sub EnlargePicture(ByVal fileToDisplay As String)
        'Open an image file in a fullscale viewer
        Try
            Process.Start(fileToDisplay)
        Catch ex As Exception
            MsgBox("Can't enlarge this picture.", MsgBoxStyle.Information, "OBNEDOR")
        End Try
    End Sub

    Private Sub frmOpenFile_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Get rid of faults: clear the pic, and don't fire the click again in Form1
        PictureBox1.Image = Nothing
        ' An empty Tag makes the next Shown event reload the full list.
        Me.Tag = ""
    End Sub

    Public Sub Populate(ByVal sFilter As String)
        'Put source filenames in a listbox and display the first one
        Try
            Me.ListBox1.Items.Clear()

            ' This text marks "no filter", so a file-name filter typed as exactly this text lists
            ' every file.
            If sFilter = "000normal000" Then
                For Each foundFile As String In _
                My.Computer.FileSystem.GetFiles(gsFamilyPath & "links\", _
                FileIO.SearchOption.SearchAllSubDirectories, "*.*")
                    Me.ListBox1.Items.Add(foundFile)
                Next
            Else
                For Each foundFile As String In _
                My.Computer.FileSystem.GetFiles(gsFamilyPath & "links\", _
                FileIO.SearchOption.SearchAllSubDirectories, "*.*")

                    ' The match is made against the full path, including gsFamilyPath and
                    ' "links\", so a filter such as "links" matches every file. Case is ignored.
                    If InStr(foundFile, sFilter, CompareMethod.Text) Then
                        Me.ListBox1.Items.Add(foundFile)
                    End If
                Next
            End If

            If Me.ListBox1.Items.Count > 0 Then
                Me.ListBox1.SelectedIndex = 0
                ShowListedImage(Me.ListBox1.Items(0).ToString)
            End If

        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
        End Try
    End Sub

    Public Sub PopulateByNotes(ByVal sFilter As String)
        'Put source filenames in a listbox and display the first one
        Try
            Me.ListBox1.Items.Clear()

            Dim lCount As Integer
            ' The second dimension counts records, and the first selects the field within a
            ' record.
            For lCount = 0 To gArrSource.GetUpperBound(1) Step 1
                'Check notes for the piece of text and put all matching ones into the listbox
                If InStr(gArrSource(2, lCount), sFilter, CompareMethod.Text) Then
                    ' Paths come from the stored records, not from the disk, so a listed file may
                    ' no longer exist. The picture is then left empty.
                    Me.ListBox1.Items.Add(gArrSource(1, lCount))
                End If
            Next lCount

            If Me.ListBox1.Items.Count > 0 Then
                ' Clear leaves no item selected, so setting index 0 always raises
                ' SelectedIndexChanged, which shows the first entry.
                Me.ListBox1.SelectedIndex = 0
            End If

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        ListBox1_DoubleClick(sender, e)
    End Sub

    Private Sub btnSourceFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSourceFind.Click
        Try
            ' An empty filter is refused because InStr finds an empty string at position 1, and
            ' every note would match.
            If Me.TextBoxSourceFind.Text <> "" Then
                PopulateByNotes(Me.TextBoxSourceFind.Text)

            Else
                MsgBox("Please show some text to filter the notes on.", MsgBoxStyle.Information, "OBNEDOR")
            End If

        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
        End Try
    End Sub

    ''' <summary>
    ''' Any key typed here makes Enter press the text filter for the rest of the form's life.
    ''' </summary>
    Private Sub TextBoxSourceFind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxSourceFind.KeyPress
        'If enter pressed in SourceFind textbox then click on Source find button
        Me.AcceptButton = btnSourceFind
    End Sub

    Private Sub btnUnfilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnfilter.Click
        Populate("000normal000")
    End Sub

    Private Sub btnSourceFileFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSourceFileFind.Click
        Try
            If Me.TextBoxSourceFind.Text <> "" Then
                Populate(Me.TextBoxSourceFind.Text)

            Else
                MsgBox("Please show some text to filter the file name on.", MsgBoxStyle.Information, "OBNEDOR")
            End If

        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
        End Try
    End Sub

    Private Sub frmOpenFile_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Get rid of fault not firing click first time
        If Len(Me.Tag) = 0 Then
            Populate("000normal000")
        End If
    End Sub
End Class
