Imports System.Linq

Public Class StartTests

    <Fact>
    Public Sub Form1StartsWithTheStartFamily()
        ' StartForm1 makes a new data folder, so the start family Sample_Data is created there
        ' from nothing and holds no individuals.
        Dim f1 = StartForm1()
        Try
            Assert.Equal("Sample_Data", CStr(Global_("gsFamilyName")))
            Assert.True(File.Exists(CStr(Global_("gsFilePath")).Replace("\", "/") & "families/Sample_Data/people.xml"))
            Assert.StartsWith("0 individuals", CType(Member(f1, "lblHowMany"), Label).Text)
            ' Only the first start's notices, no error box.
            Assert.All(Messages, Sub(m) Assert.True(m.StartsWith("You're using the default colour scheme") OrElse m.Contains("Mark edits"), m))
        Finally
            CloseAll()
        End Try
    End Sub

End Class
