Option Explicit On
Imports System.IO

Partial Public Class fDialogueExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only while TextBoxHeight has focus, so it reacts to the user typing and not to the code
    ''' that fills this box from the inch box or the A-size buttons; without that check the two
    ''' boxes would keep rewriting each other. The preview is drawn at one fifth of the millimetre
    ''' size, e.g. 297 mm gives 59.4, stored as a height of 59 pixels.
    ''' </summary>
    Private Sub TextBoxHeight_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxHeight.TextChanged
        If TextBoxHeight.Focused Then
            If IsNumeric(TextBoxHeight.Text) Then
                TextBoxHeightInches.Text = ConvertUnits(TextBoxHeight.Text, "mmtoinch")
                PictureBox1.Height = TextBoxHeight.Text / 5
                IndicateButton()
            Else
                ' The message appears on every keystroke that leaves non-numeric text, including
                ' an empty box after all digits are deleted, because IsNumeric("") is False.
                MsgBox("This is not a number.", MsgBoxStyle.Information, "Checking")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Inch entry for the width; the focus check has the same purpose as in the height handler. The
    ''' result is written into TextBoxWidth, which is then scaled for the preview. Non-numeric text
    ''' is ignored here without a message.
    ''' </summary>
    Private Sub TextBoxWidthInches_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxWidthInches.TextChanged
        If TextBoxWidthInches.Focused Then
            If IsNumeric(TextBoxWidthInches.Text) Then
                TextBoxWidth.Text = ConvertUnits(TextBoxWidthInches.Text, "")
                PictureBox1.Width = TextBoxWidth.Text / 5
                IndicateButton()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The inch height mirrors the inch width. It writes the millimetre height that
    ''' TextBoxHeight_TextChanged would otherwise produce, but that handler stays silent because its
    ''' box is not focused.
    ''' </summary>
    Private Sub TextBoxHeightInches_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBoxHeightInches.TextChanged
        If TextBoxHeightInches.Focused Then
            If IsNumeric(TextBoxHeightInches.Text) Then
                TextBoxHeight.Text = ConvertUnits(TextBoxHeightInches.Text, "")
                PictureBox1.Height = TextBoxHeight.Text / 5
                IndicateButton()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares the millimetre pair with the A0 to A5 sizes. On a match it moves lblPoint beside
    ''' that size's button and sets chkLandscape when the width is the larger side. The checkbox is
    ''' set from code, so chkLandscape_CheckStateChanged sees no focus and does not swap the sides
    ''' again.
    ''' </summary>
    Private Sub IndicateButton()
        lblPoint.Visible = False
        chkLandscape.Checked = False
        ' Both boxes must be numeric before the Select Case, because comparing non-numeric text
        ' with the integer cases would throw.
        If Not IsNumeric(TextBoxHeight.Text) OrElse Not IsNumeric(TextBoxWidth.Text) Then Exit Sub
        ' The text is compared numerically with each Case, so "210" and "210.0" both match 210.
        Select Case TextBoxHeight.Text
            ' Example: height 148 with width 210 is A5 lying on its side, so landscape is checked
            ' and the pointer goes to btnA5.
            Case 148
                If TextBoxWidth.Text = 210 Then
                    chkLandscape.Checked = True
                    lblPoint.Top = btnA5.Top
                    lblPoint.Visible = True
                End If
            ' A height of 210 is shared by A4 landscape (width 297) and A5 portrait (width 148),
            ' so the width decides which button is marked.
            Case 210
                If TextBoxWidth.Text = 297 Then
                    chkLandscape.Checked = True
                    lblPoint.Top = btnA4.Top
                    lblPoint.Visible = True
                ElseIf TextBoxWidth.Text = 148 Then
                    lblPoint.Top = btnA5.Top
                    lblPoint.Visible = True
                    chkLandscape.Checked = False
                Else
                    lblPoint.Top = btnA5.Top
                End If
            Case 297
                If TextBoxWidth.Text = 420 Then
                    chkLandscape.Checked = True
                    lblPoint.Top = btnA3.Top
                    lblPoint.Visible = True
                ElseIf TextBoxWidth.Text = 210 Then
                    lblPoint.Top = btnA4.Top
                    lblPoint.Visible = True
                    chkLandscape.Checked = False
                End If
            Case 420
                If TextBoxWidth.Text = 594 Then
                    chkLandscape.Checked = True
                    lblPoint.Top = btnA2.Top
                    lblPoint.Visible = True
                ElseIf TextBoxWidth.Text = 297 Then
                    lblPoint.Top = btnA3.Top
                    lblPoint.Visible = True
                    chkLandscape.Checked = False
                End If
            Case 594
                If TextBoxWidth.Text = 841 Then
                    chkLandscape.Checked = True
                    lblPoint.Top = btnA1.Top
                    lblPoint.Visible = True
                ElseIf TextBoxWidth.Text = 420 Then
                    lblPoint.Top = btnA2.Top
                    lblPoint.Visible = True
                    chkLandscape.Checked = False
                End If
            Case 841
                If TextBoxWidth.Text = 1189 Then
                    chkLandscape.Checked = True
                    lblPoint.Top = btnA0.Top
                    lblPoint.Visible = True
                ElseIf TextBoxWidth.Text = 594 Then
                    lblPoint.Top = btnA1.Top
                    lblPoint.Visible = True
                    chkLandscape.Checked = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Fills the millimetre and inch boxes for A5 in the orientation set by chkLandscape. The inch
    ''' values are the millimetres divided by 25.4 and rounded, e.g. 148 / 25.4 = 5.8268, giving
    ''' 5.83. The text boxes are not focused, so their handlers do not run, and the preview and
    ''' pointer are set here directly.
    ''' </summary>
    Private Sub btnA5_Click(sender As System.Object, e As System.EventArgs) Handles btnA5.Click
        If chkLandscape.Checked = True Then
            '  210x148
            TextBoxHeight.Text = 148
            TextBoxHeightInches.Text = 5.83
            TextBoxWidth.Text = 210
            TextBoxWidthInches.Text = 8.27
        Else
            TextBoxWidth.Text = 148
            TextBoxWidthInches.Text = 5.83
            TextBoxHeight.Text = 210
            TextBoxHeightInches.Text = 8.27
        End If
        ' At one fifth scale, A5 portrait (148 x 210) gives 29.6 and 42, stored as 30 by 42
        ' pixels.
        PictureBox1.Width = TextBoxWidth.Text / 5
        PictureBox1.Height = TextBoxHeight.Text / 5
        lblPoint.Top = btnA5.Top
        lblPoint.Visible = True
    End Sub
    ''' <summary>
    ''' Same pattern as the A5 button, with 210 x 297 mm and 8.27 x 11.69 inches.
    ''' </summary>
    Private Sub btnA4_Click(sender As System.Object, e As System.EventArgs) Handles btnA4.Click
        If chkLandscape.Checked = True Then
            '  297 X 210
            TextBoxHeight.Text = 210
            TextBoxHeightInches.Text = 8.27
            TextBoxWidth.Text = 297
            TextBoxWidthInches.Text = 11.69
        Else
            TextBoxWidth.Text = 210
            TextBoxWidthInches.Text = 8.27
            TextBoxHeight.Text = 297
            TextBoxHeightInches.Text = 11.69
        End If
        PictureBox1.Width = TextBoxWidth.Text / 5
        PictureBox1.Height = TextBoxHeight.Text / 5
        lblPoint.Top = btnA4.Top
        lblPoint.Visible = True
    End Sub
    ''' <summary>
    ''' A3 pairs 297 and 420 mm, each value a doubling up from A4.
    ''' </summary>
    Private Sub btnA3_Click(sender As System.Object, e As System.EventArgs) Handles btnA3.Click
        If chkLandscape.Checked = True Then
            TextBoxHeight.Text = 297
            TextBoxHeightInches.Text = 11.69
            TextBoxWidth.Text = 420
            TextBoxWidthInches.Text = 16.54
        Else
            TextBoxWidth.Text = 297
            TextBoxWidthInches.Text = 11.69
            TextBoxHeight.Text = 420
            TextBoxHeightInches.Text = 16.54
        End If
        PictureBox1.Width = TextBoxWidth.Text / 5
        PictureBox1.Height = TextBoxHeight.Text / 5
        lblPoint.Top = btnA3.Top
        lblPoint.Visible = True
    End Sub
    Private Sub btnA2_Click(sender As System.Object, e As System.EventArgs) Handles btnA2.Click
        If chkLandscape.Checked = True Then
            TextBoxHeight.Text = 420
            TextBoxHeightInches.Text = 16.54
            TextBoxWidth.Text = 594
            TextBoxWidthInches.Text = 23.39
        Else
            TextBoxWidth.Text = 420
            TextBoxWidthInches.Text = 16.54
            TextBoxHeight.Text = 594
            TextBoxHeightInches.Text = 23.39
        End If
        PictureBox1.Width = TextBoxWidth.Text / 5
        PictureBox1.Height = TextBoxHeight.Text / 5
        lblPoint.Top = btnA2.Top
        lblPoint.Visible = True
    End Sub
    Private Sub btnA1_Click(sender As System.Object, e As System.EventArgs) Handles btnA1.Click
        If chkLandscape.Checked = True Then
            TextBoxHeight.Text = 594
            TextBoxHeightInches.Text = 23.39
            TextBoxWidth.Text = 841
            TextBoxWidthInches.Text = 33.11
        Else
            TextBoxWidth.Text = 594
            TextBoxWidthInches.Text = 23.39
            TextBoxHeight.Text = 841
            TextBoxHeightInches.Text = 33.11
        End If
        PictureBox1.Width = TextBoxWidth.Text / 5
        PictureBox1.Height = TextBoxHeight.Text / 5
        lblPoint.Top = btnA1.Top
        lblPoint.Visible = True
    End Sub
    ''' <summary>
    ''' A0 is the largest case: 841 x 1189 mm, previewed at about 168 x 238 pixels.
    ''' </summary>
    Private Sub btnA0_Click(sender As System.Object, e As System.EventArgs) Handles btnA0.Click
        If chkLandscape.Checked = True Then
            TextBoxHeight.Text = 841
            TextBoxHeightInches.Text = 33.11
            TextBoxWidth.Text = 1189
            TextBoxWidthInches.Text = 46.81
        Else
            TextBoxWidth.Text = 841
            TextBoxWidthInches.Text = 33.11
            TextBoxHeight.Text = 1189
            TextBoxHeightInches.Text = 46.81
        End If
        PictureBox1.Width = TextBoxWidth.Text / 5
        PictureBox1.Height = TextBoxHeight.Text / 5
        lblPoint.Top = btnA0.Top
        lblPoint.Visible = True
    End Sub
    ''' <summary>
    ''' Swaps height and width, both in millimetres and in inches, when the user toggles the
    ''' checkbox. The focus check keeps the checkbox changes made in IndicateButton from swapping
    ''' the sides a second time. If the preview resize throws, the exception is swallowed after the
    ''' text swap has already taken place.
    ''' </summary>
    Private Sub chkLandscape_CheckStateChanged(sender As System.Object, e As System.EventArgs) Handles chkLandscape.CheckStateChanged
        Try
            If chkLandscape.Focused Then
                ' h holds the old height so that the two boxes can trade values.
                Dim h As String = TextBoxHeight.Text
                TextBoxHeight.Text = TextBoxWidth.Text
                TextBoxWidth.Text = h
                h = TextBoxHeightInches.Text
                TextBoxHeightInches.Text = TextBoxWidthInches.Text
                TextBoxWidthInches.Text = h
                PictureBox1.Width = TextBoxWidth.Text / 5
                PictureBox1.Height = TextBoxHeight.Text / 5
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Changes the preview image to match the chosen direction, but skips the first change event. A
    ''' text that matches none of the four cases leaves the image as it was.
    ''' </summary>
    Private Sub ComboBoxDirection_SelectedValueChanged(sender As System.Object, e As System.EventArgs) Handles ComboBoxDirection.SelectedValueChanged
        Try
            ' Discovery is a Static local, so it keeps its count between calls for this form
            ' instance and is 0 only on the first event.
            Static Discovery As Integer = 0
            If Discovery > 0 Then
                '  Test for default settings using a static variable

                Select Case ComboBoxDirection.Text
                    Case "Left to Right"
                        PictureBox1.Image = My.Resources.tv_left
                    Case "Right to Left"
                        PictureBox1.Image = My.Resources.tv_right
                    Case "Top to Bottom"
                        PictureBox1.Image = My.Resources.egg_up
                    Case "Bottom to Top"
                        PictureBox1.Image = My.Resources.egg_down
                End Select
            End If
            Discovery += 1
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows a fixed help text about printing sizes and tiled PDF output.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim t As String
        t = "Printing to various sizes and layouts depends very much on your browser and printer." & vbCrLf
        t &= "In this version of XY the feature may not be fully compatible with your needs." & vbCrLf
        t &= "Using Adobe Reader X (available since early 2012) it's possible to print pages" & vbCrLf
        t &= "as tiled PDFs. This means it should be possible to print a very large family tree" & vbCrLf
        t &= "chart as separate sheets and stick it together. In this release of XY the feature" & vbCrLf
        t &= "has not been fully tested. If it works for you that's good. If it doesn't then" & vbCrLf
        t &= "don't use this feature. You may need to master Adobe Reader and PDF printing first." & vbCrLf
        t &= "There are free PDF creating tools available on the Internet." & vbCrLf
        t &= "But your printer may work directly with the outputs - not needing a PDF intermediate." & vbCrLf
        t &= vbCrLf
        t &= "Please use the contact form on the website if you'd like to comment." & vbCrLf

        MsgBox(t)
    End Sub

#Region "select colors, fonts  . . . . . "
    ''' <summary>
    ''' Opens a ColorDialog and stores the choice in the control's ForeColor when fnt is True, or in
    ''' its BackColor otherwise. The dialog always starts from BackColor, even when the fore colour
    ''' is being set. Cancel leaves the control unchanged.
    ''' </summary>
    Private Sub SelectTextColorWho(ByVal btn As Control, Optional ByVal fnt As Boolean = False)
        Try
            ' * * * * * * * * * * * * * * * * *
            ' Set text color, label color, font color with the Select Color form
            ' * * * * * * * * * * * * * * * * *
            ' Purpose:  Use the select color form to set a text color for this Control
            ' * * * * * * * * * * * * * * * * *
            ' Inputs:   Control for which the color will be set
            ' * * * * * * * * * * * * * * * * *
            Dim dlgSetColor As New ColorDialog
            dlgSetColor.AllowFullOpen = True
            dlgSetColor.Color = btn.BackColor 'Set color to previous setting
            If dlgSetColor.ShowDialog() = DialogResult.OK Then
                'Set the color
                If fnt Then
                    btn.ForeColor = dlgSetColor.Color
                Else
                    btn.BackColor = dlgSetColor.Color
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "who colors set at configuration by user and then may be over written in code"
    'Colors used to differentiate sex
    Private Sub btnColorFemale_Click(sender As System.Object, e As System.EventArgs) Handles btnColorFemale.Click
        ' The chosen colour is kept in the button's BackColor, which SaveSettings later reads.
        SelectTextColorWho(btnColorFemale)
    End Sub
    Private Sub btnColorMale_Click(sender As System.Object, e As System.EventArgs) Handles btnColorMale.Click
        SelectTextColorWho(btnColorMale)
    End Sub
    'Standard color. XY or user is not informed that this person has a certain sex
    Private Sub btnColorChild1_Click(sender As System.Object, e As System.EventArgs) Handles btnColorChild1.Click
        SelectTextColorWho(btnColorChild1)
    End Sub
