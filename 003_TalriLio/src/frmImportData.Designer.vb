<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportData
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportData))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpSelectFormat = New System.Windows.Forms.GroupBox()
        Me.optCSV = New System.Windows.Forms.RadioButton()
        Me.pnlMill = New System.Windows.Forms.Panel()
        Me.cboPriceUnit = New System.Windows.Forms.ComboBox()
        Me.lblPriceUnit = New System.Windows.Forms.Label()
        Me.btnSelectMappingFile = New System.Windows.Forms.Button()
        Me.lblSelectMappingFile = New System.Windows.Forms.Label()
        Me.lblMappingFile = New System.Windows.Forms.Label()
        Me.chklstMills = New System.Windows.Forms.CheckedListBox()
        Me.lblMills = New System.Windows.Forms.Label()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.pnlImportPrice = New System.Windows.Forms.Panel()
        Me.lblImportPriceFromXML = New System.Windows.Forms.Label()
        Me.chkImportPrice = New System.Windows.Forms.CheckBox()
        Me.pnlPrice = New System.Windows.Forms.Panel()
        Me.btnSelectPriceFile = New System.Windows.Forms.Button()
        Me.lblSelectedPricefile = New System.Windows.Forms.Label()
        Me.lblSelectPrice = New System.Windows.Forms.Label()
        Me.lblSelectType = New System.Windows.Forms.Label()
        Me.optXML = New System.Windows.Forms.RadioButton()
        Me.optXF1 = New System.Windows.Forms.RadioButton()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.lblSelectedFile = New System.Windows.Forms.Label()
        Me.lblSelectFile = New System.Windows.Forms.Label()
        Me.grpImportedData = New System.Windows.Forms.GroupBox()
        Me.btnViewLog = New System.Windows.Forms.Button()
        Me.chkMatchedWithImportFile = New System.Windows.Forms.CheckBox()
        Me.lblTransferToMills = New System.Windows.Forms.Label()
        Me.lnklblMissMatch = New System.Windows.Forms.LinkLabel()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblImportedFeeds = New System.Windows.Forms.Label()
        Me.grdFeedsImported = New System.Windows.Forms.DataGridView()
        Me.lblDisplayDate = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.optCSV_BMPrice = New System.Windows.Forms.RadioButton()
        Me.grpSelectFormat.SuspendLayout()
        Me.pnlMill.SuspendLayout()
        Me.pnlImportPrice.SuspendLayout()
        Me.pnlPrice.SuspendLayout()
        Me.grpImportedData.SuspendLayout()
        CType(Me.grdFeedsImported, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSelectFormat
        '
        Me.grpSelectFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSelectFormat.Controls.Add(Me.optCSV_BMPrice)
        Me.grpSelectFormat.Controls.Add(Me.optCSV)
        Me.grpSelectFormat.Controls.Add(Me.pnlMill)
        Me.grpSelectFormat.Controls.Add(Me.pnlImportPrice)
        Me.grpSelectFormat.Controls.Add(Me.pnlPrice)
        Me.grpSelectFormat.Controls.Add(Me.lblSelectType)
        Me.grpSelectFormat.Controls.Add(Me.optXML)
        Me.grpSelectFormat.Controls.Add(Me.optXF1)
        Me.grpSelectFormat.Controls.Add(Me.btnSelectFile)
        Me.grpSelectFormat.Controls.Add(Me.lblSelectedFile)
        Me.grpSelectFormat.Controls.Add(Me.lblSelectFile)
        Me.grpSelectFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSelectFormat.Location = New System.Drawing.Point(13, 7)
        Me.grpSelectFormat.Name = "grpSelectFormat"
        Me.grpSelectFormat.Size = New System.Drawing.Size(703, 304)
        Me.grpSelectFormat.TabIndex = 0
        Me.grpSelectFormat.TabStop = False
        Me.grpSelectFormat.Text = "Select Format"
        '
        'optCSV
        '
        Me.optCSV.Location = New System.Drawing.Point(435, 20)
        Me.optCSV.Name = "optCSV"
        Me.optCSV.Size = New System.Drawing.Size(72, 17)
        Me.optCSV.TabIndex = 8
        Me.optCSV.Text = "CSV"
        Me.optCSV.UseVisualStyleBackColor = True
        '
        'pnlMill
        '
        Me.pnlMill.Controls.Add(Me.cboPriceUnit)
        Me.pnlMill.Controls.Add(Me.lblPriceUnit)
        Me.pnlMill.Controls.Add(Me.btnSelectMappingFile)
        Me.pnlMill.Controls.Add(Me.lblSelectMappingFile)
        Me.pnlMill.Controls.Add(Me.lblMappingFile)
        Me.pnlMill.Controls.Add(Me.chklstMills)
        Me.pnlMill.Controls.Add(Me.lblMills)
        Me.pnlMill.Controls.Add(Me.btnLoad)
        Me.pnlMill.Location = New System.Drawing.Point(6, 141)
        Me.pnlMill.Name = "pnlMill"
        Me.pnlMill.Size = New System.Drawing.Size(690, 155)
        Me.pnlMill.TabIndex = 7
        '
        'cboPriceUnit
        '
        Me.cboPriceUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriceUnit.FormattingEnabled = True
        Me.cboPriceUnit.Location = New System.Drawing.Point(217, 9)
        Me.cboPriceUnit.Name = "cboPriceUnit"
        Me.cboPriceUnit.Size = New System.Drawing.Size(121, 21)
        Me.cboPriceUnit.TabIndex = 14
        '
        'lblPriceUnit
        '
        Me.lblPriceUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriceUnit.ForeColor = System.Drawing.Color.Black
        Me.lblPriceUnit.Location = New System.Drawing.Point(7, 9)
        Me.lblPriceUnit.Name = "lblPriceUnit"
        Me.lblPriceUnit.Size = New System.Drawing.Size(137, 18)
        Me.lblPriceUnit.TabIndex = 13
        Me.lblPriceUnit.Text = "Select File to Import"
        '
        'btnSelectMappingFile
        '
        Me.btnSelectMappingFile.Image = CType(resources.GetObject("btnSelectMappingFile.Image"), System.Drawing.Image)
        Me.btnSelectMappingFile.Location = New System.Drawing.Point(615, 40)
        Me.btnSelectMappingFile.Name = "btnSelectMappingFile"
        Me.btnSelectMappingFile.Size = New System.Drawing.Size(26, 23)
        Me.btnSelectMappingFile.TabIndex = 15
        Me.btnSelectMappingFile.UseVisualStyleBackColor = True
        '
        'lblSelectMappingFile
        '
        Me.lblSelectMappingFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectMappingFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectMappingFile.Location = New System.Drawing.Point(6, 40)
        Me.lblSelectMappingFile.Name = "lblSelectMappingFile"
        Me.lblSelectMappingFile.Size = New System.Drawing.Size(143, 42)
        Me.lblSelectMappingFile.TabIndex = 16
        Me.lblSelectMappingFile.Text = "Select Mapping File"
        '
        'lblMappingFile
        '
        Me.lblMappingFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblMappingFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMappingFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMappingFile.ForeColor = System.Drawing.Color.Black
        Me.lblMappingFile.Location = New System.Drawing.Point(216, 40)
        Me.lblMappingFile.Name = "lblMappingFile"
        Me.lblMappingFile.Size = New System.Drawing.Size(393, 38)
        Me.lblMappingFile.TabIndex = 18
        '
        'chklstMills
        '
        Me.chklstMills.CheckOnClick = True
        Me.chklstMills.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklstMills.FormattingEnabled = True
        Me.chklstMills.Location = New System.Drawing.Point(216, 86)
        Me.chklstMills.MultiColumn = True
        Me.chklstMills.Name = "chklstMills"
        Me.chklstMills.Size = New System.Drawing.Size(342, 64)
        Me.chklstMills.TabIndex = 19
        '
        'lblMills
        '
        Me.lblMills.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMills.ForeColor = System.Drawing.Color.Black
        Me.lblMills.Location = New System.Drawing.Point(6, 86)
        Me.lblMills.Name = "lblMills"
        Me.lblMills.Size = New System.Drawing.Size(121, 13)
        Me.lblMills.TabIndex = 17
        Me.lblMills.Text = "Show Mills"
        '
        'btnLoad
        '
        Me.btnLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.Location = New System.Drawing.Point(563, 126)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(77, 24)
        Me.btnLoad.TabIndex = 20
        Me.btnLoad.Text = "Load"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'pnlImportPrice
        '
        Me.pnlImportPrice.Controls.Add(Me.lblImportPriceFromXML)
        Me.pnlImportPrice.Controls.Add(Me.chkImportPrice)
        Me.pnlImportPrice.Location = New System.Drawing.Point(5, 302)
        Me.pnlImportPrice.Name = "pnlImportPrice"
        Me.pnlImportPrice.Size = New System.Drawing.Size(568, 51)
        Me.pnlImportPrice.TabIndex = 0
        Me.pnlImportPrice.TabStop = True
        '
        'lblImportPriceFromXML
        '
        Me.lblImportPriceFromXML.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportPriceFromXML.ForeColor = System.Drawing.Color.Black
        Me.lblImportPriceFromXML.Location = New System.Drawing.Point(6, 10)
        Me.lblImportPriceFromXML.Name = "lblImportPriceFromXML"
        Me.lblImportPriceFromXML.Size = New System.Drawing.Size(204, 17)
        Me.lblImportPriceFromXML.TabIndex = 6
        Me.lblImportPriceFromXML.Text = "Import Price From XML File"
        '
        'chkImportPrice
        '
        Me.chkImportPrice.AutoSize = True
        Me.chkImportPrice.Location = New System.Drawing.Point(216, 13)
        Me.chkImportPrice.Name = "chkImportPrice"
        Me.chkImportPrice.Size = New System.Drawing.Size(15, 14)
        Me.chkImportPrice.TabIndex = 7
        Me.chkImportPrice.UseVisualStyleBackColor = True
        '
        'pnlPrice
        '
        Me.pnlPrice.Controls.Add(Me.btnSelectPriceFile)
        Me.pnlPrice.Controls.Add(Me.lblSelectedPricefile)
        Me.pnlPrice.Controls.Add(Me.lblSelectPrice)
        Me.pnlPrice.Location = New System.Drawing.Point(5, 87)
        Me.pnlPrice.Name = "pnlPrice"
        Me.pnlPrice.Size = New System.Drawing.Size(691, 48)
        Me.pnlPrice.TabIndex = 6
        '
        'btnSelectPriceFile
        '
        Me.btnSelectPriceFile.Image = CType(resources.GetObject("btnSelectPriceFile.Image"), System.Drawing.Image)
        Me.btnSelectPriceFile.Location = New System.Drawing.Point(613, 8)
        Me.btnSelectPriceFile.Name = "btnSelectPriceFile"
        Me.btnSelectPriceFile.Size = New System.Drawing.Size(26, 23)
        Me.btnSelectPriceFile.TabIndex = 2
        Me.btnSelectPriceFile.UseVisualStyleBackColor = True
        '
        'lblSelectedPricefile
        '
        Me.lblSelectedPricefile.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedPricefile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedPricefile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedPricefile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectedPricefile.Location = New System.Drawing.Point(216, 8)
        Me.lblSelectedPricefile.Name = "lblSelectedPricefile"
        Me.lblSelectedPricefile.Size = New System.Drawing.Size(393, 36)
        Me.lblSelectedPricefile.TabIndex = 1
        '
        'lblSelectPrice
        '
        Me.lblSelectPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectPrice.ForeColor = System.Drawing.Color.Black
        Me.lblSelectPrice.Location = New System.Drawing.Point(6, 8)
        Me.lblSelectPrice.Name = "lblSelectPrice"
        Me.lblSelectPrice.Size = New System.Drawing.Size(204, 36)
        Me.lblSelectPrice.TabIndex = 0
        Me.lblSelectPrice.Text = "Select File to Import"
        '
        'lblSelectType
        '
        Me.lblSelectType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectType.ForeColor = System.Drawing.Color.Black
        Me.lblSelectType.Location = New System.Drawing.Point(11, 20)
        Me.lblSelectType.Name = "lblSelectType"
        Me.lblSelectType.Size = New System.Drawing.Size(121, 13)
        Me.lblSelectType.TabIndex = 0
        Me.lblSelectType.Text = "Select Type"
        '
        'optXML
        '
        Me.optXML.Location = New System.Drawing.Point(328, 20)
        Me.optXML.Name = "optXML"
        Me.optXML.Size = New System.Drawing.Size(72, 17)
        Me.optXML.TabIndex = 2
        Me.optXML.Text = "XML"
        Me.optXML.UseVisualStyleBackColor = True
        '
        'optXF1
        '
        Me.optXF1.Checked = True
        Me.optXF1.Location = New System.Drawing.Point(224, 20)
        Me.optXF1.Name = "optXF1"
        Me.optXF1.Size = New System.Drawing.Size(69, 17)
        Me.optXF1.TabIndex = 1
        Me.optXF1.TabStop = True
        Me.optXF1.Text = "XF1"
        Me.optXF1.UseVisualStyleBackColor = True
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.Location = New System.Drawing.Point(618, 49)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(26, 23)
        Me.btnSelectFile.TabIndex = 5
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'lblSelectedFile
        '
        Me.lblSelectedFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectedFile.Location = New System.Drawing.Point(221, 49)
        Me.lblSelectedFile.Name = "lblSelectedFile"
        Me.lblSelectedFile.Size = New System.Drawing.Size(393, 35)
        Me.lblSelectedFile.TabIndex = 4
        '
        'lblSelectFile
        '
        Me.lblSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFile.Location = New System.Drawing.Point(11, 49)
        Me.lblSelectFile.Name = "lblSelectFile"
        Me.lblSelectFile.Size = New System.Drawing.Size(193, 31)
        Me.lblSelectFile.TabIndex = 3
        Me.lblSelectFile.Text = "Select File to Import"
        '
        'grpImportedData
        '
        Me.grpImportedData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImportedData.Controls.Add(Me.btnViewLog)
        Me.grpImportedData.Controls.Add(Me.chkMatchedWithImportFile)
        Me.grpImportedData.Controls.Add(Me.lblTransferToMills)
        Me.grpImportedData.Controls.Add(Me.lnklblMissMatch)
        Me.grpImportedData.Controls.Add(Me.btnAccept)
        Me.grpImportedData.Controls.Add(Me.btnClearAll)
        Me.grpImportedData.Controls.Add(Me.btnClose)
        Me.grpImportedData.Controls.Add(Me.lblImportedFeeds)
        Me.grpImportedData.Controls.Add(Me.grdFeedsImported)
        Me.grpImportedData.Controls.Add(Me.lblDisplayDate)
        Me.grpImportedData.Controls.Add(Me.lblDate)
        Me.grpImportedData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpImportedData.Location = New System.Drawing.Point(13, 318)
        Me.grpImportedData.Name = "grpImportedData"
        Me.grpImportedData.Size = New System.Drawing.Size(703, 406)
        Me.grpImportedData.TabIndex = 1
        Me.grpImportedData.TabStop = False
        Me.grpImportedData.Text = "Import Data to Company Master Feedbank"
        '
        'btnViewLog
        '
        Me.btnViewLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLog.CausesValidation = False
        Me.btnViewLog.Image = CType(resources.GetObject("btnViewLog.Image"), System.Drawing.Image)
        Me.btnViewLog.Location = New System.Drawing.Point(512, 358)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(42, 42)
        Me.btnViewLog.TabIndex = 14
        Me.btnViewLog.UseVisualStyleBackColor = True
        '
        'chkMatchedWithImportFile
        '
        Me.chkMatchedWithImportFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkMatchedWithImportFile.AutoSize = True
        Me.chkMatchedWithImportFile.Location = New System.Drawing.Point(15, 355)
        Me.chkMatchedWithImportFile.Name = "chkMatchedWithImportFile"
        Me.chkMatchedWithImportFile.Size = New System.Drawing.Size(474, 17)
        Me.chkMatchedWithImportFile.TabIndex = 13
        Me.chkMatchedWithImportFile.Text = "Matched Master Feedbank Ingredient name with the import file ingredient name"
        Me.chkMatchedWithImportFile.UseVisualStyleBackColor = True
        '
        'lblTransferToMills
        '
        Me.lblTransferToMills.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTransferToMills.ForeColor = System.Drawing.Color.Black
        Me.lblTransferToMills.Location = New System.Drawing.Point(345, 45)
        Me.lblTransferToMills.Name = "lblTransferToMills"
        Me.lblTransferToMills.Size = New System.Drawing.Size(231, 21)
        Me.lblTransferToMills.TabIndex = 3
        Me.lblTransferToMills.Text = "Transfer to Master Feedbank Mills"
        '
        'lnklblMissMatch
        '
        Me.lnklblMissMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnklblMissMatch.AutoSize = True
        Me.lnklblMissMatch.Location = New System.Drawing.Point(12, 383)
        Me.lnklblMissMatch.Name = "lnklblMissMatch"
        Me.lnklblMissMatch.Size = New System.Drawing.Size(126, 13)
        Me.lnklblMissMatch.TabIndex = 8
        Me.lnklblMissMatch.TabStop = True
        Me.lnklblMissMatch.Text = "Match Missing Feeds"
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(608, 355)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 10
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.CausesValidation = False
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.Location = New System.Drawing.Point(560, 355)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(42, 42)
        Me.btnClearAll.TabIndex = 9
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(656, 355)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 11
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblImportedFeeds
        '
        Me.lblImportedFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportedFeeds.ForeColor = System.Drawing.Color.Black
        Me.lblImportedFeeds.Location = New System.Drawing.Point(11, 47)
        Me.lblImportedFeeds.Name = "lblImportedFeeds"
        Me.lblImportedFeeds.Size = New System.Drawing.Size(143, 17)
        Me.lblImportedFeeds.TabIndex = 2
        Me.lblImportedFeeds.Text = "Imported Feeds"
        '
        'grdFeedsImported
        '
        Me.grdFeedsImported.AllowUserToAddRows = False
        Me.grdFeedsImported.AllowUserToDeleteRows = False
        Me.grdFeedsImported.AllowUserToResizeColumns = False
        Me.grdFeedsImported.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedsImported.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFeedsImported.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdFeedsImported.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedsImported.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedsImported.Location = New System.Drawing.Point(11, 68)
        Me.grdFeedsImported.Name = "grdFeedsImported"
        Me.grdFeedsImported.RowHeadersVisible = False
        Me.grdFeedsImported.RowHeadersWidth = 10
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        Me.grdFeedsImported.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.grdFeedsImported.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedsImported.Size = New System.Drawing.Size(686, 278)
        Me.grdFeedsImported.TabIndex = 6
        '
        'lblDisplayDate
        '
        Me.lblDisplayDate.BackColor = System.Drawing.SystemColors.Control
        Me.lblDisplayDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDisplayDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplayDate.ForeColor = System.Drawing.Color.Black
        Me.lblDisplayDate.Location = New System.Drawing.Point(154, 25)
        Me.lblDisplayDate.Name = "lblDisplayDate"
        Me.lblDisplayDate.Size = New System.Drawing.Size(148, 22)
        Me.lblDisplayDate.TabIndex = 1
        '
        'lblDate
        '
        Me.lblDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDate.ForeColor = System.Drawing.Color.Black
        Me.lblDate.Location = New System.Drawing.Point(11, 23)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(77, 13)
        Me.lblDate.TabIndex = 0
        Me.lblDate.Text = "Date"
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 729)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(721, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 2
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(111, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'optCSV_BMPrice
        '
        Me.optCSV_BMPrice.Location = New System.Drawing.Point(542, 20)
        Me.optCSV_BMPrice.Name = "optCSV_BMPrice"
        Me.optCSV_BMPrice.Size = New System.Drawing.Size(72, 17)
        Me.optCSV_BMPrice.TabIndex = 9
        Me.optCSV_BMPrice.Text = "CSV 2"
        Me.optCSV_BMPrice.UseVisualStyleBackColor = True
        '
        'frmImportData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(721, 749)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpImportedData)
        Me.Controls.Add(Me.grpSelectFormat)
        Me.KeyPreview = True
        Me.Name = "frmImportData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import  Data"
        Me.grpSelectFormat.ResumeLayout(False)
        Me.pnlMill.ResumeLayout(False)
        Me.pnlImportPrice.ResumeLayout(False)
        Me.pnlImportPrice.PerformLayout()
        Me.pnlPrice.ResumeLayout(False)
        Me.grpImportedData.ResumeLayout(False)
        Me.grpImportedData.PerformLayout()
        CType(Me.grdFeedsImported, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSelectFormat As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectFile As System.Windows.Forms.Label
    Friend WithEvents lblSelectedFile As System.Windows.Forms.Label
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents grpImportedData As System.Windows.Forms.GroupBox
    Friend WithEvents lblDisplayDate As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents grdFeedsImported As System.Windows.Forms.DataGridView
    Friend WithEvents lblImportedFeeds As System.Windows.Forms.Label
    Friend WithEvents lblTransferToMills As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents lnklblMissMatch As System.Windows.Forms.LinkLabel
    Friend WithEvents optXML As System.Windows.Forms.RadioButton
    Friend WithEvents optXF1 As System.Windows.Forms.RadioButton
    Friend WithEvents lblSelectType As System.Windows.Forms.Label
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlPrice As System.Windows.Forms.Panel
    Friend WithEvents btnSelectPriceFile As System.Windows.Forms.Button
    Friend WithEvents lblSelectedPricefile As System.Windows.Forms.Label
    Friend WithEvents lblSelectPrice As System.Windows.Forms.Label
    Friend WithEvents pnlImportPrice As System.Windows.Forms.Panel
    Friend WithEvents lblImportPriceFromXML As System.Windows.Forms.Label
    Friend WithEvents chkImportPrice As System.Windows.Forms.CheckBox
    Friend WithEvents chkMatchedWithImportFile As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMill As System.Windows.Forms.Panel
    Friend WithEvents cboPriceUnit As System.Windows.Forms.ComboBox
    Friend WithEvents lblPriceUnit As System.Windows.Forms.Label
    Friend WithEvents btnSelectMappingFile As System.Windows.Forms.Button
    Friend WithEvents lblSelectMappingFile As System.Windows.Forms.Label
    Friend WithEvents lblMappingFile As System.Windows.Forms.Label
    Friend WithEvents chklstMills As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblMills As System.Windows.Forms.Label
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents optCSV As System.Windows.Forms.RadioButton
    Friend WithEvents btnViewLog As System.Windows.Forms.Button
    Friend WithEvents optCSV_BMPrice As System.Windows.Forms.RadioButton
End Class
