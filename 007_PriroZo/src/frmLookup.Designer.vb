<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLookup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLookup))
        Me.ToolStripSeparatorArchive = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripBtnFilter = New System.Windows.Forms.ToolStripButton
        Me.ToolStripBtnArchive = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparatorSave = New System.Windows.Forms.ToolStripSeparator
        Me.grdLookup = New System.Windows.Forms.DataGridView
        Me.btnNext = New System.Windows.Forms.Button
        Me.ToolStripBtnHelp = New System.Windows.Forms.ToolStripButton
        Me.ToolStripBtnClearFilter = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparatorFilter = New System.Windows.Forms.ToolStripSeparator
        Me.tsbSaveList = New System.Windows.Forms.ToolStripButton
        Me.lblSearch = New System.Windows.Forms.Label
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.chkSortByName = New System.Windows.Forms.CheckBox
        Me.chkSortByCode = New System.Windows.Forms.CheckBox
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.tsbOpenList = New System.Windows.Forms.ToolStripButton
        Me.ToolStripBtnOpen = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparatorHelp = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripButton
        Me.mnuClearAll = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparatorSelectAll = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAccept = New System.Windows.Forms.ToolStripButton
        Me.mnuCancel = New System.Windows.Forms.ToolStripButton
        Me.mnuShowRangePanel = New System.Windows.Forms.ToolStripButton
        Me.cmbLookup = New System.Windows.Forms.ComboBox
        Me.lblSelectLookup = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.chkShowMaximumVersion = New System.Windows.Forms.CheckBox
        Me.pnlShowRange = New System.Windows.Forms.Panel
        Me.lblAddRange = New System.Windows.Forms.Label
        Me.btnApplyRange = New System.Windows.Forms.Button
        Me.btnCloseRangePanel = New System.Windows.Forms.Button
        Me.grdShowRange = New System.Windows.Forms.DataGridView
        Me.lblSearchOn = New System.Windows.Forms.Label
        CType(Me.grdLookup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.pnlShowRange.SuspendLayout()
        CType(Me.grdShowRange, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStripSeparatorArchive
        '
        Me.ToolStripSeparatorArchive.Name = "ToolStripSeparatorArchive"
        Me.ToolStripSeparatorArchive.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripBtnFilter
        '
        Me.ToolStripBtnFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnFilter.Image = CType(resources.GetObject("ToolStripBtnFilter.Image"), System.Drawing.Image)
        Me.ToolStripBtnFilter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnFilter.Name = "ToolStripBtnFilter"
        Me.ToolStripBtnFilter.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripBtnFilter.Text = "ToolStripButton6"
        '
        'ToolStripBtnArchive
        '
        Me.ToolStripBtnArchive.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnArchive.Image = CType(resources.GetObject("ToolStripBtnArchive.Image"), System.Drawing.Image)
        Me.ToolStripBtnArchive.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnArchive.Name = "ToolStripBtnArchive"
        Me.ToolStripBtnArchive.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripBtnArchive.Text = "ToolStripButton5"
        '
        'ToolStripSeparatorSave
        '
        Me.ToolStripSeparatorSave.Name = "ToolStripSeparatorSave"
        Me.ToolStripSeparatorSave.Size = New System.Drawing.Size(6, 25)
        '
        'grdLookup
        '
        Me.grdLookup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdLookup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdLookup.Location = New System.Drawing.Point(7, 54)
        Me.grdLookup.Name = "grdLookup"
        Me.grdLookup.Size = New System.Drawing.Size(565, 358)
        Me.grdLookup.TabIndex = 5
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(241, 27)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(34, 20)
        Me.btnNext.TabIndex = 2
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'ToolStripBtnHelp
        '
        Me.ToolStripBtnHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnHelp.Image = CType(resources.GetObject("ToolStripBtnHelp.Image"), System.Drawing.Image)
        Me.ToolStripBtnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnHelp.Name = "ToolStripBtnHelp"
        Me.ToolStripBtnHelp.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripBtnHelp.Text = "ToolStripButton8"
        '
        'ToolStripBtnClearFilter
        '
        Me.ToolStripBtnClearFilter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnClearFilter.Image = CType(resources.GetObject("ToolStripBtnClearFilter.Image"), System.Drawing.Image)
        Me.ToolStripBtnClearFilter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnClearFilter.Name = "ToolStripBtnClearFilter"
        Me.ToolStripBtnClearFilter.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripBtnClearFilter.Text = "ToolStripButton7"
        '
        'ToolStripSeparatorFilter
        '
        Me.ToolStripSeparatorFilter.Name = "ToolStripSeparatorFilter"
        Me.ToolStripSeparatorFilter.Size = New System.Drawing.Size(6, 25)
        '
        'tsbSaveList
        '
        Me.tsbSaveList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveList.Image = CType(resources.GetObject("tsbSaveList.Image"), System.Drawing.Image)
        Me.tsbSaveList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveList.Name = "tsbSaveList"
        Me.tsbSaveList.Size = New System.Drawing.Size(23, 22)
        Me.tsbSaveList.Text = "Save"
        '
        'lblSearch
        '
        Me.lblSearch.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSearch.AutoSize = True
        Me.lblSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearch.Location = New System.Drawing.Point(12, 30)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(47, 13)
        Me.lblSearch.TabIndex = 0
        Me.lblSearch.Text = "Search"
        Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtSearch.Location = New System.Drawing.Point(65, 27)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(170, 20)
        Me.txtSearch.TabIndex = 1
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 492)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(576, 22)
        Me.StatusStrip1.TabIndex = 10
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'chkSortByName
        '
        Me.chkSortByName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSortByName.AutoSize = True
        Me.chkSortByName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSortByName.Location = New System.Drawing.Point(15, 445)
        Me.chkSortByName.Name = "chkSortByName"
        Me.chkSortByName.Size = New System.Drawing.Size(227, 17)
        Me.chkSortByName.TabIndex = 7
        Me.chkSortByName.Text = "Sort selected items by name on exit"
        Me.chkSortByName.UseVisualStyleBackColor = True
        '
        'chkSortByCode
        '
        Me.chkSortByCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSortByCode.AutoSize = True
        Me.chkSortByCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSortByCode.Location = New System.Drawing.Point(15, 422)
        Me.chkSortByCode.Name = "chkSortByCode"
        Me.chkSortByCode.Size = New System.Drawing.Size(225, 17)
        Me.chkSortByCode.TabIndex = 6
        Me.chkSortByCode.Text = "Sort selected items by code on exit"
        Me.chkSortByCode.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSaveList, Me.tsbOpenList, Me.ToolStripBtnOpen, Me.ToolStripSeparatorSave, Me.ToolStripBtnArchive, Me.ToolStripSeparatorArchive, Me.ToolStripBtnFilter, Me.ToolStripBtnClearFilter, Me.ToolStripSeparatorFilter, Me.ToolStripBtnHelp, Me.ToolStripSeparatorHelp, Me.mnuSelectAll, Me.mnuClearAll, Me.ToolStripSeparatorSelectAll, Me.mnuAccept, Me.mnuCancel, Me.mnuShowRangePanel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(576, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbOpenList
        '
        Me.tsbOpenList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpenList.Image = CType(resources.GetObject("tsbOpenList.Image"), System.Drawing.Image)
        Me.tsbOpenList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpenList.Name = "tsbOpenList"
        Me.tsbOpenList.Size = New System.Drawing.Size(23, 22)
        Me.tsbOpenList.Text = "Open"
        '
        'ToolStripBtnOpen
        '
        Me.ToolStripBtnOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripBtnOpen.Image = CType(resources.GetObject("ToolStripBtnOpen.Image"), System.Drawing.Image)
        Me.ToolStripBtnOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripBtnOpen.Name = "ToolStripBtnOpen"
        Me.ToolStripBtnOpen.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripBtnOpen.Text = "Open"
        '
        'ToolStripSeparatorHelp
        '
        Me.ToolStripSeparatorHelp.Name = "ToolStripSeparatorHelp"
        Me.ToolStripSeparatorHelp.Size = New System.Drawing.Size(6, 25)
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuSelectAll.Image = CType(resources.GetObject("mnuSelectAll.Image"), System.Drawing.Image)
        Me.mnuSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.Size = New System.Drawing.Size(23, 22)
        '
        'mnuClearAll
        '
        Me.mnuClearAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuClearAll.Image = CType(resources.GetObject("mnuClearAll.Image"), System.Drawing.Image)
        Me.mnuClearAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuClearAll.Name = "mnuClearAll"
        Me.mnuClearAll.Size = New System.Drawing.Size(23, 22)
        '
        'ToolStripSeparatorSelectAll
        '
        Me.ToolStripSeparatorSelectAll.Name = "ToolStripSeparatorSelectAll"
        Me.ToolStripSeparatorSelectAll.Size = New System.Drawing.Size(6, 25)
        '
        'mnuAccept
        '
        Me.mnuAccept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuAccept.Image = CType(resources.GetObject("mnuAccept.Image"), System.Drawing.Image)
        Me.mnuAccept.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuAccept.Name = "mnuAccept"
        Me.mnuAccept.Size = New System.Drawing.Size(23, 22)
        '
        'mnuCancel
        '
        Me.mnuCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuCancel.Image = CType(resources.GetObject("mnuCancel.Image"), System.Drawing.Image)
        Me.mnuCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(23, 22)
        '
        'mnuShowRangePanel
        '
        Me.mnuShowRangePanel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuShowRangePanel.Image = CType(resources.GetObject("mnuShowRangePanel.Image"), System.Drawing.Image)
        Me.mnuShowRangePanel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuShowRangePanel.Name = "mnuShowRangePanel"
        Me.mnuShowRangePanel.Size = New System.Drawing.Size(23, 22)
        Me.mnuShowRangePanel.Text = "ToolStripButton1"
        '
        'cmbLookup
        '
        Me.cmbLookup.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cmbLookup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLookup.FormattingEnabled = True
        Me.cmbLookup.Location = New System.Drawing.Point(376, 27)
        Me.cmbLookup.Name = "cmbLookup"
        Me.cmbLookup.Size = New System.Drawing.Size(163, 21)
        Me.cmbLookup.TabIndex = 4
        '
        'lblSelectLookup
        '
        Me.lblSelectLookup.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSelectLookup.AutoSize = True
        Me.lblSelectLookup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectLookup.Location = New System.Drawing.Point(281, 30)
        Me.lblSelectLookup.Name = "lblSelectLookup"
        Me.lblSelectLookup.Size = New System.Drawing.Size(89, 13)
        Me.lblSelectLookup.TabIndex = 3
        Me.lblSelectLookup.Text = "Select Lookup"
        Me.lblSelectLookup.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(482, 422)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 8
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.Location = New System.Drawing.Point(530, 422)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(42, 42)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkShowMaximumVersion
        '
        Me.chkShowMaximumVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShowMaximumVersion.AutoSize = True
        Me.chkShowMaximumVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkShowMaximumVersion.Location = New System.Drawing.Point(15, 468)
        Me.chkShowMaximumVersion.Name = "chkShowMaximumVersion"
        Me.chkShowMaximumVersion.Size = New System.Drawing.Size(158, 17)
        Me.chkShowMaximumVersion.TabIndex = 11
        Me.chkShowMaximumVersion.Text = "Show Maximum Version"
        Me.chkShowMaximumVersion.UseVisualStyleBackColor = True
        '
        'pnlShowRange
        '
        Me.pnlShowRange.BackColor = System.Drawing.SystemColors.Control
        Me.pnlShowRange.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlShowRange.Controls.Add(Me.lblAddRange)
        Me.pnlShowRange.Controls.Add(Me.btnApplyRange)
        Me.pnlShowRange.Controls.Add(Me.btnCloseRangePanel)
        Me.pnlShowRange.Controls.Add(Me.grdShowRange)
        Me.pnlShowRange.Location = New System.Drawing.Point(223, 262)
        Me.pnlShowRange.Name = "pnlShowRange"
        Me.pnlShowRange.Size = New System.Drawing.Size(282, 219)
        Me.pnlShowRange.TabIndex = 12
        '
        'lblAddRange
        '
        Me.lblAddRange.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblAddRange.AutoSize = True
        Me.lblAddRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAddRange.Location = New System.Drawing.Point(5, 8)
        Me.lblAddRange.Name = "lblAddRange"
        Me.lblAddRange.Size = New System.Drawing.Size(70, 13)
        Me.lblAddRange.TabIndex = 3
        Me.lblAddRange.Text = "Add Range"
        Me.lblAddRange.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnApplyRange
        '
        Me.btnApplyRange.Image = CType(resources.GetObject("btnApplyRange.Image"), System.Drawing.Image)
        Me.btnApplyRange.Location = New System.Drawing.Point(187, 174)
        Me.btnApplyRange.Name = "btnApplyRange"
        Me.btnApplyRange.Size = New System.Drawing.Size(42, 42)
        Me.btnApplyRange.TabIndex = 1
        Me.btnApplyRange.UseVisualStyleBackColor = True
        '
        'btnCloseRangePanel
        '
        Me.btnCloseRangePanel.Image = CType(resources.GetObject("btnCloseRangePanel.Image"), System.Drawing.Image)
        Me.btnCloseRangePanel.Location = New System.Drawing.Point(235, 174)
        Me.btnCloseRangePanel.Name = "btnCloseRangePanel"
        Me.btnCloseRangePanel.Size = New System.Drawing.Size(42, 42)
        Me.btnCloseRangePanel.TabIndex = 2
        Me.btnCloseRangePanel.UseVisualStyleBackColor = True
        '
        'grdShowRange
        '
        Me.grdShowRange.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdShowRange.Location = New System.Drawing.Point(2, 28)
        Me.grdShowRange.Name = "grdShowRange"
        Me.grdShowRange.Size = New System.Drawing.Size(276, 143)
        Me.grdShowRange.TabIndex = 0
        '
        'lblSearchOn
        '
        Me.lblSearchOn.AutoSize = True
        Me.lblSearchOn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchOn.Location = New System.Drawing.Point(284, 34)
        Me.lblSearchOn.Name = "lblSearchOn"
        Me.lblSearchOn.Size = New System.Drawing.Size(0, 13)
        Me.lblSearchOn.TabIndex = 13
        Me.lblSearchOn.Visible = False
        '
        'frmLookup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(576, 514)
        Me.Controls.Add(Me.lblSearchOn)
        Me.Controls.Add(Me.pnlShowRange)
        Me.Controls.Add(Me.chkShowMaximumVersion)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblSelectLookup)
        Me.Controls.Add(Me.cmbLookup)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lblSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.chkSortByName)
        Me.Controls.Add(Me.chkSortByCode)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.grdLookup)
        Me.Name = "frmLookup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmLookup"
        CType(Me.grdLookup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.pnlShowRange.ResumeLayout(False)
        Me.pnlShowRange.PerformLayout()
        CType(Me.grdShowRange, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStripSeparatorArchive As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripBtnFilter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripBtnArchive As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparatorSave As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents grdLookup As System.Windows.Forms.DataGridView
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents ToolStripBtnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripBtnClearFilter As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparatorFilter As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbSaveList As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents chkSortByName As System.Windows.Forms.CheckBox
    Friend WithEvents chkSortByCode As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents cmbLookup As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectLookup As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparatorHelp As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuClearAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparatorSelectAll As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAccept As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripBtnOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkShowMaximumVersion As System.Windows.Forms.CheckBox
    Friend WithEvents tsbOpenList As System.Windows.Forms.ToolStripButton
    Friend WithEvents pnlShowRange As System.Windows.Forms.Panel
    Friend WithEvents btnApplyRange As System.Windows.Forms.Button
    Friend WithEvents btnCloseRangePanel As System.Windows.Forms.Button
    Friend WithEvents grdShowRange As System.Windows.Forms.DataGridView
    Friend WithEvents mnuShowRangePanel As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblAddRange As System.Windows.Forms.Label
    Friend WithEvents lblSearchOn As System.Windows.Forms.Label
End Class