#End Region

#Region "user by default savable settings for printing and save button to save those settings"

    ''' <summary>
    ''' Writes the print options as key=value lines to printsettings.cnf. OpenMode.Output replaces
    ''' any earlier file. Boolean values are written as True or False by string concatenation. Each
    ''' colour is split into three keys holding its R, G and B bytes, each from 0 to 255.
    ''' </summary>
    Private Sub SaveSettings()
        ' = = = = = = = = = = 
        '  Let the user configure settings as defaults
        '  = = = = = = = = = =
        Try
            ' file to save in
            Dim f As Integer = FreeFile()
            ' gsFilePath is joined directly to the file name, so it must already end with a path
            ' separator.
            FileOpen(f, gsFilePath & "printsettings.cnf", OpenMode.Output)
            PrintLine(f, "[These settings are created on the OBNEDOR print tab. Edit with care or do it via OBNEDOR.]")   'Must be a comment - not a setting

            ' write the values
            '-----------------
            ' The pages and how they should appear when printed
            PrintLine(f, "chkLandscape=" & chkLandscape.Checked)
            ' Saves the visible direction text, e.g. "Left to Right", which is the same string
            ' that ComboBoxDirection_SelectedValueChanged compares against.
            PrintLine(f, "ComboBoxDirection=" & ComboBoxDirection.Text)
            PrintLine(f, "CheckBoxShowPicture=" & CheckBoxShowPicture.Checked)
            PrintLine(f, "CheckBoxShowBackground=" & CheckBoxShowBackground.Checked)
            ' Only the millimetre sizes are saved; the inch boxes are not written.
            PrintLine(f, "TextBoxHeight=" & TextBoxHeight.Text)
            PrintLine(f, "TextBoxWidth=" & TextBoxWidth.Text)
            PrintLine(f, "ComboBoxGenAfter=" & ComboBoxGenAfter.Text)
            PrintLine(f, "ComboBoxGenBefore=" & ComboBoxGenBefore.Text)

            PrintLine(f, "ComboBoxCornerRadius=" & ComboBoxCornerRadius.Text)

            PrintLine(f, "CheckBoxShowDates=" & CheckBoxShowDates.Checked)

            'The colors
            '----------
            ' Standard color. XY or user is not informed that this person has a certain sex
            PrintLine(f, "btnColorChild1R=" & btnColorChild1.BackColor.R)
            PrintLine(f, "btnColorChild1G=" & btnColorChild1.BackColor.G)
            PrintLine(f, "btnColorChild1B=" & btnColorChild1.BackColor.B)
            PrintLine(f, "btnColorMaleR=" & btnColorMale.BackColor.R)
            PrintLine(f, "btnColorMaleG=" & btnColorMale.BackColor.G)
            PrintLine(f, "btnColorMaleB=" & btnColorMale.BackColor.B)
            PrintLine(f, "btnColorFemaleR=" & btnColorFemale.BackColor.R)
            PrintLine(f, "btnColorFemaleG=" & btnColorFemale.BackColor.G)
            PrintLine(f, "btnColorFemaleB=" & btnColorFemale.BackColor.B)
            ' lblIDCluster stores its ForeColor, while the three buttons store their BackColor,
            ' matching how SelectTextColorWho's fnt flag chooses which colour to change.
            PrintLine(f, "lblIDClusterR=" & lblIDCluster.ForeColor.R)
            PrintLine(f, "lblIDClusterG=" & lblIDCluster.ForeColor.G)
            PrintLine(f, "lblIDClusterB=" & lblIDCluster.ForeColor.B)

            'Part of the ID output
            PrintLine(f, "ComboBoxIDClusterSize=" & ComboBoxIDClusterSize.Text)

            ' close out the file
            FileClose(f)

        Catch ex As Exception
            ' Err.Number still holds the runtime error code inside the Catch, so a bad file name
            ' or argument (error 5) is sent to DoError5 and every other error is shown as its
            ' description.
            If Err.Number = 5 Then
                DoError5()
            Else
                MsgBox(Err.Description)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Saves on request only; nothing in this file calls SaveSettings automatically.
    ''' </summary>
    Private Sub btnSaveSettings_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveSettings.Click
        SaveSettings()
    End Sub
#End Region

End Class
