Imports System.Linq

''' <summary>
''' Each test starts ReadGedcom's window on a fresh data folder. It queues answers for message boxes
''' and dialogs before the click that shows them, and disposes every form in Finally so that no
''' window is left for the next test.
''' </summary>
Public Class ReadGedcomTests

    ''' <summary>
    ''' GEDCOM lines are joined by '|', which WriteGedcom turns into CRLF. The file holds five
    ''' people, three families and one source: I3 is a husband in two families, F3 has no wife, and
    ''' I5's name has a single slash.
    ''' </summary>
    Private Const GEDCOM As String = "0 HEAD|1 GEDC|2 VERS 5.5|1 CHAR ASCII|" &
        "0 @I1@ INDI|1 NAME John /Smith/|1 SEX M|1 BIRT|2 DATE 1 JAN 1900|2 PLAC London|1 FAMS @F1@|1 OBJE|2 FILE photo.jpg|2 TITL John photo|" &
        "0 @I2@ INDI|1 NAME Mary /Jones/|1 SEX F|1 FAMS @F1@|" &
        "0 @I3@ INDI|1 NAME Tom /Smith/|1 SEX M|1 FAMC @F1@|1 FAMS @F2@|1 FAMS @F3@|" &
        "0 @I4@ INDI|1 NAME Ann /Brown/|1 SEX F|1 FAMS @F2@|0 @I5@ INDI|1 NAME Cromwell/|1 SEX M|" &
        "0 @F1@ FAM|1 HUSB @I1@|1 WIFE @I2@|1 CHIL @I3@|1 MARR|2 DATE 1925|" &
        "0 @F2@ FAM|1 HUSB @I3@|1 WIFE @I4@|" &
        "0 @F3@ FAM|1 HUSB @I3@|1 NOTE second wife unknown|" &
        "0 @S1@ SOUR|1 TITL Parish register|0 TRLR"

    ''' <summary>ReadGedcom's window as it starts, on a data folder that OBNEDOR has made.</summary>
    Private Function StartReadGedcom(ByVal sName As String) As ReadGedcom.Form1
        ' ResetProgram restores the program's module variables and clears queued answers, handlers
        ' and conditions, so nothing from an earlier test answers this one.
        ResetProgram()
        ' NewDataFolder points XDG_CONFIG_HOME at a new temp root, which FamilyFolder reads back
        ' later. Its trailing backslash becomes a slash so that the families path joins correctly.
        Dim sData As String = NewDataFolder().Replace("\", "/")
        Directory.CreateDirectory(sData & "families")
        Dim f As New ReadGedcom.Form1
        f.Show()
        ' Messages are pumped so that the form's Load and Shown have run before the name is typed.
        Pump(100)
        CType(Member(f, "TextBox1"), TextBox).Text = sName
        Return f
    End Function

    Private Function FamilyFolder(ByVal sName As String) As String
        ' This is built from the XDG_CONFIG_HOME that NewDataFolder set, so it points into this
        ' test's own data folder.
        Return Environment.GetEnvironmentVariable("XDG_CONFIG_HOME") & "/OBNEDOR/families/" & sName & "/"
    End Function

    ''' <summary>The GEDCOM file, alone in a new folder for the Open dialog to list.</summary>
    Private Function WriteGedcom(ByVal sText As String) As String
        ' Each call gets a folder of its own, because ChooseFile needs a small folder whose list
        ' shows the file.
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "obnedor-gedcom-" & Guid.NewGuid().ToString("N"), "family.ged")
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        ' Every '|' becomes CRLF and a final CRLF ends the last line, so "0 HEAD|0 TRLR" is
        ' written as two full lines.
        File.WriteAllText(sFile, sText.Replace("|", vbCrLf) & vbCrLf)
        Return sFile
    End Function

    <Fact>
    Public Sub ImportWritesTheFamilyFiles()
        Dim f = StartReadGedcom("Smiths")
        Try
            ChooseFile(WriteGedcom(GEDCOM))
            Answer("OK", "No")   ' import this file; do not open discards.csv
            ' The click brings the Open dialog, which the ChooseFile handler answers; the queued
            ' OK and No then answer the message boxes in turn.
            Click(f, "btnOpenFile")
            Pump()
            Dim sFolder As String = FamilyFolder("Smiths")
            For Each sFile In {"gedcom_import.txt", "person.xyt", "marriage.xyt", "association.xyt", "linkpersonsource.xyt", "source.xyt", "discards.csv"}
                Assert.True(File.Exists(sFolder & sFile), sFile)
            Next
            Assert.Contains("Finished importing", Messages)
            Dim sPeople As String = File.ReadAllText(sFolder & "person.xyt")
            ' A person row is ID, an empty field, family name, an empty field, then given names,
            ' so I3 "Tom /Smith/" gives "3","","Smith","","Tom".
            Assert.Contains("""3"","""",""Smith"","""",""Tom""", sPeople)
            ' A name with one slash is taken whole as the forenames.
            Assert.Contains("""5"","""","""","""",""Cromwell/""", sPeople)
            ' F1 becomes marriage 1 with husband 1, wife 2 and MARR date 1925; F2 has no MARR and
            ' becomes marriage 2 with husband 3 and wife 4.
            Assert.Contains("""1"",""1"",""2"",""1925""", File.ReadAllText(sFolder & "marriage.xyt"))
            Assert.Contains("""2"",""3"",""4""", File.ReadAllText(sFolder & "marriage.xyt"))
            ' The source whose link ID is 0 is written as well as its link row.
            Assert.Contains("""1"",""0"",", File.ReadAllText(sFolder & "linkpersonsource.xyt"))
            ' I1's OBJE is written as a source under links\, with its TITL as the text.
            Assert.Contains("""0"",""links\photo.jpg"",""John photo"",", File.ReadAllText(sFolder & "source.xyt"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ShortOrUsedNamesAreRefused()
        ' A one-letter name is refused first, and the same window is then reused for a name that
        ' is already taken.
        Dim f = StartReadGedcom("A")
        Try
            Click(f, "btnOpenFile")
            Assert.Contains("File name must be at least 2 letters!", Messages)
            ' Making the folder alone makes the name taken, and the lower-case 'smiths' is still
            ' refused against the folder 'Smiths'.
            Directory.CreateDirectory(FamilyFolder("Smiths"))
            CType(Member(f, "TextBox1"), TextBox).Text = "smiths"
            Click(f, "btnOpenFile")
            Assert.Contains("The name 'smiths' is already being used. Please choose another name for your new file.", Messages)
            ' No Open dialog was shown for either refused name.
            Assert.False(Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType().Name = "DialogForm"))
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ExitDuringAnImportStopsIt()
        Dim f = StartReadGedcom("Many")
        Try
            Dim sb As New Text.StringBuilder("0 HEAD|1 CHAR ASCII|")
            ' 3000 people make the import last long enough for the Exit click to land while it is
            ' running.
            For i As Integer = 1 To 3000
                sb.Append("0 @I" & i & "@ INDI|1 NAME Given" & i & " /Family/|1 SEX M|")
            Next
            ChooseFile(WriteGedcom(sb.Append("0 TRLR").ToString()))
            Answer("OK", "Yes")   ' import this file; quit this import
            Dim btnOpen = CType(Member(f, "btnOpenFile"), Button)
            ' Once the Open button's text starts with "Step", the import is under way, and Exit is
            ' clicked from the message loop. The queued Yes then answers "Quit this import?".
            OnCondition(Function() btnOpen.Text.StartsWith("Step"), Sub() Click(f, "btnExit"))
            Click(f, "btnOpenFile")
            Assert.Contains("Quit this import?", Messages)
            Assert.DoesNotContain("Finished importing", Messages)
            ' A quit import leaves no person.xyt behind.
            Assert.False(File.Exists(FamilyFolder("Many") & "person.xyt"))
        Finally
            CloseAll()
        End Try
    End Sub

End Class
