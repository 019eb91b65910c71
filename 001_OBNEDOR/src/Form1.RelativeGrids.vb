Imports System.ComponentModel
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports Ionic.Zip
Imports System.Web.HttpUtility

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"
#End Region

    Private Sub GetSiblings(ByVal iRow As Integer, ByVal LastClick As Integer)
        'Everyone who shares a known father or mother with this person, this person included, in the order of gArrPerson
        Try
            Dim i As Integer
            Dim iGridRow As Integer
            Dim iMeGridRow As Integer = -1
            Dim iFirstShown As Integer = -1
            Dim iFather As Integer
            Dim iMother As Integer
            ' The scroll position is read while the old rows are still there, before Rows.Clear
            ' empties the grid. Any other LastClick value leaves iFirstShown at -1, so the rebuilt
            ' list opens at its top.
            If LastClick = 1 And DataGridViewSiblings.RowCount > 0 Then
                'Came from a click in this grid: keep it where it was scrolled
                iFirstShown = DataGridViewSiblings.FirstDisplayedScrollingRowIndex
            End If
            DataGridViewSiblings.Rows.Clear()
            ' Turning off the new-row placeholder keeps RowCount equal to the number of relatives
            ' added. The bounds checks at the end of this routine rely on that count.
            DataGridViewSiblings.AllowUserToAddRows = False
            DataGridViewSiblings.AllowUserToDeleteRows = False
            ' An iRow past the last person in gArrPerson leaves the grid empty instead of raising
            ' an index error.
            If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub
            ' A parent counts as known only when its converted value is above 0. For example, with
            ' father 12 and mother 0, anyone whose column 10 gives 12 is listed, half-siblings
            ' included, and the mother column is never compared.
            iFather = GetInteger(gArrPerson(10, iRow))
            iMother = GetInteger(gArrPerson(11, iRow))
            For i = 1 To gArrPerson.GetUpperBound(1)
                ' The i = iRow test adds this person even when both parents are unknown. So a
                ' valid iRow always yields at least one line, which the current-cell step below
                ' can select.
                If i = iRow _
                    Or (iFather > 0 And GetInteger(gArrPerson(10, i)) = iFather) _
                    Or (iMother > 0 And GetInteger(gArrPerson(11, i)) = iMother) Then
                    iGridRow = DataGridViewSiblings.Rows.Add(1)
                    With DataGridViewSiblings.Rows(iGridRow)
                        .Cells(0).Value = i
                        .Cells(1).Value = gArrPerson(0, i)
                        .Cells(2).Value = gArrPerson(4, i) & " " & gArrPerson(2, i)
                        ' Cell 3 joins the GetYear results for columns 7 and 9 with a hyphen. A
                        ' missing year still leaves the hyphen in place.
                        .Cells(3).Value = GetYear(gArrPerson(7, i)) & "-" & GetYear(gArrPerson(9, i))
                        .Cells(4).Value = gArrPerson(10, i)
                        .Cells(5).Value = gArrPerson(11, i)
                    End With
                    ' Only this person's grid row is remembered. It becomes the current row, so
                    ' the selection lands on the person being shown, not on the first sibling.
                    If i = iRow Then iMeGridRow = iGridRow
                End If
            Next i
            If iMeGridRow > -1 Then
                DataGridViewSiblings.CurrentCell = DataGridViewSiblings.Rows(iMeGridRow).Cells(2)
            End If
            ' The saved scroll position is restored only if the new list still reaches that far. A
            ' shorter list after a parent change would otherwise make the setter fail.
            If iFirstShown > -1 And iFirstShown < DataGridViewSiblings.RowCount Then
                DataGridViewSiblings.FirstDisplayedScrollingRowIndex = iFirstShown
            End If
        Catch ex As Exception
            MsgBox(Err.Description, , "Get Siblings")
        End Try
    End Sub

    ''' <summary>
    ''' A row is listed when its father or mother column, as converted by GetInteger, equals this
    ''' person's converted ID from column 0. The cells are laid out as in GetSiblings.
    ''' </summary>
    Private Sub GetChildren(ByVal iRow As Integer)
        'Everyone whose father or mother is this person, in the order of gArrPerson
        Try
            Dim i As Integer
            Dim iGridRow As Integer
            Dim iMeID As Integer
            DataGridViewChildren.Rows.Clear()
            DataGridViewChildren.AllowUserToAddRows = False
            DataGridViewChildren.AllowUserToDeleteRows = False
            If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub
            iMeID = GetInteger(gArrPerson(0, iRow))
            ' A negative ID ends the search with the grid already cleared. Any other value, zero
            ' included, is compared against both parent columns.
            If iMeID < 0 Then Exit Sub
            For i = 1 To gArrPerson.GetUpperBound(1)
                If GetInteger(gArrPerson(10, i)) = iMeID Or GetInteger(gArrPerson(11, i)) = iMeID Then
                    iGridRow = DataGridViewChildren.Rows.Add(1)
                    With DataGridViewChildren.Rows(iGridRow)
                        .Cells(0).Value = i
                        .Cells(1).Value = gArrPerson(0, i)
                        .Cells(2).Value = gArrPerson(4, i) & " " & gArrPerson(2, i)
                        .Cells(3).Value = GetYear(gArrPerson(7, i)) & "-" & GetYear(gArrPerson(9, i))
                        .Cells(4).Value = gArrPerson(10, i)
                        .Cells(5).Value = gArrPerson(11, i)
                    End With
                End If
            Next i
            ' The first child becomes current, with the name cell selected. An empty list leaves
            ' no current cell.
            If DataGridViewChildren.RowCount > 0 Then DataGridViewChildren.CurrentCell = DataGridViewChildren.Rows(0).Cells(2)
        Catch ex As Exception
            MsgBox(Err.Description, , "Get Children")
        End Try
    End Sub

    Public Sub GetSpouse(ByVal iRow As Integer)
        'One line for each marriage of this person, in the order of gArrMarriage. Cell 6 holds the row in gArrMarriage
        GetPartners(DataGridViewSpouse, gArrMarriage, iRow, "Get Spouse")
    End Sub

    Public Sub GetOther(ByVal iRow As Integer)
        'One line for each association of this person, in the order of gArrOther. Cell 6 holds the row in gArrOther
        GetPartners(DataGridViewOther, gArrOther, iRow, "Get Other")
    End Sub

    ''' <summary>
    ''' Fills dgv with the other person of each row of arrLinks (marriages or associations: left ID in
    ''' column 1, right ID in column 2) that names the person in row iRow of gArrPerson.
    ''' </summary>
    Private Sub GetPartners(ByVal dgv As DataGridView, ByVal arrLinks(,) As String, ByVal iRow As Integer, ByVal sTitle As String)
        Try
            Dim i As Integer
            Dim iGridRow As Integer
            Dim iPartnerRow As Integer
            Dim iMeID As Integer
            Dim sPartnerID As String
            dgv.Rows.Clear()
            dgv.AllowUserToAddRows = False
            dgv.AllowUserToDeleteRows = False
            If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub
            iMeID = GetInteger(gArrPerson(0, iRow))
            If iMeID < 0 Then Exit Sub
            For i = 1 To arrLinks.GetUpperBound(1)
                sPartnerID = ""
                ' Each link row is checked left side first. When this person is on the left, the
                ' right-hand ID is taken, and the right side is not checked as well.
                If GetInteger(arrLinks(1, i)) = iMeID Then
                    sPartnerID = arrLinks(2, i)
                ElseIf GetInteger(arrLinks(2, i)) = iMeID Then
                    sPartnerID = arrLinks(1, i)
                End If
                ' A line is added only when the other ID converts to zero or more and
                ' GetGeneralRowFromID finds it above row 0. A link pointing at a person no longer
                ' in gArrPerson is skipped silently.
                If GetInteger(sPartnerID) > -1 Then
                    iPartnerRow = GetGeneralRowFromID(gArrPerson, sPartnerID)
                    If iPartnerRow > 0 Then
                        iGridRow = dgv.Rows.Add(1)
                        With dgv.Rows(iGridRow)
                            .Cells(0).Value = iPartnerRow
                            .Cells(1).Value = gArrPerson(0, iPartnerRow)
                            .Cells(2).Value = gArrPerson(4, iPartnerRow) & " " & gArrPerson(2, iPartnerRow)
                            .Cells(3).Value = GetYear(gArrPerson(7, iPartnerRow)) & "-" & GetYear(gArrPerson(9, iPartnerRow))
                            .Cells(4).Value = gArrPerson(10, iPartnerRow)
                            .Cells(5).Value = gArrPerson(11, iPartnerRow)
                            ' Cell 0 locates the partner in gArrPerson, while cell 6 locates the
                            ' link itself in arrLinks. Two links to the same partner therefore
                            ' give two lines that differ only in cell 6.
                            .Cells(6).Value = i
                        End With
                    End If
                End If
            Next i
            ' The first partner line becomes current at the name cell, as in GetChildren.
            If dgv.RowCount > 0 Then dgv.CurrentCell = dgv.Rows(0).Cells(2)
        Catch ex As Exception
            MsgBox(Err.Description, , sTitle)
        End Try
    End Sub

    Private Sub GetSource(ByVal iRow As Integer)
        'One line for each link of this person to a source, in the order of gArrLinkPersonSource.
        'Cell 0 source ID, 1 file, 2 extension, 3 about the file, 4 about the link, 5 row in gArrLinkPersonSource, 6 how many people share the source
        Try
            Dim i As Integer
            Dim j As Integer
            Dim iGridRow As Integer
            Dim iSourceRow As Integer
            Dim iCount As Integer
            Dim sMeID As String
            DataGridViewSource.Rows.Clear()
            DataGridViewSource.AllowUserToAddRows = False
            DataGridViewSource.AllowUserToDeleteRows = False
            If iRow > gArrPerson.GetUpperBound(1) Then Exit Sub
            sMeID = gArrPerson(0, iRow)
            For i = 1 To gArrLinkPersonSource.GetUpperBound(1)
                ' The Len test stops a person with an empty ID from matching link rows whose
                ' person column is also empty.
                If gArrLinkPersonSource(0, i) = sMeID And Len(sMeID) > 0 Then
                    ' A link whose source ID is not found in gArrSource adds no line, so a
                    ' dangling link is hidden rather than reported.
                    iSourceRow = GetGeneralRowFromID(gArrSource, gArrLinkPersonSource(1, i))
                    If iSourceRow > 0 Then
                        iCount = 0
                        ' Every link row to the same source is counted, this person's own row
                        ' included, so cell 6 is never below 1. For example, a source linked to
                        ' three people shows 3 on each of their source lists.
                        For j = 1 To gArrLinkPersonSource.GetUpperBound(1)
                            If gArrLinkPersonSource(1, j) = gArrLinkPersonSource(1, i) Then iCount += 1
                        Next j
                        iGridRow = DataGridViewSource.Rows.Add(1)
                        With DataGridViewSource.Rows(iGridRow)
                            .Cells(0).Value = gArrSource(0, iSourceRow)
                            .Cells(1).Value = gArrSource(1, iSourceRow)
                            ' The extension is lower-cased, so a file named Scan.JPG gives ".jpg"
                            ' and matching on cell 2 ignores case. A file with no extension gives
                            ' an empty string.
                            .Cells(2).Value = LCase(IO.Path.GetExtension(gArrSource(1, iSourceRow)))
                            .Cells(3).Value = gArrSource(2, iSourceRow)
                            .Cells(4).Value = gArrLinkPersonSource(2, i)
                            .Cells(5).Value = i
                            .Cells(6).Value = iCount
                        End With
                    End If
                End If
            Next i
            ' The first source becomes current at the file cell (cell 1), not at the name column
            ' used by the relative grids.
            If DataGridViewSource.RowCount > 0 Then DataGridViewSource.CurrentCell = DataGridViewSource.Rows(0).Cells(1)
        Catch ex As Exception
            MsgBox(Err.Description, , "Get Source")
        End Try
    End Sub

End Class
