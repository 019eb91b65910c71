' Drives the main form's update-check flow, dialog launchers, ID stepping, exchange-file
' import/export, grid column sizing and source-grid click handling. Two background workers carry
' the update checks: their DoWork handlers run off the UI thread and leave their results in shared
' fields such as msMessage and msLatest, and the matching RunWorkerCompleted handlers read those
' fields on the UI thread to decide whether to show fCheckMessage or fCheckVersion. Most actions
' first test the shared gbChanged and gbSourceChanged flags and refuse to go on while edits are
' unsaved. With Option Compare Text, the plain = and < string comparisons here ignore case.
Option Compare Text
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports System.Text
Imports System.Xml
Imports System.IO

Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Runs on the UI thread once the first worker finishes, so it can safely touch forms. Any open
    ''' fCheckMessage is closed first, so only one copy shows at a time.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try
            If Application.OpenForms.Item("fCheckMessage") IsNot Nothing Then Application.OpenForms.Item("fCheckMessage").Close()
            Dim PresentDateInteger As Long
            ' Turns today into an eight-digit yyyyMMdd number, which grows day by day, so a plain
            ' numeric comparison with CheckLastMessage() orders the days.
            PresentDateInteger = CLng(Format(Now, "yyyyMMdd"))
            ' When CheckLastMessage() is today or later, the message is always shown, and a "The
            ' requested URL" reply is replaced with a generic notice. Otherwise the message is
            ' shown only if it contains neither "Unable to check" nor "The requested URL", so
            ' failed checks stay silent.
            If CheckLastMessage() >= PresentDateInteger Then
                If InStr(msMessage, "The requested URL", CompareMethod.Text) <> 0 Then msMessage = "This service is unavailable at this time."
                fCheckMessage.Top = Me.Top + 250
                fCheckMessage.Left = Me.Left + 50
                fCheckMessage.LabelText.Text = msMessage
                fCheckMessage.Show()
            Else
                If InStr(msMessage, "Unable to check", CompareMethod.Text) <> 0 Then
                Else
                    If InStr(msMessage, "The requested URL", CompareMethod.Text) <> 0 Then
                    Else
                        fCheckMessage.Top = Me.Top + 250
                        fCheckMessage.Left = Me.Left + 50
                        fCheckMessage.LabelText.Text = msMessage
                        fCheckMessage.Show()
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    ''' <summary>
    ''' With Check False the version worker starts unconditionally. Otherwise it starts only when
    ''' CheckUpdate() is truthy. RunWorkerAsync raises an error if the worker is still busy, and the
    ''' Catch shows that error.
    ''' </summary>
    Public Sub CheckVersion(Optional ByVal Check As Boolean = True)
        Try
            If Check = False Then
                BackgroundWorker2.RunWorkerAsync()
            Else
                If CheckUpdate() Then
                    BackgroundWorker2.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on a worker thread and only stores the result in msLatest. All display is left to the
    ''' completed handler, which runs back on the UI thread.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        msLatest = IsLatestVersion()
    End Sub

    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        If Application.OpenForms.Item("fCheckVersion") IsNot Nothing Then Application.OpenForms.Item("fCheckVersion").Close()
        ' A failed check is always shown, whatever miFlagLatest holds. LinkArea(1, 0) has zero
        ' length, so the label carries no clickable link. Exit Sub skips the flag logic below.
        If InStr(msLatest, "Unable to check", CompareMethod.Text) <> 0 Then
            fCheckVersion.LinkLabel1.Text = msLatest
            fCheckVersion.LinkLabel1.LinkArea = New LinkArea(1, 0)
            fCheckVersion.RadioButton1.Checked = True
            fCheckVersion.Top = Me.Top + 50
            fCheckVersion.Left = Me.Left + 50
            fCheckVersion.Show()
            Exit Sub
        End If
        ' Flag 0 shows the form only when CheckUpdate() compares below today's yyyyMMdd string and
        ' msLatest begins with "A newer". Flag 1 always shows it. Any other value shows nothing.
        Select Case miFlagLatest
            Case 0
                If CheckUpdate() < Format(Now, "yyyyMMdd") Then
                    If Strings.Left(msLatest, 7) = "A newer" Then
                        fCheckVersion.LinkLabel1.Text = msLatest
                        ' Makes characters 51 to 60 of the label text the clickable link.
                        fCheckVersion.LinkLabel1.LinkArea = New LinkArea(51, 10)
                        fCheckVersion.RadioButton1.Checked = True
                        fCheckVersion.Top = Me.Top + 50
                        fCheckVersion.Left = Me.Left + 50
                        fCheckVersion.Show()
                    End If
                End If
            Case 1
                fCheckVersion.LinkLabel1.Text = msLatest
                fCheckVersion.LinkLabel1.LinkArea = New LinkArea(51, 10)
                fCheckVersion.RadioButton1.Checked = True
                fCheckVersion.Top = Me.Top + 50
                fCheckVersion.Left = Me.Left + 50
                fCheckVersion.Show()
        End Select
    End Sub
    '='''''''''KINSHIP
    Private Sub seeKinshipForm(ByVal iRow As Integer)
        ' Any open fKinship is closed before a fresh one is shown modally. The wait cursor stays
        ' on until the dialog is dismissed, because ShowDialog blocks. The title is built from
        ' columns 4 and 2 of the focal person's row in gArrPerson.
        Try
            If Application.OpenForms.Item("fKinship") IsNot Nothing Then Application.OpenForms.Item("fKinship").Close()
            Dim f = New fKinship
            Cursor = Cursors.WaitCursor
            f.Text = "Kinship of " & gArrPerson(4, giFocalRow) & " " & gArrPerson(2, giFocalRow)
            f.StartPosition = FormStartPosition.CenterScreen
            f.ShowDialog()
            Cursor = Cursors.Arrow
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Private Sub btnKinship_Click(sender As Object, e As EventArgs) Handles btnKinship.Click
        Try
            ' Kinship is blocked while person or source edits are unsaved. DoEvents lets pending
            ' UI messages finish before the modal dialog takes over.
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
            Else
                Application.DoEvents()
                seeKinshipForm(giFocalRow)
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Public Sub ChooseBrowser()
        Try
            ' Closes any existing instance so that only the new modal dialog is open.
            If Application.OpenForms.Item("fBrowser") IsNot Nothing Then Application.OpenForms.Item("fBrowser").Close()
            Dim f = New fBrowser
            f.StartPosition = FormStartPosition.CenterScreen
            f.ShowDialog()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Private Sub BrowserToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemBrowser.Click
        Try
            Call ChooseBrowser()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Public Sub ChooseColorScheme()
        Try
            ' Follows the same pattern as ChooseBrowser: close any open copy, then show a new
            ' centred modal dialog.
            If Application.OpenForms.Item("fColorScheme") IsNot Nothing Then Application.OpenForms.Item("fColorScheme").Close()
            Dim f = New fColorScheme()
            f.StartPosition = FormStartPosition.CenterScreen
            f.ShowDialog()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    '='''''''''ID (less, more)
    Private Sub btnIDless_Click(sender As Object, e As EventArgs) Handles btnIDless.Click
        If gbChanged Or gbSourceChanged Then
            MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
        Else : Dim iRow As Integer
            Try
                ' Steps one row back from the row of the ID in TextBoxID. For example, an ID on
                ' row 5 gives row 4, which opens through DoubleClickPerson(4, 0). An ID on row 1
                ' gives 0, which fails the > 0 test and shows the first-ID message.
                iRow = GetPersonRowFromID(TextBoxID.Text) - 1
                If iRow > 0 And iRow <= gArrPerson.GetUpperBound(1) Then
                    DoubleClickPerson(iRow, 0)
                Else
                    MsgBox("You are already at the first ID", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        End If
    End Sub
    Private Sub btnIDmore_Click(sender As Object, e As EventArgs) Handles btnIDmore.Click
        If gbChanged Or gbSourceChanged Then
            MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
        Else : Dim iRow As Integer
            Try
                ' Steps one row forward. A result past GetUpperBound(1), the row dimension of
                ' gArrPerson, shows the last-ID message instead.
                iRow = GetPersonRowFromID(TextBoxID.Text) + 1
                If iRow > 0 And iRow <= gArrPerson.GetUpperBound(1) Then
                    DoubleClickPerson(iRow, 0)
                Else
                    MsgBox("You are already at the last ID", MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            Catch ex As Exception
                MsgBox(Err.Description)
            End Try
        End If
    End Sub
    Private Sub ToolStripMenuItemImportXYXchange_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemImportXYXchange.Click
        Dim sMsg As String
        Try
            ' Only unsaved person edits (gbChanged) block the import; gbSourceChanged is not
            ' checked here.
            If gbChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            End If
            If gbLicensed = False Then
                ' An unlicensed copy holding more than two families, for example three, stops here
                ' with the upgrade message before any import dialog opens.
                If giCountFamilies > 2 Then
                    sMsg = "The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people."
                    sMsg = sMsg & vbCrLf & vbCrLf & "By upgrading you will receive a Key Code that will remove these limitations."
                    sMsg = sMsg & vbCrLf & vbCrLf & "Using the menu bar above, click Help > Upgrade"
                    MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "OBNEDOR")
                    Exit Sub
                End If
            End If
            ' The empty lock is removed before importing. After the modal import dialog closes,
            ' LoadFamilyNames reloads the family list so that an imported family appears.
            DestroyEmptyLock()
            sMsg = "When you import an XYXchange file you will also get copies of all associated media and files that the originator has bundled. This may include a history of daily changes."
            MsgBox(sMsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "OBNEDOR importing XYXchange")
            If Application.OpenForms.Item("fImportXYX") IsNot Nothing Then Application.OpenForms.Item("fImportXYX").Close()
            Dim f = New fImportXYX
            f.StartPosition = FormStartPosition.CenterScreen
            f.ShowDialog() 'so this form goes to the IMPORTXYX form and dialog into the xyx file and imports
            LoadFamilyNames()
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Private Sub ToolStripMenuItemExportXYXchange_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemExportXYXchange.Click
        Try
            Dim sMsg, sName As String
            If gbChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            End If
            sMsg = "Exporting to XYXchange will create a zipped file containing the whole of the " & gsFamilyName & " family folder, including media files and previous backups. "
            sMsg = sMsg & "This is the ideal way to share your work with someone else or to create a file to store safely in another place." & vbCrLf & vbCrLf
            sMsg = sMsg & "If you only want to send the family data without supporting media and other files you should create a copy of this family "
            sMsg = sMsg & "and remove the indivudual parts you don't want to send, then send the copy."
            ' Cancelling the explanation stops the export before anything is created.
            If MsgBox(sMsg, MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "Export to XYXchange") = MsgBoxResult.Cancel Then Exit Sub

            sName = InputBox("Please type a name for the exported file.", "Export as XYXchange File")
            ' InputBox returns an empty string both on Cancel and on blank input, so either one
            ' ends the export.
            If Len(sName) = 0 Then Exit Sub
            ' The my_files subfolder is made under the family folder if it is missing.
            ' gsFamilyPath is joined without a separator, so it is expected to end with one
            ' already.
            If Directory.Exists(gsFamilyPath & "my_files") = False Then
                Directory.CreateDirectory((gsFamilyPath & "my_files"))
            End If
            ' For a typed name "smith", the target is gsFamilyPath & "my_files\smith_zipped.xyx".
            ' CheckBeforeExport must approve that file name before zipping starts.
            If CheckBeforeExport(sName & "_zipped.xyx") Then
                Cursor = Cursors.WaitCursor
                ' The empty lock is removed before zipping and recreated afterwards, whether
                ' ZipToXYX succeeds or fails, so the lock state is restored either way.
                DestroyEmptyLock()
                Dim sMsg2 As String
                If ZipToXYX(gsFamilyPath, gsFamilyPath & "my_files\" & sName & "_zipped.xyx") Then
                    sMsg2 = "Your XYXchange file has been created as:" & vbCrLf & gsFamilyPath & "my_files\" & sName & "_zipped.xyx " & vbCrLf & vbCrLf & "This can be attached to an email or copied to a secure backup location."
                Else
                    sMsg2 = "Your XYXchange file could not be created."
                End If
                CreateEmptyLock()
                Cursor = Cursors.Arrow
                MsgBox(sMsg2, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "OBNEDOR")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Private Sub btnSimilarForenames_Click(sender As Object, e As EventArgs) Handles btnSimilarForenames.Click
        ' An empty string stands for the name part left out of the search. The surname and
        ' both-names buttons below follow the same convention.
        SearchNames(TextBoxForename.Text, "")
    End Sub

    Private Sub btnSimilarSurnames_Click(sender As Object, e As EventArgs) Handles btnSimilarSurnames.Click
        SearchNames("", TextBoxSurname.Text)
    End Sub

    Private Sub btnSimilarBothnames_Click(sender As Object, e As EventArgs) Handles btnSimilarBothnames.Click
        SearchNames(TextBoxForename.Text, TextBoxSurname.Text)
    End Sub
    Private Sub Form1_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        Try
            If WindowState = FormWindowState.Maximized Then
                ' The ratios compare the new size with the last stored size: an 800-wide base
                ' grown to 1200 gives Xratio 1.5. Both branches store the new size, so restoring
                ' is measured against the maximized size.
                Xratio = Width / intX
                Yratio = Height / intY
                ResizeThem()
                ' Only the maximized branch shrinks the names combo by the ratio. For example, a
                ' 300-pixel combo with Xratio 1.5 becomes 200.
                ToolStripCboNames.Width = CInt(ToolStripCboNames.Width / Xratio)
                intX = Width
                intY = Height
            ElseIf WindowState = FormWindowState.Normal Then
                Xratio = Width / intX
                Yratio = Height / intY
                ResizeThem()
                intX = Width
                intY = Height
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try

    End Sub
#Region "Datagridview Columns"
    Private Sub DataGridViewSiblings_SizeChanged(sender As Object, e As EventArgs) Handles DataGridViewSiblings.SizeChanged
        Try
            ' Column 2 takes 75% and column 3 takes 20% of the grid width. A 400-pixel grid gives
            ' 300 and 80 pixels. Columns 2 and 3 must exist, or the error is shown in a message
            ' box. The three grids below use the same split.
            DataGridViewSiblings.Columns(2).Width = CInt(DataGridViewSiblings.Width * 0.75)
            DataGridViewSiblings.Columns(3).Width = CInt(DataGridViewSiblings.Width * 0.2)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Private Sub DataGridViewChildren_SizeChanged(sender As Object, e As EventArgs) Handles DataGridViewChildren.SizeChanged
        Try
            DataGridViewChildren.Columns(2).Width = CInt(DataGridViewChildren.Width * 0.75)
            DataGridViewChildren.Columns(3).Width = CInt(DataGridViewChildren.Width * 0.2)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Private Sub DataGridViewSpouse_SizeChanged(sender As Object, e As EventArgs) Handles DataGridViewSpouse.SizeChanged
        Try
            DataGridViewSpouse.Columns(2).Width = CInt(DataGridViewSpouse.Width * 0.75)
            DataGridViewSpouse.Columns(3).Width = CInt(DataGridViewSpouse.Width * 0.2)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
    Private Sub DataGridViewOther_SizeChanged(sender As Object, e As EventArgs) Handles DataGridViewOther.SizeChanged
        Try
            DataGridViewOther.Columns(2).Width = CInt(DataGridViewOther.Width * 0.75)
            DataGridViewOther.Columns(3).Width = CInt(DataGridViewOther.Width * 0.2)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub
#End Region

    Private Sub btnFindSource_Click(sender As Object, e As EventArgs) Handles btnFindSource.Click
        Try
            ' The search is refused while any edits are unsaved. Any open fclsChildFind is closed
            ' before the results form is used.
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            End If
            CloseForm("fclsChildFind")
            If TextBoxFindSource.Text = "" Then
                MsgBox("Please put some text in the box.", MsgBoxStyle.Information, "OBNEDOR")
                Exit Sub
            End If
            frmOpenFile.Text = "Picture and source files in your " & gsFamilyName & "\links folder"
            ' Tag keeps the search text on the results form. Show comes before PopulateByNotes, so
            ' the form is already visible while it fills.
            frmOpenFile.Tag = TextBoxFindSource.Text
            frmOpenFile.Show()
            frmOpenFile.PopulateByNotes(TextBoxFindSource.Text)
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        Finally
            ' Clearing AcceptButton in Finally, whatever the outcome, means Enter will not fire
            ' this search again until the user types in the box.
            AcceptButton = Nothing
        End Try
    End Sub

    Private Sub TextBoxFindSource_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxFindSource.KeyPress
        ' Typing in the box makes Enter trigger the find button. The button's Click handler clears
        ' this again.
        AcceptButton = btnFindSource
    End Sub

    Private Sub TextBoxFindFamilies_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxFindFamilies.KeyPress
        AcceptButton = btnFindFamilies
    End Sub

    Private Sub btnFindFamilies_Click(sender As Object, e As EventArgs) Handles btnFindFamilies.Click
        Try
            If gbChanged Or gbSourceChanged Then
                MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
                Exit Sub
            End If
            CloseForm("fclsChildFind")
            If TextBoxFindFamilies.Text = "" Then
                MsgBox("Please put some text in the box.", MsgBoxStyle.Information, "OBNEDOR")
                Exit Sub
            End If
            frmOpenFamily.Text = "Family Folders containing the text " & Chr(34) & TextBoxFindFamilies.Text & Chr(34)
            frmOpenFamily.Show()
            ' The title quotes the search text with Chr(34). Populate runs after Show, as in the
            ' source search.
            frmOpenFamily.Populate(TextBoxFindFamilies.Text)
        Catch ex As Exception
            MsgBox(Err.Description)
        Finally
            AcceptButton = Nothing
        End Try
    End Sub

    Private Sub ToolStripMenuCheckConnections_Click(sender As Object, e As EventArgs) Handles ToolStripMenuCheckConnections.Click
        ' Shows the default instance without blocking, so the main form stays usable.
        frmCheckConnections.Show()
    End Sub
    Private Sub TabControl1_Deselecting(sender As Object, e As TabControlCancelEventArgs) Handles TabControl1.Deselecting
        ' Switching tabs is cancelled while source edits are unsaved, which keeps the user on the
        ' tab holding those edits.
        If gbSourceChanged Then
            MsgBox("Please save or cancel changes to your source data.", MsgBoxStyle.OkOnly, "OBNEDOR")
            e.Cancel = True
        End If
    End Sub
    Private Sub OnlineHelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OnlineHelpToolStripMenuItem.Click
        Try
            ' Hands the help address to the shell, which opens it in the default handler. A
            ' failure to launch is only reported.
            System.Diagnostics.Process.Start("https://software-help.example/help.htm")
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub SaveEphemeral(sxml As String)
        Try
            ' Append is False, so each call overwrites ephemeral.xml in the family folder rather
            ' than adding to it.
            Dim filewriter = My.Computer.FileSystem.OpenTextFileWriter(gsFamilyPath & "ephemeral.xml", False)
            Dim s As String
            ' A UTF-8 standalone XML declaration and a line feed are put before the given XML.
            ' WriteLine then adds a final line break.
            s = "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "UTF-8" & Chr(34) & " standalone=" & Chr(34) & "yes" & Chr(34) & "?>" & vbLf
            s = s & sxml
            ' The Using block disposes of the writer, which closes the file even if WriteLine
            ' fails.
            Using (filewriter)
                filewriter.WriteLine(s)
                s = ""
            End Using
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub TabControl1_Click(sender As Object, e As EventArgs) Handles TabControl1.Click
        Try
            ' The XML view is rebuilt each time TabPage8 is clicked while selected.
            If TabControl1.SelectedTab.Name = "TabPage8" Then ShowXML()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub OneClickDataGridViewSource()
        Try
            ' CurrentRow is Nothing when the grid has no current row, and reading Index then
            ' raises a null reference error.
            Dim irow As Integer : irow = DataGridViewSource.CurrentRow.Index
            TextBoxDataGridViewSourceRow.Text = irow
            DataGridRowMove(irow)
            btnFind.Tag = "nowt"
        Catch ex As Exception
            ' VB error 91 (object variable not set), the no-current-row case, is ignored silently.
            ' Any other error lets the user choose OK to send a report through SendError.
            If Err().Number = 91 Then
            ElseIf MsgBox(Err.Description & ERRORSUFFIX, MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton1, "Whoops! an error has occurred") = vbOK Then
                SendError(Me.Name, Err.Description, Err.Number)
            End If
        End Try
    End Sub
    Private Sub DataGridViewSource_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridViewSource.MouseClick
        Try
            ' A single click clears the double-click flag. WinForms raises MouseClick before
            ' MouseDoubleClick, so after a double click the flag stays True until the next single
            ' click.
            mbDoubleClicked = False
            iClickedRow = DataGridViewSource.CurrentRow.Index
            TextBoxDataGridViewSourceRow.Text = DataGridViewSource.CurrentRow.Index.ToString
            OneClickDataGridViewSource()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub DataGridViewSource_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles DataGridViewSource.MouseDoubleClick
        mbDoubleClicked = True
    End Sub

End Class 'form1
