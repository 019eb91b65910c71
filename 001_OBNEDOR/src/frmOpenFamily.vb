Option Compare Text
Imports System.Xml
Public Class frmOpenFamily

    Public Sub Populate(ByVal sText As String)
        'Put the names of the families whose files contain the text in the listbox
        Try
            Me.ListBox1.Items.Clear()

            ' Only the families offered in Form1's list of families are searched, so a family the
            ' program does not offer is neither listed nor opened here.
            For Each sName As String In Form1.ToolStripCboNames.Items
                ' The family's own data files (people, marriages, associations, sources, links),
                ' not the backups in its subfolders.
                For Each sFile As String In _
                My.Computer.FileSystem.GetFiles(gsFilePath & "families\" & sName & "\", _
                FileIO.SearchOption.SearchTopLevelOnly, "*.xml")
                    Dim xmlDoc As New XmlDocument()
                    xmlDoc.XmlResolver = Nothing
                    xmlDoc.Load(sFile)
                    ' Only the text of the values is searched, so a tag name such as "GivenNames"
                    ' is not found. Case is ignored.
                    If InStr(xmlDoc.DocumentElement.InnerText, sText, CompareMethod.Text) Then
                        Me.ListBox1.Items.Add(sName)
                        Exit For
                    End If
                Next
            Next

        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
        End Try
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        'Open the chosen family in Form1, as choosing it in Form1's list of families does
        Try
            If Me.ListBox1.SelectedItem Is Nothing Then Exit Sub
            Form1.ToolStripCboNames.SelectedItem = Me.ListBox1.SelectedItem.ToString
        Catch ex As Exception
            MsgBox(Err.Description, , Err.Number)
        End Try
    End Sub

End Class
