Partial Class frmImportAnalysis
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportAnalysis))
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpImportedFeedDetails = New System.Windows.Forms.GroupBox()
        Me.grpSearchInGrid = New System.Windows.Forms.GroupBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.lblSearchFor = New System.Windows.Forms.Label()
        Me.btnSearchInGrid = New System.Windows.Forms.Button()
        Me.txtSearchForInGrid = New System.Windows.Forms.TextBox()
        Me.lblMasterFeeds = New System.Windows.Forms.Label()
        Me.cboMasterFeeds = New System.Windows.Forms.ComboBox()
        Me.lblImportedFeeds = New System.Windows.Forms.Label()
        Me.cboImportedFeed = New System.Windows.Forms.ComboBox()
        Me.grdFeedsImported = New System.Windows.Forms.DataGridView()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuPrint = New System.Windows.Forms.ToolStripButton()
        Me.mnuLoadAnalysis = New System.Windows.Forms.ToolStripButton()
        Me.mnuCancel = New System.Windows.Forms.ToolStripButton()
        Me.btnViewLog = New System.Windows.Forms.Button()
        Me.grpLabSampleDetails = New System.Windows.Forms.GroupBox()
        Me.txtLab = New System.Windows.Forms.TextBox()
        Me.lblLab = New System.Windows.Forms.Label()
        Me.lblLabSampleID = New System.Windows.Forms.Label()
        Me.txtLabSampleID = New System.Windows.Forms.TextBox()
        Me.lblSubmissionDate = New System.Windows.Forms.Label()
        Me.txtSubmissionDate = New System.Windows.Forms.TextBox()
        Me.grpImportedFeedDetails.SuspendLayout()
        Me.grpSearchInGrid.SuspendLayout()
        CType(Me.grdFeedsImported, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oStatusStrip.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.grpLabSampleDetails.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpImportedFeedDetails
        '
        Me.grpImportedFeedDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImportedFeedDetails.Controls.Add(Me.grpLabSampleDetails)
        Me.grpImportedFeedDetails.Controls.Add(Me.grpSearchInGrid)
        Me.grpImportedFeedDetails.Controls.Add(Me.lblMasterFeeds)
        Me.grpImportedFeedDetails.Controls.Add(Me.cboMasterFeeds)
        Me.grpImportedFeedDetails.Controls.Add(Me.lblImportedFeeds)
        Me.grpImportedFeedDetails.Controls.Add(Me.cboImportedFeed)
        Me.grpImportedFeedDetails.Controls.Add(Me.grdFeedsImported)
        Me.grpImportedFeedDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.grpImportedFeedDetails.Location = New System.Drawing.Point(12, 31)
        Me.grpImportedFeedDetails.Name = "grpImportedFeedDetails"
        Me.grpImportedFeedDetails.Size = New System.Drawing.Size(917, 589)
        Me.grpImportedFeedDetails.TabIndex = 0
        Me.grpImportedFeedDetails.TabStop = False
        Me.grpImportedFeedDetails.Text = "Import Feed Analysis"
        '
        'grpSearchInGrid
        '
        Me.grpSearchInGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSearchInGrid.Controls.Add(Me.btnNext)
        Me.grpSearchInGrid.Controls.Add(Me.lblSearchFor)
        Me.grpSearchInGrid.Controls.Add(Me.btnSearchInGrid)
        Me.grpSearchInGrid.Controls.Add(Me.txtSearchForInGrid)
        Me.grpSearchInGrid.Location = New System.Drawing.Point(9, 120)
        Me.grpSearchInGrid.Name = "grpSearchInGrid"
        Me.grpSearchInGrid.Size = New System.Drawing.Size(907, 48)
        Me.grpSearchInGrid.TabIndex = 4
        Me.grpSearchInGrid.TabStop = False
        Me.grpSearchInGrid.Text = "Search In Grid"
        '
        'btnNext
        '
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(397, 19)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(34, 23)
        Me.btnNext.TabIndex = 3
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'lblSearchFor
        '
        Me.lblSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblSearchFor.ForeColor = System.Drawing.Color.Black
        Me.lblSearchFor.Location = New System.Drawing.Point(8, 24)
        Me.lblSearchFor.Name = "lblSearchFor"
        Me.lblSearchFor.Size = New System.Drawing.Size(80, 14)
        Me.lblSearchFor.TabIndex = 0
        Me.lblSearchFor.Text = "Search For "
        '
        'btnSearchInGrid
        '
        Me.btnSearchInGrid.CausesValidation = False
        Me.btnSearchInGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.btnSearchInGrid.Image = CType(resources.GetObject("btnSearchInGrid.Image"), System.Drawing.Image)
        Me.btnSearchInGrid.Location = New System.Drawing.Point(352, 19)
        Me.btnSearchInGrid.Name = "btnSearchInGrid"
        Me.btnSearchInGrid.Size = New System.Drawing.Size(39, 25)
        Me.btnSearchInGrid.TabIndex = 2
        Me.btnSearchInGrid.UseVisualStyleBackColor = True
        '
        'txtSearchForInGrid
        '
        Me.txtSearchForInGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.txtSearchForInGrid.Location = New System.Drawing.Point(91, 22)
        Me.txtSearchForInGrid.Name = "txtSearchForInGrid"
        Me.txtSearchForInGrid.Size = New System.Drawing.Size(255, 20)
        Me.txtSearchForInGrid.TabIndex = 1
        '
        'lblMasterFeeds
        '
        Me.lblMasterFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMasterFeeds.ForeColor = System.Drawing.Color.Black
        Me.lblMasterFeeds.Location = New System.Drawing.Point(308, 18)
        Me.lblMasterFeeds.Name = "lblMasterFeeds"
        Me.lblMasterFeeds.Size = New System.Drawing.Size(180, 17)
        Me.lblMasterFeeds.TabIndex = 1
        Me.lblMasterFeeds.Text = "Master Feedbank Feed"
        '
        'cboMasterFeeds
        '
        Me.cboMasterFeeds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMasterFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboMasterFeeds.FormattingEnabled = True
        Me.cboMasterFeeds.Location = New System.Drawing.Point(311, 36)
        Me.cboMasterFeeds.Name = "cboMasterFeeds"
        Me.cboMasterFeeds.Size = New System.Drawing.Size(600, 21)
        Me.cboMasterFeeds.TabIndex = 3
        '
        'lblImportedFeeds
        '
        Me.lblImportedFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblImportedFeeds.ForeColor = System.Drawing.Color.Black
        Me.lblImportedFeeds.Location = New System.Drawing.Point(6, 18)
        Me.lblImportedFeeds.Name = "lblImportedFeeds"
        Me.lblImportedFeeds.Size = New System.Drawing.Size(180, 18)
        Me.lblImportedFeeds.TabIndex = 0
        Me.lblImportedFeeds.Text = "Lab Feed Analysis"
        '
        'cboImportedFeed
        '
        Me.cboImportedFeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboImportedFeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cboImportedFeed.FormattingEnabled = True
        Me.cboImportedFeed.Location = New System.Drawing.Point(6, 36)
        Me.cboImportedFeed.Name = "cboImportedFeed"
        Me.cboImportedFeed.Size = New System.Drawing.Size(287, 21)
        Me.cboImportedFeed.TabIndex = 2
        '
        'grdFeedsImported
        '
        Me.grdFeedsImported.AllowUserToAddRows = False
        Me.grdFeedsImported.AllowUserToDeleteRows = False
        Me.grdFeedsImported.AllowUserToResizeColumns = False
        Me.grdFeedsImported.AllowUserToResizeRows = False
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedsImported.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle7
        Me.grdFeedsImported.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdFeedsImported.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdFeedsImported.DefaultCellStyle = DataGridViewCellStyle8
        Me.grdFeedsImported.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedsImported.Location = New System.Drawing.Point(10, 178)
        Me.grdFeedsImported.Name = "grdFeedsImported"
        Me.grdFeedsImported.RowHeadersVisible = False
        Me.grdFeedsImported.RowHeadersWidth = 10
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.White
        Me.grdFeedsImported.RowsDefaultCellStyle = DataGridViewCellStyle9
        Me.grdFeedsImported.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedsImported.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdFeedsImported.Size = New System.Drawing.Size(901, 405)
        Me.grdFeedsImported.TabIndex = 5
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 668)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(935, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 3
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(111, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(840, 623)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 1
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(886, 623)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 2
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrint, Me.mnuLoadAnalysis, Me.mnuCancel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(935, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'mnuPrint
        '
        Me.mnuPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuPrint.Image = CType(resources.GetObject("mnuPrint.Image"), System.Drawing.Image)
        Me.mnuPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(23, 22)
        Me.mnuPrint.Text = "ToolStripButton1"
        '
        'mnuLoadAnalysis
        '
        Me.mnuLoadAnalysis.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuLoadAnalysis.Image = CType(resources.GetObject("mnuLoadAnalysis.Image"), System.Drawing.Image)
        Me.mnuLoadAnalysis.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuLoadAnalysis.Name = "mnuLoadAnalysis"
        Me.mnuLoadAnalysis.Size = New System.Drawing.Size(23, 22)
        Me.mnuLoadAnalysis.Text = "ToolStripButton1"
        '
        'mnuCancel
        '
        Me.mnuCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuCancel.Image = CType(resources.GetObject("mnuCancel.Image"), System.Drawing.Image)
        Me.mnuCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(23, 22)
        Me.mnuCancel.Text = "ToolStripButton2"
        '
        'btnViewLog
        '
        Me.btnViewLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLog.CausesValidation = False
        Me.btnViewLog.Enabled = False
        Me.btnViewLog.Image = CType(resources.GetObject("btnViewLog.Image"), System.Drawing.Image)
        Me.btnViewLog.Location = New System.Drawing.Point(792, 623)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(42, 42)
        Me.btnViewLog.TabIndex = 15
        Me.btnViewLog.UseVisualStyleBackColor = True
        Me.btnViewLog.Visible = False
        '
        'grpLabSampleDetails
        '
        Me.grpLabSampleDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpLabSampleDetails.Controls.Add(Me.lblSubmissionDate)
        Me.grpLabSampleDetails.Controls.Add(Me.txtSubmissionDate)
        Me.grpLabSampleDetails.Controls.Add(Me.lblLabSampleID)
        Me.grpLabSampleDetails.Controls.Add(Me.txtLabSampleID)
        Me.grpLabSampleDetails.Controls.Add(Me.lblLab)
        Me.grpLabSampleDetails.Controls.Add(Me.txtLab)
        Me.grpLabSampleDetails.Location = New System.Drawing.Point(10, 63)
        Me.grpLabSampleDetails.Name = "grpLabSampleDetails"
        Me.grpLabSampleDetails.Size = New System.Drawing.Size(907, 51)
        Me.grpLabSampleDetails.TabIndex = 6
        Me.grpLabSampleDetails.TabStop = False
        Me.grpLabSampleDetails.Text = "Lab Sample Details"
        '
        'txtLab
        '
        Me.txtLab.Location = New System.Drawing.Point(51, 19)
        Me.txtLab.Name = "txtLab"
        Me.txtLab.ReadOnly = True
        Me.txtLab.Size = New System.Drawing.Size(100, 20)
        Me.txtLab.TabIndex = 0
        '
        'lblLab
        '
        Me.lblLab.AutoSize = True
        Me.lblLab.Location = New System.Drawing.Point(7, 22)
        Me.lblLab.Name = "lblLab"
        Me.lblLab.Size = New System.Drawing.Size(28, 13)
        Me.lblLab.TabIndex = 1
        Me.lblLab.Text = "Lab"
        '
        'lblLabSampleID
        '
        Me.lblLabSampleID.AutoSize = True
        Me.lblLabSampleID.Location = New System.Drawing.Point(193, 22)
        Me.lblLabSampleID.Name = "lblLabSampleID"
        Me.lblLabSampleID.Size = New System.Drawing.Size(90, 13)
        Me.lblLabSampleID.TabIndex = 3
        Me.lblLabSampleID.Text = "Lab Sample ID"
        '
        'txtLabSampleID
        '
        Me.txtLabSampleID.Location = New System.Drawing.Point(301, 15)
        Me.txtLabSampleID.Name = "txtLabSampleID"
        Me.txtLabSampleID.ReadOnly = True
        Me.txtLabSampleID.Size = New System.Drawing.Size(100, 20)
        Me.txtLabSampleID.TabIndex = 2
        '
        'lblSubmissionDate
        '
        Me.lblSubmissionDate.AutoSize = True
        Me.lblSubmissionDate.Location = New System.Drawing.Point(461, 22)
        Me.lblSubmissionDate.Name = "lblSubmissionDate"
        Me.lblSubmissionDate.Size = New System.Drawing.Size(101, 13)
        Me.lblSubmissionDate.TabIndex = 5
        Me.lblSubmissionDate.Text = "Submission Date"
        '
        'txtSubmissionDate
        '
        Me.txtSubmissionDate.Location = New System.Drawing.Point(581, 19)
        Me.txtSubmissionDate.Name = "txtSubmissionDate"
        Me.txtSubmissionDate.ReadOnly = True
        Me.txtSubmissionDate.Size = New System.Drawing.Size(100, 20)
        Me.txtSubmissionDate.TabIndex = 4
        '
        'frmImportAnalysis
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(935, 688)
        Me.Controls.Add(Me.btnViewLog)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpImportedFeedDetails)
        Me.Name = "frmImportAnalysis"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Feed Analysis"
        Me.grpImportedFeedDetails.ResumeLayout(False)
        Me.grpSearchInGrid.ResumeLayout(False)
        Me.grpSearchInGrid.PerformLayout()
        CType(Me.grdFeedsImported, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.grpLabSampleDetails.ResumeLayout(False)
        Me.grpLabSampleDetails.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpImportedFeedDetails As System.Windows.Forms.GroupBox
    Friend WithEvents grdFeedsImported As System.Windows.Forms.DataGridView
    Friend WithEvents lblImportedFeeds As System.Windows.Forms.Label
    Friend WithEvents cboImportedFeed As System.Windows.Forms.ComboBox
    Friend WithEvents lblMasterFeeds As System.Windows.Forms.Label
    Friend WithEvents cboMasterFeeds As System.Windows.Forms.ComboBox
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripButton
End Class
