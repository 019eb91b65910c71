Imports System.Linq
Imports System.Net

''' <summary>
''' Help and Online: the program asks the web site named in website.cnf, here the test's own
''' listener on 127.0.0.1.
''' </summary>
Public Class OnlineTests

    ''' <summary>Answers GET /name with Pages(name) and keeps the body of every POST.</summary>
    Private Class Site
        Implements IDisposable
        ''' <summary>
        ''' Pages are keyed by the request path without its leading slash, such as
        ''' "latestversion.txt".
        ''' </summary>
        Public ReadOnly Pages As New Dictionary(Of String, String)
        ''' <summary>
        ''' Posts is filled on the server thread under SyncLock and read by the test after the
        ''' program's call has returned.
        ''' </summary>
        Public ReadOnly Posts As New List(Of String)
        Public ReadOnly Address As String
        Private ReadOnly listener As New HttpListener()

        Public Sub New()
            ' FreePort only finds a port that was free a moment ago; the listener then binds it.
            Address = "http://127.0.0.1:" & FreePort() & "/"
            listener.Prefixes.Add(Address)
            listener.Start()
            ' A background thread does not keep the test process alive if Dispose is never
            ' reached.
            Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start()
        End Sub

        Private Sub Serve()
            Try
                Do
                    ' GetContext blocks until a request arrives. After Dispose closes the listener
                    ' it throws, which the Catch turns into the end of the loop.
                    Dim c = listener.GetContext()
                    Dim sName = c.Request.Url.AbsolutePath.TrimStart("/"c)
                    Dim sReply As String = ""
                    ' A POST is recorded as "path?body" and answered with an empty 200 reply.
                    If c.Request.HttpMethod = "POST" Then
                        Using sr As New StreamReader(c.Request.InputStream)
                            SyncLock Posts
                                Posts.Add(sName & "?" & sr.ReadToEnd())
                            End SyncLock
                        End Using
                    ElseIf Pages.ContainsKey(sName) Then
                        sReply = Pages(sName)
                    Else
                        ' An unknown page gets 404 with an empty body.
                        c.Response.StatusCode = 404
                    End If
                    Dim a = Text.Encoding.UTF8.GetBytes(sReply)
                    c.Response.OutputStream.Write(a, 0, a.Length)
                    ' Closing the response sends it and frees the connection for the next request.
                    c.Response.Close()
                Loop
            Catch ex As Exception
                ' stopped
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            listener.Close()
        End Sub
    End Class

    Private Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free port. Stopping at once leaves that port unused, so in
        ' the unreachable-site test nothing answers on it.
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim i = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return i
    End Function

    Private Shared Function DataFile(ByVal sName As String) As String
        ' gsFilePath is where the program keeps its .cnf files.
        Return CStr(Global_("gsFilePath")).Replace("\", "/") & sName
    End Function

    Private Shared Sub PointAt(ByVal sAddress As String)
        ' website.cnf names the site under a [Web site] section. The address ends in "/", and page
        ' names are appended to it.
        File.WriteAllText(DataFile("website.cnf"), "[Web site]" & vbCrLf & "WebSite=" & sAddress & vbCrLf)
    End Sub

    Private Shared Function WaitForForm(ByVal sName As String) As Form
        ' The form is polled up to 100 times, and it counts only once it is visible, not just
        ' created.
        For i = 1 To 100
            Pump(100)
            Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Name = sName AndAlso x.Visible)
            If f IsNot Nothing Then Return f
        Next
        Throw New TimeoutException(sName)
    End Function

    <Fact>
    Public Sub CheckForUpdatesShowsANewerVersionAndSavesTheNextCheck()
        Dim f1 = StartForm1()
        Using s As New Site()
            Try
                ' 99.1 is higher than the program's own version, so a newer version is reported.
                s.Pages("latestversion.txt") = "99.1" & vbLf
                PointAt(s.Address)
                Click(f1, "CheckForUpdatesToolStripMenuItem")
                Dim f = WaitForForm("fCheckVersion")
                Dim ll = CType(Member(f, "LinkLabel1"), LinkLabel)
                Assert.StartsWith("A newer", ll.Text)
                Assert.Contains("99.1", ll.Text)
                ' The link area of LinkLabel1 must cover exactly "click here".
                Assert.Equal("click here", ll.Text.Substring(ll.LinkArea.Start, ll.LinkArea.Length))
                Click(f, "OK_Button")
                ' Closing the dialog writes the next check date, seven days from today, as
                ' yyyyMMdd in update.cnf.
                Assert.Contains("Check=" & Format(Now.AddDays(7), "yyyyMMdd"), File.ReadAllText(DataFile("update.cnf")))
            Finally
                CloseAll()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CheckForUpdatesWithoutTheSiteSaysUnableToCheck()
        Dim f1 = StartForm1()
        Try
            ' Nothing listens on a freshly freed port, so the request fails.
            PointAt("http://127.0.0.1:" & FreePort() & "/")
            Click(f1, "CheckForUpdatesToolStripMenuItem")
            Dim f = WaitForForm("fCheckVersion")
            Assert.StartsWith("Unable to check", CType(Member(f, "LinkLabel1"), LinkLabel).Text)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub CheckLastAdminMessageShowsItAndSavesWhenToCheckAgain()
        Dim f1 = StartForm1()
        Using s As New Site()
            Try
                s.Pages("message.txt") = "Backups are wise."
                PointAt(s.Address)
                Click(f1, "CheckForMessagesToolStripMenuItem")
                Dim f = WaitForForm("FCheckMessage")
                Assert.Equal("Backups are wise.", CType(Member(f, "LabelText"), RichTextBox).Text)
                ' Choosing the combo item saves the next check date at once, with no button
                ' pressed.
                CType(Member(f, "ComboBox1"), ComboBox).SelectedItem = "Check again next week"
                Assert.Contains("Last=" & Format(Now.AddDays(7), "yyyyMMdd"), File.ReadAllText(DataFile("message.cnf")))
            Finally
                CloseAll()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyMessageIsNothingNew()
        StartForm1()
        Using s As New Site()
            Try
                ' The message is only a space and a line feed, so IsMessage is expected to report
                ' nothing new.
                s.Pages("message.txt") = " " & vbLf
                PointAt(s.Address)
                Assert.Equal("20110101", CallMethod("modOnline", "IsMessage"))
            Finally
                CloseAll()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndThatItIsTheLatest()
        Dim f1 = StartForm1()
        Using s As New Site()
            Try
                ' The site reports exactly the running assembly's version, so About says this is
                ' the latest.
                s.Pages("latestversion.txt") = ProgramAssembly.GetName().Version.ToString
                PointAt(s.Address)
                Dim sVersion As String = "", sLink As String = ""
                OnForm("fAboutBox1", Sub(f)
                                         sVersion = CType(Member(f, "LabelVersion"), Label).Text
                                         sLink = CType(Member(f, "LinkLabel1"), LinkLabel).Text
                                         f.Close()
                                     End Sub)
                Click(f1, "ToolStripMenuItemAbout")
                Dim v = ProgramAssembly.GetName().Version
                ' The label shows only Major.Minor.Build, not the revision.
                Assert.Equal("Version " & v.Major & "." & v.Minor & "." & v.Build, sVersion)
                Assert.Equal("You are using the latest version", sLink)
            Finally
                CloseAll()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AnErrorIsSentAfterTheUserAgrees()
        StartForm1()
        Using s As New Site()
            Try
                PointAt(s.Address)
                Answer("OK")
                ' A 3 by 3 array has no row 9, so swapping rows "1" and "9" fails. The function
                ' returns False and offers to send the error, which Answer("OK") accepts.
                Dim a(2, 2) As String
                Assert.False(CBool(CallMethod("Module1", "SwapRowsAnyArray", "1", "9", a)))
                Assert.Contains("send this error", Messages.Last())
                ' Single requires exactly one POST.
                Dim sPost = s.Posts.Single()
                ' The post goes to senderror, and its body carries where= the failing method and
                ' number= the 9 passed in.
                Assert.StartsWith("senderror?where=SwapRowsAnyArray&", sPost)
                Assert.Contains("&number=9&version=", sPost)
            Finally
                CloseAll()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UploadDataHidesTheNamesOfTheLiving()
        NewDataFolder()
        ' The data folder is rebuilt from XDG_CONFIG_HOME after NewDataFolder, and is not taken
        ' from its return value.
        Dim sData = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME") & "/OBNEDOR/"
        Directory.CreateDirectory(sData & "upload")
        Directory.CreateDirectory(sData & "families/Sample_Data")
        ' The privacy settings replace forenames with "hidden".
        File.WriteAllText(sData & "xyprivacy.cnf", "ReplaceForenames=1" & vbCrLf & "ReplaceForenamesWith=hidden" & vbCrLf)
        ' Alba, born 1990 with no date of death, is treated as living. Bertram (1850–1920) is not,
        ' so his name is kept.
        File.WriteAllText(sData & "families/Sample_Data/people.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><people>" &
            Person("1", "Quill", "Alba", "1990", "") & Person("2", "Quill", "Bertram", "1850", "1920") & "</people>")
        Dim f1 = StartForm1(False)
        Try
            ' The upload button is clicked with TabPage5 selected, and the upload's message box is
            ' answered with OK.
            CType(Member(f1, "TabControl1"), TabControl).SelectedTab = CType(Member(f1, "TabPage5"), TabPage)
            Answer("OK")
            Click(f1, "btnUploadFiles")
            Dim sUpload = File.ReadAllText(sData & "upload/upload.me")
            Assert.Contains("""hidden"",", sUpload)
            ' her unknown year of death is a blank field
            Assert.Contains("""xxxx"","""",", sUpload)
            Assert.DoesNotContain("Alba", sUpload)
            Assert.Contains("Bertram", sUpload)
        Finally
            CloseAll()
        End Try
    End Sub

    <Fact>
    Public Sub ScreenSizeTellsTheSizeTheProgramIsMadeFor()
        Dim f1 = StartForm1()
        Try
            Click(f1, "ScreenSizeToolStripMenuItem")
            Assert.Equal("OBNEDOR is optimised for a screen size of 1366 x 768.", Messages.Last())
        Finally
            CloseAll()
        End Try
    End Sub

    Private Shared Function Person(ByVal sID As String, ByVal sFamily As String, ByVal sGiven As String, ByVal sBorn As String, ByVal sDied As String) As String
        ' Each person gets sex U, empty places, parents and notes, and only the birth and death
        ' years vary.
        Return "<person ID=""" & sID & """><FamilyName>" & sFamily & "</FamilyName><GivenNames>" & sGiven & "</GivenNames><Sex>U</Sex>" &
            "<PlaceOfBirth></PlaceOfBirth><DateOfBirth>" & sBorn & "</DateOfBirth><PlaceOfDeath></PlaceOfDeath><DateOfDeath>" & sDied & "</DateOfDeath>" &
            "<IDofFather></IDofFather><IDofMother></IDofMother><Notes></Notes><UUID></UUID><LastModified></LastModified>" &
            "<DisplayOptions><LevelOfHide></LevelOfHide><BriefNote></BriefNote><PrivateNotes></PrivateNotes></DisplayOptions><CustomFields></CustomFields></person>"
    End Function

End Class
