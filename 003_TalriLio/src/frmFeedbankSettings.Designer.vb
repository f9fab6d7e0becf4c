<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFeedbankSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFeedbankSettings))
        Me.grpFeedbankSettings = New System.Windows.Forms.GroupBox()
        Me.numOfDays = New System.Windows.Forms.NumericUpDown()
        Me.chkIsNotExpire = New System.Windows.Forms.CheckBox()
        Me.chkCompanySpc = New System.Windows.Forms.CheckBox()
        Me.chkReadOnly = New System.Windows.Forms.CheckBox()
        Me.lblValidDays = New System.Windows.Forms.Label()
        Me.lblNoExpDate = New System.Windows.Forms.Label()
        Me.grpFeedSettings = New System.Windows.Forms.GroupBox()
        Me.chkDisplayCompositeNutreintsSpecs = New System.Windows.Forms.CheckBox()
        Me.chkFeedLockedForEditing = New System.Windows.Forms.CheckBox()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpImportAnalysis = New System.Windows.Forms.GroupBox()
        Me.chkSugar = New System.Windows.Forms.CheckBox()
        Me.grpFeedbankSettings.SuspendLayout()
        CType(Me.numOfDays, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpFeedSettings.SuspendLayout()
        Me.grpImportAnalysis.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpFeedbankSettings
        '
        Me.grpFeedbankSettings.Controls.Add(Me.numOfDays)
        Me.grpFeedbankSettings.Controls.Add(Me.chkIsNotExpire)
        Me.grpFeedbankSettings.Controls.Add(Me.chkCompanySpc)
        Me.grpFeedbankSettings.Controls.Add(Me.chkReadOnly)
        Me.grpFeedbankSettings.Controls.Add(Me.lblValidDays)
        Me.grpFeedbankSettings.Controls.Add(Me.lblNoExpDate)
        Me.grpFeedbankSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFeedbankSettings.Location = New System.Drawing.Point(12, 12)
        Me.grpFeedbankSettings.Name = "grpFeedbankSettings"
        Me.grpFeedbankSettings.Size = New System.Drawing.Size(297, 174)
        Me.grpFeedbankSettings.TabIndex = 0
        Me.grpFeedbankSettings.TabStop = False
        Me.grpFeedbankSettings.Text = "Default User FeedBank Settings"
        '
        'numOfDays
        '
        Me.numOfDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.numOfDays.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.numOfDays.Location = New System.Drawing.Point(182, 133)
        Me.numOfDays.Name = "numOfDays"
        Me.numOfDays.Size = New System.Drawing.Size(77, 20)
        Me.numOfDays.TabIndex = 5
        '
        'chkIsNotExpire
        '
        Me.chkIsNotExpire.AutoSize = True
        Me.chkIsNotExpire.Location = New System.Drawing.Point(23, 97)
        Me.chkIsNotExpire.Name = "chkIsNotExpire"
        Me.chkIsNotExpire.Size = New System.Drawing.Size(15, 14)
        Me.chkIsNotExpire.TabIndex = 2
        Me.chkIsNotExpire.UseVisualStyleBackColor = True
        '
        'chkCompanySpc
        '
        Me.chkCompanySpc.AutoSize = True
        Me.chkCompanySpc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCompanySpc.Location = New System.Drawing.Point(23, 64)
        Me.chkCompanySpc.Name = "chkCompanySpc"
        Me.chkCompanySpc.Size = New System.Drawing.Size(172, 17)
        Me.chkCompanySpc.TabIndex = 1
        Me.chkCompanySpc.Text = "Feedbank is Company Specific"
        Me.chkCompanySpc.UseVisualStyleBackColor = True
        '
        'chkReadOnly
        '
        Me.chkReadOnly.AutoSize = True
        Me.chkReadOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkReadOnly.Location = New System.Drawing.Point(23, 30)
        Me.chkReadOnly.Name = "chkReadOnly"
        Me.chkReadOnly.Size = New System.Drawing.Size(133, 17)
        Me.chkReadOnly.TabIndex = 0
        Me.chkReadOnly.Text = "FeedBank is Readonly"
        Me.chkReadOnly.UseVisualStyleBackColor = True
        '
        'lblValidDays
        '
        Me.lblValidDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValidDays.ForeColor = System.Drawing.Color.Black
        Me.lblValidDays.Location = New System.Drawing.Point(41, 135)
        Me.lblValidDays.Name = "lblValidDays"
        Me.lblValidDays.Size = New System.Drawing.Size(135, 21)
        Me.lblValidDays.TabIndex = 4
        Me.lblValidDays.Text = "Number of Valid Days"
        '
        'lblNoExpDate
        '
        Me.lblNoExpDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoExpDate.ForeColor = System.Drawing.Color.Black
        Me.lblNoExpDate.Location = New System.Drawing.Point(40, 97)
        Me.lblNoExpDate.Name = "lblNoExpDate"
        Me.lblNoExpDate.Size = New System.Drawing.Size(165, 21)
        Me.lblNoExpDate.TabIndex = 3
        Me.lblNoExpDate.Text = "Feedbank Does Not Expire"
        '
        'grpFeedSettings
        '
        Me.grpFeedSettings.Controls.Add(Me.chkDisplayCompositeNutreintsSpecs)
        Me.grpFeedSettings.Controls.Add(Me.chkFeedLockedForEditing)
        Me.grpFeedSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpFeedSettings.Location = New System.Drawing.Point(315, 12)
        Me.grpFeedSettings.Name = "grpFeedSettings"
        Me.grpFeedSettings.Size = New System.Drawing.Size(248, 99)
        Me.grpFeedSettings.TabIndex = 1
        Me.grpFeedSettings.TabStop = False
        Me.grpFeedSettings.Text = "Default Feed Security Settings"
        '
        'chkDisplayCompositeNutreintsSpecs
        '
        Me.chkDisplayCompositeNutreintsSpecs.AutoSize = True
        Me.chkDisplayCompositeNutreintsSpecs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayCompositeNutreintsSpecs.Location = New System.Drawing.Point(21, 75)
        Me.chkDisplayCompositeNutreintsSpecs.Name = "chkDisplayCompositeNutreintsSpecs"
        Me.chkDisplayCompositeNutreintsSpecs.Size = New System.Drawing.Size(81, 17)
        Me.chkDisplayCompositeNutreintsSpecs.TabIndex = 1
        Me.chkDisplayCompositeNutreintsSpecs.Text = "CheckBox2"
        Me.chkDisplayCompositeNutreintsSpecs.UseVisualStyleBackColor = True
        '
        'chkFeedLockedForEditing
        '
        Me.chkFeedLockedForEditing.AutoSize = True
        Me.chkFeedLockedForEditing.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFeedLockedForEditing.Location = New System.Drawing.Point(21, 30)
        Me.chkFeedLockedForEditing.Name = "chkFeedLockedForEditing"
        Me.chkFeedLockedForEditing.Size = New System.Drawing.Size(81, 17)
        Me.chkFeedLockedForEditing.TabIndex = 0
        Me.chkFeedLockedForEditing.Text = "CheckBox1"
        Me.chkFeedLockedForEditing.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(473, 196)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 2
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(521, 196)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 3
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grpImportAnalysis
        '
        Me.grpImportAnalysis.Controls.Add(Me.chkSugar)
        Me.grpImportAnalysis.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpImportAnalysis.Location = New System.Drawing.Point(315, 117)
        Me.grpImportAnalysis.Name = "grpImportAnalysis"
        Me.grpImportAnalysis.Size = New System.Drawing.Size(248, 69)
        Me.grpImportAnalysis.TabIndex = 4
        Me.grpImportAnalysis.TabStop = False
        Me.grpImportAnalysis.Text = "Analyses Import"
        '
        'chkSugar
        '
        Me.chkSugar.AutoSize = True
        Me.chkSugar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSugar.Location = New System.Drawing.Point(21, 30)
        Me.chkSugar.Name = "chkSugar"
        Me.chkSugar.Size = New System.Drawing.Size(159, 17)
        Me.chkSugar.TabIndex = 0
        Me.chkSugar.Text = "Use Sugar WSC If Available"
        Me.chkSugar.UseVisualStyleBackColor = True
        '
        'frmFeedbankSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(570, 251)
        Me.Controls.Add(Me.grpImportAnalysis)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpFeedSettings)
        Me.Controls.Add(Me.grpFeedbankSettings)
        Me.Name = "frmFeedbankSettings"
        Me.Text = "frmFeedbankSettings"
        Me.grpFeedbankSettings.ResumeLayout(False)
        Me.grpFeedbankSettings.PerformLayout()
        CType(Me.numOfDays, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpFeedSettings.ResumeLayout(False)
        Me.grpFeedSettings.PerformLayout()
        Me.grpImportAnalysis.ResumeLayout(False)
        Me.grpImportAnalysis.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpFeedbankSettings As System.Windows.Forms.GroupBox
    Friend WithEvents numOfDays As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkIsNotExpire As System.Windows.Forms.CheckBox
    Friend WithEvents chkCompanySpc As System.Windows.Forms.CheckBox
    Friend WithEvents chkReadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lblValidDays As System.Windows.Forms.Label
    Friend WithEvents lblNoExpDate As System.Windows.Forms.Label
    Friend WithEvents grpFeedSettings As System.Windows.Forms.GroupBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkDisplayCompositeNutreintsSpecs As System.Windows.Forms.CheckBox
    Friend WithEvents chkFeedLockedForEditing As System.Windows.Forms.CheckBox
    Friend WithEvents grpImportAnalysis As System.Windows.Forms.GroupBox
    Friend WithEvents chkSugar As System.Windows.Forms.CheckBox
End Class
