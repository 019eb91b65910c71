<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fStartOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxStartID = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboFamily = New System.Windows.Forms.ComboBox()
        Me.CheckBoxAncestralView = New System.Windows.Forms.CheckBox()
        Me.CheckBoxStartMaximized = New System.Windows.Forms.CheckBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Start with person ID"
        '
        'TextBoxStartID
        '
        Me.TextBoxStartID.Location = New System.Drawing.Point(130, 12)
        Me.TextBoxStartID.Name = "TextBoxStartID"
        Me.TextBoxStartID.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxStartID.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(90, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Start with family"
        '
        'cboFamily
        '
        Me.cboFamily.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFamily.FormattingEnabled = True
        Me.cboFamily.Location = New System.Drawing.Point(130, 41)
        Me.cboFamily.Name = "cboFamily"
        Me.cboFamily.Size = New System.Drawing.Size(158, 21)
        Me.cboFamily.TabIndex = 3
        '
        'CheckBoxAncestralView
        '
        Me.CheckBoxAncestralView.AutoSize = True
        Me.CheckBoxAncestralView.Location = New System.Drawing.Point(12, 75)
        Me.CheckBoxAncestralView.Name = "CheckBoxAncestralView"
        Me.CheckBoxAncestralView.Size = New System.Drawing.Size(160, 17)
        Me.CheckBoxAncestralView.TabIndex = 4
        Me.CheckBoxAncestralView.Text = "Start with the ancestral view"
        Me.CheckBoxAncestralView.UseVisualStyleBackColor = True
        '
        'CheckBoxStartMaximized
        '
        Me.CheckBoxStartMaximized.AutoSize = True
        Me.CheckBoxStartMaximized.Location = New System.Drawing.Point(12, 100)
        Me.CheckBoxStartMaximized.Name = "CheckBoxStartMaximized"
        Me.CheckBoxStartMaximized.Size = New System.Drawing.Size(160, 17)
        Me.CheckBoxStartMaximized.TabIndex = 5
        Me.CheckBoxStartMaximized.Text = "Start with the window maximised"
        Me.CheckBoxStartMaximized.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(12, 130)
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        Me.btnSave.Name = "btnSave"
        Me.btnSave.TabIndex = 6
        '
        'fStartOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 170)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.CheckBoxStartMaximized)
        Me.Controls.Add(Me.CheckBoxAncestralView)
        Me.Controls.Add(Me.cboFamily)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxStartID)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fStartOptions"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Start"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxStartID As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboFamily As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxAncestralView As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxStartMaximized As System.Windows.Forms.CheckBox
End Class
