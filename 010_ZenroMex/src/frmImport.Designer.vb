<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImport))
        Me.lblExcelFileDisplay = New System.Windows.Forms.Label
        Me.btnSelectFile = New System.Windows.Forms.Button
        Me.lblExcelFile = New System.Windows.Forms.Label
        Me.lblColNo = New System.Windows.Forms.Label
        Me.txtExcelCol = New System.Windows.Forms.TextBox
        Me.grpImportOptions = New System.Windows.Forms.GroupBox
        Me.chkOverwriteLog = New System.Windows.Forms.CheckBox
        Me.txtTargetLangPath = New System.Windows.Forms.TextBox
        Me.btnSelectTargetLangFile = New System.Windows.Forms.Button
        Me.rdbNew = New System.Windows.Forms.RadioButton
        Me.rdbMerge = New System.Windows.Forms.RadioButton
        Me.chkDisplay = New System.Windows.Forms.CheckBox
        Me.lblExisingLangFile = New System.Windows.Forms.Label
        Me.btnSelectExistingLangFile = New System.Windows.Forms.Button
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.mnuLog = New System.Windows.Forms.ToolStripButton
        Me.mnuAccept = New System.Windows.Forms.ToolStripButton
        Me.mnuClose = New System.Windows.Forms.ToolStripButton
        Me.grpImportOptions.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblExcelFileDisplay
        '
        Me.lblExcelFileDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExcelFileDisplay.Location = New System.Drawing.Point(116, 40)
        Me.lblExcelFileDisplay.Name = "lblExcelFileDisplay"
        Me.lblExcelFileDisplay.Size = New System.Drawing.Size(340, 31)
        Me.lblExcelFileDisplay.TabIndex = 1
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.Location = New System.Drawing.Point(462, 41)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectFile.TabIndex = 2
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'lblExcelFile
        '
        Me.lblExcelFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcelFile.Location = New System.Drawing.Point(11, 41)
        Me.lblExcelFile.Name = "lblExcelFile"
        Me.lblExcelFile.Size = New System.Drawing.Size(92, 29)
        Me.lblExcelFile.TabIndex = 0
        Me.lblExcelFile.Text = "Excel File"
        '
        'lblColNo
        '
        Me.lblColNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColNo.Location = New System.Drawing.Point(10, 85)
        Me.lblColNo.Name = "lblColNo"
        Me.lblColNo.Size = New System.Drawing.Size(100, 30)
        Me.lblColNo.TabIndex = 3
        Me.lblColNo.Text = "Import From Excel Col No"
        '
        'txtExcelCol
        '
        Me.txtExcelCol.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.txtExcelCol.Location = New System.Drawing.Point(116, 85)
        Me.txtExcelCol.MaxLength = 2
        Me.txtExcelCol.Name = "txtExcelCol"
        Me.txtExcelCol.Size = New System.Drawing.Size(46, 20)
        Me.txtExcelCol.TabIndex = 4
        '
        'grpImportOptions
        '
        Me.grpImportOptions.Controls.Add(Me.chkOverwriteLog)
        Me.grpImportOptions.Controls.Add(Me.txtTargetLangPath)
        Me.grpImportOptions.Controls.Add(Me.btnSelectTargetLangFile)
        Me.grpImportOptions.Controls.Add(Me.rdbNew)
        Me.grpImportOptions.Controls.Add(Me.rdbMerge)
        Me.grpImportOptions.Controls.Add(Me.chkDisplay)
        Me.grpImportOptions.Controls.Add(Me.lblExisingLangFile)
        Me.grpImportOptions.Controls.Add(Me.btnSelectExistingLangFile)
        Me.grpImportOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpImportOptions.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grpImportOptions.Location = New System.Drawing.Point(7, 130)
        Me.grpImportOptions.Name = "grpImportOptions"
        Me.grpImportOptions.Size = New System.Drawing.Size(482, 223)
        Me.grpImportOptions.TabIndex = 5
        Me.grpImportOptions.TabStop = False
        Me.grpImportOptions.Text = "Import Options"
        '
        'chkOverwriteLog
        '
        Me.chkOverwriteLog.AutoSize = True
        Me.chkOverwriteLog.Location = New System.Drawing.Point(13, 186)
        Me.chkOverwriteLog.Name = "chkOverwriteLog"
        Me.chkOverwriteLog.Size = New System.Drawing.Size(105, 17)
        Me.chkOverwriteLog.TabIndex = 13
        Me.chkOverwriteLog.Text = "Overwrite Log"
        Me.chkOverwriteLog.UseVisualStyleBackColor = True
        '
        'txtTargetLangPath
        '
        Me.txtTargetLangPath.Location = New System.Drawing.Point(10, 53)
        Me.txtTargetLangPath.Name = "txtTargetLangPath"
        Me.txtTargetLangPath.Size = New System.Drawing.Size(430, 20)
        Me.txtTargetLangPath.TabIndex = 7
        '
        'btnSelectTargetLangFile
        '
        Me.btnSelectTargetLangFile.Image = CType(resources.GetObject("btnSelectTargetLangFile.Image"), System.Drawing.Image)
        Me.btnSelectTargetLangFile.Location = New System.Drawing.Point(446, 47)
        Me.btnSelectTargetLangFile.Name = "btnSelectTargetLangFile"
        Me.btnSelectTargetLangFile.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectTargetLangFile.TabIndex = 8
        Me.btnSelectTargetLangFile.UseVisualStyleBackColor = True
        '
        'rdbNew
        '
        Me.rdbNew.AutoSize = True
        Me.rdbNew.Checked = True
        Me.rdbNew.Location = New System.Drawing.Point(11, 26)
        Me.rdbNew.Name = "rdbNew"
        Me.rdbNew.Size = New System.Drawing.Size(176, 17)
        Me.rdbNew.TabIndex = 6
        Me.rdbNew.TabStop = True
        Me.rdbNew.Text = "Target Language File Path"
        Me.rdbNew.UseVisualStyleBackColor = True
        '
        'rdbMerge
        '
        Me.rdbMerge.AutoSize = True
        Me.rdbMerge.Location = New System.Drawing.Point(11, 86)
        Me.rdbMerge.Name = "rdbMerge"
        Me.rdbMerge.Size = New System.Drawing.Size(222, 17)
        Me.rdbMerge.TabIndex = 9
        Me.rdbMerge.Text = "Merge With Existing Language File"
        Me.rdbMerge.UseVisualStyleBackColor = True
        '
        'chkDisplay
        '
        Me.chkDisplay.AutoSize = True
        Me.chkDisplay.Location = New System.Drawing.Point(13, 153)
        Me.chkDisplay.Name = "chkDisplay"
        Me.chkDisplay.Size = New System.Drawing.Size(249, 17)
        Me.chkDisplay.TabIndex = 12
        Me.chkDisplay.Text = "Display Imported Language File On Exit"
        Me.chkDisplay.UseVisualStyleBackColor = True
        '
        'lblExisingLangFile
        '
        Me.lblExisingLangFile.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExisingLangFile.Location = New System.Drawing.Point(11, 109)
        Me.lblExisingLangFile.Name = "lblExisingLangFile"
        Me.lblExisingLangFile.Size = New System.Drawing.Size(429, 30)
        Me.lblExisingLangFile.TabIndex = 10
        '
        'btnSelectExistingLangFile
        '
        Me.btnSelectExistingLangFile.Image = CType(resources.GetObject("btnSelectExistingLangFile.Image"), System.Drawing.Image)
        Me.btnSelectExistingLangFile.Location = New System.Drawing.Point(446, 106)
        Me.btnSelectExistingLangFile.Name = "btnSelectExistingLangFile"
        Me.btnSelectExistingLangFile.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectExistingLangFile.TabIndex = 11
        Me.btnSelectExistingLangFile.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLog, Me.mnuAccept, Me.mnuClose})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(497, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'mnuLog
        '
        Me.mnuLog.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuLog.Image = CType(resources.GetObject("mnuLog.Image"), System.Drawing.Image)
        Me.mnuLog.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuLog.Name = "mnuLog"
        Me.mnuLog.Size = New System.Drawing.Size(23, 22)
        '
        'mnuAccept
        '
        Me.mnuAccept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuAccept.Image = CType(resources.GetObject("mnuAccept.Image"), System.Drawing.Image)
        Me.mnuAccept.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuAccept.Name = "mnuAccept"
        Me.mnuAccept.Size = New System.Drawing.Size(23, 22)
        '
        'mnuClose
        '
        Me.mnuClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuClose.Image = CType(resources.GetObject("mnuClose.Image"), System.Drawing.Image)
        Me.mnuClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(23, 22)
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(497, 359)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.grpImportOptions)
        Me.Controls.Add(Me.txtExcelCol)
        Me.Controls.Add(Me.lblColNo)
        Me.Controls.Add(Me.lblExcelFileDisplay)
        Me.Controls.Add(Me.btnSelectFile)
        Me.Controls.Add(Me.lblExcelFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Language File"
        Me.grpImportOptions.ResumeLayout(False)
        Me.grpImportOptions.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblExcelFileDisplay As System.Windows.Forms.Label
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents lblExcelFile As System.Windows.Forms.Label
    Friend WithEvents lblColNo As System.Windows.Forms.Label
    Friend WithEvents txtExcelCol As System.Windows.Forms.TextBox
    Friend WithEvents grpImportOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkDisplay As System.Windows.Forms.CheckBox
    Friend WithEvents lblExisingLangFile As System.Windows.Forms.Label
    Friend WithEvents btnSelectExistingLangFile As System.Windows.Forms.Button
    Friend WithEvents rdbMerge As System.Windows.Forms.RadioButton
    Friend WithEvents btnSelectTargetLangFile As System.Windows.Forms.Button
    Friend WithEvents rdbNew As System.Windows.Forms.RadioButton
    Friend WithEvents txtTargetLangPath As System.Windows.Forms.TextBox
    Friend WithEvents chkOverwriteLog As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuLog As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuAccept As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripButton

End Class
