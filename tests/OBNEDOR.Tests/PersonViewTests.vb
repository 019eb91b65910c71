Imports System.Linq

''' <summary>
''' The main window's person view, on a family of seven saved and read back by the program: Tom
''' (1) and Ann (2) are the parents of Bob (3) and Sue (4); Bob is married to Kate (5), is an
''' associate of Carl (6) and the father of Dan (7); Bob and Sue share one source.
''' </summary>
Public Class PersonViewTests

    ''' <summary>
    ''' Bob's ID. Rows 1 to 7 of gArrPerson are filled in ID order, so the tests also use 3 as his
    ''' row index, as in Person(16, BOB).
    ''' </summary>
    Private Const BOB As Integer = 3

    Private Shared Function FamilyFolder() As String
        ' The family's files, such as people.xml, are joined straight onto this path, which must
        ' therefore end in a separator.
        Return CStr(Global_("gsFamilyPath")).Replace("\", "/")
    End Function

    ''' <summary>
    ''' Fills the program's global arrays, writes them to XML with the program's own Save methods,
    ''' then reloads everything through ReadArray, so each test runs on data as read back from
    ''' files. It then shows Bob and clears Messages, so only messages raised by the test itself are
    ''' counted.
    ''' </summary>
    Private Shared Function StartWithFamily() As OBNEDOR.Form1
        Dim f1 = StartForm1()
        Dim aPeople(,) As String = {
            {"1", "Tom", "Smith", "M", "1900", "", ""}, {"2", "Ann", "Jones", "F", "1902", "", ""},
            {"3", "Bob", "Smith", "M", "1930", "1", "2"}, {"4", "Sue", "Smith", "F", "1932", "1", "2"},
            {"5", "Kate", "Brown", "F", "1931", "", ""}, {"6", "Carl", "White", "M", "", "", ""},
            {"7", "Dan", "Smith", "M", "1960", "3", "5"}}
        ' gArrPerson is indexed (column, row): columns 0 to 18 and rows 0 to 7. Row 0 is left as
        ' Nothing and rows 1 to 7 hold one person each.
        Dim arrPerson(18, 7) As String
        For i As Integer = 1 To 7
            For j As Integer = 0 To 18
                ' Every column of a used row starts as "", so fields the family does not set are
                ' empty strings rather than Nothing.
                arrPerson(j, i) = ""
            Next
            ' Maps each aPeople field to its column: ID to 0, family name to 2, forename to 4, sex
            ' to 6, birth year to 7, father ID to 10 and mother ID to 11. Dan's row 7, for
            ' example, gets 3 and 5 in columns 10 and 11. Column 1 is "Show" for everyone.
            arrPerson(0, i) = aPeople(i - 1, 0) : arrPerson(1, i) = "Show"
            arrPerson(4, i) = aPeople(i - 1, 1) : arrPerson(2, i) = aPeople(i - 1, 2)
            arrPerson(6, i) = aPeople(i - 1, 3) : arrPerson(7, i) = aPeople(i - 1, 4)
            arrPerson(10, i) = aPeople(i - 1, 5) : arrPerson(11, i) = aPeople(i - 1, 6)
        Next
        ' Column 14 holds the notes; only Bob has any, which is what lblHasNotes and the notes
        ' tests rely on.
        arrPerson(14, BOB) = "Bob kept bees."
        SetGlobal("gArrPerson", arrPerson)
        ' gArrMarriage is (column, row) with row 0 blank: column 0 holds the marriage ID, column 1
        ' the male ID and column 2 the female ID. Marriage 1 is Tom and Ann; marriage 2 is Bob and
        ' Kate, with 1955 in column 3.
        SetGlobal("gArrMarriage", New String(7, 2) {{"", "1", "2"}, {"", "1", "3"}, {"", "2", "5"},
            {"", "", "1955"}, {"", "", ""}, {"", "", ""}, {"", "", ""}, {"", "", ""}})
        ' Row 1 of gArrOther links Bob (3) and Carl (6) as Friends through columns 1, 2 and 5,
        ' with its ID in column 0.
        SetGlobal("gArrOther", New String(7, 1) {{"", "1"}, {"", "3"}, {"", "6"}, {"", ""}, {"", ""}, {"", "Friends"}, {"", ""}, {"", ""}})
        ' A single source, ID 1, whose column 1 is a path under the family folder and column 2 the
        ' title "A letter".
        SetGlobal("gArrSource", New String(3, 1) {{"", "1"}, {"", "links\letter.txt"}, {"", "A letter"}, {"", ""}})
        ' Two links to source 1: column 0 holds the person IDs 3 and 4, column 1 the source ID and
        ' column 2 each person's note. That is why Bob's grid shows one row while the button
        ' counts two.
        SetGlobal("gArrLinkPersonSource", New String(3, 2) {{"", "3", "4"}, {"", "1", "1"}, {"", "Bob's letter", "Sue's copy"}, {"", "", ""}})
        For Each sSave In {"SavePersonXML", "SaveMarriageXML", "SaveOtherXML", "SaveSourceXML"}
            CallMethod("Module1", sSave)
        Next
        ' ReadArray replaces the arrays set above with what the Save calls wrote, so the family
        ' the view shows has made a round trip through the files.
        CallMethod("Module1", "ReadArray")
        f1.DoubleClickPerson(BOB)
        Messages.Clear()
        Return f1
    End Function

    Private Shared Function Grid(ByVal f1 As OBNEDOR.Form1, ByVal sName As String) As DataGridView
        Return CType(Member(f1, sName), DataGridView)
    End Function

    Private Shared Function Names(ByVal g As DataGridView) As String
        ' Joins cell 2 of every row with commas, giving for example "Bob Smith,Sue Smith"; an
        ' empty grid gives "".
        Return String.Join(",", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)))
    End Function

    Private Shared Function Box(ByVal f1 As OBNEDOR.Form1, ByVal sName As String) As Control
        Return CType(Member(f1, sName), Control)
    End Function

    Private Shared Function Person(ByVal iCol As Integer, ByVal iRow As Integer) As String
        ' Reads gArrPerson as (column, row), so Person(4, BOB) is Bob's forename and Person(10,
        ' BOB) his father's ID.
        Return CType(Global_("gArrPerson"), String(,))(iCol, iRow)
    End Function

    <Fact>
    Public Sub ShowsAPersonWithFamilyAndSources()
        Dim f1 = StartWithFamily()
        Try
            ' The name box begins with a space. The parent boxes hold more after the birth year,
            ' so StartsWith is used throughout.
            Assert.StartsWith(" Bob Smith", Box(f1, "TextBoxName").Text)
            Assert.StartsWith("Tom Smith 1900", Box(f1, "TextBoxFather").Text)
            Assert.StartsWith("Ann Jones 1902", Box(f1, "TextBoxMother").Text)
            ' The siblings grid lists Bob himself alongside Sue, since both have father 1 and
            ' mother 2.
            Assert.Equal("Bob Smith,Sue Smith", Names(Grid(f1, "DataGridViewSiblings")))
            Assert.Equal("Dan Smith", Names(Grid(f1, "DataGridViewChildren")))
            Assert.Equal("Kate Brown", Names(Grid(f1, "DataGridViewSpouse")))
            ' Cell 6 of Kate's row holds 2, the ID the setup gave to Bob and Kate's marriage.
            Assert.Equal(2, CInt(Grid(f1, "DataGridViewSpouse").Rows(0).Cells(6).Value))
            Assert.Equal("Carl White", Names(Grid(f1, "DataGridViewOther")))
            Dim gSource = Grid(f1, "DataGridViewSource")
            Assert.Equal(1, gSource.RowCount)
            Assert.Equal("Bob's letter", CStr(gSource.Rows(0).Cells(4).Value))
            ' Both link rows name source 1, so the button reports two even though only Bob's link
            ' is in his grid.
            Assert.Equal("See all 2 linked", Box(f1, "btnSeeOthersLinkedToSource").Text)
            Assert.Equal("Bob kept bees.", Box(f1, "TextBoxNotes").Text)
            Assert.Equal("3", Box(f1, "TextBoxID").Text)
            ' Column 16 was left empty in the setup, yet the box holds 36 characters, the length
            ' of a GUID in its hyphenated text form.
            Assert.Equal(36, Box(f1, "TextBoxUUID").Text.Length)
            Assert.Empty(Messages)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ClicksOnParentsAndGridRowsMoveTheFocus()
        Dim f1 = StartWithFamily()
        Try
            Dim gSiblings = Grid(f1, "DataGridViewSiblings")
            ' Making row 1, Sue, the current cell decides whom the grid click moves to, hence ID
            ' 4.
            gSiblings.CurrentCell = gSiblings.Rows(1).Cells(2)
            Click(f1, "DataGridViewSiblings")
            Assert.Equal("4", Box(f1, "TextBoxID").Text)
            Click(f1, "TextBoxMother")
            Assert.Equal("2", Box(f1, "TextBoxID").Text)
            Assert.Equal("Tom Smith", Names(Grid(f1, "DataGridViewSpouse")))
            ' From Ann, the spouse grid moves to a person whose children are again Bob and Sue.
            ' The children grid's current row, Bob, then gives ID 3.
            Click(f1, "DataGridViewSpouse")
            Assert.Equal("Bob Smith,Sue Smith", Names(Grid(f1, "DataGridViewChildren")))
            Click(f1, "DataGridViewChildren")
            Assert.Equal("3", Box(f1, "TextBoxID").Text)
            Click(f1, "DataGridViewOther")
            Assert.Equal("6", Box(f1, "TextBoxID").Text)
            ' Back and forward step through the visited people, 6 to 3 and back to 6. btnIDless
            ' and btnIDmore step by one ID, 6 to 5 and back to 6.
            Click(f1, "btnBack")
            Assert.Equal("3", Box(f1, "TextBoxID").Text)
            Click(f1, "btnForward")
            Assert.Equal("6", Box(f1, "TextBoxID").Text)
            Click(f1, "btnIDless")
            Assert.Equal("5", Box(f1, "TextBoxID").Text)
            Click(f1, "btnIDmore")
            Assert.Equal("6", Box(f1, "TextBoxID").Text)
            Assert.Empty(Messages)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub SavedEditIsInPeopleXmlAfterARestart()
        Dim f1 = StartWithFamily()
        Try
            Box(f1, "TextBoxWhereBorn").Text = "Leeds"
            Box(f1, "TextBoxNotes").Text = "Bob kept bees and goats."
            Click(f1, "btnSave")
            ' A successful save clears gbChanged and writes the new place into people.xml as
            ' PlaceOfBirth.
            Assert.False(CBool(Global_("gbChanged")))
            Assert.Contains("<PlaceOfBirth>Leeds</PlaceOfBirth>", File.ReadAllText(FamilyFolder() & "people.xml"))
            CloseAll()
            ' The restart rereads people.xml, so the edited place and notes, and Dan as Bob's
            ' child, are all checked as loaded from disk.
            f1 = StartForm1(False)
            f1.DoubleClickPerson(BOB)
            Assert.Equal("Leeds", Box(f1, "TextBoxWhereBorn").Text)
            Assert.Equal("Bob kept bees and goats.", Box(f1, "TextBoxNotes").Text)
            Assert.Equal("Dan Smith", Names(Grid(f1, "DataGridViewChildren")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CancelRestoresTheBoxes()
        Dim f1 = StartWithFamily()
        Try
            Box(f1, "TextBoxForename").Text = "Robert"
            Box(f1, "TextBoxXML").Text = "<Trade>Beekeeper</Trade>"
            ' Nothing was saved, so btnUndo refills both boxes from gArrPerson, which still holds
            ' "Bob", and the extra XML box goes back to empty.
            Click(f1, "btnUndo")
            Assert.Equal("Bob", Box(f1, "TextBoxForename").Text)
            Assert.Equal("", Box(f1, "TextBoxXML").Text)
            Assert.False(CBool(Global_("gbChanged")))
            Assert.Equal("Bob", Person(4, BOB))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub AnUnsavedEditBlocksNavigation()
        Dim f1 = StartWithFamily()
        Try
            Box(f1, "TextBoxForename").Text = "Robert"
            Click(f1, "TextBoxFather")
            ' Single requires this to be the only message. The view stays on ID 3 and keeps the
            ' unsaved text in the box.
            Assert.Equal("You cannot move until your changes have been saved or cancelled.", Messages.Single())
            Assert.Equal("3", Box(f1, "TextBoxID").Text)
            Assert.Equal("Robert", Box(f1, "TextBoxForename").Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ChangeFatherSavesTheNewFather()
        Dim f1 = StartWithFamily()
        Try
            ' The Yes reply is given before the click. After it TextBoxFatherID must be editable,
            ' and the saved ID 6 shows as Carl White and lands in column 10 and in people.xml.
            Answer("Yes")
            Click(f1, "btnChangeFather")
            Assert.True(Box(f1, "TextBoxFatherID").Enabled)
            Box(f1, "TextBoxFatherID").Text = "6"
            Click(f1, "btnSave")
            Assert.StartsWith("Carl White", Box(f1, "TextBoxFather").Text)
            Assert.Equal("6", Person(10, BOB))
            Assert.Contains("<IDofFather>6</IDofFather>", File.ReadAllText(FamilyFolder() & "people.xml"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub UnlockedUuidRefusesADuplicate()
        Dim f1 = StartWithFamily()
        Try
            ' Column 16 is the UUID. Bob's value is kept to show it survives, while Person(16, 4)
            ' is Sue's, the duplicate being entered.
            Dim sBob As String = Person(16, BOB)
            Dim tUUID = CType(Box(f1, "TextBoxUUID"), TextBox)
            Answer("OK")
            Click(f1, "btnEditUUID")
            Assert.False(tUUID.ReadOnly)
            ' SelectAll followed by SelectedText replaces the whole text in one change. The
            ' refusal names Sue and puts Bob's UUID back, with gbChanged still false and the array
            ' untouched.
            tUUID.SelectAll()
            tUUID.SelectedText = Person(16, 4)
            Assert.Equal("Sue Smith (ID 4) already has this UUID" & vbCrLf & "Two people cannot have the same UUID.", Messages.Last())
            Assert.Equal(sBob, tUUID.Text)
            Assert.False(CBool(Global_("gbChanged")))
            Assert.Equal(sBob, Person(16, BOB))

            ' An edit made before the refused UUID can still be saved after the box is left.
            Box(f1, "TextBoxWhereBorn").Text = "Leeds"
            ' On the second attempt the box is left by calling TextBoxUUID_Leave directly. The
            ' save then writes the earlier place edit, while Bob's UUID stays his own.
            Answer("OK")
            Click(f1, "btnEditUUID")
            tUUID.SelectAll()
            tUUID.SelectedText = Person(16, 4)
            CallMethod(f1, "TextBoxUUID_Leave", tUUID, EventArgs.Empty)
            Click(f1, "btnSave")
            Assert.Contains("<PlaceOfBirth>Leeds</PlaceOfBirth>", File.ReadAllText(FamilyFolder() & "people.xml"))
            Assert.Equal(sBob, Person(16, BOB))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub AlwaysStartWithThisPersonAndHome()
        Dim f1 = StartWithFamily()
        Try
            Answer("OK")
            Click(f1, "btnStart")
            ' btnStart writes StartID=3 into obnedor.cnf in the data folder, which the next start
            ' reads to show Bob first.
            Assert.Contains("StartID=3", File.ReadAllText(CStr(Global_("gsFilePath")).Replace("\", "/") & "obnedor.cnf"))
            CloseAll()
            f1 = StartForm1(False)
            Assert.Equal("3", Box(f1, "TextBoxID").Text)
            Click(f1, "TextBoxMother")
            Assert.Equal("2", Box(f1, "TextBoxID").Text)
            ' btnHome returns to the start person, 3, after moving to his mother, 2.
            Click(f1, "btnHome")
            Assert.Equal("3", Box(f1, "TextBoxID").Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub DeletePersonRemovesThemAndTheirLinks()
        Dim f1 = StartWithFamily()
        Try
            ' Writes the file named by source 1's path under the family folder, so the source link
            ' points at an existing file while people are deleted.
            File.WriteAllText(FamilyFolder() & "links/letter.txt", "A letter")
            f1.DoubleClickPerson(5)
            ' Two Yes replies are primed for the prompts of each deletion.
            Answer("Yes", "Yes")
            Click(f1, "btnDelete")
            Assert.DoesNotContain("Kate", File.ReadAllText(FamilyFolder() & "people.xml"))
            ' Bob's only marriage was with Kate, so deleting her removes the marriage with MaleID
            ' 3 and leaves Bob without a spouse. Dan, whose mother was Kate, stays his child.
            Assert.DoesNotContain("<MaleID>3</MaleID>", File.ReadAllText(FamilyFolder() & "marriages.xml"))
            f1.DoubleClickPerson(BOB)
            Assert.Equal(0, Grid(f1, "DataGridViewSpouse").RowCount)
            Assert.Equal("Dan Smith", Names(Grid(f1, "DataGridViewChildren")))
            ' Sue's link to the letter goes with her; Bob's stays.
            f1.DoubleClickPerson(4)
            Answer("Yes", "Yes")
            Click(f1, "btnDelete")
            Dim sLinks As String = File.ReadAllText(FamilyFolder() & "linkpeoplesources.xml")
            ' Only the deleted person's link goes: person 4 is gone from linkpeoplesources.xml
            ' while person 3's link remains.
            Assert.DoesNotContain("<PersonID>4</PersonID>", sLinks)
            Assert.Contains("<PersonID>3</PersonID>", sLinks)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PrivacyLevelIsSavedWithThePerson()
        Dim f1 = StartWithFamily()
        Try
            CType(Box(f1, "ComboBoxHide"), ComboBox).SelectedItem = "Hide"
            Click(f1, "btnSave")
            Assert.Contains("<LevelOfHide>Hide</LevelOfHide>", File.ReadAllText(FamilyFolder() & "people.xml"))
            ' Saving with level Hide writes it as LevelOfHide and turns the form's background dark
            ' grey.
            Assert.Equal(Drawing.Color.DarkGray, f1.BackColor)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub NotesShowOnTheNotesTab()
        Dim f1 = StartWithFamily()
        Try
            Assert.True(Box(f1, "lblHasNotes").Visible)
            Click(f1, "lblHasNotes")
            ' Clicking the notes label selects tab index 1, the tab holding TextBoxNotes.
            Assert.Equal(1, CType(Box(f1, "TabControl1"), TabControl).SelectedIndex)
            Assert.Equal("Bob kept bees.", Box(f1, "TextBoxNotes").Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PictureShowsInThePersonViewAndByAncestors()
        Dim f1 = StartWithFamily()
        Try
            Using bmp As New Drawing.Bitmap(4, 4)
                ' A 4x4 JPEG named from Bob's forename, family name and ID is put in links. Moving
                ' to Ann and back shows Bob again with the file already in place.
                bmp.Save(FamilyFolder() & "links/Bob Smith id3.jpg", Drawing.Imaging.ImageFormat.Jpeg)
            End Using
            f1.DoubleClickPerson(2)
            f1.DoubleClickPerson(BOB)
            Assert.NotNull(CType(Box(f1, "PictureBox1"), PictureBox).Image)
            Click(f1, "btnAscendants")
            ' Pump lets fAscendants open before it is looked up by name in OpenForms.
            Pump()
            Dim fA = Application.OpenForms("fAscendants")
            Assert.NotNull(CType(Member(fA, "PictureBox1"), PictureBox).Image)
            Assert.Empty(Messages)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ByAncestorsRefocusesShowsNotesAndReturns()
        Dim f1 = StartWithFamily()
        Try
            Click(f1, "btnAscendants")
            Pump()
            Dim fA = Application.OpenForms("fAscendants")
            Dim sNotes As String = Nothing
            ' The fNotes actions are set before the click on Lab20Notes that opens it; they copy
            ' its text into sNotes and close it.
            OnForm("fNotes", Sub(f)
                                 sNotes = Member(f, "TextBox1").Text
                                 Click(f, "btnClose")
                             End Sub)
            Click(fA, "Lab32")
            ' Lab32 refocuses the window on Ann, and the title names her.
            Assert.Equal("Ann Jones - Children and Ancestors", fA.Text)
            ' Reset goes back to Bob, and the notes are his.
            Click(fA, "Button2")
            Click(fA, "Lab20Notes")
            Assert.Equal("Bob kept bees.", sNotes)
            Click(fA, "Lab32")
            ' Back on Ann, Button1 closes fAscendants and moves the main view to her, ID 2.
            Click(fA, "Button1")
            Pump()
            Assert.Equal("2", Box(f1, "TextBoxID").Text)
            Assert.Null(Application.OpenForms("fAscendants"))
            Assert.Empty(Messages)
        Finally
            CloseAll()
        End Try
    End Sub

End Class
