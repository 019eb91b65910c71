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
        Dim sFamily As String = NewDataFolder().Replace("\", "/") & "families/Sample_Data/"
        Directory.CreateDirectory(sFamily)
        File.WriteAllText(sFamily & "people.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><people>" & sPeople & "</people>")
        File.WriteAllText(sFamily & "marriages.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><marriages>" & sMarriages & "</marriages>")
        File.WriteAllText(sFamily & "associations.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><associations>" & sAssociations & "</associations>")
        Dim f1 = StartForm1(False)
        CallMethod(f1, "DoubleClickPerson", 1, 0)
        Return f1
    End Function

    ''' <summary>The family's XML file, loaded.</summary>
    Private Shared Function FamilyXml(ByVal sFile As String) As XmlDocument
        Dim doc As New XmlDocument()
        doc.Load(CStr(Global_("gsFamilyPath")).Replace("\", "/") & sFile)
        Return doc
    End Function

    Private Shared Sub SetText(ByVal f As Form, ByVal sControl As String, ByVal sText As String)
        CType(Member(f, sControl), Control).Text = sText
    End Sub

    <Fact>
    Public Sub AddSpouseSavesANewPartnerAndTheMarriage()
        Dim f1 = StartWithFamily(PersonXml("1", "Smith", "John", "M"))
        Try
            Dim sFocalDOD As String = ""
            OnForm("fclsChildAddMarriage", Sub(f)
                                               sFocalDOD = CType(Member(f, "TextBoxFocalDOD"), TextBox).Text
                                               CType(Member(f, "CheckBox1"), CheckBox).Checked = True
                                               SetText(f, "TextBoxForename", "Mary")
                                               SetText(f, "TextBoxSurname", "Jones")
                                               SetText(f, "TextBoxMarriageStart", "1925")
                                               Click(f, "btnSave")
                                           End Sub)
            Click(f1, "btnSpouse")
            Dim mary = FamilyXml("people.xml").SelectSingleNode("//person[@ID='2']")
            Assert.Equal("Mary", mary.SelectSingleNode("GivenNames").InnerText)
            Assert.Equal("F", mary.SelectSingleNode("Sex").InnerText)
            Dim marriage = FamilyXml("marriages.xml").SelectSingleNode("//marriage")
            Assert.Equal("1", marriage.SelectSingleNode("MaleID").InnerText)
            Assert.Equal("2", marriage.SelectSingleNode("FemaleID").InnerText)
            Assert.Equal("1925", marriage.SelectSingleNode("DateOfMarriage").InnerText)
            Assert.Equal("1970", sFocalDOD) 'the focal person's date of death, not the place
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub AddAssociateLinksAnExistingPersonAndAnEditKeepsNotesAndStampApart()
        Dim f1 = StartWithFamily(PersonXml("1", "Smith", "John", "M") & PersonXml("2", "Brown", "Ann", "F"))
        Try
            OnForm("fclsChildAddOther", Sub(f)
                                            Dim cbo = CType(Member(f, "ComboBoxOtherID"), ComboBox)
                                            cbo.SelectedIndex = cbo.FindString("Brown")
                                            SetText(f, "TextBoxLeftNotes", "Neighbour")
                                            Click(f, "btnSave")
                                        End Sub)
            Click(f1, "btnOther")
            Dim assoc = FamilyXml("associations.xml").SelectSingleNode("//association")
            Assert.Equal("1", assoc.SelectSingleNode("LeftID").InnerText)
            Assert.Equal("2", assoc.SelectSingleNode("RightID").InnerText)
            Assert.Equal("Neighbour", assoc.SelectSingleNode("Notes").InnerText)
            ' Read back and edited in fclsChildOther: LastModified stays the stamp, not the right-hand notes.
            CallMethod("Module1", "ReadOtherXML")
            OnForm("fclsChildOther", Sub(f)
                                         SetText(f, "TextBoxOtherLeftNotes", "Neighbour and friend")
                                         SetText(f, "TextBoxOtherRightNotes", "right-hand note")
                                         Click(f, "btnSave")
                                     End Sub)
            CallMethod(f1, "SeeOther", 1)
            assoc = FamilyXml("associations.xml").SelectSingleNode("//association")
            Assert.Equal("Neighbour and friend", assoc.SelectSingleNode("Notes").InnerText)
            Assert.Contains(" by: ", assoc.SelectSingleNode("LastModified").InnerText)
        Finally
            CloseAll()
        End Try
    End Sub

End Class
