Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing.Image
Partial Public Class fDialogueExport
	Inherits System.Windows.Forms.Form

	Dim m_bIEAdviceShown As Boolean

	''' <summary>
	''' Opens the saved chart in the browser named in browser.cnf, defaulting to Firefox. With no
	''' config file or an empty browser value, it asks the user to choose one and returns without
	''' opening anything.
	''' </summary>
	Private Sub ReadInBrowser(ByVal sPathOut As String)

		Try
			Dim bDone As Boolean
			Dim sGetBrow As String
			Dim sBrowser As String
			sBrowser = "Firefox"

			If File.Exists(gsFilePath & "browser.cnf") Then
				FileOpen(1, gsFilePath & "browser.cnf", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
				Do Until EOF(1)
					sGetBrow = LineInput(1)
					Dim line As Integer
					' Only lines with a non-empty key before the first '=' count. For "Browser =
					' Chrome" the key "Browser " contains "Browser" and the value trims to
					' "Chrome". If several lines match, the last one wins.
					line = InStr(1, sGetBrow, "=")
					If line > 1 Then
						If InStr(Mid(sGetBrow, 1, line - 1), "Browser") <> 0 Then sBrowser = Trim(Mid(sGetBrow, line + 1))
					End If
				Loop
				FileClose(1)
				' Only an explicit empty value such as "Browser=" reaches this. A file with no
				' Browser line keeps the Firefox default.
				If sBrowser = "" Then
					MsgBox("You need to select a preferred browser before you can print. Click OK and choose a browser.", MsgBoxStyle.OkOnly, "Browser Choice")
					Form1.ChooseBrowser()
					' The chart is already saved, but nothing is opened on this run; the export
					' has to be repeated after a browser is chosen.
					Exit Sub
				End If
			Else 'must be after a new installation
				MsgBox("You need to select a preferred browser before you can print. Click OK and choose a browser.", MsgBoxStyle.OkOnly, "Browser Choice")
				Form1.ChooseBrowser()
				Exit Sub
			End If

			' Names must match these spellings exactly. Any other value falls through to the
			' Firefox launch below.
			Select Case sBrowser
				Case "Firefox"
					' The path is wrapped in quotes so a path containing spaces reaches the
					' browser as one argument.
					System.Diagnostics.Process.Start("firefox", """" & "file:///" & sPathOut & """")
					bDone = True
				Case "Opera"
					System.Diagnostics.Process.Start("opera", """" & "file:///" & sPathOut & """")
					bDone = True
				Case "Chrome"
					System.Diagnostics.Process.Start("chrome", """" & "file:///" & sPathOut & """")
					bDone = True
				Case "Safari"
					System.Diagnostics.Process.Start("safari", """" & "file:///" & sPathOut & """")
					bDone = True
				Case "Internet Explorer"
					' m_bIEAdviceShown lives on the form instance, so this advice appears once while this form
					' instance exists.
					If Not m_bIEAdviceShown Then
						MsgBox("Internet Explorer is not recommended here:" & vbNewLine & "it gives unsatisfactory results." & vbNewLine & "Chrome, Safari, Firefox and Opera are better.", MsgBoxStyle.Information, "XY Family Tree Advice")
						m_bIEAdviceShown = True
					End If
					System.Diagnostics.Process.Start("iexplore", """" & "file:///" & sPathOut & """")
					bDone = True
			End Select

			If Not bDone Then
				System.Diagnostics.Process.Start("firefox", "file:///" & """" & sPathOut & """")
				bDone = True
			End If
			If bDone Then Exit Sub

			System.Diagnostics.Process.Start("opera", "file:///" & """" & sPathOut & """")
			bDone = True
			If bDone Then Exit Sub

			System.Diagnostics.Process.Start("chrome", "file:///" & """" & sPathOut & """")
			bDone = True
			If bDone Then Exit Sub

			If Not m_bIEAdviceShown Then
				MsgBox("Internet Explorer is not recommended here:" & vbNewLine & "it gives unsatisfactory results." & vbNewLine & "Chrome, Safari, Firefox and Opera are better." & vbNewLine & "Use Tools > Options > Browser to set the default browser for XY Family Tree", MsgBoxStyle.Information, "XY Advice")
				m_bIEAdviceShown = True
			End If
			System.Diagnostics.Process.Start("file:///" & sPathOut)

		Catch ex As Exception
			' Error number 5 is taken as the chosen browser failing to start. Any other error
			' shows its own text, with its number as the caption.
			If Err.Number = 5 Then
				MsgBox("It seems that your selected browser does not work here." & vbCrLf & "Please choose another from Tools > Options > Browser")
			Else
				MsgBox(Err.Description, MsgBoxStyle.OkOnly, Err.Number)
			End If
		End Try

	End Sub
	''' <summary>
	''' sHTM is the template file name under templates\. It also ends the saved file name, so each
	''' template gives its own file per person.
	''' </summary>
	Private Sub ExportHTM(ByVal sHTM As String)

        Try
            Dim Ancestor(,) As Integer
            ' Generation g holds 2^(g-1) people: 1, 2, 4, 8, 16 and 32 for rows 1 to 6, hence the
            ' bound 32. The array from MakeAncestorArray replaces this one, so it must itself
            ' reach (6, 32) or the lookups below throw and the catch shows the message.
            ReDim Ancestor(6, 32)
            Ancestor = MakeAncestorArray(6)
            Dim sTempFileLocation As String
            sTempFileLocation = gsFilePath & "templates\" & sHTM
            If Not My.Computer.FileSystem.FileExists(sTempFileLocation) Then
                MsgBox("Your template file is missing. XY cannot show this output.")
                Exit Sub
            End If
            FileOpen(1, sTempFileLocation, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
            Dim sHTMLIn As String = ""
            Dim sHTMLOut As String = ""

            Do Until EOF(1)
                sHTMLIn = LineInput(1)
                ' LineInput drops the line endings and the lines are joined with nothing between
                ' them, so the output is one long line. A template line ending in a word runs into
                ' the first word of the next line, and a placeholder split across two lines still
                ' matches once joined.
                sHTMLOut = sHTMLOut & sHTMLIn
            Loop
            ' File number 1 must be closed here, before ReadInBrowser runs. ReadInBrowser opens
            ' browser.cnf under the same number 1, and FileOpen fails on a number that is still
            ' open.
            FileClose(1)
            'Map the tables ons the new page 
            'Replace "Document Title" in the template with the focal person i.e. Ann Smith
            'Replace "Focal Person" with Ann Smith.
            Dim sTitle As String = "XY Tree"
            ' Ancestor(1, 1) is the focal person. The same title later becomes the start of the
            ' saved file name.
            sTitle = getTitleFromID(Ancestor(1, 1))
            sHTMLOut = Replace(sHTMLOut, "Document Title", sTitle)        'The title of the output doc that appears when no tab is shown - not necessarily the file name 
            sHTMLOut = Replace(sHTMLOut, "Focal Person", getPersonFromID(Ancestor(1, 1), False, True, False, 40, True, 1, True))           'The first heading after the Focal Person box
            ' Every placeholder carries a two-digit index, so none is the start of another
            ' ("aaag6_01" against "aaag6_10"). An unpadded "aaag6_1" would also hit inside
            ' "aaag6_10". Replace changes every occurrence, so a box may appear more than once in
            ' a template.
            sHTMLOut = Replace(sHTMLOut, "aaag1_01", getPersonFromID(Ancestor(1, 1), True, False, False, 40, True, 1, True))   'The name to go in the focal person box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag2_01", getPersonFromID(Ancestor(2, 1), True, False, False, 40, True, 1, True))   'The name to go in the 1st parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag2_02", getPersonFromID(Ancestor(2, 2), True, False, False, 40, True, 1, True))   'The name to go in the 2nd parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag3_01", getPersonFromID(Ancestor(3, 1), True, False, False, 40, True, 1, True))   'The name to go in the 1st g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag3_02", getPersonFromID(Ancestor(3, 2), True, False, False, 40, True, 1, True))   'The name to go in the 2nd g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag3_03", getPersonFromID(Ancestor(3, 3), True, False, False, 40, True, 1, True))   'The name to go in the 3rd g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag3_04", getPersonFromID(Ancestor(3, 4), True, False, False, 40, True, 1, True))   'The name to go in the 4th g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_01", getPersonFromID(Ancestor(4, 1), True, False, False, 40, True, 1, True))   'The name to go in the 1st g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_02", getPersonFromID(Ancestor(4, 2), True, False, False, 40, True, 1, True))   'The name to go in the 2nd g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_03", getPersonFromID(Ancestor(4, 3), True, False, False, 40, True, 1, True))   'The name to go in the 3rd g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_04", getPersonFromID(Ancestor(4, 4), True, False, False, 40, True, 1, True))   'The name to go in the 4th g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_05", getPersonFromID(Ancestor(4, 5), True, False, False, 40, True, 1, True))   'The name to go in the 5th g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_06", getPersonFromID(Ancestor(4, 6), True, False, False, 40, True, 1, True))   'The name to go in the 6th g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_07", getPersonFromID(Ancestor(4, 7), True, False, False, 40, True, 1, True))   'The name to go in the 7th g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag4_08", getPersonFromID(Ancestor(4, 8), True, False, False, 40, True, 1, True))   'The name to go in the 8th g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            'etc
            sHTMLOut = Replace(sHTMLOut, "aaag5_01", getPersonFromID(Ancestor(5, 1), True, False, False, 40, True, 1, True))   'The name to go in the 1st g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_02", getPersonFromID(Ancestor(5, 2), True, False, False, 40, True, 1, True))   'The name to go in the 2nd g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_03", getPersonFromID(Ancestor(5, 3), True, False, False, 40, True, 1, True))   'The name to go in the 3rd g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_04", getPersonFromID(Ancestor(5, 4), True, False, False, 40, True, 1, True))   'The name to go in the 4th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_05", getPersonFromID(Ancestor(5, 5), True, False, False, 40, True, 1, True))   'The name to go in the 5th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_06", getPersonFromID(Ancestor(5, 6), True, False, False, 40, True, 1, True))   'The name to go in the 6th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_07", getPersonFromID(Ancestor(5, 7), True, False, False, 40, True, 1, True))   'The name to go in the 7th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_08", getPersonFromID(Ancestor(5, 8), True, False, False, 40, True, 1, True))   'The name to go in the 8th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            'etc
            sHTMLOut = Replace(sHTMLOut, "aaag5_09", getPersonFromID(Ancestor(5, 9), True, False, False, 40, True, 1, True))   'The name to go in the 9th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_10", getPersonFromID(Ancestor(5, 10), True, False, False, 40, True, 1, True))  'The name to go in the 10th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_11", getPersonFromID(Ancestor(5, 11), True, False, False, 40, True, 1, True))  'The name to go in the 11th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_12", getPersonFromID(Ancestor(5, 12), True, False, False, 40, True, 1, True))  'The name to go in the 12th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_13", getPersonFromID(Ancestor(5, 13), True, False, False, 40, True, 1, True))  'The name to go in the 13th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_14", getPersonFromID(Ancestor(5, 14), True, False, False, 40, True, 1, True))  'The name to go in the 14th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_15", getPersonFromID(Ancestor(5, 15), True, False, False, 40, True, 1, True))  'The name to go in the 15th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag5_16", getPersonFromID(Ancestor(5, 16), True, False, False, 40, True, 1, True))  'The name to go in the 16th g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            'etc
            sHTMLOut = Replace(sHTMLOut, "aaag6_01", getPersonFromID(Ancestor(6, 1), True, False, False, 40, True, 1, True))   'The name to go in the 1st g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_02", getPersonFromID(Ancestor(6, 2), True, False, False, 40, True, 1, True))   'The name to go in the 2nd g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_03", getPersonFromID(Ancestor(6, 3), True, False, False, 40, True, 1, True))   'The name to go in the 3rd g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_04", getPersonFromID(Ancestor(6, 4), True, False, False, 40, True, 1, True))   'The name to go in the 4th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_05", getPersonFromID(Ancestor(6, 5), True, False, False, 40, True, 1, True))   'The name to go in the 5th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_06", getPersonFromID(Ancestor(6, 6), True, False, False, 40, True, 1, True))   'The name to go in the 6th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_07", getPersonFromID(Ancestor(6, 7), True, False, False, 40, True, 1, True))   'The name to go in the 7th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_08", getPersonFromID(Ancestor(6, 8), True, False, False, 40, True, 1, True))   'The name to go in the 8th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_09", getPersonFromID(Ancestor(6, 9), True, False, False, 40, True, 1, True))   'The name to go in the 9th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_10", getPersonFromID(Ancestor(6, 10), True, False, False, 40, True, 1, True))  'The name to go in the 10th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_11", getPersonFromID(Ancestor(6, 11), True, False, False, 40, True, 1, True))  'The name to go in the 11th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_12", getPersonFromID(Ancestor(6, 12), True, False, False, 40, True, 1, True))  'The name to go in the 12th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_13", getPersonFromID(Ancestor(6, 13), True, False, False, 40, True, 1, True))  'The name to go in the 13th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_14", getPersonFromID(Ancestor(6, 14), True, False, False, 40, True, 1, True))  'The name to go in the 14th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_15", getPersonFromID(Ancestor(6, 15), True, False, False, 40, True, 1, True))  'The name to go in the 15th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_16", getPersonFromID(Ancestor(6, 16), True, False, False, 40, True, 1, True))  'The name to go in the 16th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_17", getPersonFromID(Ancestor(6, 17), True, False, False, 40, True, 1, True))  'The name to go in the 17th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_18", getPersonFromID(Ancestor(6, 18), True, False, False, 40, True, 1, True))  'The name to go in the 18th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_19", getPersonFromID(Ancestor(6, 19), True, False, False, 40, True, 1, True))  'The name to go in the 19th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_20", getPersonFromID(Ancestor(6, 20), True, False, False, 40, True, 1, True))  'The name to go in the 20th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_21", getPersonFromID(Ancestor(6, 21), True, False, False, 40, True, 1, True))  'The name to go in the 21st g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_22", getPersonFromID(Ancestor(6, 22), True, False, False, 40, True, 1, True))  'The name to go in the 22nd g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_23", getPersonFromID(Ancestor(6, 23), True, False, False, 40, True, 1, True))  'The name to go in the 23rd g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_24", getPersonFromID(Ancestor(6, 24), True, False, False, 40, True, 1, True))  'The name to go in the 24th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_25", getPersonFromID(Ancestor(6, 25), True, False, False, 40, True, 1, True))  'The name to go in the 25th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_26", getPersonFromID(Ancestor(6, 26), True, False, False, 40, True, 1, True))  'The name to go in the 26th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_27", getPersonFromID(Ancestor(6, 27), True, False, False, 40, True, 1, True))  'The name to go in the 27th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_28", getPersonFromID(Ancestor(6, 28), True, False, False, 40, True, 1, True))  'The name to go in the 28th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_29", getPersonFromID(Ancestor(6, 29), True, False, False, 40, True, 1, True))  'The name to go in the 29th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_30", getPersonFromID(Ancestor(6, 30), True, False, False, 40, True, 1, True))  'The name to go in the 30th g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_31", getPersonFromID(Ancestor(6, 31), True, False, False, 40, True, 1, True))  'The name to go in the 31st g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            sHTMLOut = Replace(sHTMLOut, "aaag6_32", getPersonFromID(Ancestor(6, 32), True, False, False, 40, True, 1, True))  'The name to go in the 32nd g-g-g-g-parent box and year (2010 - 1980) = a(Year of focal person)
            'etc

            Dim sTitleDate As String = sTitle

            Dim sCleanName As String
            ' ':' cannot stand in a Windows file name. A '\' or '/' left in would be read as a
            ' folder under my_files.
            sCleanName = Replace(sTitleDate, ":", " ")
            sCleanName = Replace(sCleanName, "/", "-")
            sCleanName = Replace(sCleanName, "\", "-")
            sCleanName = Replace(sCleanName, """", "'")
            sCleanName = Replace(sCleanName, "?", " ")
            sCleanName = Replace(sCleanName, "*", " ")
            sCleanName = Replace(sCleanName, "<", "(")
            sCleanName = Replace(sCleanName, ">", ")")
            sCleanName = Replace(sCleanName, "|", "-")

            Dim sSavePath As String
            ' The space before sHTM is always in the name. A title "Name 1/2/1980" with template
            ' "tree.htm" gives my_files\Name 1-2-1980 tree.htm, and ReadInBrowser quotes the path
            ' because of such spaces.
            sSavePath = gsFamilyPath & "my_files\" & sCleanName & " " & sHTM

            ' False means overwrite, so exporting the same person with the same template again
            ' replaces the earlier file.
            Dim sWriter As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sSavePath, False)
            Using (sWriter)
                sWriter.WriteLine(sHTMLOut)
                sWriter.Close()
            End Using
            ' This is reached only after the file is fully written. Any failure before it goes to
            ' the catch, and no browser opens.
            ReadInBrowser(sSavePath)

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
	End Sub

	''' <summary>
	''' iRow is a row index into gArrPerson, not a person ID. Field 0 is the ID, 10 the father ID
	''' and 11 the mother ID. A record sharing both parents is listed plainly, and one sharing only
	''' a single parent is tagged "same father" or "same mother". The focal person's own record also
	''' matches and is marked. Returns "" after showing any error.
	''' </summary>
	Private Function GetSiblingsForOutput(ByVal iRow As Integer) As String
		Try
			Dim i As Integer
			Dim iFatherID As Integer
			Dim iMotherID As Integer
			i = 0
			iFatherID = 0
			iMotherID = 0
			Dim iCount As Integer
			Dim sSiblings As String
			sSiblings = ""
			i = GetInteger(gArrPerson(0, iRow))
			iFatherID = GetInteger(gArrPerson(10, iRow))
			iMotherID = GetInteger(gArrPerson(11, iRow))
			' Index 0 of the second dimension is never read. People are listed in array order.
			For iCount = 1 To gArrPerson.GetUpperBound(1)
				' Val reads only a leading number: "12 " gives 12, and text that does not start
				' with a digit gives 0.
				If Val(gArrPerson(10, iCount)) = iFatherID Or Val(gArrPerson(11, iCount)) = iMotherID Then
					If Val(gArrPerson(10, iCount)) = iFatherID And Val(gArrPerson(11, iCount)) = iMotherID Then
						If (Val(gArrPerson(0, iCount)) = i) Then
							sSiblings = sSiblings & "<div class='siblingme'>" & getPersonFromID(CInt(Val(gArrPerson(0, iCount))), True, False, False, 40, True, 1, True) & "[FOCAL PERSON]" & "</div><br><br><br>"
						Else
							sSiblings = sSiblings & getPersonFromID(CInt(Val(gArrPerson(0, iCount))), True, False, False, 40, True, 1, True) & "<br><br>"
						End If
					Else
						If Val(gArrPerson(10, iCount)) = iFatherID Then
							sSiblings = sSiblings & getPersonFromID(CInt(Val(gArrPerson(0, iCount))), True, False, False, 40, True, 1, True) & " (same father)<br><br>"
							If (Val(gArrPerson(0, iCount)) = i) Then sSiblings = "<div class='siblingme'>" & sSiblings & "[FOCAL PERSON]" & "</div>"
						Else
							sSiblings = sSiblings & getPersonFromID(CInt(Val(gArrPerson(0, iCount))), True, False, False, 40, True, 1, True) & " (same mother)<br><br>"
							If (Val(gArrPerson(0, iCount)) = i) Then sSiblings = "<div class='siblingme'>" & sSiblings & "[FOCAL PERSON]" & "</div>"
						End If
					End If
				End If
			Next iCount

			GetSiblingsForOutput = sSiblings

		Catch ex As Exception
			GetSiblingsForOutput = ""
			MsgBox(Err.Description)
		End Try

	End Function

	''' <summary>
	''' True for the child in row iRow who is to be tagged "(same father)" or "(same mother)". With
	''' both parent IDs given, that is a child of only one of them. With -1 for one parent, it is a
	''' child whose other parent is not the other parent of any other child of the given parent.
	''' </summary>
	Private Function SharesJustOneParent(ByVal iRow As Integer, ByVal iFatherID As Integer, ByVal iMotherID As Integer) As Boolean
		If iFatherID <> -1 And iMotherID <> -1 Then
			Return Not (Val(gArrPerson(10, iRow)) = iFatherID And Val(gArrPerson(11, iRow)) = iMotherID)
		End If
		Dim iOther As Integer = IIf(iFatherID = -1, 10, 11)
		Dim bOthers As Boolean = False
		For i As Integer = 1 To gArrPerson.GetUpperBound(1)
			If i <> iRow And (Val(gArrPerson(10, i)) = iFatherID Or Val(gArrPerson(11, i)) = iMotherID) Then
				If Val(gArrPerson(iOther, i)) = Val(gArrPerson(iOther, iRow)) Then Return False
				bOthers = True
			End If
		Next
		Return bOthers
	End Function

	''' <summary>
	''' Lists everyone whose father or mother ID matches, tagging those who share just one parent
	''' with the others (see SharesJustOneParent), in gArrPerson order. Returns "" after showing
	''' any error.
	''' </summary>
	Private Function GetChildrenForOutput(ByVal iFatherID As Integer, ByVal iMotherID As Integer) As String
		Try
			Dim i As Integer
			Dim sChildren As String
			sChildren = ""

			For i = 1 To gArrPerson.GetUpperBound(1)
				If Val(gArrPerson(10, i)) = iFatherID Or Val(gArrPerson(11, i)) = iMotherID Then
					If Not SharesJustOneParent(i, iFatherID, iMotherID) Then
						' The flags False, True are the same as for the "Focal Person" heading,
						' unlike the chart boxes and sibling entries, which use True, False.
						sChildren = sChildren & getPersonFromID(CInt(Val(gArrPerson(0, i))), False, True, False, 40, True, 1, True) & "<br>"
					Else
						If Val(gArrPerson(10, i)) = iFatherID Then
							sChildren = sChildren & getPersonFromID(CInt(Val(gArrPerson(0, i))), False, True, False, 40, True, 1, True) & " (same father)<br>"
						Else
							sChildren = sChildren & getPersonFromID(CInt(Val(gArrPerson(0, i))), False, True, False, 40, True, 1, True) & " (same mother)<br>"
						End If
					End If
				End If
			Next i

			GetChildrenForOutput = sChildren

		Catch ex As Exception
			GetChildrenForOutput = ""
			MsgBox(Err.Description)
		End Try

	End Function
End Class
