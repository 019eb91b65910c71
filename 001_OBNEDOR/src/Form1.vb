' Holds the main window's own state and its control references. The state is two Double coordinate
' fields, two Double ratios, a working and a source Bitmap, tracking for grid clicks, a hyperlink
' string, two name captions and three trial-limit messages. The rest are Friend WithEvents fields
' for buttons, text boxes, labels, menu items, grid columns, tab pages and two background workers.
' Because every control field is WithEvents, any method bound with a Handles clause is attached to
' the object assigned to that field, and is detached when the field is reassigned.
Imports Ionic.Zip
Imports System.ComponentModel


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variables and constants"
    ''' <summary>
    ''' Both intX and intY are Double, despite their names, so they keep fractional values rather
    ''' than whole pixel counts.
    ''' </summary>
    Private intX, intY As Double
    Private Xratio As Double
    Private Yratio As Double
    ''' <summary>
    ''' A Bitmap holds unmanaged GDI+ resources, so whichever code replaces MyImage or MySourceImage
    ''' owns disposing the bitmap it drops.
    ''' </summary>
    Private MyImage As Bitmap
    Private MySourceImage As Bitmap
    ''' <summary>
    ''' An Integer field defaults to 0, which is also a valid first row index, so 0 alone cannot
    ''' mean that no row was clicked.
    ''' </summary>
    Private iClickedRow As Integer
    ''' <summary>
    ''' Defaults to False until code sets it.
    ''' </summary>
    Private mbDoubleClicked As Boolean
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so comparisons or Length on it before any
    ''' assignment do not throw.
    ''' </summary>
    Private sHyperlink As String = ""
    ''' <summary>
    ''' These two captions are compile-time constants, and every use of them shares the same text.
    ''' </summary>
    Private Const FORENAME As String = "Given names"
    Private Const SURNAME As String = "Family name"
    ''' <summary>
    ''' The vbCrLf pairs put a blank line between the three paragraphs, and the concatenation is
    ''' folded into one constant at compile time. The figures of 2 families and 10 people appear
    ''' only in this text.
    ''' </summary>
    Private Const sMAXPEOPLE As String = "The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & _
    vbCrLf & vbCrLf & "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
    "Using the menu bar above, click Help > Upgrade"
    ''' <summary>
    ''' The text is identical to sMAXPEOPLE but is a separate constant, so editing one message does
    ''' not change the other.
    ''' </summary>
    Private Const sMAXFAMILIES As String = "The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & _
    vbCrLf & vbCrLf & "By upgrading you will receive a Key Code that will remove these limitations." & vbCrLf & vbCrLf & _
    "Using the menu bar above, click Help > Upgrade"
    ''' <summary>
    ''' Only the middle paragraph differs from the two messages above, describing what the Key Code
    ''' allows instead of what it removes.
    ''' </summary>
    Private Const sNOTLICENSED As String = "The trial version of OBNEDOR allows 2 families, each with a maximum of 10 people." & _
    vbCrLf & vbCrLf & "If you upgrade you will receive a Key Code that will allow unlimited families and people." & vbCrLf & vbCrLf & _
    "Using the menu bar above, click Help > Upgrade"

#End Region

    ''' <summary>
    ''' An IContainer declared in the usual Windows Forms way to collect components that are
    ''' disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnFindID As System.Windows.Forms.Button
    Friend WithEvents NewCompleteCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Each context menu appears only on the controls whose ContextMenuStrip property is set to it.
    ''' </summary>
    Friend WithEvents ContextMenuStripPicture As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TopmostToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckForMessagesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripChildren As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MoveUpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripSource As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Typed column fields let code reach these cells by object instead of by column index, so
    ''' reordering columns does not change which column they refer to.
    ''' </summary>
    Friend WithEvents SourceRow As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FileExtension As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LocalCaption As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LinkPersonSourceRow As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCountOthers As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TextBoxDataGridViewSourceRow As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A BackgroundWorker runs DoWork on a thread-pool thread. Controls should be touched only from
    ''' ProgressChanged or RunWorkerCompleted, which are raised on the UI thread when the worker is
    ''' started from it.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblNoImage As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItemToDoList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TextBoxLastModified As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBoxUUID As System.Windows.Forms.TextBox
    Friend WithEvents btnKinship As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItemBrowser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnIDmore As System.Windows.Forms.Button
    Friend WithEvents btnIDless As System.Windows.Forms.Button
    Friend WithEvents btnSimilarForenames As System.Windows.Forms.Button
    Friend WithEvents btnSimilarBothnames As System.Windows.Forms.Button
    Friend WithEvents btnSimilarSurnames As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItemImportXYXchange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExportXYXchange As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnFindSource As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnFindFamilies As System.Windows.Forms.Button
    Friend WithEvents TextBoxFindFamilies As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFindSource As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripMenuCheckConnections As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OnlineHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartToolStripMenuItemStart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DonateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnEditUUID As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents btnFindHelp As System.Windows.Forms.Button
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TextBoxDOD As System.Windows.Forms.TextBox
    Friend WithEvents btnChangeMother As System.Windows.Forms.Button
    Friend WithEvents btnChangeFather As System.Windows.Forms.Button
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents TextBoxID As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxOtherSurname As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWhereDied As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFatherID As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxMotherID As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxForename As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDOB As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnUndo As System.Windows.Forms.Button
    ''' <summary>
    ''' A PictureBox displays whatever Image is assigned to it but does not dispose the previous
    ''' image when a new one replaces it.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents ScreenColoursToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScreenSizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CompareAnotherFamilyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExportCSV As System.Windows.Forms.ToolStripMenuItem

End Class
