Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic.FileIO

Partial Module Module1

    'these variables need to be and are set elsewhere in the program

    Public Const MB As String = "OBNEDOR"                'for messagebox titles
    Public Const ERRORSUFFIX As String = vbCrLf & vbCrLf & "Click OK to send this error for analysis? " & _
                                      vbCrLf & "This will help to improve the program." & _
                                      vbCrLf & "No private data will be sent."

    Public gbUseXML As Boolean
    Public gsFilePath As String        'location of exe
    Public gsFamilyName As String
    Public gsFamilyNameAltFamily As String
    Public gsFamilyPath As String
    Public gsConfigPath As String          'path to the configuration file
    Public giYearPos As Integer      'stores the position to start a year date
    Public giFileNum As Long           'stores the current filenumber
    Public giPointer As Integer    'stores a pointer into the arrays
    Public giPointerMax As Integer      ' array max size
    Public gbArrowClickedForward As Boolean        'set if we have just clicked the forward arrow
    Public gbArrowClickedBackward As Boolean        'set if we have just clicked the backward arrow
    Public gbChanged As Boolean            'set if the database has changed in some way
    Public gbSourceChanged As Boolean            'set if the source data has changed 
    Public gbLoaded As Boolean            'set if the dataset is in the process of loading. Tab control changing doesn't update things
    Public giFocalRow As Integer            'the row number that stores the current focal person
    Public giStartPerson As Integer      ' 1 if we've been directed to start another dataset at a specific person
    Public gbStop As Boolean        'set to stop something that is already running
    Public gbReadOnly As Boolean        'the data directory is read only
    Public gsDialogueReturn As String 'This line is used by the simple dialogue return routine which allows sending data to and receiving data from table forms
    Public gsURL As String 'the url to open

    ''' <summary>
    ''' The first index is the field (0 to 18) and the second is the row. The XML load puts headings
    ''' in row 0.
    ''' </summary>
    Public gArrPerson(18, 0) As String     'array holding all of the data
    Public gArrPersonAltFamily(18, 0) As String     'array holding all of the alt family data
    Public gArrMarriage(7, 0) As String     'array holding all of the data for marriages

    Public gArrOther(7, 0) As String     'array holding all of the data for Assocations
    Public gArrSource(3, 0) As String     'array holding all of the data for sources
    Public gArrLinkPersonSource(3, 0) As String     'array holding all of the data for linking persons and sources
    Public garrNamesGiven(1, 0) As String     'array holding all of the given names data
    Public garrNamesFamily(1, 0) As String     'array holding all of the family names data
    Public garrNamesPlace(1, 0) As String     'array holding all of the place name data

    Public Const giMaxRecords As Integer = 10        'maximum number of records in each array
    Public Const giMaxFamilies As Integer = 2        'maximum number of datasets that can be loaded

    ''' <summary>
    ''' Rebuilt by MakeGarrID2 after each load, with the person ID as index and the row as value.
    ''' </summary>
    Public garrID2Row(1) As Integer 'array holding the row that we can find each person id in. ID 1 is located in row 2 etc
    Public garrID2RowAltFamily(1) As Integer 'array holding the row that we can find each person id in. ID 1 is located in row 2 etc

    Public gbTopmost As Boolean = False   'This should be false always so people don't have this window constantly on top!

    ' these globals are used in some procedures which are in several forms

    Public gstrLastPictureID As String = "-2"

    Public gbLicensed As Boolean = False 'tracks whether we are registered user
    Public gsLicensedTo As String = ""
    Public gbMediaPlayedAlready As Boolean = False     'just to check that media not playing prior to standard opens

    Public gbStartMaximized As Boolean = False
    Public gsStartFamilyName As String = ""
    Public giStartPersonID As Integer = 0
    Public gbStartAncestralView As Boolean = False

    Public gbFailedRead As Boolean = False 'used to track whether we can read people.xml or not
    Public garrVisitedPerson(100) As Integer    'keeps track of people already visited to avoid looping

    Public giCountFamilies As Integer
    Public gsMarkBy As String 'tracks the current marking info

    Public dictRowFromUUID As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Filled by MakeAltFamilyDictionary from alt-family column 16.
    ''' </summary>
    Public dictAltFamilyRowFromUUID As New Dictionary(Of String, Integer)

