' Lets the user add an alternative spelling to the current record's given name, family name, place
' of birth or place of death, and also holds the form's menu and link handlers. Each Add button
' checks its input and calls AddToAltNames, which finds the group of the current value and the
' group of the new name, then either joins one to the other's group, starts a new group, or
' refuses. Group membership is kept in shared two-row arrays (row 0 is the group number as text,
' row 1 is the name), in the matching list box, and through AddNameToAltList. The group text boxes
' carry the current record's group between calls, with "0" meaning none. Option Compare Text makes
' every = and <> on strings here case-insensitive.
Option Compare Text
Option Strict On
Imports System.IO
Imports System.Web.HttpUtility
Imports Ionic.Zip
Imports OBNEDOR.Form1
Imports System.Text.RegularExpressions


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private CtlArray As New ArrayList
    'to locate in the array next and previous of an ID record:
    Private garrMyControls(4, 0) As Int32
    Private mbDoubleClickedPerson As Boolean = False
    Private msMessage As String = ""
    Private msLatest As String = ""
    Private miFlagLatest As Integer = 0
    Private iEmptyNames As Integer = 0

    'Required by the Windows Form Designer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit Dispose (disposing is True), never
        ' from the finalizer path; the base form is always disposed afterwards.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "AlternativeNamesInNamesForm"
    'Adding a name to the names form where it is just an alternative to an existing name.
    Private Sub AddToAltNames(ByVal sFile As String, ByVal sName As String)
        ' Any failure in the lookups, CInt parsing or array growth ends up in the handler at the
        ' bottom, which shows the message and leaves whatever was already appended in place.
        Try
            Dim sTemp As String = ""
            Dim iIndex As Integer
            Dim iGroup1 As Integer
            Dim iGroup2 As Integer

            ' Under Option Compare Text the case labels match regardless of case; a value that
            ' matches no label does nothing.
            Select Case sFile

                Case "Given"
                    ' The group box holds the current record's group; "0" means the current value
                    ' is not yet grouped. Non-numeric text makes CInt throw, which the Catch
                    ' reports.
                    If TextBoxNamesGivenGroup.Text <> "0" Then
                        iGroup1 = CInt(TextBoxNamesGivenGroup.Text)
                    Else
                        ' sTemp is only filled when the group box is "0"; the branches below that
                        ' add sTemp rely on reaching them through this path.
                        sTemp = TextBoxForename.Text
                        'get forename or which ever words are part of the name in that group
                        sTemp = WhichPartOfName(sTemp)
                        iGroup1 = WhichGroupHasNameInList(sFile, sTemp)
                    End If
                    ' iGroup2 is the group the new name already belongs to, 0 if it is in none.
                    iGroup2 = WhichGroupHasNameInList(sFile, sName)
                    If iGroup2 <> 0 Then
                        ' Both names are grouped, but in different groups. Joining either name to
                        ' the other group would put one name in two groups, so the user is only
                        ' offered a merge.
                        If iGroup1 <> 0 And (iGroup1 <> iGroup2) Then
                            MsgBox(sName & " cannot be added here. It is already grouped with:" & vbCrLf & vbCrLf & AllNamesInGroup(sFile, iGroup2), MsgBoxStyle.Information, "OBNEDOR")
                            ' DefaultButton2 makes No the default, so pressing Enter does not
                            ' merge. Exit Sub skips clearing the input box, which leaves the typed
                            ' name there for another try.
                            If MsgBox("Do you want to merge them?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "OBNEDOR") = MsgBoxResult.Yes Then
                                MergeTwoGroups("Given", iGroup1, iGroup2)
                            End If
                            Exit Sub
                        End If
                    End If
                    ' The current value is grouped and the new name is not, so the new name joins
                    ' the current group. ReDim Preserve can only grow the last dimension, so each
                    ' entry is a column. An upper bound of 5 gives index 6 and seven columns.
                    If iGroup1 <> 0 And iGroup2 = 0 Then
                        iIndex = garrNamesGiven.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesGiven(1, iIndex)
                        garrNamesGiven(0, iIndex) = CStr(iGroup1)
                        garrNamesGiven(1, iIndex) = sName
                        ListBoxNamesGiven.Items.Add(sName)
                        AddNameToAltList(sFile, iGroup1, sName)
                    ElseIf iGroup1 = 0 And iGroup2 <> 0 Then
                        'need to update the current name behind the scene by using the other name's group
                        iIndex = garrNamesGiven.GetUpperBound(1) + 1
                        ' The new name's group is reused for the current value: the current value
                        ' is stored and listed, not sName, because sName is already a member of
                        ' that group.
                        ReDim Preserve garrNamesGiven(1, iIndex)
                        garrNamesGiven(0, iIndex) = CStr(iGroup2)
                        garrNamesGiven(1, iIndex) = sTemp
                        ListBoxNamesGiven.Items.Add(sTemp)
                        ' The record's shown alternatives are rebuilt for the row in
                        ' TextBoxCurrentRow, so the display picks up the group the current value
                        ' has just joined.
                        ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))
                        AddNameToAltList(sFile, iGroup2, sTemp)
                    ElseIf iGroup1 <> 0 And iGroup1 = iGroup2 Then
                        MsgBox(sName & " cannot be added here. It is already in the group.", MsgBoxStyle.Information, "OBNEDOR")
                    Else
                        'create a new group for these names, display sName and record current name behind the scene
                        iGroup1 = GetHighestNameGroupNumber(sFile) + 1
                        iIndex = garrNamesGiven.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesGiven(1, iIndex)
                        garrNamesGiven(0, iIndex) = CStr(iGroup1)
                        garrNamesGiven(1, iIndex) = sTemp
                        ListBoxNamesGiven.Items.Add(sTemp)
                        AddNameToAltList(sFile, iGroup1, sTemp)
                        'only add extra name if it isn't already in the list
                        If sName <> sTemp Then
                            iIndex = garrNamesGiven.GetUpperBound(1) + 1
                            ReDim Preserve garrNamesGiven(1, iIndex)
                            garrNamesGiven(0, iIndex) = CStr(iGroup1)
                            garrNamesGiven(1, iIndex) = sName
                            ListBoxNamesGiven.Items.Add(sName)
                            AddNameToAltList(sFile, iGroup1, sName)
                        End If
                        ' The new group is written back so that a further addition for this record
                        ' takes the first branch and joins group 13 directly.
                        TextBoxNamesGivenGroup.Text = CStr(iGroup1)
                    End If
                    'clear new box
                    TextBoxAddGiven.Text = ""

                ' Same four outcomes as the given-name case, using the family array, list box and
                ' text boxes. The current value is again reduced by WhichPartOfName before lookup.
                Case "Family"
                    If TextBoxNamesFamilyGroup.Text <> "0" Then
                        iGroup1 = CInt(TextBoxNamesFamilyGroup.Text)
                    Else
                        sTemp = TextBoxSurname.Text
                        'get surname or which ever words are part of the name in that group
                        sTemp = WhichPartOfName(sTemp)
                        iGroup1 = WhichGroupHasNameInList(sFile, sTemp)
                    End If
                    iGroup2 = WhichGroupHasNameInList(sFile, sName)
                    If iGroup2 <> 0 Then
                        If iGroup1 <> 0 And (iGroup1 <> iGroup2) Then
                            MsgBox(sName & " cannot be added here. It is already grouped with:" & vbCrLf & vbCrLf & AllNamesInGroup(sFile, iGroup2), MsgBoxStyle.Information, "OBNEDOR")
                            If MsgBox("Do you want to merge them?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "OBNEDOR") = MsgBoxResult.Yes Then
                                MergeTwoGroups(sFile, iGroup1, iGroup2)
                            End If
                            Exit Sub
                        End If
                    End If
                    If iGroup1 <> 0 And iGroup2 = 0 Then
                        iIndex = garrNamesFamily.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesFamily(1, iIndex)
                        garrNamesFamily(0, iIndex) = CStr(iGroup1)
                        garrNamesFamily(1, iIndex) = sName
                        ListBoxNamesFamily.Items.Add(sName)
                        AddNameToAltList(sFile, iGroup1, sName)
                    ElseIf iGroup1 = 0 And iGroup2 <> 0 Then
                        'need to update the current name behind the scene by using the other name's group
                        iIndex = garrNamesFamily.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesFamily(1, iIndex)
                        garrNamesFamily(0, iIndex) = CStr(iGroup2)
                        garrNamesFamily(1, iIndex) = sTemp
                        ListBoxNamesFamily.Items.Add(sTemp)
                        ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))
                        AddNameToAltList(sFile, iGroup2, sTemp)
                    ElseIf iGroup1 <> 0 And iGroup1 = iGroup2 Then
                        MsgBox(sName & " cannot be added here. It is already in the group.", MsgBoxStyle.Information, "OBNEDOR")
                    Else
                        'create a new group for these names, display sName and record current name behind the scene
                        iGroup1 = GetHighestNameGroupNumber(sFile) + 1
                        iIndex = garrNamesFamily.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesFamily(1, iIndex)
                        garrNamesFamily(0, iIndex) = CStr(iGroup1)
                        garrNamesFamily(1, iIndex) = sTemp
                        ListBoxNamesFamily.Items.Add(sTemp)
                        AddNameToAltList(sFile, iGroup1, sTemp)
                        'only add extra name if it isn't already in the list
                        If sName <> sTemp Then
                            iIndex = garrNamesFamily.GetUpperBound(1) + 1
                            ReDim Preserve garrNamesFamily(1, iIndex)
                            garrNamesFamily(0, iIndex) = CStr(iGroup1)
                            garrNamesFamily(1, iIndex) = sName
                            ListBoxNamesFamily.Items.Add(sName)
                            AddNameToAltList(sFile, iGroup1, sName)
                        End If
                        TextBoxNamesFamilyGroup.Text = CStr(iGroup1)
                    End If
                    'clear new box
                    TextBoxAddFamily.Text = ""

                ' Unlike the name cases, the whole Where Born text is looked up unchanged, with no
                ' WhichPartOfName step.
                Case "PlaceOfBirth"
                    If TextBoxNamesPlaceOBGroup.Text <> "0" Then
                        iGroup1 = CInt(TextBoxNamesPlaceOBGroup.Text)
                    Else
                        sTemp = TextBoxWhereBorn.Text
                        iGroup1 = WhichGroupHasNameInList(sFile, sTemp)
                    End If
                    iGroup2 = WhichGroupHasNameInList(sFile, sName)
                    If iGroup2 <> 0 Then
                        If iGroup1 <> 0 And (iGroup1 <> iGroup2) Then
                            MsgBox(sName & " cannot be added here. It is already grouped with:" & vbCrLf & vbCrLf & AllNamesInGroup(sFile, iGroup2), MsgBoxStyle.Information, "OBNEDOR")
                            If MsgBox("Do you want to merge them?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "OBNEDOR") = MsgBoxResult.Yes Then
                                MergeTwoGroups(sFile, iGroup1, iGroup2)
                            End If
                            Exit Sub
                        End If
                    End If
                    If iGroup1 <> 0 And iGroup2 = 0 Then
                        ' Place of birth and place of death share garrNamesPlace. A group number
                        ' therefore covers place spellings from both fields, while each field has
                        ' its own list box.
                        iIndex = garrNamesPlace.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesPlace(1, iIndex)
                        garrNamesPlace(0, iIndex) = CStr(iGroup1)
                        garrNamesPlace(1, iIndex) = sName
                        ListBoxNamesPlaceOfBirth.Items.Add(sName)
                        AddNameToAltList(sFile, iGroup1, sName)
                    ElseIf iGroup1 = 0 And iGroup2 <> 0 Then
                        'need to update the current name behind the scene by using the other name's group
                        iIndex = garrNamesPlace.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesPlace(1, iIndex)
                        garrNamesPlace(0, iIndex) = CStr(iGroup2)
                        garrNamesPlace(1, iIndex) = sTemp
                        ListBoxNamesPlaceOfBirth.Items.Add(sTemp)
                        ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))
                        AddNameToAltList(sFile, iGroup2, sTemp)
                    ElseIf iGroup1 <> 0 And iGroup1 = iGroup2 Then
                        MsgBox(sName & " cannot be added here. It is already in the group.", MsgBoxStyle.Information, "OBNEDOR")
                    Else
                        'create a new group for these names, display sName and record current name behind the scene
                        iGroup1 = GetHighestNameGroupNumber(sFile) + 1
                        iIndex = garrNamesPlace.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesPlace(1, iIndex)
                        garrNamesPlace(0, iIndex) = CStr(iGroup1)
                        garrNamesPlace(1, iIndex) = sTemp
                        ListBoxNamesPlaceOfBirth.Items.Add(sTemp)
                        AddNameToAltList(sFile, iGroup1, sTemp)
                        'only add extra name if it isn't already in the list
                        If sName <> sTemp Then
                            iIndex = garrNamesPlace.GetUpperBound(1) + 1
                            ReDim Preserve garrNamesPlace(1, iIndex)
                            garrNamesPlace(0, iIndex) = CStr(iGroup1)
                            garrNamesPlace(1, iIndex) = sName
                            ListBoxNamesPlaceOfBirth.Items.Add(sName)
                            AddNameToAltList(sFile, iGroup1, sName)
                        End If
                        TextBoxNamesPlaceOBGroup.Text = CStr(iGroup1)
                    End If
                    'clear new box
                    TextBoxAddPlace.Text = ""

                ' Mirrors the place-of-birth case but reads Where Died and fills the
                ' place-of-death list box and group box. It stores into the same shared place
                ' array.
                Case "PlaceOfDeath"
                    If TextBoxNamesPlaceODGroup.Text <> "0" Then
                        iGroup1 = CInt(TextBoxNamesPlaceODGroup.Text)
                    Else
                        sTemp = TextBoxWhereDied.Text
                        iGroup1 = WhichGroupHasNameInList(sFile, sTemp)
                    End If
                    iGroup2 = WhichGroupHasNameInList(sFile, sName)
                    If iGroup2 <> 0 Then
                        If iGroup1 <> 0 And (iGroup1 <> iGroup2) Then
                            MsgBox(sName & " cannot be added here. It is already grouped with:" & vbCrLf & vbCrLf & AllNamesInGroup(sFile, iGroup2), MsgBoxStyle.Information, "OBNEDOR")
                            If MsgBox("Do you want to merge them?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "OBNEDOR") = MsgBoxResult.Yes Then
                                MergeTwoGroups(sFile, iGroup1, iGroup2)
                            End If
                            Exit Sub
                        End If
                    End If
                    If iGroup1 <> 0 And iGroup2 = 0 Then
                        iIndex = garrNamesPlace.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesPlace(1, iIndex)
                        garrNamesPlace(0, iIndex) = CStr(iGroup1)
                        garrNamesPlace(1, iIndex) = sName
                        ListBoxNamesPlaceOfDeath.Items.Add(sName)
                        AddNameToAltList(sFile, iGroup1, sName)
                    ElseIf iGroup1 = 0 And iGroup2 <> 0 Then
                        'need to update the current name behind the scene by using the other name's group
                        iIndex = garrNamesPlace.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesPlace(1, iIndex)
                        garrNamesPlace(0, iIndex) = CStr(iGroup2)
                        garrNamesPlace(1, iIndex) = sTemp
                        ListBoxNamesPlaceOfDeath.Items.Add(sTemp)
                        ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))
                        AddNameToAltList(sFile, iGroup2, sTemp)
                    ElseIf iGroup1 <> 0 And iGroup1 = iGroup2 Then
                        MsgBox(sName & " cannot be added here. It is already in the group.", MsgBoxStyle.Information, "OBNEDOR")
                    Else
                        'create a new group for these names, display sName and record current name behind the scene
                        iGroup1 = GetHighestNameGroupNumber(sFile) + 1
                        iIndex = garrNamesPlace.GetUpperBound(1) + 1
                        ReDim Preserve garrNamesPlace(1, iIndex)
                        garrNamesPlace(0, iIndex) = CStr(iGroup1)
                        garrNamesPlace(1, iIndex) = sTemp
                        ListBoxNamesPlaceOfDeath.Items.Add(sTemp)
                        AddNameToAltList(sFile, iGroup1, sTemp)
                        'only add extra name if it isn't already in the list
                        If sName <> sTemp Then
                            iIndex = garrNamesPlace.GetUpperBound(1) + 1
                            ReDim Preserve garrNamesPlace(1, iIndex)
                            garrNamesPlace(0, iIndex) = CStr(iGroup1)
                            garrNamesPlace(1, iIndex) = sName
                            ListBoxNamesPlaceOfDeath.Items.Add(sName)
                            AddNameToAltList(sFile, iGroup1, sName)
                        End If
                        TextBoxNamesPlaceODGroup.Text = CStr(iGroup1)
                    End If
                    'clear new box
                    TextBoxAddPlace2.Text = ""

            End Select
        Catch ex As Exception
            ' Err.Description carries the message of the caught exception, so the user sees its
            ' text and the Sub simply ends.
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub btnAddGiven_Click(sender As Object, e As EventArgs) Handles btnAddGiven.Click
        Try
            'Given names
            If TextBoxForename.Text = vbNullString Or TextBoxForename.Text = FORENAME Then
                ' There must be a real given name to group against. The check rejects both an
                ' empty box and the FORENAME placeholder text.
                MsgBox("You can't add an alternative name if Given name is blank.", MsgBoxStyle.Exclamation, "OBNEDOR")
                Exit Sub
            End If
            ' The typed name is trimmed, then passed through StripBrackets before any group
            ' lookup, so stored alternatives carry that cleaned form.
            Dim sName As String = ModSoundex.StripBrackets(Trim(TextBoxAddGiven.Text), False)
            ' A name shorter than two characters after cleaning is dropped silently, with no
            ' message shown.
            If Len(sName) < 2 Then
                'existing code won't allow a proper search
                Exit Sub
            End If
            ' "Given" selects the given-name case in AddToAltNames.
            AddToAltNames("Given", sName)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub btnAddFamily_Click(sender As Object, e As EventArgs) Handles btnAddFamily.Click
        Try
            'Family Name
            If TextBoxSurname.Text = vbNullString Or TextBoxSurname.Text = SURNAME Then
                ' Family names are guarded the same way, rejecting both an empty box and the
                ' SURNAME placeholder text.
                MsgBox("You can't add an alternative name if Family name is blank.", MsgBoxStyle.Exclamation, "OBNEDOR")
                Exit Sub
            End If
            ' This is cleaned the same way as the given-name input.
            Dim sName As String = ModSoundex.StripBrackets(Trim(TextBoxAddFamily.Text), False)
            If Len(sName) < 2 Then
                'existing code won't allow a proper search
                Exit Sub
            End If
            ' "Family" selects the family-name case.
            AddToAltNames("Family", sName)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub btnAddPlace_Click(sender As Object, e As EventArgs) Handles btnAddPlace.Click
        Try
            'Where Born
            If TextBoxWhereBorn.Text = vbNullString Then
                ' The place boxes have no placeholder constant to compare against, so only an
                ' empty box is refused.
                MsgBox("You can't add an alternative name if Where Born is blank.", MsgBoxStyle.Exclamation, "OBNEDOR")
                Exit Sub
            End If
            Dim sName As String = ModSoundex.StripBrackets(Trim(TextBoxAddPlace.Text), False)
            If Len(sName) < 2 Then
                'existing code won't allow a proper search
                Exit Sub
            End If
            ' "PlaceOfBirth" selects the place-of-birth case, which stores into the shared place
            ' array.
            AddToAltNames("PlaceOfBirth", sName)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub btnAddPlace2_Click(sender As Object, e As EventArgs) Handles btnAddPlace2.Click
        Try

            'Where Died
            If TextBoxWhereDied.Text = vbNullString Then
                ' Where Died is guarded exactly like Where Born.
                MsgBox("You can't add an alternative name if Where Died is blank.", MsgBoxStyle.Exclamation, "OBNEDOR")
                Exit Sub
            End If
            Dim sName As String = ModSoundex.StripBrackets(Trim(TextBoxAddPlace2.Text), False)
            If Len(sName) < 2 Then
                'existing code won't allow a proper search
                Exit Sub
            End If
            ' "PlaceOfDeath" selects the place-of-death case.
            AddToAltNames("PlaceOfDeath", sName)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub TextBoxAddGiven_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxAddGiven.KeyPress
        ' Typing in an add box makes its own button the form's AcceptButton, so Enter adds to the
        ' field being edited rather than another one.
        AcceptButton = btnAddGiven
    End Sub
    Private Sub TextBoxAddFamily_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxAddFamily.KeyPress
        AcceptButton = btnAddFamily
    End Sub
    Private Sub TextBoxAddPlace_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxAddPlace.KeyPress
        AcceptButton = btnAddPlace
    End Sub
    Private Sub TextBoxAddPlace2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBoxAddPlace2.KeyPress
        AcceptButton = btnAddPlace2
    End Sub

