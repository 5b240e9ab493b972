<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FilterDetails
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterDetails))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApplyView = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.cboSavedView = New System.Windows.Forms.ComboBox()
        Me.lblSavedViewList = New System.Windows.Forms.Label()
        Me.lblCurrentFilterSort = New System.Windows.Forms.Label()
        Me.lblEnterNameCurrentView = New System.Windows.Forms.Label()
        Me.btnDeleteView = New System.Windows.Forms.Button()
        Me.btnSaveView = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblCurrentFilter = New System.Windows.Forms.TextBox()
        Me.lblCurrentSort = New System.Windows.Forms.TextBox()
        Me.lblSelectedFilter = New System.Windows.Forms.TextBox()
        Me.lblSelectedSort = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.btnApplyCurrentFilter = New System.Windows.Forms.Button()
        Me.btnRemoveFilterItem = New System.Windows.Forms.Button()
        Me.cboRemoveFilterSection = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnClearDefault = New System.Windows.Forms.Button()
        Me.btnSetAsDefault = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSelectedDescription = New System.Windows.Forms.TextBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnCancel.BackColor = System.Drawing.Color.SteelBlue
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnCancel.Location = New System.Drawing.Point(453, 306)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(89, 29)
        Me.btnCancel.TabIndex = 50
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'btnApplyView
        '
        Me.btnApplyView.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyView.BackColor = System.Drawing.Color.SteelBlue
        Me.btnApplyView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApplyView.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnApplyView.Location = New System.Drawing.Point(440, 221)
        Me.btnApplyView.Margin = New System.Windows.Forms.Padding(2)
        Me.btnApplyView.Name = "btnApplyView"
        Me.btnApplyView.Size = New System.Drawing.Size(89, 29)
        Me.btnApplyView.TabIndex = 45
        Me.btnApplyView.Text = "Apply"
        Me.btnApplyView.UseVisualStyleBackColor = False
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(18, 173)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(414, 20)
        Me.txtName.TabIndex = 15
        '
        'cboSavedView
        '
        Me.cboSavedView.FormattingEnabled = True
        Me.cboSavedView.Location = New System.Drawing.Point(19, 30)
        Me.cboSavedView.Name = "cboSavedView"
        Me.cboSavedView.Size = New System.Drawing.Size(414, 21)
        Me.cboSavedView.TabIndex = 25
        '
        'lblSavedViewList
        '
        Me.lblSavedViewList.AutoSize = True
        Me.lblSavedViewList.Location = New System.Drawing.Point(16, 14)
        Me.lblSavedViewList.Name = "lblSavedViewList"
        Me.lblSavedViewList.Size = New System.Drawing.Size(82, 13)
        Me.lblSavedViewList.TabIndex = 28
        Me.lblSavedViewList.Text = "Saved Filter List"
        '
        'lblCurrentFilterSort
        '
        Me.lblCurrentFilterSort.AutoSize = True
        Me.lblCurrentFilterSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentFilterSort.Location = New System.Drawing.Point(13, 12)
        Me.lblCurrentFilterSort.Name = "lblCurrentFilterSort"
        Me.lblCurrentFilterSort.Size = New System.Drawing.Size(139, 13)
        Me.lblCurrentFilterSort.TabIndex = 29
        Me.lblCurrentFilterSort.Text = "Currently Applied Filter:"
        '
        'lblEnterNameCurrentView
        '
        Me.lblEnterNameCurrentView.AutoSize = True
        Me.lblEnterNameCurrentView.Location = New System.Drawing.Point(16, 157)
        Me.lblEnterNameCurrentView.Name = "lblEnterNameCurrentView"
        Me.lblEnterNameCurrentView.Size = New System.Drawing.Size(267, 13)
        Me.lblEnterNameCurrentView.TabIndex = 31
        Me.lblEnterNameCurrentView.Text = "Save the Current Filter and Sort Order as a Saved View"
        '
        'btnDeleteView
        '
        Me.btnDeleteView.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnDeleteView.BackColor = System.Drawing.Color.SteelBlue
        Me.btnDeleteView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDeleteView.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnDeleteView.Location = New System.Drawing.Point(438, 25)
        Me.btnDeleteView.Margin = New System.Windows.Forms.Padding(2)
        Me.btnDeleteView.Name = "btnDeleteView"
        Me.btnDeleteView.Size = New System.Drawing.Size(89, 29)
        Me.btnDeleteView.TabIndex = 30
        Me.btnDeleteView.Text = "Delete"
        Me.btnDeleteView.UseVisualStyleBackColor = False
        '
        'btnSaveView
        '
        Me.btnSaveView.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSaveView.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSaveView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveView.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSaveView.Location = New System.Drawing.Point(440, 221)
        Me.btnSaveView.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSaveView.Name = "btnSaveView"
        Me.btnSaveView.Size = New System.Drawing.Size(89, 29)
        Me.btnSaveView.TabIndex = 20
        Me.btnSaveView.Text = "Save"
        Me.btnSaveView.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(282, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(169, 13)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Currently Applied Sort Order:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(286, 82)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 13)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Selected Saved Filter - Sort Order:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(142, 13)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "Selected Saved Filter - Filter:"
        '
        'lblCurrentFilter
        '
        Me.lblCurrentFilter.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCurrentFilter.Location = New System.Drawing.Point(18, 31)
        Me.lblCurrentFilter.Multiline = True
        Me.lblCurrentFilter.Name = "lblCurrentFilter"
        Me.lblCurrentFilter.ReadOnly = True
        Me.lblCurrentFilter.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblCurrentFilter.Size = New System.Drawing.Size(250, 89)
        Me.lblCurrentFilter.TabIndex = 5
        '
        'lblCurrentSort
        '
        Me.lblCurrentSort.BackColor = System.Drawing.SystemColors.Control
        Me.lblCurrentSort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCurrentSort.Location = New System.Drawing.Point(288, 31)
        Me.lblCurrentSort.Multiline = True
        Me.lblCurrentSort.Name = "lblCurrentSort"
        Me.lblCurrentSort.ReadOnly = True
        Me.lblCurrentSort.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblCurrentSort.Size = New System.Drawing.Size(250, 89)
        Me.lblCurrentSort.TabIndex = 10
        '
        'lblSelectedFilter
        '
        Me.lblSelectedFilter.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedFilter.Location = New System.Drawing.Point(19, 100)
        Me.lblSelectedFilter.Multiline = True
        Me.lblSelectedFilter.Name = "lblSelectedFilter"
        Me.lblSelectedFilter.ReadOnly = True
        Me.lblSelectedFilter.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblSelectedFilter.Size = New System.Drawing.Size(236, 73)
        Me.lblSelectedFilter.TabIndex = 35
        '
        'lblSelectedSort
        '
        Me.lblSelectedSort.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedSort.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedSort.Location = New System.Drawing.Point(289, 100)
        Me.lblSelectedSort.Multiline = True
        Me.lblSelectedSort.Name = "lblSelectedSort"
        Me.lblSelectedSort.ReadOnly = True
        Me.lblSelectedSort.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.lblSelectedSort.Size = New System.Drawing.Size(236, 73)
        Me.lblSelectedSort.TabIndex = 40
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(9, 12)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = New System.Drawing.Point(0, 0)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(564, 291)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.btnApplyCurrentFilter)
        Me.TabPage1.Controls.Add(Me.btnRemoveFilterItem)
        Me.TabPage1.Controls.Add(Me.cboRemoveFilterSection)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtDescription)
        Me.TabPage1.Controls.Add(Me.lblCurrentFilter)
        Me.TabPage1.Controls.Add(Me.txtName)
        Me.TabPage1.Controls.Add(Me.lblCurrentFilterSort)
        Me.TabPage1.Controls.Add(Me.lblCurrentSort)
        Me.TabPage1.Controls.Add(Me.lblEnterNameCurrentView)
        Me.TabPage1.Controls.Add(Me.btnSaveView)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(556, 265)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Current Filter / Sort"
        '
        'btnApplyCurrentFilter
        '
        Me.btnApplyCurrentFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApplyCurrentFilter.BackColor = System.Drawing.Color.SteelBlue
        Me.btnApplyCurrentFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApplyCurrentFilter.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnApplyCurrentFilter.Location = New System.Drawing.Point(343, 124)
        Me.btnApplyCurrentFilter.Margin = New System.Windows.Forms.Padding(2)
        Me.btnApplyCurrentFilter.Name = "btnApplyCurrentFilter"
        Me.btnApplyCurrentFilter.Size = New System.Drawing.Size(89, 29)
        Me.btnApplyCurrentFilter.TabIndex = 46
        Me.btnApplyCurrentFilter.Text = "Apply"
        Me.btnApplyCurrentFilter.UseVisualStyleBackColor = False
        '
        'btnRemoveFilterItem
        '
        Me.btnRemoveFilterItem.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnRemoveFilterItem.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRemoveFilterItem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemoveFilterItem.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnRemoveFilterItem.Location = New System.Drawing.Point(245, 124)
        Me.btnRemoveFilterItem.Margin = New System.Windows.Forms.Padding(2)
        Me.btnRemoveFilterItem.Name = "btnRemoveFilterItem"
        Me.btnRemoveFilterItem.Size = New System.Drawing.Size(89, 29)
        Me.btnRemoveFilterItem.TabIndex = 40
        Me.btnRemoveFilterItem.Text = "Remove"
        Me.btnRemoveFilterItem.UseVisualStyleBackColor = False
        '
        'cboRemoveFilterSection
        '
        Me.cboRemoveFilterSection.DropDownWidth = 400
        Me.cboRemoveFilterSection.FormattingEnabled = True
        Me.cboRemoveFilterSection.Location = New System.Drawing.Point(111, 129)
        Me.cboRemoveFilterSection.Name = "cboRemoveFilterSection"
        Me.cboRemoveFilterSection.Size = New System.Drawing.Size(129, 21)
        Me.cboRemoveFilterSection.TabIndex = 39
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 132)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(98, 13)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Remove Filter Item:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 196)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Description"
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(18, 212)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(414, 38)
        Me.txtDescription.TabIndex = 17
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.btnClearDefault)
        Me.TabPage2.Controls.Add(Me.btnSetAsDefault)
        Me.TabPage2.Controls.Add(Me.btnApplyView)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.txtSelectedDescription)
        Me.TabPage2.Controls.Add(Me.lblSavedViewList)
        Me.TabPage2.Controls.Add(Me.btnDeleteView)
        Me.TabPage2.Controls.Add(Me.lblSelectedSort)
        Me.TabPage2.Controls.Add(Me.cboSavedView)
        Me.TabPage2.Controls.Add(Me.lblSelectedFilter)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.ForeColor = System.Drawing.Color.Black
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(0)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(556, 265)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Saved Filters"
        '
        'btnClearDefault
        '
        Me.btnClearDefault.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnClearDefault.BackColor = System.Drawing.Color.SteelBlue
        Me.btnClearDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearDefault.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnClearDefault.Location = New System.Drawing.Point(112, 56)
        Me.btnClearDefault.Margin = New System.Windows.Forms.Padding(2)
        Me.btnClearDefault.Name = "btnClearDefault"
        Me.btnClearDefault.Size = New System.Drawing.Size(89, 25)
        Me.btnClearDefault.TabIndex = 33
        Me.btnClearDefault.Text = "Clear Default"
        Me.btnClearDefault.UseVisualStyleBackColor = False
        Me.btnClearDefault.Visible = False
        '
        'btnSetAsDefault
        '
        Me.btnSetAsDefault.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnSetAsDefault.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSetAsDefault.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSetAsDefault.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.btnSetAsDefault.Location = New System.Drawing.Point(19, 56)
        Me.btnSetAsDefault.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSetAsDefault.Name = "btnSetAsDefault"
        Me.btnSetAsDefault.Size = New System.Drawing.Size(89, 25)
        Me.btnSetAsDefault.TabIndex = 32
        Me.btnSetAsDefault.Text = "Set As Default"
        Me.btnSetAsDefault.UseVisualStyleBackColor = False
        Me.btnSetAsDefault.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 196)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 47
        Me.Label5.Text = "Description"
        '
        'txtSelectedDescription
        '
        Me.txtSelectedDescription.Location = New System.Drawing.Point(18, 212)
        Me.txtSelectedDescription.Multiline = True
        Me.txtSelectedDescription.Name = "txtSelectedDescription"
        Me.txtSelectedDescription.ReadOnly = True
        Me.txtSelectedDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtSelectedDescription.Size = New System.Drawing.Size(414, 38)
        Me.txtSelectedDescription.TabIndex = 42
        '
        'FilterDetails
        '
        Me.AcceptButton = Me.btnApplyView
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(577, 341)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FilterDetails"
        Me.Text = "Filter Details"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnApplyView As Button
    Friend WithEvents txtName As TextBox
    Friend WithEvents cboSavedView As ComboBox
    Friend WithEvents lblSavedViewList As Label
    Friend WithEvents lblCurrentFilterSort As Label
    Friend WithEvents lblEnterNameCurrentView As Label
    Friend WithEvents btnDeleteView As Button
    Friend WithEvents btnSaveView As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents lblCurrentFilter As TextBox
    Friend WithEvents lblCurrentSort As TextBox
    Friend WithEvents lblSelectedFilter As TextBox
    Friend WithEvents lblSelectedSort As TextBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Label4 As Label
    Friend WithEvents txtDescription As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtSelectedDescription As TextBox
    Friend WithEvents btnSetAsDefault As Button
    Friend WithEvents btnClearDefault As Button
    Friend WithEvents cboRemoveFilterSection As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents btnRemoveFilterItem As Button
    Friend WithEvents btnApplyCurrentFilter As Button
End Class
