' Holds the designer-generated half of an export dialog form: the control fields, disposal of its
' component container, two fields for list state, a shell32 P/Invoke for finding the program
' associated with a file, and two fixed message texts.
#Region "Imports"
Imports System.IO
Imports System.Web.HttpUtility
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.ComponentModel
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class fDialogueExport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The control fields below stay Nothing until InitializeComponent assigns them, so nothing may
    ''' touch them before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing the container throws.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnColorChild1 As System.Windows.Forms.Button
    Friend WithEvents btnSaveSettings As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxIDClusterSize As System.Windows.Forms.ComboBox
    Friend WithEvents btnIDClusterColor As System.Windows.Forms.Button
    Friend WithEvents lblIDCluster As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxShowBackground As System.Windows.Forms.CheckBox
    Friend WithEvents btnGoPro As System.Windows.Forms.Button

    ''' <summary>
    ''' m_arrList is 8 by 1, indices 0–7 and 0–0; ReDim Preserve can grow only its last dimension.
    ''' </summary>
    Dim m_iListRow As Integer = 0
    Dim m_arrList(7, 0) As String

#Region "FindExecutable API"
    ''' <summary>
    ''' FindExecutable returns a value above 32 on success; these are error returns.
    ''' </summary>
    Const SE_ERR_FNF As Integer = 2          ' file not found
    Const SE_ERR_NOASSOC As Integer = 31     ' no association for file
    Const SE_ERR_OOM As Integer = 8          ' out of memory
    ''' <summary>
    ''' lpResult must be sized to at least 260 characters before the call.
    ''' </summary>
    Private Declare Auto Function FindExecutable Lib "shell32.dll" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As StringBuilder) As Integer


#End Region

    Const mstrMessage As String = "This is a bonus feature of XY Family Tree." & vbCrLf &
    "It will become enabled when you enter your " & vbCrLf &
    "key code, a reward for making a donation." & vbCrLf &
    "On the main form choose Help > Donate..."

    ''' <summary>
    ''' Lines break with &lt;br&gt; rather than vbCrLf, so this text is HTML markup.
    ''' </summary>
    Const mstrWrongBrowser As String = "If you can see this text your browser does not support <br>" &
        "the latest standards and cannot show the connecting lines.<br>" &
        "Please select a different browser using Tools > Options > Browser"


End Class
