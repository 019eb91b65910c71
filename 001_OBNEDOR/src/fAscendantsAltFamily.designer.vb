<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fAscendantsAltFamily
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fAscendantsAltFamily))
        Me.Lab20 = New System.Windows.Forms.Label()
        Me.Lab31 = New System.Windows.Forms.Label()
        Me.Lab32 = New System.Windows.Forms.Label()
        Me.Lab41 = New System.Windows.Forms.Label()
        Me.Lab42 = New System.Windows.Forms.Label()
        Me.Lab43 = New System.Windows.Forms.Label()
        Me.Lab44 = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Lab1 = New System.Windows.Forms.Label()
        Me.Lab2 = New System.Windows.Forms.Label()
        Me.Lab3 = New System.Windows.Forms.Label()
        Me.Lab20spouse = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Lab20Notes = New System.Windows.Forms.Label()
        Me.lblSpouseLabel = New System.Windows.Forms.Label()
        Me.PanelLinkSpouse = New System.Windows.Forms.Panel()
        Me.Lab21spouse = New System.Windows.Forms.Label()
        Me.Lab22spouse = New System.Windows.Forms.Label()
        Me.Lab23spouse = New System.Windows.Forms.Label()
        Me.Lab24spouse = New System.Windows.Forms.Label()
        Me.Lab25spouse = New System.Windows.Forms.Label()
        Me.Lab4 = New System.Windows.Forms.Label()
        Me.DataGridViewChildren = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lab31a = New System.Windows.Forms.Label()
        Me.Lab32a = New System.Windows.Forms.Label()
        Me.Lab20a = New System.Windows.Forms.Label()
        Me.Lab41a = New System.Windows.Forms.Label()
        Me.LabelLegend = New System.Windows.Forms.Label()
        Me.Lab42a = New System.Windows.Forms.Label()
        Me.Lab43a = New System.Windows.Forms.Label()
        Me.Lab44a = New System.Windows.Forms.Label()
        Me.LabelGrey = New System.Windows.Forms.Label()
        Me.LabelOrange = New System.Windows.Forms.Label()
        Me.LabelGreen = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewChildren, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lab20
        '
        Me.Lab20.AutoSize = True
        Me.Lab20.BackColor = System.Drawing.Color.Yellow
        Me.Lab20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab20.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Lab20.Location = New System.Drawing.Point(440, 326)
        Me.Lab20.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.Lab20.MaximumSize = New System.Drawing.Size(160, 28)
        Me.Lab20.MinimumSize = New System.Drawing.Size(160, 28)
        Me.Lab20.Name = "Lab20"
        Me.Lab20.Size = New System.Drawing.Size(160, 28)
        Me.Lab20.TabIndex = 0
        '
        'Lab31
        '
        Me.Lab31.BackColor = System.Drawing.Color.LightBlue
        Me.Lab31.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab31.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab31.Location = New System.Drawing.Point(607, 158)
        Me.Lab31.Name = "Lab31"
        Me.Lab31.Size = New System.Drawing.Size(160, 28)
        Me.Lab31.TabIndex = 1
        '
        'Lab32
        '
        Me.Lab32.AutoSize = True
        Me.Lab32.BackColor = System.Drawing.Color.LightPink
        Me.Lab32.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab32.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab32.Location = New System.Drawing.Point(607, 497)
        Me.Lab32.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Lab32.MaximumSize = New System.Drawing.Size(160, 28)
        Me.Lab32.MinimumSize = New System.Drawing.Size(160, 28)
        Me.Lab32.Name = "Lab32"
        Me.Lab32.Size = New System.Drawing.Size(160, 28)
        Me.Lab32.TabIndex = 2
        '
        'Lab41
        '
        Me.Lab41.AutoSize = True
        Me.Lab41.BackColor = System.Drawing.Color.LightBlue
        Me.Lab41.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab41.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab41.Location = New System.Drawing.Point(773, 67)
        Me.Lab41.MaximumSize = New System.Drawing.Size(160, 28)
        Me.Lab41.MinimumSize = New System.Drawing.Size(160, 28)
        Me.Lab41.Name = "Lab41"
        Me.Lab41.Size = New System.Drawing.Size(160, 28)
        Me.Lab41.TabIndex = 7
        '
        'Lab42
        '
        Me.Lab42.AutoSize = True
        Me.Lab42.BackColor = System.Drawing.Color.LightPink
        Me.Lab42.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab42.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab42.Location = New System.Drawing.Point(773, 239)
        Me.Lab42.MaximumSize = New System.Drawing.Size(160, 28)
        Me.Lab42.MinimumSize = New System.Drawing.Size(160, 28)
        Me.Lab42.Name = "Lab42"
        Me.Lab42.Size = New System.Drawing.Size(160, 28)
        Me.Lab42.TabIndex = 14
        '
        'Lab43
        '
        Me.Lab43.AutoSize = True
        Me.Lab43.BackColor = System.Drawing.Color.LightBlue
        Me.Lab43.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab43.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab43.Location = New System.Drawing.Point(773, 411)
        Me.Lab43.MaximumSize = New System.Drawing.Size(160, 28)
        Me.Lab43.MinimumSize = New System.Drawing.Size(160, 28)
        Me.Lab43.Name = "Lab43"
        Me.Lab43.Size = New System.Drawing.Size(160, 28)
        Me.Lab43.TabIndex = 21
        '
        'Lab44
        '
        Me.Lab44.AutoSize = True
        Me.Lab44.BackColor = System.Drawing.Color.LightPink
        Me.Lab44.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab44.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab44.Location = New System.Drawing.Point(773, 583)
        Me.Lab44.MaximumSize = New System.Drawing.Size(160, 28)
        Me.Lab44.MinimumSize = New System.Drawing.Size(160, 28)
        Me.Lab44.Name = "Lab44"
        Me.Lab44.Size = New System.Drawing.Size(160, 28)
        Me.Lab44.TabIndex = 28
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.Panel11.CausesValidation = False
        Me.Panel11.Location = New System.Drawing.Point(767, 67)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(6, 199)
        Me.Panel11.TabIndex = 37
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.Panel12.CausesValidation = False
        Me.Panel12.Location = New System.Drawing.Point(601, 158)
        Me.Panel12.Margin = New System.Windows.Forms.Padding(1, 3, 3, 3)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(6, 366)
        Me.Panel12.TabIndex = 38
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Location = New System.Drawing.Point(441, 296)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(159, 25)
        Me.Button1.TabIndex = 39
        Me.Button1.Text = "See or Edit Details"
        Me.ToolTip1.SetToolTip(Me.Button1, "of the person now in focus")
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.PaleGoldenrod
        Me.Panel13.CausesValidation = False
        Me.Panel13.Location = New System.Drawing.Point(767, 411)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(6, 199)
        Me.Panel13.TabIndex = 38
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Info
        Me.Label1.Location = New System.Drawing.Point(440, 21)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.Label1.MaximumSize = New System.Drawing.Size(123, 50)
        Me.Label1.MinimumSize = New System.Drawing.Size(160, 341)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 341)
        Me.Label1.TabIndex = 56
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Yellow
        Me.PictureBox1.Location = New System.Drawing.Point(452, 67)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(138, 171)
        Me.PictureBox1.TabIndex = 57
        Me.PictureBox1.TabStop = False
        '
        'Lab1
        '
        Me.Lab1.AutoSize = True
        Me.Lab1.Location = New System.Drawing.Point(197, 2)
        Me.Lab1.Name = "Lab1"
        Me.Lab1.Size = New System.Drawing.Size(45, 13)
        Me.Lab1.TabIndex = 58
        Me.Lab1.Text = "Children"
        '
        'Lab2
        '
        Me.Lab2.AutoSize = True
        Me.Lab2.Location = New System.Drawing.Point(488, 2)
        Me.Lab2.Name = "Lab2"
        Me.Lab2.Size = New System.Drawing.Size(69, 13)
        Me.Lab2.TabIndex = 59
        Me.Lab2.Text = "Focal Person"
        '
        'Lab3
        '
        Me.Lab3.AutoSize = True
        Me.Lab3.Location = New System.Drawing.Point(665, 2)
        Me.Lab3.Name = "Lab3"
        Me.Lab3.Size = New System.Drawing.Size(43, 13)
        Me.Lab3.TabIndex = 60
        Me.Lab3.Text = "Parents"
        '
        'Lab20spouse
        '
        Me.Lab20spouse.AutoSize = True
        Me.Lab20spouse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab20spouse.Location = New System.Drawing.Point(441, 432)
        Me.Lab20spouse.MaximumSize = New System.Drawing.Size(153, 28)
        Me.Lab20spouse.MinimumSize = New System.Drawing.Size(153, 28)
        Me.Lab20spouse.Name = "Lab20spouse"
        Me.Lab20spouse.Size = New System.Drawing.Size(153, 28)
        Me.Lab20spouse.TabIndex = 61
        Me.Lab20spouse.Text = "Spouse details"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Location = New System.Drawing.Point(441, 21)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(159, 25)
        Me.Button2.TabIndex = 66
        Me.Button2.Text = "Reset"
        Me.ToolTip1.SetToolTip(Me.Button2, "Go back to where you started")
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Lab20Notes
        '
        Me.Lab20Notes.AutoSize = True
        Me.Lab20Notes.BackColor = System.Drawing.Color.LightYellow
        Me.Lab20Notes.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab20Notes.Location = New System.Drawing.Point(614, 247)
        Me.Lab20Notes.MaximumSize = New System.Drawing.Size(147, 200)
        Me.Lab20Notes.Name = "Lab20Notes"
        Me.Lab20Notes.Size = New System.Drawing.Size(39, 13)
        Me.Lab20Notes.TabIndex = 63
        Me.Lab20Notes.Text = "Label3"
        '
        'lblSpouseLabel
        '
        Me.lblSpouseLabel.AutoSize = True
        Me.lblSpouseLabel.Location = New System.Drawing.Point(498, 411)
        Me.lblSpouseLabel.Name = "lblSpouseLabel"
        Me.lblSpouseLabel.Size = New System.Drawing.Size(43, 13)
        Me.lblSpouseLabel.TabIndex = 64
        Me.lblSpouseLabel.Text = "Spouse"
        '
        'PanelLinkSpouse
        '
        Me.PanelLinkSpouse.BackColor = System.Drawing.Color.Black
        Me.PanelLinkSpouse.Location = New System.Drawing.Point(522, 363)
        Me.PanelLinkSpouse.Name = "PanelLinkSpouse"
        Me.PanelLinkSpouse.Size = New System.Drawing.Size(1, 46)
        Me.PanelLinkSpouse.TabIndex = 65
        '
        'Lab21spouse
        '
        Me.Lab21spouse.AutoSize = True
        Me.Lab21spouse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab21spouse.Location = New System.Drawing.Point(441, 468)
        Me.Lab21spouse.MaximumSize = New System.Drawing.Size(153, 28)
        Me.Lab21spouse.MinimumSize = New System.Drawing.Size(153, 28)
        Me.Lab21spouse.Name = "Lab21spouse"
        Me.Lab21spouse.Size = New System.Drawing.Size(153, 28)
        Me.Lab21spouse.TabIndex = 67
        Me.Lab21spouse.Text = "Spouse details"
        '
        'Lab22spouse
        '
        Me.Lab22spouse.AutoSize = True
        Me.Lab22spouse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab22spouse.Location = New System.Drawing.Point(441, 504)
        Me.Lab22spouse.MaximumSize = New System.Drawing.Size(153, 28)
        Me.Lab22spouse.MinimumSize = New System.Drawing.Size(153, 28)
        Me.Lab22spouse.Name = "Lab22spouse"
        Me.Lab22spouse.Size = New System.Drawing.Size(153, 28)
        Me.Lab22spouse.TabIndex = 68
        Me.Lab22spouse.Text = "Spouse details"
        '
        'Lab23spouse
        '
        Me.Lab23spouse.AutoSize = True
        Me.Lab23spouse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab23spouse.Location = New System.Drawing.Point(441, 540)
        Me.Lab23spouse.MaximumSize = New System.Drawing.Size(153, 28)
        Me.Lab23spouse.MinimumSize = New System.Drawing.Size(153, 28)
        Me.Lab23spouse.Name = "Lab23spouse"
        Me.Lab23spouse.Size = New System.Drawing.Size(153, 28)
        Me.Lab23spouse.TabIndex = 69
        Me.Lab23spouse.Text = "Spouse details"
        '
        'Lab24spouse
        '
        Me.Lab24spouse.AutoSize = True
        Me.Lab24spouse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab24spouse.Location = New System.Drawing.Point(441, 576)
        Me.Lab24spouse.MaximumSize = New System.Drawing.Size(153, 28)
        Me.Lab24spouse.MinimumSize = New System.Drawing.Size(153, 28)
        Me.Lab24spouse.Name = "Lab24spouse"
        Me.Lab24spouse.Size = New System.Drawing.Size(153, 28)
        Me.Lab24spouse.TabIndex = 70
        Me.Lab24spouse.Text = "Spouse details"
        '
        'Lab25spouse
        '
        Me.Lab25spouse.AutoSize = True
        Me.Lab25spouse.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Lab25spouse.Location = New System.Drawing.Point(441, 612)
        Me.Lab25spouse.MaximumSize = New System.Drawing.Size(153, 28)
        Me.Lab25spouse.MinimumSize = New System.Drawing.Size(153, 28)
        Me.Lab25spouse.Name = "Lab25spouse"
        Me.Lab25spouse.Size = New System.Drawing.Size(153, 28)
        Me.Lab25spouse.TabIndex = 71
        Me.Lab25spouse.Text = "Spouse details"
        '
        'Lab4
        '
        Me.Lab4.AutoSize = True
        Me.Lab4.Location = New System.Drawing.Point(817, 2)
        Me.Lab4.Name = "Lab4"
        Me.Lab4.Size = New System.Drawing.Size(71, 13)
        Me.Lab4.TabIndex = 74
        Me.Lab4.Text = "Grandparents"
        '
        'DataGridViewChildren
        '
        Me.DataGridViewChildren.AllowUserToAddRows = False
        Me.DataGridViewChildren.AllowUserToDeleteRows = False
        Me.DataGridViewChildren.BackgroundColor = System.Drawing.SystemColors.Window
        Me.DataGridViewChildren.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.RaisedHorizontal
        Me.DataGridViewChildren.ColumnHeadersVisible = False
        Me.DataGridViewChildren.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.DataGridViewChildren.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DataGridViewChildren.Location = New System.Drawing.Point(12, 25)
        Me.DataGridViewChildren.Margin = New System.Windows.Forms.Padding(3, 2, 3, 3)
        Me.DataGridViewChildren.MultiSelect = False
        Me.DataGridViewChildren.Name = "DataGridViewChildren"
        Me.DataGridViewChildren.ReadOnly = True
        Me.DataGridViewChildren.RowHeadersVisible = False
        Me.DataGridViewChildren.RowHeadersWidth = 8
        Me.DataGridViewChildren.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridViewChildren.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridViewChildren.Size = New System.Drawing.Size(422, 640)
        Me.DataGridViewChildren.TabIndex = 75
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "row"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "ID"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Name"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 400
        '
        'Lab31a
        '
        Me.Lab31a.AutoEllipsis = True
        Me.Lab31a.BackColor = System.Drawing.Color.LightGray
        Me.Lab31a.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab31a.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab31a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab31a.Location = New System.Drawing.Point(607, 189)
        Me.Lab31a.Name = "Lab31a"
        Me.Lab31a.Size = New System.Drawing.Size(160, 21)
        Me.Lab31a.TabIndex = 76
        '
        'Lab32a
        '
        Me.Lab32a.AutoEllipsis = True
        Me.Lab32a.BackColor = System.Drawing.Color.LightGray
        Me.Lab32a.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab32a.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab32a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab32a.Location = New System.Drawing.Point(607, 474)
        Me.Lab32a.Margin = New System.Windows.Forms.Padding(3, 1, 3, 1)
        Me.Lab32a.MaximumSize = New System.Drawing.Size(160, 21)
        Me.Lab32a.MinimumSize = New System.Drawing.Size(160, 21)
        Me.Lab32a.Name = "Lab32a"
        Me.Lab32a.Size = New System.Drawing.Size(160, 21)
        Me.Lab32a.TabIndex = 77
        '
        'Lab20a
        '
        Me.Lab20a.AutoEllipsis = True
        Me.Lab20a.BackColor = System.Drawing.Color.LightGray
        Me.Lab20a.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab20a.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Lab20a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab20a.Location = New System.Drawing.Point(441, 263)
        Me.Lab20a.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.Lab20a.MaximumSize = New System.Drawing.Size(160, 21)
        Me.Lab20a.MinimumSize = New System.Drawing.Size(160, 21)
        Me.Lab20a.Name = "Lab20a"
        Me.Lab20a.Size = New System.Drawing.Size(160, 21)
        Me.Lab20a.TabIndex = 78
        '
        'Lab41a
        '
        Me.Lab41a.AutoEllipsis = True
        Me.Lab41a.BackColor = System.Drawing.Color.LightGray
        Me.Lab41a.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab41a.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab41a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab41a.Location = New System.Drawing.Point(773, 98)
        Me.Lab41a.Name = "Lab41a"
        Me.Lab41a.Size = New System.Drawing.Size(160, 21)
        Me.Lab41a.TabIndex = 79
        '
        'LabelLegend
        '
        Me.LabelLegend.AutoSize = True
        Me.LabelLegend.BackColor = System.Drawing.Color.LemonChiffon
        Me.LabelLegend.Location = New System.Drawing.Point(46, 27)
        Me.LabelLegend.Name = "LabelLegend"
        Me.LabelLegend.Size = New System.Drawing.Size(325, 91)
        Me.LabelLegend.TabIndex = 80
        Me.LabelLegend.Text = resources.GetString("LabelLegend.Text")
        '
        'Lab42a
        '
        Me.Lab42a.AutoEllipsis = True
        Me.Lab42a.BackColor = System.Drawing.Color.LightGray
        Me.Lab42a.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab42a.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab42a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab42a.Location = New System.Drawing.Point(773, 215)
        Me.Lab42a.Name = "Lab42a"
        Me.Lab42a.Size = New System.Drawing.Size(160, 21)
        Me.Lab42a.TabIndex = 81
        '
        'Lab43a
        '
        Me.Lab43a.AutoEllipsis = True
        Me.Lab43a.BackColor = System.Drawing.Color.LightGray
        Me.Lab43a.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab43a.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab43a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab43a.Location = New System.Drawing.Point(773, 441)
        Me.Lab43a.Name = "Lab43a"
        Me.Lab43a.Size = New System.Drawing.Size(160, 21)
        Me.Lab43a.TabIndex = 82
        '
        'Lab44a
        '
        Me.Lab44a.AutoEllipsis = True
        Me.Lab44a.BackColor = System.Drawing.Color.LightGray
        Me.Lab44a.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lab44a.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lab44a.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab44a.Location = New System.Drawing.Point(773, 560)
        Me.Lab44a.Name = "Lab44a"
        Me.Lab44a.Size = New System.Drawing.Size(160, 21)
        Me.Lab44a.TabIndex = 83
        '
        'LabelGrey
        '
        Me.LabelGrey.BackColor = System.Drawing.Color.LightGray
        Me.LabelGrey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGrey.Location = New System.Drawing.Point(46, 80)
        Me.LabelGrey.Name = "LabelGrey"
        Me.LabelGrey.Size = New System.Drawing.Size(51, 13)
        Me.LabelGrey.TabIndex = 84
        Me.LabelGrey.Text = "Grey"
        '
        'LabelOrange
        '
        Me.LabelOrange.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelOrange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOrange.Location = New System.Drawing.Point(46, 92)
        Me.LabelOrange.Name = "LabelOrange"
        Me.LabelOrange.Size = New System.Drawing.Size(51, 13)
        Me.LabelOrange.TabIndex = 85
        Me.LabelOrange.Text = "Orange"
        '
        'LabelGreen
        '
        Me.LabelGreen.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LabelGreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGreen.Location = New System.Drawing.Point(46, 104)
        Me.LabelGreen.Name = "LabelGreen"
        Me.LabelGreen.Size = New System.Drawing.Size(51, 13)
        Me.LabelGreen.TabIndex = 86
        Me.LabelGreen.Text = "Green"
        '
        'fAscendantsAltFamily
        '
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(950, 677)
        Me.Controls.Add(Me.LabelGreen)
        Me.Controls.Add(Me.LabelOrange)
        Me.Controls.Add(Me.LabelGrey)
        Me.Controls.Add(Me.LabelLegend)
        Me.Controls.Add(Me.Lab44a)
        Me.Controls.Add(Me.Lab43a)
        Me.Controls.Add(Me.Lab42a)
        Me.Controls.Add(Me.Lab41a)
        Me.Controls.Add(Me.Lab20a)
        Me.Controls.Add(Me.Lab32a)
        Me.Controls.Add(Me.Lab31a)
        Me.Controls.Add(Me.DataGridViewChildren)
        Me.Controls.Add(Me.Lab4)
        Me.Controls.Add(Me.Lab25spouse)
        Me.Controls.Add(Me.Lab24spouse)
        Me.Controls.Add(Me.Lab23spouse)
        Me.Controls.Add(Me.Lab22spouse)
        Me.Controls.Add(Me.Lab21spouse)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.PanelLinkSpouse)
        Me.Controls.Add(Me.lblSpouseLabel)
        Me.Controls.Add(Me.Lab20Notes)
        Me.Controls.Add(Me.Lab20spouse)
        Me.Controls.Add(Me.Lab3)
        Me.Controls.Add(Me.Lab2)
        Me.Controls.Add(Me.Lab1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Lab44)
        Me.Controls.Add(Me.Lab43)
        Me.Controls.Add(Me.Lab42)
        Me.Controls.Add(Me.Lab41)
        Me.Controls.Add(Me.Lab32)
        Me.Controls.Add(Me.Lab31)
        Me.Controls.Add(Me.Lab20)
        Me.Controls.Add(Me.Panel11)
        Me.Controls.Add(Me.Panel13)
        Me.Controls.Add(Me.Panel12)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fAscendantsAltFamily"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ascendants"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewChildren, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lab20 As System.Windows.Forms.Label
    Friend WithEvents Lab31 As System.Windows.Forms.Label
    Friend WithEvents Lab32 As System.Windows.Forms.Label
    Friend WithEvents Lab41 As System.Windows.Forms.Label
    Friend WithEvents Lab42 As System.Windows.Forms.Label
    Friend WithEvents Lab43 As System.Windows.Forms.Label
    Friend WithEvents Lab44 As System.Windows.Forms.Label
    Friend WithEvents Panel11 As System.Windows.Forms.Panel
    Friend WithEvents Panel12 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel13 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Lab1 As System.Windows.Forms.Label
    Friend WithEvents Lab2 As System.Windows.Forms.Label
    Friend WithEvents Lab3 As System.Windows.Forms.Label
    Friend WithEvents Lab20spouse As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Lab20Notes As System.Windows.Forms.Label
    Friend WithEvents lblSpouseLabel As System.Windows.Forms.Label
    Friend WithEvents PanelLinkSpouse As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Lab21spouse As System.Windows.Forms.Label
    Friend WithEvents Lab22spouse As System.Windows.Forms.Label
    Friend WithEvents Lab23spouse As System.Windows.Forms.Label
    Friend WithEvents Lab24spouse As System.Windows.Forms.Label
    Friend WithEvents Lab25spouse As System.Windows.Forms.Label
    Friend WithEvents Lab4 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewChildren As System.Windows.Forms.DataGridView
    Friend WithEvents Lab31a As System.Windows.Forms.Label
    Friend WithEvents Lab32a As System.Windows.Forms.Label
    Friend WithEvents Lab20a As System.Windows.Forms.Label
    Friend WithEvents Lab41a As System.Windows.Forms.Label
    Friend WithEvents LabelLegend As System.Windows.Forms.Label
    Friend WithEvents Lab42a As System.Windows.Forms.Label
    Friend WithEvents Lab43a As System.Windows.Forms.Label
    Friend WithEvents Lab44a As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LabelGrey As System.Windows.Forms.Label
    Friend WithEvents LabelOrange As System.Windows.Forms.Label
    Friend WithEvents LabelGreen As System.Windows.Forms.Label
End Class
