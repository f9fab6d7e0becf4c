<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSingleMillImportPriceCSV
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSingleMillImportPriceCSV))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpImportedData = New System.Windows.Forms.GroupBox()
        Me.lblSelectedMill = New System.Windows.Forms.Label()
        Me.btnViewLog = New System.Windows.Forms.Button()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblImportedFeeds = New System.Windows.Forms.Label()
        Me.grdFeedPriceImported = New System.Windows.Forms.DataGridView()
        Me.FeedName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Price = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblDisplayDate = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.grpSelectFormat = New System.Windows.Forms.GroupBox()
        Me.lblPriceUnit = New System.Windows.Forms.Label()
        Me.cboPriceUnit = New System.Windows.Forms.ComboBox()
        Me.cboMills = New System.Windows.Forms.ComboBox()
        Me.lblSelectMill = New System.Windows.Forms.Label()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.lblSelectedFile = New System.Windows.Forms.Label()
        Me.lblSelectFile = New System.Windows.Forms.Label()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpImportedData.SuspendLayout()
        CType(Me.grdFeedPriceImported, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpSelectFormat.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpImportedData
        '
        Me.grpImportedData.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpImportedData.Controls.Add(Me.lblSelectedMill)
        Me.grpImportedData.Controls.Add(Me.btnViewLog)
        Me.grpImportedData.Controls.Add(Me.btnAccept)
        Me.grpImportedData.Controls.Add(Me.btnClearAll)
        Me.grpImportedData.Controls.Add(Me.btnClose)
        Me.grpImportedData.Controls.Add(Me.lblImportedFeeds)
        Me.grpImportedData.Controls.Add(Me.grdFeedPriceImported)
        Me.grpImportedData.Controls.Add(Me.lblDisplayDate)
        Me.grpImportedData.Controls.Add(Me.lblDate)
        Me.grpImportedData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpImportedData.Location = New System.Drawing.Point(12, 193)
        Me.grpImportedData.Name = "grpImportedData"
        Me.grpImportedData.Size = New System.Drawing.Size(661, 315)
        Me.grpImportedData.TabIndex = 3
        Me.grpImportedData.TabStop = False
        Me.grpImportedData.Text = "Import Price to Company Master Feedbank"
        '
        'lblSelectedMill
        '
        Me.lblSelectedMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectedMill.ForeColor = System.Drawing.Color.Black
        Me.lblSelectedMill.Location = New System.Drawing.Point(364, 48)
        Me.lblSelectedMill.Name = "lblSelectedMill"
        Me.lblSelectedMill.Size = New System.Drawing.Size(196, 17)
        Me.lblSelectedMill.TabIndex = 15
        Me.lblSelectedMill.Text = "Transfer Prices To Selected Mill"
        '
        'btnViewLog
        '
        Me.btnViewLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnViewLog.CausesValidation = False
        Me.btnViewLog.Enabled = False
        Me.btnViewLog.Image = CType(resources.GetObject("btnViewLog.Image"), System.Drawing.Image)
        Me.btnViewLog.Location = New System.Drawing.Point(470, 267)
        Me.btnViewLog.Name = "btnViewLog"
        Me.btnViewLog.Size = New System.Drawing.Size(42, 42)
        Me.btnViewLog.TabIndex = 14
        Me.btnViewLog.UseVisualStyleBackColor = True
        Me.btnViewLog.Visible = False
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Enabled = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(566, 264)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 10
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.CausesValidation = False
        Me.btnClearAll.Enabled = False
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.Location = New System.Drawing.Point(518, 264)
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
        Me.btnClose.Location = New System.Drawing.Point(614, 264)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 11
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblImportedFeeds
        '
        Me.lblImportedFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblImportedFeeds.ForeColor = System.Drawing.Color.Black
        Me.lblImportedFeeds.Location = New System.Drawing.Point(11, 48)
        Me.lblImportedFeeds.Name = "lblImportedFeeds"
        Me.lblImportedFeeds.Size = New System.Drawing.Size(143, 17)
        Me.lblImportedFeeds.TabIndex = 2
        Me.lblImportedFeeds.Text = "Imported Feeds"
        '
        'grdFeedPriceImported
        '
        Me.grdFeedPriceImported.AllowUserToAddRows = False
        Me.grdFeedPriceImported.AllowUserToDeleteRows = False
        Me.grdFeedPriceImported.AllowUserToResizeColumns = False
        Me.grdFeedPriceImported.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedPriceImported.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFeedPriceImported.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdFeedPriceImported.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedPriceImported.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FeedName, Me.Price})
        Me.grdFeedPriceImported.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedPriceImported.Location = New System.Drawing.Point(11, 68)
        Me.grdFeedPriceImported.Name = "grdFeedPriceImported"
        Me.grdFeedPriceImported.RowHeadersVisible = False
        Me.grdFeedPriceImported.RowHeadersWidth = 10
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.White
        Me.grdFeedPriceImported.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.grdFeedPriceImported.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedPriceImported.Size = New System.Drawing.Size(644, 190)
        Me.grdFeedPriceImported.TabIndex = 6
        '
        'FeedName
        '
        Me.FeedName.HeaderText = "FeedName"
        Me.FeedName.Name = "FeedName"
        '
        'Price
        '
        Me.Price.HeaderText = "Price"
        Me.Price.Name = "Price"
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
        'grpSelectFormat
        '
        Me.grpSelectFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSelectFormat.Controls.Add(Me.lblPriceUnit)
        Me.grpSelectFormat.Controls.Add(Me.cboPriceUnit)
        Me.grpSelectFormat.Controls.Add(Me.cboMills)
        Me.grpSelectFormat.Controls.Add(Me.lblSelectMill)
        Me.grpSelectFormat.Controls.Add(Me.btnLoad)
        Me.grpSelectFormat.Controls.Add(Me.btnSelectFile)
        Me.grpSelectFormat.Controls.Add(Me.lblSelectedFile)
        Me.grpSelectFormat.Controls.Add(Me.lblSelectFile)
        Me.grpSelectFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSelectFormat.Location = New System.Drawing.Point(12, 12)
        Me.grpSelectFormat.Name = "grpSelectFormat"
        Me.grpSelectFormat.Size = New System.Drawing.Size(661, 175)
        Me.grpSelectFormat.TabIndex = 2
        Me.grpSelectFormat.TabStop = False
        Me.grpSelectFormat.Text = "Select File To Import"
        '
        'lblPriceUnit
        '
        Me.lblPriceUnit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPriceUnit.ForeColor = System.Drawing.Color.Black
        Me.lblPriceUnit.Location = New System.Drawing.Point(11, 106)
        Me.lblPriceUnit.Name = "lblPriceUnit"
        Me.lblPriceUnit.Size = New System.Drawing.Size(137, 18)
        Me.lblPriceUnit.TabIndex = 22
        Me.lblPriceUnit.Text = "Select Pricing Unit"
        '
        'cboPriceUnit
        '
        Me.cboPriceUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPriceUnit.FormattingEnabled = True
        Me.cboPriceUnit.Location = New System.Drawing.Point(221, 106)
        Me.cboPriceUnit.Name = "cboPriceUnit"
        Me.cboPriceUnit.Size = New System.Drawing.Size(121, 21)
        Me.cboPriceUnit.TabIndex = 21
        '
        'cboMills
        '
        Me.cboMills.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMills.FormattingEnabled = True
        Me.cboMills.Location = New System.Drawing.Point(221, 19)
        Me.cboMills.Name = "cboMills"
        Me.cboMills.Size = New System.Drawing.Size(121, 21)
        Me.cboMills.TabIndex = 14
        '
        'lblSelectMill
        '
        Me.lblSelectMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectMill.ForeColor = System.Drawing.Color.Black
        Me.lblSelectMill.Location = New System.Drawing.Point(11, 22)
        Me.lblSelectMill.Name = "lblSelectMill"
        Me.lblSelectMill.Size = New System.Drawing.Size(137, 18)
        Me.lblSelectMill.TabIndex = 13
        Me.lblSelectMill.Text = "Select Mill"
        '
        'btnLoad
        '
        Me.btnLoad.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLoad.Location = New System.Drawing.Point(221, 145)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(77, 24)
        Me.btnLoad.TabIndex = 20
        Me.btnLoad.Text = "Load"
        Me.btnLoad.UseVisualStyleBackColor = True
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.Location = New System.Drawing.Point(620, 54)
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
        Me.lblSelectedFile.Location = New System.Drawing.Point(221, 53)
        Me.lblSelectedFile.Name = "lblSelectedFile"
        Me.lblSelectedFile.Size = New System.Drawing.Size(393, 35)
        Me.lblSelectedFile.TabIndex = 4
        '
        'lblSelectFile
        '
        Me.lblSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFile.Location = New System.Drawing.Point(11, 54)
        Me.lblSelectFile.Name = "lblSelectFile"
        Me.lblSelectFile.Size = New System.Drawing.Size(193, 31)
        Me.lblSelectFile.TabIndex = 3
        Me.lblSelectFile.Text = "Select File to Import"
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 513)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(685, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 4
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(111, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'frmSingleMillImportPriceCSV
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(685, 533)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpImportedData)
        Me.Controls.Add(Me.grpSelectFormat)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSingleMillImportPriceCSV"
        Me.ShowInTaskbar = False
        Me.Text = "Single Mill Import Price CSV"
        Me.grpImportedData.ResumeLayout(False)
        CType(Me.grdFeedPriceImported, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpSelectFormat.ResumeLayout(False)
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpImportedData As System.Windows.Forms.GroupBox
    Friend WithEvents btnViewLog As System.Windows.Forms.Button
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblImportedFeeds As System.Windows.Forms.Label
    Friend WithEvents grdFeedPriceImported As System.Windows.Forms.DataGridView
    Friend WithEvents lblDisplayDate As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents grpSelectFormat As System.Windows.Forms.GroupBox
    Friend WithEvents cboMills As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectMill As System.Windows.Forms.Label
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents lblSelectedFile As System.Windows.Forms.Label
    Friend WithEvents lblSelectFile As System.Windows.Forms.Label
    Friend WithEvents FeedName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Price As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblPriceUnit As System.Windows.Forms.Label
    Friend WithEvents cboPriceUnit As System.Windows.Forms.ComboBox
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSelectedMill As System.Windows.Forms.Label
End Class
