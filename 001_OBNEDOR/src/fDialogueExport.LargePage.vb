' Builds a family-tree web page from the dialog's settings and opens it in the browser, and keeps
' the width box's inch and preview fields in step with its millimetre value. The click handler
' first works out the column widths for each generation, using pitches that shrink by 10% per
' column. It then writes one CSS rule set per ancestor generation and per descendant level.
' Ancestor boxes are placed absolutely, with each generation's vertical slots halving, and canvas
' script joins them with lines. Descendant columns are laid out on the side opposite the
' ancestors. The markup is built as one string, written to a file named after the centre person,
' and opened.
Option Explicit On

Imports System.IO

Partial Public Class fDialogueExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each generation's column and font sizes come from the pitch arrays worked out first. Later
    ''' steps depend on that order: the style rules need the pitches, and the box positions need the
    ''' canvas size i by m.
    ''' </summary>
    Private Sub btnLargePage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLargePage.Click

        Dim i, m As Integer
        Dim j, nGenerationNumber, nj As Integer
        Dim nLrStart, nLrSTop, nYStart, nRefY As Long
        Dim nPitch As Double
        Dim nGenWidth, nChildLevel As Integer
        Dim nCorner, nZ As Integer
        Dim nLstTop As Long
        Dim nYInch As Double
        Dim sLineColor, ssex As String
        Dim bUseBackground, bUsePicture, bUseDates As Boolean
        Dim nXSTart, nYSTPad, nPadMax As Integer
        Dim nYEndPad As Double
        ' aPath holds ancestor IDs by (generation, position). aPitch holds the pixel width of each
        ' ancestor column, and aLastPitch the width of each descendant column. aPathChSave holds
        ' the IDs of the descendant level currently being drawn.
        Dim aPath(,), aPitch(), aLastPitch(), aPathChSave() As Integer
        Dim nLastLineStart, nFirstLineStart As Long
        Dim sIndChar, sIndChars As String
        Dim nPageWidth As Integer
        Dim sTitle, sContent, sFontColor, sLineColor2 As String

        Dim nLargest As Integer

        ' style collects the CSS rules, and htmlout collects the whole page that is written out at
        ' the end.
        Dim style, htmlout As String

        Dim sHtmlPath As String
        Dim nLast, nFactor As Integer
        Dim nZ1, nRedStep, nGreenStep, nBlueStep, nR, nG, nB As Integer


        Try

            ' Both entered dimensions are multiplied by 3.3, including the height. The 1.05 factor
            ' is used only when scaling the pitches. With the default 297 by 210, the canvas comes
            ' out as 980 by 693 pixels (297 × 3.3 = 980.1, rounded to 980).
            Dim nExportWidthFactor As Double = 3.3
            Dim nExportHeightFactor As Double = 1.05

            ' CInt throws on text that is not a number. The outer Catch then shows the error and
            ' no file is produced.
            If TextBoxWidth.Text <> "" Then
                i = CInt(TextBoxWidth.Text)
            Else
                i = 297
            End If
            i = CInt(i * nExportWidthFactor)

            If TextBoxHeight.Text <> "" Then
                m = CInt(TextBoxHeight.Text)
            Else
                m = 210
            End If
            m = CInt(m * nExportWidthFactor)


            ' Counts ancestor columns including the centre person, so a combo value of 2 gives 3
            ' columns.
            nGenWidth = 3
            If ComboBoxGenBefore.Text <> "" Then
                nGenWidth = CInt(ComboBoxGenBefore.Text) + 1
            Else
                nGenWidth = 3 'if from scratch (not change of direction)- use two generations plus 1 for center 
            End If

            ' Counts descendant levels plus one. A value of 1 means no descendant columns at all,
            ' because every descendant loop runs only to nLastGenWidth - 1.
            Dim nLastGenWidth As Integer = 1
            If ComboBoxGenAfter.Text <> "" Then
                nLastGenWidth = CInt(ComboBoxGenAfter.Text) + 1
            Else
                nLastGenWidth = 1
            End If

            nCorner = 10
            If ComboBoxCornerRadius.Text <> "" Then
                nCorner = CInt(ComboBoxCornerRadius.Text)
            End If


            bUsePicture = True
            If CheckBoxShowPicture.Checked = True Then
                bUsePicture = True
            Else
                bUsePicture = False
            End If

            bUseDates = True
            If CheckBoxShowDates.Checked = True Then
                bUseDates = True
            Else
                bUseDates = False
            End If

            bUseBackground = True
            If CheckBoxShowBackground.Checked = True Then
                bUseBackground = True
            Else
                bUseBackground = False
            End If

            ' The outermost column holds 2^(nGenWidth-1) boxes. For 7 columns the message asks for
            ' 64 cm, and answering No leaves before anything is built.
            If nGenWidth > 6 Then
                If MsgBox("This may take some time and be too large to show." & vbCrLf & "Stacked at 1cm per person this page should be at least " _
                          & 2 ^ (nGenWidth - 1) & "cm high to avoid ovelaps." & vbCrLf _
                          & "Do you wish to continue? It could be slow.", MsgBoxStyle.YesNo, "OBNEDOR") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

            nXSTart = 8 'starting X position
            nYSTPad = 3
            ' Number of boxes in the outermost ancestor generation.
            nLast = 2 ^ (nGenWidth - 1)

            ReDim aPath(nGenWidth, nLast)

            ' Generation 1 is read only at (1,1), the centre person. Generation g is read at
            ' positions 1 to 2^(g-1).
            aPath = MakeAncestorArray(nGenWidth)

            ' The two pitch arrays grow below with ReDim Preserve. aPathChSave is replaced
            ' wholesale at each descendant level.
            ReDim aPathChSave(0), aPitch(0), aLastPitch(0) 'must be number of children

            nPadMax = 0

            ' Relative widths start at 100 for the centre column, and each further column is 90%
            ' of the one before.
            aPitch(0) = 100
            aLastPitch(0) = 100

            nPageWidth = aPitch(0)
            For nZ1 = 1 To nGenWidth
                ReDim Preserve aPitch(nZ1)
                aPitch(nZ1) = aPitch(nZ1 - 1) * 0.9
                nPageWidth = nPageWidth + aPitch(nZ1)
            Next nZ1
            For nZ1 = 1 To nLastGenWidth
                ReDim Preserve aLastPitch(nZ1)
                aLastPitch(nZ1) = aLastPitch(nZ1 - 1) * 0.9
                nPageWidth = nPageWidth + aLastPitch(nZ1)
            Next nZ1
            ' After the loop nZ1 is nLastGenWidth + 1, so this removes the outermost descendant
            ' pitch. The total therefore covers aPitch(0..nGenWidth) plus
            ' aLastPitch(1..nLastGenWidth-1), which matches the descendant columns actually drawn.
            nPageWidth = nPageWidth - aLastPitch(nZ1 - 1)

            ' Converts relative widths to pixels as pitch × i × 1.05 / total, and the Integer
            ' array rounds each result. Take 3 ancestor columns, no descendants and i = 980. The
            ' relative widths are 100, 90, 81 and 73 (72.9 rounded), giving a total of 344.
            ' aPitch(0) becomes 100 × 980 × 1.05 / 344 ≈ 299.
            For nZ1 = 0 To nGenWidth
                aPitch(nZ1) = ((aPitch(nZ1)) * i * nExportHeightFactor) / nPageWidth
            Next nZ1
            ' Both arrays start at 100, so the scaled aLastPitch(0) equals aPitch(0). The
            ' right-to-left descendant step relies on this to clear the centre box.
            For nZ1 = 0 To nLastGenWidth
                aLastPitch(nZ1) = ((aLastPitch(nZ1)) * i * nExportHeightFactor) / nPageWidth
            Next nZ1

            nFactor = 6

            style = ""

            'style setup

            sLineColor = "(" & btnColorFemale.BackColor.R & ", " & btnColorFemale.BackColor.G & ", " & btnColorFemale.BackColor.B & ")"
            ' Each colour becomes "(r, g, b)" and is appended to "rgb" in the CSS. The female
            ' button colours f-box borders and the male button colours m-box borders. Child colour
            ' 1 is the base of the descendant gradient, and the label's fore colour goes to
            ' .idlist.
            sLineColor2 = "(" & btnColorMale.BackColor.R & ", " & btnColorMale.BackColor.G & ", " & btnColorMale.BackColor.B & ")"
            sFontColor = "(" & btnColorChild1.BackColor.R & ", " & btnColorChild1.BackColor.G & ", " & btnColorChild1.BackColor.B & ")"
            sContent = "(" & lblIDCluster.ForeColor.R & ", " & lblIDCluster.ForeColor.G & ", " & lblIDCluster.ForeColor.B & ")"

            ' The rules sit inside an HTML comment within the style element, so a browser without
            ' style support does not print them as text.
            style = style & "<style>" & vbCrLf
            style = style & "<!--" & vbCrLf

            If bUseBackground = True Then
                style = style & "body {" & vbCrLf
                style = style & "  background-image: url(background.jpg);" & vbCrLf
                style = style & "}" & vbCrLf
            End If

            style = style & "img {" & vbCrLf
            style = style & "  border:1px solid #;" & vbCrLf
            style = style & "  -webkit-border-radius: " & nCorner - 2 & "px;" & vbCrLf
            style = style & "  -moz-border-radius: " & nCorner - 2 & "px;" & vbCrLf
            style = style & "  border-radius: " & nCorner - 2 & "px;" & vbCrLf
            style = style & "}" & vbCrLf

            ' The centre person's text size is 7% of its column width, stored as an Integer. For a
            ' 299 px column that is 20.93, which becomes 21 px.
            nFactor = aPitch(0) * 0.07
            ' Rules m0 and f0 are both emitted for the centre person, because which one is used is
            ' decided later from the main form's sex setting.
            style = style & ".m0 {" & vbCrLf
            style = style & "	 text-align: center;" & vbCrLf
            style = style & "	 background-color: #FFFFFF;" & vbCrLf
            style = style & "	 border: thin solid rgb" & sLineColor2 & ";" & vbCrLf
            style = style & "	 width: " & CInt(aPitch(0) * 0.9) & "px;" & vbCrLf
            style = style & "  -webkit-border-radius: " & nCorner & "px;" & vbCrLf
            style = style & "  -moz-border-radius: " & nCorner & "px;" & vbCrLf
            style = style & "	 border-radius: " & nCorner & "px" & vbCrLf
            style = style & "}" & vbCrLf
            style = style & ".f0 {" & vbCrLf
            style = style & "	 text-align: center;" & vbCrLf
            style = style & "	 background-color: #FFFFFF;" & vbCrLf
            style = style & "	 border: thin solid rgb" & sLineColor & ";" & vbCrLf
            style = style & "	 width: " & CInt(aPitch(0) * 0.9) & "px;" & vbCrLf
            style = style & "  -webkit-border-radius: " & nCorner & "px;" & vbCrLf
            style = style & "  -moz-border-radius: " & nCorner & "px;" & vbCrLf
            style = style & "	 border-radius: " & nCorner & "px;" & vbCrLf
            style = style & "}" & vbCrLf
            style = style & ".td0 {" & vbCrLf
            style = style & "  font-family: Arial, Helvetica, sans-serif;" & vbCrLf
            style = style & "  font-size: " & nFactor & "px;" & vbCrLf
            style = style & "  font-style: normal;" & vbCrLf
            style = style & "  font-weight: bold;" & vbCrLf
            style = style & "	 text-align: center;" & vbCrLf
            style = style & "}" & vbCrLf
            style = style & ".dat0 {" & vbCrLf
            style = style & "  font-family: Arial, Helvetica, sans-serif;" & vbCrLf
            style = style & "  font-size: " & nFactor & "px;" & vbCrLf
            style = style & "  font-style: normal;" & vbCrLf
            style = style & "  font-weight: bold;" & vbCrLf
            style = style & "	 text-align: center;" & vbCrLf
            style = style & "}" & vbCrLf
            style = style & ".ctr {" & vbCrLf
            style = style & "	text-align: center;" & vbCrLf
            style = style & "}" & vbCrLf

            style = style & ".lft {" & vbCrLf
            style = style & "	align: left;" & vbCrLf
            style = style & "}" & vbCrLf

            'box styles for each generation of ancestors
            For nz1 = 1 To nGenWidth
                ' Generation g gets rules m g and f g with boxes 90% as wide as the column, so a
                ' gap is left before the next column.
                nFactor = aPitch(nz1) * 0.1
                style = style & ".m" & nz1 & " {" & vbCrLf
                style = style & "	 text-align: center;" & vbCrLf
                style = style & "	 background-color: #FFFFFF;" & vbCrLf
                style = style & "	 border: thin solid rgb" & sLineColor2 & ";" & vbCrLf
                style = style & "	 width: " & CInt(aPitch(nz1) * 0.9) & "px;" & vbCrLf
                style = style & "  -webkit-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "  -moz-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "	 border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "}" & vbCrLf
                style = style & ".f" & nz1 & " {" & vbCrLf
                style = style & "	 text-align: center;" & vbCrLf
                style = style & "	 background-color: #FFFFFF;" & vbCrLf
                style = style & "	 border: thin solid rgb" & sLineColor & ";" & vbCrLf
                style = style & "	 width: " & CInt(aPitch(nz1) * 0.9) & "px;" & vbCrLf
                style = style & "  -webkit-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "  -moz-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "	 border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "}" & vbCrLf
            Next nz1

            'these are for titles and information
            nLargest = nLastGenWidth
            ' td and dat text sizes follow whichever side has more columns, and use the descendant
            ' pitches when the counts are equal. Either way nz1 never exceeds the upper bound of
            ' the array it reads.
            If nGenWidth > nLargest Then nLargest = nGenWidth
            For nz1 = 1 To nLargest
                If nLargest > nLastGenWidth Then
                    nFactor = aPitch(nz1) * 0.07  'smaller text for ancestor info - uses nFactor as text size
                Else
                    nFactor = aLastPitch(nz1) * 0.07  'get text size for children list
                End If
                style = style & ".td" & nz1 & " {" & vbCrLf
                style = style & "  font-family: Arial, Helvetica, sans-serif;" & vbCrLf
                style = style & "  font-size: " & nFactor & "px;" & vbCrLf
                style = style & "  font-style: normal;" & vbCrLf
                style = style & "  font-weight: bold;" & vbCrLf
                style = style & "	 text-align: center;" & vbCrLf
                style = style & "}" & vbCrLf
                style = style & ".dat" & nz1 & " {" & vbCrLf
                style = style & "  font-family: Arial, Helvetica, sans-serif;" & vbCrLf
                style = style & "  font-size: " & nFactor & "px;" & vbCrLf
                style = style & "  font-style: normal;" & vbCrLf
                style = style & "  font-weight: bold;" & vbCrLf
                style = style & "}" & vbCrLf
            Next nz1

            ' Builds a gradient from white towards child colour 1. nR, nG and nB start as the full
            ' distance from 255 to that colour.
            nRedStep = btnColorChild1.BackColor.R
            nGreenStep = btnColorChild1.BackColor.G
            nBlueStep = btnColorChild1.BackColor.B
            nR = 255 - nRedStep
            nG = 255 - nGreenStep
            nB = 255 - nBlueStep

            ' With three or more levels, the distance is split over nLastGenWidth - 1 steps. For a
            ' red value of 155 and 3 levels, the step is 50, so level 1 gets 205 and level 2 gets
            ' 155. With exactly 2 levels, the single level gets the full step and lands on the
            ' base colour.
            If nLastGenWidth > 2 Then
                nR = (255 - nRedStep) / (nLastGenWidth - 1)
                nG = (255 - nGreenStep) / (nLastGenWidth - 1)
                nB = (255 - nBlueStep) / (nLastGenWidth - 1)
            End If

            ' Runs only when descendants were requested. Otherwise no mc, fc or child rules are
            ' written.
            For nZ1 = 1 To nLastGenWidth - 1
                nRedStep = 255 - (nR * nZ1)
                nGreenStep = 255 - (nG * nZ1)
                nBlueStep = 255 - (nB * nZ1)
                If nRedStep < 0 Then nRedStep = 0
                If nGreenStep < 0 Then nGreenStep = 0
                If nBlueStep < 0 Then nBlueStep = 0
                sFontColor = "(" & nRedStep & "," & nGreenStep & "," & nBlueStep & ")"

                nFactor = aLastPitch(nZ1) * 0.07
                ' Text on descendant labels is never smaller than 6 px.
                If nFactor < 6 Then nFactor = 6
                style = style & ".mc" & nZ1 & " {" & vbCrLf
                style = style & "	 text-align: center;" & vbCrLf
                style = style & "	 background-color: #FFFFFF;" & vbCrLf
                style = style & "	 border: thin solid rgb" & sLineColor2 & ";" & vbCrLf
                style = style & "	 width: " & CInt(aLastPitch(nZ1) * 0.9) & "px;" & vbCrLf
                style = style & "  -webkit-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "  -moz-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "	 border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "}" & vbCrLf
                style = style & ".fc" & nZ1 & " {" & vbCrLf
                style = style & "	 text-align: center;" & vbCrLf
                style = style & "	 background-color: #FFFFFF;" & vbCrLf
                style = style & "	 border: thin solid rgb" & sLineColor & ";" & vbCrLf
                style = style & "	 width: " & CInt(aLastPitch(nZ1) * 0.9) & "px;" & vbCrLf
                style = style & "  -webkit-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "  -moz-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "	 border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "}" & vbCrLf
                style = style & ".child" & nZ1 & " {" & vbCrLf
                style = style & "  font-family: Arial, Helvetica, sans-serif;" & vbCrLf
                style = style & "  font-size: " & nFactor & "px;" & vbCrLf
                style = style & "  font-style: normal;" & vbCrLf
                style = style & "  font-weight: bold;" & vbCrLf
                style = style & "	 text-align: center;" & vbCrLf
                style = style & "	 background-color: rgb" & sFontColor & ";" & vbCrLf
                style = style & "	 border: thin solid rgb" & sLineColor & ";" & vbCrLf
                style = style & "	 width: " & CInt(aLastPitch(nZ1) * 0.9) & "px;" & vbCrLf
                ' Each level's header box is as tall as the whole canvas, giving a coloured band
                ' behind that column.
                style = style & "	 height: " & m & "px;" & vbCrLf
                style = style & "  -webkit-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "  -moz-border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "	 border-radius: " & nCorner & "px;" & vbCrLf
                style = style & "}" & vbCrLf
                style = style & ".idlist {" & vbCrLf
                style = style & " color: rgb" & sContent & ";" & vbCrLf
                style = style & "}" & vbCrLf
            Next nZ1

            style = style & "-->" & vbCrLf
            style = style & "</style>" & vbCrLf & vbCrLf

            'headers
            htmlout = ""


            '***html header
            sTitle = getTitleFromID(aPath(1, 1))

            ' The title becomes the file name below, so path separators, colons and other characters
            ' not allowed in file names are replaced.
            sTitle = Replace(Replace(Replace(sTitle, ":", " "), "/", "-"), "\", "-")
            ' The colon and slash replacements above run first. A colon therefore becomes a space
            ' and a slash a hyphen before this loop hyphenates anything else.
            For Each cBad As Char In Path.GetInvalidFileNameChars()
                sTitle = sTitle.Replace(cBad, "-"c)
            Next

            'use these below for header and separate the style part
            htmlout = "<!DOCTYPE HTML>" & "<html>" & "<head>" _
            & "<title>" & sTitle & "</title>" & vbCrLf _
            & style _
            & "</head>" _
            & "<body>"

            ' The connecting lines exist only as script, so without script the page shows boxes
            ' without lines.
            htmlout = htmlout & "<noscript><h2>For this to display properly you should enable javascript using your browser options</h2></noscript>"

            ' The canvas has the same pixel size as the computed layout. The cxt variable declared
            ' in the next script block is shared by every later script block, so this must come
            ' before any line drawing.
            htmlout = htmlout & "<canvas id='myCanvas' width='" & i & "' height='" & m & "' style='border:1px solid #c3c3c3;'>" _
            & "If you can see this text your browser does not support <br>the latest standards and cannot show the connecting lines.<br>Please select a different browser using Tools > Options > Browser" _
            & "</canvas>"
            htmlout = htmlout & "<script>"
            htmlout = htmlout & "var c=document.getElementById('myCanvas');"
            htmlout = htmlout & "var cxt=c.getContext('2d');"
            htmlout = htmlout & "</script>"


            ' Generation g ends up with its first box at m / 2^g and a pitch of m / 2^(g-1),
            ' because the nLastGenWidth terms cancel. With m = 693, generation 1 sits at about
            ' 346, and generation 2 sits at 173 and about 520.
            nYInch = m / (2 ^ (nLastGenWidth - 1) * 2) '<--- base on nLastGen 

            ' Left to right leaves room on the left for the descendant columns before the centre
            ' box. The other direction mirrors that position from the right edge.
            If ComboBoxDirection.Text = "Left to Right" Then
                nLrStart = nXSTart     'starting X position
                For nz = 1 To nLastGenWidth - 1
                    nLrStart = nLrStart + aLastPitch(nz)
                Next nz
            Else
                nLrStart = nXSTart    'starting X position
                For nz = 1 To nLastGenWidth - 1
                    nLrStart = nLrStart + aLastPitch(nz)
                Next nz
                nLrStart = i - nLrStart - aPitch(0) + (2 * nXSTart)
            End If

            ' Generation g draws 2^(g-1) boxes, each centred in an equal vertical slot.
            For nGenerationNumber = 1 To nGenWidth 'loop through generations

                'top of box
                nLrSTop = 2 ^ (nLastGenWidth - nGenerationNumber) * nYInch

                nPitch = 2 ^ (nLastGenWidth + 1 - nGenerationNumber) * nYInch  'offset from one to next on y pitch
                For nj = 1 To 2 ^ (nGenerationNumber - 1) 'loop through boxes in a generation and draw
                    nYStart = nLrSTop + ((nj - 1) * nPitch)
                    nChildLevel = nGenerationNumber - 1
                    ' Odd positions use the male rule and even positions the female rule. The
                    ' centre person instead follows the main form's sex choice.
                    If nj Mod 2 = 1 Then
                        sSex = "m" & nChildLevel
                    Else
                        sSex = "f" & nChildLevel
                    End If
                    If nGenerationNumber = 1 Then
                        If My.Forms.Form1.ComboBoxSex.Text = "F" Then
                            sSex = "f0"
                        Else
                            sSex = "m0"
                        End If
                        ' The centre person's call receives half the next column's pitch as
                        ' nPadMax, while each other ancestor's call receives a quarter of its own
                        ' column's pitch.
                        nPadMax = CInt(aPitch(nGenerationNumber) * 0.5)
                        htmlout = htmlout & "<div Style = " & Chr(34) & "top: " & nYStart &
                                    "px; left: " & nLrStart & "px; position: absolute; z-index: 2; visibility: show;" & Chr(34) & " class=" & Chr(34) &
                                    sSex & Chr(34) & "> " & getPersonAndSpousesFromID(aPath(nGenerationNumber, nj), bUsePicture, True, False, nPadMax, bUseDates, nChildLevel, False) & "</div>" & vbCrLf
                    Else
                        nPadMax = CInt(aPitch(nGenerationNumber) * 0.25)
                        htmlout = htmlout & "<div Style = " & Chr(34) & "top: " & nYStart &
                                    "px; left: " & nLrStart & "px; position: absolute; z-index: 2; visibility: show;" & Chr(34) & " class=" & Chr(34) &
                                    sSex & Chr(34) & "> " & getPersonFromID(aPath(nGenerationNumber, nj), bUsePicture, True, False, nPadMax, bUseDates, nChildLevel, True) & "</div>" & vbCrLf
                    End If

                    'draw lines
                    htmlout = htmlout & "<script>"
                    ' Left to right: an even box draws a vertical line up by one pitch, at the
                    ' same x, to the y of the odd box before it. Every generation except the
                    ' outermost also draws a horizontal line. It starts just inside the box and
                    ' runs 1.09 column widths out, 2 px below the box top (nYStart - 3 + 5).
                    If ComboBoxDirection.Text = "Left to Right" Then
                        If nj Mod 2 = 0 Then
                            htmlout = htmlout & "cxt.moveTo(" & nLrStart + aPitch(nGenerationNumber - 1) - aPitch(nGenerationNumber) - nXSTart & "," & nYStart - nYSTPad & ");"
                            htmlout = htmlout & "cxt.lineTo(" & nLrStart + aPitch(nGenerationNumber - 1) - aPitch(nGenerationNumber) - nXSTart & "," & nYStart - nPitch - nYSTPad & ");"
                            htmlout = htmlout & "cxt.stroke();"
                        End If
                        If nGenerationNumber < nGenWidth Then
                            nLstTop = nLrStart - nXSTart + 10
                            nLastLineStart = nLrStart - nXSTart + aPitch(nGenerationNumber - 1) * 1.09
                            htmlout = htmlout & "cxt.moveTo(" & nLstTop & "," & nYStart - nYSTPad + 5 & ");"
                            htmlout = htmlout & "cxt.lineTo(" & nLastLineStart & "," & nYStart - nYSTPad + 5 & ");"
                            htmlout = htmlout & "cxt.stroke();"
                        End If
                    Else
                        ' Right to left: the vertical line uses the x where the previous
                        ' generation's horizontal lines ended. Generation 1 has only an odd box,
                        ' so the initial value of nFirstLineStart is never used.
                        If nj Mod 2 = 0 Then
                            htmlout = htmlout & "cxt.moveTo(" & nFirstLineStart & "," & nYStart - nYSTPad & ");"
                            htmlout = htmlout & "cxt.lineTo(" & nFirstLineStart & "," & nYStart - nPitch - nYSTPad & ");"
                            htmlout = htmlout & "cxt.stroke();"
                        End If
                        If nGenerationNumber < nGenWidth Then
                            nLstTop = nLrStart - nXSTart + 10
                            ' Right to left, the horizontal line runs leftwards past the box's
                            ' left edge by 19% of the next column's pitch. The next column in that
                            ' direction is the generation drawn next.
                            nLastLineStart = nLrStart - nXSTart - aPitch(nGenerationNumber + 1) * 0.19
                            htmlout = htmlout & "cxt.moveTo(" & nLstTop & "," & nYStart - nYSTPad + 5 & ");"
                            htmlout = htmlout & "cxt.lineTo(" & nLastLineStart & "," & nYStart - nYSTPad + 5 & ");"
                            htmlout = htmlout & "cxt.stroke();"
                        End If
                    End If
                    htmlout = htmlout & "</script>"

                Next nj

                ' Moves to the next ancestor column: rightwards by this column's width, or
                ' leftwards by the next one's.
                If ComboBoxDirection.Text = "Left to Right" Then
                    nLrStart = nLrStart + aPitch(nGenerationNumber - 1)
                Else
                    nLrStart = nLrStart - aPitch(nGenerationNumber)
                    ' Keeps the end x of this generation's horizontal lines for the next
                    ' generation's vertical joins.
                    nFirstLineStart = nLastLineStart
                End If

            Next nGenerationNumber


            'now do children of the last generation of parents

            sIndChar = "u"
            sIndChars = ""

            ' Resets to the same x as the centre box, because descendant columns are placed
            ' relative to it.
            If ComboBoxDirection.Text = "Left to Right" Then
                nLrStart = nXSTart    'starting X position
                For nz = 1 To nLastGenWidth - 1
                    nLrStart = nLrStart + aLastPitch(nz)
                Next nz
            Else
                nLrStart = nXSTart    'starting X position
                For nz = 1 To nLastGenWidth - 1
                    nLrStart = nLrStart + aLastPitch(nz)
                Next nz
                nLrStart = i - nLrStart - aPitch(0) + (2 * nXSTart)
            End If

            ' Seeded with the centre person. Each pass replaces the array with the children of the
            ' previous level's IDs, so level j holds the j-th descendant generation.
            aPathChSave(0) = aPath(1, 1)
            For j = 1 To nLastGenWidth - 1
                aPathChSave = GetChildrenArray(aPathChSave)
                ' The level header sits at y 8 and the first person of each level at y 53.
                nRefY = nYSTPad + 5
                nYStart = nRefY + 45
                nPadMax = CInt(aLastPitch(j) * 0.25)
                If ComboBoxDirection.Text = "Left to Right" Then
                    ' Left to right, descendant columns step leftwards by their own width. In the
                    ' other direction they step right by the previous column's width. For j = 1
                    ' that is aLastPitch(0), which equals the centre column's width.
                    nLrStart = nLrStart - aLastPitch(j)   'change to last gen
                Else
                    nLrStart = nLrStart + aLastPitch(j - 1)
                End If
                'write label for each level
                Select Case j
                    Case 1
                        sIndChars = "Children"
                    Case 2
                        sIndChars = "Grandchildren"
                    Case 3
                        sIndChars = "Great Grandchildren"
                    ' Level 4 reads "Great x2 Grandchildren", level 5 "Great x3 Grandchildren",
                    ' and so on.
                    Case Else
                        sIndChars = "Great x" & j - 2 & " Grandchildren"
                End Select
                htmlout = htmlout & "<div Style = " & Chr(34) & "top: " & nRefY & "px; left: " & nLrStart & "px; position: absolute; z-index: 2; visibility: show; " & Chr(34) & " class=" & Chr(34) & "child" & j & Chr(34) & ">" & sIndChars & "</div>" & vbCrLf
                ' People are spread over the canvas height. The loop draws indices 0 to upper
                ' bound - 1, so an upper bound of 4 draws four people m/4 apart. With an upper
                ' bound of 0, the Double quotient is infinite but the loop runs no times.
                nYEndPad = (m) / (aPathChSave.GetUpperBound(0))
                'build label for children
                For nz = 0 To aPathChSave.GetUpperBound(0) - 1
                    ' The class is "mc" or "fc" plus the level, taken from the lower-cased gender
                    ' code. Only those two prefixes have rules generated above.
                    sIndChar = LCase(GetGenderFromID(aPathChSave(nz))) & "c"
                    htmlout = htmlout & "<div Style = " & Chr(34) & "top: " & nYStart & "px; left: " & nLrStart & "px; position: absolute; z-index: 2; visibility: show; " & Chr(34) & " class=" & Chr(34) & sIndChar & j & Chr(34) & "> " & getPersonFromID(aPathChSave(nz), bUsePicture, True, False, nPadMax, bUseDates, j, False) & "</div>" & vbCrLf
                    nYStart = nYStart + nYEndPad
                Next nz
            Next j
            htmlout = htmlout & "</body></html>"
            ' Every backslash in the page, including those in names and text, becomes a forward
            ' slash. The file path is built afterwards and keeps its backslashes.
            htmlout = Replace(htmlout, "\", "/")

            ' A later export for the same centre person reuses this name.
            sHtmlPath = gsFamilyPath & "my_files\" & sTitle & ".htm"

            ' False opens the file for overwriting rather than appending.
            Using OutFile As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sHtmlPath, False)
                OutFile.WriteLine(htmlout)
                OutFile.Close()
            End Using


            ReadInBrowser(sHtmlPath)


        Catch ex As Exception
            ' Any failure in the steps above lands here. If it happens before the file is opened,
            ' nothing is written and the browser is not opened.
            MsgBox(Err.Description & Err.Number)
        End Try

    End Sub


    ''' <summary>
    ''' Converts between millimetres and inches. A text that is not a number, or a conversion that
    ''' throws, shows a message and returns 0.0.
    ''' </summary>
    Private Function ConvertUnits(ByVal sIn As String, ByVal atob As String) As Double
        Dim DoConvert As Double = 0.0
        Try
            If IsNumeric(sIn) Then
                If atob = "mmtoinch" Then
                    ' Millimetres become inches rounded to two places: 297 gives 11.69.
                    DoConvert = Math.Round(CDbl(sIn) / 25.4, 2)
                Else
                    ' Any other atob value converts inches to whole millimetres: 11.69 × 25.4 =
                    ' 296.93, which gives 297.
                    DoConvert = Math.Round(CDbl(sIn) * 25.4)
                End If
                Return DoConvert
            Else
                MsgBox("Not a valid number!")
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Function

    Private Sub TextBoxWidth_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxWidth.TextChanged
        ' The handler reacts only while the user is typing in the box. Clearing the box also
        ' triggers the message, because empty text is not numeric.
        If TextBoxWidth.Focused = True Then
            If IsNumeric(TextBoxWidth.Text) Then
                TextBoxWidthInches.Text = ConvertUnits(TextBoxWidth.Text, "mmtoinch")
                ' The preview is one fifth of the millimetre width, so 297 gives 59.4, stored as a
                ' 59 px width.
                PictureBox1.Width = CDbl(TextBoxWidth.Text) / 5
                IndicateButton()
            Else
                MsgBox("This is not a number.", MsgBoxStyle.Information, "Checking")
            End If
        End If

    End Sub
End Class
