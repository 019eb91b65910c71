<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fPrivacy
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
        Dim TextBox5 As System.Windows.Forms.TextBox
        Dim Label3 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fPrivacy))
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBoxYearsAgo = New System.Windows.Forms.TextBox()
        Me.CheckBoxReplaceDOB = New System.Windows.Forms.CheckBox()
        Me.CheckBoxReplaceForenames = New System.Windows.Forms.CheckBox()
        Me.CheckBoxReplaceSurname = New System.Windows.Forms.CheckBox()
        Me.TextBoxExplain = New System.Windows.Forms.TextBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.TextBoxForename = New System.Windows.Forms.TextBox()
        Me.TextBoxSurname = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxYearReplace = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowUndatedNames = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        TextBox5 = New System.Windows.Forms.TextBox()
        Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TextBox5
        '
        TextBox5.Location = New System.Drawing.Point(50, 349)
        TextBox5.Multiline = True
        TextBox5.Name = "TextBox5"
        TextBox5.ReadOnly = True
        TextBox5.Size = New System.Drawing.Size(320, 53)
        TextBox5.TabIndex = 8
        TextBox5.TabStop = False
        TextBox5.Text = "Alternatively you can edit the data on your computer to remove or change names an" & _
    "d dates for selected people, then upload the data without using automatic replac" & _
    "ements."
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(50, 284)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(266, 13)
        Label3.TabIndex = 17
        Label3.Text = "For (presumed) living people replace names as follows: "
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(50, 86)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(320, 48)
        Me.TextBox1.TabIndex = 12
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = "When uploading your data to your web folder, you can hide dates and names accordi" & _
    "ng to the the settings here. The purpose of this is to obscure the names and dat" & _
    "es of LIVING individuals."
        '
        'TextBoxYearsAgo
        '
        Me.TextBoxYearsAgo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxYearsAgo.Location = New System.Drawing.Point(202, 151)
        Me.TextBoxYearsAgo.Name = "TextBoxYearsAgo"
        Me.TextBoxYearsAgo.Size = New System.Drawing.Size(30, 20)
        Me.TextBoxYearsAgo.TabIndex = 2
        Me.TextBoxYearsAgo.Text = "120"
        '
        'CheckBoxReplaceDOB
        '
        Me.CheckBoxReplaceDOB.AutoSize = True
        Me.CheckBoxReplaceDOB.Checked = True
        Me.CheckBoxReplaceDOB.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxReplaceDOB.Location = New System.Drawing.Point(50, 251)
        Me.CheckBoxReplaceDOB.Name = "CheckBoxReplaceDOB"
        Me.CheckBoxReplaceDOB.Size = New System.Drawing.Size(279, 17)
        Me.CheckBoxReplaceDOB.TabIndex = 4
        Me.CheckBoxReplaceDOB.Text = "For (presumed) living people replace Year of Birth with"
        Me.CheckBoxReplaceDOB.UseVisualStyleBackColor = True
        '
        'CheckBoxReplaceForenames
        '
        Me.CheckBoxReplaceForenames.AutoSize = True
        Me.CheckBoxReplaceForenames.Location = New System.Drawing.Point(50, 303)
        Me.CheckBoxReplaceForenames.Name = "CheckBoxReplaceForenames"
        Me.CheckBoxReplaceForenames.Size = New System.Drawing.Size(120, 17)
        Me.CheckBoxReplaceForenames.TabIndex = 6
        Me.CheckBoxReplaceForenames.Text = "Forenames show as"
        Me.CheckBoxReplaceForenames.UseVisualStyleBackColor = True
        '
        'CheckBoxReplaceSurname
        '
        Me.CheckBoxReplaceSurname.AutoSize = True
        Me.CheckBoxReplaceSurname.Location = New System.Drawing.Point(50, 326)
        Me.CheckBoxReplaceSurname.Name = "CheckBoxReplaceSurname"
        Me.CheckBoxReplaceSurname.Size = New System.Drawing.Size(126, 17)
        Me.CheckBoxReplaceSurname.TabIndex = 8
        Me.CheckBoxReplaceSurname.Text = "Family name show as"
        Me.CheckBoxReplaceSurname.UseVisualStyleBackColor = True
        '
        'TextBoxExplain
        '
        Me.TextBoxExplain.BackColor = System.Drawing.SystemColors.ControlLight
        Me.TextBoxExplain.Location = New System.Drawing.Point(51, 424)
        Me.TextBoxExplain.Multiline = True
        Me.TextBoxExplain.Name = "TextBoxExplain"
        Me.TextBoxExplain.ReadOnly = True
        Me.TextBoxExplain.Size = New System.Drawing.Size(320, 78)
        Me.TextBoxExplain.TabIndex = 9
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(239, 513)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(62, 22)
        Me.BtnOK.TabIndex = 1
        Me.BtnOK.Text = "Save"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(309, 513)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(62, 22)
        Me.BtnCancel.TabIndex = 0
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'TextBoxForename
        '
        Me.TextBoxForename.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxForename.Location = New System.Drawing.Point(177, 300)
        Me.TextBoxForename.Name = "TextBoxForename"
        Me.TextBoxForename.Size = New System.Drawing.Size(87, 20)
        Me.TextBoxForename.TabIndex = 7
        Me.TextBoxForename.Text = "hidden"
        '
        'TextBoxSurname
        '
        Me.TextBoxSurname.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxSurname.Location = New System.Drawing.Point(177, 323)
        Me.TextBoxSurname.Name = "TextBoxSurname"
        Me.TextBoxSurname.Size = New System.Drawing.Size(87, 20)
        Me.TextBoxSurname.TabIndex = 9
        Me.TextBoxSurname.Text = "HIDDEN"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(46, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(157, 24)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Privacy Settings"
        '
        'TextBoxYearReplace
        '
        Me.TextBoxYearReplace.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxYearReplace.Location = New System.Drawing.Point(329, 249)
        Me.TextBoxYearReplace.Name = "TextBoxYearReplace"
        Me.TextBoxYearReplace.Size = New System.Drawing.Size(37, 20)
        Me.TextBoxYearReplace.TabIndex = 5
        Me.TextBoxYearReplace.Text = "xxxx"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(48, 408)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Summary"
        '
        'TextBox3
        '
        Me.TextBox3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox3.Location = New System.Drawing.Point(50, 154)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(320, 38)
        Me.TextBox3.TabIndex = 19
        Me.TextBox3.TabStop = False
        Me.TextBox3.Text = "Where Year of Birth is less than  [100]  years ago and no Year of Death is shown," & _
    " presume the person is living"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(264, 169)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox1.TabIndex = 20
        Me.CheckBox1.TabStop = False
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBoxShowUndatedNames
        '
        Me.CheckBoxShowUndatedNames.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBoxShowUndatedNames.Location = New System.Drawing.Point(50, 198)
        Me.CheckBoxShowUndatedNames.Name = "CheckBoxShowUndatedNames"
        Me.CheckBoxShowUndatedNames.Size = New System.Drawing.Size(320, 33)
        Me.CheckBoxShowUndatedNames.TabIndex = 3
        Me.CheckBoxShowUndatedNames.Text = "Where neither Year of Birth nor Year of Death is shown, presume the person is li" & _
    "ving. (best unticked)"
        Me.CheckBoxShowUndatedNames.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBoxShowUndatedNames.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(50, 40)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(320, 34)
        Me.TextBox2.TabIndex = 21
        Me.TextBox2.TabStop = False
        Me.TextBox2.Text = "The privacy for each individual can be controlled by a Show or Hide option on the " & _
    "main page. See Help file for more information."
        '
        'fPrivacy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(417, 547)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.CheckBoxShowUndatedNames)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TextBoxYearsAgo)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.TextBoxYearReplace)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxSurname)
        Me.Controls.Add(Me.TextBoxForename)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.TextBoxExplain)
        Me.Controls.Add(TextBox5)
        Me.Controls.Add(Me.CheckBoxReplaceSurname)
        Me.Controls.Add(Me.CheckBoxReplaceForenames)
        Me.Controls.Add(Me.CheckBoxReplaceDOB)
        Me.Controls.Add(Me.TextBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fPrivacy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "What to display"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxYearsAgo As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxReplaceDOB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxReplaceForenames As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxReplaceSurname As System.Windows.Forms.CheckBox
    Friend WithEvents TextBoxExplain As System.Windows.Forms.TextBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents TextBoxForename As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxSurname As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxYearReplace As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxShowUndatedNames As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
End Class
