' A stand-in for the OBNEDOR web site, for trying the program's Help and online jobs on this machine.
' It is not the real site. It listens on 127.0.0.1 only and:
'   GET  /<name>      answers with the text of the file <name> in its folder, as whoever runs it
'                     wrote it (latestversion.txt: the latest version, e.g. 1.2.0;
'                     message.txt: the admin message, empty for nothing new); 404 when missing.
'   POST /senderror   stores the error report it receives (where, description, number, version)
'                     as a new file errors\error-<time>.txt in its folder.
' Usage: mono OnlineSite.exe <folder> [port]   (port 8111 when not given)
Imports System.IO
Imports System.Net
Imports System.Text

Module Program

    Sub Main(ByVal args() As String)
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: mono OnlineSite.exe <folder> [port]")
            Environment.Exit(2)
        End If
        Dim sFolder As String = Path.GetFullPath(args(0))
        Dim sPort As String = If(args.Length > 1, args(1), "8111")
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & sPort & "/")
        listener.Start()
        Console.WriteLine("OBNEDOR web site stand-in on http://127.0.0.1:" & sPort & "/ serving " & sFolder)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Try
                Answer(context, sFolder)
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
            context.Response.Close()
        Loop
    End Sub

    Private Sub Answer(ByVal context As HttpListenerContext, ByVal sFolder As String)
        Dim sName As String = context.Request.Url.AbsolutePath.TrimStart("/"c)
        Dim sReply As String
        If context.Request.HttpMethod = "POST" And sName = "senderror" Then
            Dim sBody As String
            Using sr As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                sBody = sr.ReadToEnd()
            End Using
            Dim nvReport = Web.HttpUtility.ParseQueryString(sBody)
            Dim sb As New StringBuilder
            For Each sKey As String In nvReport.AllKeys
                sb.AppendLine(sKey & "=" & nvReport(sKey))
            Next
            Directory.CreateDirectory(Path.Combine(sFolder, "errors"))
            Dim sFile As String = Path.Combine(sFolder, "errors", "error-" & Format(Now, "yyyyMMdd-HHmmss-fff") & ".txt")
            File.WriteAllText(sFile, sb.ToString)
            Console.WriteLine("error report stored in " & sFile)
            sReply = "Stored " & Path.GetFileName(sFile)
        ElseIf context.Request.HttpMethod = "GET" And sName <> "" And sName.IndexOfAny(New Char() {"/"c, "\"c}) < 0 And File.Exists(Path.Combine(sFolder, sName)) Then
            sReply = File.ReadAllText(Path.Combine(sFolder, sName))
            Console.WriteLine("served " & sName)
        Else
            context.Response.StatusCode = 404
            sReply = "Not found: " & sName
            Console.WriteLine("404 " & context.Request.HttpMethod & " " & sName)
        End If
        Dim aBytes() As Byte = Encoding.UTF8.GetBytes(sReply)
        context.Response.ContentType = "text/plain; charset=utf-8"
        context.Response.ContentLength64 = aBytes.Length
        context.Response.OutputStream.Write(aBytes, 0, aBytes.Length)
    End Sub

End Module