#End Region

#Region "MenuStripItems"
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Process.Start with a web address opens it in the system's default browser.
        Process.Start("https://genealogy-app.example/anysite/")
    End Sub
    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Process.Start("https://genealogy-app.example/help2/")
    End Sub
    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Process.Start("https://genealogy-app.example/help2/")
    End Sub
    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        ' The form opens non-modally, so the browser page also opens straight away while it stays
        ' on screen.
        frmBuy.Show()
        Process.Start("https://genealogy-app.example/goproxml.php")
    End Sub
    Private Sub MarkEditsByToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarkEditsByToolStripMenuItem.Click
        Try
            ' The prompt is pre-filled with the current marker. InputBox returns "" on Cancel or
            ' an empty entry, and both leave gsMarkBy and the file unchanged.
            Dim sTemp As String = InputBox("Use this name to mark your changes wherever you edit a record.", "Mark changes with:", gsMarkBy)
            If sTemp <> "" Then
                gsMarkBy = sTemp
                ' Append is False, so the file is overwritten each time and holds only the latest
                ' marker.
                Dim mstrmWriter As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(gsFilePath & "markchangesby.cnf", False)
                Dim theRecord As String

                ' The heading and the key are separated by vbLf, and WriteLine adds the platform
                ' line ending after the value.
                theRecord = "[Changes will be shown as last modified by]" & vbLf
                theRecord += "LastModifiedBy=" & sTemp

                ' Using closes the writer when the block ends, even if the write throws, which
                ' flushes the text to disk.
                Using mstrmWriter
                    mstrmWriter.WriteLine(theRecord)
                    theRecord = ""
                End Using
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    Private Sub CompareAnotherFamilyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CompareAnotherFamilyToolStripMenuItem.Click
        ' ShowDialog is modal, so this form waits until the comparison dialog is closed.
        fGetAltFamily.ShowDialog()
    End Sub
    Private Sub ScreenColoursToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ScreenColoursToolStripMenuItem.Click
        ' The choice and application of colours happen entirely inside ChooseColorScheme.
        ChooseColorScheme()

    End Sub
    Private Sub ScreenSizeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ScreenSizeToolStripMenuItem.Click
        ' This item only shows information and changes no layout.
        MsgBox("OBNEDOR is optimised for a screen size of 1366 x 768.", MsgBoxStyle.Information, "OBNEDOR")

    End Sub
    Private Sub ToolStripMenuItemExportCSV_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemExportCSV.Click
        ' Export is delegated wholly to SaveFamilyCSV, and this handler has no Try of its own.
        SaveFamilyCSV()
    End Sub
#End Region

End Class
