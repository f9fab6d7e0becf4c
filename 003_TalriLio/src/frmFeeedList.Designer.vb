<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFeeedList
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFeeedList))
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tabFeed = New System.Windows.Forms.TabControl()
        Me.tabPageFeeds = New System.Windows.Forms.TabPage()
        Me.btnAddFeedToFeedList = New System.Windows.Forms.Button()
        Me.lblMill = New System.Windows.Forms.Label()
        Me.cboMillForMaster = New System.Windows.Forms.ComboBox()
        Me.grdMasterFeedbank = New System.Windows.Forms.DataGridView()
        Me.cboFeedTypes = New System.Windows.Forms.ComboBox()
        Me.txtSearchFor = New System.Windows.Forms.TextBox()
        Me.lblFeed_Type = New System.Windows.Forms.Label()
        Me.lblSearchFor = New System.Windows.Forms.Label()
        Me.grpInputOutput = New System.Windows.Forms.GroupBox()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblSelectFeedList = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.lblSelectedFeedList = New System.Windows.Forms.Label()
        Me.pnlNavigation = New System.Windows.Forms.Panel()
        Me.btnDeleteSelectedFeed = New System.Windows.Forms.Button()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.grdFeedDetails = New System.Windows.Forms.DataGridView()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuNewFeedList = New System.Windows.Forms.ToolStripButton()
        Me.mnuDelete = New System.Windows.Forms.ToolStripButton()
        Me.mnuCancel = New System.Windows.Forms.ToolStripButton()
        Me.tabFeed.SuspendLayout()
        Me.tabPageFeeds.SuspendLayout()
        CType(Me.grdMasterFeedbank, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpInputOutput.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlNavigation.SuspendLayout()
        CType(Me.grdFeedDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabFeed
        '
        Me.tabFeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tabFeed.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.tabFeed.Controls.Add(Me.tabPageFeeds)
        Me.tabFeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tabFeed.Location = New System.Drawing.Point(6, 15)
        Me.tabFeed.Name = "tabFeed"
        Me.tabFeed.SelectedIndex = 0
        Me.tabFeed.Size = New System.Drawing.Size(367, 575)
        Me.tabFeed.TabIndex = 0
        '
        'tabPageFeeds
        '
        Me.tabPageFeeds.Controls.Add(Me.btnAddFeedToFeedList)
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
        Me.tabPageFeeds.Size = New System.Drawing.Size(359, 546)
        Me.tabPageFeeds.TabIndex = 0
        Me.tabPageFeeds.Text = "View Master Feedbank"
        Me.tabPageFeeds.UseVisualStyleBackColor = True
        '
        'btnAddFeedToFeedList
        '
        Me.btnAddFeedToFeedList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAddFeedToFeedList.CausesValidation = False
        Me.btnAddFeedToFeedList.Enabled = False
        Me.btnAddFeedToFeedList.Image = CType(resources.GetObject("btnAddFeedToFeedList.Image"), System.Drawing.Image)
        Me.btnAddFeedToFeedList.Location = New System.Drawing.Point(9, 493)
        Me.btnAddFeedToFeedList.Name = "btnAddFeedToFeedList"
        Me.btnAddFeedToFeedList.Size = New System.Drawing.Size(42, 42)
        Me.btnAddFeedToFeedList.TabIndex = 8
        Me.btnAddFeedToFeedList.UseVisualStyleBackColor = True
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
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.AliceBlue
        Me.grdMasterFeedbank.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle14
        Me.grdMasterFeedbank.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle15.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle15.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle15.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle15.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMasterFeedbank.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle15
        Me.grdMasterFeedbank.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdMasterFeedbank.DefaultCellStyle = DataGridViewCellStyle7
        Me.grdMasterFeedbank.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdMasterFeedbank.Location = New System.Drawing.Point(9, 123)
        Me.grdMasterFeedbank.Name = "grdMasterFeedbank"
        Me.grdMasterFeedbank.RightToLeft = System.Windows.Forms.RightToLeft.No
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdMasterFeedbank.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.grdMasterFeedbank.RowHeadersVisible = False
        Me.grdMasterFeedbank.RowHeadersWidth = 10
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.White
        Me.grdMasterFeedbank.RowsDefaultCellStyle = DataGridViewCellStyle9
        Me.grdMasterFeedbank.Size = New System.Drawing.Size(344, 354)
        Me.grdMasterFeedbank.TabIndex = 7
        '
        'cboFeedTypes
        '
        Me.cboFeedTypes.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.cboFeedTypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFeedTypes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFeedTypes.FormattingEnabled = True
        Me.cboFeedTypes.Items.AddRange(New Object() {"ALL", "Energy Feeds", "Plant Proteins", "Grain Type Forages", "Hay Crop Forages", "Generic Min/Vits", "Fats", "Animal Proteins", "Commercial Proteins", "Commercial Fats", "Amino Acids", "Commercial Min/Vits", "Additives", "Tropical Energy ", "Tropical Proteins", "Tropical Grain Forage ", "Tropical Hay Crop Forages", "Composites"})
        Me.cboFeedTypes.Location = New System.Drawing.Point(110, 48)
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
        'grpInputOutput
        '
        Me.grpInputOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpInputOutput.Controls.Add(Me.tabFeed)
        Me.grpInputOutput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpInputOutput.Location = New System.Drawing.Point(403, 29)
        Me.grpInputOutput.Name = "grpInputOutput"
        Me.grpInputOutput.Size = New System.Drawing.Size(379, 596)
        Me.grpInputOutput.TabIndex = 3
        Me.grpInputOutput.TabStop = False
        Me.grpInputOutput.Text = "Master FeedBank Feeds"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 15)
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 640)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(794, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 3
        '
        'lblSelectFeedList
        '
        Me.lblSelectFeedList.AutoSize = True
        Me.lblSelectFeedList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFeedList.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFeedList.Location = New System.Drawing.Point(9, 19)
        Me.lblSelectFeedList.Name = "lblSelectFeedList"
        Me.lblSelectFeedList.Size = New System.Drawing.Size(109, 13)
        Me.lblSelectFeedList.TabIndex = 0
        Me.lblSelectFeedList.Text = "Select FeedList(s)"
        Me.lblSelectFeedList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnSelectFile)
        Me.GroupBox1.Controls.Add(Me.lblSelectedFeedList)
        Me.GroupBox1.Controls.Add(Me.pnlNavigation)
        Me.GroupBox1.Controls.Add(Me.btnClose)
        Me.GroupBox1.Controls.Add(Me.btnAccept)
        Me.GroupBox1.Controls.Add(Me.grdFeedDetails)
        Me.GroupBox1.Controls.Add(Me.lblSelectFeedList)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 29)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(387, 596)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.Location = New System.Drawing.Point(298, 19)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(35, 30)
        Me.btnSelectFile.TabIndex = 16
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'lblSelectedFeedList
        '
        Me.lblSelectedFeedList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSelectedFeedList.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedFeedList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedFeedList.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedFeedList.ForeColor = System.Drawing.Color.Black
        Me.lblSelectedFeedList.Location = New System.Drawing.Point(124, 19)
        Me.lblSelectedFeedList.Name = "lblSelectedFeedList"
        Me.lblSelectedFeedList.Size = New System.Drawing.Size(168, 42)
        Me.lblSelectedFeedList.TabIndex = 15
        '
        'pnlNavigation
        '
        Me.pnlNavigation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pnlNavigation.Controls.Add(Me.btnDeleteSelectedFeed)
        Me.pnlNavigation.Controls.Add(Me.btnLast)
        Me.pnlNavigation.Controls.Add(Me.btnNext)
        Me.pnlNavigation.Controls.Add(Me.btnPrevious)
        Me.pnlNavigation.Controls.Add(Me.btnFirst)
        Me.pnlNavigation.Location = New System.Drawing.Point(13, 548)
        Me.pnlNavigation.Name = "pnlNavigation"
        Me.pnlNavigation.Size = New System.Drawing.Size(212, 29)
        Me.pnlNavigation.TabIndex = 13
        '
        'btnDeleteSelectedFeed
        '
        Me.btnDeleteSelectedFeed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDeleteSelectedFeed.CausesValidation = False
        Me.btnDeleteSelectedFeed.Enabled = False
        Me.btnDeleteSelectedFeed.Image = CType(resources.GetObject("btnDeleteSelectedFeed.Image"), System.Drawing.Image)
        Me.btnDeleteSelectedFeed.Location = New System.Drawing.Point(153, 2)
        Me.btnDeleteSelectedFeed.Name = "btnDeleteSelectedFeed"
        Me.btnDeleteSelectedFeed.Size = New System.Drawing.Size(31, 24)
        Me.btnDeleteSelectedFeed.TabIndex = 15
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
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(327, 535)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 14
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Enabled = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(279, 535)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 12
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'grdFeedDetails
        '
        Me.grdFeedDetails.AllowUserToAddRows = False
        Me.grdFeedDetails.AllowUserToDeleteRows = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedDetails.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        Me.grdFeedDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdFeedDetails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.grdFeedDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedDetails.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedDetails.Location = New System.Drawing.Point(13, 88)
        Me.grdFeedDetails.MultiSelect = False
        Me.grdFeedDetails.Name = "grdFeedDetails"
        Me.grdFeedDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdFeedDetails.Size = New System.Drawing.Size(356, 429)
        Me.grdFeedDetails.TabIndex = 11
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewFeedList, Me.mnuDelete, Me.mnuCancel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(794, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.TabStop = True
        '
        'mnuNewFeedList
        '
        Me.mnuNewFeedList.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuNewFeedList.Image = CType(resources.GetObject("mnuNewFeedList.Image"), System.Drawing.Image)
        Me.mnuNewFeedList.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuNewFeedList.Name = "mnuNewFeedList"
        Me.mnuNewFeedList.Size = New System.Drawing.Size(23, 22)
        Me.mnuNewFeedList.Text = "New Composites"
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
        'mnuCancel
        '
        Me.mnuCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuCancel.Image = CType(resources.GetObject("mnuCancel.Image"), System.Drawing.Image)
        Me.mnuCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(23, 22)
        Me.mnuCancel.Text = "Cancel"
        '
        'frmFeeedList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(794, 660)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpInputOutput)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.Name = "frmFeeedList"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Feedlist Details"
        Me.tabFeed.ResumeLayout(False)
        Me.tabPageFeeds.ResumeLayout(False)
        Me.tabPageFeeds.PerformLayout()
        CType(Me.grdMasterFeedbank, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpInputOutput.ResumeLayout(False)
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlNavigation.ResumeLayout(False)
        CType(Me.grdFeedDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tabFeed As System.Windows.Forms.TabControl
    Friend WithEvents tabPageFeeds As System.Windows.Forms.TabPage
    Friend WithEvents btnAddFeedToFeedList As System.Windows.Forms.Button
    Friend WithEvents lblMill As System.Windows.Forms.Label
    Friend WithEvents cboMillForMaster As System.Windows.Forms.ComboBox
    Friend WithEvents grdMasterFeedbank As System.Windows.Forms.DataGridView
    Friend WithEvents cboFeedTypes As System.Windows.Forms.ComboBox
    Friend WithEvents txtSearchFor As System.Windows.Forms.TextBox
    Friend WithEvents lblFeed_Type As System.Windows.Forms.Label
    Friend WithEvents lblSearchFor As System.Windows.Forms.Label
    Friend WithEvents grpInputOutput As System.Windows.Forms.GroupBox
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblSelectFeedList As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlNavigation As System.Windows.Forms.Panel
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents grdFeedDetails As System.Windows.Forms.DataGridView
    Friend WithEvents btnDeleteSelectedFeed As System.Windows.Forms.Button
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents lblSelectedFeedList As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuNewFeedList As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripButton

End Class
