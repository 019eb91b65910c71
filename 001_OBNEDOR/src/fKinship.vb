Public Class fKinship

    Private Sub fKinship_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'List the focal person's relatives with their relationship, as CreateFamilyList reads them
        Dim lRow As Integer
        Dim lPersonRow As Integer
        Dim strKinship(,) As String = New String(3, 0) {}

        Try
            strKinship = CreateKinshipArray()
            DataGridViewKin.Rows.Clear()
            For lRow = 0 To strKinship.GetUpperBound(1)
                ' Kinship column 0 holds the person ID, column 1 X, column 2 Y and column 3 the sex.
                lPersonRow = GetPersonRowFromID(strKinship(0, lRow))
                DataGridViewKin.Rows.Add(strKinship(0, lRow), _
                    gArrPerson(4, lPersonRow) & " " & gArrPerson(2, lPersonRow), _
                    GetRelationshipDesc(CInt(strKinship(1, lRow)), CInt(strKinship(2, lRow)), strKinship(3, lRow)))
            Next
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "OBNEDOR")
        End Try
    End Sub

End Class
