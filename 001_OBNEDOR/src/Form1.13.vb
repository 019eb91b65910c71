Imports System.ComponentModel
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports Ionic.Zip
Imports System.Web.HttpUtility

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"
#End Region

End Class
