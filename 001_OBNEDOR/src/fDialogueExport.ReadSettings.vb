' Restores the export dialog's last print or webpage choices from the key=value file
' printsettings.cnf under gsFilePath and applies them to the form's check boxes, combo boxes, text
' boxes and colour controls. ReadSettings reads every line first, keeping colour parts in locals
' that start at fixed defaults, and sets the colours once at the end. The event handlers below
' react when those values land on the controls, and one button opens the upgrade form and web
' page.
Option Strict Off
Option Explicit On

Partial Public Class fDialogueExport
    Inherits System.Windows.Forms.Form

    Private Sub ReadSettings()
        'remember users preferences of last print or webpage export
        Dim sFilePath As String = gsFilePath & "printsettings.cnf"
        ' FreeFile gives an unused file number for the FileOpen, LineInput and FileClose calls. It
        ' is taken before the file is known to exist, so it is only used if the file is opened.
        Dim lFileNo As Integer = FreeFile()
        Dim lPos As Integer
        ' These are the defaults when the file or a key is missing: child yellow (255,255,0), male
        ' blue, female red and dark grey (50,50,50) for the cluster label.
        Dim lRed As Integer = 255
        Dim lGreen As Integer = 255
        Dim lBlue As Integer = 0
        Dim lRedM As Integer = 0
        Dim lGreenM As Integer = 0
        Dim lBlueM As Integer = 255
        Dim lRedF As Integer = 255
        Dim lGreenF As Integer = 0
        Dim lBlueF As Integer = 0
        Dim lRedLineage As Integer = 50
        Dim lGreenLineage As Integer = 50
        Dim lBlueLineage As Integer = 50

        Try
            If System.IO.File.Exists(sFilePath) Then

                FileOpen(lFileNo, sFilePath, OpenMode.Input)
                Dim sLine As String
                Do Until EOF(lFileNo)
                    sLine = LineInput(lFileNo)
                    ' InStr is 1-based and returns 0 when there is no '='. Requiring lPos > 1
                    ' skips such lines and lines whose key would be empty. For "TextBoxWidth=120",
                    ' lPos is 13, the key is the first 12 characters and the value starts at 14,
                    ' giving "120".
                    lPos = InStr(1, sLine, "=")
                    If lPos > 1 Then
                        Dim sCompare1 As String = Mid(sLine, 1, lPos - 1)
                        ' The whole text before '=' must match a key, so a space before '='
                        ' matches nothing. Unknown keys are ignored, and a repeated key keeps the
                        ' value from its last line.
                        Select Case sCompare1
                            Case "chkLandscape"
                                ' CBool accepts True/False text or a number. Any other text throws
                                ' and jumps to the Catch, which skips the remaining lines and all
                                ' colour assignments.
                                chkLandscape.Checked = CBool(Trim(Mid(sLine, lPos + 1)))

                            Case "CheckBoxShowPicture"
                                CheckBoxShowPicture.Checked = CBool(Trim(Mid(sLine, lPos + 1)))

                            Case "CheckBoxShowDates"
                                CheckBoxShowDates.Checked = CBool(Trim(Mid(sLine, lPos + 1)))

                            Case "CheckBoxShowBackground"
                                CheckBoxShowBackground.Checked = CBool(Trim(Mid(sLine, lPos + 1)))

                            Case "ComboBoxDirection"
                                ComboBoxDirection.Text = (Trim(Mid(sLine, lPos + 1)))

                            Case "ComboBoxGenAfter"
                                ComboBoxGenAfter.Text = (Trim(Mid(sLine, lPos + 1)))

                            Case "ComboBoxGenBefore"
                                ComboBoxGenBefore.Text = (Trim(Mid(sLine, lPos + 1)))

                            Case "ComboBoxCornerRadius"
                                ComboBoxCornerRadius.Text = (Trim(Mid(sLine, lPos + 1)))

                            Case "TextBoxHeight"
                                ' Val reads the leading number and ignores the rest, so "210mm"
                                ' gives 210 and text that is not numeric gives 0. It does not
                                ' throw the way CBool does.
                                TextBoxHeight.Text = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "TextBoxWidth"
                                TextBoxWidth.Text = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorChild1R"
                                ' A part outside 0 to 255 is only caught later, when
                                ' Color.FromArgb throws, and that skips the colour assignments not
                                ' yet made.
                                lRed = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorChild1G"
                                lGreen = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorChild1B"
                                lBlue = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorMaleR"
                                lRedM = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorMaleG"
                                lGreenM = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorMaleB"
                                lBlueM = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorFemaleR"
                                lRedF = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorFemaleG"
                                lGreenF = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "btnColorFemaleB"
                                lBlueF = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "lblIDClusterR"
                                lRedLineage = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "lblIDClusterG"
                                lGreenLineage = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "lblIDClusterB"
                                lBlueLineage = Val(Trim(Mid(sLine, lPos + 1)))

                            Case "ComboBoxIDClusterSize"
                                ' Setting Text fires ComboBoxIDClusterSize_TextChanged, which
                                ' rebuilds the label font. A value that Val turns into 0 leaves
                                ' the font as it was.
                                ComboBoxIDClusterSize.Text = Val(Trim(Mid(sLine, lPos + 1)))

                        End Select
                    End If


                Loop

                FileClose(lFileNo)
            End If

            ' IndicateButton runs whether or not the file existed, after the loaded values are on
            ' the controls and before any colour is applied.
            IndicateButton()

            ' Setting this BackColor raises btnColorChild1_BackColorChanged, so ComboBoxGenAfter
            ' takes the child colour as well.
            Me.btnColorChild1.BackColor = Color.FromArgb(lRed, lGreen, lBlue)
            Me.btnColorMale.BackColor = Color.FromArgb(lRedM, lGreenM, lBlueM)
            Me.btnColorFemale.BackColor = Color.FromArgb(lRedF, lGreenF, lBlueF)

            Me.lblIDCluster.ForeColor = Color.FromArgb(lRedLineage, lGreenLineage, lBlueLineage)

        Catch ex As Exception
            ' Err.Description mirrors the caught exception's message. Controls set before the
            ' failure keep their new values.
            MsgBox(Err.Description)
        End Try

    End Sub

    Private Sub btnColorChild1_BackColorChanged(sender As Object, e As System.EventArgs) Handles btnColorChild1.BackColorChanged
        Try
            ' Keeps ComboBoxGenAfter's background matching the child colour. Errors here are
            ' ignored.
            Me.ComboBoxGenAfter.BackColor = Me.btnColorChild1.BackColor
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnIDClusterColor_Click(sender As System.Object, e As System.EventArgs) Handles btnIDClusterColor.Click
        ' Passes lblIDCluster, whose ForeColor ReadSettings restores from the lblIDClusterR/G/B
        ' keys.
        SelectTextColorWho(Me.lblIDCluster, True)
    End Sub

    Private Sub ComboBoxIDClusterSize_TextChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxIDClusterSize.TextChanged
        ' CInt rounds to an even whole number, so "10.5" gives 10. Text that is empty, not numeric
        ' or not above 0 leaves the label's font as it was.
        Try
            ' The family and style come from the current font, so only the size changes.
            Me.lblIDCluster.Font = New Font(Me.lblIDCluster.Font.FontFamily, CInt(Me.ComboBoxIDClusterSize.Text), Me.lblIDCluster.Font.Style)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnGoPro_Click(sender As System.Object, e As System.EventArgs) Handles btnGoPro.Click
        Try
            Call Contribute()
        Catch ex As Exception
            ' Any exception from Contribute, for example when the page cannot be opened, shows
            ' this generic message.
            MsgBox("Oops we have a problem!")
        End Try
    End Sub

    ''' <summary>
    ''' The same upgrade/donate action as Form1's Buy button: the key form and the web page.
    ''' </summary>
    Private Sub Contribute()
        ' The default instance of frmBuy is shown before Process.Start opens the page, so the form
        ' stays up even if opening the page throws.
        frmBuy.Show()
        System.Diagnostics.Process.Start("https://genealogy-app.example/goproxml.php")
    End Sub
End Class
