Option Compare Text
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Xml.XPath
Imports Ionic.Zip


Partial Public Class Form1
	Inherits System.Windows.Forms.Form


	Private Sub SeeFile()
		If gbChanged = True Or gbSourceChanged = True Then
			MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")
			Exit Sub
		End If

		Try
			If btnSeeFile.Text = "Not Viewable" Then

				If MsgBox("Let's go.", MsgBoxStyle.OkCancel, "try to display") = MsgBoxResult.Ok Then
					Process.Start(btnSeeFile.Tag)
				End If
			Else
				If btnSeeFile.Tag.ToString.StartsWith("http") Or btnSeeFile.Tag.ToString.StartsWith("www") Then
					Process.Start(btnSeeFile.Tag)
				Else
					If gbMediaPlayedAlready = False Then
						gbMediaPlayedAlready = True
					End If
					Process.Start(btnSeeFile.Tag) ' Open with associated app
				End If
			End If
			DataGridViewSource.Focus()
		Catch
			MsgBox("Sorry! This file can't be viewed on this computer.", MsgBoxStyle.Information, "OBNEDOR")
		End Try

	End Sub

	Private Sub DataGridViewSource_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridViewSource.MouseUp
		Try
			If mbDoubleClicked = True Then

				Application.DoEvents()
				SeeFile()
				If Not iClickedRow = DataGridViewSource.CurrentRow.Index Then
					DataGridViewSource(3, iClickedRow).Selected = True
				End If

			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub

	Private Sub btnSeeFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSeeFile.Click
		SeeFile()
	End Sub

	Private Sub StartToolStripMenuItemStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartToolStripMenuItemStart.Click
		Try
			If gbChanged = True Then
				MsgBox("You cannot carry on until your changes have been saved or cancelled.", MsgBoxStyle.OkOnly, "OBNEDOR")

				Exit Sub
			End If
			fStartOptions.ShowDialog()

		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub


	Private Sub DonateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DonateToolStripMenuItem.Click
		Try
			Try
				CloseForm("fDonate2")
				Dim fe As New fDonate2
				fe.StartPosition = FormStartPosition.CenterScreen
				fe.ShowDialog()

			Catch ex As Exception
				MessageBox.Show("Unable to open link that was clicked.")
			End Try
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try


	End Sub

	Private Sub TextBoxForename_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxForename.Enter
		Try
			If TextBoxForename.Text = FORENAME Then
				TextBoxForename.Text = ""
			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub

	Private Sub TextBoxForename_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles TextBoxForename.Leave
		Try
			If TextBoxForename.Text = "" Then
				TextBoxForename.Text = FORENAME
			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub


	Private Sub TextBoxSurname_Enter(sender As Object, e As EventArgs) Handles TextBoxSurname.Enter
		Try
			If TextBoxSurname.Text = SURNAME Then
				TextBoxSurname.Text = ""
			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub

	Private Sub TextBoxSurname_Leave(sender As Object, e As EventArgs) Handles TextBoxSurname.Leave
		Try
			If TextBoxSurname.Text = "" Then
				TextBoxSurname.Text = SURNAME
			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub


	Private Sub btnEditUUID_Click(sender As Object, e As EventArgs) Handles btnEditUUID.Click
		Dim sMsg As String
		Try
			sMsg = "UUID is a unique number that attaches to a single person." & vbCrLf & vbCrLf
			sMsg = sMsg & "Do not edit this unless to know what you're doing!" & vbCrLf & vbCrLf
			sMsg = sMsg & "Are you absolutely sure?"
			If MsgBox(sMsg, MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, "Paste a UUID or quit") = MsgBoxResult.Ok Then
				TextBoxUUID.ReadOnly = False
			Else
				Exit Sub
			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub

	Private miSkipUUIDChange As Integer  ' 1 while the TextChanged that Undo raises is to be skipped

	Private Sub TextBoxUUID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxUUID.TextChanged

		Try
			If mbDoubleClickedPerson = True Then
				Exit Sub
			End If

			If miSkipUUIDChange = 1 Then
				miSkipUUIDChange = 0
				Exit Sub
			Else
				If CheckNotDuplicateUUIDThis(TextBoxUUID.Text) = False Then
					miSkipUUIDChange = 1
					TextBoxUUID.Undo()
					TextBoxUUID.ReadOnly = True
					If gbChanged = False And gbSourceChanged = False Then
						btnSave.Enabled = False
						btnSave.BackColor = SystemColors.Control
						btnUndo.Enabled = False
						btnUndo.BackColor = SystemColors.Control
					End If
					Exit Sub
				Else
					GoLive()
				End If
			End If

		Catch ex As Exception
			MsgBox(Err.Description)

		End Try
	End Sub

	Private Sub TextBoxUUID_Leave(sender As Object, e As EventArgs) Handles TextBoxUUID.Leave
		Try
			If gbChanged = True Then
				If CheckNotDuplicateUUIDThis(TextBoxUUID.Text) = False Then
					TextBoxUUID.Undo()
					btnSave.Enabled = False
					btnSave.BackColor = SystemColors.Control
					btnUndo.Enabled = False
					btnUndo.BackColor = SystemColors.Control
					gbChanged = False
					gbSourceChanged = False
				End If
				If Len(TextBoxUUID.Text) < 32 Then
					MsgBox("It is unlikely that this is a true UUID. It is not long enough.", MsgBoxStyle.Exclamation, "OBNEDOR")
				End If
				If Len(TextBoxUUID.Text) > 68 Then
					MsgBox("It is unlikely that this is a true UUID. It is too long.", MsgBoxStyle.Exclamation, "OBNEDOR")
				End If
			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub

	Private Sub btnFindHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFindHelp.Click
		CloseForm("frmFindHelp")
		Dim fn As New frmFindHelp
		fn.Show()
	End Sub

	Private Function AllNamesInGroup(ByVal sFile As String, ByVal iGroup As Integer) As String
		AllNamesInGroup = ""

		Try
			Dim i As Integer
			Dim sNames As String
			sNames = ""

			Select Case sFile
				Case "Given"
					For i = 1 To garrNamesGiven.GetUpperBound(1)
						If garrNamesGiven(0, i) = iGroup Then
							sNames = sNames & garrNamesGiven(1, i) & vbCrLf
						End If
					Next
				Case "Family"
					For i = 1 To garrNamesFamily.GetUpperBound(1)
						If garrNamesFamily(0, i) = iGroup Then
							sNames = sNames & garrNamesFamily(1, i) & vbCrLf
						End If
					Next
				Case "PlaceOfBirth", "PlaceOfDeath"
					For i = 1 To garrNamesPlace.GetUpperBound(1)
						If garrNamesPlace(0, i) = iGroup Then
							sNames = sNames & garrNamesPlace(1, i) & vbCrLf
						End If
					Next
			End Select
			AllNamesInGroup = sNames

		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Function

	Private Function WhichGroupHasNameInList(ByVal sFile As String, ByVal sName As String) As Integer
		WhichGroupHasNameInList = Nothing
		Try
			Dim i As Integer
			WhichGroupHasNameInList = 0
			Select Case sFile
				Case "Given"
					For i = 1 To garrNamesGiven.GetUpperBound(1)
						If garrNamesGiven(1, i) = sName Then
							WhichGroupHasNameInList = garrNamesGiven(0, i)
							Exit For
						End If
					Next
				Case "Family"
					For i = 1 To garrNamesFamily.GetUpperBound(1)
						If garrNamesFamily(1, i) = sName Then
							WhichGroupHasNameInList = garrNamesFamily(0, i)
							Exit For
						End If
					Next
				Case "PlaceOfBirth", "PlaceOfDeath"
					For i = 1 To garrNamesPlace.GetUpperBound(1)
						If garrNamesPlace(1, i) = sName Then
							WhichGroupHasNameInList = garrNamesPlace(0, i)
							Exit For
						End If
					Next
			End Select

		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Function

	Private Function GetHighestNameGroupNumber(ByVal sFile As String) As Integer
		GetHighestNameGroupNumber = Nothing
		Try
			Dim i As Integer
			Dim iGroup As Integer = 0
			Dim iHighest As Integer = 0
			Select Case sFile
				Case "Given"
					For i = 1 To garrNamesGiven.GetUpperBound(1)
						iGroup = garrNamesGiven(0, i)
						If iGroup > iHighest Then
							iHighest = iGroup
						End If
					Next
				Case "Family"
					For i = 1 To garrNamesFamily.GetUpperBound(1)
						iGroup = garrNamesFamily(0, i)
						If iGroup > iHighest Then
							iHighest = iGroup
						End If
					Next
				Case "PlaceOfBirth", "PlaceOfDeath"
					For i = 1 To garrNamesPlace.GetUpperBound(1)
						iGroup = garrNamesPlace(0, i)
						If iGroup > iHighest Then
							iHighest = iGroup
						End If
					Next
			End Select
			GetHighestNameGroupNumber = iHighest

		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Function

	Private Sub RemoveListBoxItem(ByVal sFile As String)
		Dim sName As String
		Try
			Select Case sFile
				Case "Given"
					If ListBoxNamesGiven.SelectedItem Is Nothing Then
						Exit Sub
					End If
					If ListBoxNamesGiven.SelectedItem = TextBoxForename.Text Then
						If ListBoxNamesGiven.Items.Count > 1 Then
							If MsgBox("If you remove this name from the list it will not be found with the other names. Are you sure you want to remove it?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "OBNEDOR") = vbNo Then
								Exit Sub
							Else
								sName = CType(ListBoxNamesGiven.SelectedItem, String)
								ListBoxNamesGiven.Items.Remove(sName)
								RemoveNameFromAltList("Given", sName)
								ListBoxNamesGiven.Items.Clear()
								TextBoxNamesGivenGroup.Text = ""
							End If
						End If
					Else
						sName = CType(ListBoxNamesGiven.SelectedItem, String)
						ListBoxNamesGiven.Items.Remove(sName)
						RemoveNameFromAltList("Given", sName)
					End If
				Case "Family"
					If ListBoxNamesFamily.SelectedItem Is Nothing Then
						Exit Sub
					End If
					If ListBoxNamesFamily.SelectedItem = TextBoxSurname.Text Then
						If ListBoxNamesFamily.Items.Count > 1 Then
							If MsgBox("If you remove this name from the list it will not be found with the other names. Are you sure you want to remove it?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "OBNEDOR") = vbNo Then
								Exit Sub
							Else
								sName = CType(ListBoxNamesFamily.SelectedItem, String)
								ListBoxNamesFamily.Items.Remove(sName)
								RemoveNameFromAltList("Family", sName)
								ListBoxNamesFamily.Items.Clear()
								TextBoxNamesFamilyGroup.Text = ""
							End If
						End If
					Else
						sName = CType(ListBoxNamesFamily.SelectedItem, String)
						ListBoxNamesFamily.Items.Remove(sName)
						RemoveNameFromAltList("Family", sName)
					End If
				Case "PlaceOfBirth"
					If ListBoxNamesPlaceOfBirth.SelectedItem Is Nothing Then
						Exit Sub
					Else
						sName = CType(ListBoxNamesPlaceOfBirth.SelectedItem, String)
						ListBoxNamesPlaceOfBirth.Items.Remove(sName)
						RemoveNameFromAltList("PlaceOfBirth", sName)
					End If
				Case "PlaceOfDeath"
					If ListBoxNamesPlaceOfDeath.SelectedItem Is Nothing Then
						Exit Sub
					Else
						sName = CType(ListBoxNamesPlaceOfDeath.SelectedItem, String)
						ListBoxNamesPlaceOfDeath.Items.Remove(sName)
						RemoveNameFromAltList("PlaceOfDeath", sName)
					End If
			End Select
			ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))

		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub

	Private Sub btnDelGiven_Click(sender As Object, e As EventArgs) Handles btnDelGiven.Click
		RemoveListBoxItem("Given")
	End Sub

	Private Sub btnDelFamily_Click(sender As Object, e As EventArgs) Handles btnDelFamily.Click
		RemoveListBoxItem("Family")
	End Sub

	Private Sub btnDelPlace_Click(sender As Object, e As EventArgs) Handles btnDelPlace.Click
		RemoveListBoxItem("PlaceOfBirth")
	End Sub

	Private Sub btnDelPlace2_Click(sender As Object, e As EventArgs) Handles btnDelPlace2.Click
		RemoveListBoxItem("PlaceOfDeath")
	End Sub

	Private Sub MergeTwoGroups(ByVal sFile As String, ByVal ig1 As Integer, ByVal ig2 As Integer)
		Try
			Dim i As Integer
			Select Case sFile
				Case "Given"
					For i = 1 To garrNamesGiven.GetUpperBound(1)
						If garrNamesGiven(0, i) = ig2 Then
							garrNamesGiven(0, i) = ig1
						End If
					Next
					RemoveNameFromAltList(sFile, "")
					ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))
				Case "Family"
					For i = 1 To garrNamesFamily.GetUpperBound(1)
						If garrNamesFamily(0, i) = ig2 Then
							garrNamesFamily(0, i) = ig1
						End If
					Next
					RemoveNameFromAltList(sFile, "")
					ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))
				Case "PlaceOfBirth", "PlaceOfDeath"
					For i = 1 To garrNamesPlace.GetUpperBound(1)
						If garrNamesPlace(0, i) = ig2 Then
							garrNamesPlace(0, i) = ig1
						End If
					Next
					RemoveNameFromAltList(sFile, "")
					ShowAltNames(sFile, CInt(TextBoxCurrentRow.Text))
			End Select

		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Sub

	Private Function WhichPartOfName(ByVal sWhole As String) As String
		WhichPartOfName = ""
		Try
			Dim sName As String = StripBrackets(sWhole, False)
			If sName.Contains(" ") Then

				CloseForm("fListNames")
				Dim frm As New fListNames
				frm.Text = "Possible names to compare"
				Dim a() As String = sName.Split(" "c)
				Dim i As Integer
				For i = 0 To a.Length - 1
					frm.ListBox1.Items.Add(a(i))
				Next
				frm.Top = Me.Top + 50
				frm.Left = Me.Left + 50
				If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
					WhichPartOfName = frm.sPartOfName
				End If
			Else
				WhichPartOfName = sName
			End If
		Catch ex As Exception
			MsgBox(Err.Description)
		End Try
	End Function

End Class
