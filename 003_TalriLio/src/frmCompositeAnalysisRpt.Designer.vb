<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCompositeAnalysisRpt
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    Friend WithEvents grpCompositeSelection As System.Windows.Forms.GroupBox
    Friend WithEvents cboMill As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectMill As System.Windows.Forms.Label
    Friend WithEvents lblComposteCode As System.Windows.Forms.Label
    Friend WithEvents btnSelectComposite As System.Windows.Forms.Button
    Friend WithEvents numTotalWeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTotalWt As System.Windows.Forms.Label
    Friend WithEvents lblCompositeDesignAmt As System.Windows.Forms.Label
    Friend WithEvents lblNoOfDecimals As System.Windows.Forms.Label
    Friend WithEvents lblIncludeInRpt As System.Windows.Forms.Label
    Friend WithEvents chkCompositeFeeds As System.Windows.Forms.CheckBox
    Friend WithEvents chkNutrients As System.Windows.Forms.CheckBox
    Friend WithEvents lblSotyBy As System.Windows.Forms.Label
    Friend WithEvents cboSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents lblSOrtOrder As System.Windows.Forms.Label
    Friend WithEvents cboSortOrder As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnShowReport As System.Windows.Forms.Button
    Friend WithEvents grpReportDetails As System.Windows.Forms.GroupBox
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents cboNoOfDecimals As System.Windows.Forms.ComboBox

    'Required by the Windows Form Designer

    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCompositeAnalysisRpt))
        Me.grpCompositeSelection = New System.Windows.Forms.GroupBox()
        Me.lblComposteCode = New System.Windows.Forms.Label()
        Me.btnSelectComposite = New System.Windows.Forms.Button()
        Me.cboMill = New System.Windows.Forms.ComboBox()
        Me.lblSelectMill = New System.Windows.Forms.Label()
        Me.numTotalWeight = New System.Windows.Forms.NumericUpDown()
        Me.lblTotalWt = New System.Windows.Forms.Label()
        Me.lblCompositeDesignAmt = New System.Windows.Forms.Label()
        Me.lblNoOfDecimals = New System.Windows.Forms.Label()
        Me.lblIncludeInRpt = New System.Windows.Forms.Label()
        Me.chkCompositeFeeds = New System.Windows.Forms.CheckBox()
        Me.chkNutrients = New System.Windows.Forms.CheckBox()
        Me.lblSotyBy = New System.Windows.Forms.Label()
        Me.cboSortBy = New System.Windows.Forms.ComboBox()
        Me.lblSOrtOrder = New System.Windows.Forms.Label()
        Me.cboSortOrder = New System.Windows.Forms.ComboBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnShowReport = New System.Windows.Forms.Button()
        Me.grpReportDetails = New System.Windows.Forms.GroupBox()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.cboNoOfDecimals = New System.Windows.Forms.ComboBox()
        Me.grpCompositeSelection.SuspendLayout()
        CType(Me.numTotalWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpReportDetails.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpCompositeSelection
        '
        Me.grpCompositeSelection.Controls.Add(Me.lblComposteCode)
        Me.grpCompositeSelection.Controls.Add(Me.btnSelectComposite)
        Me.grpCompositeSelection.Controls.Add(Me.cboMill)
        Me.grpCompositeSelection.Controls.Add(Me.lblSelectMill)
        Me.grpCompositeSelection.Location = New System.Drawing.Point(5, 12)
        Me.grpCompositeSelection.Name = "grpCompositeSelection"
        Me.grpCompositeSelection.Size = New System.Drawing.Size(413, 78)
        Me.grpCompositeSelection.TabIndex = 0
        Me.grpCompositeSelection.TabStop = False
        '
        'lblComposteCode
        '
        Me.lblComposteCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComposteCode.Location = New System.Drawing.Point(6, 43)
        Me.lblComposteCode.Name = "lblComposteCode"
        Me.lblComposteCode.Size = New System.Drawing.Size(121, 20)
        Me.lblComposteCode.TabIndex = 2
        Me.lblComposteCode.Text = "* Composite Code"
        Me.lblComposteCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSelectComposite
        '
        Me.btnSelectComposite.Image = CType(resources.GetObject("btnSelectComposite.Image"), System.Drawing.Image)
        Me.btnSelectComposite.Location = New System.Drawing.Point(173, 43)
        Me.btnSelectComposite.Name = "btnSelectComposite"
        Me.btnSelectComposite.Size = New System.Drawing.Size(31, 27)
        Me.btnSelectComposite.TabIndex = 3
        Me.btnSelectComposite.UseVisualStyleBackColor = True
        '
        'cboMill
        '
        Me.cboMill.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMill.FormattingEnabled = True
        Me.cboMill.Items.AddRange(New Object() {"Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.cboMill.Location = New System.Drawing.Point(173, 14)
        Me.cboMill.Name = "cboMill"
        Me.cboMill.Size = New System.Drawing.Size(190, 21)
        Me.cboMill.TabIndex = 1
        '
        'lblSelectMill
        '
        Me.lblSelectMill.AutoSize = True
        Me.lblSelectMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectMill.ForeColor = System.Drawing.Color.Black
        Me.lblSelectMill.Location = New System.Drawing.Point(6, 14)
        Me.lblSelectMill.Name = "lblSelectMill"
        Me.lblSelectMill.Size = New System.Drawing.Size(75, 13)
        Me.lblSelectMill.TabIndex = 0
        Me.lblSelectMill.Text = "* Select Mill"
        Me.lblSelectMill.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'numTotalWeight
        '
        Me.numTotalWeight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numTotalWeight.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numTotalWeight.Location = New System.Drawing.Point(179, 89)
        Me.numTotalWeight.Maximum = New Decimal(New Integer() {15000, 0, 0, 0})
        Me.numTotalWeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTotalWeight.Name = "numTotalWeight"
        Me.numTotalWeight.Size = New System.Drawing.Size(120, 20)
        Me.numTotalWeight.TabIndex = 5
        Me.numTotalWeight.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'lblTotalWt
        '
        Me.lblTotalWt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalWt.Location = New System.Drawing.Point(305, 91)
        Me.lblTotalWt.Name = "lblTotalWt"
        Me.lblTotalWt.Size = New System.Drawing.Size(91, 14)
        Me.lblTotalWt.TabIndex = 6
        Me.lblTotalWt.Text = "Price ($/MT)"
        '
        'lblCompositeDesignAmt
        '
        Me.lblCompositeDesignAmt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCompositeDesignAmt.Location = New System.Drawing.Point(12, 91)
        Me.lblCompositeDesignAmt.Name = "lblCompositeDesignAmt"
        Me.lblCompositeDesignAmt.Size = New System.Drawing.Size(156, 23)
        Me.lblCompositeDesignAmt.TabIndex = 4
        Me.lblCompositeDesignAmt.Text = "Compsite Design Amount"
        '
        'lblNoOfDecimals
        '
        Me.lblNoOfDecimals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoOfDecimals.Location = New System.Drawing.Point(12, 128)
        Me.lblNoOfDecimals.Name = "lblNoOfDecimals"
        Me.lblNoOfDecimals.Size = New System.Drawing.Size(100, 23)
        Me.lblNoOfDecimals.TabIndex = 7
        Me.lblNoOfDecimals.Text = "No Of Decimals"
        '
        'lblIncludeInRpt
        '
        Me.lblIncludeInRpt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIncludeInRpt.Location = New System.Drawing.Point(12, 162)
        Me.lblIncludeInRpt.Name = "lblIncludeInRpt"
        Me.lblIncludeInRpt.Size = New System.Drawing.Size(133, 23)
        Me.lblIncludeInRpt.TabIndex = 9
        Me.lblIncludeInRpt.Text = "Include In Report"
        Me.lblIncludeInRpt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkCompositeFeeds
        '
        Me.chkCompositeFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompositeFeeds.Location = New System.Drawing.Point(179, 168)
        Me.chkCompositeFeeds.Name = "chkCompositeFeeds"
        Me.chkCompositeFeeds.Size = New System.Drawing.Size(182, 24)
        Me.chkCompositeFeeds.TabIndex = 10
        Me.chkCompositeFeeds.Text = "Constituent Feeds"
        Me.chkCompositeFeeds.UseVisualStyleBackColor = True
        '
        'chkNutrients
        '
        Me.chkNutrients.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNutrients.Location = New System.Drawing.Point(179, 206)
        Me.chkNutrients.Name = "chkNutrients"
        Me.chkNutrients.Size = New System.Drawing.Size(182, 24)
        Me.chkNutrients.TabIndex = 11
        Me.chkNutrients.Text = "Nutrient Weighed Average"
        Me.chkNutrients.UseVisualStyleBackColor = True
        '
        'lblSotyBy
        '
        Me.lblSotyBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSotyBy.Location = New System.Drawing.Point(12, 16)
        Me.lblSotyBy.Name = "lblSotyBy"
        Me.lblSotyBy.Size = New System.Drawing.Size(100, 23)
        Me.lblSotyBy.TabIndex = 0
        Me.lblSotyBy.Text = "Sort By"
        '
        'cboSortBy
        '
        Me.cboSortBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSortBy.FormattingEnabled = True
        Me.cboSortBy.Location = New System.Drawing.Point(179, 16)
        Me.cboSortBy.Name = "cboSortBy"
        Me.cboSortBy.Size = New System.Drawing.Size(120, 21)
        Me.cboSortBy.TabIndex = 1
        '
        'lblSOrtOrder
        '
        Me.lblSOrtOrder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSOrtOrder.Location = New System.Drawing.Point(12, 54)
        Me.lblSOrtOrder.Name = "lblSOrtOrder"
        Me.lblSOrtOrder.Size = New System.Drawing.Size(100, 23)
        Me.lblSOrtOrder.TabIndex = 2
        Me.lblSOrtOrder.Text = "Sort Order"
        '
        'cboSortOrder
        '
        Me.cboSortOrder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSortOrder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboSortOrder.FormattingEnabled = True
        Me.cboSortOrder.Location = New System.Drawing.Point(179, 51)
        Me.cboSortOrder.Name = "cboSortOrder"
        Me.cboSortOrder.Size = New System.Drawing.Size(120, 21)
        Me.cboSortOrder.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(376, 338)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 4
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnShowReport
        '
        Me.btnShowReport.CausesValidation = False
        Me.btnShowReport.Image = CType(resources.GetObject("btnShowReport.Image"), System.Drawing.Image)
        Me.btnShowReport.Location = New System.Drawing.Point(328, 338)
        Me.btnShowReport.Name = "btnShowReport"
        Me.btnShowReport.Size = New System.Drawing.Size(42, 42)
        Me.btnShowReport.TabIndex = 3
        Me.btnShowReport.UseVisualStyleBackColor = True
        '
        'grpReportDetails
        '
        Me.grpReportDetails.Controls.Add(Me.cboNoOfDecimals)
        Me.grpReportDetails.Controls.Add(Me.cboSortOrder)
        Me.grpReportDetails.Controls.Add(Me.lblTotalWt)
        Me.grpReportDetails.Controls.Add(Me.lblSOrtOrder)
        Me.grpReportDetails.Controls.Add(Me.numTotalWeight)
        Me.grpReportDetails.Controls.Add(Me.cboSortBy)
        Me.grpReportDetails.Controls.Add(Me.lblCompositeDesignAmt)
        Me.grpReportDetails.Controls.Add(Me.lblSotyBy)
        Me.grpReportDetails.Controls.Add(Me.chkNutrients)
        Me.grpReportDetails.Controls.Add(Me.lblNoOfDecimals)
        Me.grpReportDetails.Controls.Add(Me.chkCompositeFeeds)
        Me.grpReportDetails.Controls.Add(Me.lblIncludeInRpt)
        Me.grpReportDetails.Location = New System.Drawing.Point(5, 96)
        Me.grpReportDetails.Name = "grpReportDetails"
        Me.grpReportDetails.Size = New System.Drawing.Size(413, 236)
        Me.grpReportDetails.TabIndex = 1
        Me.grpReportDetails.TabStop = False
        '
        'oStatusStrip
        '
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 388)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(424, 22)
        Me.oStatusStrip.TabIndex = 5
        Me.oStatusStrip.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(111, 17)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'btnPrint
        '
        Me.btnPrint.CausesValidation = False
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
        Me.btnPrint.Location = New System.Drawing.Point(276, 338)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(46, 42)
        Me.btnPrint.TabIndex = 2
        Me.btnPrint.UseVisualStyleBackColor = True
        '
        'cboNoOfDecimals
        '
        Me.cboNoOfDecimals.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboNoOfDecimals.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboNoOfDecimals.FormattingEnabled = True
        Me.cboNoOfDecimals.Location = New System.Drawing.Point(179, 130)
        Me.cboNoOfDecimals.Name = "cboNoOfDecimals"
        Me.cboNoOfDecimals.Size = New System.Drawing.Size(120, 21)
        Me.cboNoOfDecimals.TabIndex = 8
        '
        'frmCompositeAnalysisRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(424, 410)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpReportDetails)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnShowReport)
        Me.Controls.Add(Me.grpCompositeSelection)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCompositeAnalysisRpt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Composite Analysis Report"
        Me.grpCompositeSelection.ResumeLayout(False)
        Me.grpCompositeSelection.PerformLayout()
        CType(Me.numTotalWeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpReportDetails.ResumeLayout(False)
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
