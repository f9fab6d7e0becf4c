<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetComponents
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetComponents))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpFeedComponentMapping = New System.Windows.Forms.GroupBox()
        Me.grdComponentMap = New System.Windows.Forms.DataGridView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.oToolStrip = New System.Windows.Forms.ToolStrip()
        Me.tsbSaveMapping = New System.Windows.Forms.ToolStripButton()
        Me.tsbClearMapping = New System.Windows.Forms.ToolStripButton()
        Me.tsbPrintMapping = New System.Windows.Forms.ToolStripButton()
        Me.grpMappingSettings = New System.Windows.Forms.GroupBox()
        Me.lblSelectFile = New System.Windows.Forms.Label()
        Me.btnSelectSetup = New System.Windows.Forms.Button()
        Me.lblFilePath = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpFeedComponentMapping.SuspendLayout()
        CType(Me.grdComponentMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.oStatusStrip.SuspendLayout()
        Me.oToolStrip.SuspendLayout()
        Me.grpMappingSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFeedComponentMapping
        '
        Me.grpFeedComponentMapping.Controls.Add(Me.grdComponentMap)
        Me.grpFeedComponentMapping.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFeedComponentMapping.Location = New System.Drawing.Point(12, 113)
        Me.grpFeedComponentMapping.Name = "grpFeedComponentMapping"
        Me.grpFeedComponentMapping.Size = New System.Drawing.Size(613, 466)
        Me.grpFeedComponentMapping.TabIndex = 2
        Me.grpFeedComponentMapping.TabStop = False
        Me.grpFeedComponentMapping.Text = "Feed Component Mapping"
        '
        'grdComponentMap
        '
        Me.grdComponentMap.AllowUserToAddRows = False
        Me.grdComponentMap.AllowUserToDeleteRows = False
        Me.grdComponentMap.AllowUserToOrderColumns = True
        Me.grdComponentMap.AllowUserToResizeColumns = False
        Me.grdComponentMap.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdComponentMap.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdComponentMap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdComponentMap.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdComponentMap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdComponentMap.Cursor = System.Windows.Forms.Cursors.Default
        Me.grdComponentMap.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdComponentMap.Location = New System.Drawing.Point(6, 19)
        Me.grdComponentMap.Name = "grdComponentMap"
        Me.grdComponentMap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grdComponentMap.RowHeadersVisible = False
        Me.grdComponentMap.RowHeadersWidth = 10
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        Me.grdComponentMap.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.grdComponentMap.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdComponentMap.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.grdComponentMap.Size = New System.Drawing.Size(601, 441)
        Me.grdComponentMap.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(583, 592)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 3
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 637)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(637, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 4
        '
        'oToolStrip
        '
        Me.oToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbSaveMapping, Me.tsbClearMapping, Me.tsbPrintMapping})
        Me.oToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.oToolStrip.Name = "oToolStrip"
        Me.oToolStrip.Size = New System.Drawing.Size(637, 25)
        Me.oToolStrip.TabIndex = 0
        Me.oToolStrip.TabStop = True
        Me.oToolStrip.Text = "ToolStrip1"
        '
        'tsbSaveMapping
        '
        Me.tsbSaveMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSaveMapping.Image = CType(resources.GetObject("tsbSaveMapping.Image"), System.Drawing.Image)
        Me.tsbSaveMapping.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSaveMapping.Name = "tsbSaveMapping"
        Me.tsbSaveMapping.Size = New System.Drawing.Size(23, 22)
        '
        'tsbClearMapping
        '
        Me.tsbClearMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbClearMapping.Image = CType(resources.GetObject("tsbClearMapping.Image"), System.Drawing.Image)
        Me.tsbClearMapping.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbClearMapping.Name = "tsbClearMapping"
        Me.tsbClearMapping.Size = New System.Drawing.Size(23, 22)
        '
        'tsbPrintMapping
        '
        Me.tsbPrintMapping.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPrintMapping.Image = CType(resources.GetObject("tsbPrintMapping.Image"), System.Drawing.Image)
        Me.tsbPrintMapping.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPrintMapping.Name = "tsbPrintMapping"
        Me.tsbPrintMapping.Size = New System.Drawing.Size(23, 22)
        Me.tsbPrintMapping.Text = "ToolStripButton1"
        '
        'grpMappingSettings
        '
        Me.grpMappingSettings.Controls.Add(Me.lblSelectFile)
        Me.grpMappingSettings.Controls.Add(Me.btnSelectSetup)
        Me.grpMappingSettings.Controls.Add(Me.lblFilePath)
        Me.grpMappingSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMappingSettings.Location = New System.Drawing.Point(13, 26)
        Me.grpMappingSettings.Name = "grpMappingSettings"
        Me.grpMappingSettings.Size = New System.Drawing.Size(610, 83)
        Me.grpMappingSettings.TabIndex = 1
        Me.grpMappingSettings.TabStop = False
        '
        'lblSelectFile
        '
        Me.lblSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFile.Location = New System.Drawing.Point(10, 20)
        Me.lblSelectFile.Name = "lblSelectFile"
        Me.lblSelectFile.Size = New System.Drawing.Size(183, 22)
        Me.lblSelectFile.TabIndex = 0
        Me.lblSelectFile.Text = "Select Mapping File To Import"
        '
        'btnSelectSetup
        '
        Me.btnSelectSetup.Image = CType(resources.GetObject("btnSelectSetup.Image"), System.Drawing.Image)
        Me.btnSelectSetup.Location = New System.Drawing.Point(564, 23)
        Me.btnSelectSetup.Name = "btnSelectSetup"
        Me.btnSelectSetup.Size = New System.Drawing.Size(25, 23)
        Me.btnSelectSetup.TabIndex = 2
        Me.btnSelectSetup.UseVisualStyleBackColor = True
        '
        'lblFilePath
        '
        Me.lblFilePath.BackColor = System.Drawing.SystemColors.Control
        Me.lblFilePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFilePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilePath.ForeColor = System.Drawing.Color.Black
        Me.lblFilePath.Location = New System.Drawing.Point(209, 23)
        Me.lblFilePath.Name = "lblFilePath"
        Me.lblFilePath.Size = New System.Drawing.Size(349, 42)
        Me.lblFilePath.TabIndex = 1
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(132, 15)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'frmSetComponents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(637, 657)
        Me.Controls.Add(Me.grpMappingSettings)
        Me.Controls.Add(Me.oToolStrip)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpFeedComponentMapping)
        Me.KeyPreview = True
        Me.Name = "frmSetComponents"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Set Component Mapping"
        Me.grpFeedComponentMapping.ResumeLayout(False)
        CType(Me.grdComponentMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.oToolStrip.ResumeLayout(False)
        Me.oToolStrip.PerformLayout()
        Me.grpMappingSettings.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpFeedComponentMapping As System.Windows.Forms.GroupBox
    Friend WithEvents grdComponentMap As System.Windows.Forms.DataGridView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents oToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbSaveMapping As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbClearMapping As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPrintMapping As System.Windows.Forms.ToolStripButton
    Friend WithEvents grpMappingSettings As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectFile As System.Windows.Forms.Label
    Friend WithEvents btnSelectSetup As System.Windows.Forms.Button
    Friend WithEvents lblFilePath As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
