Partial Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMasterFeedbank))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.grpMasterFeeds = New System.Windows.Forms.GroupBox
        Me.btnUpdateDates = New System.Windows.Forms.Button
        Me.btnUnSelectAll_FeedLocked = New System.Windows.Forms.Button
        Me.btnSelectAll_FeedLocked = New System.Windows.Forms.Button
        Me.grpSearch = New System.Windows.Forms.GroupBox
        Me.cmbSearchIn = New System.Windows.Forms.ComboBox
        Me.lblSearchIn = New System.Windows.Forms.Label
        Me.lblSearchFor = New System.Windows.Forms.Label
        Me.txtSearchFor = New System.Windows.Forms.TextBox
        Me.grpFeedDetails = New System.Windows.Forms.GroupBox
        Me.grpSearchInGrid = New System.Windows.Forms.GroupBox
        Me.btnNext = New System.Windows.Forms.Button
        Me.lblSearchInGrid = New System.Windows.Forms.Label
        Me.lblSearchForGrid = New System.Windows.Forms.Label
        Me.cmbSearchInForGrid = New System.Windows.Forms.ComboBox
        Me.btnSearchInGrid = New System.Windows.Forms.Button
        Me.txtSearchForInGrid = New System.Windows.Forms.TextBox
        Me.tabFeeds = New System.Windows.Forms.TabControl
        Me.grdMasterFeeds = New System.Windows.Forms.DataGridView
        Me.btnPaste = New System.Windows.Forms.Button
        Me.btnCopy = New System.Windows.Forms.Button
        Me.btnDelete = New System.Windows.Forms.Button
        Me.btnSaveList = New System.Windows.Forms.Button
        Me.btnSearch = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.chklistFeedtype = New System.Windows.Forms.CheckedListBox
        Me.chklistMill = New System.Windows.Forms.CheckedListBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSelectAll = New System.Windows.Forms.Button
        Me.btnUnSelectall = New System.Windows.Forms.Button
        Me.lblFeedType = New System.Windows.Forms.Label
        Me.lblMill = New System.Windows.Forms.Label
        Me.oGridContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblStatusUnit = New System.Windows.Forms.ToolStripStatusLabel
        Me.oImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.grpMasterFeeds.SuspendLayout()
        Me.grpSearch.SuspendLayout()
        Me.grpFeedDetails.SuspendLayout()
        Me.grpSearchInGrid.SuspendLayout()
        CType(Me.grdMasterFeeds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oGridContextMenu.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpMasterFeeds
        '
        Me.grpMasterFeeds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpMasterFeeds.Controls.Add(Me.btnUpdateDates)
        Me.grpMasterFeeds.Controls.Add(Me.btnUnSelectAll_FeedLocked)
        Me.grpMasterFeeds.Controls.Add(Me.btnSelectAll_FeedLocked)
        Me.grpMasterFeeds.Controls.Add(Me.grpSearch)
        Me.grpMasterFeeds.Controls.Add(Me.grpFeedDetails)
        Me.grpMasterFeeds.Controls.Add(Me.btnPaste)
        Me.grpMasterFeeds.Controls.Add(Me.btnCopy)
        Me.grpMasterFeeds.Controls.Add(Me.btnDelete)
        Me.grpMasterFeeds.Controls.Add(Me.btnSaveList)
        Me.grpMasterFeeds.Controls.Add(Me.btnSearch)
        Me.grpMasterFeeds.Controls.Add(Me.btnSave)
        Me.grpMasterFeeds.Controls.Add(Me.chklistFeedtype)
        Me.grpMasterFeeds.Controls.Add(Me.chklistMill)
        Me.grpMasterFeeds.Controls.Add(Me.btnClose)
        Me.grpMasterFeeds.Controls.Add(Me.btnSelectAll)
        Me.grpMasterFeeds.Controls.Add(Me.btnUnSelectall)
        Me.grpMasterFeeds.Controls.Add(Me.lblFeedType)
        Me.grpMasterFeeds.Controls.Add(Me.lblMill)
        Me.grpMasterFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMasterFeeds.Location = New System.Drawing.Point(12, 12)
        Me.grpMasterFeeds.Name = "grpMasterFeeds"
        Me.grpMasterFeeds.Size = New System.Drawing.Size(935, 642)
        Me.grpMasterFeeds.TabIndex = 0
        Me.grpMasterFeeds.TabStop = False
        Me.grpMasterFeeds.Text = "Company Master Feedbank"
        '
        'btnUpdateDates
        '
        Me.btnUpdateDates.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUpdateDates.CausesValidation = False
        Me.btnUpdateDates.Image = CType(resources.GetObject("btnUpdateDates.Image"), System.Drawing.Image)
        Me.btnUpdateDates.Location = New System.Drawing.Point(344, 594)
        Me.btnUpdateDates.Name = "btnUpdateDates"
        Me.btnUpdateDates.Size = New System.Drawing.Size(42, 42)
        Me.btnUpdateDates.TabIndex = 17
        Me.btnUpdateDates.UseVisualStyleBackColor = True
        Me.btnUpdateDates.Visible = False
        '
        'btnUnSelectAll_FeedLocked
        '
        Me.btnUnSelectAll_FeedLocked.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnSelectAll_FeedLocked.CausesValidation = False
        Me.btnUnSelectAll_FeedLocked.Image = CType(resources.GetObject("btnUnSelectAll_FeedLocked.Image"), System.Drawing.Image)
        Me.btnUnSelectAll_FeedLocked.Location = New System.Drawing.Point(344, 594)
        Me.btnUnSelectAll_FeedLocked.Name = "btnUnSelectAll_FeedLocked"
        Me.btnUnSelectAll_FeedLocked.Size = New System.Drawing.Size(42, 42)
        Me.btnUnSelectAll_FeedLocked.TabIndex = 16
        Me.btnUnSelectAll_FeedLocked.UseVisualStyleBackColor = True
        Me.btnUnSelectAll_FeedLocked.Visible = False
        '
        'btnSelectAll_FeedLocked
        '
        Me.btnSelectAll_FeedLocked.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll_FeedLocked.CausesValidation = False
        Me.btnSelectAll_FeedLocked.Image = CType(resources.GetObject("btnSelectAll_FeedLocked.Image"), System.Drawing.Image)
        Me.btnSelectAll_FeedLocked.Location = New System.Drawing.Point(296, 594)
        Me.btnSelectAll_FeedLocked.Name = "btnSelectAll_FeedLocked"
        Me.btnSelectAll_FeedLocked.Size = New System.Drawing.Size(42, 42)
        Me.btnSelectAll_FeedLocked.TabIndex = 15
        Me.btnSelectAll_FeedLocked.UseVisualStyleBackColor = True
        '
        'grpSearch
        '
        Me.grpSearch.Controls.Add(Me.cmbSearchIn)
        Me.grpSearch.Controls.Add(Me.lblSearchIn)
        Me.grpSearch.Controls.Add(Me.lblSearchFor)
        Me.grpSearch.Controls.Add(Me.txtSearchFor)
        Me.grpSearch.Location = New System.Drawing.Point(540, 19)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(377, 57)
        Me.grpSearch.TabIndex = 4
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Filter Criteria"
        '
        'cmbSearchIn
        '
        Me.cmbSearchIn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbSearchIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchIn.FormattingEnabled = True
        Me.cmbSearchIn.Items.AddRange(New Object() {"FeedName", "Source ID", ""})
        Me.cmbSearchIn.Location = New System.Drawing.Point(6, 26)
        Me.cmbSearchIn.Name = "cmbSearchIn"
        Me.cmbSearchIn.Size = New System.Drawing.Size(138, 21)
        Me.cmbSearchIn.TabIndex = 1
        '
        'lblSearchIn
        '
        Me.lblSearchIn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearchIn.Location = New System.Drawing.Point(6, 13)
        Me.lblSearchIn.Name = "lblSearchIn"
        Me.lblSearchIn.Size = New System.Drawing.Size(84, 13)
        Me.lblSearchIn.TabIndex = 0
        Me.lblSearchIn.Text = "Filter In"
        '
        'lblSearchFor
        '
        Me.lblSearchFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchFor.ForeColor = System.Drawing.Color.Black
        Me.lblSearchFor.Location = New System.Drawing.Point(159, 13)
        Me.lblSearchFor.Name = "lblSearchFor"
        Me.lblSearchFor.Size = New System.Drawing.Size(96, 14)
        Me.lblSearchFor.TabIndex = 2
        Me.lblSearchFor.Text = "Filter For"
        '
        'txtSearchFor
        '
        Me.txtSearchFor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchFor.Location = New System.Drawing.Point(162, 28)
        Me.txtSearchFor.Name = "txtSearchFor"
        Me.txtSearchFor.Size = New System.Drawing.Size(185, 20)
        Me.txtSearchFor.TabIndex = 3
        '
        'grpFeedDetails
        '
        Me.grpFeedDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFeedDetails.Controls.Add(Me.grpSearchInGrid)
        Me.grpFeedDetails.Controls.Add(Me.tabFeeds)
        Me.grpFeedDetails.Controls.Add(Me.grdMasterFeeds)
        Me.grpFeedDetails.Location = New System.Drawing.Point(11, 120)
        Me.grpFeedDetails.Name = "grpFeedDetails"
        Me.grpFeedDetails.Size = New System.Drawing.Size(915, 468)
        Me.grpFeedDetails.TabIndex = 6
        Me.grpFeedDetails.TabStop = False
        Me.grpFeedDetails.Text = "Feed Details"
        '
        'grpSearchInGrid
        '
        Me.grpSearchInGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSearchInGrid.Controls.Add(Me.btnNext)
        Me.grpSearchInGrid.Controls.Add(Me.lblSearchInGrid)
        Me.grpSearchInGrid.Controls.Add(Me.lblSearchForGrid)
        Me.grpSearchInGrid.Controls.Add(Me.cmbSearchInForGrid)
        Me.grpSearchInGrid.Controls.Add(Me.btnSearchInGrid)
        Me.grpSearchInGrid.Controls.Add(Me.txtSearchForInGrid)
        Me.grpSearchInGrid.Location = New System.Drawing.Point(10, 23)
        Me.grpSearchInGrid.Name = "grpSearchInGrid"
        Me.grpSearchInGrid.Size = New System.Drawing.Size(896, 44)
        Me.grpSearchInGrid.TabIndex = 0
        Me.grpSearchInGrid.TabStop = False
        Me.grpSearchInGrid.Text = "Search In Grid"
        '
        'btnNext
        '
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(410, 15)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(34, 23)
        Me.btnNext.TabIndex = 5
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'lblSearchInGrid
        '
        Me.lblSearchInGrid.AutoSize = True
        Me.lblSearchInGrid.Location = New System.Drawing.Point(612, 23)
        Me.lblSearchInGrid.Name = "lblSearchInGrid"
        Me.lblSearchInGrid.Size = New System.Drawing.Size(62, 13)
        Me.lblSearchInGrid.TabIndex = 0
        Me.lblSearchInGrid.Text = "Search In"
        Me.lblSearchInGrid.Visible = False
        '
        'lblSearchForGrid
        '
        Me.lblSearchForGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchForGrid.ForeColor = System.Drawing.Color.Black
        Me.lblSearchForGrid.Location = New System.Drawing.Point(6, 20)
        Me.lblSearchForGrid.Name = "lblSearchForGrid"
        Me.lblSearchForGrid.Size = New System.Drawing.Size(80, 14)
        Me.lblSearchForGrid.TabIndex = 2
        Me.lblSearchForGrid.Text = "Search For "
        '
        'cmbSearchInForGrid
        '
        Me.cmbSearchInForGrid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchInForGrid.FormattingEnabled = True
        Me.cmbSearchInForGrid.Items.AddRange(New Object() {"FeedName", "Source ID"})
        Me.cmbSearchInForGrid.Location = New System.Drawing.Point(692, 20)
        Me.cmbSearchInForGrid.Name = "cmbSearchInForGrid"
        Me.cmbSearchInForGrid.Size = New System.Drawing.Size(153, 21)
        Me.cmbSearchInForGrid.TabIndex = 1
        Me.cmbSearchInForGrid.TabStop = False
        Me.cmbSearchInForGrid.Visible = False
        '
        'btnSearchInGrid
        '
        Me.btnSearchInGrid.CausesValidation = False
        Me.btnSearchInGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearchInGrid.Image = CType(resources.GetObject("btnSearchInGrid.Image"), System.Drawing.Image)
        Me.btnSearchInGrid.Location = New System.Drawing.Point(365, 15)
        Me.btnSearchInGrid.Name = "btnSearchInGrid"
        Me.btnSearchInGrid.Size = New System.Drawing.Size(39, 25)
        Me.btnSearchInGrid.TabIndex = 4
        Me.btnSearchInGrid.UseVisualStyleBackColor = True
        '
        'txtSearchForInGrid
        '
        Me.txtSearchForInGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchForInGrid.Location = New System.Drawing.Point(104, 18)
        Me.txtSearchForInGrid.Name = "txtSearchForInGrid"
        Me.txtSearchForInGrid.Size = New System.Drawing.Size(255, 20)
        Me.txtSearchForInGrid.TabIndex = 3
        '
        'tabFeeds
        '
        Me.tabFeeds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFeeds.Location = New System.Drawing.Point(10, 73)
        Me.tabFeeds.Name = "tabFeeds"
        Me.tabFeeds.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tabFeeds.SelectedIndex = 0
        Me.tabFeeds.Size = New System.Drawing.Size(903, 23)
        Me.tabFeeds.TabIndex = 1
        '
        'grdMasterFeeds
        '
        Me.grdMasterFeeds.AllowUserToAddRows = False
        Me.grdMasterFeeds.AllowUserToDeleteRows = False
        Me.grdMasterFeeds.AllowUserToResizeColumns = False
        Me.grdMasterFeeds.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdMasterFeeds.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdMasterFeeds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMasterFeeds.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMasterFeeds.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdMasterFeeds.Location = New System.Drawing.Point(10, 102)
        Me.grdMasterFeeds.MultiSelect = False
        Me.grdMasterFeeds.Name = "grdMasterFeeds"
        Me.grdMasterFeeds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grdMasterFeeds.RowHeadersWidth = 35
        Me.grdMasterFeeds.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMasterFeeds.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.grdMasterFeeds.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMasterFeeds.Size = New System.Drawing.Size(901, 360)
        Me.grdMasterFeeds.TabIndex = 2
        '
        'btnPaste
        '
        Me.btnPaste.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPaste.CausesValidation = False
        Me.btnPaste.Image = CType(resources.GetObject("btnPaste.Image"), System.Drawing.Image)
        Me.btnPaste.Location = New System.Drawing.Point(248, 594)
        Me.btnPaste.Name = "btnPaste"
        Me.btnPaste.Size = New System.Drawing.Size(42, 42)
        Me.btnPaste.TabIndex = 12
        Me.btnPaste.UseVisualStyleBackColor = True
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.CausesValidation = False
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.Location = New System.Drawing.Point(200, 594)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(42, 42)
        Me.btnCopy.TabIndex = 11
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.CausesValidation = False
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.Location = New System.Drawing.Point(152, 594)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(42, 42)
        Me.btnDelete.TabIndex = 10
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnSaveList
        '
        Me.btnSaveList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSaveList.CausesValidation = False
        Me.btnSaveList.Image = CType(resources.GetObject("btnSaveList.Image"), System.Drawing.Image)
        Me.btnSaveList.Location = New System.Drawing.Point(104, 594)
        Me.btnSaveList.Name = "btnSaveList"
        Me.btnSaveList.Size = New System.Drawing.Size(42, 42)
        Me.btnSaveList.TabIndex = 9
        Me.btnSaveList.UseVisualStyleBackColor = True
        '
        'btnSearch
        '
        Me.btnSearch.CausesValidation = False
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(540, 82)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(144, 30)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "Show Data"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.CausesValidation = False
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(836, 594)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(42, 42)
        Me.btnSave.TabIndex = 13
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'chklistFeedtype
        '
        Me.chklistFeedtype.CheckOnClick = True
        Me.chklistFeedtype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklistFeedtype.FormattingEnabled = True
        Me.chklistFeedtype.Location = New System.Drawing.Point(276, 35)
        Me.chklistFeedtype.MultiColumn = True
        Me.chklistFeedtype.Name = "chklistFeedtype"
        Me.chklistFeedtype.Size = New System.Drawing.Size(245, 79)
        Me.chklistFeedtype.TabIndex = 3
        '
        'chklistMill
        '
        Me.chklistMill.CheckOnClick = True
        Me.chklistMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklistMill.FormattingEnabled = True
        Me.chklistMill.Items.AddRange(New Object() {"Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.chklistMill.Location = New System.Drawing.Point(11, 35)
        Me.chklistMill.MultiColumn = True
        Me.chklistMill.Name = "chklistMill"
        Me.chklistMill.Size = New System.Drawing.Size(245, 79)
        Me.chklistMill.TabIndex = 1
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(884, 594)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 14
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.CausesValidation = False
        Me.btnSelectAll.Image = CType(resources.GetObject("btnSelectAll.Image"), System.Drawing.Image)
        Me.btnSelectAll.Location = New System.Drawing.Point(8, 594)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(42, 42)
        Me.btnSelectAll.TabIndex = 7
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnUnSelectall
        '
        Me.btnUnSelectall.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnSelectall.CausesValidation = False
        Me.btnUnSelectall.Image = CType(resources.GetObject("btnUnSelectall.Image"), System.Drawing.Image)
        Me.btnUnSelectall.Location = New System.Drawing.Point(56, 594)
        Me.btnUnSelectall.Name = "btnUnSelectall"
        Me.btnUnSelectall.Size = New System.Drawing.Size(42, 42)
        Me.btnUnSelectall.TabIndex = 8
        Me.btnUnSelectall.UseVisualStyleBackColor = True
        '
        'lblFeedType
        '
        Me.lblFeedType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedType.ForeColor = System.Drawing.Color.Black
        Me.lblFeedType.Location = New System.Drawing.Point(273, 19)
        Me.lblFeedType.Name = "lblFeedType"
        Me.lblFeedType.Size = New System.Drawing.Size(182, 18)
        Me.lblFeedType.TabIndex = 2
        Me.lblFeedType.Text = "Feed Type"
        '
        'lblMill
        '
        Me.lblMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMill.ForeColor = System.Drawing.Color.Black
        Me.lblMill.Location = New System.Drawing.Point(11, 19)
        Me.lblMill.Name = "lblMill"
        Me.lblMill.Size = New System.Drawing.Size(135, 18)
        Me.lblMill.TabIndex = 0
        Me.lblMill.Text = "Mill"
        '
        'oGridContextMenu
        '
        Me.oGridContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuCopy, Me.mnuPaste})
        Me.oGridContextMenu.Name = "ContextMenuStrip1"
        Me.oGridContextMenu.Size = New System.Drawing.Size(103, 48)
        Me.oGridContextMenu.Text = "Would you like to delete this feed from the Master Feedbank "
        '
        'mnuCopy
        '
        Me.mnuCopy.Name = "mnuCopy"
        Me.mnuCopy.Size = New System.Drawing.Size(102, 22)
        Me.mnuCopy.Text = "Copy"
        '
        'mnuPaste
        '
        Me.mnuPaste.Name = "mnuPaste"
        Me.mnuPaste.Size = New System.Drawing.Size(102, 22)
        Me.mnuPaste.Text = "Paste"
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.lblStatusUnit})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 667)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(959, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 1
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(132, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'lblStatusUnit
        '
        Me.lblStatusUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusUnit.Name = "lblStatusUnit"
        Me.lblStatusUnit.Size = New System.Drawing.Size(0, 15)
        '
        'oImageList
        '
        Me.oImageList.ImageStream = CType(resources.GetObject("oImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.oImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.oImageList.Images.SetKeyName(0, "MarkAll32.ico")
        Me.oImageList.Images.SetKeyName(1, "UnMarkAll32.ico")
        '
        'frmMasterFeedbank
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(959, 687)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpMasterFeeds)
        Me.KeyPreview = True
        Me.Name = "frmMasterFeedbank"
        Me.ShowInTaskbar = False
        Me.Text = "Company Master Feedbank"
        Me.grpMasterFeeds.ResumeLayout(False)
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.grpFeedDetails.ResumeLayout(False)
        Me.grpSearchInGrid.ResumeLayout(False)
        Me.grpSearchInGrid.PerformLayout()
        CType(Me.grdMasterFeeds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oGridContextMenu.ResumeLayout(False)
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
