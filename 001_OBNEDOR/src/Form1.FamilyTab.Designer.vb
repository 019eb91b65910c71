Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewChildren As System.Windows.Forms.DataGridView
    Friend WithEvents TextBoxMother As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFather As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxMotherRow As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFatherRow As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxCurrentRow As System.Windows.Forms.TextBox
    Friend WithEvents DataGridViewSpouse As System.Windows.Forms.DataGridView
    Friend WithEvents btnSibling As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TextBoxPrivateNotes As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNotes As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnOther As System.Windows.Forms.Button
    Friend WithEvents btnSpouse As System.Windows.Forms.Button
    Friend WithEvents btnChild As System.Windows.Forms.Button
    Friend WithEvents btnMother As System.Windows.Forms.Button
    Friend WithEvents btnFather As System.Windows.Forms.Button
    Friend WithEvents TextBoxFind As System.Windows.Forms.TextBox
    Friend WithEvents btnFind As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents DataGridViewOther As System.Windows.Forms.DataGridView
    Friend WithEvents btnSeeMarriage As System.Windows.Forms.Button
    Friend WithEvents btnSeeOther As System.Windows.Forms.Button
    Friend WithEvents btnAscendants As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnOtherNotRelated As System.Windows.Forms.Button
    Friend WithEvents TextBoxName As System.Windows.Forms.TextBox

    Friend WithEvents leftraftingcontainer As System.Windows.Forms.ContainerControl
    Friend WithEvents leftRaftingContainer1 As System.Windows.Forms.ContainerControl
    Friend WithEvents bottomRaftingContainer As System.Windows.Forms.ContainerControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents DataGridViewSource As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnAddSource As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn32 As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
