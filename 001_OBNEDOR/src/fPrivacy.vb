''' <summary>
''' Edits the privacy settings applied to living people and keeps them as key=value lines in
''' xyprivacy.cnf under gsFilePath. On load, ReadFile copies the file's values into the controls,
''' and ShowSummary then writes a plain-English summary and enables each replacement text box only
''' when its check box is checked. Every control's change handler calls ShowSummary again, so the
''' summary follows each edit. OK writes every setting back and closes the form, while Cancel closes
''' it without writing.
''' </summary>
Public Class fPrivacy

    ''' <summary>
    ''' Stays False while ReadFile assigns the controls, so the change events those assignments
    ''' raise reach ShowSummary and return early. It also stays False after an unexpected read
    ''' error, leaving the summary empty.
    ''' </summary>
    Private pLoaded As Boolean

    Private Sub ReadFile()
        ' Read the file 
        Try
            pLoaded = False
            Dim sfilename As String
            Dim s As String ' line read from file 
            sfilename = gsFilePath & "xyprivacy.cnf"
            ' File number 1 is also used by Save, so the two must not have a file open at the same
            ' time.
            FileOpen(1, sfilename, OpenMode.Input)
            Do While Not EOF(1)
                s = LineInput(1)
                ' The test x > 1 needs at least one character before "=". Lines with no "=" are
                ' skipped, which includes the bracketed description lines that Save writes. For
                ' "YearsAgo=100", x is 9, the key is "YearsAgo" and the value is "100".
                Dim x As Integer = InStr(1, s, "=")
                If x > 1 Then
                    Dim sVar As String = Mid(s, 1, x - 1)
                    ' Unknown keys are ignored. A key that appears twice takes the value from its
                    ' later line.
                    Select Case sVar
                        Case "YearsAgo"
                            ' Val reads only the leading number, so a value that is not numeric
                            ' becomes 0 in the text box.
                            TextBoxYearsAgo.Text = Val(Trim(Mid(s, x + 1)))
                        Case "ReplaceDOB"
                            ' Check states are stored as CheckState numbers, with 0 for unchecked
                            ' and 1 for checked, which matches what Save writes.
                            CheckBoxReplaceDOB.CheckState = Val(Trim(Mid(s, x + 1)))
                        Case "YearReplace"
                            TextBoxYearReplace.Text = Trim(Mid(s, x + 1))
                        Case "ReplaceForenames"
                            CheckBoxReplaceForenames.CheckState = Val(Trim(Mid(s, x + 1)))
                        Case "ReplaceForenamesWith"
                            TextBoxForename.Text = Trim(Mid(s, x + 1))
                        Case "ReplaceFamilyName"
                            CheckBoxReplaceSurname.CheckState = Val(Trim(Mid(s, x + 1)))
                        Case "ReplaceFamilyNameWith"
                            TextBoxSurname.Text = Trim(Mid(s, x + 1))
                        Case "AssumeUdatedAreLiving"
                            CheckBoxShowUndatedNames.CheckState = Val(Trim(Mid(s, x + 1)))
                    End Select
                End If
            Loop
            FileClose(1)
            ' Set only after the file is read to the end. An unreadable file leaves it False and
            ' the controls keep their designer values.
            pLoaded = True
        Catch ex As Exception
            ' Error 53 is file not found, which happens before the first save. The designer
            ' defaults stay and are shown like a file's values.
            If Err.Number = 53 Then
                pLoaded = True
            Else
                ' Any other error is shown with its number as the caption, and pLoaded stays
                ' False.
                MsgBox(Err.Description, , Err.Number)
            End If
        End Try
    End Sub

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ReadFile()
        ShowSummary()
    End Sub
    Private Sub ShowSummary()
        Try
            ' Without this check, partly loaded controls would produce a summary and enable states
            ' during ReadFile.
            If Not pLoaded Then Exit Sub
            Dim s As String
            s = "Presume people born earlier than " & TextBoxYearsAgo.Text & " years ago are not living." & vbCrLf
            ' Only Unchecked counts as off here. Checked and Indeterminate both take the Else
            ' branch, and the same rule applies to the checks below.
            If CheckBoxShowUndatedNames.CheckState = CheckState.Unchecked Then
                s &= "Where neither YoB nor YoD, names will be displayed." & vbCrLf
            Else
                s &= "Where neither YoB nor YoD, names will be replaced as if living." & vbCrLf
            End If

            If CheckBoxReplaceDOB.CheckState = CheckState.Unchecked Then
                s &= "For living people Year of Birth will be displayed." & vbCrLf
                ' Disabling a text box keeps its text, and Save still writes that text.
                TextBoxYearReplace.Enabled = False
            Else
                TextBoxYearReplace.Enabled = True
                s &= "For living people Year of Birth will be replaced by " & TextBoxYearReplace.Text & "." & vbCrLf
            End If

            If CheckBoxReplaceForenames.CheckState = CheckState.Unchecked Then
                s &= "For living people forenames will be displayed." & vbCrLf
                TextBoxForename.Enabled = False
            Else
                TextBoxForename.Enabled = True
                s &= "For living people forenames will be replaced by " & TextBoxForename.Text & "." & vbCrLf
            End If

            If CheckBoxReplaceSurname.CheckState = CheckState.Unchecked Then
                s &= "For living people family name will be displayed." & vbCrLf
                TextBoxSurname.Enabled = False
            Else
                TextBoxSurname.Enabled = True
                s &= "For living people family name will be replaced by " & TextBoxSurname.Text & "." & vbCrLf
            End If

            TextBoxExplain.Text = s

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the whole file, putting a bracketed description line before each key in the order
    ''' ReadFile recognises. The form closes only if every write succeeds. On an error the message
    ''' is shown and the form stays open with its edits.
    ''' </summary>
    Private Sub Save(sender As Object, e As EventArgs) Handles BtnOK.Click
        Try

            Dim sfilename As String
            sfilename = gsFilePath & "xyprivacy.cnf"
            FileOpen(1, sfilename, OpenMode.Output)
            PrintLine(1, "[This file is only used if you publish your tree to the genealogyweb.example website]")
            PrintLine(1, "[Maximum age for a living person]")
            PrintLine(1, "YearsAgo=" & TextBoxYearsAgo.Text)
            PrintLine(1, "[Replace Year of Birth 0 or 1]")
            ' Joining a CheckState into a string gives its number, so a checked box is written as
            ' "ReplaceDOB=1".
            PrintLine(1, "ReplaceDOB=" & CheckBoxReplaceDOB.CheckState)
            PrintLine(1, "[Replace Year of Birth with text]")
            PrintLine(1, "YearReplace=" & TextBoxYearReplace.Text)
            PrintLine(1, "[Replace Forenames 0 or 1]")
            PrintLine(1, "ReplaceForenames=" & CheckBoxReplaceForenames.CheckState)
            PrintLine(1, "[Replace Forenames with text]")
            PrintLine(1, "ReplaceForenamesWith=" & TextBoxForename.Text)
            PrintLine(1, "[Replace Family Name 0 or 1]")
            PrintLine(1, "ReplaceFamilyName=" & CheckBoxReplaceSurname.CheckState)
            PrintLine(1, "[Replace Family Name with text]")
            PrintLine(1, "ReplaceFamilyNameWith=" & TextBoxSurname.Text)
            PrintLine(1, "[Assume undated names are living 0 or 1]")
            PrintLine(1, "AssumeUdatedAreLiving=" & CheckBoxShowUndatedNames.CheckState)
            FileClose(1)
            Me.Close()
        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
        End Try
    End Sub

    ''' <summary>
    ''' This handler and the ones below only rebuild the summary, so each control edit updates the
    ''' explanation text and the enable states straight away.
    ''' </summary>
    Private Sub TextBoxYearsAgo_TextChanged(sender As Object, e As EventArgs) Handles TextBoxYearsAgo.TextChanged
        ShowSummary()
    End Sub

    Private Sub CheckBoxReplaceDOB_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxReplaceDOB.CheckedChanged
        ShowSummary()
    End Sub

    Private Sub TextBoxYearReplace_TextChanged(sender As Object, e As EventArgs) Handles TextBoxYearReplace.TextChanged
        ShowSummary()
    End Sub

    Private Sub CheckBoxReplaceForenames_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxReplaceForenames.CheckedChanged
        ShowSummary()
    End Sub

    Private Sub TextBoxForename_TextChanged(sender As Object, e As EventArgs) Handles TextBoxForename.TextChanged
        ShowSummary()
    End Sub

    Private Sub CheckBoxReplaceSurname_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxReplaceSurname.CheckedChanged
        ShowSummary()
    End Sub

    Private Sub TextBoxSurname_TextChanged(sender As Object, e As EventArgs) Handles TextBoxSurname.TextChanged
        ShowSummary()
    End Sub


    Private Sub CheckBoxShowUndatedNames_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxShowUndatedNames.CheckedChanged
        ShowSummary()
    End Sub

    ''' <summary>
    ''' Closes without writing, so any edits made since the form loaded are lost.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.Close()

    End Sub

    Private Sub Form3_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
    End Sub
End Class
