' Builds ancestor charts as standalone HTML pages and opens them in a browser. Both chart handlers
' take a six-generation grid of person ids from MakeAncestorArray, place each person as an
' absolutely positioned div, and draw the connecting lines with small canvas script blocks. They
' then scan gArrPerson for the focal person's visible children and those children's children, and
' place these beside or above the chart. The page is written into my_files under gsFamilyPath,
' named from the focal title and the button, and passed to ReadInBrowser; any exception is shown
' in a message box.
Option Explicit On
Imports System.IO
Imports Ionic.Zip
Partial Public Class fDialogueExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills columns 3 to 6 of row m_iListRow in m_arrList from the person's row in gArrPerson:
    ''' columns 4 and 2 are copied as they are, and columns 7 and 9 are reduced by GetYear. The
    ''' caller must set m_iListRow first. An id of zero or less leaves the row untouched.
    ''' </summary>
    Private Sub FillNameYOBYOD(ByVal iID As Integer)
        Try
            Dim iRow As Integer = 0
            If iID > 0 Then
                iRow = GetPersonRowFromID(iID)
                m_arrList(3, m_iListRow) = gArrPerson(4, iRow)
                m_arrList(4, m_iListRow) = gArrPerson(2, iRow)
                m_arrList(5, m_iListRow) = GetYear(gArrPerson(7, iRow))
                m_arrList(6, m_iListRow) = GetYear(gArrPerson(9, iRow))
            End If
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Handles four buttons and draws a chart whose generations run across the page, with each
    ''' generation as a vertical column of boxes. The sender's name alone picks the direction, the
    ''' page size and the stylesheet.
    ''' </summary>
    Private Sub TVAerialView(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnTVAerialLeft.Click, btnTVAerialRight.Click, btnTVAerialPortraitLeft.Click, btnTVAerialPortraitRight.Click
        Try
            Dim iAllID(,) As Integer
            ReDim iAllID(6, 32)
            ' Column iCol of the result holds generation iCol, with the focal person at (1, 1).
            ' The loops below read one column per generation and up to 32 rows.
            iAllID = MakeAncestorArray(6)
            ' iAllID(1, 1 to iAllID(2, 1 to 4, 2 to iAllID(3, 1 to 8, 2 to 
            ' From the figures listed above we can calculate positions and draw the boxes
            Dim sCSS As String = "xy.css"
            Dim sHtml As String = ""
            Dim sTempFile As String = ""
            Dim iDirection As Integer
            ' These are the landscape defaults. Each generation column is lSpaceForChart pixels
            ' wide, and lSpaceForBars is the offset within a column where a box's outgoing
            ' connector starts.
            Dim iWidth As Integer = 1200
            Dim iHeight As Integer = 820
            Dim lXSpace As Long = 20
            Dim lSpaceForChart As Long = 150
            Dim lSpaceForBars As Long = 120
            Dim iMaxCol As Integer = 6  ' Row 6 is greatgreatgrand parents, row 3,2,3,4,5,6
            Dim iMaxRow As Integer = 4  ' Actually col number not row...1 = grandgrandgrand, 2 = parents, 3 = grandparents, 4 = self
            ' Keeps two generation columns free on the descendant side of the chart, one for
            ' children and one for grandchildren.
            Dim iNoAncestors As Integer = 2
            Dim lBoxWidth As Long = 35
            Dim lChildBoxWidth As Long = 30
            Dim lBoxHeight As Long = 800
            ' The Left buttons set iDirection to 1, which puts the focal person near the left with
            ' older generations moving right. The Right buttons set -1, which mirrors the layout.
            ' The Portrait buttons also swap width and height, lengthen the usable column to 1180
            ' px, tighten the spacing and switch to xyp.css.
            If sender.name = "btnTVAerialLeft" Then
                iDirection = 1
            ElseIf sender.name = "btnTVAerialRight" Then
                iDirection = -1
            ElseIf sender.name = "btnTVAerialPortraitLeft" Then
                iDirection = 1
                iWidth = 820
                iHeight = 1200
                lBoxHeight = 1180
                lSpaceForChart = 100
                lSpaceForBars = 80
                sCSS = "xyp.css"
            ElseIf sender.name = "btnTVAerialPortraitRight" Then
                iDirection = -1
                iWidth = 820
                iHeight = 1200
                lBoxHeight = 1180
                lSpaceForChart = 100
                lSpaceForBars = 80
                sCSS = "xyp.css"
            End If
            Dim iFirstR As Integer
            Dim lLeft, lTop As Long
            Dim sBoxID As String
            Dim iBoxHeight As Integer = 8
            Dim iBoxWidth As Integer = 8
            ' Colons and slashes are removed from the title because it also becomes part of the
            ' output file name.
            Dim sTitle As String = getTitleFromID(iAllID(1, 1))
            sTitle = Replace(Replace(Replace(sTitle, ":", " "), "/", "-"), "\", "-")
            sHtml = "<!DOCTYPE HTML>" & _
            "<html>" & _
            "<head>" & _
            "<title>" & sTitle & "</title>" & _
            "<link href='../../" & sCSS & "' rel='stylesheet'>" & _
            "</head>" & _
            "<body>"

            ' Warning for those with javascript disabled
            sHtml &= "<noscript><h2>For this to display properly you should enable javascript using your browser options</h2></noscript>"

            ' Create the canvas
            sHtml &= "<canvas id='myCanvas' width='" & iWidth & "' height='" & iHeight & "' style='border:1px solid #c3c3c3;'>If you can see this text your browser does not support <br>the latest standards and cannot show the connecting lines.<br>Please select a different browser using Tools > Options > Browser</canvas>"
            ' Defines the global canvas context cxt. Every later script block calls cxt, so this
            ' block must come before any of them in the page.
            sHtml &= "<script>"
            sHtml &= "var c=document.getElementById('myCanvas');"
            sHtml &= "var cxt=c.getContext('2d');"
            sHtml &= "</script>"

            ' Draw the ancestor boxes by row/generation
            For iCol As Integer = 1 To iMaxCol
                ' Generation iCol has 2^(iCol-1) boxes, spaced lBoxHeight/(2^(iCol-1)+1) apart.
                ' With the landscape value of 800 and iCol=3 the spacing is 160, so rows 1 to 4
                ' sit at 160, 320, 480 and 640, and row 5 reaches 800 and ends the loop through
                ' the Exit For test.
                For iRow As Integer = 1 To 32
                    If iDirection = 1 Then
                        ' Direction 1 gives lLeft = 20 + (iCol+1)*150, so the focal column sits at
                        ' 320 and generation 6 at 1070. Direction -1 gives 20 + (6-iCol)*150, so
                        ' the focal column sits at 770 and generation 6 at 20.
                        lLeft = lXSpace + ((iCol - 1 + iNoAncestors) * lSpaceForChart)
                    Else
                        lLeft = lXSpace + ((iMaxCol - iCol) * lSpaceForChart)
                    End If
                    iFirstR = 2 ^ (iCol - 1) + 1
                    ' The Double quotient is rounded into a Long. For generation 6 in landscape,
                    ' the spacing is 800/33, about 24.24, so row 32 lands at 776.
                    lTop = iRow * (lBoxHeight / iFirstR)
                    If lTop >= lBoxHeight - 2 Then Exit For
                    ' The CSS class alternates between "f" on even rows and "m" on odd rows. The
                    ' focal box gets its own class.
                    If iRow Mod 2 = 0 Then
                        sBoxID = "f"
                    Else
                        sBoxID = "m"
                    End If
                    If iCol = 1 And iRow = 1 Then
                        sBoxID = "focal"
                    End If
                    ' Generations 5 and 6 are passed False as the second getPersonFromID argument,
                    ' while nearer generations are passed True.
                    If iCol > iMaxRow Then
                        sHtml &= "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""" & sBoxID & """> " & getPersonFromID(iAllID(iCol, iRow), False, False, False, 40, True, 1, True) & "</div>" & vbCrLf
                    Else
                        sHtml &= "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""" & sBoxID & """> " & getPersonFromID(iAllID(iCol, iRow), True, False, False, 40, True, 1, True) & "</div>" & vbCrLf
                    End If
                    ' Now join the boxes
                    If iMaxCol - iCol <= 0 Then
                    Else
                        If iDirection = 1 Then
                            lLeft = lXSpace + ((iCol - 1 + iNoAncestors) * lSpaceForChart)
                        Else
                            ' In direction -1 the column start is pulled back by lSpaceForBars.
                            ' This cancels the +lSpaceForBars added when the stub is drawn, so the
                            ' stub starts near the column's left edge and runs leftwards.
                            lLeft = lXSpace + ((iMaxCol - iCol) * lSpaceForChart) - lSpaceForBars
                        End If
                        sHtml &= "<script>"
                        ' The stub starts 8 px before the bar offset and runs (150-120)/2 = 15 px
                        ' in iDirection. For the focal box in direction 1 it goes from x=432 to
                        ' x=447 at y=400.
                        sHtml &= "cxt.moveTo(" & lLeft + lSpaceForBars - iBoxHeight & "," & lTop & ");"
                        sHtml &= "cxt.lineTo(" & lLeft + lSpaceForBars - iBoxHeight + ((lSpaceForChart - lSpaceForBars) / 2 * iDirection) & "," & lTop & ");"
                        sHtml &= "cxt.stroke();"
                        sHtml &= "</script>"
                    End If
                Next iRow
            Next iCol

            ' Now draw the horizontal connecting lines
            For iCol As Integer = 2 To iMaxCol
                ' Draws lines from each generation 2 and above back towards the stub of the
                ' previous generation. Direction 1 with iCol=2 gives lLeft=470, and the line runs
                ' from x=462 back to x=447, meeting the focal stub's end.
                For iRow As Integer = 1 To 32
                    If iDirection = 1 Then
                        lLeft = lXSpace + ((iCol - 1 + iNoAncestors) * lSpaceForChart)
                    Else
                        ' In direction -1 the offset is added instead. With iCol=2, lLeft=740, and
                        ' the line runs from 732 to 747, where it meets the mirrored focal stub.
                        lLeft = lXSpace + ((iMaxCol - iCol) * lSpaceForChart) + lSpaceForBars
                    End If
                    iFirstR = 2 ^ (iCol - 1) + 1
                    lTop = iRow * (lBoxHeight / iFirstR)
                    If lTop >= lBoxHeight - 2 Then Exit For
                    sHtml &= "<script>"
                    sHtml &= "cxt.moveTo(" & lLeft - iBoxHeight & "," & lTop & ");"
                    sHtml = sHtml & "cxt.lineTo(" & lLeft - iBoxHeight - ((lSpaceForChart - lSpaceForBars) / 2 * iDirection) & "," & lTop & ");"

                    ' Odd rows also draw a vertical line down by (lBoxHeight+1)/iFirstR to join
                    ' the pair. For generation 2 in landscape this is 267 to 534, which brackets
                    ' the focal stub at 400.
                    If iRow Mod 2 <> 0 Then
                        sHtml = sHtml & "cxt.lineTo(" & lLeft - iBoxHeight - ((lSpaceForChart - lSpaceForBars) / 2 * iDirection) & "," & lTop + ((lBoxHeight + 1) / iFirstR) & ");"
                    End If
                    sHtml &= "cxt.stroke();"
                    sHtml &= "</script>"
                Next iRow
            Next iCol

            ' Self
            Dim iRefPID As Integer = iAllID(1, 1)
            ' Each array starts with one slot. Every accepted entry is written into the last slot
            ' and then the array grows by one, so the final element is a spare. The drawing loops
            ' therefore stop at GetUpperBound-1: three visible children give an upper bound of 3
            ' with entries 0 to 2.
            Dim iChildren(0) As Integer
            Dim iGrandChildren(0) As Integer
            Dim rr As Integer
            Dim rc As Integer = 0
            Dim rj As Integer = 0
            For rr = 1 To gArrPerson.GetUpperBound(1)
                ' A person is a child if column 10 or column 11 equals the focal id as a string.
                ' Rows whose column 1 is "Not Print" or "Hide" are skipped, and so is their own
                ' search for grandchildren.
                If gArrPerson(10, rr) = CStr(iRefPID) Or gArrPerson(11, rr) = CStr(iRefPID) Then
                    ' Child is part of the latest generation
                    If gArrPerson(1, rr) = "Not Print" Or gArrPerson(1, rr) = "Hide" Then
                    Else
                        iChildren(rc) = gArrPerson(0, rr)
                        ' Grand child is their parent's partner. We will collect them for showing as grey.
                        For rs As Integer = 1 To gArrPerson.GetUpperBound(1)
                            ' Collects everyone whose column 10 or 11 matches the visible child's
                            ' id, skipping hidden ones. A grandchild with both parents among the
                            ' children is collected once for each of them.
                            If gArrPerson(10, rs) = gArrPerson(0, rr) Or gArrPerson(11, rs) = gArrPerson(0, rr) Then
                                ' If this gc is not printed, leave them out here.
                                If gArrPerson(1, rs) = "Not Print" Or gArrPerson(1, rs) = "Hide" Then
                                Else
                                    iGrandChildren(rj) = gArrPerson(0, rs)
                                    rj += 1
                                    ReDim Preserve iGrandChildren(rj)
                                End If

                            End If
                        Next rs
                    End If
                    ' The array grows only when the child was visible. This keeps the slot a
                    ' hidden child left unused free for the next visible one.
                    If gArrPerson(1, rr) = "Not Print" Or gArrPerson(1, rr) = "Hide" Then
                    Else
                        rc += 1
                        ReDim Preserve iChildren(rc)
                    End If
                End If
            Next rr
            If iNoAncestors > 0 Then
                ' Draw Self height was 75
                If iDirection = 1 Then
                    ' The children's column is the reserved slot next to the focal person: x=170
                    ' in direction 1 and x=920 in direction -1.
                    lLeft = lXSpace + (lSpaceForChart * (iNoAncestors - 1))
                Else
                    lLeft = lXSpace + (lSpaceForChart * (iMaxCol))
                End If

                iFirstR = 2
                lTop = 1 * (lBoxHeight / iFirstR) + iBoxWidth
                lBoxWidth = 30
                ' Centres the list on the focal height of 400+8 by moving up half the list's
                ' height. Three children at 30 px start at 363, then 393 and 423.
                lTop = lTop - (iChildren.GetUpperBound(0) * lBoxWidth / 2)
                For rr = 0 To iChildren.GetUpperBound(0) - 1
                    sHtml = sHtml & "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""c""> " & getPersonFromID(iChildren(rr), True, False, True, 40, True, 1, False) & "</div>" & vbCrLf
                    lTop = lTop + lBoxWidth
                Next rr
            End If
            If iNoAncestors > 1 Then
                ' actually row 1 of gc
                If iDirection = 1 Then
                    ' Grandchildren go one column further out: x=20 in direction 1 and x=1070 in
                    ' direction -1. They are spaced 25 px apart and centred the same way.
                    lLeft = lXSpace + (lSpaceForChart * (iNoAncestors - 2))
                Else
                    lLeft = lXSpace + (lSpaceForChart * (iMaxCol + 1))
                End If
                iFirstR = 2
                lTop = 1 * (lBoxHeight / iFirstR) + iBoxWidth
                lChildBoxWidth = 25
                ' Center vertically 
                lTop = lTop - (iGrandChildren.GetUpperBound(0) * lChildBoxWidth / 2)
                For rr = 0 To iGrandChildren.GetUpperBound(0) - 1
                    sHtml = sHtml & "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""gc""> " & getPersonFromID(iGrandChildren(rr), True, False, True, 40, True, 1, False) & "</div>" & vbCrLf
                    lTop = lTop + lChildBoxWidth
                Next rr
            End If

            sHtml &= "</body></html>"

            ' Turns every backslash in the whole page into a forward slash, including any returned
            ' by getPersonFromID.
            sHtml = Replace(sHtml, "\", "/")

            ' The name is the cleaned title plus the button name without its first three
            ' characters, for example "TVAerialLeft". The writer is opened with append False, so
            ' an existing chart of the same name is overwritten.
            sTempFile = gsFamilyPath & "my_files\" & sTitle & Mid(sender.name, 4) & ".htm"

            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sTempFile, False)
                sw.WriteLine(sHtml)
                sw.Close()
            End Using
            ReadInBrowser(sTempFile)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Handles the Up and Down buttons and draws the same ancestor data with generations as
    ''' horizontal rows. It uses five generations, xyv.css and per-generation box classes.
    ''' </summary>
    Private Sub EggTimerView(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEggTimerUp.Click, btnEggTimerDown.Click
        Try
            ' Setup page array
            Dim iAllID(,) As Integer
            ReDim iAllID(6, 32)
            iAllID = MakeAncestorArray(6)
            ' iAllID(1, 1 to iAllID(2, 1 to 4, 2 to iAllID(3, 1 to 8, 2 to (there are 2 columns of vertical boxes
            ' From the figures listed above we can calculate positions and draw the boxes
            Dim sHtml As String = ""
            Dim sTempFile As String = ""
            Dim iWidth As Integer = 1200
            Dim iHeight As Integer = 820
            Dim lTopSpace As Long = 10
            Dim lSpaceForChart As Long = 120 ' 150
            Dim lRightOfBars As Long = 65
            Dim iMaxCol As Integer = 5  ' Row 6 is greatgreatgrand parents, row 3,2,3,4,5,6
            Dim iMaxRow As Integer = 4  ' Actually col number not row...1 = grandgrandgrand, 2 = parents, 3 = grandparents, 4 = self
            Dim iNoAncestors As Integer = 2
            Dim lBoxWidth As Long = 35
            Dim lChildBoxWidth As Long = 30
            ' Here lBoxHeight equals the page width of 1200 and serves as the horizontal cut-off
            ' for each row of boxes.
            Dim lBoxHeight As Long = iWidth
            Dim iVertBarHeight As Integer
            ' This is the rise of the line from a parent box towards its child. It is 40 for Up
            ' and -80 for Down, and it is paired with the stub lengths set further down.
            If sender.name = "btnEggTimerUp" Then
                iVertBarHeight = lSpaceForChart / 3
            Else
                iVertBarHeight = (0 - lSpaceForChart) * 2 / 3
            End If
            Dim lVertBarHeight As Long
            Dim iFirstR As Integer
            Dim lLeft, lTop As Long
            Dim sBoxID As String
            Dim iBoxHeight As Integer = 8
            Dim iBoxWidth As Integer = 8
            Dim sTitle As String = getTitleFromID(iAllID(1, 1))
            sTitle = Replace(Replace(Replace(sTitle, ":", " "), "/", "-"), "\", "-")
            sHtml = "<!DOCTYPE HTML>" & _
            "<html>" & _
            "<head>" & _
            "<title>" & sTitle & "</title>" & _
            "<link href='../../xyv.css' rel='stylesheet'>" & _
            "</head>" & _
            "<body>"

            ' Warning for those with javascript disabled
            sHtml &= "<noscript><h2>For this to display properly you should enable javascript using your browser options</h2></noscript>"

            ' Create the canvas
            sHtml &= "<canvas id='myCanvas' width='" & iWidth & "' height='" & iHeight & "' style='border:1px solid #c3c3c3;'>If you can see this text your browser does not support <br>the latest standards and cannot show the connecting lines.<br>Please select a different browser using Tools > Options > Browser</canvas>"
            sHtml &= "<script>"
            sHtml &= "var c=document.getElementById('myCanvas');"
            sHtml &= "var cxt=c.getContext('2d');"
            sHtml &= "</script>"

            ' Draw the ancestor boxes by row/generation
            For iCol As Integer = 1 To iMaxCol
                For iRow As Integer = 1 To 32
                    If sender.name = "btnEggTimerUp" Then
                        ' Up gives lTop = 10 + (iCol+1)*120, so the focal person is at 250 and
                        ' generation 5 at 730, leaving 10 and 130 for grandchildren and children.
                        ' Down gives 10 + (5-iCol)*120, so the focal person is at 490 and
                        ' generation 5 at 10.
                        lTop = lTopSpace + ((iCol - 1 + iNoAncestors) * lSpaceForChart)
                    Else
                        lTop = lTopSpace + ((iMaxCol - iCol) * lSpaceForChart)
                    End If
                    iFirstR = 2 ^ (iCol - 1) + 1
                    ' Boxes are spaced 1200/(2^(iCol-1)+1) apart. For generation 3 the spacing is
                    ' 240, with centres at 240, 480, 720 and 960.
                    lLeft = iRow * (iWidth / iFirstR)
                    If lLeft >= lBoxHeight Then
                        Exit For
                    End If
                    ' The unshifted x is kept for the lines. Only the box is moved left, by 75, 50
                    ' or 32 px depending on the generation, so that it sits over its line.
                    Dim iLineLeft As Integer = lLeft
                    If iCol = 1 Then
                        lLeft = lLeft - 75
                    ElseIf iCol = 2 Then
                        lLeft = lLeft - 75
                    ElseIf iCol = 3 Then
                        lLeft = lLeft - 75
                    ElseIf iCol = 4 Then
                        lLeft = lLeft - 50
                    ElseIf iCol = 5 Then
                        lLeft = lLeft - 32
                    ElseIf iCol = 6 Then
                        lLeft = lLeft - 15
                    End If
                    If iRow Mod 2 = 0 Then
                        ' The generation number is appended to the class, for example "m3" or
                        ' "f3", so that each generation can be styled separately.
                        sBoxID = "f" & iCol
                    Else
                        sBoxID = "m" & iCol
                    End If
                    If iCol > iMaxRow Then
                        sHtml &= "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""" & sBoxID & """> " & getPersonFromID(iAllID(iCol, iRow), False, True, False, 40, True, 1, True) & "</div>" & vbCrLf
                    Else
                        sHtml &= "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""" & sBoxID & """> " & getPersonFromID(iAllID(iCol, iRow), True, False, False, 40, True, 1, True) & "</div>" & vbCrLf
                    End If
                    ' Now join the boxes
                    If iMaxCol - iCol <= 0 Then
                    Else
                        If sender.name = "btnEggTimerUp" Then
                            ' The stub is 80 px downward for Up and 40 px upward for Down.
                            ' Together with the parents' rise, 80+40 or 40+80 covers the 120 px
                            ' gap between generations.
                            lVertBarHeight = lSpaceForChart * 2 / 3
                        Else
                            lVertBarHeight = (0 - lSpaceForChart) / 3
                        End If
                        sHtml &= "<script>"
                        ' For Up, the focal stub runs from y=250 to y=330 at x=592.
                        sHtml &= "cxt.moveTo(" & iLineLeft - iBoxHeight & "," & lTop & ");"
                        sHtml &= "cxt.lineTo(" & iLineLeft - iBoxHeight & "," & lTop + lVertBarHeight & ");"
                        sHtml &= "cxt.stroke();"
                        sHtml &= "</script>"
                    End If
                Next iRow
            Next iCol
            ' Now draw the horizontal connecting lines
            For iCol As Integer = 2 To iMaxCol
                For iRow As Integer = 1 To 32
                    If sender.name = "btnEggTimerUp" Then
                        lTop = lTopSpace + ((iCol - 1 + iNoAncestors) * lSpaceForChart)
                    Else
                        lTop = lTopSpace + ((iMaxCol - iCol) * lSpaceForChart)
                    End If
                    iFirstR = 2 ^ (iCol - 1) + 1
                    lLeft = iRow * (iWidth / iFirstR)
                    If lLeft >= lBoxHeight Then
                        Exit For
                    End If
                    Dim iLineLeft As Integer = lLeft
                    sHtml &= "<script>"
                    sHtml = sHtml & "cxt.moveTo(" & iLineLeft - iBoxHeight & "," & lTop & ");"
                    ' Generation 2 for Up rises from 370 to 330. Odd rows then run horizontally to
                    ' the next sibling's x: from 392 to 792, straddling the focal line at 592.
                    sHtml = sHtml & "cxt.lineTo(" & iLineLeft - iBoxHeight & "," & lTop - iVertBarHeight & ");"
                    If iRow Mod 2 <> 0 Then
                        ' Draw the horizontal line to the right of the box
                        lLeft = (iRow + 1) * (iWidth / iFirstR)
                        sHtml = sHtml & "cxt.lineTo(" & lLeft - iBoxHeight & "," & lTop - iVertBarHeight & ");"
                    End If
                    sHtml &= "cxt.stroke();"
                    sHtml &= "</script>"
                Next iRow
            Next iCol
            Dim iRefPID As Integer = iAllID(1, 1)
            Dim iChildren(0) As Integer
            Dim iGrandChildren(0) As Integer
            Dim rr As Integer
            Dim rc As Integer = 0
            Dim rj As Integer = 0
            For rr = 1 To gArrPerson.GetUpperBound(1)
                If gArrPerson(10, rr) = CStr(iRefPID) Or gArrPerson(11, rr) = CStr(iRefPID) Then
                    ' Child is part of the latest generation
                    If gArrPerson(1, rr) = "Not Print" Or gArrPerson(1, rr) = "Hide" Then
                    Else
                        iChildren(rc) = gArrPerson(0, rr)
                        ' Grand child is their parent's partner. We will collect them for showing as grey.
                        For rs As Integer = 1 To gArrPerson.GetUpperBound(1)
                            If gArrPerson(10, rs) = gArrPerson(0, rr) Or gArrPerson(11, rs) = gArrPerson(0, rr) Then
                                ' If this gc is not printed, leave them out here.
                                If gArrPerson(1, rs) = "Not Print" Or gArrPerson(1, rs) = "Hide" Then
                                Else
                                    iGrandChildren(rj) = gArrPerson(0, rs)
                                    rj += 1
                                    ReDim Preserve iGrandChildren(rj)
                                End If

                            End If
                        Next rs
                    End If
                    If gArrPerson(1, rr) = "Not Print" Or gArrPerson(1, rr) = "Hide" Then
                    Else
                        rc += 1
                        ReDim Preserve iChildren(rc)
                    End If
                End If
            Next rr
            ' Used as the threshold between the two layouts for descendants. It is also compared
            ' with iNoAncestors, which decides whether grandchildren are drawn.
            Dim rx As Integer = 1
            If iNoAncestors > 0 Then
                ' Draw Self height was 75
                If sender.name = "btnEggTimerUp" Then
                    ' Up places children at y=130 and grandchildren at y=10. Down places them
                    ' below the focal row, at 550 and 670.
                    lTop = lTopSpace + (lSpaceForChart * (iNoAncestors - 1))
                Else
                    lTop = lTopSpace + (lSpaceForChart * (iMaxCol - 1)) + lSpaceForChart / 2
                End If
                ' An upper bound of 0 means no visible child was collected, so the loop in this
                ' branch draws nothing. One or more children go to the other branch.
                If iChildren.GetUpperBound(0) < rx Then
                    lLeft = iBoxHeight + (iWidth / 2)
                    lLeft = lLeft - (iChildren.GetUpperBound(0) * 80 / 2)
                    For rr = 0 To iChildren.GetUpperBound(0) - 1
                        sHtml = sHtml & "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""c""> " & getPersonFromID(iChildren(rr), False, True, False, 40, True, 1, True) & "</div>" & vbCrLf
                        lLeft = lLeft + 80
                    Next rr
                Else
                    lTop = lTop + 50
                    ' Centres the children around the page middle, then shifts left another 45 px.
                    ' Three children give 608-45-45 = 518, with boxes at 518, 548 and 578, moved
                    ' 50 px down from the row position.
                    lLeft = iBoxHeight + (iWidth / 2)
                    lLeft = lLeft - (iChildren.GetUpperBound(0) * 30 / 2)
                    lLeft = lLeft - 45
                    For rr = 0 To iChildren.GetUpperBound(0) - 1
                        sHtml = sHtml & "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""css-vertical-child""> " & getPersonFromID(iChildren(rr), True, False, True, 40, True, 1, True) & "</div>" & vbCrLf
                        lLeft = lLeft + 30
                    Next rr
                End If
            End If
            ' Draw Gc three rows in from the bottom
            If iNoAncestors > rx Then
                If sender.name = "btnEggTimerUp" Then
                    lTop = lTopSpace + (lSpaceForChart * (iNoAncestors - 2))
                Else
                    lTop = lTopSpace + (lSpaceForChart * iMaxCol) + lSpaceForChart / 2
                End If
                ' The same rules as for children apply, using the grandchild list and passing
                ' False as the last getPersonFromID argument.
                If iGrandChildren.GetUpperBound(0) < 1 Then
                    lLeft = iBoxHeight + (iWidth / 2)
                    lLeft = lLeft - (iGrandChildren.GetUpperBound(0) * 80 / 2)
                    For rr = 0 To iGrandChildren.GetUpperBound(0) - 1
                        sHtml = sHtml & "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""c""> " & getPersonFromID(iGrandChildren(rr), True, False, True, 40, True, 1, False) & "</div>" & vbCrLf
                        lLeft = lLeft + 80
                    Next rr
                Else
                    lTop = lTop + 50
                    lLeft = iBoxHeight + (iWidth / 2)
                    lLeft = lLeft - (iGrandChildren.GetUpperBound(0) * 30 / 2)
                    lLeft = lLeft - 45
                    For rr = 0 To iGrandChildren.GetUpperBound(0) - 1
                        sHtml = sHtml & "<div Style = ""top: " & lTop & "px; left: " & lLeft & "px; position: absolute; z-index: 2; visibility: show; "" class=""css-vertical-child""> " & getPersonFromID(iGrandChildren(rr), True, False, True, 40, True, 1, False) & "</div>" & vbCrLf
                        lLeft = lLeft + 30
                    Next rr
                End If

            End If
            sHtml &= "</body></html>"
            sHtml = Replace(sHtml, "\", "/")
            ' Uses the same naming as the horizontal chart, so the result is "EggTimerUp" or
            ' "EggTimerDown" after the title. The relative stylesheet link expects the page to sit
            ' two folders below the stylesheet.
            sTempFile = gsFamilyPath & "my_files\" & sTitle & Mid(sender.name, 4) & ".htm"
            Using sw As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(sTempFile, False)
                sw.WriteLine(sHtml)
                sw.Close()
            End Using
            ReadInBrowser(sTempFile)
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btnFamilyList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFamilyList.Click
        Try
            ' Lets pending window messages run before the wait cursor is shown and the list is
            ' built. The cursor is reset to the arrow on both the success path and the error path.
            My.Application.DoEvents()
            Me.Cursor = Cursors.WaitCursor

            CreateFamilyList()

            Me.Cursor = Cursors.Arrow
            Exit Sub
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            MsgBox(Err.Description)
        End Try
    End Sub

End Class
