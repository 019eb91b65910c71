' Loads a family's XML data files into global two-dimensional string arrays, loads the
' comma-separated alternative-name lists, and reads a few key=value settings files. Each XML
' reader follows the same path: it builds a path from gsFilePath or gsFamilyPath, stops if the
' file is absent, sizes the array generously, puts column names in row 0, fills one row per
' matching node from row 1, then shrinks the array to the rows used. Every array keeps rows in its
' last dimension, because ReDim Preserve can only resize that one. Read failures set gbFailedRead
' and show a message instead of propagating. The settings readers use fixed file numbers 6, 7 and
' 8 with FileOpen/LineInput.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Xml
Partial Module Module1

    Public Sub ReadPersonXMLAltFamily(ByVal sFamily As String)
        ' Reads the people.xml file for the family name sFamily and puts data into global array gArrPersonAltFamily
        Try

            Dim xmlDoc As New XmlDocument() 'create an xml document object
            ' With no resolver, Load does not fetch external resources such as DTDs or entities
            ' that the file refers to.
            xmlDoc.XmlResolver = Nothing
            ' The file is families\<sFamily>\people.xml under gsFilePath, so sFamily must match a
            ' folder name; when the file is missing the sub returns before the ReDim and
            ' gArrPersonAltFamily keeps its earlier contents.
            Dim sIn As String = gsFilePath & "families\" & sFamily & "\people.xml"
            If Not File.Exists(sIn) Then Exit Sub
            ' Columns 0 to 18 and rows 0 to 150000; any earlier contents are discarded. Row 0
            ' holds column names, and columns 8 and 18 receive no values in this reader.
            ReDim gArrPersonAltFamily(18, 150000)

            'ID LevelOfHide FamilyName FirstNames Sex PlaceOfBirth DateOfBirth DateOfDeath CustomFields IDofFather IDofMother PlaceOfDeath BriefNote Notes PrivateNotes UUID LastModified
            gArrPersonAltFamily(0, 0) = "IDofPerson"
            gArrPersonAltFamily(1, 0) = "LevelOfHide"
            gArrPersonAltFamily(2, 0) = "FamilyName"
            gArrPersonAltFamily(3, 0) = "CustomFields"
            gArrPersonAltFamily(4, 0) = "GivenNames"
            gArrPersonAltFamily(5, 0) = "PlaceOfBirth"
            gArrPersonAltFamily(6, 0) = "Sex"
            gArrPersonAltFamily(7, 0) = "DateOfBirth"
            gArrPersonAltFamily(9, 0) = "DateOfDeath"
            gArrPersonAltFamily(10, 0) = "IDofFather"
            gArrPersonAltFamily(11, 0) = "IDofMother"
            gArrPersonAltFamily(12, 0) = "PlaceOfDeath"
            gArrPersonAltFamily(13, 0) = "BriefNote"
            gArrPersonAltFamily(14, 0) = "Notes"
            gArrPersonAltFamily(15, 0) = "PrivateNotes"
            gArrPersonAltFamily(16, 0) = "UUID"
            gArrPersonAltFamily(17, 0) = "LastModified"

            xmlDoc.Load(sIn) 'load the file.
            ' Only direct children of the root element named person are read, in document order,
            ' so row numbers follow file order.
            Dim llNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("person")
            Dim i As Integer = 1

            For Each llNode As XmlNode In llNodes
                ' The ID comes from the node's first attribute, whatever that attribute is called.
                gArrPersonAltFamily(0, i) = llNode.Attributes(0).InnerText
                gArrPersonAltFamily(2, i) = llNode.SelectSingleNode("FamilyName").InnerText
                gArrPersonAltFamily(4, i) = llNode.SelectSingleNode("GivenNames").InnerText
                gArrPersonAltFamily(5, i) = llNode.SelectSingleNode("PlaceOfBirth").InnerText
                gArrPersonAltFamily(6, i) = llNode.SelectSingleNode("Sex").InnerText
                gArrPersonAltFamily(7, i) = llNode.SelectSingleNode("DateOfBirth").InnerText
                gArrPersonAltFamily(9, i) = llNode.SelectSingleNode("DateOfDeath").InnerText
                gArrPersonAltFamily(10, i) = llNode.SelectSingleNode("IDofFather").InnerText
                gArrPersonAltFamily(11, i) = llNode.SelectSingleNode("IDofMother").InnerText
                gArrPersonAltFamily(12, i) = llNode.SelectSingleNode("PlaceOfDeath").InnerText
                gArrPersonAltFamily(14, i) = llNode.SelectSingleNode("Notes").InnerText
                gArrPersonAltFamily(16, i) = llNode.SelectSingleNode("UUID").InnerText
                gArrPersonAltFamily(17, i) = llNode.SelectSingleNode("LastModified").InnerText

                Dim xnList As XmlNode
                ' If a person has no DisplayOptions element, xnList is Nothing and the next line
                ' raises error 91, which the Catch below reports as a tag problem.
                xnList = llNode.SelectSingleNode("DisplayOptions")

                gArrPersonAltFamily(1, i) = xnList.SelectSingleNode("LevelOfHide").InnerText
                gArrPersonAltFamily(13, i) = xnList.SelectSingleNode("BriefNote").InnerText
                gArrPersonAltFamily(15, i) = xnList.SelectSingleNode("PrivateNotes").InnerText
                ' Child elements of CustomFields are split onto separate lines, e.g.
                ' "<a>1</a><b>2</b>" becomes "<a>1</a>" CRLF "<b>2</b>".
                gArrPersonAltFamily(3, i) = Replace(llNode.SelectSingleNode("CustomFields").InnerXml, "><", ">" & vbCrLf & "<")
                i += 1
            Next
            ' i is one past the last filled row, so with three person nodes i ends at 4 and the
            ' array becomes (18, 3): header row 0 plus rows 1 to 3.
            ReDim Preserve gArrPersonAltFamily(18, i - 1)

        Catch ex As Exception
            ' Rows filled before the failure stay in the array at its full size, so gbFailedRead
            ' is the signal that the data is incomplete.
            gbFailedRead = True
            ' Error 91 occurs when SelectSingleNode finds no element and returns Nothing, and
            ' InnerText is then read from it.
            If Err.Number = 91 Then
                MsgBox("The expected tags in your people.xml file are wrong or missing!", MsgBoxStyle.Exclamation, MB)
            Else
                MsgBox(Err.Description & Err.Number)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the row through dictAltFamilyRowFromUUID and joins GivenNames (column 4) and
    ''' FamilyName (column 2) with a space; an unknown UUID, or any exception, gives an empty
    ''' string.
    ''' </summary>
    Public Function GetAltFamilyPersonFromUUID(ByVal sUUID As String) As String
        GetAltFamilyPersonFromUUID = ""
        Try
            Dim i As Integer
            If dictAltFamilyRowFromUUID.TryGetValue(sUUID, i) Then
                GetAltFamilyPersonFromUUID = gArrPersonAltFamily(4, i) & " " & gArrPersonAltFamily(2, i)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' An unknown UUID returns 0, which is the header row, so callers must read 0 as not found
    ''' rather than as a person.
    ''' </summary>
    Public Function GetAltFamilyPersonRowFromUUID(ByVal sUUID As String) As Integer
        GetAltFamilyPersonRowFromUUID = 0
        Try
            Dim i As Integer
            If dictAltFamilyRowFromUUID.TryGetValue(sUUID, i) Then
                GetAltFamilyPersonRowFromUUID = i
            End If
        Catch ex As Exception

        End Try
    End Function

    Public Sub ReadMarriageXML()
        ' Reads the marriages.xml file and puts data into global array gArrMarriage
        Try

            Dim xmlDoc As New XmlDocument() 'create an xml document object
            xmlDoc.XmlResolver = Nothing
            ' Unlike the person reader, this path is taken directly from gsFamilyPath, which is
            ' expected to end with a separator.
            Dim sIn As String = gsFamilyPath & "marriages.xml"

            ' gbUseXML records only whether this file exists; each reader here overwrites it, so
            ' its value reflects the last reader that reached this kind of check.
            If Not File.Exists(sIn) Then
                gbUseXML = False
                Exit Sub
            Else
                gbUseXML = True
            End If

            ' Columns 0 to 7 and up to 100000 marriages; column 7 gets no value in this reader.
            ReDim gArrMarriage(7, 100000)
            gArrMarriage(0, 0) = "IDofMarriage"
            gArrMarriage(1, 0) = "MaleID"
            gArrMarriage(2, 0) = "FemaleID"
            gArrMarriage(3, 0) = "DateOfMarriage"
            gArrMarriage(4, 0) = "EndOfMarriage"
            gArrMarriage(5, 0) = "Notes"
            gArrMarriage(6, 0) = "LastModified"

            xmlDoc.Load(sIn) 'load the file.
            Dim llNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("marriage")
            Dim i As Integer = 1

            For Each llNode As XmlNode In llNodes
                ' The marriage ID is read from the first attribute, as in the person reader.
                gArrMarriage(0, i) = llNode.Attributes(0).InnerText
                gArrMarriage(1, i) = llNode.SelectSingleNode("MaleID").InnerText
                gArrMarriage(2, i) = llNode.SelectSingleNode("FemaleID").InnerText
                gArrMarriage(3, i) = llNode.SelectSingleNode("DateOfMarriage").InnerText
                gArrMarriage(4, i) = llNode.SelectSingleNode("EndOfMarriage").InnerText
                gArrMarriage(5, i) = llNode.SelectSingleNode("Notes").InnerText
                gArrMarriage(6, i) = llNode.SelectSingleNode("LastModified").InnerText
                i += 1
            Next
            ' Shrinks to header plus one row per marriage node; with no nodes the array becomes
            ' (7, 0), holding only the header.
            ReDim Preserve gArrMarriage(7, i - 1)

        Catch ex As Exception
            ' After a failure, earlier rows stay filled and the array remains at its full size.
            gbFailedRead = True
            If Err.Number = 91 Then
                MsgBox("An expected tag in your marriages.xml file is wrong or missing!", MsgBoxStyle.Exclamation, MB)
                MsgBox("To fix this you could correct the .xml file in " & gsFamilyPath _
                    & vbCrLf & "or copy your most recently saved files for that family to " & vbCrLf & gsFamilyPath, MsgBoxStyle.Information, MB)
            Else
                MsgBox(Err.Description & Err.Number)
            End If
        End Try
    End Sub

    Public Sub ReadOtherXML()
        ' Reads the associations.xml file and puts data into global array gArrOther
        Try
            Dim xmlDoc As New XmlDocument() 'create an xml document object
            xmlDoc.XmlResolver = Nothing
            Dim sIn As String = gsFamilyPath & "associations.xml"
            ' Same existence rule as the marriage reader: a missing file clears gbUseXML and
            ' leaves gArrOther unchanged.
            If Not File.Exists(sIn) Then
                gbUseXML = False
                Exit Sub
            End If
            gbUseXML = True
            ' Column 6 is never written here, and LastModified goes in column 7, unlike the
            ' marriage array, where it is column 6.
            ReDim gArrOther(7, 100000)
            gArrOther(0, 0) = "IDofAssociation"
            gArrOther(1, 0) = "LeftID"
            gArrOther(2, 0) = "RightID"
            gArrOther(3, 0) = "DateOfAssociation"
            gArrOther(4, 0) = "EndOfAssociation"
            gArrOther(5, 0) = "Notes"
            gArrOther(7, 0) = "LastModified"

            xmlDoc.Load(sIn) 'load the file.
            Dim llNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("association")
            Dim i As Integer = 1

            For Each llNode As XmlNode In llNodes
                gArrOther(0, i) = llNode.Attributes(0).InnerText
                gArrOther(1, i) = llNode.SelectSingleNode("LeftID").InnerText
                gArrOther(2, i) = llNode.SelectSingleNode("RightID").InnerText
                gArrOther(3, i) = llNode.SelectSingleNode("DateOfAssociation").InnerText
                gArrOther(4, i) = llNode.SelectSingleNode("EndOfAssociation").InnerText
                gArrOther(5, i) = llNode.SelectSingleNode("Notes").InnerText
                gArrOther(7, i) = llNode.SelectSingleNode("LastModified").InnerText
                i += 1
            Next
            ' Trimmed to header plus one row per association node, as in the other readers.
            ReDim Preserve gArrOther(7, i - 1)

        Catch ex As Exception
            gbFailedRead = True
            If Err.Number = 91 Then
                MsgBox("The expected tags in your associations.xml file are wrong or missing!", MsgBoxStyle.Exclamation, MB)
                MsgBox("To fix this you could correct the .xml file in " & gsFamilyPath _
                    & vbCrLf & "or copy your most recently saved files for that family to " & vbCrLf & gsFamilyPath, MsgBoxStyle.Information, MB)
            Else
                MsgBox(Err.Description & Err.Number)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads sources.xml into gArrSource, then linkpeoplesources.xml into gArrLinkPersonSource, in
    ''' that order, sharing one XmlDocument and one error handler.
    ''' </summary>
    Public Sub ReadSourceXML()
        Try
            Dim xmlDoc As New XmlDocument() 'create an xml document object
            xmlDoc.XmlResolver = Nothing
            Dim sIn As String = gsFamilyPath & "sources.xml"

            If Not File.Exists(sIn) Then
                gbUseXML = False
                Exit Sub
            Else
                gbUseXML = True
            End If

            ' Columns 0 to 3 with room for 10000 sources; row 0 is the header.
            ReDim gArrSource(3, 10000)
            gArrSource(0, 0) = "SourceID"
            gArrSource(1, 0) = "SourcePath"
            gArrSource(2, 0) = "Text"
            gArrSource(3, 0) = "LastModified"

            xmlDoc.Load(sIn) 'load the file.
            Dim llNodes As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("source")
            Dim i As Integer = 1

            For Each llNode As XmlNode In llNodes
                ' The source ID comes from the node's first attribute.
                gArrSource(0, i) = llNode.Attributes(0).InnerText
                gArrSource(1, i) = llNode.SelectSingleNode("SourcePath").InnerText
                gArrSource(2, i) = llNode.SelectSingleNode("Text").InnerText
                gArrSource(3, i) = llNode.SelectSingleNode("LastModified").InnerText
                i += 1
            Next
            ReDim Preserve gArrSource(3, i - 1)

            ' If the link file is missing, gArrSource is already loaded but gbUseXML ends up False
            ' and gArrLinkPersonSource is left as it was.
            sIn = gsFamilyPath & "linkpeoplesources.xml"
            If Not File.Exists(sIn) Then
                gbUseXML = False
                Exit Sub
            Else
                gbUseXML = True
            End If

            ReDim gArrLinkPersonSource(3, 10000)
            gArrLinkPersonSource(0, 0) = "PersonID"
            gArrLinkPersonSource(1, 0) = "SourceID"
            gArrLinkPersonSource(2, 0) = "Comment"
            gArrLinkPersonSource(3, 0) = "LastModified"

            ' Load replaces the whole content of the reused XmlDocument, so no nodes from
            ' sources.xml remain.
            xmlDoc.Load(sIn) 'load the file.
            llNodes = xmlDoc.DocumentElement.SelectNodes("link")
            i = 1

            For Each llNode As XmlNode In llNodes
                ' Link nodes carry no ID attribute; each row pairs a PersonID with a SourceID plus
                ' a comment.
                gArrLinkPersonSource(0, i) = llNode.SelectSingleNode("PersonID").InnerText
                gArrLinkPersonSource(1, i) = llNode.SelectSingleNode("SourceID").InnerText
                gArrLinkPersonSource(2, i) = llNode.SelectSingleNode("Comment").InnerText
                gArrLinkPersonSource(3, i) = llNode.SelectSingleNode("LastModified").InnerText
                i += 1
            Next
            ReDim Preserve gArrLinkPersonSource(3, i - 1)

        Catch ex As Exception
            ' The message names both files because the handler cannot tell which of the two loops
            ' failed.
            gbFailedRead = True
            If Err.Number = 91 Then
                MsgBox("The expected tags in sources.xml or linkpeoplesources.xml are wrong or missing!", MsgBoxStyle.Exclamation, MB)
                MsgBox("To fix this you could correct the .xml file in " & gsFamilyPath _
                    & vbCrLf & "or copy your most recently saved files for that family to " & vbCrLf & gsFamilyPath, MsgBoxStyle.Information, MB)
            Else
                MsgBox(Err.Description & Err.Number)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Loads one comma-separated alternative-names file into a two-column array chosen by sType
    ''' ("Given", "Family" or "Place"); any other value does nothing.
    ''' </summary>
    Public Sub ReadAltArray(ByVal sType As String)

        Try

            ' This initial value is always replaced by a file path in the matching Case.
            Dim c As String = "Given"
            Dim row As Integer
            Dim col As Integer
            Select Case sType
                Case "Given"

                    c = gsFilePath & "families\names-given.xyt"

                    If Not File.Exists(c) Then
                        ' When the file does not exist, CreateEmptyAltNames is called with the
                        ' lower-case kind, and garrNamesGiven is not touched here.
                        CreateEmptyAltNames("given")
                    Else
                        row = 0
                        ' TextFieldParser splits each line on commas and handles quoted fields, so
                        ' a quoted name may contain a comma.
                        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(c, System.Text.Encoding.Default)
                            MyReader.TextFieldType = FileIO.FieldType.Delimited
                            MyReader.SetDelimiters(",")
                            Dim currentRow As String()

                            'Loop through all lines in the file. If the end of the file is reached, then an empty string is returned for the line.
                            ReDim garrNamesGiven(1, 0)
                            ' row is the index of the row being filled; the array always has one
                            ' spare row at index row.
                            While Not MyReader.EndOfData
                                Try
                                    'Read in a line, and parse its fields.
                                    currentRow = MyReader.ReadFields()

                                    col = 0
                                    Dim currentField As String
                                    'Loop through each field in the line
                                    For Each currentField In currentRow
                                        garrNamesGiven(col, row) = currentField
                                        ' Only the first two fields of a line are kept (columns 0
                                        ' and 1); further fields are ignored, and a one-field line
                                        ' leaves column 1 as Nothing.
                                        If col >= 1 Then Exit For
                                        col += 1
                                    Next

                                    'In case the line is too long or in any other case where the file cannot be parsed properly where we are, then handle the exception. 
                                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                    ' row is still advanced after a malformed line, so that line's
                                    ' row stays empty in the array.
                                    MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                                End Try

                                row += 1
                                ' Grows the array by one row per line read, keeping the spare row
                                ' for the next line.
                                ReDim Preserve garrNamesGiven(1, row)
                            End While
                        End Using
                        ' Drops the spare row: after three lines row is 3, the array is (1, 3),
                        ' and this shrinks it to (1, 2) with rows 0 to 2.
                        ReDim Preserve garrNamesGiven(1, row - 1)
                    End If
                Case "Family"
                    ' Same procedure as the given-names case, filling garrNamesFamily from
                    ' names-family.xyt.
                    c = gsFilePath & "families\names-family.xyt"

                    If Not File.Exists(c) Then
                        CreateEmptyAltNames("family")
                    Else
                        row = 0
                        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(c, System.Text.Encoding.Default)
                            MyReader.TextFieldType = FileIO.FieldType.Delimited
                            MyReader.SetDelimiters(",")
                            Dim currentRow As String()

                            'Loop through all lines in the file. If the end of the file is reached, then an empty string is returned for the line.
                            ReDim garrNamesFamily(1, 0)
                            While Not MyReader.EndOfData
                                Try
                                    'Read in a line, and parse its fields.
                                    currentRow = MyReader.ReadFields()

                                    col = 0
                                    Dim currentField As String
                                    'Loop through each field in the line
                                    For Each currentField In currentRow
                                        ' Keeps at most two fields per line, as in the given-names
                                        ' case.
                                        garrNamesFamily(col, row) = currentField
                                        If col >= 1 Then Exit For
                                        col += 1
                                    Next

                                    'In case the line is too long or in any other case where the file cannot be parsed 
                                    'properly where we are, then handle the exception. 

                                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                    MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                                End Try

                                row += 1
                                ReDim Preserve garrNamesFamily(1, row)
                            End While
                        End Using
                        ' Removes the spare row left after the last line.
                        ReDim Preserve garrNamesFamily(1, row - 1)
                    End If
                Case "Place"
                    ' Same procedure again, filling garrNamesPlace from names-place.xyt.
                    c = gsFilePath & "families\names-place.xyt"

                    If Not File.Exists(c) Then
                        CreateEmptyAltNames("place")
                    Else
                        row = 0
                        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(c, System.Text.Encoding.Default)
                            MyReader.TextFieldType = FileIO.FieldType.Delimited
                            MyReader.SetDelimiters(",")
                            Dim currentRow As String()

                            'Loop through all lines in the file. If the end of the file is reached, then an empty string is returned for the line.
                            ReDim garrNamesPlace(1, 0)
                            While Not MyReader.EndOfData
                                Try
                                    'Read in a line, and parse its fields.
                                    currentRow = MyReader.ReadFields()

                                    col = 0
                                    'Loop through each field in the line
                                    Dim currentField As String
                                    For Each currentField In currentRow
                                        garrNamesPlace(col, row) = currentField
                                        If col >= 1 Then Exit For
                                        col += 1
                                    Next

                                    'In case the line is too long or in any other case where the file cannot be parsed 
                                    'properly where we are, then handle the exception. 

                                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                                    MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                                End Try

                                row += 1
                                ReDim Preserve garrNamesPlace(1, row)
                            End While
                        End Using
                        ' Removes the spare row left after the last line.
                        ReDim Preserve garrNamesPlace(1, row - 1)
                    End If
            End Select

        Catch ex As Exception
            ' Errors other than malformed lines, such as I/O failures, end the load here, and the
            ' array keeps whatever rows it had.
            MsgBox("AltArray: " & Err.Description, , MB)
        End Try


    End Sub

    ''' <summary>
    ''' Returns -1 for empty, non-numeric or negative text, otherwise the value as Integer; e.g.
    ''' "42" gives 42, "-3" gives -1, "abc" gives -1.
    ''' </summary>
    Public Function GetInteger(ByVal txt As String) As Integer
        GetInteger = -1
        If txt = "" Then
        ElseIf IsNumeric(txt) Then
            Try
                ' CInt rounds fractional text to the nearest even integer at .5, so "2.5" gives 2
                ' and "3.5" gives 4.
                Dim i As Integer = CInt(txt)
                If i > -1 Then GetInteger = i
            Catch ex As InvalidCastException

            End Try
        End If

    End Function

    ''' <summary>
    ''' Returns the trimmed value of the last "Check=" line in update.cnf, or the default below when
    ''' the file or key is absent.
    ''' </summary>
    Public Function CheckUpdate() As String

        Dim sUpdateConfigFile As String = gsFilePath & "update.cnf"
        CheckUpdate = "20171019"
        Try
            If File.Exists(sUpdateConfigFile) Then
                FileOpen(7, sUpdateConfigFile, OpenMode.Input)
                Dim sInputLine As String
                Dim pos As Integer
                Dim sFieldName As String
                While Not EOF(7)
                    sInputLine = LineInput(7)
                    ' pos > 1 requires at least one character before the first "=", so lines that
                    ' start with "=" or contain none are skipped.
                    pos = InStr(1, sInputLine, "=")
                    If pos > 1 Then
                        sFieldName = Mid(sInputLine, 1, pos - 1)
                        Select Case sFieldName
                            Case "Check"
                                ' Everything after the first "=" is the value, so a later "Check"
                                ' line overrides an earlier one.
                                CheckUpdate = Trim(Mid(sInputLine, pos + 1))
                            Case Else
                                'Ignore
                        End Select
                    End If
                End While
                FileClose(7)
            End If
        Catch ex As Exception
            ' Error 13 (type mismatch) closes file 7 and returns whatever value was found so far.
            If Err.Number = 13 Then
                FileClose(7)
                Exit Function
            Else
                MsgBox(Err.Description, , Err.Number)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Returns the number on the last "Last=" line of message.cnf as a Long, or 0 when the file or
    ''' key is absent.
    ''' </summary>
    Public Function CheckLastMessage() As Long
        CheckLastMessage = 0
        Dim sMessageConfigFile As String = gsFilePath & "message.cnf"
        Try
            If File.Exists(sMessageConfigFile) Then
                FileOpen(8, sMessageConfigFile, OpenMode.Input)
                Dim sInputLine As String
                Dim pos As Integer
                Dim sFieldName As String
                While Not EOF(8)
                    sInputLine = LineInput(8)
                    pos = InStr(1, sInputLine, "=")
                    If pos > 1 Then
                        sFieldName = Mid(sInputLine, 1, pos - 1)
                        Select Case sFieldName
                            Case "Last"
                                ' A value that is not numeric makes CLng raise error 13, handled
                                ' below.
                                CheckLastMessage = CLng(Trim(Mid(sInputLine, pos + 1)))
                            Case Else
                                'Ignore
                        End Select
                    End If
                End While
                FileClose(8)
            End If
        Catch ex As Exception
            ' Type mismatch closes file 8 and returns the value read so far, 0 if no earlier
            ' "Last" line was valid.
            If Err.Number = 13 Then
                FileClose(8)
                Exit Function
            Else
                FileClose(8)
                MsgBox(Err.Description, , Err.Number)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Sets gbTopmost from the "Topmost=" line of topmost.cnf, using file number 6.
    ''' </summary>
    Public Sub GetTopmost()
        Dim sFileName As String = gsFilePath & "topmost.cnf"
        Try
            ' Reset first, so a missing file or missing key leaves gbTopmost False.
            gbTopmost = False
            If File.Exists(sFileName) Then
                FileOpen(6, sFileName, OpenMode.Input)
                Dim sInputLine As String
                Dim pos As Integer
                Dim sFieldName As String
                While Not EOF(6)
                    sInputLine = LineInput(6)
                    pos = InStr(1, sInputLine, "=")
                    If pos > 1 Then
                        sFieldName = Mid(sInputLine, 1, pos - 1)
                        Select Case sFieldName
                            Case "Topmost"
                                ' CBool accepts "True" or "False" text and numbers, where any
                                ' nonzero number gives True; other text raises an error handled
                                ' below.
                                gbTopmost = CBool(Trim(Mid(sInputLine, pos + 1)))
                            Case Else
                                'Ignore
                        End Select
                    End If
                End While
                FileClose(6)
            End If

        Catch ex As Exception
            ' On any error the file is closed and gbTopmost keeps the value it had when the error
            ' occurred.
            FileClose(6)
            MsgBox(Err.Description)
        End Try

    End Sub

End Module
