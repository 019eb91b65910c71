Imports System.Linq

''' <summary>
''' The Print tab's dialog (fDialogueExport) on a family of three generations above Ann Smith,
''' with a daughter and a grandson below her.
''' </summary>
Public Class PrintTests

    ' ID, family name, given names, sex, born, father, mother
    Private Shared ReadOnly People() As String = {"1,Smith,Ann,F,1980,2,3", "2,Smith,John,M,1950,4,5",
        "3,Jones,Mary,F,1952,6,7", "4,Smith,George,M,1920,,", "5,Brown,Edith,F,1922,,", "6,Jones,Fred,M,1925,,",
        "7,Green,Alice,F,1927,,", "8,Smith,Tom,M,1982,2,3", "9,Baker,Paul,M,1978,,", "10,Baker,Lucy,F,2005,9,1",
        "11,Baker,Ben,M,2030,,10", "12,Baker,Sam,M,2008,9,1"}
    ''' <summary>
    ''' Ann's parents and grandparents, IDs 2 to 7, each of whom the template charts must show.
    ''' </summary>
    Private Shared ReadOnly Ancestors() As String = {"John Smith", "Mary Jones", "George Smith", "Edith Brown", "Fred Jones", "Alice Green"}
    ''' <summary>
    ''' PATH is read once, when the class loads, so each start puts the script folder in front of
    ''' the original PATH rather than one already extended.
    ''' </summary>
    Private Shared ReadOnly sPath As String = Environment.GetEnvironmentVariable("PATH")
    ''' <summary>
    ''' Path of the file the firefox script appends to; StartWithFamily sets it again each time it
    ''' writes the script.
    ''' </summary>
    Private Shared sOpened As String

    ''' <summary>
    ''' Starts the program on the family. With bBrowser, browser.cnf names Firefox, and a stand-in
    ''' "firefox" on the PATH writes each address it is given to sOpened.
    ''' </summary>
    Private Shared Function StartWithFamily(Optional ByVal bBrowser As Boolean = True) As OBNEDOR.Form1
        ' Each start gets a new data folder, and the family is written under families/Sample_Data
        ' in it.
        Dim sData As String = NewDataFolder().Replace("\", "/")
        Dim sFamily As String = sData & "families/Sample_Data/"
        Directory.CreateDirectory(sFamily)
        Dim s As String = "<?xml version=""1.0"" encoding=""UTF-8""?><people>"
        For Each sPerson In People
            ' Each line's seven fields fill {0} to {6}, and {0} also forms the UUID.
            ' "8,Smith,Tom,M,1982,2,3" gives ID 8, UUID u8, father 2 and mother 3. Empty fields
            ' leave the parent tags empty.
            s &= String.Format("<person ID=""{0}""><FamilyName>{1}</FamilyName><GivenNames>{2}</GivenNames><Sex>{3}</Sex>" &
                "<PlaceOfBirth/><DateOfBirth>{4}</DateOfBirth><PlaceOfDeath/><DateOfDeath/><IDofFather>{5}</IDofFather>" &
                "<IDofMother>{6}</IDofMother><Notes/><UUID>u{0}</UUID><LastModified/><DisplayOptions><LevelOfHide/>" &
                "<BriefNote/><PrivateNotes/></DisplayOptions><CustomFields/></person>", sPerson.Split(","c))
        Next
        File.WriteAllText(sFamily & "people.xml", s & "</people>")
        ' The one marriage joins Paul (9) and Ann (1), the parents of Lucy and Sam.
        File.WriteAllText(sFamily & "marriages.xml", "<marriages><marriage ID=""1""><MaleID>9</MaleID><FemaleID>1</FemaleID>" &
            "<DateOfMarriage/><EndOfMarriage/><Notes/><LastModified/></marriage></marriages>")
        If bBrowser Then
            File.WriteAllText(sData & "browser.cnf", "Browser=Firefox" & vbLf)
            sOpened = sData & "opened.txt"
            ' The script appends its first argument and a newline to sOpened, giving one line per
            ' opened address.
            File.WriteAllText(sData & "firefox", "#!/bin/sh" & vbLf & "printf '%s\n' ""$1"" >> '" & sOpened & "'" & vbLf)
            ' The script is made executable, and WaitForExit ensures this finishes before the
            ' program can run it.
            Process.Start("chmod", "+x """ & sData & "firefox""").WaitForExit()
            ' Placing the data folder first on the colon-separated PATH makes the name firefox
            ' resolve to the script.
            Environment.SetEnvironmentVariable("PATH", sData.TrimEnd("/"c) & ":" & sPath)
        End If
        Return StartForm1(False)
    End Function

    ''' <summary>
    ''' Opens the dialog with the Print tab's button, runs a on it, then closes it by its DialogResult
    ''' (its Close from the tests' timer did not end ShowDialog under Mono).
    ''' </summary>
    Private Shared Sub OnPrintDialog(ByVal f1 As OBNEDOR.Form1, ByVal a As Action(Of Form))
        OnForm("fDialogueExport", Sub(f)
                                      a(f)
                                      ' Setting DialogResult on a dialog shown with ShowDialog
                                      ' ends it, so the click on btnPrint below can return.
                                      f.DialogResult = DialogResult.Cancel
                                  End Sub)
        ' The Print tab is selected first, and its btnPrint then opens fDialogueExport, whose
        ' actions were registered just above.
        CType(Member(f1, "TabControl1"), TabControl).SelectedTab = CType(Member(f1, "TabPage6"), TabPage)
        Click(f1, "btnPrint")
    End Sub

    Private Shared Function MyFiles() As String
        ' Generated pages go into my_files under the family folder.
        Return CStr(Global_("gsFamilyPath")).Replace("\", "/") & "my_files/"
    End Function

    <Fact>
    Public Sub TemplateChartsFillEveryBoxFromTheFamily()
        Dim f1 = StartWithFamily()
        Try
            Dim aButtons() As String = {"btn8L", "btn8R", "btn8T", "btn8B", "btn16L", "btn16R", "btn16T", "btn16B", "btn32L", "btn32R", "btnPerson", "btnFamily"}
            OnPrintDialog(f1, Sub(f)
                                  For Each sButton In aButtons
                                      Click(f, sButton)
                                  Next
                              End Sub)
            Dim aPages() As String = Directory.GetFiles(MyFiles(), "*.htm")
            ' Each of the twelve buttons writes one .htm page, so the folder must hold exactly
            ' twelve. None may still contain the placeholders, and all must name Mary Jones, Ann's
            ' mother.
            Assert.Equal(aButtons.Length, aPages.Length)
            For Each sPage In aPages
                Dim sHtml As String = File.ReadAllText(sPage)
                Assert.DoesNotContain("aaa", sHtml)
                Assert.DoesNotContain("Document Title", sHtml)
                Assert.DoesNotContain("Focal Person", sHtml)
                Assert.Contains("Mary Jones", sHtml)
            Next
            Dim sChart As String = File.ReadAllText(MyFiles() & "Ann Smith b1980 grid8_left.htm")
            For Each sName In Ancestors
                ' In the eight-box left chart every ancestor sits in its own td1 div.
                Assert.Contains("<div class='td1'>" & sName & "</div>", sChart)
            Next
            Assert.Contains("Tom Smith", File.ReadAllText(MyFiles() & "Person Ann Smith b1980 view1.htm"))
            ' The person page lists Tom, Ann's brother, and the family page lists Paul, her
            ' husband.
            Assert.Contains("Paul Baker", File.ReadAllText(aPages.Single(Function(p) p.EndsWith("view2.htm"))))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PersonAndFamilyPagesSayParentsNotKnownAndMarkOnlyHalfSiblings()
        Dim f1 = StartWithFamily()
        Try
            ' Paul, who has no parents, and his children Lucy and Sam by Ann.
            Dim iPaul As Integer = CInt(CallMethod("Module1", "GetPersonRowFromID", "9"))
            CallMethod(f1, "DoubleClickPerson", iPaul, 0)
            OnPrintDialog(f1, Sub(f)
                                  Click(f, "btnPerson")
                                  Click(f, "btnFamily")
                              End Sub)
            Dim sPerson As String = File.ReadAllText(MyFiles() & "Person Paul Baker b1978 view1.htm")
            Assert.Contains("Parents not known", sPerson)
            Assert.Contains("Sam Baker", sPerson)
            ' Lucy and Sam share both parents, so no "(same" mark for a half sibling appears.
            Assert.DoesNotContain("(same", sPerson)
            Assert.Contains("Parents not known", File.ReadAllText(Directory.GetFiles(MyFiles(), "*view2.htm").Single()))

            ' With Sam's mother unknown, Lucy and Sam share only their father.
            CType(Global_("gArrPerson"), String(,))(11, CInt(CallMethod("Module1", "GetPersonRowFromID", "12"))) = ""
            OnPrintDialog(f1, Sub(f) Click(f, "btnPerson"))
            sPerson = File.ReadAllText(MyFiles() & "Person Paul Baker b1978 view1.htm")
            Assert.Contains("Lucy Baker&nbsp; b:2005</div> (same father)", sPerson)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub GeneratedPagesOpenInTheChosenBrowser()
        Dim f1 = StartWithFamily()
        Try
            Dim aButtons() As String = {"btnTVAerialLeft", "btnTVAerialRight", "btnTVAerialPortraitLeft", "btnTVAerialPortraitRight", "btnEggTimerUp", "btnEggTimerDown"}
            OnPrintDialog(f1, Sub(f)
                                  For Each sButton In aButtons
                                      Click(f, sButton)
                                  Next
                              End Sub)
            ' Each browser runs on its own, so the addresses come in any order and may take a while.
            Dim dEnd As Date = Now.AddSeconds(10)
            Do While (Not File.Exists(sOpened) OrElse File.ReadAllLines(sOpened).Length < aButtons.Length) AndAlso Now < dEnd
                Pump(100)
            Loop
            Dim aOpened = File.ReadAllLines(sOpened).Select(Function(s) s.Replace("\", "/")).ToList()
            Assert.Equal(aButtons.Length, aOpened.Count)
            For Each sButton In aButtons
                ' Substring(3) drops "btn", so btnEggTimerUp maps to "Ann Smith
                ' b1980EggTimerUp.htm", with no space before the chart name.
                Dim sFile As String = MyFiles() & "Ann Smith b1980" & sButton.Substring(3) & ".htm"
                Assert.Contains("George Smith", File.ReadAllText(sFile))
                Assert.Contains("file:///" & sFile, aOpened)
            Next
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub LargePageShowsAncestorsAndDescendants()
        Dim f1 = StartWithFamily()
        Try
            OnPrintDialog(f1, Sub(f) Click(f, "btnLargePage"))
            Dim sPage As String = File.ReadAllText(MyFiles() & "Ann Smith b1980.htm")
            ' The page must hold Ann's ancestors, Ann, her husband, her daughter Lucy and Lucy's
            ' son Ben, but not her brother Tom. Ben, two generations down, brings in the
            ' Grandchildren heading.
            For Each sName In Ancestors.Concat({"Ann Smith", "Paul Baker", "Lucy Baker", "Ben Baker"})
                Assert.Contains(sName, sPage)
            Next
            Assert.DoesNotContain("Tom Smith", sPage)
            Assert.Contains("Grandchildren", sPage)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub FamilyListIsWrittenFromTheFamily()
        Dim f1 = StartWithFamily()
        Try
            OnPrintDialog(f1, Sub(f) Click(f, "btnFamilyList"))
            ' Blank lines are dropped. Twelve lines remain: a heading and the eleven people other
            ' than Paul.
            Dim aLines() As String = File.ReadAllLines(MyFiles() & "list.csv").Where(Function(l) l <> "").ToArray()
            ' The heading and everyone but Paul, who is only married into the family.
            Assert.Equal(People.Length, aLines.Length)
            ' The third field is the generation relative to Ann: -2 for her grandfather George and
            ' 2 for her grandson Ben.
            Assert.Contains("""4"",""0"",""-2"",""M"",""George Smith"",""Grandfather"",""Smith"",""George"",", aLines)
            Assert.Contains("""11"",""0"",""2"",""M"",""Ben Baker"",""Grandson"",""Baker"",""Ben"",", aLines)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PrintSettingsAreSavedAndReadOnTheNextOpen()
        Dim f1 = StartWithFamily()
        Try
            OnPrintDialog(f1, Sub(f)
                                  ' btnSaveSettings writes the choices to printsettings.cnf. The
                                  ' second opening must show them again.
                                  CType(Member(f, "ComboBoxGenBefore"), ComboBox).Text = "4"
                                  CType(Member(f, "CheckBoxShowDates"), CheckBox).Checked = True
                                  Click(f, "btnSaveSettings")
                              End Sub)
            Assert.Contains("ComboBoxGenBefore=4", File.ReadAllText(CStr(Global_("gsFilePath")).Replace("\", "/") & "printsettings.cnf"))
            Dim sGenBefore As String = ""
            Dim bDates As Boolean
            Dim exSize As Exception = Nothing
            OnPrintDialog(f1, Sub(f)
                                  sGenBefore = CType(Member(f, "ComboBoxGenBefore"), ComboBox).Text
                                  bDates = CType(Member(f, "CheckBoxShowDates"), CheckBox).Checked
                                  ' Record.Exception captures anything thrown when the size box is
                                  ' cleared, so an exception fails the assertion below instead of
                                  ' ending the handler.
                                  exSize = Record.Exception(Sub() CType(Member(f, "ComboBoxIDClusterSize"), ComboBox).Text = "")
                              End Sub)
            Assert.Equal("4", sGenBefore)
            Assert.True(bDates)
            ' An empty size box leaves the ID cluster label's font as it was.
            Assert.Null(exSize)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub GoProShowsTheDonateFormWithoutChangingTheLicence()
        Dim f1 = StartWithFamily()
        Try
            Dim bLicensed As Boolean = CBool(Global_("gbLicensed"))
            ' btnGoPro_Click is called by reflection with the dialog as its sender. frmBuy must
            ' open while gbLicensed keeps its earlier value.
            OnPrintDialog(f1, Sub(f) CallMethod(f, "btnGoPro_Click", f, EventArgs.Empty))
            Assert.NotNull(Application.OpenForms("frmBuy"))
            Assert.Equal(bLicensed, CBool(Global_("gbLicensed")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutBrowserCnfTheDialogOpensWithItsSettingsAndStillWritesThePage()
        ' Without browser.cnf no script is written and sOpened is not set again.
        Dim f1 = StartWithFamily(False)
        Try
            Dim sWidth As String = ""
            ' fBrowser is closed as soon as it opens, so no browser is chosen.
            OnForm("fBrowser", Sub(f) f.Close())
            OnPrintDialog(f1, Sub(f)
                                  sWidth = CType(Member(f, "TextBoxWidth"), TextBox).Text
                                  Click(f, "btn8L")
                              End Sub)
            ' The width box still holds 210. The program asks for a preferred browser instead of
            ' reporting a missing default, and the grid8_left page is written all the same.
            Assert.Equal("210", sWidth)
            Assert.DoesNotContain(Messages, Function(m) m.Contains("default browser is not available"))
            Assert.Contains(Messages, Function(m) m.StartsWith("You need to select a preferred browser"))
            Assert.True(File.Exists(MyFiles() & "Ann Smith b1980 grid8_left.htm"))
        Finally
            CloseAll()
        End Try
    End Sub

End Class
