' Extracts a zip archive into a folder and packs a folder into a zip using the Ionic.Zip library.
' Each function shows any exception in a message box and returns True only when its whole
' operation completed.
Imports Ionic.Zip
Imports System.IO
Module modZip

    Public Function UnzipXYX(ByVal strZipToUnpack As String, ByVal strExtractDirectory As String) As Boolean
        Dim bReturn As Boolean

        Try
            ' The base is made absolute and given a trailing separator, so the prefix test cannot
            ' accept a sibling folder such as data2 next to data.
            Dim strBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(strExtractDirectory), ".", strExtractDirectory))
            If Not strBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                strBase &= Path.DirectorySeparatorChar
            End If
            Using zip1 As ZipFile = ZipFile.Read(strZipToUnpack)
                Dim e As ZipEntry
                For Each e In zip1
                    ' Entries whose path would resolve outside the base, through .. segments or an
                    ' absolute name, are skipped rather than extracted.
                    If Not IsInsideFolder(strBase, e.FileName) Then
                        Continue For
                    End If
                    e.Extract(strExtractDirectory, ExtractExistingFileAction.OverwriteSilently)
                Next
            End Using
            bReturn = True
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
        Return bReturn
    End Function

    Private Function IsInsideFolder(ByVal strBase As String, ByVal strEntryName As String) As Boolean
        Dim strFull As String = Path.GetFullPath(Path.Combine(strBase, strEntryName))
        ' GetFullPath resolves .. segments before the case-insensitive prefix comparison.
        Return strFull.StartsWith(strBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function ZipToXYX(ByVal strDirectory As String, _
    ByVal strTargetZip As String) As Boolean
        Dim bReturn As Boolean

        Try
            Using zip As ZipFile = New ZipFile
                zip.AddDirectory(strDirectory)
                zip.Save(strTargetZip)
            End Using
            bReturn = True
        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
        Return bReturn
    End Function

End Module
