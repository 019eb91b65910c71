Imports System.Linq

''' <summary>
''' The File menu's family jobs (new, copies, rename, delete, switch), XYXchange, GEDCOM and CSV
''' export and import, alternative names, the notes tools and the Custom Fields display.
''' </summary>
Public Class FamilyDataTests

    ''' <summary>
    ''' Reads Form1's family list through Member; the program's own forms copy the same list when
    ''' they offer families.
    ''' </summary>
    Private Function Picker(ByVal f1 As OBNEDOR.Form1) As ToolStripComboBox
        Return CType(Member(f1, "ToolStripCboNames"), ToolStripComboBox)
    End Function

    ''' <summary>
    ''' Builds a path the way the program does; FamilyFile("Smith", "people.xml") gives gsFilePath
    ''' &amp; "families\Smith\people.xml", and an empty file name gives the family folder itself
    ''' with its trailing backslash.
    ''' </summary>
    Private Function FamilyFile(ByVal sFamily As String, ByVal sFile As String) As String
        Return CStr(Global_("gsFilePath")) & "families\" & sFamily & "\" & sFile
    End Function

    ''' <summary>
    ''' File > New family under this name, then three people (John and Mary Smith, married, and
    ''' their son Tom) saved into it by the program's own writers, and the family opened again
    ''' from the picker.
    ''' </summary>
    Private Sub NewSmithFamily(ByVal f1 As OBNEDOR.Form1, ByVal sName As String)
        ' The name is given before the click because the New command asks for it while the click
        ' runs.
        AnswerInputBox(sName)
        Click(f1, "ToolStripMenuNew")
        Pump(200)
        ' The person array is indexed field first and person second: fields 0 to 18, people in
        ' columns 1 to 3 by their ID, with column 0 left empty.
        Dim p(18, 3) As String
        For Each r In {New String() {"1", "Smith", "John", "M", "1900", "", ""},
                       New String() {"2", "Smith", "Mary", "F", "1902", "", ""},
                       New String() {"3", "Smith", "Tom", "M", "1930", "1", "2"}}
            Dim i As Integer = CInt(r(0))
            ' Field 0 is the ID, 2 the surname, 4 the given name, 6 the sex and 7 the birth year;
            ' 10 and 11 hold the parents' IDs, so Tom gets father 1 (John) and mother 2 (Mary).
            p(0, i) = r(0) : p(1, i) = "0" : p(2, i) = r(1) : p(4, i) = r(2) : p(6, i) = r(3) : p(7, i) = r(4)
            p(10, i) = r(5) : p(11, i) = r(6)
        Next
        ' Field 15 holds Mary's private note, which the notes test expects on the clipboard, and
        ' field 3 holds John's custom fields, which the Custom Fields test expects in
        ' ephemeral.xml.
        p(15, 2) = "Mary's private note"
        p(3, 1) = "<Job>Smith</Job>"
        SetGlobal("gArrPerson", p)
        ' One marriage sits in column 1: ID 1, male ID 1 (John), female ID 2 (Mary), year 1925.
        Dim m(7, 1) As String
        m(0, 1) = "1" : m(1, 1) = "1" : m(2, 1) = "2" : m(3, 1) = "1925"
        SetGlobal("gArrMarriage", m)
        ' The arrays are written to the new family's files with the program's own writers, so the
        ' later reopen reads exactly these people back.
        CallMethod("Module1", "SavePersonXML")
        CallMethod("Module1", "SaveMarriageXML")
        ' Going to Sample_Data and then back makes a real change of selection, so the family is
        ' read again from the files just written; setting the item already selected would change
        ' nothing.
        Picker(f1).SelectedItem = "Sample_Data"
        Picker(f1).SelectedItem = sName
        Pump(200)
    End Sub

    Private Function GivenNames() As String()
        Dim p = CType(Global_("gArrPerson"), String(,))
        ' Takes the given names from every person column, drops blanks and sorts them, so the
        ' check does not depend on row order; after NewSmithFamily it gives John, Mary, Tom.
        Return Enumerable.Range(1, p.GetUpperBound(1)).Select(Function(i) p(4, i)).Where(Function(s) s <> "").OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub NewFamilyIsMadeListedAndOpened()
        Dim f1 = StartForm1()
        Try
            AnswerInputBox("Smith")
            Click(f1, "ToolStripMenuNew")
            Pump(200)
            ' The new family is made the open one, gets both data files and is added to the
            ' picker.
            Assert.Equal("Smith", CStr(Global_("gsFamilyName")))
            Assert.True(File.Exists(FamilyFile("Smith", "people.xml")))
            Assert.True(File.Exists(FamilyFile("Smith", "marriages.xml")))
            Assert.Contains("Smith", Picker(f1).Items.Cast(Of String))
        Finally
            ' Runs even when an assertion fails, so no form stays open into the next test.
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CompleteCopyHoldsTheSamePeople()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            AnswerInputBox("SmithCopy")
            Click(f1, "NewCompleteCopyToolStripMenuItem")
            Pump(200)
            ' The copy becomes the open family, and the check on Smith's people.xml shows the
            ' source family is left in place.
            Assert.Equal("SmithCopy", CStr(Global_("gsFamilyName")))
            Assert.Equal({"John", "Mary", "Tom"}, GivenNames())
            Assert.True(File.Exists(FamilyFile("Smith", "people.xml")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ExtractedCopyHoldsThePersonOnScreenTheirAncestorsAndAllTheirDescendants()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            ' Tom's daughter Ann, her mother not known, Ann's son Ben, and Alice, who is no kin.
            Dim p = CType(Global_("gArrPerson"), String(,))
            ' ReDim Preserve may change only the last dimension, which is the person index here,
            ' so the 19 fields stay as they were and columns 4 to 6 are added.
            ReDim Preserve p(18, 6)
            p(0, 4) = "4" : p(2, 4) = "Smith" : p(4, 4) = "Ann" : p(6, 4) = "F" : p(10, 4) = "3" : p(11, 4) = ""
            p(0, 5) = "5" : p(2, 5) = "Jones" : p(4, 5) = "Alice" : p(6, 5) = "F" : p(10, 5) = "" : p(11, 5) = ""
            p(0, 6) = "6" : p(2, 6) = "Brown" : p(4, 6) = "Ben" : p(6, 6) = "M" : p(10, 6) = "" : p(11, 6) = "4"
            SetGlobal("gArrPerson", p)
            CallMethod("Module1", "SavePersonXML")
            ' Two copies are extracted, one around Ann (ID 4) and one around John (ID 1); both
            ' must hold the same five people, and Alice, with no parents and no children, is in
            ' neither.
            For Each kv In {New KeyValuePair(Of String, Integer)("AnnsLine", 4), New KeyValuePair(Of String, Integer)("JohnsLine", 1)}
                ' Smith is opened again on each pass, because extracting a copy leaves the copy
                ' open.
                Picker(f1).SelectedItem = "Smith"
                Pump(200)
                ' GetPersonRowFromID turns the ID into the array column, and DoubleClickPerson
                ' with that column makes the person the one on screen, as the copy command needs.
                CallMethod(f1, "DoubleClickPerson", CInt(CallMethod("Module1", "GetPersonRowFromID", CStr(kv.Value))), 0)
                AnswerInputBox(kv.Key)
                Click(f1, "ToolStripMenuNewCopy")
                Pump(200)
                Assert.Equal(kv.Key, CStr(Global_("gsFamilyName")))
                Assert.Equal({"Ann", "Ben", "John", "Mary", "Tom"}, GivenNames())
            Next
            ' Read after the loop, this shows that Ann's copy kept the marriage with John as the
            ' male.
            Assert.Contains("<MaleID>1</MaleID>", File.ReadAllText(FamilyFile("AnnsLine", "marriages.xml")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub RenameMovesTheFamilyFolder()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            AnswerInputBox("Jones")
            Click(f1, "ToolStripMenuItemRename")
            Pump(200)
            Assert.Equal("Jones", CStr(Global_("gsFamilyName")))
            ' With an empty file name FamilyFile gives the old folder, which must no longer exist.
            Assert.False(Directory.Exists(FamilyFile("Smith", "")))
            Assert.Contains("Jones", Picker(f1).Items.Cast(Of String))
            Assert.Equal({"John", "Mary", "Tom"}, GivenNames())
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheFamilyAndOpensSampleData()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            ' Smith becomes the start family (obnedor.cnf Dataset=Smith), which must not be reloaded.
            Click(f1, "btnStart")
            ' The answers are given in order before the Delete click, for the message boxes that
            ' the delete shows.
            Answer("Yes", "OK")
            Click(f1, "ToolStripMenuItemDelete")
            Pump(200)
            Assert.False(Directory.Exists(FamilyFile("Smith", "")))
            ' After the delete Sample_Data is open, gsFamilyPath points at its folder, and it is
            ' the only family left in the picker.
            Assert.Equal("Sample_Data", CStr(Global_("gsFamilyName")))
            Assert.Equal(FamilyFile("Sample_Data", ""), CStr(Global_("gsFamilyPath")))
            Assert.Equal({"Sample_Data"}, Picker(f1).Items.Cast(Of String).ToArray())
            ' Opened through the picker as at start: the label names it in Sample Data's colour.
            Assert.Equal("Sample Data", CType(Member(f1, "lblLive"), Label).Text)
            Assert.Equal(Drawing.Color.LightGreen, CType(Member(f1, "lblLive"), Label).BackColor)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub XYXchangeExportedFamilyImportsUnderANewNameWithTheSamePeople()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            ' The lower-case name "smith" is what sets the export file's name, smith_zipped.xyx,
            ' in the family's my_files folder.
            AnswerInputBox("smith")
            Click(f1, "ToolStripMenuItemExportXYXchange")
            Pump(200)
            Dim sXYX As String = FamilyFile("Smith", "my_files\smith_zipped.xyx")
            Assert.True(File.Exists(sXYX))
            ' The actions on fImportXYX are registered before the menu click that opens it; the
            ' file box is filled directly, so no browse takes place, and btnImport makes the
            ' family Back.
            OnForm("fImportXYX", Sub(f)
                                     CType(Member(f, "TextBoxFile"), TextBox).Text = sXYX
                                     CType(Member(f, "TextBoxName"), TextBox).Text = "Back"
                                     Click(f, "btnImport")
                                 End Sub)
            Click(f1, "ToolStripMenuItemImportXYXchange")
            Pump(200)
            ' Selecting Back opens the imported family, so its people can be compared with the
            ' ones exported.
            Picker(f1).SelectedItem = "Back"
            Pump(200)
            Assert.Equal("Back", CStr(Global_("gsFamilyName")))
            Assert.Equal({"John", "Mary", "Tom"}, GivenNames())
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub XYXchangeExportAsksBeforeReplacingTheFileItWrote()
        Dim f1 = StartForm1()
        Try
            AnswerInputBox("Smith")
            Click(f1, "ToolStripMenuNew")
            Pump(200)
            AnswerInputBox("smith")
            Click(f1, "ToolStripMenuItemExportXYXchange")
            Pump(200)
            ' The same name is given again, so the export finds its own earlier file; "No"
            ' declines the replacement, and the test checks that the question was asked.
            AnswerInputBox("smith")
            Answer("OK", "No")
            Click(f1, "ToolStripMenuItemExportXYXchange")
            Pump(200)
            Assert.Contains("Do you want replace the existing file?", Messages)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub GedcomExportHoldsEachPersonAndMarriageAndReadGedcomReadsThemBack()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            Dim aMarriages = CType(Global_("gArrMarriage"), String(,))
            ' Field 5 of the marriage gets a two-line note, set in memory only after the family
            ' was saved.
            aMarriages(5, 1) = "Wed at noon" & vbCrLf & "in the rain"
            AnswerInputBox("smith")
            Click(f1, "ToolStripMenuItemExportGedcom")
            Pump(200)
            Dim sGed As String = FamilyFile("Smith", "my_files\smith.ged")
            Dim sText As String = File.ReadAllText(sGed)
            Assert.Contains("1 NAME John /Smith/", sText)
            Assert.Contains("1 NAME Mary /Smith/", sText)
            Assert.Contains("1 NAME Tom /Smith/", sText)
            Assert.Contains("1 SEX F", sText)
            Assert.Contains(String.Join(Environment.NewLine, "0 @F1@ FAM", "1 HUSB @I1@", "1 WIFE @I2@", "1 CHIL @I3@"), sText)
            ' The marriage note's text lies one level below its NOTE line.
            Assert.Contains(String.Join(Environment.NewLine, "2 NOTE", "3 CONC Wed at noon" & vbCrLf & "3 CONT in the rain"), sText)

            ' The GEDCOM reader's form makes a new family named by TextBox1 from the exported
            ' file, and LoadFamilyNames then refreshes the picker so Back can be chosen.
            Dim rg As New ReadGedcom.Form1
            rg.Show()
            CType(Member(rg, "TextBox1"), TextBox).Text = "Back"
            CallMethod(rg, "MakeTheNewFiles", sGed)
            rg.Close()
            CallMethod(f1, "LoadFamilyNames")
            Picker(f1).SelectedItem = "Back"
            Pump(200)
            Assert.Equal("Back", CStr(Global_("gsFamilyName")))
            Assert.Equal({"John", "Mary", "Tom"}, GivenNames())
            Dim m = CType(Global_("gArrMarriage"), String(,))
            Dim p = CType(Global_("gArrPerson"), String(,))
            ' Mary (ID 2) must come back with the sex F.
            Assert.Equal("F", p(6, CInt(CallMethod("Module1", "GetPersonRowFromID", "2"))))
            ' Each marriage with a non-blank ID becomes "male given name+female given name"
            ' through GetPersonRowFromID, so expecting only John+Mary shows the one marriage was
            ' neither lost nor doubled.
            Dim aCouples = Enumerable.Range(1, m.GetUpperBound(1)).Where(Function(i) m(0, i) <> "") _
                .Select(Function(i) p(4, CInt(CallMethod("Module1", "GetPersonRowFromID", m(1, i)))) & "+" & p(4, CInt(CallMethod("Module1", "GetPersonRowFromID", m(2, i))))).ToArray()
            Assert.Equal({"John+Mary"}, aCouples)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CsvExportWritesARowForEachPersonAndMarriage()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            ' The final "No" answers the question about viewing the main file, which the last
            ' assertion checks was asked.
            Answer("OK", "No")
            Click(f1, "ToolStripMenuItemExportCSV")
            Pump(200)
            Dim aPeople = File.ReadAllLines(FamilyFile("Smith", "my_files\person.csv"))
            ' Every field is in double quotes, so all three people match on "Smith" in quotes, and
            ' Tom's row begins with his quoted ID 3.
            Assert.Equal(3, aPeople.Count(Function(s) s.Contains("""Smith""")))
            Assert.Contains(aPeople, Function(s) s.StartsWith("""3"",") And s.Contains("""Tom"""))
            Dim aMarriages = File.ReadAllLines(FamilyFile("Smith", "my_files\marriage.csv"))
            ' The marriage row begins with its ID 1, then male ID 1 and female ID 2.
            Assert.Contains(aMarriages, Function(s) s.StartsWith("""1"",""1"",""2"","))
            Assert.True(File.Exists(FamilyFile("Smith", "my_files\association.csv")))
            Assert.Contains(Messages, Function(m) m.StartsWith("Would you like to view the main file"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub AltNameIsSavedFoundByFindAndRemoved()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            ' Column 1 is John, so he becomes the person on screen before his alternative name is
            ' added.
            CallMethod(f1, "DoubleClickPerson", 1, 0)
            CType(Member(f1, "TabControl1"), TabControl).SelectedTab = CType(Member(f1, "TabPage7"), TabPage)
            CType(Member(f1, "TextBoxAddGiven"), TextBox).Text = "Jon"
            Click(f1, "btnAddGiven")
            ' Alternative given names are kept for all families in one file under families, with
            ' the name in the second comma-separated field of each line.
            Dim sNames As String = CStr(Global_("gsFilePath")) & "families\names-given.xyt"
            Assert.Contains("Jon", File.ReadAllLines(sNames).Select(Function(s) s.Split(","c)(1)))

            CType(Member(f1, "TextBoxFind"), TextBox).Text = "Jon"
            CType(Member(f1, "chkAltNames"), CheckBox).Checked = True
            Click(f1, "btnFind")
            Pump(200)
            ' Find opens fclsChildFind, and exactly one row, John through "Jon", must be found;
            ' the grid's blank new row is not counted.
            Dim fFind As Form = Application.OpenForms("fclsChildFind")
            Dim g = CType(Member(fFind, "DataGridViewFound"), DataGridView)
            Assert.Equal(1, g.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
            fFind.Close()

            Dim lb = CType(Member(f1, "ListBoxNamesGiven"), ListBox)
            ' Selecting "Jon" before the delete click is what picks the line that is taken out of
            ' the file.
            lb.SelectedItem = "Jon"
            Click(f1, "btnDelGiven")
            Assert.DoesNotContain("Jon", File.ReadAllLines(sNames).Select(Function(s) s.Split(","c)(1)))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PrivateNotesAreCopiedToTheClipboard()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            Click(f1, "PrintPrivateNotesToolStripMenuItem")
            ' The clipboard holds the given name and surname, two spaces, "b." and the birth year,
            ' then the note on the next line.
            Assert.Contains("Mary Smith  b.1902" & vbCrLf & "Mary's private note", Clipboard.GetText())
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CustomFieldsTabWritesThePersonsFieldsToEphemeralXml()
        Dim f1 = StartForm1()
        Try
            NewSmithFamily(f1, "Smith")
            CallMethod(f1, "DoubleClickPerson", 1, 0)
            Dim tc = CType(Member(f1, "TabControl1"), TabControl)
            tc.SelectedTab = CType(Member(f1, "TabPage8"), TabPage)
            ' Clicking the tab control after choosing the tab makes the program write John's field
            ' 3 into ephemeral.xml inside CustomFields.
            Click(f1, "TabControl1")
            Dim sXml As String = File.ReadAllText(FamilyFile("Smith", "ephemeral.xml"))
            Assert.Contains("<CustomFields><Job>Smith</Job></CustomFields>", sXml)
            Dim d As New Xml.XmlDocument
            d.LoadXml(sXml)
            ' SelectSingleNode("Job") looks only among the root element's direct children, so Job
            ' must sit right under the root.
            Assert.Equal("Smith", d.DocumentElement.SelectSingleNode("Job").InnerText)
        Finally
            CloseAll()
        End Try
    End Sub

End Class
