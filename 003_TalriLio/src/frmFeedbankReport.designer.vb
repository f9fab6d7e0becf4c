Partial Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFeedbankReport))
        Me.grpReportDetails = New System.Windows.Forms.GroupBox
        Me.tabRptDetails = New System.Windows.Forms.TabControl
        Me.oPageComponents = New System.Windows.Forms.TabPage
        Me.grdFeedTypes = New System.Windows.Forms.DataGridView
        Me.grdComponentdetails = New System.Windows.Forms.DataGridView
        Me.oPageDisplay = New System.Windows.Forms.TabPage
        Me.grdRptOutput = New System.Windows.Forms.DataGridView
        Me.oToolStrip = New System.Windows.Forms.ToolStrip
        Me.mnuNew = New System.Windows.Forms.ToolStripButton
        Me.mnuSaveReport = New System.Windows.Forms.ToolStripButton
        Me.mnuClear = New System.Windows.Forms.ToolStripButton
        Me.mnuDelete = New System.Windows.Forms.ToolStripButton
        Me.mnuCancel = New System.Windows.Forms.ToolStripButton
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnPreview = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.grpReportFormat = New System.Windows.Forms.GroupBox
        Me.cboReportFormats = New System.Windows.Forms.ComboBox
        Me.lblSelectRptFormat = New System.Windows.Forms.Label
        Me.chklstFeedbanks = New System.Windows.Forms.CheckedListBox
        Me.lblSelectFeedbanks = New System.Windows.Forms.Label
        Me.grpReportDetails.SuspendLayout()
        Me.tabRptDetails.SuspendLayout()
        Me.oPageComponents.SuspendLayout()
        CType(Me.grdFeedTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdComponentdetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oPageDisplay.SuspendLayout()
        CType(Me.grdRptOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oToolStrip.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.grpReportFormat.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpReportDetails
        '
        Me.grpReportDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.grpReportDetails.Controls.Add(Me.tabRptDetails)
        Me.grpReportDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpReportDetails.Location = New System.Drawing.Point(13, 126)
        Me.grpReportDetails.Name = "grpReportDetails"
        Me.grpReportDetails.Size = New System.Drawing.Size(917, 472)
        Me.grpReportDetails.TabIndex = 2
        Me.grpReportDetails.TabStop = False
        '
        'tabRptDetails
        '
        Me.tabRptDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabRptDetails.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tabRptDetails.Controls.Add(Me.oPageComponents)
        Me.tabRptDetails.Controls.Add(Me.oPageDisplay)
        Me.tabRptDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabRptDetails.Location = New System.Drawing.Point(9, 11)
        Me.tabRptDetails.Name = "tabRptDetails"
        Me.tabRptDetails.SelectedIndex = 0
        Me.tabRptDetails.Size = New System.Drawing.Size(902, 457)
        Me.tabRptDetails.TabIndex = 0
        '
        'oPageComponents
        '
        Me.oPageComponents.Controls.Add(Me.grdFeedTypes)
        Me.oPageComponents.Controls.Add(Me.grdComponentdetails)
        Me.oPageComponents.Location = New System.Drawing.Point(4, 25)
        Me.oPageComponents.Name = "oPageComponents"
        Me.oPageComponents.Padding = New System.Windows.Forms.Padding(3)
        Me.oPageComponents.Size = New System.Drawing.Size(894, 428)
        Me.oPageComponents.TabIndex = 0
        Me.oPageComponents.Text = "Component Details"
        Me.oPageComponents.UseVisualStyleBackColor = True
        '
        'grdFeedTypes
        '
        Me.grdFeedTypes.AllowUserToAddRows = False
        Me.grdFeedTypes.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedTypes.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFeedTypes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdFeedTypes.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.grdFeedTypes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdFeedTypes.DefaultCellStyle = DataGridViewCellStyle3
        Me.grdFeedTypes.Location = New System.Drawing.Point(458, 6)
        Me.grdFeedTypes.Name = "grdFeedTypes"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdFeedTypes.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdFeedTypes.Size = New System.Drawing.Size(430, 421)
        Me.grdFeedTypes.TabIndex = 1
        '
        'grdComponentdetails
        '
        Me.grdComponentdetails.AllowUserToAddRows = False
        Me.grdComponentdetails.AllowUserToDeleteRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.AliceBlue
        Me.grdComponentdetails.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.grdComponentdetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdComponentdetails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdComponentdetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdComponentdetails.DefaultCellStyle = DataGridViewCellStyle11
        Me.grdComponentdetails.Location = New System.Drawing.Point(6, 6)
        Me.grdComponentdetails.Name = "grdComponentdetails"
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdComponentdetails.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.grdComponentdetails.RowHeadersWidth = 21
        Me.grdComponentdetails.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.grdComponentdetails.Size = New System.Drawing.Size(436, 421)
        Me.grdComponentdetails.TabIndex = 0
        '
        'oPageDisplay
        '
        Me.oPageDisplay.Controls.Add(Me.grdRptOutput)
        Me.oPageDisplay.Location = New System.Drawing.Point(4, 25)
        Me.oPageDisplay.Name = "oPageDisplay"
        Me.oPageDisplay.Padding = New System.Windows.Forms.Padding(3)
        Me.oPageDisplay.Size = New System.Drawing.Size(894, 428)
        Me.oPageDisplay.TabIndex = 1
        Me.oPageDisplay.Text = "Display"
        Me.oPageDisplay.UseVisualStyleBackColor = True
        '
        'grdRptOutput
        '
        Me.grdRptOutput.AllowUserToAddRows = False
        Me.grdRptOutput.AllowUserToDeleteRows = False
        Me.grdRptOutput.AllowUserToResizeColumns = False
        Me.grdRptOutput.AllowUserToResizeRows = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.AliceBlue
        Me.grdRptOutput.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.grdRptOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdRptOutput.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle12
        Me.grdRptOutput.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdRptOutput.DefaultCellStyle = DataGridViewCellStyle9
        Me.grdRptOutput.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdRptOutput.Location = New System.Drawing.Point(4, 4)
        Me.grdRptOutput.Name = "grdRptOutput"
        Me.grdRptOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdRptOutput.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.grdRptOutput.RowHeadersVisible = False
        Me.grdRptOutput.RowHeadersWidth = 10
        DataGridViewCellStyle13.BackColor = System.Drawing.Color.White
        Me.grdRptOutput.RowsDefaultCellStyle = DataGridViewCellStyle13
        Me.grdRptOutput.Size = New System.Drawing.Size(884, 413)
        Me.grdRptOutput.TabIndex = 58
        '
        'oToolStrip
        '
        Me.oToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuSaveReport, Me.mnuClear, Me.mnuDelete, Me.mnuCancel})
        Me.oToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.oToolStrip.Name = "oToolStrip"
        Me.oToolStrip.Size = New System.Drawing.Size(939, 25)
        Me.oToolStrip.TabIndex = 0
        Me.oToolStrip.TabStop = True
        Me.oToolStrip.Text = "ToolStrip1"
        '
        'mnuNew
        '
        Me.mnuNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuNew.Image = CType(resources.GetObject("mnuNew.Image"), System.Drawing.Image)
        Me.mnuNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuNew.Name = "mnuNew"
        Me.mnuNew.Size = New System.Drawing.Size(23, 22)
        Me.mnuNew.Text = "New Mill"
        '
        'mnuSaveReport
        '
        Me.mnuSaveReport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuSaveReport.Image = CType(resources.GetObject("mnuSaveReport.Image"), System.Drawing.Image)
        Me.mnuSaveReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuSaveReport.Name = "mnuSaveReport"
        Me.mnuSaveReport.Size = New System.Drawing.Size(23, 22)
        Me.mnuSaveReport.Text = "ToolStripButton1"
        '
        'mnuClear
        '
        Me.mnuClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuClear.Image = CType(resources.GetObject("mnuClear.Image"), System.Drawing.Image)
        Me.mnuClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuClear.Name = "mnuClear"
        Me.mnuClear.Size = New System.Drawing.Size(23, 22)
        Me.mnuClear.Text = "ToolStripButton2"
        '
        'mnuDelete
        '
        Me.mnuDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDelete.Image = CType(resources.GetObject("mnuDelete.Image"), System.Drawing.Image)
        Me.mnuDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(23, 22)
        Me.mnuDelete.ToolTipText = "Delete Mill(s)"
        '
        'mnuCancel
        '
        Me.mnuCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuCancel.Image = CType(resources.GetObject("mnuCancel.Image"), System.Drawing.Image)
        Me.mnuCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(23, 22)
        Me.mnuCancel.Text = "ToolStripButton1"
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 647)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(939, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 6
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(111, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(882, 600)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(46, 42)
        Me.btnClose.TabIndex = 5
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnPreview
        '
        Me.btnPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPreview.CausesValidation = False
        Me.btnPreview.Image = CType(resources.GetObject("btnPreview.Image"), System.Drawing.Image)
        Me.btnPreview.Location = New System.Drawing.Point(778, 600)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(46, 42)
        Me.btnPreview.TabIndex = 3
        Me.btnPreview.UseVisualStyleBackColor = True
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.CausesValidation = False
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Location = New System.Drawing.Point(830, 600)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(46, 42)
        Me.btnPrint.TabIndex = 4
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'grpReportFormat
        '
        Me.grpReportFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpReportFormat.Controls.Add(Me.cboReportFormats)
        Me.grpReportFormat.Controls.Add(Me.lblSelectRptFormat)
        Me.grpReportFormat.Controls.Add(Me.chklstFeedbanks)
        Me.grpReportFormat.Controls.Add(Me.lblSelectFeedbanks)
        Me.grpReportFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpReportFormat.Location = New System.Drawing.Point(13, 28)
        Me.grpReportFormat.Name = "grpReportFormat"
        Me.grpReportFormat.Size = New System.Drawing.Size(915, 99)
        Me.grpReportFormat.TabIndex = 1
        Me.grpReportFormat.TabStop = False
        Me.grpReportFormat.Text = "Report Format"
        '
        'cboReportFormats
        '
        Me.cboReportFormats.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReportFormats.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboReportFormats.FormattingEnabled = True
        Me.cboReportFormats.Location = New System.Drawing.Point(189, 15)
        Me.cboReportFormats.Name = "cboReportFormats"
        Me.cboReportFormats.Size = New System.Drawing.Size(200, 21)
        Me.cboReportFormats.TabIndex = 1
        '
        'lblSelectRptFormat
        '
        Me.lblSelectRptFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectRptFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectRptFormat.ForeColor = System.Drawing.Color.Black
        Me.lblSelectRptFormat.Location = New System.Drawing.Point(10, 15)
        Me.lblSelectRptFormat.Name = "lblSelectRptFormat"
        Me.lblSelectRptFormat.Size = New System.Drawing.Size(158, 28)
        Me.lblSelectRptFormat.TabIndex = 0
        Me.lblSelectRptFormat.Text = "Select Saved Report"
        '
        'chklstFeedbanks
        '
        Me.chklstFeedbanks.CheckOnClick = True
        Me.chklstFeedbanks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklstFeedbanks.FormattingEnabled = True
        Me.chklstFeedbanks.Location = New System.Drawing.Point(648, 15)
        Me.chklstFeedbanks.MultiColumn = True
        Me.chklstFeedbanks.Name = "chklstFeedbanks"
        Me.chklstFeedbanks.Size = New System.Drawing.Size(259, 79)
        Me.chklstFeedbanks.TabIndex = 3
        '
        'lblSelectFeedbanks
        '
        Me.lblSelectFeedbanks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFeedbanks.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFeedbanks.Location = New System.Drawing.Point(443, 15)
        Me.lblSelectFeedbanks.Name = "lblSelectFeedbanks"
        Me.lblSelectFeedbanks.Size = New System.Drawing.Size(179, 27)
        Me.lblSelectFeedbanks.TabIndex = 2
        Me.lblSelectFeedbanks.Text = "Select Feedbanks"
        Me.lblSelectFeedbanks.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'frmFeedbankReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(939, 667)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnPreview)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.oToolStrip)
        Me.Controls.Add(Me.grpReportFormat)
        Me.Controls.Add(Me.grpReportDetails)
        Me.KeyPreview = True
        Me.Name = "frmFeedbankReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Feedbank Report"
        Me.grpReportDetails.ResumeLayout(False)
        Me.tabRptDetails.ResumeLayout(False)
        Me.oPageComponents.ResumeLayout(False)
        CType(Me.grdFeedTypes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdComponentdetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oPageDisplay.ResumeLayout(False)
        CType(Me.grdRptOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oToolStrip.ResumeLayout(False)
        Me.oToolStrip.PerformLayout()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.grpReportFormat.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpReportDetails As System.Windows.Forms.GroupBox
    Friend WithEvents grdComponentdetails As System.Windows.Forms.DataGridView
    Friend WithEvents grdFeedTypes As System.Windows.Forms.DataGridView
    Friend WithEvents oToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPreview As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents grpReportFormat As System.Windows.Forms.GroupBox
    Friend WithEvents chklstFeedbanks As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblSelectFeedbanks As System.Windows.Forms.Label
    Friend WithEvents lblSelectRptFormat As System.Windows.Forms.Label
    Friend WithEvents cboReportFormats As System.Windows.Forms.ComboBox
    Friend WithEvents tabRptDetails As System.Windows.Forms.TabControl
    Friend WithEvents oPageComponents As System.Windows.Forms.TabPage
    Friend WithEvents oPageDisplay As System.Windows.Forms.TabPage
    Friend WithEvents grdRptOutput As System.Windows.Forms.DataGridView
    Friend WithEvents mnuSaveReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel

End Class
