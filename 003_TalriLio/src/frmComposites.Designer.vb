Partial Class frmComposites
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmComposites))
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkDisplayNutrientsSpecs = New System.Windows.Forms.CheckBox()
        Me.cboProductTypes = New System.Windows.Forms.ComboBox()
        Me.lblProductType = New System.Windows.Forms.Label()
        Me.lblCompositecode = New System.Windows.Forms.Label()
        Me.lblCompCodeToDisplay = New System.Windows.Forms.Label()
        Me.btnSelectComposite = New System.Windows.Forms.Button()
        Me.pnlCompositeName = New System.Windows.Forms.Panel()
        Me.optDisplayAsFed = New System.Windows.Forms.RadioButton()
        Me.lblDisplayValue = New System.Windows.Forms.Label()
        Me.optAsDM = New System.Windows.Forms.RadioButton()
        Me.txtComposite = New System.Windows.Forms.TextBox()
        Me.lblComposition = New System.Windows.Forms.Label()
        Me.cboMill = New System.Windows.Forms.ComboBox()
        Me.lblSelectMill = New System.Windows.Forms.Label()
        Me.pnlNutrietDisplay = New System.Windows.Forms.Panel()
        Me.numTotaWeight = New System.Windows.Forms.NumericUpDown()
        Me.lblTotalWt = New System.Windows.Forms.Label()
        Me.chkSetAmount = New System.Windows.Forms.CheckBox()
        Me.txtPrice = New System.Windows.Forms.TextBox()
        Me.chkEditPrice = New System.Windows.Forms.CheckBox()
        Me.cboPassword = New System.Windows.Forms.ComboBox()
        Me.chkIsLocked = New System.Windows.Forms.CheckBox()
        Me.oMenu = New System.Windows.Forms.ToolStrip()
        Me.mnuNewComposite = New System.Windows.Forms.ToolStripButton()
        Me.mnuDelete = New System.Windows.Forms.ToolStripButton()
        Me.mnuCompositeAnalysisRpt = New System.Windows.Forms.ToolStripButton()
        Me.mnuExport = New System.Windows.Forms.ToolStripButton()
        Me.mnuImport = New System.Windows.Forms.ToolStripButton()
        Me.mnuCancel = New System.Windows.Forms.ToolStripButton()
        Me.grpFeedDetails = New System.Windows.Forms.GroupBox()
        Me.pnlNavigation = New System.Windows.Forms.Panel()
        Me.btnDeleteSelectedFeed = New System.Windows.Forms.Button()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.grdFeedDetails = New System.Windows.Forms.DataGridView()
        Me.grpInputOutput = New System.Windows.Forms.GroupBox()
        Me.tabFeed = New System.Windows.Forms.TabControl()
        Me.tabPageFeeds = New System.Windows.Forms.TabPage()
        Me.btnAddFeedToComposite = New System.Windows.Forms.Button()
        Me.lblMill = New System.Windows.Forms.Label()
        Me.cboMillForMaster = New System.Windows.Forms.ComboBox()
        Me.grdMasterFeedbank = New System.Windows.Forms.DataGridView()
        Me.cboFeedTypes = New System.Windows.Forms.ComboBox()
        Me.txtSearchFor = New System.Windows.Forms.TextBox()
        Me.lblFeed_Type = New System.Windows.Forms.Label()
        Me.lblSearchFor = New System.Windows.Forms.Label()
        Me.tabPageOutput = New System.Windows.Forms.TabPage()
        Me.grdOutput = New System.Windows.Forms.DataGridView()
        Me.optBoth = New System.Windows.Forms.RadioButton()
        Me.optMacroNutrients = New System.Windows.Forms.RadioButton()
        Me.optVitamines = New System.Windows.Forms.RadioButton()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.GroupBox1.SuspendLayout()
        Me.pnlCompositeName.SuspendLayout()
        Me.pnlNutrietDisplay.SuspendLayout()
        CType(Me.numTotaWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oMenu.SuspendLayout()
        Me.grpFeedDetails.SuspendLayout()
        Me.pnlNavigation.SuspendLayout()
        CType(Me.grdFeedDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInputOutput.SuspendLayout()
        Me.tabFeed.SuspendLayout()
        Me.tabPageFeeds.SuspendLayout()
        CType(Me.grdMasterFeedbank, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabPageOutput.SuspendLayout()
        CType(Me.grdOutput, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Enabled = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(578, 307)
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
        Me.btnClose.Location = New System.Drawing.Point(624, 307)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 2
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkDisplayNutrientsSpecs)
        Me.GroupBox1.Controls.Add(Me.cboProductTypes)
        Me.GroupBox1.Controls.Add(Me.lblProductType)
        Me.GroupBox1.Controls.Add(Me.lblCompositecode)
        Me.GroupBox1.Controls.Add(Me.lblCompCodeToDisplay)
        Me.GroupBox1.Controls.Add(Me.btnSelectComposite)
        Me.GroupBox1.Controls.Add(Me.pnlCompositeName)
        Me.GroupBox1.Controls.Add(Me.cboMill)
        Me.GroupBox1.Controls.Add(Me.lblSelectMill)
        Me.GroupBox1.Controls.Add(Me.pnlNutrietDisplay)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 29)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(673, 234)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'chkDisplayNutrientsSpecs
        '
        Me.chkDisplayNutrientsSpecs.AutoSize = True
        Me.chkDisplayNutrientsSpecs.Enabled = False
        Me.chkDisplayNutrientsSpecs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayNutrientsSpecs.Location = New System.Drawing.Point(370, 46)
        Me.chkDisplayNutrientsSpecs.Name = "chkDisplayNutrientsSpecs"
        Me.chkDisplayNutrientsSpecs.Size = New System.Drawing.Size(90, 17)
        Me.chkDisplayNutrientsSpecs.TabIndex = 9
        Me.chkDisplayNutrientsSpecs.Text = "CheckBox2"
        Me.chkDisplayNutrientsSpecs.UseVisualStyleBackColor = True
        '
        'cboProductTypes
        '
        Me.cboProductTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProductTypes.Enabled = False
        Me.cboProductTypes.FormattingEnabled = True
        Me.cboProductTypes.Items.AddRange(New Object() {"Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.cboProductTypes.Location = New System.Drawing.Point(519, 19)
        Me.cboProductTypes.Name = "cboProductTypes"
        Me.cboProductTypes.Size = New System.Drawing.Size(148, 21)
        Me.cboProductTypes.TabIndex = 8
        '
        'lblProductType
        '
        Me.lblProductType.AutoSize = True
        Me.lblProductType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductType.ForeColor = System.Drawing.Color.Black
        Me.lblProductType.Location = New System.Drawing.Point(367, 19)
        Me.lblProductType.Name = "lblProductType"
        Me.lblProductType.Size = New System.Drawing.Size(132, 13)
        Me.lblProductType.TabIndex = 7
        Me.lblProductType.Text = "* Select Product Type"
        Me.lblProductType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCompositecode
        '
        Me.lblCompositecode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCompositecode.Location = New System.Drawing.Point(163, 43)
        Me.lblCompositecode.Name = "lblCompositecode"
        Me.lblCompositecode.Size = New System.Drawing.Size(151, 21)
        Me.lblCompositecode.TabIndex = 3
        '
        'lblCompCodeToDisplay
        '
        Me.lblCompCodeToDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompCodeToDisplay.Location = New System.Drawing.Point(10, 44)
        Me.lblCompCodeToDisplay.Name = "lblCompCodeToDisplay"
        Me.lblCompCodeToDisplay.Size = New System.Drawing.Size(121, 20)
        Me.lblCompCodeToDisplay.TabIndex = 2
        Me.lblCompCodeToDisplay.Text = "* Composite Code"
        Me.lblCompCodeToDisplay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectComposite
        '
        Me.btnSelectComposite.Image = CType(resources.GetObject("btnSelectComposite.Image"), System.Drawing.Image)
        Me.btnSelectComposite.Location = New System.Drawing.Point(321, 41)
        Me.btnSelectComposite.Name = "btnSelectComposite"
        Me.btnSelectComposite.Size = New System.Drawing.Size(31, 27)
        Me.btnSelectComposite.TabIndex = 4
        Me.btnSelectComposite.UseVisualStyleBackColor = True
        '
        'pnlCompositeName
        '
        Me.pnlCompositeName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlCompositeName.Controls.Add(Me.optDisplayAsFed)
        Me.pnlCompositeName.Controls.Add(Me.lblDisplayValue)
        Me.pnlCompositeName.Controls.Add(Me.optAsDM)
        Me.pnlCompositeName.Controls.Add(Me.txtComposite)
        Me.pnlCompositeName.Controls.Add(Me.lblComposition)
        Me.pnlCompositeName.Location = New System.Drawing.Point(6, 71)
        Me.pnlCompositeName.Name = "pnlCompositeName"
        Me.pnlCompositeName.Size = New System.Drawing.Size(656, 59)
        Me.pnlCompositeName.TabIndex = 5
        '
        'optDisplayAsFed
        '
        Me.optDisplayAsFed.AutoSize = True
        Me.optDisplayAsFed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDisplayAsFed.Location = New System.Drawing.Point(282, 38)
        Me.optDisplayAsFed.Name = "optDisplayAsFed"
        Me.optDisplayAsFed.Size = New System.Drawing.Size(64, 17)
        Me.optDisplayAsFed.TabIndex = 4
        Me.optDisplayAsFed.Text = "As Fed"
        Me.optDisplayAsFed.UseVisualStyleBackColor = True
        '
        'lblDisplayValue
        '
        Me.lblDisplayValue.AutoSize = True
        Me.lblDisplayValue.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplayValue.Location = New System.Drawing.Point(8, 38)
        Me.lblDisplayValue.Name = "lblDisplayValue"
        Me.lblDisplayValue.Size = New System.Drawing.Size(45, 13)
        Me.lblDisplayValue.TabIndex = 2
        Me.lblDisplayValue.Text = "  Basis"
        Me.lblDisplayValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'optAsDM
        '
        Me.optAsDM.AutoSize = True
        Me.optAsDM.Checked = True
        Me.optAsDM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAsDM.Location = New System.Drawing.Point(160, 38)
        Me.optAsDM.Name = "optAsDM"
        Me.optAsDM.Size = New System.Drawing.Size(102, 17)
        Me.optAsDM.TabIndex = 3
        Me.optAsDM.TabStop = True
        Me.optAsDM.Text = "As Dry Matter"
        Me.optAsDM.UseVisualStyleBackColor = True
        '
        'txtComposite
        '
        Me.txtComposite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtComposite.Location = New System.Drawing.Point(157, 7)
        Me.txtComposite.Name = "txtComposite"
        Me.txtComposite.Size = New System.Drawing.Size(267, 20)
        Me.txtComposite.TabIndex = 1
        '
        'lblComposition
        '
        Me.lblComposition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComposition.Location = New System.Drawing.Point(5, 7)
        Me.lblComposition.Name = "lblComposition"
        Me.lblComposition.Size = New System.Drawing.Size(120, 20)
        Me.lblComposition.TabIndex = 0
        Me.lblComposition.Text = "* Composite Name"
        Me.lblComposition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboMill
        '
        Me.cboMill.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMill.FormattingEnabled = True
        Me.cboMill.Items.AddRange(New Object() {"Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.cboMill.Location = New System.Drawing.Point(162, 14)
        Me.cboMill.Name = "cboMill"
        Me.cboMill.Size = New System.Drawing.Size(190, 21)
        Me.cboMill.TabIndex = 1
        '
        'lblSelectMill
        '
        Me.lblSelectMill.AutoSize = True
        Me.lblSelectMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectMill.ForeColor = System.Drawing.Color.Black
        Me.lblSelectMill.Location = New System.Drawing.Point(10, 14)
        Me.lblSelectMill.Name = "lblSelectMill"
        Me.lblSelectMill.Size = New System.Drawing.Size(75, 13)
        Me.lblSelectMill.TabIndex = 0
        Me.lblSelectMill.Text = "* Select Mill"
        Me.lblSelectMill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlNutrietDisplay
        '
        Me.pnlNutrietDisplay.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlNutrietDisplay.Controls.Add(Me.numTotaWeight)
        Me.pnlNutrietDisplay.Controls.Add(Me.lblTotalWt)
        Me.pnlNutrietDisplay.Controls.Add(Me.chkSetAmount)
        Me.pnlNutrietDisplay.Controls.Add(Me.txtPrice)
        Me.pnlNutrietDisplay.Controls.Add(Me.chkEditPrice)
        Me.pnlNutrietDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlNutrietDisplay.Location = New System.Drawing.Point(6, 132)
        Me.pnlNutrietDisplay.Name = "pnlNutrietDisplay"
        Me.pnlNutrietDisplay.Size = New System.Drawing.Size(656, 95)
        Me.pnlNutrietDisplay.TabIndex = 6
        '
        'numTotaWeight
        '
        Me.numTotaWeight.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numTotaWeight.Location = New System.Drawing.Point(224, 59)
        Me.numTotaWeight.Maximum = New Decimal(New Integer() {15000, 0, 0, 0})
        Me.numTotaWeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTotaWeight.Name = "numTotaWeight"
        Me.numTotaWeight.Size = New System.Drawing.Size(120, 20)
        Me.numTotaWeight.TabIndex = 5
        Me.numTotaWeight.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblTotalWt
        '
        Me.lblTotalWt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalWt.Location = New System.Drawing.Point(350, 63)
        Me.lblTotalWt.Name = "lblTotalWt"
        Me.lblTotalWt.Size = New System.Drawing.Size(84, 14)
        Me.lblTotalWt.TabIndex = 6
        Me.lblTotalWt.Text = "Price ($/MT)"
        '
        'chkSetAmount
        '
        Me.chkSetAmount.AutoSize = True
        Me.chkSetAmount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSetAmount.Location = New System.Drawing.Point(8, 60)
        Me.chkSetAmount.Name = "chkSetAmount"
        Me.chkSetAmount.Size = New System.Drawing.Size(91, 17)
        Me.chkSetAmount.TabIndex = 4
        Me.chkSetAmount.Text = "Set Amount"
        Me.chkSetAmount.UseVisualStyleBackColor = True
        '
        'txtPrice
        '
        Me.txtPrice.Enabled = False
        Me.txtPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPrice.Location = New System.Drawing.Point(223, 22)
        Me.txtPrice.Name = "txtPrice"
        Me.txtPrice.Size = New System.Drawing.Size(121, 20)
        Me.txtPrice.TabIndex = 1
        '
        'chkEditPrice
        '
        Me.chkEditPrice.AutoSize = True
        Me.chkEditPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEditPrice.Location = New System.Drawing.Point(8, 24)
        Me.chkEditPrice.Name = "chkEditPrice"
        Me.chkEditPrice.Size = New System.Drawing.Size(135, 17)
        Me.chkEditPrice.TabIndex = 0
        Me.chkEditPrice.Text = "User Editable Price"
        Me.chkEditPrice.UseVisualStyleBackColor = True
        '
        'cboPassword
        '
        Me.cboPassword.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPassword.FormattingEnabled = True
        Me.cboPassword.Items.AddRange(New Object() {"Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.cboPassword.Location = New System.Drawing.Point(221, 337)
        Me.cboPassword.Name = "cboPassword"
        Me.cboPassword.Size = New System.Drawing.Size(139, 21)
        Me.cboPassword.TabIndex = 3
        Me.cboPassword.Visible = False
        '
        'chkIsLocked
        '
        Me.chkIsLocked.AutoSize = True
        Me.chkIsLocked.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIsLocked.Location = New System.Drawing.Point(6, 340)
        Me.chkIsLocked.Name = "chkIsLocked"
        Me.chkIsLocked.Size = New System.Drawing.Size(205, 17)
        Me.chkIsLocked.TabIndex = 2
        Me.chkIsLocked.Text = "Is Composite Locked for editing"
        Me.chkIsLocked.UseVisualStyleBackColor = True
        Me.chkIsLocked.Visible = False
        '
        'oMenu
        '
        Me.oMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewComposite, Me.mnuDelete, Me.mnuCompositeAnalysisRpt, Me.mnuExport, Me.mnuImport, Me.mnuCancel})
        Me.oMenu.Location = New System.Drawing.Point(0, 0)
        Me.oMenu.Name = "oMenu"
        Me.oMenu.Size = New System.Drawing.Size(1074, 25)
        Me.oMenu.TabIndex = 0
        Me.oMenu.TabStop = True
        '
        'mnuNewComposite
        '
        Me.mnuNewComposite.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuNewComposite.Image = CType(resources.GetObject("mnuNewComposite.Image"), System.Drawing.Image)
        Me.mnuNewComposite.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuNewComposite.Name = "mnuNewComposite"
        Me.mnuNewComposite.Size = New System.Drawing.Size(23, 22)
        Me.mnuNewComposite.Text = "New Composites"
        '
        'mnuDelete
        '
        Me.mnuDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDelete.Image = CType(resources.GetObject("mnuDelete.Image"), System.Drawing.Image)
        Me.mnuDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(23, 22)
        Me.mnuDelete.Text = "Delete Composites"
        '
        'mnuCompositeAnalysisRpt
        '
        Me.mnuCompositeAnalysisRpt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuCompositeAnalysisRpt.Image = CType(resources.GetObject("mnuCompositeAnalysisRpt.Image"), System.Drawing.Image)
        Me.mnuCompositeAnalysisRpt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCompositeAnalysisRpt.Name = "mnuCompositeAnalysisRpt"
        Me.mnuCompositeAnalysisRpt.Size = New System.Drawing.Size(23, 22)
        Me.mnuCompositeAnalysisRpt.Text = "Composite Analysis Report"
        '
        'mnuExport
        '
        Me.mnuExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuExport.Image = CType(resources.GetObject("mnuExport.Image"), System.Drawing.Image)
        Me.mnuExport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuExport.Name = "mnuExport"
        Me.mnuExport.Size = New System.Drawing.Size(23, 22)
        Me.mnuExport.Text = "Export Composites"
        '
        'mnuImport
        '
        Me.mnuImport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuImport.Image = CType(resources.GetObject("mnuImport.Image"), System.Drawing.Image)
        Me.mnuImport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuImport.Name = "mnuImport"
        Me.mnuImport.Size = New System.Drawing.Size(23, 22)
        Me.mnuImport.Text = "Import Composites"
        '
        'mnuCancel
        '
        Me.mnuCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuCancel.Image = CType(resources.GetObject("mnuCancel.Image"), System.Drawing.Image)
        Me.mnuCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(23, 22)
        Me.mnuCancel.Text = "Cancel"
        '
        'grpFeedDetails
        '
        Me.grpFeedDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFeedDetails.Controls.Add(Me.pnlNavigation)
        Me.grpFeedDetails.Controls.Add(Me.btnClose)
        Me.grpFeedDetails.Controls.Add(Me.btnAccept)
        Me.grpFeedDetails.Controls.Add(Me.cboPassword)
        Me.grpFeedDetails.Controls.Add(Me.grdFeedDetails)
        Me.grpFeedDetails.Controls.Add(Me.chkIsLocked)
        Me.grpFeedDetails.Location = New System.Drawing.Point(10, 267)
        Me.grpFeedDetails.Name = "grpFeedDetails"
        Me.grpFeedDetails.Size = New System.Drawing.Size(673, 358)
        Me.grpFeedDetails.TabIndex = 2
        Me.grpFeedDetails.TabStop = False
        '
        'pnlNavigation
        '
        Me.pnlNavigation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlNavigation.Controls.Add(Me.btnDeleteSelectedFeed)
        Me.pnlNavigation.Controls.Add(Me.btnLast)
        Me.pnlNavigation.Controls.Add(Me.btnNext)
        Me.pnlNavigation.Controls.Add(Me.btnPrevious)
        Me.pnlNavigation.Controls.Add(Me.btnFirst)
        Me.pnlNavigation.Location = New System.Drawing.Point(6, 307)
        Me.pnlNavigation.Name = "pnlNavigation"
        Me.pnlNavigation.Size = New System.Drawing.Size(190, 29)
        Me.pnlNavigation.TabIndex = 1
        '
        'btnDeleteSelectedFeed
        '
        Me.btnDeleteSelectedFeed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteSelectedFeed.CausesValidation = False
        Me.btnDeleteSelectedFeed.Enabled = False
        Me.btnDeleteSelectedFeed.Image = CType(resources.GetObject("btnDeleteSelectedFeed.Image"), System.Drawing.Image)
        Me.btnDeleteSelectedFeed.Location = New System.Drawing.Point(151, 2)
        Me.btnDeleteSelectedFeed.Name = "btnDeleteSelectedFeed"
        Me.btnDeleteSelectedFeed.Size = New System.Drawing.Size(31, 24)
        Me.btnDeleteSelectedFeed.TabIndex = 16
        Me.btnDeleteSelectedFeed.UseVisualStyleBackColor = True
        '
        'btnLast
        '
        Me.btnLast.Image = CType(resources.GetObject("btnLast.Image"), System.Drawing.Image)
        Me.btnLast.Location = New System.Drawing.Point(115, 2)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(32, 25)
        Me.btnLast.TabIndex = 3
        Me.btnLast.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Image = CType(resources.GetObject("btnNext.Image"), System.Drawing.Image)
        Me.btnNext.Location = New System.Drawing.Point(78, 2)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(32, 25)
        Me.btnNext.TabIndex = 2
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.Image = CType(resources.GetObject("btnPrevious.Image"), System.Drawing.Image)
        Me.btnPrevious.Location = New System.Drawing.Point(41, 2)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(32, 25)
        Me.btnPrevious.TabIndex = 1
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'btnFirst
        '
        Me.btnFirst.Image = CType(resources.GetObject("btnFirst.Image"), System.Drawing.Image)
        Me.btnFirst.Location = New System.Drawing.Point(4, 2)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(32, 25)
        Me.btnFirst.TabIndex = 0
        Me.btnFirst.UseVisualStyleBackColor = True
        '
        'grdFeedDetails
        '
        Me.grdFeedDetails.AllowUserToAddRows = False
        Me.grdFeedDetails.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedDetails.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFeedDetails.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdFeedDetails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdFeedDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedDetails.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedDetails.Location = New System.Drawing.Point(4, 12)
        Me.grdFeedDetails.MultiSelect = False
        Me.grdFeedDetails.Name = "grdFeedDetails"
        Me.grdFeedDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdFeedDetails.Size = New System.Drawing.Size(662, 281)
        Me.grdFeedDetails.TabIndex = 0
        '
        'grpInputOutput
        '
        Me.grpInputOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInputOutput.Controls.Add(Me.tabFeed)
        Me.grpInputOutput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpInputOutput.Location = New System.Drawing.Point(691, 29)
        Me.grpInputOutput.Name = "grpInputOutput"
        Me.grpInputOutput.Size = New System.Drawing.Size(379, 596)
        Me.grpInputOutput.TabIndex = 3
        Me.grpInputOutput.TabStop = False
        Me.grpInputOutput.Text = "Master FeedBank Feeds"
        '
        'tabFeed
        '
        Me.tabFeed.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabFeed.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tabFeed.Controls.Add(Me.tabPageFeeds)
        Me.tabFeed.Controls.Add(Me.tabPageOutput)
        Me.tabFeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabFeed.Location = New System.Drawing.Point(6, 15)
        Me.tabFeed.Name = "tabFeed"
        Me.tabFeed.SelectedIndex = 0
        Me.tabFeed.Size = New System.Drawing.Size(367, 577)
        Me.tabFeed.TabIndex = 0
        '
        'tabPageFeeds
        '
        Me.tabPageFeeds.Controls.Add(Me.btnAddFeedToComposite)
        Me.tabPageFeeds.Controls.Add(Me.lblMill)
        Me.tabPageFeeds.Controls.Add(Me.cboMillForMaster)
        Me.tabPageFeeds.Controls.Add(Me.grdMasterFeedbank)
        Me.tabPageFeeds.Controls.Add(Me.cboFeedTypes)
        Me.tabPageFeeds.Controls.Add(Me.txtSearchFor)
        Me.tabPageFeeds.Controls.Add(Me.lblFeed_Type)
        Me.tabPageFeeds.Controls.Add(Me.lblSearchFor)
        Me.tabPageFeeds.Location = New System.Drawing.Point(4, 25)
        Me.tabPageFeeds.Name = "tabPageFeeds"
        Me.tabPageFeeds.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageFeeds.Size = New System.Drawing.Size(359, 548)
        Me.tabPageFeeds.TabIndex = 0
        Me.tabPageFeeds.Text = "View Master Feedbank"
        Me.tabPageFeeds.UseVisualStyleBackColor = True
        '
        'btnAddFeedToComposite
        '
        Me.btnAddFeedToComposite.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddFeedToComposite.CausesValidation = False
        Me.btnAddFeedToComposite.Enabled = False
        Me.btnAddFeedToComposite.Image = CType(resources.GetObject("btnAddFeedToComposite.Image"), System.Drawing.Image)
        Me.btnAddFeedToComposite.Location = New System.Drawing.Point(9, 500)
        Me.btnAddFeedToComposite.Name = "btnAddFeedToComposite"
        Me.btnAddFeedToComposite.Size = New System.Drawing.Size(42, 42)
        Me.btnAddFeedToComposite.TabIndex = 8
        Me.btnAddFeedToComposite.UseVisualStyleBackColor = True
        '
        'lblMill
        '
        Me.lblMill.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMill.ForeColor = System.Drawing.Color.Black
        Me.lblMill.Location = New System.Drawing.Point(6, 14)
        Me.lblMill.Name = "lblMill"
        Me.lblMill.Size = New System.Drawing.Size(39, 13)
        Me.lblMill.TabIndex = 0
        Me.lblMill.Text = "Mill"
        '
        'cboMillForMaster
        '
        Me.cboMillForMaster.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cboMillForMaster.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMillForMaster.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMillForMaster.FormattingEnabled = True
        Me.cboMillForMaster.Items.AddRange(New Object() {"All", "Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.cboMillForMaster.Location = New System.Drawing.Point(110, 11)
        Me.cboMillForMaster.Name = "cboMillForMaster"
        Me.cboMillForMaster.Size = New System.Drawing.Size(209, 21)
        Me.cboMillForMaster.TabIndex = 1
        '
        'grdMasterFeedbank
        '
        Me.grdMasterFeedbank.AllowUserToAddRows = False
        Me.grdMasterFeedbank.AllowUserToDeleteRows = False
        Me.grdMasterFeedbank.AllowUserToResizeColumns = False
        Me.grdMasterFeedbank.AllowUserToResizeRows = False
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.AliceBlue
        Me.grdMasterFeedbank.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdMasterFeedbank.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMasterFeedbank.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.grdMasterFeedbank.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdMasterFeedbank.DefaultCellStyle = DataGridViewCellStyle5
        Me.grdMasterFeedbank.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdMasterFeedbank.Location = New System.Drawing.Point(9, 112)
        Me.grdMasterFeedbank.Name = "grdMasterFeedbank"
        Me.grdMasterFeedbank.RightToLeft = System.Windows.Forms.RightToLeft.No
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMasterFeedbank.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.grdMasterFeedbank.RowHeadersVisible = False
        Me.grdMasterFeedbank.RowHeadersWidth = 10
        DataGridViewCellStyle7.BackColor = System.Drawing.Color.White
        Me.grdMasterFeedbank.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.grdMasterFeedbank.Size = New System.Drawing.Size(344, 379)
        Me.grdMasterFeedbank.TabIndex = 7
        '
        'cboFeedTypes
        '
        Me.cboFeedTypes.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cboFeedTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFeedTypes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFeedTypes.FormattingEnabled = True
        Me.cboFeedTypes.Items.AddRange(New Object() {"ALL", "Energy Feeds", "Plant Proteins", "Grain Type Forages", "Hay Crop Forages", "Generic Min/Vits", "Fats", "Animal Proteins", "Commercial Proteins", "Commercial Fats", "Amino Acids", "Commercial Min/Vits", "Additives", "Tropical Energy ", "Tropical Proteins", "Tropical Grain Forage ", "Tropical Hay Crop Forages", "Composites"})
        Me.cboFeedTypes.Location = New System.Drawing.Point(110, 47)
        Me.cboFeedTypes.Name = "cboFeedTypes"
        Me.cboFeedTypes.Size = New System.Drawing.Size(209, 21)
        Me.cboFeedTypes.TabIndex = 3
        '
        'txtSearchFor
        '
        Me.txtSearchFor.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSearchFor.Location = New System.Drawing.Point(110, 85)
        Me.txtSearchFor.Name = "txtSearchFor"
        Me.txtSearchFor.Size = New System.Drawing.Size(160, 20)
        Me.txtSearchFor.TabIndex = 5
        '
        'lblFeed_Type
        '
        Me.lblFeed_Type.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblFeed_Type.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeed_Type.ForeColor = System.Drawing.Color.Black
        Me.lblFeed_Type.Location = New System.Drawing.Point(6, 50)
        Me.lblFeed_Type.Name = "lblFeed_Type"
        Me.lblFeed_Type.Size = New System.Drawing.Size(78, 13)
        Me.lblFeed_Type.TabIndex = 2
        Me.lblFeed_Type.Text = "Feed Type"
        '
        'lblSearchFor
        '
        Me.lblSearchFor.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSearchFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSearchFor.ForeColor = System.Drawing.Color.Black
        Me.lblSearchFor.Location = New System.Drawing.Point(6, 85)
        Me.lblSearchFor.Name = "lblSearchFor"
        Me.lblSearchFor.Size = New System.Drawing.Size(78, 13)
        Me.lblSearchFor.TabIndex = 4
        Me.lblSearchFor.Text = "Search For"
        '
        'tabPageOutput
        '
        Me.tabPageOutput.Controls.Add(Me.grdOutput)
        Me.tabPageOutput.Controls.Add(Me.optBoth)
        Me.tabPageOutput.Controls.Add(Me.optMacroNutrients)
        Me.tabPageOutput.Controls.Add(Me.optVitamines)
        Me.tabPageOutput.Location = New System.Drawing.Point(4, 25)
        Me.tabPageOutput.Name = "tabPageOutput"
        Me.tabPageOutput.Padding = New System.Windows.Forms.Padding(3)
        Me.tabPageOutput.Size = New System.Drawing.Size(359, 548)
        Me.tabPageOutput.TabIndex = 1
        Me.tabPageOutput.Text = "Output"
        Me.tabPageOutput.UseVisualStyleBackColor = True
        '
        'grdOutput
        '
        Me.grdOutput.AllowUserToAddRows = False
        Me.grdOutput.AllowUserToDeleteRows = False
        Me.grdOutput.AllowUserToResizeColumns = False
        Me.grdOutput.AllowUserToResizeRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.AliceBlue
        Me.grdOutput.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.grdOutput.Anchor = System.Windows.Forms.AnchorStyles.Top
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdOutput.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.grdOutput.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdOutput.ColumnHeadersVisible = False
        DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle17.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdOutput.DefaultCellStyle = DataGridViewCellStyle17
        Me.grdOutput.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdOutput.Location = New System.Drawing.Point(10, 32)
        Me.grdOutput.Name = "grdOutput"
        Me.grdOutput.RightToLeft = System.Windows.Forms.RightToLeft.No
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdOutput.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.grdOutput.RowHeadersVisible = False
        Me.grdOutput.RowHeadersWidth = 10
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.White
        Me.grdOutput.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.grdOutput.Size = New System.Drawing.Size(343, 502)
        Me.grdOutput.TabIndex = 1
        '
        'optBoth
        '
        Me.optBoth.AutoSize = True
        Me.optBoth.Checked = True
        Me.optBoth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optBoth.Location = New System.Drawing.Point(277, 9)
        Me.optBoth.Name = "optBoth"
        Me.optBoth.Size = New System.Drawing.Size(51, 17)
        Me.optBoth.TabIndex = 2
        Me.optBoth.TabStop = True
        Me.optBoth.Text = "Both"
        Me.optBoth.UseVisualStyleBackColor = True
        '
        'optMacroNutrients
        '
        Me.optMacroNutrients.AutoSize = True
        Me.optMacroNutrients.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMacroNutrients.Location = New System.Drawing.Point(17, 9)
        Me.optMacroNutrients.Name = "optMacroNutrients"
        Me.optMacroNutrients.Size = New System.Drawing.Size(115, 17)
        Me.optMacroNutrients.TabIndex = 0
        Me.optMacroNutrients.Text = "Macro Nutrients"
        Me.optMacroNutrients.UseVisualStyleBackColor = True
        '
        'optVitamines
        '
        Me.optVitamines.AutoSize = True
        Me.optVitamines.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optVitamines.Location = New System.Drawing.Point(162, 9)
        Me.optVitamines.Name = "optVitamines"
        Me.optVitamines.Size = New System.Drawing.Size(111, 17)
        Me.optVitamines.TabIndex = 1
        Me.optVitamines.Text = "Micro Nutrients"
        Me.optVitamines.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 640)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(1074, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 3
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(111, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'frmComposites
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(1074, 660)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpInputOutput)
        Me.Controls.Add(Me.grpFeedDetails)
        Me.Controls.Add(Me.oMenu)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "frmComposites"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Composites"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlCompositeName.ResumeLayout(False)
        Me.pnlCompositeName.PerformLayout()
        Me.pnlNutrietDisplay.ResumeLayout(False)
        Me.pnlNutrietDisplay.PerformLayout()
        CType(Me.numTotaWeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oMenu.ResumeLayout(False)
        Me.oMenu.PerformLayout()
        Me.grpFeedDetails.ResumeLayout(False)
        Me.grpFeedDetails.PerformLayout()
        Me.pnlNavigation.ResumeLayout(False)
        CType(Me.grdFeedDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInputOutput.ResumeLayout(False)
        Me.tabFeed.ResumeLayout(False)
        Me.tabPageFeeds.ResumeLayout(False)
        Me.tabPageFeeds.PerformLayout()
        CType(Me.grdMasterFeedbank, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabPageOutput.ResumeLayout(False)
        Me.tabPageOutput.PerformLayout()
        CType(Me.grdOutput, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
