Imports System.Linq

''' <summary>
''' The Sources tab and the pictures: Add Source (file, web address, default picture), save, cancel,
''' remove and reorder of source links, See File, See Others Linked, and the pictures and source files
''' window (frmOpenFile).
''' </summary>
Public Class SourceTests

    ''' <summary>
    ''' Sample_Data with Ann Smith id1 and Bob Smith id2, the given sources (ID, path, text) and links
    ''' (person ID, source ID, comment), a small picture links\a.jpg and one outside the family,
    ''' started with Ann in the person view and the Sources tab shown.
    ''' </summary>
    Private Function StartWithFamily(Optional ByVal sSources As String = "", Optional ByVal sLinks As String = "") As OBNEDOR.Form1
        ' sData is kept in a field so that OutsidePicture can put b.jpg in the data folder root,
        ' outside families/Sample_Data.
        sData = NewDataFolder().Replace("\", "/")
        Dim sFamily As String = sData & "families/Sample_Data/"
        Directory.CreateDirectory(sFamily & "links")
        ' people.xml is written with LF line ends, and Person builds each record with every other
        ' field empty.
        File.WriteAllText(sFamily & "people.xml", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & "<people>" & vbLf &
            Person(1, "Ann") & Person(2, "Bob") & "</people>" & vbLf)
        ' With the default empty strings, both files hold only their root element, so Ann starts
        ' with no sources.
        File.WriteAllText(sFamily & "sources.xml", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & "<sources>" & vbLf & sSources & "</sources>" & vbLf)
        File.WriteAllText(sFamily & "linkpeoplesources.xml", "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>" & vbLf & "<links>" & vbLf & sLinks & "</links>" & vbLf)
        ' One 4x4 bitmap is saved twice as JPEG: links/a.jpg inside the family and b.jpg outside
        ' it.
        Using bmp As New System.Drawing.Bitmap(4, 4)
            bmp.Save(sFamily & "links/a.jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
            bmp.Save(OutsidePicture(), System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        ' False keeps the data folder just made, because True would call NewDataFolder, move
        ' XDG_CONFIG_HOME, and lose the family written above.
        Dim f1 = StartForm1(False)
        ' This opens person 1, Ann, in the person view, with 0 passed as the second argument.
        CallMethod(f1, "DoubleClickPerson", 1, 0)
        ' The Sources tab is found as the parent of btnAddSource, so the test needs no tab name or
        ' index.
        CType(Member(f1, "TabControl1"), TabControl).SelectedTab = CType(Member(f1, "btnAddSource"), Button).Parent
        Pump(100)
        Return f1
    End Function

    Private sData As String

    Private Function OutsidePicture() As String
        ' sData ends with a slash, so this path is b.jpg directly in the data folder.
        Return sData & "b.jpg"
    End Function

    Private Function Person(ByVal iID As Integer, ByVal sGiven As String) As String
        ' Every person has family name Smith, sex U and a UUID of "u" plus the ID, so Person(2,
        ' "Bob") gives ID 2 and UUID u2.
        Return "<person ID=""" & iID & """>" & vbLf & "<FamilyName>Smith</FamilyName>" & vbLf & "<GivenNames>" & sGiven & "</GivenNames>" & vbLf &
            "<Sex>U</Sex><PlaceOfBirth></PlaceOfBirth><DateOfBirth></DateOfBirth><PlaceOfDeath></PlaceOfDeath><DateOfDeath></DateOfDeath>" &
            "<IDofFather></IDofFather><IDofMother></IDofMother><Notes></Notes><UUID>u" & iID & "</UUID><LastModified></LastModified>" &
            "<DisplayOptions><LevelOfHide></LevelOfHide><BriefNote></BriefNote><PrivateNotes></PrivateNotes></DisplayOptions><CustomFields></CustomFields>" & vbLf &
            "</person>" & vbLf
    End Function

    Private Function Source(ByVal iID As Integer, ByVal sPath As String, ByVal sText As String) As String
        ' The fixed LastModified stamp lets a test check that a save leaves another record's stamp
        ' unchanged.
        Return "<source ID=""" & iID & """>" & vbLf & "<SourcePath>" & sPath & "</SourcePath>" & vbLf & "<Text>" & sText & "</Text>" & vbLf &
            "<LastModified>2020-01-01 00:00:00 by: x</LastModified>" & vbLf & "</source>" & vbLf
    End Function

    Private Function Link(ByVal iPerson As Integer, ByVal iSource As Integer, ByVal sComment As String, Optional ByVal sBy As String = "x") As String
        ' sBy fills the "by:" part of the stamp, so links stay tellable apart after a reorder.
        Return "<link>" & vbLf & "<PersonID>" & iPerson & "</PersonID>" & vbLf & "<SourceID>" & iSource & "</SourceID>" & vbLf &
            "<Comment>" & sComment & "</Comment>" & vbLf & "<LastModified>2020-01-01 00:00:00 by: " & sBy & "</LastModified>" & vbLf & "</link>" & vbLf
    End Function

    Private Function FamilyFile(ByVal sName As String) As String
        ' gsFamilyPath is read at call time, so this follows the family the program has open, with
        ' backslashes made slashes.
        Return File.ReadAllText(CStr(Global_("gsFamilyPath")).Replace("\", "/") & sName)
    End Function

    Private Function SourceGrid(ByVal f1 As OBNEDOR.Form1) As DataGridView
        ' In the tests below, Cells(1) of this grid holds the source path.
        Return CType(Member(f1, "DataGridViewSource"), DataGridView)
    End Function

    <Fact>
    Public Sub AddSourceCopiesAFileIntoLinksAndLinksItToThePerson()
        Dim f1 = StartWithFamily()
        Try
            ' The handlers answer the add dialog and the three-button dialog with Button1, then
            ' ChooseFile picks the outside picture in the Open dialog that follows.
            OnForm("fAddSourceDialog", Sub(f) Click(f, "Button1"))
            OnForm("fDialogue3Buttons", Sub(f) Click(f, "Button1"))
            ChooseFile(OutsidePicture())
            Click(f1, "btnAddSource")
            Pump(200)
            ' Yes is queued before the save, so the message box that comes next is answered Yes.
            Answer("Yes")
            Click(Application.OpenForms("fAddSource"), "btnSave")
            Pump(200)
            ' The picture is copied into links and stored by a path relative to the family folder.
            Assert.Contains("<SourcePath>links\b.jpg</SourcePath>", FamilyFile("sources.xml"))
            ' CRLF is turned into LF so that the match holds whichever line end the file has.
            Assert.Contains("<PersonID>1</PersonID>" & vbLf & "<SourceID>1</SourceID>", FamilyFile("linkpeoplesources.xml").Replace(vbCrLf, vbLf))
            Assert.True(File.Exists(CStr(Global_("gsFamilyPath")).Replace("\", "/") & "links/b.jpg"))
            Assert.Equal("links\b.jpg", CStr(SourceGrid(f1).Rows(0).Cells(1).Value))
        Finally
            CloseAll()
        End Try
    End Sub

    ''' <summary>
    ''' Sources tab > Add > File or URL > URL with https://example.org/census, then this button of
    ''' the fAddSource window that opens.
    ''' </summary>
    Private Sub AddWebAddressThen(ByVal f1 As OBNEDOR.Form1, ByVal sButton As String)
        ' Button1 picks the add dialog's first choice, then the address is typed in TextBox2 and
        ' Button2 is clicked, so no Open dialog is involved.
        OnForm("fAddSourceDialog", Sub(f) Click(f, "Button1"))
        OnForm("fDialogue3Buttons", Sub(f)
                                        CType(Member(f, "TextBox2"), TextBox).Text = "https://example.org/census"
                                        Click(f, "Button2")
                                    End Sub)
        Click(f1, "btnAddSource")
        Pump(200)
        ' fAddSource is opened by the program, so it is reached by name through OpenForms.
        Click(Application.OpenForms("fAddSource"), sButton)
        Pump(200)
    End Sub

    <Fact>
    Public Sub AddSourceLinksAWebAddress()
        Dim f1 = StartWithFamily()
        Try
            AddWebAddressThen(f1, "btnSave")
            Assert.Contains("<SourcePath>https://example.org/census</SourcePath>", FamilyFile("sources.xml"))
            Assert.Equal("https://example.org/census", CStr(SourceGrid(f1).Rows(0).Cells(1).Value))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CancelAfterAddLeavesTheSourcesAsTheyWere()
        ' One source and one link already exist, so the snapshots taken below are not empty.
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter"), Link(1, 1, "first"))
        Try
            Dim sSources As String = FamilyFile("sources.xml")
            Dim sLinks As String = FamilyFile("linkpeoplesources.xml")
            AddWebAddressThen(f1, "btnCancel")
            ' Cancel must leave both files exactly as they were, text for text.
            Assert.Equal(sSources, FamilyFile("sources.xml"))
            Assert.Equal(sLinks, FamilyFile("linkpeoplesources.xml"))
            ' Opening Ann again reloads the grid from the files, which still hold only the one
            ' link.
            CallMethod(f1, "DoubleClickPerson", 1, 0)
            Assert.Equal(1, SourceGrid(f1).RowCount)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub DefaultPictureIsShownAndRemoved()
        Dim f1 = StartWithFamily()
        Try
            ChooseFile(OutsidePicture())
            ' OnDoubleClick is Protected, so it is invoked by reflection to double-click the "no
            ' picture" label; ChooseFile answers the Open dialog that this brings.
            CType(Member(f1, "lblNoPicture"), Label).GetType().GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Member(f1, "lblNoPicture"), New Object() {EventArgs.Empty})
            Pump(200)
            ' Save As ID names the copy after the person, giving links/Ann Smith id1.jpg.
            Click(Application.OpenForms("fAddSource"), "btnSaveAsID")
            Pump(200)
            Dim sPicture As String = CStr(Global_("gsFamilyPath")).Replace("\", "/") & "links/Ann Smith id1.jpg"
            Assert.True(File.Exists(sPicture))
            Dim pb = CType(Member(f1, "PictureBox1"), PictureBox)
            Assert.NotNull(pb.Image)
            ' OK answers the confirm box shown by the remove menu item.
            Answer("OK")
            Click(f1, "ToolStripMenuItem3")
            Assert.Null(pb.Image)
            Assert.False(File.Exists(sPicture))
            ' The picture is not deleted: it is renamed with a second .jpg added.
            Assert.True(File.Exists(sPicture & ".jpg"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub SaveAndCancelChangesOfASourceLink()
        ' Bob's link comes first in the file, so the test can check that saving Ann's changes
        ' leaves Bob's comment and stamp as they were.
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter") & Source(2, "https://example.org/x", "a page"),
                                 Link(2, 2, "Bob's page") & Link(1, 1, "Ann's letter"))
        Try
            Dim tbCaption = CType(Member(f1, "TextBoxSourceCaption"), TextBox)
            Dim tbLink = CType(Member(f1, "TextBoxLinkPersonSource"), TextBox)
            ' Ann's one linked source fills the caption box as the view opens.
            Assert.Equal("a letter", tbCaption.Text)
            ' Focus is moved as a user's would, so that focus events fire around each edit.
            tbCaption.Focus()
            tbCaption.Text = "a letter home"
            CType(Member(f1, "btnUndoSource"), Button).Focus()
            Click(f1, "btnUndoSource")
            Assert.Equal("a letter", tbCaption.Text)
            ' Undo puts the caption back and clears gbSourceChanged.
            Assert.False(CBool(Global_("gbSourceChanged")))
            ' The link box is enabled by hand before typing in it.
            tbLink.Enabled = True
            tbLink.Focus()
            tbLink.Text = "Ann wrote it"
            tbCaption.Focus()
            tbCaption.Text = "a letter home"
            CType(Member(f1, "btnSaveSource"), Button).Focus()
            Click(f1, "btnSaveSource")
            Assert.Contains("<Text>a letter home</Text>", FamilyFile("sources.xml"))
            Dim sLinks As String = FamilyFile("linkpeoplesources.xml").Replace(vbCrLf, vbLf)
            Assert.Contains("<Comment>Ann wrote it</Comment>", sLinks)
            ' Bob's comment is still followed directly by its original stamp.
            Assert.Contains("<Comment>Bob's page</Comment>" & vbLf & "<LastModified>2020-01-01 00:00:00 by: x</LastModified>", sLinks)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub RemoveUnlinksTheSource()
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter"), Link(1, 1, "Ann's letter"))
        Try
            Assert.Equal(1, SourceGrid(f1).RowCount)
            ' Button1 confirms the removal in the three-button dialog.
            OnForm("fDialogue3Buttons", Sub(f) Click(f, "Button1"))
            Click(f1, "btnDeleteSource")
            ' The source is gone from sources.xml, not only its link.
            Assert.DoesNotContain("links\a.jpg", FamilyFile("sources.xml"))
            Assert.DoesNotContain("<PersonID>1</PersonID>", FamilyFile("linkpeoplesources.xml"))
            Assert.Equal(0, SourceGrid(f1).RowCount)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub MoveDownAndUpReordersTheLinks()
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter") & Source(2, "https://example.org/x", "a page"),
                                 Link(1, 1, "first", "Ann") & Link(1, 2, "second", "Bob"))
        Try
            ' ToolStripMenuItem5 moves the first link down, so "second" now comes before "first"
            ' in the file.
            Click(f1, "ToolStripMenuItem5")
            Dim sLinks As String = FamilyFile("linkpeoplesources.xml")
            Assert.True(sLinks.IndexOf("second") < sLinks.IndexOf("first"))
            ' Each link keeps its own stamp.
            Assert.True(sLinks.IndexOf("by: Bob") < sLinks.IndexOf("first"))
            ' The grid follows the new order, and row 0 now shows source 2's address.
            Assert.Equal("https://example.org/x", CStr(SourceGrid(f1).Rows(0).Cells(1).Value))
            ' ToolStripMenuItem4 moves the link back up, restoring the first order.
            Click(f1, "ToolStripMenuItem4")
            sLinks = FamilyFile("linkpeoplesources.xml")
            Assert.True(sLinks.IndexOf("first") < sLinks.IndexOf("second"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub SeeOthersLinkedListsEveryoneLinkedToTheSource()
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter"), Link(1, 1, "Ann's") & Link(2, 1, "Bob's"))
        Try
            Dim btn = CType(Member(f1, "btnSeeOthersLinkedToSource"), Button)
            ' Ann and Bob are both linked to source 1, which gives the count of 2 in the caption.
            Assert.Equal("See all 2 linked", btn.Text)
            Click(f1, "btnSeeOthersLinkedToSource")
            Pump(100)
            Dim grid = CType(Member(Application.OpenForms("fclsChildFind"), "DataGridViewFound"), DataGridView)
            ' The grid's empty new row is left out of the count.
            Assert.Equal(2, grid.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub SeeFileIsOfferedForTheFileOfTheRow()
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter"), Link(1, 1, "Ann's letter"))
        Try
            Dim btn = CType(Member(f1, "btnSeeFile"), Button)
            Assert.True(btn.Visible)
            ' The Tag holds the full path, gsFamilyPath followed by the stored relative path.
            Assert.Equal(CStr(Global_("gsFamilyPath")) & "links\a.jpg", CStr(btn.Tag))
            Assert.NotNull(CType(Member(f1, "PictureBoxSource"), PictureBox).Image)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub SeePicturesListsAndShowsTheLinksFiles()
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter"), Link(1, 1, "Ann's letter"))
        Try
            Click(f1, "ToolStripMenuItemSeePictureFiles")
            Pump(200)
            Dim fo = Application.OpenForms("frmOpenFile")
            Dim lb = CType(Member(fo, "ListBox1"), ListBox)
            ' links holds only a.jpg, so the list has one item.
            Assert.Equal(1, lb.Items.Count)
            Assert.NotNull(CType(Member(fo, "PictureBox1"), PictureBox).Image)
            ' A file filter that matches nothing empties the list; the picture is still there to double-click.
            CType(Member(fo, "TextBoxSourceFind"), TextBox).Text = "zzz"
            Click(fo, "btnSourceFileFind")
            Assert.Equal(0, lb.Items.Count)
            ' The double-click handler is called directly with the window as sender, after the
            ' list has been emptied.
            CallMethod(fo, "PictureBox1_DoubleClick", fo, EventArgs.Empty)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub FindInASourceListsTheSourcesWhoseNotesMatch()
        Dim f1 = StartWithFamily(Source(1, "links\a.jpg", "a letter") & Source(2, "https://example.org/x", "a page"),
                                 Link(1, 1, "Ann's letter") & Link(1, 2, "Ann's page"))
        Try
            CType(Member(f1, "TextBoxFindSource"), TextBox).Text = "letter"
            Click(f1, "btnFindSource")
            Pump(200)
            Dim fo = Application.OpenForms("frmOpenFile")
            Dim lb = CType(Member(fo, "ListBox1"), ListBox)
            ' Only source 1's text, "a letter", contains "letter", so only its path is listed.
            Assert.Equal(New String() {"links\a.jpg"}, lb.Items.Cast(Of String).ToArray())
            Assert.NotNull(CType(Member(fo, "PictureBox1"), PictureBox).Image)
            ' The match is shown with both its picture and its text.
            Assert.Equal("a letter", CType(Member(fo, "TextBox1"), TextBox).Text)
        Finally
            CloseAll()
        End Try
    End Sub

End Class
