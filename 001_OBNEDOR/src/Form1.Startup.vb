Option Compare Text

Imports System.IO
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports Ionic.Zip
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when the family marker file is missing, or when the structure counts as new: no
    ''' "data" or "links" folder under the data root and at least two family folders. In that case
    ''' it deletes the marker first. For example, three family folders and neither root folder give
    ''' True and remove the marker. If either root folder exists, or there is only one family
    ''' folder, it returns the default False. An exception shows its message and also yields False.
    ''' </summary>
    Private Function CheckFileStructureIsNew() As Boolean
        'If the file structure is new then we need to:
        'delete the old do_not_delete.me file
        'This function returns true if the structure is new.

        CheckFileStructureIsNew = False
        Dim iCount As Integer
        Try
            If Not My.Computer.FileSystem.FileExists(gsFilePath & "families\do_not_delete.me") Then
                Return True
            End If


            If My.Computer.FileSystem.DirectoryExists(gsFilePath & "data") Then
                Exit Function
            End If

            If My.Computer.FileSystem.DirectoryExists(gsFilePath & "links") Then
                Exit Function
            End If

            ' Only counts the family subfolders. Their names are not examined, so "_web" counts
            ' too.
            For Each Path As String In My.Computer.FileSystem.GetDirectories(gsFilePath & "families\")
                iCount += 1
            Next

            If iCount < 2 Then
                Exit Function
            End If

            My.Computer.FileSystem.DeleteFile(gsFilePath & "families\do_not_delete.me")

            Return True

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Function

    ''' <summary>
    ''' Sets the two root paths every other method builds on. The config path is the program folder.
    ''' The data path defaults to the user's roaming application-data folder plus "OBNEDOR\", unless
    ''' filepath.cfg in the program folder overrides it.
    ''' </summary>
    Private Sub GetFilePath()
        gsConfigPath = Application.StartupPath & "\"
        Try
            gsFilePath = Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\OBNEDOR\"
            Dim pathline As String = ""
            Dim iFile As Integer = FreeFile()
            If IO.File.Exists(gsConfigPath & "filepath.cfg") Then
                FileOpen(iFile, gsConfigPath & "filepath.cfg", OpenMode.Input)
                Do While Not EOF(iFile)
                    pathline = LineInput(iFile)
                    ' Under Option Compare Text the match ignores case and can occur anywhere in
                    ' the line. Mid then drops the first nine characters, so the setting must
                    ' start the line. For example, "filepath=D:\Trees" gives "D:\Trees\". If
                    ' several lines match, the last one wins.
                    If InStr(pathline, "filepath=") Then
                        gsFilePath = Mid(pathline, 10) & "\"
                    End If
                Loop
                FileClose(iFile)
            End If
        Catch ex As Exception
            MsgBox("Error in path to files", MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Fills the family drop-down from the folder names under "families\" and records how many were
    ''' added in giCountFamilies.
    ''' </summary>
    Private Sub LoadFamilyNames()
        Dim iCount As Integer
        Dim sFileName As String
        Try
            ToolStripCboNames.Items.Clear()

            'look for any directories in gsFilePath & "families
            For Each Path As String In My.Computer.FileSystem.GetDirectories(gsFilePath & "families\")
                ' Len(gsFilePath) + 10 skips the root plus the nine characters of "families\". For
                ' example, with root "C:\X\" (length 5) and folder "C:\X\families\Smith", Mid
                ' starts at 15 and gives "Smith".
                sFileName = Mid(Path, Len(gsFilePath) + 10)
                If sFileName = "_web" Then
                    'do nothing we skip it.
                ElseIf gbLicensed = False And iCount >= 3 Then
                    'do nothing we skip it.
                Else
                    ToolStripCboNames.Items.Add(sFileName)
                    iCount += 1
                End If
            Next
            giCountFamilies = iCount
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "Load Family Names")
        End Try

    End Sub
    ''' <summary>
    ''' Chooses the global name array that matches the list kind and rewrites its file through
    ''' SaveArray, with no name removed. Because of Option Compare Text, the Case labels match
    ''' regardless of letter case.
    ''' </summary>
    Private Sub AddNameToAltList(ByVal sFile As String, ByVal iGroup As Integer, ByVal sName As String)
        'adds a name to the alts list
        Try

            Select Case sFile
                Case "Given"
                    SaveArray(garrNamesGiven, sFile)
                Case "Family"
                    SaveArray(garrNamesFamily, sFile)
                Case "PlaceOfBirth", "PlaceOfDeath"
                    SaveArray(garrNamesPlace, sFile)
            End Select


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Sorts a two-row table by group, then rewrites the matching names file from it. Column 0 is
    ''' unused. Row 0 holds group values and row 1 holds names.
    ''' </summary>
    Private Sub SaveArray(ByRef myArray(,) As String, ByVal sFile As String, Optional ByVal sRemove As String = "")
        Dim iOuter As Integer
        Dim iInner As Integer
        Dim iPlaceTop As Integer
        Dim sTempGroup As String
        Dim sTempName As String
        Dim iTest As Integer
        Dim sWrite As String
        Dim sNamesFile As String
        Try

            ' Both place kinds share one array and one file, "names-place.xyt".
            If sFile = "PlaceOfBirth" Or sFile = "PlaceOfDeath" Then sFile = "Place"

            ' Bubble sort on the numeric value of the group row, over columns 1 to the upper
            ' bound. Each pass shortens the range by one because the largest group has settled at
            ' the end. For example, groups 3, 1, 2 become 1, 3, 2 and then 1, 2, 3 after the first
            ' pass. Val turns text that is not numeric into 0, so such groups sort first.
            For iTest = 1 To myArray.GetUpperBound(1) - 1
                iPlaceTop = myArray.GetUpperBound(1) - iTest
                For iOuter = 1 To iPlaceTop
                    If Val(myArray(0, iOuter)) > Val(myArray(0, iOuter + 1)) Then
                        sTempGroup = myArray(0, iOuter)
                        sTempName = myArray(1, iOuter)
                        myArray(0, iOuter) = myArray(0, iOuter + 1)
                        myArray(1, iOuter) = myArray(1, iOuter + 1)
                        myArray(0, iOuter + 1) = sTempGroup
                        myArray(1, iOuter + 1) = sTempName
                    End If
                Next
            Next

            sNamesFile = gsFilePath & "families\names-" & LCase(sFile) & ".xyt"

            Dim oWriter As System.IO.StreamWriter
            ' The False argument overwrites the file rather than appending to it.
            oWriter = My.Computer.FileSystem.OpenTextFileWriter(sNamesFile, False)

            Using oWriter
                oWriter.WriteLine("Group" & "," & "Name")
                For iInner = 1 To myArray.GetUpperBound(1)
                    sWrite = myArray(0, iInner) & "," & myArray(1, iInner)
                    ' Under Option Compare Text the comparison with sRemove ignores case. With the
                    ' default empty sRemove, only empty names are dropped. Dropped entries are not
                    ' written and are blanked in the array with group -1, so they sort to the
                    ' front on the next save.
                    If myArray(1, iInner) <> sRemove And myArray(1, iInner) <> "" Then
                        oWriter.WriteLine(sWrite)
                    Else
                        myArray(0, iInner) = CStr(-1)
                        myArray(1, iInner) = ""
                    End If
                Next
            End Using

        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try

    End Sub

    ''' <summary>
    ''' Removes every entry whose name equals sName from the chosen list, then saves it. The place
    ''' branch passes "place" in lower case, which is lower-cased anyway, so it still writes
    ''' "names-place.xyt".
    ''' </summary>
    Private Sub RemoveNameFromAltList(ByVal sFile As String, ByVal sName As String)
        'removes a name from the alts list
        Try

            Select Case sFile
                Case "Given"
                    SaveArray(garrNamesGiven, sFile, sName)
                Case "Family"
                    SaveArray(garrNamesFamily, sFile, sName)
                Case "PlaceOfBirth", "PlaceOfDeath"
                    SaveArray(garrNamesPlace, "place", sName)
            End Select


        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the start family and focuses the start person. It reads obnedor.cnf only while
    ''' giStartPerson is 0, makes sure the family folder and its data files exist, and loads the
    ''' data through ReadArray. Then it resets navigation history and shows the person. On a failed
    ''' read or a stop request it calls itself again, so every exit path has to reset the state that
    ''' triggered the retry.
    ''' </summary>
    Private Sub StartFromScratch()
        Dim iStart As Integer
        Dim i As Integer
        Dim iRow As Integer
        Try
            ProgressBar1.Visible = True
            My.Application.DoEvents()

            CheckOrCreateSubFolders()
            MakeStartFile()

            ' Set to -1 before loading. The later check for 0 only hides the tabs when something
            ' has set the row to 0.
            giFocalRow = -1
            Me.Refresh()
            Dim sStartFile As String = gsFilePath & "obnedor.cnf"
            Dim inl As String
            Dim ipos As Integer
            Dim bAncestralView As Boolean = False
            Dim bFileExists As Boolean

            ' When no year format is found, the year position falls back to 1.
            If GetYearFormat() = True Then
            Else
                giYearPos = 1
            End If

            GetTopmost()

            If giStartPerson = 0 Then
                If File.Exists(sStartFile) Then
                    ' Uses the fixed file number 199 instead of FreeFile. A file left open on that
                    ' number by an earlier pass would raise a file error.
                    FileOpen(199, sStartFile, OpenMode.Input)

                    Do While Not EOF(199)
                        inl = LineInput(199)
                        ' Each line is parsed as key=value. Lines without "=", or with "=" first,
                        ' are ignored. Keys are compared without regard to case.
                        ipos = InStr(1, inl, "=")
                        If ipos > 1 Then
                            Select Case Mid(inl, 1, ipos - 1)
                                Case "StartID"
                                    ' Val reads the leading number and ignores trailing text. If
                                    ' the value is not numeric, the ID becomes 0.
                                    i = CInt(Val(Trim(Mid(inl, ipos + 1))))
                                    giStartPerson = i
                                    giStartPersonID = i
                                Case "Dataset"
                                    ' A family chosen earlier keeps priority over the config file.
                                    ' An unknown dataset falls back to Sample_Data with person 1.
                                    ' Lines are handled in order, so a StartID line after the
                                    ' Dataset line still overrides that fallback person.
                                    If gsFamilyName = "" Then
                                        gsFamilyName = Trim(Mid(inl, ipos + 1))
                                        gsStartFamilyName = gsFamilyName

                                        If ToolStripCboNames.Items.Contains(gsFamilyName) Then
                                        Else
                                            gsFamilyName = "Sample_Data"
                                            giStartPerson = 1
                                            i = 1
                                        End If
                                    End If

                                Case "AncestralView"

                                    If Trim(Mid(inl, ipos + 1)) = "True" Then bAncestralView = True
                                    gbStartAncestralView = bAncestralView
                                Case "StartMaximized"
                                    If Trim(Mid(inl, ipos + 1)) = "True" Then
                                        gbStartMaximized = True
                                    End If
                                Case Else

                            End Select

                        End If
                    Loop

                    FileClose(199)
                Else ' the obnedor.cnf file does not exist
                    ' With -1 as the target ID, the row search below matches only a row whose ID
                    ' is -1. Otherwise it falls back to row 1.
                    i = -1
                End If
            Else
                i = -1
            End If


            If gsFamilyName = "" Then
                gsFamilyName = "Sample_Data"
            End If

            ' Every later file path hangs off this family folder, so it has to be set before the
            ' existence checks.
            gsFamilyPath = gsFilePath & "families\" & gsFamilyName & "\"

            If Not System.IO.Directory.Exists(gsFamilyPath & "links") Then
                System.IO.Directory.CreateDirectory(gsFamilyPath & "links")
            End If

            If Not System.IO.Directory.Exists(gsFamilyPath & "my_files") Then
                System.IO.Directory.CreateDirectory(gsFamilyPath & "my_files")
            End If


            ' Either the newer ".xyt" file or the older ".xml" name counts as existing data. Only
            ' when both are absent is an empty file created.
            bFileExists = File.Exists(gsFamilyPath & "person.xyt")

            If bFileExists = False And File.Exists(gsFamilyPath & "people.xml") Then
                bFileExists = True
            End If

            If bFileExists = False Then
                'empty family - create below:

                My.Computer.FileSystem.CreateDirectory(gsFamilyPath)

                CreateEmptyPersonXML()


                ' The names are reloaded so that a newly created family folder appears in the
                ' drop-down.
                LoadFamilyNames()
            End If


            bFileExists = File.Exists(gsFamilyPath & "marriage.xyt")

            If bFileExists = False And File.Exists(gsFamilyPath & "marriages.xml") Then
                bFileExists = True
            End If

            If bFileExists = False Then CreateEmptyMarriageXML()

            bFileExists = File.Exists(gsFamilyPath & "association.xyt")

            If bFileExists = False And File.Exists(gsFamilyPath & "associations.xml") Then
                bFileExists = True
            End If

            If bFileExists = False Then CreateEmptyOtherXML()

            bFileExists = File.Exists(gsFamilyPath & "source.xyt")

            If bFileExists = False And File.Exists(gsFamilyPath & "sources.xml") Then
                bFileExists = True
            End If

            If bFileExists = False Then CreateEmptySourceXML()


            ' The label colours and the drop-down selection are applied only on the first
            ' successful pass. Later restarts keep the first styling.
            If gbLoaded = False Then
                gbLoaded = True
                Select Case gsFamilyName
                    Case "CherishedData"
                        lblLive.Text = "Cherished Data"
                        lblLive.BackColor = Color.Yellow
                        ToolStripCboNames.BackColor = Color.Yellow
                        ToolStripCboNames.SelectedItem = "CherishedData"
                    Case "Sample_Data"
                        lblLive.Text = "Sample Data"
                        lblLive.BackColor = Color.LightGreen
                        ToolStripCboNames.BackColor = Color.LightGreen
                        ToolStripCboNames.SelectedItem = "Sample_Data"
                    Case Else
                        lblLive.Text = gsFamilyName
                        lblLive.BackColor = Color.White
                        ToolStripCboNames.BackColor = Color.White
                        ToolStripCboNames.SelectedItem = gsFamilyName
                End Select

            End If
            If giFocalRow = 0 Then TabControl1.Visible = False
            Call ReadArray()

            ' A failed read switches to Sample_Data and restarts once. If Sample_Data itself
            ' failed, it returns here, since another restart would recurse endlessly.
            If gbFailedRead = True Then
                MsgBox("Could not load " & gsFamilyName, MsgBoxStyle.Critical, "OBNEDOR")
                If gsFamilyName = "Sample_Data" Then Exit Sub
                gsFamilyName = "Sample_Data"
                lblLive.Text = "Sample Data"
                lblLive.BackColor = Color.LightGreen
                ToolStripCboNames.BackColor = Color.LightGreen
                ToolStripCboNames.Text = gsFamilyName
                StartFromScratch()
                Exit Sub
            End If
            ' When the stop flag is set after reading, the flag, focal row and start person are
            ' cleared. The restart then re-reads obnedor.cnf from scratch.
            If gbStop = True Then
                gbStop = False
                giFocalRow = 0
                giStartPerson = 0
                StartFromScratch()
                Exit Sub
            End If


            'read the array until we find the persons data:
            iStart = 0
            ' Finds the array row whose ID in row 0 equals the wanted person. Row 0 is skipped,
            ' and with no match the first data row is used.
            For iRow = 1 To gArrPerson.GetUpperBound(1)
                If i = gArrPerson(0, iRow) Then
                    iStart = iRow
                    Exit For
                End If
            Next

            If iStart = 0 Then
                iStart = 1
            End If

            'prep the viewedperson array 
            'set all values to 0 and set pointer to O
            For iRow = 0 To 100
                garrVisitedPerson(iRow) = 0
            Next

            giPointer = 0
            giPointerMax = 0

            garrVisitedPerson(giPointer) = iStart

            Call DoubleClickPerson(iStart, 0)
            TabControl1.Visible = True

            Me.StartPosition = FormStartPosition.CenterScreen

            ProgressBar1.Visible = False
            btnStop.Visible = False
            gbStop = False
            btnBack.Enabled = False
            btnForward.Enabled = False
            If bAncestralView = True Then Call seeAscendantsForm(iStart)
            Call GetUser()

        Catch ex As Exception
            ' Runtime errors 52 and 55 are the bad-file-name-or-number and file-already-open
            ' errors. Both end startup after the message, while any other error is only reported.
            If Err.Number = 52 Or Err.Number = 55 Then
                MsgBox("err1 " & Err.Description, MsgBoxStyle.SystemModal, Err.Number)
                Exit Sub
            Else
                MsgBox("err2 " & Err.Description, MsgBoxStyle.SystemModal, Err.Number)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Closes the helper windows first. Then it refuses to close while person or source edits are
    ''' pending, and finally asks for confirmation.
    ''' </summary>
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' OpenForms.Item returns only the first form with that name, so these loops repeat until
        ' every instance of a multi-instance window is closed.
        Do Until My.Application.OpenForms.Item("fAscendants") Is Nothing
            My.Application.OpenForms.Item("fAscendants").Close()
        Loop

        Do Until My.Application.OpenForms.Item("fAscendantsAltFamily") Is Nothing
            My.Application.OpenForms.Item("fAscendantsAltFamily").Close()
        Loop

        Do Until My.Application.OpenForms.Item("fclsChildFind") Is Nothing
            My.Application.OpenForms.Item("fclsChildFind").Close()
        Loop

        If Not My.Application.OpenForms.Item("fCheckVersion") Is Nothing Then
            My.Application.OpenForms.Item("fCheckVersion").Close()
        End If

        If Not My.Application.OpenForms.Item("fCheckMessage") Is Nothing Then
            My.Application.OpenForms.Item("fCheckMessage").Close()
        End If

        If Not My.Application.OpenForms.Item("frmStatus") Is Nothing Then
            My.Application.OpenForms.Item("frmStatus").Close()
        End If

        If Not My.Application.OpenForms.Item("frmOpenFile") Is Nothing Then
            My.Application.OpenForms.Item("frmOpenFile").Close()
        End If


        If Not My.Application.OpenForms.Item("frmBuy") Is Nothing Then
            My.Application.OpenForms.Item("frmBuy").Close()
        End If


        ' The helper windows have already been closed at this point, even when closing is refused.
        If gbChanged = True Or gbSourceChanged = True Then
            MsgBox("You cannot close until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
            e.Cancel = True
            Exit Sub
        End If
        If MsgBox("Are you sure you want to close?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "OBNEDOR") _
             = MsgBoxResult.Ok Then
            ' The lock is released only after the user confirms. Cancel keeps the form open.
            DestroyEmptyLock()


        Else
            e.Cancel = True
        End If
    End Sub

#Region "licence check"
    ''' <summary>
    ''' Sets the licensed flag, the licensee text and the window title from licence.xyx in the data
    ''' folder. A missing file leaves the values set before the file is read.
    ''' </summary>
    Public Sub CheckLicence()
        Dim sCode As String = ""
        Dim ipos As Integer
        Dim arrKey() As String = {"<LICENCE_KEY_CHARS>"}
        Dim sTitle As String = "OBNEDOR"
        Dim sVal As String
        Dim iSum As Long = 0
        Dim iFile As Integer = FreeFile()
        Dim sDate As String
        Dim sReadVal As String
        Dim lExpiringDate As Long

        Try
            gbLicensed = True

            'read the licence file
            sCode = ""
            ' Today is written as yyyyMMdd so that it can be subtracted from the key's decoded
            ' digits as a plain number.
            sDate = Format(Now(), "yyyyMMdd")
            lExpiringDate = 36500
            sReadVal = ""

            If IO.File.Exists(gsFilePath & "licence.xyx") Then
                FileOpen(iFile, gsFilePath & "licence.xyx", OpenMode.Input)


                Do While Not EOF(iFile)
                    sReadVal = LineInput(iFile)

                    If sCode = "" Then
                        ' Only characters 2 to 18 of the first line are kept, and only the first
                        ' ten of them are decoded. Later lines skip decoding but rerun the
                        ' validity check with the same code.
                        sReadVal = Mid(sReadVal, 2, 17)
                        '.NET 3.5 fix
                        For ipos = 1 To 10
                            ' Each character becomes its index in the key table, folded into 0 to
                            ' 9 by removing 30, 20 or 10. For example, index 27 becomes 7. A
                            ' character not in the table gives -1 and adds no digit.
                            sVal = CStr(Array.IndexOf(arrKey, Mid(sReadVal, ipos, 1)))

                            If CDbl(sVal) >= 30 Then sVal = CStr(CDbl(sVal) - 30)
                            If CDbl(sVal) >= 20 Then sVal = CStr(CDbl(sVal) - 20)
                            If CDbl(sVal) >= 10 Then sVal = CStr(CDbl(sVal) - 10)
                            If CDbl(sVal) > -1 Then sCode = (sCode & sVal)

                        Next
                    End If

                    ' If no character decodes, sCode stays empty. CLng then raises an error and
                    ' the catch shows it.
                    lExpiringDate = CLng(sDate) - CLng(sCode)

                    ' A negative difference, meaning the code is greater than today's number, is
                    ' treated like the 36500 limit and so counts as invalid. Any difference from 0
                    ' to 36499 is accepted.
                    If lExpiringDate < 0 Then
                        lExpiringDate = 36500
                    End If

                    If lExpiringDate < 36500 Then
                        gbLicensed = True
                    Else
                        MsgBox("Your Key Code is not valid")
                    End If

                    ' Any line containing "Licensed to:" becomes the licensee text, in full if it
                    ' is not the first line. The first line has already been cut to 17 characters.
                    If InStr(sReadVal, "Licensed to:") Then
                        gsLicensedTo = sReadVal
                    End If

                Loop

                FileClose(iFile)
            End If

            If gbLicensed = True Then
                sTitle = "OBNEDOR"
                btnBuy.Visible = False
            Else
                sTitle = "OBNEDOR - limited trial"
                btnBuy.Visible = True
            End If

            Me.Text = sTitle
        Catch ex As Exception
            MsgBox(Err.Description, , "Licence check")
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Resolves the data folder, then offers once to copy families from an older installation's
    ''' folder. After that it checks the licence and lists families. The licence check must come
    ''' before LoadFamilyNames, because the three-family limit reads gbLicensed.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            Call GetFilePath()

            GetColorScheme()

            ' The marker file records that the copy question no longer needs asking.
            If File.Exists(gsFilePath & "copied_do_not_delete.txt") = False Then


                ' The older installation's data root defaults to D:\ unless its own filepath.cfg
                ' names another. The parsing rule is the same as in GetFilePath.
                Dim sRoot As String = "D:\"
                If File.Exists("C:\Program Files\XY Family Tree\filepath.cfg") Then
                    Dim pathline As String = ""
                    Dim iFile As Integer = FreeFile()
                    FileOpen(iFile, "C:\Program Files\XY Family Tree\filepath.cfg", OpenMode.Input)
                    Do While Not EOF(iFile)
                        pathline = LineInput(iFile)
                        If InStr(pathline, "filepath=") Then
                            sRoot = Mid(pathline, 10) & "\"
                        End If
                    Loop
                    FileClose(iFile)
                End If

                If My.Computer.FileSystem.DirectoryExists(sRoot & "Families") Then
                    ' When both roots are the same folder, nothing is copied and no marker is
                    ' written, so this check runs again at every start.
                    If gsFilePath = sRoot Then

                    Else
                        Dim sPrompt As String

                        sPrompt = "OBNEDOR has detected that you already have XY Family Tree installed and have data at " & vbCrLf _
                         & sRoot & vbCrLf _
                         & vbCrLf _
                         & "Your OBNEDOR data files will be located at " & vbCrLf _
                         & gsFilePath & vbCrLf & vbCrLf _
                         & "OBNEDOR can only have one location for family files. If you copy your old files to the new location nothing will be deleted. Your existing files at " & sRoot & "Families will remain and can be used by your existing version of XY Family Tree if you want to revert." & vbCrLf & vbCrLf _
                         & "Do you want OBNEDOR to copy your files to the new location?"

                        ' Declining writes no marker, so the offer repeats at the next start.
                        If MsgBox(sPrompt, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "OBNEDOR Data Location") = MsgBoxResult.Yes Then
                            CopyFiles(sRoot)
                        Else
                            MsgBox("You'll get another chance next time.", MsgBoxStyle.Information, "OBNEDOR")
                        End If
                    End If

                Else
                    'create a file to indicate no old stuff is left so we don"t ask again:

                    Dim sWrite As String = gsFilePath & "copied_do_not_delete.txt"

                    ' Uses the fixed file number 1 for the marker file.
                    FileOpen(1, sWrite, OpenMode.Output)

                    PrintLine(1, UCase(Now()))

                    PrintLine(1, "No old files copied as none found.")
                    PrintLine(1, "Do not delete this file, it indicates that OBNEDOR does not need to check again.")
                    PrintLine(1, "To: v" & My.Application.Info.Version.ToString)

                    FileClose(1)
                    Try
                        Dim fi As System.IO.FileInfo
                        fi = My.Computer.FileSystem.GetFileInfo(gsFilePath & "copied_do_not_delete.txt")
                        ' Hiding the marker and making it read-only discourages deleting it. A
                        ' missing file here is ignored.
                        fi.Attributes = IO.FileAttributes.Hidden Or IO.FileAttributes.ReadOnly

                    Catch ex2 As System.IO.FileNotFoundException
                    End Try

                End If

            End If

            'get the license code and set gblicensed true or false
            CheckLicence()

            LoadFamilyNames()

            LinkLabel4.Visible = (Not gbLicensed)

            ' Records the form's top-level controls in CtlArray, without the controls nested
            ' inside them.
            For Each ctl As Control In Me.Controls
                CtlArray.Add(ctl)
            Next

            GetTheChildren()

        Catch ex As Exception
            MsgBox(Err.Description, , "At Load")
        End Try

    End Sub

End Class