''' <summary>
''' Rewrites the whole settings file each time, since Output mode truncates. gsFilePath must already
''' end with a path separator.
''' </summary>
Public Sub WriteConfigFile()
        Try
            Dim sFileName As String = gsFilePath & "obnedor.cnf"
            ' Uses fixed file number 1, which fails if that number is already open elsewhere.
            FileOpen(1, sFileName, OpenMode.Output)

            'first write a heading for ease of editing
            PrintLine(1, "[Start with this person]")
            'but the actual relevant line must have the equals sign to show where to end reading
            PrintLine(1, "StartID=" & giStartPersonID)

            ' Bracketed headings carry no equals sign, which keeps them apart from the key=value
            ' lines.
            PrintLine(1, "[Start with this dataset]")
            'but the actual relevant line must have the equals sign to show where to end reading
            PrintLine(1, "Dataset=" & gsStartFamilyName)

            PrintLine(1, "[Start with Ancestral View - True or False]")
            'but the actual relevant line must have the equals sign to show where to end reading
            If gbStartAncestralView = True Then
                PrintLine(1, "AncestralView=True")
            Else
                PrintLine(1, "AncestralView=False")
            End If

            PrintLine(1, "[Start Maximized - True or False]")
            'but the actual relevant line must have the equals sign to show where to end reading
            If gbStartMaximized = True Then
                PrintLine(1, "StartMaximized=True")
            Else
                PrintLine(1, "StartMaximized=False")
            End If

            FileClose(1)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub 'WriteConfigFile

''' <summary>
''' Counts lines plus one, because the read that returns Nothing is also counted. An empty file
''' gives 1, and a read failure leaves the default of 0.
''' </summary>
Public Function CountFileRows(ByVal fName As String) As Long
        Dim sLine As String
        Dim lCount As Long = 0

        Try
            Using sr As StreamReader = New StreamReader(fName)
                'count number of lines
                Do
                    sLine = sr.ReadLine()
                    lCount += 1
                Loop Until sLine Is Nothing
                sr.Close()
            End Using
            CountFileRows = lCount
        Catch ex As Exception
        End Try

    End Function

''' <summary>
''' Builds garrID2Row so that the person ID is the index and the value is that person's row.
''' </summary>
Public Sub MakeGarrID2()
        Try
            Dim i As Integer
            Dim iV As String = 0

            For i = 0 To gArrPerson.GetUpperBound(1)
                If Val(gArrPerson(0, i)) > iV Then
                    iV = Val(gArrPerson(0, i))
                End If
            Next i
            ' Sized to the largest ID plus one, so the largest ID is a valid index. E.g. IDs 1, 2
            ' and 5 give indexes 0 to 6.
            ReDim garrID2Row(iV + 1)

            For i = 0 To gArrPerson.GetUpperBound(1)
                ' The heading row's ID converts to 0 through Val, so index 0 maps to row 0. With
                ' duplicate IDs the later row wins. A negative or too-large ID throws, and the map
                ' is left partly filled.
                garrID2Row(Val(gArrPerson(0, i))) = i
            Next i

        Catch ex As Exception
        End Try
    End Sub

''' <summary>
''' Same mapping as MakeGarrID2, built for the alternate family's array.
''' </summary>
Public Sub MakeGarrID2AltFamily()
        Try
            Dim i As Integer
            Dim iV As String = 0

            For i = 0 To gArrPersonAltFamily.GetUpperBound(1)
                If Val(gArrPersonAltFamily(0, i)) > iV Then
                    iV = Val(gArrPersonAltFamily(0, i))
                End If
            Next i
            ' Largest alt-family ID plus one, as in MakeGarrID2.
            ReDim garrID2RowAltFamily(iV + 1)

            For i = 0 To gArrPersonAltFamily.GetUpperBound(1)
                garrID2RowAltFamily(Val(gArrPersonAltFamily(0, i))) = i
            Next i

        Catch ex As Exception
        End Try
    End Sub

