Imports System.Linq
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: a scratch data folder laid as the start command lays it, the program's
''' own Form1 started as the program starts it, answers to its message boxes and dialogs, and
''' reflection on the members of the program that are not Public.
''' </summary>
Public Module TestSupport

    Private Const ALL As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance
    ''' <summary>The text of every message box answered, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answers As New Queue(Of String)
    Private ReadOnly Handlers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly Snapshot As New Dictionary(Of FieldInfo, Object)
    Private ReadOnly Conditions As New List(Of KeyValuePair(Of Func(Of Boolean), Action))
    <ThreadStatic> Private tPump As Timer

    Public ReadOnly Property ProgramAssembly As Assembly
        Get
            Return GetType(OBNEDOR.Form1).Assembly
        End Get
    End Property

    ''' <summary>
    ''' A new data folder for the program (XDG_CONFIG_HOME/OBNEDOR), laid as start.sh lays it: its
    ''' families and upload folders, and what the program reads and never writes copied in from its
    ''' setup folder. Returns it with a trailing
    ''' backslash, as gsFilePath holds it.
    ''' </summary>
    Public Function NewDataFolder() As String
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), "obnedor-test-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sRoot)
        Dim sData As String = Path.Combine(sRoot, "OBNEDOR")
        Directory.CreateDirectory(Path.Combine(sData, "families"))
        Directory.CreateDirectory(Path.Combine(sData, "upload"))
        Dim sSetup As String = Path.Combine(Path.GetDirectoryName(New Uri(ProgramAssembly.CodeBase).LocalPath), "setup")
        If Directory.Exists(sSetup) Then CopyMissing(sSetup, sData)
        Return sData & "\"
    End Function

    Private Sub CopyMissing(ByVal sFrom As String, ByVal sTo As String)
        Directory.CreateDirectory(sTo)
        For Each sFile In Directory.GetFiles(sFrom)
            Dim sTarget As String = Path.Combine(sTo, Path.GetFileName(sFile))
            If Not File.Exists(sTarget) Then File.Copy(sFile, sTarget)
        Next
        For Each sDir In Directory.GetDirectories(sFrom)
            CopyMissing(sDir, Path.Combine(sTo, Path.GetFileName(sDir)))
        Next
    End Sub

    ''' <summary>The next message boxes are answered with these buttons (by caption), in order.</summary>
    Public Sub Answer(ByVal ParamArray sButtons() As String)
        For Each s In sButtons
            Answers.Enqueue(s)
        Next
        EnsurePump()
    End Sub

    ''' <summary>When a form of this Name (or type name) opens, this runs on it (it must close a modal one).</summary>
    Public Sub OnForm(ByVal sName As String, ByVal a As Action(Of Form))
        Handlers(sName) = a
        EnsurePump()
    End Sub

    ''' <summary>Once the condition holds, at a pass of the message loop, this runs once.</summary>
    Public Sub OnCondition(ByVal fCondition As Func(Of Boolean), ByVal a As Action)
        Conditions.Add(New KeyValuePair(Of Func(Of Boolean), Action)(fCondition, a))
        EnsurePump()
    End Sub

    ''' <summary>
    ''' The next Open file dialog goes to the file's folder, then gets its name typed in and
    ''' confirmed once the folder's list shows the file. Mono's dialog may start in a folder it
    ''' remembers that is gone (then it hangs on a full path) or still be making thumbnails, so the
    ''' first step waits a little. Keep the file in a small folder of its own: listing a large one
    ''' that other programs change, such as /tmp, can end the dialog.
    ''' </summary>
    Public Sub ChooseFile(ByVal sPath As String)
        OnForm("DialogForm", Sub(f)
                                 Dim cbo = f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                                 Dim btn = f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open")
                                 Dim lv = f.Controls.OfType(Of ListView)().First()
                                 cbo.Text = Path.GetDirectoryName(sPath) & "/"
                                 Dim dGo As Date = Now.AddMilliseconds(300)
                                 OnCondition(Function() Now > dGo, Sub()
                                                                        btn.PerformClick()
                                                                        cbo.Text = Path.GetFileName(sPath)
                                                                        OnCondition(Function() lv.Items.Cast(Of ListViewItem)().Any(Function(i) i.Text = Path.GetFileName(sPath)),
                                                                                    Sub() btn.PerformClick())
                                                                    End Sub)
                             End Sub)
    End Sub

    ''' <summary>Answers the next InputBox (a form with no Name) with this text and OK.</summary>
    Public Sub AnswerInputBox(ByVal sText As String)
        OnForm("", Sub(f)
                       f.Controls.OfType(Of TextBox)().First().Text = sText
                       f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                   End Sub)
    End Sub

    Private Sub EnsurePump()
        If tPump IsNot Nothing Then Exit Sub
        tPump = New Timer With {.Interval = 50}
        AddHandler tPump.Tick, AddressOf PumpTick
        tPump.Start()
    End Sub

    Private Sub PumpTick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().FullName = "System.Windows.Forms.MessageBox+MessageBoxForm" Then
                If Not f.Visible Then Continue For
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", ALL).GetValue(f)))
                Dim aButtons = f.Controls.OfType(Of Button)().ToList()
                Dim sWanted As String = If(Answers.Count > 0, Answers.Dequeue(), aButtons(0).Text)
                Dim b = aButtons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = sWanted)
                If b Is Nothing Then
                    Messages.Add("No button " & sWanted)
                    b = aButtons(0)
                End If
                b.PerformClick()
            ElseIf f.Visible AndAlso (Handlers.ContainsKey(f.Name) OrElse Handlers.ContainsKey(f.GetType().Name)) Then
                Dim sKey As String = If(Handlers.ContainsKey(f.Name), f.Name, f.GetType().Name)
                Dim a = Handlers(sKey)
                Handlers.Remove(sKey)
                ' Run outside this tick, so that a dialog the handler opens is answered in turn.
                f.BeginInvoke(a, f)
            End If
        Next
        ' With no form open, a condition that a failed test left waits until ResetProgram drops it:
        ' an error in this tick would stop the timer for good under Mono.
        For Each kv In Conditions.ToList()
            If Application.OpenForms.Count > 0 AndAlso kv.Key.Invoke() Then
                Conditions.Remove(kv)
                Application.OpenForms(0).BeginInvoke(kv.Value)
            End If
        Next
    End Sub

    ''' <summary>Runs Windows messages for a while, so that timers and shown events fire.</summary>
    Public Sub Pump(Optional ByVal iMilliseconds As Integer = 300)
        EnsurePump()
        Dim dEnd As Date = Now.AddMilliseconds(iMilliseconds)
        Do While Now < dEnd
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Puts the program's module variables back as they were before the first test, so that each
    ''' start is a first start.
    ''' </summary>
    Public Sub ResetProgram()
        Dim aFields = ProgramAssembly.GetTypes().Where(Function(t) t.IsSealed AndAlso t.GetCustomAttributes(GetType(Microsoft.VisualBasic.CompilerServices.StandardModuleAttribute), False).Any()) _
            .SelectMany(Function(t) t.GetFields(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)) _
            .Where(Function(fi) Not fi.IsLiteral AndAlso Not fi.IsInitOnly).ToList()
        If Snapshot.Count = 0 Then
            For Each fi In aFields
                Snapshot(fi) = CopyOf(fi.GetValue(Nothing))
            Next
        Else
            For Each fi In aFields
                fi.SetValue(Nothing, CopyOf(Snapshot(fi)))
            Next
        End If
        Messages.Clear()
        Answers.Clear()
        Handlers.Clear()
        Conditions.Clear()
    End Sub

    Private Function CopyOf(ByVal o As Object) As Object
        If TypeOf o Is Array Then Return CType(o, Array).Clone()
        Return o
    End Function

    ''' <summary>
    ''' The program's start in a fresh data folder: its default Form1 (the one My.MyApplication
    ''' makes the main form) shown, Load and Shown run, and the start dialog closed.
    ''' </summary>
    Public Function StartForm1(Optional ByVal bNewDataFolder As Boolean = True) As OBNEDOR.Form1
        ResetProgram()
        If bNewDataFolder Then NewDataFolder()
        OnForm("frmStart", Sub(f) f.Close())
        Dim f1 As OBNEDOR.Form1 = DefaultForm1()
        f1.Show()
        Pump()
        Return f1
    End Function

    ''' <summary>My.Forms.Form1 of the program, which its own code also reaches.</summary>
    Public Function DefaultForm1() As OBNEDOR.Form1
        Dim tProject = ProgramAssembly.GetType("OBNEDOR.My.MyProject")
        Dim oForms = tProject.GetProperty("Forms", ALL).GetValue(Nothing)
        Return CType(oForms.GetType().GetProperty("Form1", ALL).GetValue(oForms), OBNEDOR.Form1)
    End Function

    ''' <summary>Closes every form the test left open.</summary>
    Public Sub CloseAll()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        Pump(100)
    End Sub

    ''' <summary>A module variable of the program, such as gsFilePath or gArrPerson.</summary>
    Public Function Global_(ByVal sName As String) As Object
        Return ModuleField(sName).GetValue(Nothing)
    End Function

    Public Sub SetGlobal(ByVal sName As String, ByVal oValue As Object)
        ModuleField(sName).SetValue(Nothing, oValue)
    End Sub

    Private Function ModuleField(ByVal sName As String) As FieldInfo
        For Each t In ProgramAssembly.GetTypes()
            Dim fi = t.GetField(sName, BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
            If fi IsNot Nothing Then Return fi
        Next
        Throw New MissingFieldException(sName)
    End Function

    ''' <summary>A field or control of a form or object, Private or not.</summary>
    Public Function Member(ByVal oTarget As Object, ByVal sName As String) As Object
        Dim t = oTarget.GetType()
        Do While t IsNot Nothing
            Dim fi = t.GetField(sName, ALL)
            If fi IsNot Nothing Then Return fi.GetValue(oTarget)
            Dim pi = t.GetProperty(sName, ALL Or BindingFlags.DeclaredOnly)
            If pi IsNot Nothing Then Return pi.GetValue(oTarget)
            t = t.BaseType
        Loop
        Throw New MissingMemberException(sName)
    End Function

    ''' <summary>Calls a method of an object, or of a module when oTarget is a module's name.</summary>
    Public Function CallMethod(ByVal oTarget As Object, ByVal sName As String, ByVal ParamArray aArgs() As Object) As Object
        Dim t As Type = If(TypeOf oTarget Is String, ProgramAssembly.GetType("OBNEDOR." & CStr(oTarget)), oTarget.GetType())
        Dim mi = t.GetMethods(ALL).First(Function(m) m.Name = sName AndAlso m.GetParameters().Length = aArgs.Length)
        Return mi.Invoke(If(TypeOf oTarget Is String, Nothing, oTarget), aArgs)
    End Function

    ''' <summary>Raises a control's Click as a user's click does.</summary>
    Public Sub Click(ByVal oForm As Object, ByVal sControl As String)
        Dim c = Member(oForm, sControl)
        If TypeOf c Is Button Then
            CType(c, Button).PerformClick()
        ElseIf TypeOf c Is ToolStripItem Then
            CType(c, ToolStripItem).PerformClick()
        Else
            c.GetType().GetMethod("OnClick", ALL).Invoke(c, New Object() {EventArgs.Empty})
        End If
    End Sub

End Module
