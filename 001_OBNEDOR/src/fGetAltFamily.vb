''' <summary>
''' Lets the user choose another family folder and load it as a comparison tree, or remove the one
''' loaded. Loading empties the shared comparison arrays, dictionary and name, then runs three
''' loading steps. The comparison name is set only once all three steps return. Remove empties the
''' same shared state.
''' </summary>
Public Class fGetAltFamily

    Private Sub FGetAltFamily_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFamilyNames()
    End Sub
    Private Sub LoadFamilyNames()
        Dim idx As Integer
        Dim sName As String

        Try
            cboNames.Items.Clear()
            For Each g As String In My.Computer.FileSystem.GetDirectories(gsFilePath & "families\")
                ' Mid is 1-based and "families\" is 9 characters, so this keeps only the folder
                ' name; with gsFilePath "C:\d\" (length 5), "C:\d\families\Smith" gives "Smith".
                sName = Mid(g, Len(gsFilePath) + 10)


                ' The open family is skipped without counting, so unlicensed users see at most
                ' three other families.
                If sName = gsFamilyName Then
                ElseIf gbLicensed Or idx < 3 Then
                    cboNames.Items.Add(sName)
                    idx += 1
                End If

            Next g
            cboNames.Text = ""
        Catch ex As Exception
            MsgBox(Err.Description, , "Load Family Names")
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim sName As String = ""
        Try
            ' With nothing selected this gives Nothing, which VB treats as equal to "" below.
            sName = cboNames.SelectedItem
            If sName = "" Then
                MsgBox("Please select a family")
                Exit Sub
            End If


            If MsgBox("You are about to load this other family tree to enable a comparison of names and UUIDs. Then, when you navigate By Ancestors you can see which names match and which ones don't." & vbCrLf & vbCrLf & _
                   "You can remove the comparison tree later using the Remove button. ",
                   MsgBoxStyle.OkCancel, "OBNEDOR") = MsgBoxResult.Cancel Then

                Exit Sub
            End If

            ' Old comparison data is cleared before reading, so a new tree never mixes with the
            ' previous one.
            ReDim gArrPersonAltFamily(0, 0)
            ReDim garrID2RowAltFamily(0)
            dictAltFamilyRowFromUUID.Clear()

            gsFamilyNameAltFamily = ""

            sName = cboNames.SelectedItem

            ReadPersonXMLAltFamily(sName)
            MakeGarrID2AltFamily()
            MakeAltFamilyDictionary()


            ' Set last, so if any step above throws, the comparison name stays empty.
            gsFamilyNameAltFamily = sName

            Close()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            If MsgBox("Do you want to remove your comparitive tree?" & vbCrLf & vbCrLf & "Navigation By Ancestors will revert to showing more generations.",
                      MsgBoxStyle.YesNo, "OBNEDOR") = MsgBoxResult.No Then
                Exit Sub
            End If
            ReDim gArrPersonAltFamily(0, 0)
            ReDim garrID2RowAltFamily(0)
            dictAltFamilyRowFromUUID.Clear()
            gsFamilyNameAltFamily = ""
            Close()
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try

    End Sub
End Class
