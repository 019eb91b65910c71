Imports System.Linq
Imports System.Xml

''' <summary>
''' Adding relatives from the Action panel and seeing or changing marriages and associations from
''' the Family tab, each on a small family written to Sample_Data before the program starts.
''' </summary>
Public Class FamilyEditTests

    ''' <summary>A person element as people.xml holds it.</summary>
    Private Shared Function PersonXml(ByVal sID As String, ByVal sFamily As String, ByVal sGiven As String, ByVal sSex As String,
                                      Optional ByVal sFather As String = "", Optional ByVal sMother As String = "") As String
        Return "<person ID=""" & sID & """><FamilyName>" & sFamily & "</FamilyName><GivenNames>" & sGiven & "</GivenNames><Sex>" & sSex &
            "</Sex><PlaceOfBirth /><DateOfBirth>1900</DateOfBirth><PlaceOfDeath>Leeds</PlaceOfDeath><DateOfDeath>1970</DateOfDeath><IDofFather>" & sFather &
            "</IDofFather><IDofMother>" & sMother & "</IDofMother><Notes /><UUID /><LastModified /><DisplayOptions><LevelOfHide>Show</LevelOfHide>" &
            "<BriefNote /><PrivateNotes /></DisplayOptions><CustomFields /></person>"
    End Function

    ''' <summary>
    ''' Starts the program on a Sample_Data family holding these people (and marriages and
    ''' associations, as XML elements), showing the first person.
    ''' </summary>
    Private Shared Function StartWithFamily(ByVal sPeople As String, Optional ByVal sMarriages As String = "", Optional ByVal sAssociations As String = "") As OBNEDOR.Form1
        ' The family is written into a fresh data folder under families/Sample_Data/ before the
        ' program starts, so the program loads it at startup. Backslashes become forward slashes,
        ' and the trailing slash lets file names be appended directly.
        Dim sFamily As String = NewDataFolder().Replace("\", "/") & "families/Sample_Data/"
        Directory.CreateDirectory(sFamily)
        ' Each file is wrapped in its root element even when no elements are passed, so an empty
        ' marriages or associations list is still a well-formed document.
        File.WriteAllText(sFamily & "people.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><people>" & sPeople & "</people>")
        File.WriteAllText(sFamily & "marriages.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><marriages>" & sMarriages & "</marriages>")
        File.WriteAllText(sFamily & "associations.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><associations>" & sAssociations & "</associations>")
        Dim f1 = StartForm1(False)
        ' The first argument is the person's ID, as the later call with 2 shows Mary's screen;
        ' here it makes John (ID 1) the focal person.
        CallMethod(f1, "DoubleClickPerson", 1, 0)
        Return f1
    End Function

    ''' <summary>The family's XML file, loaded.</summary>
    Private Shared Function FamilyXml(ByVal sFile As String) As XmlDocument
        ' The file is read afresh on each call from the program's own gsFamilyPath, so assertions
        ' see what the program last saved to disk, not an earlier copy.
        Dim doc As New XmlDocument()
        doc.Load(CStr(Global_("gsFamilyPath")).Replace("\", "/") & sFile)
        Return doc
    End Function

    Private Shared Sub SetText(ByVal f As Form, ByVal sControl As String, ByVal sText As String)
        ' Casting to Control lets the same helper fill text boxes and combo boxes alike.
        CType(Member(f, sControl), Control).Text = sText
    End Sub

    <Fact>
    Public Sub AddSpouseSavesANewPartnerAndTheMarriage()
        ' John is the only person, so the next ID handed out is 2. PersonXml gives him death date
        ' 1970 and death place Leeds, which the check on sFocalDOD relies on.
        Dim f1 = StartWithFamily(PersonXml("1", "Smith", "John", "M"))
        Try
            ' The dialog's field is read inside the handler while it is open, and asserted only
            ' after the click returns.
            Dim sFocalDOD As String = ""
            ' The handler is registered before the click that opens the dialog, so it is in place
            ' when the dialog appears.
            OnForm("fclsChildAddMarriage", Sub(f)
                                               sFocalDOD = CType(Member(f, "TextBoxFocalDOD"), TextBox).Text
                                               ' Ticking CheckBox1 makes the typed name a new
                                               ' person, as the second half of the test shows when
                                               ' it overrides an already picked spouse.
                                               CType(Member(f, "CheckBox1"), CheckBox).Checked = True
                                               SetText(f, "TextBoxForename", "Mary")
                                               SetText(f, "TextBoxSurname", "Jones")
                                               SetText(f, "TextBoxMarriageStart", "1925")
                                               Click(f, "btnSave")
                                           End Sub)
            Click(f1, "btnSpouse")
            ' Mary is not given a sex in the dialog, yet she is saved as F, opposite to John's M.
            Dim mary = FamilyXml("people.xml").SelectSingleNode("//person[@ID='2']")
            Assert.Equal("Mary", mary.SelectSingleNode("GivenNames").InnerText)
            Assert.Equal("F", mary.SelectSingleNode("Sex").InnerText)
            Dim marriage = FamilyXml("marriages.xml").SelectSingleNode("//marriage")
            ' MaleID and FemaleID follow the partners' sexes: John (1) is male and the new partner
            ' (2) is female.
            Assert.Equal("1", marriage.SelectSingleNode("MaleID").InnerText)
            Assert.Equal("2", marriage.SelectSingleNode("FemaleID").InnerText)
            Assert.Equal("1925", marriage.SelectSingleNode("DateOfMarriage").InnerText)
            Assert.Equal("1970", sFocalDOD) 'the focal person's date of death, not the place

            ' From Mary's screen, John picked first, then a new partner chosen instead: Bill is the husband.
            CallMethod(f1, "DoubleClickPerson", 2, 0)
            OnForm("fclsChildAddMarriage", Sub(f)
                                               Dim cbo = CType(Member(f, "ComboBoxSpouseID"), ComboBox)
                                               ' FindString returns the first item starting with
                                               ' "Smith", which selects John before the new-partner
                                               ' box is ticked.
                                               cbo.SelectedIndex = cbo.FindString("Smith")
                                               CType(Member(f, "CheckBox1"), CheckBox).Checked = True
                                               SetText(f, "TextBoxForename", "Bill")
                                               SetText(f, "TextBoxSurname", "Green")
                                               Click(f, "btnSave")
                                           End Sub)
            Click(f1, "btnSpouse")
            ' The second marriage is "3,2". Bill takes ID 3 and is the male partner with Mary (2);
            ' the picked John is not used.
            Assert.Equal("3,2", Couple(FamilyXml("marriages.xml").SelectNodes("//marriage")(1)))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub AddAssociateLinksAnExistingPersonAndAnEditKeepsNotesAndStampApart()
        ' John (1) is the focal person and Ann (2) is the one to be linked.
        Dim f1 = StartWithFamily(PersonXml("1", "Smith", "John", "M") & PersonXml("2", "Brown", "Ann", "F"))
        Try
            OnForm("fclsChildAddOther", Sub(f)
                                            Dim cbo = CType(Member(f, "ComboBoxOtherID"), ComboBox)
                                            ' Ann is picked from the list by the start of her
                                            ' family name.
                                            cbo.SelectedIndex = cbo.FindString("Brown")
                                            SetText(f, "TextBoxLeftNotes", "Neighbour")
                                            Click(f, "btnSave")
                                        End Sub)
            Click(f1, "btnOther")
            ' LeftID is the focal person and RightID the one picked in the dialog.
            Dim assoc = FamilyXml("associations.xml").SelectSingleNode("//association")
            Assert.Equal("1", assoc.SelectSingleNode("LeftID").InnerText)
            Assert.Equal("2", assoc.SelectSingleNode("RightID").InnerText)
            Assert.Equal("Neighbour", assoc.SelectSingleNode("Notes").InnerText)
            ' Read back and edited in fclsChildOther: LastModified stays the stamp, not the right-hand notes.
            CallMethod("Module1", "ReadOtherXML")
            Dim bSaveOffered As Boolean
            ' Typing in the right-hand notes first lets the test read whether that edit alone
            ' enables btnSave, before the left-hand notes are changed and saved.
            OnForm("fclsChildOther", Sub(f)
                                         SetText(f, "TextBoxOtherRightNotes", "right-hand note")
                                         bSaveOffered = CType(Member(f, "btnSave"), Button).Enabled
                                         SetText(f, "TextBoxOtherLeftNotes", "Neighbour and friend")
                                         Click(f, "btnSave")
                                     End Sub)
            ' SeeOther with 1 opens the fclsChildOther dialog the handler above waits for.
            CallMethod(f1, "SeeOther", 1)
            Assert.True(bSaveOffered)
            assoc = FamilyXml("associations.xml").SelectSingleNode("//association")
            Assert.Equal("Neighbour and friend", assoc.SelectSingleNode("Notes").InnerText)
            ' LastModified must hold a stamp containing " by: ", not the "right-hand note" text
            ' typed into the dialog.
            Assert.Contains(" by: ", assoc.SelectSingleNode("LastModified").InnerText)
        Finally
            CloseAll()
        End Try
    End Sub

    ''' <summary>
    ''' Clicks an Action button whose dialog is fclsChildAddPerson and saves a person of this sex
    ''' and given name (and family name, if given) in it; returns the dialog's no-parent notice if it showed.
    ''' </summary>
    Private Shared Function AddPerson(ByVal f1 As OBNEDOR.Form1, ByVal sButton As String, ByVal sSex As String, ByVal sGiven As String,
                                      Optional ByVal sSurname As String = "") As String
        ' sNotice stays Nothing unless lblNoParent is visible, so a caller can tell a notice that
        ' was not shown from one with empty text.
        Dim sNotice As String = Nothing
        OnForm("fclsChildAddPerson", Sub(f)
                                         Dim lbl = CType(Member(f, "lblNoParent"), Label)
                                         If lbl.Visible Then sNotice = lbl.Text
                                         CType(Member(f, "ComboBoxSex"), ComboBox).Text = sSex
                                         SetText(f, "TextBoxForename", sGiven)
                                         ' Without a surname the dialog keeps whatever family name
                                         ' it fills in itself.
                                         If sSurname <> "" Then SetText(f, "TextBoxSurname", sSurname)
                                         Click(f, "btnSave")
                                     End Sub)
        Click(f1, sButton)
        Return sNotice
    End Function

    ''' <summary>The person's father and mother IDs in people.xml, as "father,mother".</summary>
    Private Shared Function ParentsOf(ByVal sGiven As String) As String
        ' The person is found by given name through a string-built XPath, so the name must be
        ' unique among the people and contain no apostrophe. A name that matches no one leaves p
        ' Nothing, and the next line throws.
        Dim p = FamilyXml("people.xml").SelectSingleNode("//person[GivenNames='" & sGiven & "']")
        ' A person with neither parent gives ",".
        Return p.SelectSingleNode("IDofFather").InnerText & "," & p.SelectSingleNode("IDofMother").InnerText
    End Function

    Private Shared Function Couple(ByVal marriage As XmlNode) As String
        Return marriage.SelectSingleNode("MaleID").InnerText & "," & marriage.SelectSingleNode("FemaleID").InnerText
    End Function

    <Fact>
    Public Sub AddSiblingWithNoParentInventsUnknownParentsAndAddChildTakesTheSpouseAsOtherParent()
        ' John has no parents, so adding a sibling leaves the program without parents to share.
        Dim f1 = StartWithFamily(PersonXml("1", "Smith", "John", "M"))
        Try
            ' Message boxes get their first button: OK to the unknown-parents notice.
            Dim sNotice = AddPerson(f1, "btnSibling", "F", "Jane")
            Assert.False(String.IsNullOrEmpty(sNotice)) 'the no-parent notice is not blank
            ' Jane takes ID 2, so the invented father and mother become 3 and 4. Both Jane and
            ' John point to them, and they are married to each other.
            Assert.Equal("3,4", ParentsOf("Jane"))
            Assert.Equal("3,4", ParentsOf("John"))
            ' Only the start of the invented father's given name is checked.
            Assert.StartsWith("unknown father of Jane", FamilyXml("people.xml").SelectSingleNode("//person[@ID='3']/GivenNames").InnerText)
            Assert.Equal("3,4", Couple(FamilyXml("marriages.xml").SelectSingleNode("//marriage")))
            ' The unknown father's child is offered his wife as the other parent.
            CallMethod(f1, "DoubleClickPerson", 3, 0)
            AddPerson(f1, "btnChild", "M", "Tom")
            ' Tom gets 3 as father and 4 as mother, the wife from the father's only marriage.
            Assert.Equal("3,4", ParentsOf("Tom"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub AddFatherAndMotherOfferTheParentsMarriageAndAddOtherLinksNoOne()
        Dim f1 = StartWithFamily(PersonXml("1", "Smith", "John", "M"))
        Try
            ' Message boxes get their first button: Yes to the parents' marriage, OK and Yes to
            ' the two warnings of Add Other.
            AddPerson(f1, "btnFather", "M", "Albert")
            AddPerson(f1, "btnMother", "F", "Betty", "Brown") 'Add Mother gives no family name
            ' Albert takes ID 2 and Betty ID 3, and both are set as John's parents.
            Assert.Equal("2,3", ParentsOf("John"))
            Assert.Contains(Messages, Function(m) m.StartsWith("Do you want to show a marriage for the parents of"))
            Assert.Equal("2,3", Couple(FamilyXml("marriages.xml").SelectSingleNode("//marriage")))
            AddPerson(f1, "btnOtherNotRelated", "U", "Otto", "Green")
            ' The person added through btnOtherNotRelated has neither parent set.
            Assert.Equal(",", ParentsOf("Otto"))
            ' Four people and one marriage: John, Albert, Betty and Otto, with only the parents'
            ' marriage, so Add Other adds no marriage.
            Assert.Equal(4, FamilyXml("people.xml").SelectNodes("//person").Count)
            Assert.Equal(1, FamilyXml("marriages.xml").SelectNodes("//marriage").Count)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ChangeSequenceMovesTheSecondMarriageFirst()
        ' John has two marriages in file order: Ann (1925), then Bea (1940).
        Dim f1 = StartWithFamily(PersonXml("1", "Smith", "John", "M") & PersonXml("2", "Brown", "Ann", "F") & PersonXml("3", "Green", "Bea", "F"),
            "<marriage ID=""1""><MaleID>1</MaleID><FemaleID>2</FemaleID><DateOfMarriage>1925</DateOfMarriage><EndOfMarriage /><Notes /><LastModified /></marriage>" &
            "<marriage ID=""2""><MaleID>1</MaleID><FemaleID>3</FemaleID><DateOfMarriage>1940</DateOfMarriage><EndOfMarriage /><Notes /><LastModified /></marriage>")
        Try
            OnForm("fSeeReorderRelationship", Sub(f)
                                                  ' Selecting the second row and moving it up puts
                                                  ' Bea's marriage first. The dialog then closes with
                                                  ' Cancel, yet the assertion shows the new order in
                                                  ' marriages.xml.
                                                  CType(Member(f, "ListBox1"), ListBox).SelectedIndex = 1
                                                  Click(f, "cmdUp")
                                                  f.DialogResult = DialogResult.Cancel
                                              End Sub)
            Click(f1, "btnSeeMarriage")
            ' SelectNodes returns the FemaleID elements in document order, which gives the saved
            ' sequence.
            Dim aFemales = FamilyXml("marriages.xml").SelectNodes("//marriage/FemaleID").Cast(Of XmlNode)().Select(Function(n) n.InnerText).ToArray()
            Assert.Equal({"3", "2"}, aFemales)
            ' Column 2 of the spouse grid's first row shows Bea once the order changes.
            Assert.Equal("Bea Green", CType(Member(f1, "DataGridViewSpouse"), DataGridView).Rows(0).Cells(2).Value)
        Finally
            CloseAll()
        End Try
    End Sub

End Class
