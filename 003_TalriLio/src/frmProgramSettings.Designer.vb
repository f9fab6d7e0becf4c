<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgramSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgramSettings))
        Me.grpUnits = New System.Windows.Forms.GroupBox()
        Me.cboMetricOrEng = New System.Windows.Forms.ComboBox()
        Me.txtCurrency = New System.Windows.Forms.TextBox()
        Me.lblCurrency = New System.Windows.Forms.Label()
        Me.lblMetricOrEng = New System.Windows.Forms.Label()
        Me.grpFolderLocation = New System.Windows.Forms.GroupBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblFolderPath = New System.Windows.Forms.Label()
        Me.lblSelectFolder = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.grpTotalBatchWeight = New System.Windows.Forms.GroupBox()
        Me.numTotaWeight = New System.Windows.Forms.NumericUpDown()
        Me.lblTotalWt = New System.Windows.Forms.Label()
        Me.grpLabOptions = New System.Windows.Forms.GroupBox()
        Me.lblLabWorkedWith = New System.Windows.Forms.Label()
        Me.cmbLabWorkedWithOptions = New System.Windows.Forms.ComboBox()
        Me.grpUnits.SuspendLayout()
        Me.grpFolderLocation.SuspendLayout()
        Me.grpTotalBatchWeight.SuspendLayout()
        CType(Me.numTotaWeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpLabOptions.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpUnits
        '
        Me.grpUnits.Controls.Add(Me.cboMetricOrEng)
        Me.grpUnits.Controls.Add(Me.txtCurrency)
        Me.grpUnits.Controls.Add(Me.lblCurrency)
        Me.grpUnits.Controls.Add(Me.lblMetricOrEng)
        Me.grpUnits.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpUnits.Location = New System.Drawing.Point(13, 12)
        Me.grpUnits.Name = "grpUnits"
        Me.grpUnits.Size = New System.Drawing.Size(442, 85)
        Me.grpUnits.TabIndex = 0
        Me.grpUnits.TabStop = False
        Me.grpUnits.Text = "Units"
        '
        'cboMetricOrEng
        '
        Me.cboMetricOrEng.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMetricOrEng.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMetricOrEng.FormattingEnabled = True
        Me.cboMetricOrEng.Items.AddRange(New Object() {"English", "Metric"})
        Me.cboMetricOrEng.Location = New System.Drawing.Point(160, 16)
        Me.cboMetricOrEng.Name = "cboMetricOrEng"
        Me.cboMetricOrEng.Size = New System.Drawing.Size(151, 21)
        Me.cboMetricOrEng.TabIndex = 1
        '
        'txtCurrency
        '
        Me.txtCurrency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCurrency.Location = New System.Drawing.Point(160, 49)
        Me.txtCurrency.Name = "txtCurrency"
        Me.txtCurrency.Size = New System.Drawing.Size(100, 20)
        Me.txtCurrency.TabIndex = 3
        '
        'lblCurrency
        '
        Me.lblCurrency.AutoSize = True
        Me.lblCurrency.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrency.Location = New System.Drawing.Point(12, 52)
        Me.lblCurrency.Name = "lblCurrency"
        Me.lblCurrency.Size = New System.Drawing.Size(49, 13)
        Me.lblCurrency.TabIndex = 2
        Me.lblCurrency.Text = "Currency"
        '
        'lblMetricOrEng
        '
        Me.lblMetricOrEng.AutoSize = True
        Me.lblMetricOrEng.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMetricOrEng.Location = New System.Drawing.Point(12, 24)
        Me.lblMetricOrEng.Name = "lblMetricOrEng"
        Me.lblMetricOrEng.Size = New System.Drawing.Size(78, 13)
        Me.lblMetricOrEng.TabIndex = 0
        Me.lblMetricOrEng.Text = "Metric/ English"
        '
        'grpFolderLocation
        '
        Me.grpFolderLocation.Controls.Add(Me.btnBrowse)
        Me.grpFolderLocation.Controls.Add(Me.lblFolderPath)
        Me.grpFolderLocation.Controls.Add(Me.lblSelectFolder)
        Me.grpFolderLocation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFolderLocation.Location = New System.Drawing.Point(13, 155)
        Me.grpFolderLocation.Name = "grpFolderLocation"
        Me.grpFolderLocation.Size = New System.Drawing.Size(442, 109)
        Me.grpFolderLocation.TabIndex = 2
        Me.grpFolderLocation.TabStop = False
        Me.grpFolderLocation.Text = "Folder Location"
        '
        'btnBrowse
        '
        Me.btnBrowse.Image = CType(resources.GetObject("btnBrowse.Image"), System.Drawing.Image)
        Me.btnBrowse.Location = New System.Drawing.Point(393, 50)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(27, 23)
        Me.btnBrowse.TabIndex = 2
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblFolderPath
        '
        Me.lblFolderPath.BackColor = System.Drawing.SystemColors.Control
        Me.lblFolderPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFolderPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFolderPath.Location = New System.Drawing.Point(12, 48)
        Me.lblFolderPath.Name = "lblFolderPath"
        Me.lblFolderPath.Size = New System.Drawing.Size(366, 46)
        Me.lblFolderPath.TabIndex = 1
        '
        'lblSelectFolder
        '
        Me.lblSelectFolder.AutoSize = True
        Me.lblSelectFolder.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFolder.Location = New System.Drawing.Point(12, 24)
        Me.lblSelectFolder.Name = "lblSelectFolder"
        Me.lblSelectFolder.Size = New System.Drawing.Size(150, 13)
        Me.lblSelectFolder.TabIndex = 0
        Me.lblSelectFolder.Text = "Select Default Folder Location"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 380)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(462, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'btnClose
        '
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(410, 334)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(45, 40)
        Me.btnClose.TabIndex = 4
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(361, 334)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(43, 40)
        Me.btnSave.TabIndex = 3
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'grpTotalBatchWeight
        '
        Me.grpTotalBatchWeight.Controls.Add(Me.numTotaWeight)
        Me.grpTotalBatchWeight.Controls.Add(Me.lblTotalWt)
        Me.grpTotalBatchWeight.Location = New System.Drawing.Point(13, 99)
        Me.grpTotalBatchWeight.Name = "grpTotalBatchWeight"
        Me.grpTotalBatchWeight.Size = New System.Drawing.Size(442, 51)
        Me.grpTotalBatchWeight.TabIndex = 1
        Me.grpTotalBatchWeight.TabStop = False
        '
        'numTotaWeight
        '
        Me.numTotaWeight.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.numTotaWeight.Location = New System.Drawing.Point(160, 19)
        Me.numTotaWeight.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.numTotaWeight.Minimum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numTotaWeight.Name = "numTotaWeight"
        Me.numTotaWeight.Size = New System.Drawing.Size(120, 20)
        Me.numTotaWeight.TabIndex = 1
        Me.numTotaWeight.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'lblTotalWt
        '
        Me.lblTotalWt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalWt.Location = New System.Drawing.Point(12, 21)
        Me.lblTotalWt.Name = "lblTotalWt"
        Me.lblTotalWt.Size = New System.Drawing.Size(142, 18)
        Me.lblTotalWt.TabIndex = 0
        Me.lblTotalWt.Text = "Price ($/MT)"
        '
        'grpLabOptions
        '
        Me.grpLabOptions.Controls.Add(Me.cmbLabWorkedWithOptions)
        Me.grpLabOptions.Controls.Add(Me.lblLabWorkedWith)
        Me.grpLabOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpLabOptions.Location = New System.Drawing.Point(13, 272)
        Me.grpLabOptions.Name = "grpLabOptions"
        Me.grpLabOptions.Size = New System.Drawing.Size(442, 56)
        Me.grpLabOptions.TabIndex = 6
        Me.grpLabOptions.TabStop = False
        '
        'lblLabWorkedWith
        '
        Me.lblLabWorkedWith.AutoSize = True
        Me.lblLabWorkedWith.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabWorkedWith.Location = New System.Drawing.Point(12, 24)
        Me.lblLabWorkedWith.Name = "lblLabWorkedWith"
        Me.lblLabWorkedWith.Size = New System.Drawing.Size(158, 13)
        Me.lblLabWorkedWith.TabIndex = 0
        Me.lblLabWorkedWith.Text = "Lab Normally Worked With"
        '
        'cmbLabWorkedWithOptions
        '
        Me.cmbLabWorkedWithOptions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLabWorkedWithOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLabWorkedWithOptions.FormattingEnabled = True
        Me.cmbLabWorkedWithOptions.Items.AddRange(New Object() {"DairyOne", "DairyLand", "CVAS", "Rock River", "Other"})
        Me.cmbLabWorkedWithOptions.Location = New System.Drawing.Point(180, 20)
        Me.cmbLabWorkedWithOptions.Name = "cmbLabWorkedWithOptions"
        Me.cmbLabWorkedWithOptions.Size = New System.Drawing.Size(198, 21)
        Me.cmbLabWorkedWithOptions.TabIndex = 1
        '
        'frmProgramSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(462, 402)
        Me.Controls.Add(Me.grpLabOptions)
        Me.Controls.Add(Me.grpTotalBatchWeight)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.grpFolderLocation)
        Me.Controls.Add(Me.grpUnits)
        Me.KeyPreview = True
        Me.Name = "frmProgramSettings"
        Me.Text = "Program Settings"
        Me.grpUnits.ResumeLayout(False)
        Me.grpUnits.PerformLayout()
        Me.grpFolderLocation.ResumeLayout(False)
        Me.grpFolderLocation.PerformLayout()
        Me.grpTotalBatchWeight.ResumeLayout(False)
        CType(Me.numTotaWeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpLabOptions.ResumeLayout(False)
        Me.grpLabOptions.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpUnits As System.Windows.Forms.GroupBox
    Friend WithEvents txtCurrency As System.Windows.Forms.TextBox
    Friend WithEvents lblCurrency As System.Windows.Forms.Label
    Friend WithEvents lblMetricOrEng As System.Windows.Forms.Label
    Friend WithEvents grpFolderLocation As System.Windows.Forms.GroupBox
    Friend WithEvents lblFolderPath As System.Windows.Forms.Label
    Friend WithEvents lblSelectFolder As System.Windows.Forms.Label
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents cboMetricOrEng As System.Windows.Forms.ComboBox
    Friend WithEvents grpTotalBatchWeight As System.Windows.Forms.GroupBox
    Friend WithEvents numTotaWeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblTotalWt As System.Windows.Forms.Label
    Friend WithEvents grpLabOptions As System.Windows.Forms.GroupBox
    Friend WithEvents cmbLabWorkedWithOptions As System.Windows.Forms.ComboBox
    Friend WithEvents lblLabWorkedWith As System.Windows.Forms.Label
End Class
