Imports System.Linq

Public Class StartTests

    <Fact>
    Public Sub Form1StartsWithTheStartFamily()
        Dim f1 = StartForm1()
        Try
            Assert.Equal("Sample_Data", CStr(Global_("gsFamilyName")))
            Assert.True(File.Exists(CStr(Global_("gsFilePath")).Replace("\", "/") & "families/Sample_Data/people.xml"))
            Assert.Empty(Messages.Where(Function(m) m.Contains("problem")))
        Finally
            CloseAll()
        End Try
    End Sub

End Class