''' <summary>
''' Loads each dataset section in turn: people, marriages, associations, then sources with their
''' person links. Each section tries XML first and falls back to converting the old comma-separated
''' file, which is then saved as XML and moved aside.
''' </summary>
Public Sub ReadArray()
        Dim i As Integer        'loop counters
        Dim j As Integer
        Dim k As Integer
        Dim fullPath As String
        Dim bUseProgressBar As Boolean

        Try
            DestroyEmptyLock()
            CreateEmptyLock() 'in case the data is on a cloud for sync

            'attempt this in case there's a failure while reading
            gbFailedRead = False

            ' Read person
            '------------
            ' if there is a people.xml file, use that file instead
            ReadPersonXML()            'try to read the xml file if it exists
            ' if we don't need to use the xml and we are converting from xyt format, try that
            If gbUseXML = False Then 'we don't need to read xml for people.xml
                ' This branch relies on the preceding read call having set gbUseXML, so each
                ' section decides independently whether to convert.
                fullPath = gsFamilyPath & "person.xyt"
                'skip if the file is not there
                If File.Exists(fullPath) = False Then
                    MsgBox("Your person file is missing. Please restore from a backup.", MsgBoxStyle.Exclamation, MB)
                Else
                    ' count number of rows
                    k = CountFileRows(fullPath) / 6  'gives number of lines

                    'only use the progress bar if there are over x records
                    If k > 300 Then
                        bUseProgressBar = True
                        Form1.ProgressBar1.Visible = True
                        Form1.btnStop.Visible = True
                    End If

                    i = 0    'this is the counter for the number of lines

                    ' Encoding.Default on .NET Framework is the system ANSI code page, so old
                    ' files are decoded with the local code page, not UTF-8.
                    Using parser As New TextFieldParser(fullPath, Encoding.Default)
                        parser.TextFieldType = FieldType.Delimited
                        parser.SetDelimiters(",")
                        ' Rows are pre-sized to 150000 and trimmed after the loop. A line with
                        ' more than 19 fields goes past column 18 and raises an error that the
                        ' inner Catch does not handle.
                        ReDim gArrPerson(18, 150000)
                        Do While Not parser.EndOfData
                            Try
                                Dim allFields As String()   'for holding all fields from the line
                                Dim eachField As String     'for holding each field
                                allFields = parser.ReadFields

                                j = 0   'indexing i;e; fields on a line
                                For Each eachField In allFields
                                    gArrPerson(j, i) = eachField
                                    j = j + 1
                                Next eachField
                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                            End Try

                            i = i + 1   'next line
                            ' this allows the database to be viewed even part way through the load
                            If bUseProgressBar Then
                                If i <= k Then
                                    ' Worked example: Maximum 100, i = 150, k = 300 gives 50. i
                                    ' can exceed k because k is an estimate, hence the clamp.
                                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * i / k
                                Else
                                    Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                                End If

                                My.Application.DoEvents()    'allow it to process
                                If gbStop Then
                                    ' Stopping here trims the array and rebuilds the map, but skips
                                    ' the XML save and the file move. The Finally block still hides
                                    ' the bar and clears gbStop.
                                    ReDim Preserve gArrPerson(18, i - 1)
                                    MakeGarrID2()
                                    Exit Sub
                                End If
                            End If
                        Loop
                    End Using

                    'now resize the array to just hold the data (no blank rows)
                    ReDim Preserve gArrPerson(18, i - 1)

                    SavePersonXML()            'save the array to the people.xml file
                    MoveAfterConversionToXML("person.xyt")
                End If
            End If      'we don't need to read xml for people.xml

            ' Must run after the people array reaches its final shape, because the map stores row
            ' indexes.
            MakeGarrID2()        'make a link from id to row

            ' Read marriage
            '-------------
            ' if there is a marriage.xml file, use that file instead
            ReadMarriageXML()
            ' if we don't need to use the xml and we are converting from xyt format, try that
            If gbUseXML = False Then
                fullPath = gsFamilyPath & "marriage.xyt"
                'skip if the file is not there
                If File.Exists(fullPath) = False Then
                    MsgBox("Your marriage file is missing. Please restore from a backup.", MsgBoxStyle.Exclamation, MB)
                Else
                    i = 0    'this is the counter for the number of lines
                    Using parser As New TextFieldParser(fullPath, Encoding.Default)
                        parser.TextFieldType = FieldType.Delimited
                        parser.SetDelimiters(",")
                        ReDim gArrMarriage(7, 100000)
                        Do While Not parser.EndOfData
                            Try
                                Dim allFields As String()   'for holding all fields from the line
                                Dim eachField As String     'for holding each field
                                allFields = parser.ReadFields

                                j = 0   'indexing i;e; fields on a line
                                For Each eachField In allFields
                                    gArrMarriage(j, i) = eachField
                                    j = j + 1
                                Next eachField
                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                            End Try

                            i = i + 1   'next line
                        Loop
                    End Using

                    'now resize the array to just hold the data (no blank rows)
                    ReDim Preserve gArrMarriage(7, i - 1)
                End If

                SaveMarriageXML()
                MoveAfterConversionToXML("marriage.xyt")
            End If 'we don't need to read xml for marriage.xml

            ' Read other
            ReadOtherXML()
            ' if we don't need to use the xml and we are converting from xyt format, try that
            If gbUseXML = False Then
                fullPath = gsFamilyPath & "association.xyt"
                'skip if the file is not there
                If File.Exists(fullPath) = False Then
                    MsgBox("Your association file is missing. Please restore from a backup.", MsgBoxStyle.Exclamation, MB)
                Else
                    i = 0    'this is the counter for the number of lines
                    Using parser As New TextFieldParser(fullPath, Encoding.Default)
                        parser.TextFieldType = FieldType.Delimited
                        parser.SetDelimiters(",")
                        ReDim gArrOther(7, 100000)
                        Do While Not parser.EndOfData
                            Try
                                Dim allFields As String()   'for holding all fields from the line
                                Dim eachField As String     'for holding each field
                                allFields = parser.ReadFields

                                j = 0   'indexing i;e; fields on a line
                                For Each eachField In allFields
                                    gArrOther(j, i) = eachField
                                    j = j + 1
                                Next eachField
                                ' need to combine the releveant fields because XML allows embeddeed vbcrlf
                                gArrOther(5, i) = gArrOther(5, i) & vbCrLf & vbCrLf & gArrOther(6, i)
                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                            End Try

                            i = i + 1   'next line
                        Loop
                    End Using

                    'now resize the array to just hold the data (no blank rows)
                    ReDim Preserve gArrOther(7, i - 1)
                End If

                SaveOtherXML()
                MoveAfterConversionToXML("association.xyt")
            End If 'we don't need to read xml for associations

            ' Read source
            '---------
            ReadSourceXML()
            ' if we don't need to use the xml and we are converting from xyt format, try that
            If gbUseXML = False Then
                'first read the sources
                fullPath = gsFamilyPath & "source.xyt"
                'skip if the file is not there
                If File.Exists(fullPath) = False Then
                    MsgBox("Your source file is missing. Please restore from a backup.", MsgBoxStyle.Exclamation, MB)
                Else
                    i = 0    'this is the counter for the number of lines
                    Using parser As New TextFieldParser(fullPath, Encoding.Default)
                        parser.TextFieldType = FieldType.Delimited
                        parser.SetDelimiters(",")
                        ReDim gArrSource(3, 100000)
                        Do While Not parser.EndOfData
                            Try
                                Dim allFields As String()   'for holding all fields from the line
                                Dim eachField As String     'for holding each field
                                allFields = parser.ReadFields

                                j = 0   'indexing i;e; fields on a line
                                For Each eachField In allFields
                                    gArrSource(j, i) = eachField
                                    ' Sources keep only the first four fields (0 to 3). Any extra
                                    ' fields on the line are dropped.
                                    If j >= 3 Then
                                        Exit For
                                    Else
                                        j = j + 1
                                    End If
                                Next eachField
                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                            End Try

                            i = i + 1   'next line
                        Loop
                    End Using

                    'now resize the array to just hold the data (no blank rows)
                    ReDim Preserve gArrSource(3, i - 1)
                End If

                ' now read the link between persons and sources
                fullPath = gsFamilyPath & "linkpersonsource.xyt"
                'skip if the file is not there
                If File.Exists(fullPath) = False Then
                    MsgBox("Your linking source file is missing. Please restore from a backup.", MsgBoxStyle.Exclamation, MB)
                Else
                    i = 0    'this is the counter for the number of lines
                    Using parser As New TextFieldParser(fullPath, Encoding.Default)
                        parser.TextFieldType = FieldType.Delimited
                        parser.SetDelimiters(",")
                        ReDim gArrLinkPersonSource(3, 100000)
                        Do While Not parser.EndOfData
                            Try
                                Dim allFields As String()   'for holding all fields from the line
                                Dim eachField As String     'for holding each field
                                allFields = parser.ReadFields

                                j = 0   'indexing i;e; fields on a line
                                For Each eachField In allFields
                                    gArrLinkPersonSource(j, i) = eachField
                                    ' Same four-field cap as sources, matching the 3 upper bound
                                    ' of gArrLinkPersonSource.
                                    If j >= 3 Then
                                        Exit For
                                    Else
                                        j = j + 1
                                    End If
                                Next eachField
                            Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                            End Try

                            i = i + 1   'next line
                        Loop
                    End Using

                    'now resize the array to just hold the data (no blank rows)
                    ReDim Preserve gArrLinkPersonSource(3, i - 1)
                End If

                ' One save is followed by moving both source files, so both must have been read
                ' into memory first.
                SaveSourceXML()
                MoveAfterConversionToXML("source.xyt")
                MoveAfterConversionToXML("linkpersonsource.xyt")
            End If 'we don't need to read xml for sources

            ' Read names
            '-----------
            ReadAltArray("Given")
            ReadAltArray("Family")
            ReadAltArray("Place")


            'save the summary
            Form1.lblHowMany.Text = CStr(gArrPerson.GetUpperBound(1)) & " individuals, " & _
            CStr(gArrMarriage.GetUpperBound(1)) & " marriages"

        Catch ex As Exception
            MsgBox(Err.Description)
        Finally
            'restore this to normal
            Form1.ProgressBar1.Visible = False
            Form1.btnStop.Visible = False
            gbStop = False
        End Try

    End Sub 'ReadArray

''' <summary>
''' Fills gArrPerson from people.xml, with headings in row 0 and one person per row from row 1.
''' </summary>
Sub ReadPersonXML()

        Dim xmldoc As System.Xml.XmlDocument
        Dim xmlnode As System.Xml.XmlNodeList
        Dim path As String
        Dim maxI, i As Integer
        Dim bUseProgressBar As Boolean

        ' read the xml file, populating the gArrPerson array
        ' it is in two sections - first the core data general to all
        ' second the customdata specific to the family
        ' in order that these two can be merged when the file is saved, they are read and stored in different
        ' sections in the array. So data 0 to 17 refer to the core, 18 upward contain the customised data
        ' These are recombined into the XML file when it is saved

        Try
            xmldoc = New System.Xml.XmlDocument
            ' With no resolver, loading does not fetch external DTDs or entities.
            xmldoc.XmlResolver = Nothing
            path = gsFamilyPath & "people.xml"
            'exit if the file is not there - we will need to read it from the XYT file
            If File.Exists(path) = False Then
                gbUseXML = False             'tell the caller that we couldn't read from xml but will try xyt format instead
                Exit Sub
            Else
                ' gbUseXML is set before parsing. A parse failure below still leaves it True, with
                ' gbFailedRead set, so ReadArray does not fall back to the xyt file.
                gbUseXML = True             'tell the caller that we read this from xml
            End If

            bUseProgressBar = True
            Form1.ProgressBar1.Visible = True

            If giStartPerson = 0 Then
                'no need to use the stop button when reading is quick since there is no potential wait
                Form1.btnStop.Visible = False
            Else
                Form1.btnStop.Visible = True
            End If

            ' More than 150000 people would overrun the pre-sized rows and end in the Catch below.
            ReDim gArrPerson(18, 150000)   'basic array

            ' we know that the first record has row 0 is always the headings - so we write these first so
            gArrPerson(0, 0) = "IDofPerson"
            gArrPerson(1, 0) = "LevelOfHide"
            gArrPerson(2, 0) = "FamilyName"
            gArrPerson(3, 0) = "CustomFields"
            gArrPerson(4, 0) = "GivenNames"
            gArrPerson(5, 0) = "PlaceOfBirth"
            gArrPerson(6, 0) = "Sex"
            gArrPerson(7, 0) = "DateOfBirth"
            ' Columns 8 and 18 get no heading and are not filled from the XML.
            gArrPerson(9, 0) = "DateOfDeath"
            gArrPerson(10, 0) = "IDofFather"
            gArrPerson(11, 0) = "IDofMother"
            gArrPerson(12, 0) = "PlaceOfDeath"
            gArrPerson(13, 0) = "BriefNote"
            gArrPerson(14, 0) = "Notes"
            gArrPerson(15, 0) = "PrivateNotes"
            gArrPerson(16, 0) = "UUID"
            gArrPerson(17, 0) = "LastModified"

            xmldoc.Load(path)

            'read core data first
            xmlnode = xmldoc.DocumentElement.SelectNodes("person")
            maxI = xmlnode.Count
            i = 1
            For Each personnode As System.Xml.XmlNode In xmlnode
                ' The ID is taken positionally, so it must be the first attribute on the person
                ' element.
                gArrPerson(0, i) = personnode.Attributes(0).InnerText
                ' A missing tag makes SelectSingleNode return Nothing, and reading InnerText then
                ' raises error 91, which is reported below as wrong or missing tags.
                gArrPerson(2, i) = personnode.SelectSingleNode("FamilyName").InnerText
                gArrPerson(4, i) = personnode.SelectSingleNode("GivenNames").InnerText
                gArrPerson(5, i) = personnode.SelectSingleNode("PlaceOfBirth").InnerText
                gArrPerson(6, i) = personnode.SelectSingleNode("Sex").InnerText
                gArrPerson(7, i) = personnode.SelectSingleNode("DateOfBirth").InnerText
                gArrPerson(9, i) = personnode.SelectSingleNode("DateOfDeath").InnerText
                gArrPerson(10, i) = personnode.SelectSingleNode("IDofFather").InnerText
                gArrPerson(11, i) = personnode.SelectSingleNode("IDofMother").InnerText
                gArrPerson(12, i) = personnode.SelectSingleNode("PlaceOfDeath").InnerText
                gArrPerson(14, i) = personnode.SelectSingleNode("Notes").InnerText
                gArrPerson(16, i) = personnode.SelectSingleNode("UUID").InnerText
                gArrPerson(17, i) = personnode.SelectSingleNode("LastModified").InnerText
                'customers can decide which fields to display - these settings are stored here
                Dim subnode As System.Xml.XmlNode
                subnode = personnode.SelectSingleNode("DisplayOptions")
                gArrPerson(1, i) = subnode.SelectSingleNode("LevelOfHide").InnerText
                gArrPerson(13, i) = subnode.SelectSingleNode("BriefNote").InnerText
                gArrPerson(15, i) = subnode.SelectSingleNode("PrivateNotes").InnerText
                ' custom data
                gArrPerson(3, i) = Replace(personnode.SelectSingleNode("CustomFields").InnerXml, "><", ">" & vbCrLf & "<")

                i = i + 1
                If bUseProgressBar Then
                    If i <= maxI Then
                        ' i has already been advanced, so on the last person it is maxI + 1 and
                        ' the clamp applies.
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum * i / maxI
                    Else
                        Form1.ProgressBar1.Value = Form1.ProgressBar1.Maximum
                    End If
                    My.Application.DoEvents()    'allow it to process
                    If gbStop Then
                        ' Trims gArrPerson to the rows read and leaves gbStop set. ReadArray then
                        ' carries on with gbUseXML True.
                        ReDim Preserve gArrPerson(18, i - 1)
                        Exit Sub
                    End If
                End If
            Next

            ' i ends at count + 1, so 3 people give upper bound 3: rows 1 to 3 plus the heading
            ' row.
            ReDim Preserve gArrPerson(18, i - 1)

        Catch ex As Exception
            gbFailedRead = True
            ' Error 91 is the object-reference error raised by a missing tag or DisplayOptions
            ' node.
            If Err.Number = 91 Then
                MsgBox("The expected tags in your people.xml file are wrong or missing!", MsgBoxStyle.Exclamation, MB)
                MsgBox("To fix this you could correct the .xml file in " & gsFamilyPath & vbCrLf & _
                       "or copy your most recently saved files for that family to " & vbCrLf & gsFamilyPath, MsgBoxStyle.Information, MB)
            Else
                MsgBox(Err.Description & Err.Number)
            End If
        End Try
    End Sub 'ReadPersonXML

''' <summary>
''' Maps each alt-family UUID (column 16) to its row, starting at 1 to skip the heading row.
''' </summary>
Public Sub MakeAltFamilyDictionary()
        ' Cleared outside the Try, so stale entries are gone even if the build fails.
        dictAltFamilyRowFromUUID.Clear()
        Try
            For i = 1 To gArrPersonAltFamily.GetUpperBound(1)
                ' A row with no UUID is skipped, and for a duplicate UUID the earlier row is kept.
                If gArrPersonAltFamily(16, i) IsNot Nothing AndAlso Not dictAltFamilyRowFromUUID.ContainsKey(gArrPersonAltFamily(16, i)) Then
                    dictAltFamilyRowFromUUID.Add(gArrPersonAltFamily(16, i), i)
                End If
            Next i

        Catch ex As Exception
        End Try
    End Sub


End Module 'Module1
