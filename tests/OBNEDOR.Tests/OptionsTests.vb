Imports System.Drawing
Imports System.Linq

''' <summary>
''' Tools > Options: each choice made in its dialog from the menu, then read back by the
''' program's own reader, at a new start where the program reads it only at start.
''' </summary>
Public Class OptionsTests

    ''' <summary>
    ''' Joins a settings file name to gsFilePath after turning its backslashes into forward slashes;
    ''' nothing is inserted between the two, so gsFilePath must already end in a separator.
    ''' </summary>
    Private Shared Function DataFile(ByVal sName As String) As String
        Return CStr(Global_("gsFilePath")).Replace("\", "/") & sName
    End Function

    <Fact>
    Public Sub TopmostIsSavedAndReadAtTheNextStart()
        Dim f1 = StartForm1()
        Try
            ' The fTopmost actions are registered first, because the menu click two lines down is
            ' what opens that dialog; inside it the box is ticked and btnSave stores the choice.
            OnForm("fTopmost", Sub(f)
                                   CType(Member(f, "CheckBoxTopmost"), CheckBox).Checked = True
                                   Click(f, "btnSave")
                               End Sub)
            Click(f1, "TopmostToolStripMenuItem")
            ' Only after CloseAll and a fresh StartForm1 does the saved choice reach gbTopmost, so
            ' the assertion checks what was read back from disk and not the value the dialog set
            ' in memory.
            CloseAll()
            StartForm1(False)
            Assert.True(CBool(Global_("gbTopmost")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub BrowserIsSavedAndReadByThePrintDialog()
        Dim f1 = StartForm1()
        Try
            OnForm("fBrowser", Sub(f)
                                   CType(Member(f, "cboBrowser"), ComboBox).SelectedItem = "Internet Explorer"
                                   Click(f, "btnSave")
                               End Sub)
            Click(f1, "ToolStripMenuItemBrowser")
            ' Assert.Contains over the array of lines needs one line that equals the whole text
            ' Browser=Internet Explorer, not merely contains it.
            Assert.Contains("Browser=Internet Explorer", File.ReadAllLines(DataFile("browser.cnf")))
            ' The print dialog warns against the browser it reads there.
            Dim fe = CType(Activator.CreateInstance(ProgramAssembly.GetType("OBNEDOR.fDialogueExport")), Form)
            ' The form is made by reflection from the program's assembly and opened with Show
            ' rather than ShowDialog, so the test keeps running and can read lblWarnIE once Pump
            ' has let it load.
            fe.Show()
            Pump()
            Assert.True(CType(Member(fe, "lblWarnIE"), Label).Visible)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub StartOptionsAreSavedAndReadAtTheNextStart()
        Dim f1 = StartForm1()
        Try
            OnForm("fStartOptions", Sub(f)
                                        ' The ID is typed as text; after the restart it must come
                                        ' back as the integer 1 in giStartPersonID, and
                                        ' Sample_Data must come back in gsStartFamilyName.
                                        CType(Member(f, "TextBoxStartID"), TextBox).Text = "1"
                                        CType(Member(f, "cboFamily"), ComboBox).SelectedItem = "Sample_Data"
                                        CType(Member(f, "CheckBoxAncestralView"), CheckBox).Checked = True
                                        CType(Member(f, "CheckBoxStartMaximized"), CheckBox).Checked = True
                                        Click(f, "btnSave")
                                    End Sub)
            Click(f1, "StartToolStripMenuItemStart")
            CloseAll()
            StartForm1(False)
            Assert.Equal(1, CInt(Global_("giStartPersonID")))
            Assert.Equal("Sample_Data", CStr(Global_("gsStartFamilyName")))
            ' Ticking the ancestral view makes the new start open fAscendants itself, so OpenForms
            ' can find it by name.
            Assert.NotNull(Application.OpenForms("fAscendants"))
            ' Without a window manager the window cannot report Maximized, so the flag Shown acts on is checked.
            Assert.True(CBool(Global_("gbStartMaximized")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ColourSchemeIsSavedAndShownAtTheNextStart()
        Dim f1 = StartForm1()
        Try
            OnForm("fColorScheme", Sub(f)
                                       CType(Member(f, "cboScheme"), ComboBox).SelectedItem = "03 Blue"
                                       Click(f, "btnSave")
                                   End Sub)
            Click(f1, "ScreenColoursToolStripMenuItem")
            CloseAll()
            f1 = StartForm1(False)
            ' Comparing ToArgb values checks only the colour; Color equality would also compare
            ' how the colour was named.
            Assert.Equal(Color.FromArgb(30, 144, 255).ToArgb(), CType(Member(f1, "ToolStripContainer1"), ToolStripContainer).ContentPanel.BackColor.ToArgb())
            ' No message mentioning colour may appear, so the scheme was read at start without a
            ' complaint.
            Assert.DoesNotContain(Messages, Function(m) m.Contains("colour"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub AColourSchemeOfFewerThanFiveColoursEndsWithTheFile()
        Dim f1 = StartForm1()
        Try
            ' The file holds a heading and a single colour line, while a full scheme has five. The
            ' Background value 1E90FF is red 0x1E = 30, green 0x90 = 144 and blue 0xFF = 255, the
            ' colour the assertion expects. GetColors has to stop at the end of the file and still
            ' apply that one colour.
            File.WriteAllLines(DataFile("colors.cnf"), {"01 Short", "Background=1E90FF"})
            CallMethod("Module1", "GetColors", "01")
            Assert.Equal(Color.FromArgb(30, 144, 255).ToArgb(), CType(Member(f1, "ToolStripContainer1"), ToolStripContainer).ContentPanel.BackColor.ToArgb())
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub MarkEditsWithIsSavedAndReadAtTheNextStart()
        Dim f1 = StartForm1()
        Try
            ' The reply to the input box is given before the menu click that asks for it; the
            ' value, braces included, must come back unchanged after the restart.
            AnswerInputBox("Ann {Tester}")
            Click(f1, "MarkEditsByToolStripMenuItem")
            CloseAll()
            StartForm1(False)
            Assert.Equal("Ann {Tester}", CStr(Global_("gsMarkBy")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PrivacyIsSavedAndShownWhenOpenedAgain()
        Dim f1 = StartForm1()
        Try
            ' On the first opening, BtnOK writes xyprivacy.cnf; the second opening only reads the
            ' summary and then cancels, so the summary reflects the file and not the typed value.
            OnForm("fPrivacy", Sub(f)
                                   CType(Member(f, "TextBoxYearsAgo"), TextBox).Text = "100"
                                   Click(f, "BtnOK")
                               End Sub)
            Click(f1, "ToolStripMenuItemPrivacyRules")
            Dim sSummary As String = ""
            OnForm("fPrivacy", Sub(f)
                                   sSummary = CType(Member(f, "TextBoxExplain"), TextBox).Text
                                   Click(f, "BtnCancel")
                               End Sub)
            Click(f1, "ToolStripMenuItemPrivacyRules")
            ' The summary is shown only once the file has been read.
            Assert.Contains("earlier than 100 years ago", sSummary)
            Assert.Contains("YearsAgo=100", File.ReadAllLines(DataFile("xyprivacy.cnf")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub PrivacyBeforeAnyFileFollowsTheChangesInTheSummaryAndBoxes()
        Dim f1 = StartForm1()
        Try
            Dim sSummary As String = ""
            Dim bForename As Boolean
            OnForm("fPrivacy", Sub(f)
                                   ' The summary and the Enabled state of TextBoxForename are read
                                   ' in the same handler right after the tick, so both must update
                                   ' on the change itself. Cancelling afterwards must leave no
                                   ' privacy file behind.
                                   CType(Member(f, "CheckBoxReplaceForenames"), CheckBox).Checked = True
                                   sSummary = CType(Member(f, "TextBoxExplain"), TextBox).Text
                                   bForename = CType(Member(f, "TextBoxForename"), TextBox).Enabled
                                   Click(f, "BtnCancel")
                               End Sub)
            Click(f1, "ToolStripMenuItemPrivacyRules")
            Assert.Contains("forenames will be replaced", sSummary)
            Assert.True(bForename)
            Assert.False(File.Exists(DataFile("xyprivacy.cnf")))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub WebFolderIsSavedInLowerCaseForTheFamily()
        Dim f1 = StartForm1()
        Try
            AnswerInputBox("MyFolder")
            Click(f1, "ToolStripMenuItemWebFolder")
            ' GetUserFolder returns the name in lower case, so "MyFolder" comes back as
            ' "myfolder".
            Assert.Equal("myfolder", CStr(CallMethod("Module1", "GetUserFolder")))
        Finally
            CloseAll()
        End Try
    End Sub

End Class
