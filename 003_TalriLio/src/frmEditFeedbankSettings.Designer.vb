<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFeedbankSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditFeedbankSettings))
        Me.grpFeedbankSettings = New System.Windows.Forms.GroupBox()
        Me.lblValidTo = New System.Windows.Forms.Label()
        Me.numOfDays = New System.Windows.Forms.NumericUpDown()
        Me.chkIsNotExpire = New System.Windows.Forms.CheckBox()
        Me.lblLastEdit = New System.Windows.Forms.Label()
        Me.lblCreateDate = New System.Windows.Forms.Label()
        Me.chkCompanySpc = New System.Windows.Forms.CheckBox()
        Me.chkReadOnly = New System.Windows.Forms.CheckBox()
        Me.lblValidDays = New System.Windows.Forms.Label()
        Me.lblValid = New System.Windows.Forms.Label()
        Me.lblNoExpDate = New System.Windows.Forms.Label()
        Me.lblLstEdit = New System.Windows.Forms.Label()
        Me.lblCreatedDate = New System.Windows.Forms.Label()
        Me.lblFeedbankName = New System.Windows.Forms.Label()
        Me.cmbFeedbankName = New System.Windows.Forms.ComboBox()
        Me.btnSelectSetup = New System.Windows.Forms.Button()
        Me.lblFilePath = New System.Windows.Forms.Label()
        Me.lblSelectFile = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.grpFeedSettings = New System.Windows.Forms.GroupBox()
        Me.grpFeedbankSettings.SuspendLayout()
        CType(Me.numOfDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFeedSettings.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFeedbankSettings
        '
        Me.grpFeedbankSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpFeedbankSettings.Controls.Add(Me.lblValidTo)
        Me.grpFeedbankSettings.Controls.Add(Me.numOfDays)
        Me.grpFeedbankSettings.Controls.Add(Me.chkIsNotExpire)
        Me.grpFeedbankSettings.Controls.Add(Me.lblLastEdit)
        Me.grpFeedbankSettings.Controls.Add(Me.lblCreateDate)
        Me.grpFeedbankSettings.Controls.Add(Me.chkCompanySpc)
        Me.grpFeedbankSettings.Controls.Add(Me.chkReadOnly)
        Me.grpFeedbankSettings.Controls.Add(Me.lblValidDays)
        Me.grpFeedbankSettings.Controls.Add(Me.lblValid)
        Me.grpFeedbankSettings.Controls.Add(Me.lblNoExpDate)
        Me.grpFeedbankSettings.Controls.Add(Me.lblLstEdit)
        Me.grpFeedbankSettings.Controls.Add(Me.lblCreatedDate)
        Me.grpFeedbankSettings.Controls.Add(Me.lblFeedbankName)
        Me.grpFeedbankSettings.Controls.Add(Me.cmbFeedbankName)
        Me.grpFeedbankSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFeedbankSettings.Location = New System.Drawing.Point(13, 25)
        Me.grpFeedbankSettings.Name = "grpFeedbankSettings"
        Me.grpFeedbankSettings.Size = New System.Drawing.Size(659, 186)
        Me.grpFeedbankSettings.TabIndex = 0
        Me.grpFeedbankSettings.TabStop = False
        Me.grpFeedbankSettings.Text = "FeedBank Settings"
        '
        'lblValidTo
        '
        Me.lblValidTo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblValidTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValidTo.ForeColor = System.Drawing.Color.Black
        Me.lblValidTo.Location = New System.Drawing.Point(524, 87)
        Me.lblValidTo.Name = "lblValidTo"
        Me.lblValidTo.Size = New System.Drawing.Size(124, 21)
        Me.lblValidTo.TabIndex = 9
        '
        'numOfDays
        '
        Me.numOfDays.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.numOfDays.Location = New System.Drawing.Point(170, 121)
        Me.numOfDays.Name = "numOfDays"
        Me.numOfDays.Size = New System.Drawing.Size(77, 20)
        Me.numOfDays.TabIndex = 11
        '
        'chkIsNotExpire
        '
        Me.chkIsNotExpire.AutoSize = True
        Me.chkIsNotExpire.Location = New System.Drawing.Point(170, 87)
        Me.chkIsNotExpire.Name = "chkIsNotExpire"
        Me.chkIsNotExpire.Size = New System.Drawing.Size(15, 14)
        Me.chkIsNotExpire.TabIndex = 7
        Me.chkIsNotExpire.UseVisualStyleBackColor = True
        '
        'lblLastEdit
        '
        Me.lblLastEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastEdit.ForeColor = System.Drawing.Color.Black
        Me.lblLastEdit.Location = New System.Drawing.Point(524, 59)
        Me.lblLastEdit.Name = "lblLastEdit"
        Me.lblLastEdit.Size = New System.Drawing.Size(124, 21)
        Me.lblLastEdit.TabIndex = 5
        '
        'lblCreateDate
        '
        Me.lblCreateDate.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCreateDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreateDate.ForeColor = System.Drawing.Color.Black
        Me.lblCreateDate.Location = New System.Drawing.Point(170, 59)
        Me.lblCreateDate.Name = "lblCreateDate"
        Me.lblCreateDate.Size = New System.Drawing.Size(124, 21)
        Me.lblCreateDate.TabIndex = 3
        '
        'chkCompanySpc
        '
        Me.chkCompanySpc.AutoSize = True
        Me.chkCompanySpc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompanySpc.Location = New System.Drawing.Point(170, 157)
        Me.chkCompanySpc.Name = "chkCompanySpc"
        Me.chkCompanySpc.Size = New System.Drawing.Size(200, 17)
        Me.chkCompanySpc.TabIndex = 12
        Me.chkCompanySpc.Text = "Feedbank is Company Specific"
        Me.chkCompanySpc.UseVisualStyleBackColor = True
        '
        'chkReadOnly
        '
        Me.chkReadOnly.AutoSize = True
        Me.chkReadOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReadOnly.Location = New System.Drawing.Point(397, 157)
        Me.chkReadOnly.Name = "chkReadOnly"
        Me.chkReadOnly.Size = New System.Drawing.Size(153, 17)
        Me.chkReadOnly.TabIndex = 13
        Me.chkReadOnly.Text = "FeedBank is Readonly"
        Me.chkReadOnly.UseVisualStyleBackColor = True
        '
        'lblValidDays
        '
        Me.lblValidDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValidDays.ForeColor = System.Drawing.Color.Black
        Me.lblValidDays.Location = New System.Drawing.Point(10, 121)
        Me.lblValidDays.Name = "lblValidDays"
        Me.lblValidDays.Size = New System.Drawing.Size(124, 21)
        Me.lblValidDays.TabIndex = 10
        Me.lblValidDays.Text = "No. of Valid Days"
        '
        'lblValid
        '
        Me.lblValid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValid.ForeColor = System.Drawing.Color.Black
        Me.lblValid.Location = New System.Drawing.Point(394, 87)
        Me.lblValid.Name = "lblValid"
        Me.lblValid.Size = New System.Drawing.Size(124, 21)
        Me.lblValid.TabIndex = 8
        Me.lblValid.Text = "Valid To"
        '
        'lblNoExpDate
        '
        Me.lblNoExpDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoExpDate.ForeColor = System.Drawing.Color.Black
        Me.lblNoExpDate.Location = New System.Drawing.Point(10, 87)
        Me.lblNoExpDate.Name = "lblNoExpDate"
        Me.lblNoExpDate.Size = New System.Drawing.Size(124, 21)
        Me.lblNoExpDate.TabIndex = 6
        Me.lblNoExpDate.Text = "No Expiration Date"
        '
        'lblLstEdit
        '
        Me.lblLstEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLstEdit.ForeColor = System.Drawing.Color.Black
        Me.lblLstEdit.Location = New System.Drawing.Point(394, 59)
        Me.lblLstEdit.Name = "lblLstEdit"
        Me.lblLstEdit.Size = New System.Drawing.Size(124, 21)
        Me.lblLstEdit.TabIndex = 4
        Me.lblLstEdit.Text = "Last Edit"
        '
        'lblCreatedDate
        '
        Me.lblCreatedDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCreatedDate.ForeColor = System.Drawing.Color.Black
        Me.lblCreatedDate.Location = New System.Drawing.Point(10, 59)
        Me.lblCreatedDate.Name = "lblCreatedDate"
        Me.lblCreatedDate.Size = New System.Drawing.Size(124, 21)
        Me.lblCreatedDate.TabIndex = 2
        Me.lblCreatedDate.Text = "Created Date"
        '
        'lblFeedbankName
        '
        Me.lblFeedbankName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFeedbankName.ForeColor = System.Drawing.Color.Black
        Me.lblFeedbankName.Location = New System.Drawing.Point(10, 25)
        Me.lblFeedbankName.Name = "lblFeedbankName"
        Me.lblFeedbankName.Size = New System.Drawing.Size(124, 21)
        Me.lblFeedbankName.TabIndex = 0
        Me.lblFeedbankName.Text = "FeedBank Name"
        '
        'cmbFeedbankName
        '
        Me.cmbFeedbankName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFeedbankName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbFeedbankName.FormattingEnabled = True
        Me.cmbFeedbankName.Location = New System.Drawing.Point(170, 25)
        Me.cmbFeedbankName.Name = "cmbFeedbankName"
        Me.cmbFeedbankName.Size = New System.Drawing.Size(256, 21)
        Me.cmbFeedbankName.TabIndex = 1
        '
        'btnSelectSetup
        '
        Me.btnSelectSetup.Image = CType(resources.GetObject("btnSelectSetup.Image"), System.Drawing.Image)
        Me.btnSelectSetup.Location = New System.Drawing.Point(609, 35)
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
        Me.lblFilePath.Location = New System.Drawing.Point(172, 29)
        Me.lblFilePath.Name = "lblFilePath"
        Me.lblFilePath.Size = New System.Drawing.Size(410, 42)
        Me.lblFilePath.TabIndex = 1
        '
        'lblSelectFile
        '
        Me.lblSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFile.Location = New System.Drawing.Point(10, 30)
        Me.lblSelectFile.Name = "lblSelectFile"
        Me.lblSelectFile.Size = New System.Drawing.Size(154, 22)
        Me.lblSelectFile.TabIndex = 0
        Me.lblSelectFile.Text = "Select File For Feed List"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(631, 318)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 3
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(579, 318)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 2
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 367)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(684, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 4
        '
        'grpFeedSettings
        '
        Me.grpFeedSettings.Controls.Add(Me.lblSelectFile)
        Me.grpFeedSettings.Controls.Add(Me.btnSelectSetup)
        Me.grpFeedSettings.Controls.Add(Me.lblFilePath)
        Me.grpFeedSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFeedSettings.Location = New System.Drawing.Point(12, 218)
        Me.grpFeedSettings.Name = "grpFeedSettings"
        Me.grpFeedSettings.Size = New System.Drawing.Size(660, 93)
        Me.grpFeedSettings.TabIndex = 1
        Me.grpFeedSettings.TabStop = False
        Me.grpFeedSettings.Text = "Feed Settings"
        '
        'frmEditFeedbankSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 387)
        Me.Controls.Add(Me.grpFeedSettings)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpFeedbankSettings)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditFeedbankSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Feedbank Settings"
        Me.grpFeedbankSettings.ResumeLayout(False)
        Me.grpFeedbankSettings.PerformLayout()
        CType(Me.numOfDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFeedSettings.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpFeedbankSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblFeedbankName As System.Windows.Forms.Label
    Friend WithEvents cmbFeedbankName As System.Windows.Forms.ComboBox
    Friend WithEvents lblLstEdit As System.Windows.Forms.Label
    Friend WithEvents lblCreatedDate As System.Windows.Forms.Label
    Friend WithEvents lblNoExpDate As System.Windows.Forms.Label
    Friend WithEvents lblValidDays As System.Windows.Forms.Label
    Friend WithEvents lblValid As System.Windows.Forms.Label
    Friend WithEvents chkCompanySpc As System.Windows.Forms.CheckBox
    Friend WithEvents chkReadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents chkIsNotExpire As System.Windows.Forms.CheckBox
    Friend WithEvents lblLastEdit As System.Windows.Forms.Label
    Friend WithEvents lblCreateDate As System.Windows.Forms.Label
    Friend WithEvents lblValidTo As System.Windows.Forms.Label
    Friend WithEvents btnSelectSetup As System.Windows.Forms.Button
    Friend WithEvents lblFilePath As System.Windows.Forms.Label
    Friend WithEvents lblSelectFile As System.Windows.Forms.Label
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents grpFeedSettings As System.Windows.Forms.GroupBox
    Friend WithEvents numOfDays As System.Windows.Forms.NumericUpDown
End Class
