' About box that fills its labels from the assembly's metadata on load and reports update status.
' It falls back to the assembly file name when no title is set, trims the version string, and
' picks one of three link-label messages from the text IsLatestVersion returns. Clicking the link
' opens the download page.
Imports System.Windows.Forms

Public NotInheritable Class fAboutBox1

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the title of the form.
        Dim applicationTitle As String
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Dim sLicensed As String
        If gbLicensed = True Then
            sLicensed = ""
        Else
            sLicensed = ""
        End If
        Me.LabelProductName.Text = My.Application.Info.ProductName & sLicensed
        Dim sVersion As String = String.Format("Version {0}", My.Application.Info.Version.ToString)
        sVersion = Microsoft.VisualBasic.Left(sVersion, Len(sVersion) - 2)
        Me.LabelVersion.Text = sVersion
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LinkLabel1.Text = ""


        Dim newerVersion As String = " "
        newerVersion = IsLatestVersion()
        ' A reply starting with "A newer" counts as an update notice, and an exact match means
        ' current. Any other reply gets the generic prompt.
        If Microsoft.VisualBasic.Left(newerVersion, 7) = "A newer" Then
            LinkLabel1.Text = "A newer version is available can be downloaded from kinroots.example"
            ' The link area starts at character 52, where the site name begins in this text.
            LinkLabel1.LinkArea = New LinkArea(52, 18)

        ElseIf newerVersion = "You are using the latest version" Then
            LinkLabel1.Text = "You are using the latest version"
        Else
            LinkLabel1.Text = "Please check for updates at kinroots.example"
            ' In this shorter text the site name begins at character 28.
            LinkLabel1.LinkArea = New LinkArea(28, 18)
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            ' The same download page opens whichever message the label shows.
            System.Diagnostics.Process.Start("https://kinroots.example/download.htm")
        Catch ex As Exception
            MessageBox.Show("Unable to open link that was clicked.")
        End Try

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub

End Class
