<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAddSource
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAddSource))
        Me.TextBoxSourceFile = New System.Windows.Forms.TextBox
        Me.TextBoxSourceDescription = New System.Windows.Forms.TextBox
        Me.TextBoxSourcePersonNotes = New System.Windows.Forms.TextBox
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TextBoxSourceID = New System.Windows.Forms.TextBox
        Me.TextBoxPersonID = New System.Windows.Forms.TextBox
        Me.TextBoxLinkRow = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.btnSaveAsID = New System.Windows.Forms.Button
        Me.TextBoxFocalName = New System.Windows.Forms.TextBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextBoxSourceFile
        '
        Me.TextBoxSourceFile.Enabled = False
        Me.TextBoxSourceFile.Location = New System.Drawing.Point(87, 21)
        Me.TextBoxSourceFile.Name = "TextBoxSourceFile"
        Me.TextBoxSourceFile.Size = New System.Drawing.Size(478, 20)
        Me.TextBoxSourceFile.TabIndex = 0
        '
        'TextBoxSourceDescription
        '
        Me.TextBoxSourceDescription.Location = New System.Drawing.Point(87, 79)
        Me.TextBoxSourceDescription.Multiline = True
        Me.TextBoxSourceDescription.Name = "TextBoxSourceDescription"
        Me.TextBoxSourceDescription.Size = New System.Drawing.Size(478, 47)
        Me.TextBoxSourceDescription.TabIndex = 1
        '
        'TextBoxSourcePersonNotes
        '
        Me.TextBoxSourcePersonNotes.Location = New System.Drawing.Point(88, 162)
        Me.TextBoxSourcePersonNotes.Multiline = True
        Me.TextBoxSourcePersonNotes.Name = "TextBoxSourcePersonNotes"
        Me.TextBoxSourcePersonNotes.Size = New System.Drawing.Size(478, 49)
        Me.TextBoxSourcePersonNotes.TabIndex = 2
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(438, 217)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(128, 28)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "Save as a link"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(438, 285)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(128, 28)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TextBoxSourceID
        '
        Me.TextBoxSourceID.BackColor = System.Drawing.Color.Yellow
        Me.TextBoxSourceID.Location = New System.Drawing.Point(246, 41)
        Me.TextBoxSourceID.Name = "TextBoxSourceID"
        Me.TextBoxSourceID.Size = New System.Drawing.Size(20, 20)
        Me.TextBoxSourceID.TabIndex = 5
        Me.TextBoxSourceID.Visible = False
        '
        'TextBoxPersonID
        '
        Me.TextBoxPersonID.BackColor = System.Drawing.Color.Yellow
        Me.TextBoxPersonID.Location = New System.Drawing.Point(379, 41)
        Me.TextBoxPersonID.Name = "TextBoxPersonID"
        Me.TextBoxPersonID.Size = New System.Drawing.Size(20, 20)
        Me.TextBoxPersonID.TabIndex = 6
        Me.TextBoxPersonID.Visible = False
        '
        'TextBoxLinkRow
        '
        Me.TextBoxLinkRow.BackColor = System.Drawing.Color.Yellow
        Me.TextBoxLinkRow.Location = New System.Drawing.Point(499, 44)
        Me.TextBoxLinkRow.Name = "TextBoxLinkRow"
        Me.TextBoxLinkRow.Size = New System.Drawing.Size(15, 20)
        Me.TextBoxLinkRow.TabIndex = 7
        Me.TextBoxLinkRow.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(58, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "File"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(374, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Notes about the file, if saving as a link. [These notes describe the file or URL." & _
            "]"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 146)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(431, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Notes about the link to the file. [These notes tell about this person's link to th" & _
            "e file or URL.]"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Yellow
        Me.Label4.Location = New System.Drawing.Point(188, 44)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "SourceID"
        Me.Label4.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Yellow
        Me.Label5.Location = New System.Drawing.Point(322, 44)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(51, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "PersonID"
        Me.Label5.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ForeColor = System.Drawing.Color.Yellow
        Me.Label6.Location = New System.Drawing.Point(444, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(49, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "LinkRow"
        Me.Label6.Visible = False
        '
        'btnSaveAsID
        '
        Me.btnSaveAsID.Location = New System.Drawing.Point(438, 251)
        Me.btnSaveAsID.Name = "btnSaveAsID"
        Me.btnSaveAsID.Size = New System.Drawing.Size(128, 28)
        Me.btnSaveAsID.TabIndex = 14
        Me.btnSaveAsID.Text = "Save as default picture"
        Me.btnSaveAsID.UseVisualStyleBackColor = True
        '
        'TextBoxFocalName
        '
        Me.TextBoxFocalName.BackColor = System.Drawing.Color.Yellow
        Me.TextBoxFocalName.Location = New System.Drawing.Point(541, 44)
        Me.TextBoxFocalName.Name = "TextBoxFocalName"
        Me.TextBoxFocalName.Size = New System.Drawing.Size(18, 20)
        Me.TextBoxFocalName.TabIndex = 15
        Me.TextBoxFocalName.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(325, 217)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(100, 96)
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'fAddSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(578, 325)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.TextBoxFocalName)
        Me.Controls.Add(Me.btnSaveAsID)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxLinkRow)
        Me.Controls.Add(Me.TextBoxPersonID)
        Me.Controls.Add(Me.TextBoxSourceID)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.TextBoxSourcePersonNotes)
        Me.Controls.Add(Me.TextBoxSourceDescription)
        Me.Controls.Add(Me.TextBoxSourceFile)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fAddSource"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Add Source"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBoxSourceFile As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSourceDescription As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSourcePersonNotes As System.Windows.Forms.TextBox
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TextBoxSourceID As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxPersonID As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLinkRow As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnSaveAsID As System.Windows.Forms.Button
    Friend WithEvents TextBoxFocalName As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
