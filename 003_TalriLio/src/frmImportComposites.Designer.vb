<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportComposites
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportComposites))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.lblSelectedFileForImport = New System.Windows.Forms.Label()
        Me.lblSelectFile = New System.Windows.Forms.Label()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnUnSelectAll = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lnkMissingFeeds = New System.Windows.Forms.LinkLabel()
        Me.grpImportedFeeds = New System.Windows.Forms.GroupBox()
        Me.grdFeedsImported = New System.Windows.Forms.DataGridView()
        Me.btnShowLog = New System.Windows.Forms.Button()
        Me.lblSelectType = New System.Windows.Forms.Label()
        Me.optXML = New System.Windows.Forms.RadioButton()
        Me.optXF1 = New System.Windows.Forms.RadioButton()
        Me.pnlPrice = New System.Windows.Forms.Panel()
        Me.cboPriceUnit = New System.Windows.Forms.ComboBox()
        Me.lblPriceUnit = New System.Windows.Forms.Label()
        Me.btnSelectPriceFile = New System.Windows.Forms.Button()
        Me.lblSelectedPricefile = New System.Windows.Forms.Label()
        Me.lblSelectPrice = New System.Windows.Forms.Label()
        Me.lnkMatchinFeed = New System.Windows.Forms.LinkLabel()
        Me.chkImportPrices = New System.Windows.Forms.CheckBox()
        Me.optBMXML = New System.Windows.Forms.RadioButton()
        Me.optXMLAsFed = New System.Windows.Forms.RadioButton()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.oStatusStrip.SuspendLayout()
        Me.grpImportedFeeds.SuspendLayout()
        CType(Me.grdFeedsImported, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPrice.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.Location = New System.Drawing.Point(662, 49)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(25, 23)
        Me.btnSelectFile.TabIndex = 7
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'lblSelectedFileForImport
        '
        Me.lblSelectedFileForImport.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedFileForImport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedFileForImport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedFileForImport.ForeColor = System.Drawing.Color.Black
        Me.lblSelectedFileForImport.Location = New System.Drawing.Point(262, 48)
        Me.lblSelectedFileForImport.Name = "lblSelectedFileForImport"
        Me.lblSelectedFileForImport.Size = New System.Drawing.Size(383, 52)
        Me.lblSelectedFileForImport.TabIndex = 6
        '
        'lblSelectFile
        '
        Me.lblSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFile.Location = New System.Drawing.Point(12, 49)
        Me.lblSelectFile.Name = "lblSelectFile"
        Me.lblSelectFile.Size = New System.Drawing.Size(244, 23)
        Me.lblSelectFile.TabIndex = 5
        Me.lblSelectFile.Text = "Select XML File to Import"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectAll.CausesValidation = False
        Me.btnSelectAll.Image = CType(resources.GetObject("btnSelectAll.Image"), System.Drawing.Image)
        Me.btnSelectAll.Location = New System.Drawing.Point(507, 522)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(42, 42)
        Me.btnSelectAll.TabIndex = 14
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnUnSelectAll
        '
        Me.btnUnSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUnSelectAll.CausesValidation = False
        Me.btnUnSelectAll.Image = CType(resources.GetObject("btnUnSelectAll.Image"), System.Drawing.Image)
        Me.btnUnSelectAll.Location = New System.Drawing.Point(555, 522)
        Me.btnUnSelectAll.Name = "btnUnSelectAll"
        Me.btnUnSelectAll.Size = New System.Drawing.Size(42, 42)
        Me.btnUnSelectAll.TabIndex = 15
        Me.btnUnSelectAll.UseVisualStyleBackColor = True
        '
        'btnImport
        '
        Me.btnImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImport.CausesValidation = False
        Me.btnImport.Image = CType(resources.GetObject("btnImport.Image"), System.Drawing.Image)
        Me.btnImport.Location = New System.Drawing.Point(603, 522)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(42, 42)
        Me.btnImport.TabIndex = 16
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(651, 522)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 17
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 576)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(699, 22)
        Me.oStatusStrip.TabIndex = 14
        Me.oStatusStrip.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(120, 17)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'lnkMissingFeeds
        '
        Me.lnkMissingFeeds.AutoSize = True
        Me.lnkMissingFeeds.Location = New System.Drawing.Point(16, 522)
        Me.lnkMissingFeeds.Name = "lnkMissingFeeds"
        Me.lnkMissingFeeds.Size = New System.Drawing.Size(107, 13)
        Me.lnkMissingFeeds.TabIndex = 11
        Me.lnkMissingFeeds.TabStop = True
        Me.lnkMissingFeeds.Text = "Match Missing Feeds"
        '
        'grpImportedFeeds
        '
        Me.grpImportedFeeds.Controls.Add(Me.grdFeedsImported)
        Me.grpImportedFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpImportedFeeds.Location = New System.Drawing.Point(12, 150)
        Me.grpImportedFeeds.Name = "grpImportedFeeds"
        Me.grpImportedFeeds.Size = New System.Drawing.Size(681, 361)
        Me.grpImportedFeeds.TabIndex = 10
        Me.grpImportedFeeds.TabStop = False
        Me.grpImportedFeeds.Text = "GroupBox1"
        '
        'grdFeedsImported
        '
        Me.grdFeedsImported.AllowUserToAddRows = False
        Me.grdFeedsImported.AllowUserToDeleteRows = False
        Me.grdFeedsImported.AllowUserToResizeColumns = False
        Me.grdFeedsImported.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedsImported.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFeedsImported.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedsImported.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedsImported.Location = New System.Drawing.Point(6, 19)
        Me.grdFeedsImported.Name = "grdFeedsImported"
        Me.grdFeedsImported.RowHeadersVisible = False
        Me.grdFeedsImported.RowHeadersWidth = 10
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        Me.grdFeedsImported.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.grdFeedsImported.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedsImported.Size = New System.Drawing.Size(668, 336)
        Me.grdFeedsImported.TabIndex = 0
        '
        'btnShowLog
        '
        Me.btnShowLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShowLog.CausesValidation = False
        Me.btnShowLog.Image = CType(resources.GetObject("btnShowLog.Image"), System.Drawing.Image)
        Me.btnShowLog.Location = New System.Drawing.Point(459, 522)
        Me.btnShowLog.Name = "btnShowLog"
        Me.btnShowLog.Size = New System.Drawing.Size(42, 42)
        Me.btnShowLog.TabIndex = 13
        Me.btnShowLog.UseVisualStyleBackColor = True
        '
        'lblSelectType
        '
        Me.lblSelectType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectType.ForeColor = System.Drawing.Color.Black
        Me.lblSelectType.Location = New System.Drawing.Point(13, 18)
        Me.lblSelectType.Name = "lblSelectType"
        Me.lblSelectType.Size = New System.Drawing.Size(121, 13)
        Me.lblSelectType.TabIndex = 0
        Me.lblSelectType.Text = "Select Type"
        '
        'optXML
        '
        Me.optXML.Location = New System.Drawing.Point(338, 18)
        Me.optXML.Name = "optXML"
        Me.optXML.Size = New System.Drawing.Size(112, 17)
        Me.optXML.TabIndex = 2
        Me.optXML.Text = "Format XML"
        Me.optXML.UseVisualStyleBackColor = True
        '
        'optXF1
        '
        Me.optXF1.Checked = True
        Me.optXF1.Location = New System.Drawing.Point(263, 18)
        Me.optXF1.Name = "optXF1"
        Me.optXF1.Size = New System.Drawing.Size(69, 17)
        Me.optXF1.TabIndex = 1
        Me.optXF1.TabStop = True
        Me.optXF1.Text = "XF1"
        Me.optXF1.UseVisualStyleBackColor = True
        '
        'pnlPrice
        '
        Me.pnlPrice.Controls.Add(Me.cboPriceUnit)
        Me.pnlPrice.Controls.Add(Me.lblPriceUnit)
        Me.pnlPrice.Controls.Add(Me.btnSelectPriceFile)
        Me.pnlPrice.Controls.Add(Me.lblSelectedPricefile)
        Me.pnlPrice.Controls.Add(Me.lblSelectPrice)
        Me.pnlPrice.Location = New System.Drawing.Point(6, 103)
        Me.pnlPrice.Name = "pnlPrice"
        Me.pnlPrice.Size = New System.Drawing.Size(398, 41)
        Me.pnlPrice.TabIndex = 8
        '
        'cboPriceUnit
        '
        Me.cboPriceUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriceUnit.FormattingEnabled = True
        Me.cboPriceUnit.Location = New System.Drawing.Point(256, 3)
        Me.cboPriceUnit.Name = "cboPriceUnit"
        Me.cboPriceUnit.Size = New System.Drawing.Size(121, 21)
        Me.cboPriceUnit.TabIndex = 1
        '
        'lblPriceUnit
        '
        Me.lblPriceUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriceUnit.ForeColor = System.Drawing.Color.Black
        Me.lblPriceUnit.Location = New System.Drawing.Point(10, 6)
        Me.lblPriceUnit.Name = "lblPriceUnit"
        Me.lblPriceUnit.Size = New System.Drawing.Size(137, 18)
        Me.lblPriceUnit.TabIndex = 0
        Me.lblPriceUnit.Text = "Pricing Unit"
        '
        'btnSelectPriceFile
        '
        Me.btnSelectPriceFile.Image = CType(resources.GetObject("btnSelectPriceFile.Image"), System.Drawing.Image)
        Me.btnSelectPriceFile.Location = New System.Drawing.Point(656, 37)
        Me.btnSelectPriceFile.Name = "btnSelectPriceFile"
        Me.btnSelectPriceFile.Size = New System.Drawing.Size(25, 23)
        Me.btnSelectPriceFile.TabIndex = 2
        Me.btnSelectPriceFile.UseVisualStyleBackColor = True
        Me.btnSelectPriceFile.Visible = False
        '
        'lblSelectedPricefile
        '
        Me.lblSelectedPricefile.BackColor = System.Drawing.SystemColors.Control
        Me.lblSelectedPricefile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSelectedPricefile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedPricefile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectedPricefile.Location = New System.Drawing.Point(256, 36)
        Me.lblSelectedPricefile.Name = "lblSelectedPricefile"
        Me.lblSelectedPricefile.Size = New System.Drawing.Size(383, 36)
        Me.lblSelectedPricefile.TabIndex = 1
        Me.lblSelectedPricefile.Visible = False
        '
        'lblSelectPrice
        '
        Me.lblSelectPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectPrice.ForeColor = System.Drawing.Color.Black
        Me.lblSelectPrice.Location = New System.Drawing.Point(10, 42)
        Me.lblSelectPrice.Name = "lblSelectPrice"
        Me.lblSelectPrice.Size = New System.Drawing.Size(243, 31)
        Me.lblSelectPrice.TabIndex = 0
        Me.lblSelectPrice.Text = "Select File to Import"
        Me.lblSelectPrice.Visible = False
        '
        'lnkMatchinFeed
        '
        Me.lnkMatchinFeed.AutoSize = True
        Me.lnkMatchinFeed.Location = New System.Drawing.Point(16, 551)
        Me.lnkMatchinFeed.Name = "lnkMatchinFeed"
        Me.lnkMatchinFeed.Size = New System.Drawing.Size(152, 13)
        Me.lnkMatchinFeed.TabIndex = 12
        Me.lnkMatchinFeed.TabStop = True
        Me.lnkMatchinFeed.Text = "Matching Feeds with blank Mill"
        '
        'chkImportPrices
        '
        Me.chkImportPrices.AutoSize = True
        Me.chkImportPrices.Checked = True
        Me.chkImportPrices.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkImportPrices.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkImportPrices.Location = New System.Drawing.Point(410, 106)
        Me.chkImportPrices.Name = "chkImportPrices"
        Me.chkImportPrices.Size = New System.Drawing.Size(100, 17)
        Me.chkImportPrices.TabIndex = 9
        Me.chkImportPrices.Text = "Import Prices"
        Me.chkImportPrices.UseVisualStyleBackColor = True
        '
        'optBMXML
        '
        Me.optBMXML.Location = New System.Drawing.Point(459, 18)
        Me.optBMXML.Name = "optBMXML"
        Me.optBMXML.Size = New System.Drawing.Size(93, 17)
        Me.optBMXML.TabIndex = 3
        Me.optBMXML.Text = "BM XML"
        Me.optBMXML.UseVisualStyleBackColor = True
        '
        'optXMLAsFed
        '
        Me.optXMLAsFed.Location = New System.Drawing.Point(569, 18)
        Me.optXMLAsFed.Name = "optXMLAsFed"
        Me.optXMLAsFed.Size = New System.Drawing.Size(124, 17)
        Me.optXMLAsFed.TabIndex = 4
        Me.optXMLAsFed.Text = "XML As Fed"
        Me.optXMLAsFed.UseVisualStyleBackColor = True
        '
        'btnLoad
        '
        Me.btnLoad.Image = CType(resources.GetObject("btnLoad.Image"), System.Drawing.Image)
        Me.btnLoad.Location = New System.Drawing.Point(662, 78)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(25, 23)
        Me.btnLoad.TabIndex = 18
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'frmImportComposites
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(699, 598)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.optXMLAsFed)
        Me.Controls.Add(Me.optBMXML)
        Me.Controls.Add(Me.chkImportPrices)
        Me.Controls.Add(Me.lnkMatchinFeed)
        Me.Controls.Add(Me.lblSelectType)
        Me.Controls.Add(Me.optXML)
        Me.Controls.Add(Me.optXF1)
        Me.Controls.Add(Me.btnShowLog)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.grpImportedFeeds)
        Me.Controls.Add(Me.btnUnSelectAll)
        Me.Controls.Add(Me.lnkMissingFeeds)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSelectFile)
        Me.Controls.Add(Me.lblSelectedFileForImport)
        Me.Controls.Add(Me.lblSelectFile)
        Me.Controls.Add(Me.pnlPrice)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportComposites"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Composites"
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.grpImportedFeeds.ResumeLayout(False)
        CType(Me.grdFeedsImported, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPrice.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents lblSelectedFileForImport As System.Windows.Forms.Label
    Friend WithEvents lblSelectFile As System.Windows.Forms.Label
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnUnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lnkMissingFeeds As System.Windows.Forms.LinkLabel
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents grpImportedFeeds As System.Windows.Forms.GroupBox
    Friend WithEvents grdFeedsImported As System.Windows.Forms.DataGridView
    Friend WithEvents btnShowLog As System.Windows.Forms.Button
    Friend WithEvents lblSelectType As System.Windows.Forms.Label
    Friend WithEvents optXML As System.Windows.Forms.RadioButton
    Friend WithEvents optXF1 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlPrice As System.Windows.Forms.Panel
    Friend WithEvents cboPriceUnit As System.Windows.Forms.ComboBox
    Friend WithEvents lblPriceUnit As System.Windows.Forms.Label
    Friend WithEvents btnSelectPriceFile As System.Windows.Forms.Button
    Friend WithEvents lblSelectedPricefile As System.Windows.Forms.Label
    Friend WithEvents lblSelectPrice As System.Windows.Forms.Label
    Friend WithEvents lnkMatchinFeed As System.Windows.Forms.LinkLabel
    Friend WithEvents chkImportPrices As System.Windows.Forms.CheckBox
    Friend WithEvents optBMXML As System.Windows.Forms.RadioButton
    Friend WithEvents optXMLAsFed As System.Windows.Forms.RadioButton
    Friend WithEvents btnLoad As System.Windows.Forms.Button
End Class
