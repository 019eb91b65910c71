Module modOnline

    Public Function IsLatestVersion() As String
        Return ""
    End Function

    Public Function IsMessage() As String
        Return "20110101"
    End Function

    Public Sub SendError(ByVal sWhere As String, ByVal sDescription As String, ByVal iNumber As Integer)
    End Sub

End Module
