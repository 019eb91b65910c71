Imports System.IO

''' <summary>
''' The program's questions to its web site: the latest version, the admin message, and error
''' reports. The site's address is the WebSite line of website.cnf, else the maker's site.
''' </summary>
Module modOnline

    Public Function GetWebSite() As String
        ' A missing file or key keeps the maker's site. The address must end with "/" since the
        ' page names are joined to it directly.
        GetWebSite = "https://kinroots.example/"
        Dim sFileName As String = gsFilePath & "website.cnf"
        If File.Exists(sFileName) Then
            Dim pos As Integer
            For Each sInputLine As String In File.ReadAllLines(sFileName)
                pos = InStr(1, sInputLine, "=")
                If pos > 1 Then
                    If Mid(sInputLine, 1, pos - 1) = "WebSite" Then GetWebSite = Trim(Mid(sInputLine, pos + 1))
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Returns the text of a page of the web site, or posts sForm (name=value pairs joined by
    ''' "&amp;") to it when given. Failures throw to the caller.
    ''' </summary>
    Private Function AskWebSite(ByVal sPage As String, Optional ByVal sForm As String = "") As String
        Dim request As Net.HttpWebRequest = CType(Net.WebRequest.Create(GetWebSite() & sPage), Net.HttpWebRequest)
        request.Timeout = 10000
        If sForm <> "" Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Dim aBytes() As Byte = System.Text.Encoding.UTF8.GetBytes(sForm)
            request.ContentLength = aBytes.Length
            Using sRequest As Stream = request.GetRequestStream()
                sRequest.Write(aBytes, 0, aBytes.Length)
            End Using
        End If
        Using response As Net.WebResponse = request.GetResponse()
            Using sr As New StreamReader(response.GetResponseStream())
                Return sr.ReadToEnd()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Runs on a worker thread (and in the About box), so it shows nothing and only returns text.
    ''' "click here" stands at characters 51 to 60 of the newer-version text, where fCheckVersion
    ''' puts its link.
    ''' </summary>
    Public Function IsLatestVersion() As String
        Try
            Dim sLatest As String = AskWebSite("latestversion.txt").Trim()
            If New Version(sLatest) > My.Application.Info.Version Then
                Return "A newer version of OBNEDOR is available. To get it click here." & vbCrLf & _
                    "Latest version: " & sLatest & vbCrLf & "Your version: " & My.Application.Info.Version.ToString
            Else
                Return "You are using the latest version"
            End If
        Catch ex As Exception
            Return "Unable to check for the latest version: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The site's current message. An empty message means nothing new, returned as "20110101".
    ''' </summary>
    Public Function IsMessage() As String
        Try
            Dim sMessage As String = AskWebSite("message.txt")
            If sMessage.Trim() = "" Then Return "20110101"
            Return sMessage
        Catch ex As Exception
            Return "Unable to check for messages: " & ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Called once the user has agreed to send the error: only where it happened, its description
    ''' and number, and the program's version go.
    ''' </summary>
    Public Sub SendError(ByVal sWhere As String, ByVal sDescription As String, ByVal iNumber As Integer)
        Try
            AskWebSite("senderror", "where=" & Uri.EscapeDataString(sWhere) & _
                "&description=" & Uri.EscapeDataString(sDescription) & _
                "&number=" & iNumber & _
                "&version=" & Uri.EscapeDataString(My.Application.Info.Version.ToString))
        Catch ex As Exception
            MsgBox("Unable to send the error report." & vbCrLf & Err.Description, , "OBNEDOR")
        End Try
    End Sub

End Module
