Imports System.Linq

''' <summary>
''' The Find and Navigation panels and the Tools menu's Compare another Family and Check
''' Connections, on families written to the data folder before the program starts. Smiths: John
''' Smith (1) and Mary Jones (2) are the parents of Jon Smyth (3) and Joan Smith (4); Tom Smyth (6)
''' is Jon's son; Peter Brown (5) has no one. Browns: Peter Brown (the same UUID) and Jane Brown.
''' </summary>
Public Class FindTests

    ' ID, given names, family name, sex, father, mother, UUID
    Private Shared ReadOnly SMITHS As String(,) = {
        {"1", "John", "Smith", "M", "", "", "u1"}, {"2", "Mary", "Jones", "F", "", "", "u2"},
        {"3", "Jon", "Smyth", "M", "1", "2", "u3"}, {"4", "Joan", "Smith", "F", "1", "2", "u4"},
        {"5", "Peter", "Brown", "M", "", "", "u-peter"}, {"6", "Tom", "Smyth", "M", "3", "", "u6"}}
    ''' <summary>
    ''' Peter Brown shares the UUID u-peter with Peter (5) in SMITHS, which is what the family
    ''' comparison matches on.
    ''' </summary>
    Private Shared ReadOnly BROWNS As String(,) = {
        {"1", "Peter", "Brown", "M", "", "", "u-peter"}, {"2", "Jane", "Brown", "F", "", "", "u7"}}
    ' Everyone has a parent and a connection, but 1 and 2 are each other's father, and 3's mother
    ' does not exist.
    Private Shared ReadOnly LOOPS As String(,) = {
        {"1", "Adam", "Loop", "M", "2", "", "l1"}, {"2", "Bert", "Loop", "M", "1", "", "l2"},
        {"3", "Cain", "Loop", "M", "1", "99", "l3"}}

    Private Shared Sub WriteFamily(ByVal sData As String, ByVal sName As String, ByVal aPeople As String(,))
        ' Each person element goes on its own line under a standalone XML declaration.
        Dim sXml As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & "<people>" & vbLf
        ' Rows follow the column order given above SMITHS: 0 ID, 1 given names, 2 family name, 3
        ' sex, 4 father, 5 mother, 6 UUID. Places and dates are left empty.
        For i As Integer = 0 To aPeople.GetUpperBound(0)
            sXml &= "<person ID=""" & aPeople(i, 0) & """><FamilyName>" & aPeople(i, 2) & "</FamilyName><GivenNames>" & aPeople(i, 1) &
                "</GivenNames><Sex>" & aPeople(i, 3) & "</Sex><PlaceOfBirth /><DateOfBirth /><PlaceOfDeath /><DateOfDeath /><IDofFather>" &
                aPeople(i, 4) & "</IDofFather><IDofMother>" & aPeople(i, 5) & "</IDofMother><Notes /><UUID>" & aPeople(i, 6) &
                "</UUID><LastModified /><DisplayOptions><LevelOfHide>Show</LevelOfHide><BriefNote /><PrivateNotes /></DisplayOptions><CustomFields /></person>" & vbLf
        Next
        Directory.CreateDirectory(sData & "families/" & sName)
        File.WriteAllText(sData & "families/" & sName & "/people.xml", sXml & "</people>")
    End Sub

    ''' <summary>Starts the program with Smiths and the other family, and opens Smiths as a user does.</summary>
    Private Shared Function StartWithSmiths(Optional ByVal sOther As String = "Browns") As OBNEDOR.Form1
        Dim sData As String = NewDataFolder().Replace("\", "/")
        WriteFamily(sData, "Smiths", SMITHS)
        ' Only the name "Loops" selects the LOOPS people; any other name is written with BROWNS'
        ' people.
        WriteFamily(sData, sOther, If(sOther = "Loops", LOOPS, BROWNS))
        Dim f1 = StartForm1(False)
        ' Choosing Smiths in the toolbar combo opens it the way a user would. Pump runs before the
        ' family name is checked.
        Member(f1, "ToolStripCboNames").SelectedItem = "Smiths"
        Pump()
        Assert.Equal("Smiths", CStr(Global_("gsFamilyName")))
        ' Messages raised while starting and opening the family are dropped, so each test sees
        ' only its own.
        Messages.Clear()
        Return f1
    End Function

    Private Shared Function OpenForm(ByVal sName As String) As Form
        ' OpenForms.Item returns Nothing when no open form has that name, which CloseIfOpen and
        ' the Assert.Null checks depend on.
        Return Application.OpenForms.Item(sName)
    End Function

    ''' <summary>The names listed in the open results window.</summary>
    Private Shared Function Found() As String
        ' Column 2 holds the name. With no rows the result is "", which tests use for "nothing
        ' found".
        Dim g = CType(Member(OpenForm("fclsChildFind"), "DataGridViewFound"), DataGridView)
        Return String.Join(",", g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(2).Value)))
    End Function

    Private Shared Sub FocusOn(ByVal f1 As OBNEDOR.Form1, ByVal sID As String)
        Member(f1, "TextBoxFindID").Text = sID
        Click(f1, "btnFindID")
    End Sub

    <Fact>
    Public Sub FindInThisFamilyListsTheWordsInOrderAndAClickShowsThePerson()
        Dim f1 = StartWithSmiths()
        Try
            ' "jo  smi" finds John Smith and Joan Smith. Jon Smyth and Mary Jones match "jo" but
            ' not "smi", and the double space separates the words like a single one.
            Member(f1, "TextBoxFind").Text = "jo  smi"
            Click(f1, "btnFind")
            Assert.Equal("John Smith,Joan Smith", Found())
            Dim g = CType(Member(OpenForm("fclsChildFind"), "DataGridViewFound"), DataGridView)
            ' The current cell is set to row 1 before OnCellClick is raised for column 2 of that
            ' row, like clicking Joan (ID 4).
            g.CurrentCell = g.Rows(1).Cells(2)
            CallMethod(g, "OnCellClick", New DataGridViewCellEventArgs(2, 1))
            Assert.Equal("4", Member(f1, "TextBoxID").Text)
            Assert.Contains("Joan Smith", Member(f1, "TextBoxName").Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub FindInThisFamilyAlsoFindsTheAltNamesGroupOnlyWhenTicked()
        Dim sData As String = NewDataFolder().Replace("\", "/")
        WriteFamily(sData, "Smiths", SMITHS)
        ' Piet and Peter are in the same group (1) in names-given.xyt, which sits in the families
        ' folder rather than in any one family.
        File.WriteAllText(sData & "families/names-given.xyt", "Group, Name" & vbCrLf & "1,Piet" & vbCrLf & "1,Peter" & vbCrLf)
        Dim f1 = StartForm1(False)
        Try
            Member(f1, "ToolStripCboNames").SelectedItem = "Smiths"
            Pump()
            Member(f1, "TextBoxFind").Text = "Piet"
            Member(f1, "chkAltNames").Checked = True
            Click(f1, "btnFind")
            Assert.Equal("Peter Brown", Found())
            Assert.Contains(Messages, Function(m) m.StartsWith("Will also find in Given Names") AndAlso m.Contains("Peter"))
            Member(f1, "chkAltNames").Checked = False
            Click(f1, "btnFind")
            ' With the box unticked, no one in Smiths is called Piet, so the list is empty.
            Assert.Equal("", Found())
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub FindIDShowsThatPersonOrSaysThereIsNone()
        Dim f1 = StartWithSmiths()
        Try
            FocusOn(f1, "6")
            Assert.Contains("Tom Smyth", Member(f1, "TextBoxName").Text)
            ' ID 99 does not exist: a message is shown and the focus stays on Tom (6).
            FocusOn(f1, "99")
            Assert.Contains("There is no person with this ID", Messages)
            Assert.Equal("6", Member(f1, "TextBoxID").Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub NamesLikeFocusListThePeopleWhoseNamesSoundAlike()
        Dim f1 = StartWithSmiths()
        Try
            ' From Jon (3), similar forenames give John, Jon and Joan. Similar surnames add Tom
            ' Smyth, since Smith and Smyth both count, while Mary Jones and Peter Brown do not.
            FocusOn(f1, "3")
            Click(f1, "btnSimilarForenames")
            Assert.Equal("John Smith,Jon Smyth,Joan Smith", Found())
            Click(f1, "btnSimilarSurnames")
            Assert.Equal("John Smith,Jon Smyth,Joan Smith,Tom Smyth", Found())
            FocusOn(f1, "6")
            ' From Tom (6), matching both names finds only Tom himself.
            Click(f1, "btnSimilarBothnames")
            Assert.Equal("Tom Smyth", Found())
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub FindInAllFamiliesListsTheFamiliesHoldingTheTextAndOpensOne()
        Dim f1 = StartWithSmiths()
        Try
            ' "brown" in lower case finds both families, as Smiths also holds Peter Brown. The
            ' list is sorted because its order is not fixed.
            Member(f1, "TextBoxFindFamilies").Text = "brown"
            Click(f1, "btnFindFamilies")
            Dim lb = CType(Member(OpenForm("frmOpenFamily"), "ListBox1"), ListBox)
            Assert.Equal({"Browns", "Smiths"}, lb.Items.Cast(Of String).OrderBy(Function(s) s).ToArray())
            Assert.Equal("Family Folders containing the text ""brown""", OpenForm("frmOpenFamily").Text)
            Member(f1, "TextBoxFindFamilies").Text = "Smyth"
            Click(f1, "btnFindFamilies")
            ' The same ListBox instance is reused, so the frmOpenFamily window is updated in place
            ' by the second search.
            Assert.Equal({"Smiths"}, lb.Items.Cast(Of String).ToArray())
            Member(f1, "TextBoxFindFamilies").Text = "Jane"
            Click(f1, "btnFindFamilies")
            ' "Jane" is only in Browns, so the single row is Browns. Double-clicking it opens that
            ' family, and Peter Brown is shown.
            lb.SelectedIndex = 0
            CallMethod(lb, "OnDoubleClick", EventArgs.Empty)
            Pump()
            Assert.Equal("Browns", CStr(Global_("gsFamilyName")))
            Assert.Contains("Peter Brown", Member(f1, "TextBoxName").Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub HelpOnFindingExplainsTheFindPanel()
        Dim f1 = StartWithSmiths()
        Try
            Click(f1, "btnFindHelp")
            Dim fHelp = OpenForm("frmFindHelp")
            Assert.Contains("in all Families", CType(Member(fHelp, "Label1"), Label).Text)
            Click(fHelp, "btnClose")
            ' Pump gives the close time to complete before the form is looked up again.
            Pump(100)
            Assert.Null(OpenForm("frmFindHelp"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ByKinshipListsTheRelativesWithTheirRelationship()
        Dim f1 = StartWithSmiths()
        Try
            ' From Joan (4), the kinship list holds her parents, her brother Jon and his son Tom
            ' as her nephew. Peter Brown, who has no links, is left out.
            FocusOn(f1, "4")
            Dim sTitle As String = ""
            Dim aRows As New List(Of String)
            OnForm("fKinship", Sub(f)
                                   sTitle = f.Text
                                   For Each r As DataGridViewRow In CType(Member(f, "DataGridViewKin"), DataGridView).Rows
                                       aRows.Add(r.Cells(1).Value & "=" & r.Cells(2).Value)
                                   Next
                                   Click(f, "btnClose")
                               End Sub)
            Click(f1, "btnKinship")
            Assert.Equal("Kinship of Joan Smith", sTitle)
            Assert.Equal({"Joan Smith=Focus", "John Smith=Father", "Mary Jones=Mother", "Jon Smyth=Brother", "Tom Smyth=Nephew"}, aRows.ToArray())
        Finally
            CloseAll()
        End Try
    End Sub

    ' The dialog's buttons are clicked after the OnForm handler returns: a message box raised inside
    ' the handler would not be answered, as Mono does not run a timer's Tick again while it runs.
    <Fact>
    Public Sub CompareAnotherFamilyColoursTheMatchesByAncestorsUntilRemoved()
        Dim f1 = StartWithSmiths()
        Try
            ' Answer("OK") comes before the click on Button1 so that the message box the click
            ' raises gets that answer.
            OnForm("fGetAltFamily", Sub(f)
                                        CType(Member(f, "cboNames"), ComboBox).SelectedItem = "Browns"
                                        Answer("OK")
                                        Click(f, "Button1")
                                    End Sub)
            Click(f1, "CompareAnotherFamilyToolStripMenuItem")
            Assert.Equal("Browns", CStr(Global_("gsFamilyNameAltFamily")))
            ' Peter (5) shares u-peter and his name with the Browns' Peter, so his label shows
            ' both matches in light green.
            FocusOn(f1, "5")
            Click(f1, "btnAscendants")
            Dim lab = CType(Member(OpenForm("fAscendantsAltFamily"), "Lab20a"), Label)
            Assert.Equal("Peter Brown [Matched UUID and Text]", lab.Text)
            Assert.Equal(System.Drawing.Color.LightGreen, lab.BackColor)
            ' John's UUID u1 is not in Browns.
            FocusOn(f1, "1")
            Click(f1, "btnAscendants")
            Assert.Equal("No UUID match", CType(Member(OpenForm("fAscendantsAltFamily"), "Lab20a"), Label).Text)

            ' Button2 with Yes ends the comparison. The alternate family name is then empty, and
            ' Ascendants opens the plain fAscendants form again.
            OnForm("fGetAltFamily", Sub(f)
                                        Answer("Yes")
                                        Click(f, "Button2")
                                    End Sub)
            Click(f1, "CompareAnotherFamilyToolStripMenuItem")
            Assert.Equal("", CStr(Global_("gsFamilyNameAltFamily")))
            Click(f1, "btnAscendants")
            Assert.Null(OpenForm("fAscendantsAltFamily"))
            Assert.NotNull(OpenForm("fAscendants"))
        Finally
            CloseAll()
        End Try
    End Sub

    ''' <summary>Runs one of the four checks of Tools > Check Connections.</summary>
    Private Shared Sub CheckConnections(ByVal f1 As OBNEDOR.Form1, ByVal iCheck As Integer)
        ' Clearing messages and closing any earlier results window keeps one check's findings from
        ' mixing with the next one's.
        Messages.Clear()
        CloseIfOpen("fclsChildFind")
        Click(f1, "ToolStripMenuCheckConnections")
        Dim fCheck = OpenForm("frmCheckConnections")
        ' The radio buttons are named RadioButton1 to RadioButton4, one per check.
        CType(Member(fCheck, "RadioButton" & iCheck), RadioButton).Checked = True
        Click(fCheck, "btnCheckConnections")
        Pump(100)
        CloseIfOpen("frmCheckConnections")
    End Sub

    Private Shared Sub CloseIfOpen(ByVal sName As String)
        ' OpenForm is looked up again for the Close, so a name that is not open does nothing.
        If OpenForm(sName) IsNot Nothing Then OpenForm(sName).Close()
    End Sub

    <Fact>
    Public Sub CheckConnectionsFindsEachFaultOnlyWhereItIs()
        Dim f1 = StartWithSmiths("Loops")
        Try
            ' Smiths: people without parents and one without connections; all IDs exist; no loop.
            CheckConnections(f1, 1)
            Assert.Equal("John Smith,Mary Jones,Peter Brown", Found())
            CheckConnections(f1, 2)
            Assert.Equal({"Congratulations, all your connected IDs exist."}, Messages.ToArray())
            ' Check 3 finds only Peter, the one person with no parent, child or marriage.
            CheckConnections(f1, 3)
            Assert.Equal("Peter Brown", Found())
            CheckConnections(f1, 4)
            Assert.Equal({"No problems found."}, Messages.ToArray())

            Member(f1, "ToolStripCboNames").SelectedItem = "Loops"
            Pump()
            Assert.Equal("Loops", CStr(Global_("gsFamilyName")))
            CheckConnections(f1, 1)
            ' In Loops everyone has a parent, so check 1 lists no one.
            Assert.Equal("", Found())
            CheckConnections(f1, 2)
            ' A single message: Cain's mother 99 is missing, while fathers 1 and 2 exist. The
            ' message ends with vbCrLf.
            Assert.Equal({"Person with ID 3 indicates a mother with ID 99 but there is no one with this ID." & vbCrLf}, Messages.ToArray())
            CheckConnections(f1, 3)
            Assert.Equal("", Found())
            CheckConnections(f1, 4)
            ' Adam and Bert are each other's father, so each is reported as his own ancestor,
            ' followed by a summary message last.
            Assert.Contains("Person with ID: 1 - Adam Loop - is an ancestor of himself/herself.", Messages)
            Assert.Contains("Person with ID: 2 - Bert Loop - is an ancestor of himself/herself.", Messages)
            Assert.Equal("There is at least one person who is an ancestor of themselves!", Messages.Last())
        Finally
            CloseAll()
        End Try
    End Sub

End Class
