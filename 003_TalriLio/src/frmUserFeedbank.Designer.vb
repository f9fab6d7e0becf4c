Partial Class frmUserFeedbank
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserFeedbank))
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpMasterFeeds = New System.Windows.Forms.GroupBox()
        Me.pnlFeedSelection = New System.Windows.Forms.Panel()
        Me.btnTransferToUserFB = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnUnSelectAll = New System.Windows.Forms.Button()
        Me.pnlSearchCriteria = New System.Windows.Forms.Panel()
        Me.lblFeedType = New System.Windows.Forms.Label()
        Me.lblMill = New System.Windows.Forms.Label()
        Me.grpSearch = New System.Windows.Forms.GroupBox()
        Me.cmbSearchIn = New System.Windows.Forms.ComboBox()
        Me.lblfilterIn = New System.Windows.Forms.Label()
        Me.lblFilterFor = New System.Windows.Forms.Label()
        Me.txtSearchFor = New System.Windows.Forms.TextBox()
        Me.chklistMill = New System.Windows.Forms.CheckedListBox()
        Me.chklistFeedtype = New System.Windows.Forms.CheckedListBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.grpFeedDetails = New System.Windows.Forms.GroupBox()
        Me.grpSearchInGrid = New System.Windows.Forms.GroupBox()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.lblSearchIn = New System.Windows.Forms.Label()
        Me.lblSearchFor = New System.Windows.Forms.Label()
        Me.cmbSearchInForGrid = New System.Windows.Forms.ComboBox()
        Me.btnSearchInGrid = New System.Windows.Forms.Button()
        Me.txtSearchForInGrid = New System.Windows.Forms.TextBox()
        Me.tabFeeds = New System.Windows.Forms.TabControl()
        Me.grdMasterFeeds = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSelectAllFeedbanks = New System.Windows.Forms.Button()
        Me.btnUnSelectAllFeedbanks = New System.Windows.Forms.Button()
        Me.chkFeedbanks = New System.Windows.Forms.CheckedListBox()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.grpFeedbanks = New System.Windows.Forms.GroupBox()
        Me.btnShowLog = New System.Windows.Forms.Button()
        Me.grpFeedSelection = New System.Windows.Forms.GroupBox()
        Me.grdSelectedFeeds = New System.Windows.Forms.DataGridView()
        Me.optFeedList = New System.Windows.Forms.RadioButton()
        Me.optSelectedFeeds = New System.Windows.Forms.RadioButton()
        Me.btnDeleteFeedbank = New System.Windows.Forms.Button()
        Me.btnOpenFeedbankSettings = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.lblSelectedFeedbanks = New System.Windows.Forms.Label()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpMasterFeeds.SuspendLayout()
        Me.pnlFeedSelection.SuspendLayout()
        Me.pnlSearchCriteria.SuspendLayout()
        Me.grpSearch.SuspendLayout()
        Me.grpFeedDetails.SuspendLayout()
        Me.grpSearchInGrid.SuspendLayout()
        CType(Me.grdMasterFeeds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFeedbanks.SuspendLayout()
        Me.grpFeedSelection.SuspendLayout()
        CType(Me.grdSelectedFeeds, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpMasterFeeds
        '
        Me.grpMasterFeeds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpMasterFeeds.Controls.Add(Me.pnlFeedSelection)
        Me.grpMasterFeeds.Controls.Add(Me.pnlSearchCriteria)
        Me.grpMasterFeeds.Controls.Add(Me.grpFeedDetails)
        Me.grpMasterFeeds.Controls.Add(Me.btnClose)
        Me.grpMasterFeeds.Controls.Add(Me.btnSelectAllFeedbanks)
        Me.grpMasterFeeds.Controls.Add(Me.btnUnSelectAllFeedbanks)
        Me.grpMasterFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMasterFeeds.Location = New System.Drawing.Point(291, 12)
        Me.grpMasterFeeds.Name = "grpMasterFeeds"
        Me.grpMasterFeeds.Size = New System.Drawing.Size(724, 522)
        Me.grpMasterFeeds.TabIndex = 0
        Me.grpMasterFeeds.TabStop = False
        Me.grpMasterFeeds.Text = "Company Master Feedbank"
        '
        'pnlFeedSelection
        '
        Me.pnlFeedSelection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlFeedSelection.Controls.Add(Me.btnTransferToUserFB)
        Me.pnlFeedSelection.Controls.Add(Me.btnSelectAll)
        Me.pnlFeedSelection.Controls.Add(Me.btnUnSelectAll)
        Me.pnlFeedSelection.Location = New System.Drawing.Point(8, 471)
        Me.pnlFeedSelection.Name = "pnlFeedSelection"
        Me.pnlFeedSelection.Size = New System.Drawing.Size(139, 49)
        Me.pnlFeedSelection.TabIndex = 16
        '
        'btnTransferToUserFB
        '
        Me.btnTransferToUserFB.CausesValidation = False
        Me.btnTransferToUserFB.Enabled = False
        Me.btnTransferToUserFB.Image = CType(resources.GetObject("btnTransferToUserFB.Image"), System.Drawing.Image)
        Me.btnTransferToUserFB.Location = New System.Drawing.Point(5, 3)
        Me.btnTransferToUserFB.Name = "btnTransferToUserFB"
        Me.btnTransferToUserFB.Size = New System.Drawing.Size(42, 42)
        Me.btnTransferToUserFB.TabIndex = 14
        Me.btnTransferToUserFB.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.CausesValidation = False
        Me.btnSelectAll.Image = CType(resources.GetObject("btnSelectAll.Image"), System.Drawing.Image)
        Me.btnSelectAll.Location = New System.Drawing.Point(49, 3)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(42, 42)
        Me.btnSelectAll.TabIndex = 12
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnUnSelectAll
        '
        Me.btnUnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnUnSelectAll.CausesValidation = False
        Me.btnUnSelectAll.Image = CType(resources.GetObject("btnUnSelectAll.Image"), System.Drawing.Image)
        Me.btnUnSelectAll.Location = New System.Drawing.Point(93, 3)
        Me.btnUnSelectAll.Name = "btnUnSelectAll"
        Me.btnUnSelectAll.Size = New System.Drawing.Size(42, 42)
        Me.btnUnSelectAll.TabIndex = 13
        Me.btnUnSelectAll.UseVisualStyleBackColor = True
        '
        'pnlSearchCriteria
        '
        Me.pnlSearchCriteria.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSearchCriteria.Controls.Add(Me.lblFeedType)
        Me.pnlSearchCriteria.Controls.Add(Me.lblMill)
        Me.pnlSearchCriteria.Controls.Add(Me.grpSearch)
        Me.pnlSearchCriteria.Controls.Add(Me.chklistMill)
        Me.pnlSearchCriteria.Controls.Add(Me.chklistFeedtype)
        Me.pnlSearchCriteria.Controls.Add(Me.btnSearch)
        Me.pnlSearchCriteria.Location = New System.Drawing.Point(6, 11)
        Me.pnlSearchCriteria.Name = "pnlSearchCriteria"
        Me.pnlSearchCriteria.Size = New System.Drawing.Size(714, 107)
        Me.pnlSearchCriteria.TabIndex = 15
        '
        'lblFeedType
        '
        Me.lblFeedType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedType.ForeColor = System.Drawing.Color.Black
        Me.lblFeedType.Location = New System.Drawing.Point(222, 4)
        Me.lblFeedType.Name = "lblFeedType"
        Me.lblFeedType.Size = New System.Drawing.Size(78, 13)
        Me.lblFeedType.TabIndex = 15
        Me.lblFeedType.Text = "Feed Type"
        '
        'lblMill
        '
        Me.lblMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMill.ForeColor = System.Drawing.Color.Black
        Me.lblMill.Location = New System.Drawing.Point(9, 5)
        Me.lblMill.Name = "lblMill"
        Me.lblMill.Size = New System.Drawing.Size(39, 13)
        Me.lblMill.TabIndex = 14
        Me.lblMill.Text = "Mill"
        '
        'grpSearch
        '
        Me.grpSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSearch.Controls.Add(Me.cmbSearchIn)
        Me.grpSearch.Controls.Add(Me.lblfilterIn)
        Me.grpSearch.Controls.Add(Me.lblFilterFor)
        Me.grpSearch.Controls.Add(Me.txtSearchFor)
        Me.grpSearch.Location = New System.Drawing.Point(451, 12)
        Me.grpSearch.Name = "grpSearch"
        Me.grpSearch.Size = New System.Drawing.Size(261, 58)
        Me.grpSearch.TabIndex = 12
        Me.grpSearch.TabStop = False
        Me.grpSearch.Text = "Filter Criteria"
        '
        'cmbSearchIn
        '
        Me.cmbSearchIn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchIn.FormattingEnabled = True
        Me.cmbSearchIn.Items.AddRange(New Object() {"FeedName", "Source ID", ""})
        Me.cmbSearchIn.Location = New System.Drawing.Point(6, 33)
        Me.cmbSearchIn.Name = "cmbSearchIn"
        Me.cmbSearchIn.Size = New System.Drawing.Size(117, 21)
        Me.cmbSearchIn.TabIndex = 1
        '
        'lblfilterIn
        '
        Me.lblfilterIn.Location = New System.Drawing.Point(6, 15)
        Me.lblfilterIn.Name = "lblfilterIn"
        Me.lblfilterIn.Size = New System.Drawing.Size(84, 13)
        Me.lblfilterIn.TabIndex = 0
        Me.lblfilterIn.Text = "Filter In"
        '
        'lblFilterFor
        '
        Me.lblFilterFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilterFor.ForeColor = System.Drawing.Color.Black
        Me.lblFilterFor.Location = New System.Drawing.Point(141, 14)
        Me.lblFilterFor.Name = "lblFilterFor"
        Me.lblFilterFor.Size = New System.Drawing.Size(96, 14)
        Me.lblFilterFor.TabIndex = 2
        Me.lblFilterFor.Text = "Filter For"
        '
        'txtSearchFor
        '
        Me.txtSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchFor.Location = New System.Drawing.Point(144, 32)
        Me.txtSearchFor.Name = "txtSearchFor"
        Me.txtSearchFor.Size = New System.Drawing.Size(112, 20)
        Me.txtSearchFor.TabIndex = 3
        '
        'chklistMill
        '
        Me.chklistMill.CheckOnClick = True
        Me.chklistMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklistMill.FormattingEnabled = True
        Me.chklistMill.Items.AddRange(New Object() {"Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.chklistMill.Location = New System.Drawing.Point(5, 20)
        Me.chklistMill.MultiColumn = True
        Me.chklistMill.Name = "chklistMill"
        Me.chklistMill.Size = New System.Drawing.Size(197, 79)
        Me.chklistMill.TabIndex = 1
        '
        'chklistFeedtype
        '
        Me.chklistFeedtype.CheckOnClick = True
        Me.chklistFeedtype.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklistFeedtype.FormattingEnabled = True
        Me.chklistFeedtype.Items.AddRange(New Object() {"Energy Feeds", "Plant Proteins", "Grain Type Forages", "Hay Crop Forages", "Generic Min/Vits", "Fats", "Animal Proteins", "Commercial Proteins", "Commercial Fats", "Amino Acids", "Commercial Min/Vits", "Additives", "Tropical Energy ", "Tropical Proteins", "Tropical Grain Forage ", "Tropical Hay Crop Forages", "Composites"})
        Me.chklistFeedtype.Location = New System.Drawing.Point(216, 20)
        Me.chklistFeedtype.MultiColumn = True
        Me.chklistFeedtype.Name = "chklistFeedtype"
        Me.chklistFeedtype.Size = New System.Drawing.Size(229, 79)
        Me.chklistFeedtype.TabIndex = 3
        '
        'btnSearch
        '
        Me.btnSearch.CausesValidation = False
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Location = New System.Drawing.Point(451, 72)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(144, 30)
        Me.btnSearch.TabIndex = 13
        Me.btnSearch.Text = "Show Data"
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'grpFeedDetails
        '
        Me.grpFeedDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFeedDetails.Controls.Add(Me.grpSearchInGrid)
        Me.grpFeedDetails.Controls.Add(Me.tabFeeds)
        Me.grpFeedDetails.Controls.Add(Me.grdMasterFeeds)
        Me.grpFeedDetails.Location = New System.Drawing.Point(8, 121)
        Me.grpFeedDetails.Name = "grpFeedDetails"
        Me.grpFeedDetails.Size = New System.Drawing.Size(706, 345)
        Me.grpFeedDetails.TabIndex = 14
        Me.grpFeedDetails.TabStop = False
        Me.grpFeedDetails.Text = "Feed Details"
        '
        'grpSearchInGrid
        '
        Me.grpSearchInGrid.Controls.Add(Me.btnNext)
        Me.grpSearchInGrid.Controls.Add(Me.lblSearchIn)
        Me.grpSearchInGrid.Controls.Add(Me.lblSearchFor)
        Me.grpSearchInGrid.Controls.Add(Me.cmbSearchInForGrid)
        Me.grpSearchInGrid.Controls.Add(Me.btnSearchInGrid)
        Me.grpSearchInGrid.Controls.Add(Me.txtSearchForInGrid)
        Me.grpSearchInGrid.Location = New System.Drawing.Point(10, 23)
        Me.grpSearchInGrid.Name = "grpSearchInGrid"
        Me.grpSearchInGrid.Size = New System.Drawing.Size(682, 44)
        Me.grpSearchInGrid.TabIndex = 0
        Me.grpSearchInGrid.TabStop = False
        Me.grpSearchInGrid.Text = "Search In Grid"
        '
        'btnNext
        '
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(399, 16)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(34, 23)
        Me.btnNext.TabIndex = 5
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'lblSearchIn
        '
        Me.lblSearchIn.Location = New System.Drawing.Point(445, 17)
        Me.lblSearchIn.Name = "lblSearchIn"
        Me.lblSearchIn.Size = New System.Drawing.Size(74, 24)
        Me.lblSearchIn.TabIndex = 0
        Me.lblSearchIn.Text = "Search In"
        Me.lblSearchIn.Visible = False
        '
        'lblSearchFor
        '
        Me.lblSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchFor.ForeColor = System.Drawing.Color.Black
        Me.lblSearchFor.Location = New System.Drawing.Point(10, 21)
        Me.lblSearchFor.Name = "lblSearchFor"
        Me.lblSearchFor.Size = New System.Drawing.Size(80, 14)
        Me.lblSearchFor.TabIndex = 2
        Me.lblSearchFor.Text = "Search For "
        '
        'cmbSearchInForGrid
        '
        Me.cmbSearchInForGrid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSearchInForGrid.FormattingEnabled = True
        Me.cmbSearchInForGrid.Items.AddRange(New Object() {"FeedName", "Source ID"})
        Me.cmbSearchInForGrid.Location = New System.Drawing.Point(525, 14)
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
        Me.btnSearchInGrid.Location = New System.Drawing.Point(354, 16)
        Me.btnSearchInGrid.Name = "btnSearchInGrid"
        Me.btnSearchInGrid.Size = New System.Drawing.Size(39, 25)
        Me.btnSearchInGrid.TabIndex = 4
        Me.btnSearchInGrid.UseVisualStyleBackColor = True
        '
        'txtSearchForInGrid
        '
        Me.txtSearchForInGrid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchForInGrid.Location = New System.Drawing.Point(93, 19)
        Me.txtSearchForInGrid.Name = "txtSearchForInGrid"
        Me.txtSearchForInGrid.Size = New System.Drawing.Size(255, 20)
        Me.txtSearchForInGrid.TabIndex = 3
        '
        'tabFeeds
        '
        Me.tabFeeds.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFeeds.Location = New System.Drawing.Point(10, 69)
        Me.tabFeeds.Name = "tabFeeds"
        Me.tabFeeds.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tabFeeds.SelectedIndex = 0
        Me.tabFeeds.Size = New System.Drawing.Size(690, 23)
        Me.tabFeeds.TabIndex = 1
        '
        'grdMasterFeeds
        '
        Me.grdMasterFeeds.AllowUserToAddRows = False
        Me.grdMasterFeeds.AllowUserToDeleteRows = False
        Me.grdMasterFeeds.AllowUserToResizeColumns = False
        Me.grdMasterFeeds.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.AliceBlue
        Me.grdMasterFeeds.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdMasterFeeds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdMasterFeeds.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdMasterFeeds.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdMasterFeeds.Location = New System.Drawing.Point(10, 98)
        Me.grdMasterFeeds.MultiSelect = False
        Me.grdMasterFeeds.Name = "grdMasterFeeds"
        Me.grdMasterFeeds.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grdMasterFeeds.RowHeadersWidth = 35
        Me.grdMasterFeeds.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMasterFeeds.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.grdMasterFeeds.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdMasterFeeds.Size = New System.Drawing.Size(690, 240)
        Me.grdMasterFeeds.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(673, 474)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 9
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSelectAllFeedbanks
        '
        Me.btnSelectAllFeedbanks.CausesValidation = False
        Me.btnSelectAllFeedbanks.Image = CType(resources.GetObject("btnSelectAllFeedbanks.Image"), System.Drawing.Image)
        Me.btnSelectAllFeedbanks.Location = New System.Drawing.Point(166, 472)
        Me.btnSelectAllFeedbanks.Name = "btnSelectAllFeedbanks"
        Me.btnSelectAllFeedbanks.Size = New System.Drawing.Size(42, 42)
        Me.btnSelectAllFeedbanks.TabIndex = 2
        Me.btnSelectAllFeedbanks.UseVisualStyleBackColor = True
        Me.btnSelectAllFeedbanks.Visible = False
        '
        'btnUnSelectAllFeedbanks
        '
        Me.btnUnSelectAllFeedbanks.CausesValidation = False
        Me.btnUnSelectAllFeedbanks.Image = CType(resources.GetObject("btnUnSelectAllFeedbanks.Image"), System.Drawing.Image)
        Me.btnUnSelectAllFeedbanks.Location = New System.Drawing.Point(220, 472)
        Me.btnUnSelectAllFeedbanks.Name = "btnUnSelectAllFeedbanks"
        Me.btnUnSelectAllFeedbanks.Size = New System.Drawing.Size(42, 42)
        Me.btnUnSelectAllFeedbanks.TabIndex = 3
        Me.btnUnSelectAllFeedbanks.UseVisualStyleBackColor = True
        Me.btnUnSelectAllFeedbanks.Visible = False
        '
        'chkFeedbanks
        '
        Me.chkFeedbanks.CheckOnClick = True
        Me.chkFeedbanks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFeedbanks.FormattingEnabled = True
        Me.chkFeedbanks.Location = New System.Drawing.Point(9, 35)
        Me.chkFeedbanks.MultiColumn = True
        Me.chkFeedbanks.Name = "chkFeedbanks"
        Me.chkFeedbanks.Size = New System.Drawing.Size(258, 79)
        Me.chkFeedbanks.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.CausesValidation = False
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(225, 472)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(42, 42)
        Me.btnSave.TabIndex = 8
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'grpFeedbanks
        '
        Me.grpFeedbanks.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpFeedbanks.Controls.Add(Me.btnShowLog)
        Me.grpFeedbanks.Controls.Add(Me.grpFeedSelection)
        Me.grpFeedbanks.Controls.Add(Me.btnDeleteFeedbank)
        Me.grpFeedbanks.Controls.Add(Me.btnOpenFeedbankSettings)
        Me.grpFeedbanks.Controls.Add(Me.Button9)
        Me.grpFeedbanks.Controls.Add(Me.btnEdit)
        Me.grpFeedbanks.Controls.Add(Me.btnSave)
        Me.grpFeedbanks.Controls.Add(Me.chkFeedbanks)
        Me.grpFeedbanks.Controls.Add(Me.lblSelectedFeedbanks)
        Me.grpFeedbanks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFeedbanks.Location = New System.Drawing.Point(12, 12)
        Me.grpFeedbanks.Name = "grpFeedbanks"
        Me.grpFeedbanks.Size = New System.Drawing.Size(273, 520)
        Me.grpFeedbanks.TabIndex = 1
        Me.grpFeedbanks.TabStop = False
        Me.grpFeedbanks.Text = "Update Feedbanks"
        '
        'btnShowLog
        '
        Me.btnShowLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowLog.CausesValidation = False
        Me.btnShowLog.Enabled = False
        Me.btnShowLog.Image = CType(resources.GetObject("btnShowLog.Image"), System.Drawing.Image)
        Me.btnShowLog.Location = New System.Drawing.Point(177, 474)
        Me.btnShowLog.Name = "btnShowLog"
        Me.btnShowLog.Size = New System.Drawing.Size(42, 42)
        Me.btnShowLog.TabIndex = 64
        Me.btnShowLog.UseVisualStyleBackColor = True
        '
        'grpFeedSelection
        '
        Me.grpFeedSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grpFeedSelection.Controls.Add(Me.grdSelectedFeeds)
        Me.grpFeedSelection.Controls.Add(Me.optFeedList)
        Me.grpFeedSelection.Controls.Add(Me.optSelectedFeeds)
        Me.grpFeedSelection.Location = New System.Drawing.Point(9, 120)
        Me.grpFeedSelection.Name = "grpFeedSelection"
        Me.grpFeedSelection.Size = New System.Drawing.Size(258, 339)
        Me.grpFeedSelection.TabIndex = 4
        Me.grpFeedSelection.TabStop = False
        Me.grpFeedSelection.Text = "Update Feeds"
        '
        'grdSelectedFeeds
        '
        Me.grdSelectedFeeds.AllowUserToResizeRows = False
        Me.grdSelectedFeeds.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdSelectedFeeds.ColumnHeadersHeight = 35
        Me.grdSelectedFeeds.Location = New System.Drawing.Point(6, 45)
        Me.grdSelectedFeeds.Name = "grdSelectedFeeds"
        Me.grdSelectedFeeds.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdSelectedFeeds.Size = New System.Drawing.Size(245, 288)
        Me.grdSelectedFeeds.TabIndex = 65
        '
        'optFeedList
        '
        Me.optFeedList.AutoSize = True
        Me.optFeedList.Location = New System.Drawing.Point(113, 19)
        Me.optFeedList.Name = "optFeedList"
        Me.optFeedList.Size = New System.Drawing.Size(117, 17)
        Me.optFeedList.TabIndex = 0
        Me.optFeedList.Text = "Saved Feed List"
        Me.optFeedList.UseVisualStyleBackColor = True
        '
        'optSelectedFeeds
        '
        Me.optSelectedFeeds.AutoSize = True
        Me.optSelectedFeeds.Checked = True
        Me.optSelectedFeeds.Location = New System.Drawing.Point(6, 19)
        Me.optSelectedFeeds.Name = "optSelectedFeeds"
        Me.optSelectedFeeds.Size = New System.Drawing.Size(75, 17)
        Me.optSelectedFeeds.TabIndex = 1
        Me.optSelectedFeeds.TabStop = True
        Me.optSelectedFeeds.Text = "Selected"
        Me.optSelectedFeeds.UseVisualStyleBackColor = True
        '
        'btnDeleteFeedbank
        '
        Me.btnDeleteFeedbank.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteFeedbank.CausesValidation = False
        Me.btnDeleteFeedbank.Image = CType(resources.GetObject("btnDeleteFeedbank.Image"), System.Drawing.Image)
        Me.btnDeleteFeedbank.Location = New System.Drawing.Point(54, 472)
        Me.btnDeleteFeedbank.Name = "btnDeleteFeedbank"
        Me.btnDeleteFeedbank.Size = New System.Drawing.Size(42, 42)
        Me.btnDeleteFeedbank.TabIndex = 7
        Me.btnDeleteFeedbank.UseVisualStyleBackColor = True
        '
        'btnOpenFeedbankSettings
        '
        Me.btnOpenFeedbankSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOpenFeedbankSettings.CausesValidation = False
        Me.btnOpenFeedbankSettings.Image = CType(resources.GetObject("btnOpenFeedbankSettings.Image"), System.Drawing.Image)
        Me.btnOpenFeedbankSettings.Location = New System.Drawing.Point(9, 472)
        Me.btnOpenFeedbankSettings.Name = "btnOpenFeedbankSettings"
        Me.btnOpenFeedbankSettings.Size = New System.Drawing.Size(42, 42)
        Me.btnOpenFeedbankSettings.TabIndex = 6
        Me.btnOpenFeedbankSettings.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button9.CausesValidation = False
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.Location = New System.Drawing.Point(-546, 472)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(42, 42)
        Me.Button9.TabIndex = 63
        Me.Button9.UseVisualStyleBackColor = True
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.CausesValidation = False
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.Location = New System.Drawing.Point(-594, 472)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(42, 42)
        Me.btnEdit.TabIndex = 62
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'lblSelectedFeedbanks
        '
        Me.lblSelectedFeedbanks.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedFeedbanks.ForeColor = System.Drawing.Color.Black
        Me.lblSelectedFeedbanks.Location = New System.Drawing.Point(5, 19)
        Me.lblSelectedFeedbanks.Name = "lblSelectedFeedbanks"
        Me.lblSelectedFeedbanks.Size = New System.Drawing.Size(172, 13)
        Me.lblSelectedFeedbanks.TabIndex = 0
        Me.lblSelectedFeedbanks.Text = "Select Feedbanks"
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 546)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(1021, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 2
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(111, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'frmUserFeedbank
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(1021, 566)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpFeedbanks)
        Me.Controls.Add(Me.grpMasterFeeds)
        Me.KeyPreview = True
        Me.Name = "frmUserFeedbank"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Update JALNENEX User Feedbank"
        Me.grpMasterFeeds.ResumeLayout(False)
        Me.pnlFeedSelection.ResumeLayout(False)
        Me.pnlSearchCriteria.ResumeLayout(False)
        Me.grpSearch.ResumeLayout(False)
        Me.grpSearch.PerformLayout()
        Me.grpFeedDetails.ResumeLayout(False)
        Me.grpSearchInGrid.ResumeLayout(False)
        Me.grpSearchInGrid.PerformLayout()
        CType(Me.grdMasterFeeds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFeedbanks.ResumeLayout(False)
        Me.grpFeedSelection.ResumeLayout(False)
        Me.grpFeedSelection.PerformLayout()
        CType(Me.grdSelectedFeeds, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
