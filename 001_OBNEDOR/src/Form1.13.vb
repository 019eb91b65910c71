Imports System.ComponentModel
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports Ionic.Zip
Imports System.Web.HttpUtility

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"
#End Region

    Private Sub GetSiblings(ByVal iRow As Integer, ByVal LastClick As Integer)
    End Sub

    Private Sub GetChildren(ByVal iRow As Integer)
    End Sub

    Public Sub GetSpouse(ByVal iRow As Integer)
    End Sub

    Public Sub GetOther(ByVal iRow As Integer)
    End Sub

    Private Sub GetSource(ByVal iRow As Integer)
    End Sub

End Class
