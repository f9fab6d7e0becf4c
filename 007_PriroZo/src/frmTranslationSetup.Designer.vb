<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTranslationSetup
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
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTranslationSetup))
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
    Me.mnuNew = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuCancel = New System.Windows.Forms.ToolStripMenuItem
    Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem
    Me.grpTransSetup = New System.Windows.Forms.GroupBox
    Me.grdTransSetup = New System.Windows.Forms.DataGridView
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
    Me.btnSave = New System.Windows.Forms.Button
    Me.btnClose = New System.Windows.Forms.Button
    Me.grpTransFile = New System.Windows.Forms.GroupBox
    Me.optImport = New System.Windows.Forms.RadioButton
    Me.optExport = New System.Windows.Forms.RadioButton
    Me.txtFileName = New System.Windows.Forms.TextBox
    Me.lblFileName = New System.Windows.Forms.Label
    Me.btnSelectTransFile = New System.Windows.Forms.Button
    Me.txtExtension = New System.Windows.Forms.TextBox
    Me.txtFilePath = New System.Windows.Forms.TextBox
    Me.lblFielExtension = New System.Windows.Forms.Label
    Me.lblFilePath = New System.Windows.Forms.Label
    Me.ToolStripMenu = New System.Windows.Forms.ToolStrip
    Me.tsbNew = New System.Windows.Forms.ToolStripButton
    Me.tsbEdit = New System.Windows.Forms.ToolStripButton
    Me.tsbDelete = New System.Windows.Forms.ToolStripButton
    Me.tsbCancel = New System.Windows.Forms.ToolStripButton
    Me.tsbHelp = New System.Windows.Forms.ToolStripButton
    Me.oImageList = New System.Windows.Forms.ImageList(Me.components)
    Me.MenuStrip1.SuspendLayout()
    Me.grpTransSetup.SuspendLayout()
    CType(Me.grdTransSetup, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.grpTransFile.SuspendLayout()
    Me.ToolStripMenu.SuspendLayout()
    Me.SuspendLayout()
    '
    'MenuStrip1
    '
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNew, Me.mnuEdit, Me.mnuDelete, Me.mnuCancel, Me.mnuHelp})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Size = New System.Drawing.Size(548, 24)
    Me.MenuStrip1.TabIndex = 0
    Me.MenuStrip1.TabStop = True
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'mnuNew
    '
    Me.mnuNew.Name = "mnuNew"
    Me.mnuNew.Size = New System.Drawing.Size(43, 20)
    Me.mnuNew.Text = "New"
    '
    'mnuEdit
    '
    Me.mnuEdit.Name = "mnuEdit"
    Me.mnuEdit.Size = New System.Drawing.Size(39, 20)
    Me.mnuEdit.Text = "Edit"
    '
    'mnuDelete
    '
    Me.mnuDelete.Name = "mnuDelete"
    Me.mnuDelete.Size = New System.Drawing.Size(52, 20)
    Me.mnuDelete.Text = "Delete"
    '
    'mnuCancel
    '
    Me.mnuCancel.Name = "mnuCancel"
    Me.mnuCancel.Size = New System.Drawing.Size(55, 20)
    Me.mnuCancel.Text = "Cancel"
    '
    'mnuHelp
    '
    Me.mnuHelp.Name = "mnuHelp"
    Me.mnuHelp.Size = New System.Drawing.Size(44, 20)
    Me.mnuHelp.Text = "Help"
    '
    'grpTransSetup
    '
    Me.grpTransSetup.Controls.Add(Me.grdTransSetup)
    Me.grpTransSetup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpTransSetup.Location = New System.Drawing.Point(5, 221)
    Me.grpTransSetup.Name = "grpTransSetup"
    Me.grpTransSetup.Size = New System.Drawing.Size(531, 289)
    Me.grpTransSetup.TabIndex = 3
    Me.grpTransSetup.TabStop = False
    Me.grpTransSetup.Text = "Translation Setup"
    '
    'grdTransSetup
    '
    Me.grdTransSetup.AllowUserToAddRows = False
    Me.grdTransSetup.AllowUserToDeleteRows = False
    Me.grdTransSetup.AllowUserToOrderColumns = True
    Me.grdTransSetup.AllowUserToResizeRows = False
    Me.grdTransSetup.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.grdTransSetup.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.grdTransSetup.Location = New System.Drawing.Point(7, 19)
    Me.grdTransSetup.MultiSelect = False
    Me.grdTransSetup.Name = "grdTransSetup"
    Me.grdTransSetup.RowHeadersWidth = 20
    Me.grdTransSetup.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
    Me.grdTransSetup.Size = New System.Drawing.Size(518, 266)
    Me.grdTransSetup.TabIndex = 0
    '
    'StatusStrip1
    '
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 563)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Size = New System.Drawing.Size(548, 22)
    Me.StatusStrip1.TabIndex = 6
    Me.StatusStrip1.Text = "StatusStrip1"
    '
    'btnSave
    '
    Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
    Me.btnSave.Location = New System.Drawing.Point(450, 516)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(42, 42)
    Me.btnSave.TabIndex = 4
    Me.btnSave.UseVisualStyleBackColor = True
    '
    'btnClose
    '
    Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
    Me.btnClose.Location = New System.Drawing.Point(498, 516)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(42, 42)
    Me.btnClose.TabIndex = 5
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'grpTransFile
    '
    Me.grpTransFile.Controls.Add(Me.optImport)
    Me.grpTransFile.Controls.Add(Me.optExport)
    Me.grpTransFile.Controls.Add(Me.txtFileName)
    Me.grpTransFile.Controls.Add(Me.lblFileName)
    Me.grpTransFile.Controls.Add(Me.btnSelectTransFile)
    Me.grpTransFile.Controls.Add(Me.txtExtension)
    Me.grpTransFile.Controls.Add(Me.txtFilePath)
    Me.grpTransFile.Controls.Add(Me.lblFielExtension)
    Me.grpTransFile.Controls.Add(Me.lblFilePath)
    Me.grpTransFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpTransFile.Location = New System.Drawing.Point(7, 52)
    Me.grpTransFile.Name = "grpTransFile"
    Me.grpTransFile.Size = New System.Drawing.Size(529, 164)
    Me.grpTransFile.TabIndex = 2
    Me.grpTransFile.TabStop = False
    Me.grpTransFile.Text = "Translation File"
    '
    'optImport
    '
    Me.optImport.AutoSize = True
    Me.optImport.Location = New System.Drawing.Point(188, 137)
    Me.optImport.Name = "optImport"
    Me.optImport.Size = New System.Drawing.Size(82, 17)
    Me.optImport.TabIndex = 10
    Me.optImport.Text = "For Import"
    Me.optImport.UseVisualStyleBackColor = True
    '
    'optExport
    '
    Me.optExport.AutoSize = True
    Me.optExport.Checked = True
    Me.optExport.Location = New System.Drawing.Point(11, 137)
    Me.optExport.Name = "optExport"
    Me.optExport.Size = New System.Drawing.Size(83, 17)
    Me.optExport.TabIndex = 9
    Me.optExport.TabStop = True
    Me.optExport.Text = "For Export"
    Me.optExport.UseVisualStyleBackColor = True
    '
    'txtFileName
    '
    Me.txtFileName.Location = New System.Drawing.Point(111, 71)
    Me.txtFileName.MaxLength = 3
    Me.txtFileName.Name = "txtFileName"
    Me.txtFileName.ReadOnly = True
    Me.txtFileName.Size = New System.Drawing.Size(121, 20)
    Me.txtFileName.TabIndex = 6
    '
    'lblFileName
    '
    Me.lblFileName.AutoSize = True
    Me.lblFileName.Location = New System.Drawing.Point(8, 70)
    Me.lblFileName.Name = "lblFileName"
    Me.lblFileName.Size = New System.Drawing.Size(63, 13)
    Me.lblFileName.TabIndex = 5
    Me.lblFileName.Text = "File Name"
    '
    'btnSelectTransFile
    '
    Me.btnSelectTransFile.Image = CType(resources.GetObject("btnSelectTransFile.Image"), System.Drawing.Image)
    Me.btnSelectTransFile.Location = New System.Drawing.Point(359, 24)
    Me.btnSelectTransFile.Name = "btnSelectTransFile"
    Me.btnSelectTransFile.Size = New System.Drawing.Size(30, 30)
    Me.btnSelectTransFile.TabIndex = 2
    Me.btnSelectTransFile.UseVisualStyleBackColor = True
    '
    'txtExtension
    '
    Me.txtExtension.Location = New System.Drawing.Point(111, 104)
    Me.txtExtension.MaxLength = 3
    Me.txtExtension.Name = "txtExtension"
    Me.txtExtension.ReadOnly = True
    Me.txtExtension.Size = New System.Drawing.Size(60, 20)
    Me.txtExtension.TabIndex = 4
    '
    'txtFilePath
    '
    Me.txtFilePath.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtFilePath.Location = New System.Drawing.Point(111, 22)
    Me.txtFilePath.Multiline = True
    Me.txtFilePath.Name = "txtFilePath"
    Me.txtFilePath.ReadOnly = True
    Me.txtFilePath.Size = New System.Drawing.Size(244, 37)
    Me.txtFilePath.TabIndex = 1
    '
    'lblFielExtension
    '
    Me.lblFielExtension.AutoSize = True
    Me.lblFielExtension.Location = New System.Drawing.Point(8, 103)
    Me.lblFielExtension.Name = "lblFielExtension"
    Me.lblFielExtension.Size = New System.Drawing.Size(86, 13)
    Me.lblFielExtension.TabIndex = 3
    Me.lblFielExtension.Text = "File Extension"
    '
    'lblFilePath
    '
    Me.lblFilePath.AutoSize = True
    Me.lblFilePath.Location = New System.Drawing.Point(8, 29)
    Me.lblFilePath.Name = "lblFilePath"
    Me.lblFilePath.Size = New System.Drawing.Size(97, 13)
    Me.lblFilePath.TabIndex = 0
    Me.lblFilePath.Text = "Select File Path"
    '
    'ToolStripMenu
    '
    Me.ToolStripMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbNew, Me.tsbEdit, Me.tsbDelete, Me.tsbCancel, Me.tsbHelp})
    Me.ToolStripMenu.Location = New System.Drawing.Point(0, 24)
    Me.ToolStripMenu.Name = "ToolStripMenu"
    Me.ToolStripMenu.Size = New System.Drawing.Size(548, 25)
    Me.ToolStripMenu.TabIndex = 1
    Me.ToolStripMenu.TabStop = True
    Me.ToolStripMenu.Text = "ToolStrip1"
    '
    'tsbNew
    '
    Me.tsbNew.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbNew.Image = CType(resources.GetObject("tsbNew.Image"), System.Drawing.Image)
    Me.tsbNew.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbNew.Name = "tsbNew"
    Me.tsbNew.Size = New System.Drawing.Size(23, 22)
    Me.tsbNew.Text = "ToolStripButton1"
    '
    'tsbEdit
    '
    Me.tsbEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbEdit.Image = CType(resources.GetObject("tsbEdit.Image"), System.Drawing.Image)
    Me.tsbEdit.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbEdit.Name = "tsbEdit"
    Me.tsbEdit.Size = New System.Drawing.Size(23, 22)
    Me.tsbEdit.Text = "ToolStripButton2"
    '
    'tsbDelete
    '
    Me.tsbDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbDelete.Image = CType(resources.GetObject("tsbDelete.Image"), System.Drawing.Image)
    Me.tsbDelete.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbDelete.Name = "tsbDelete"
    Me.tsbDelete.Size = New System.Drawing.Size(23, 22)
    Me.tsbDelete.Text = "ToolStripButton1"
    '
    'tsbCancel
    '
    Me.tsbCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbCancel.Image = CType(resources.GetObject("tsbCancel.Image"), System.Drawing.Image)
    Me.tsbCancel.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbCancel.Name = "tsbCancel"
    Me.tsbCancel.Size = New System.Drawing.Size(23, 22)
    Me.tsbCancel.Text = "ToolStripButton2"
    '
    'tsbHelp
    '
    Me.tsbHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.tsbHelp.Image = CType(resources.GetObject("tsbHelp.Image"), System.Drawing.Image)
    Me.tsbHelp.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.tsbHelp.Name = "tsbHelp"
    Me.tsbHelp.Size = New System.Drawing.Size(23, 22)
    Me.tsbHelp.Text = "ToolStripButton1"
    '
    'oImageList
    '
    Me.oImageList.ImageStream = CType(resources.GetObject("oImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.oImageList.TransparentColor = System.Drawing.Color.Transparent
    Me.oImageList.Images.SetKeyName(0, "Lookup16.ico")
    '
    'frmTranslationSetup
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnClose
    Me.ClientSize = New System.Drawing.Size(548, 585)
    Me.Controls.Add(Me.ToolStripMenu)
    Me.Controls.Add(Me.grpTransFile)
    Me.Controls.Add(Me.btnSave)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.StatusStrip1)
    Me.Controls.Add(Me.grpTransSetup)
    Me.Controls.Add(Me.MenuStrip1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmTranslationSetup"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Translation Setup"
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.grpTransSetup.ResumeLayout(False)
    CType(Me.grdTransSetup, System.ComponentModel.ISupportInitialize).EndInit()
    Me.grpTransFile.ResumeLayout(False)
    Me.grpTransFile.PerformLayout()
    Me.ToolStripMenu.ResumeLayout(False)
    Me.ToolStripMenu.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents grpTransSetup As System.Windows.Forms.GroupBox
    Friend WithEvents grdTransSetup As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpTransFile As System.Windows.Forms.GroupBox
    Friend WithEvents txtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents lblFilePath As System.Windows.Forms.Label
    Friend WithEvents btnSelectTransFile As System.Windows.Forms.Button
    Friend WithEvents txtExtension As System.Windows.Forms.TextBox
    Friend WithEvents lblFielExtension As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbNew As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents oImageList As System.Windows.Forms.ImageList
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents lblFileName As System.Windows.Forms.Label
    Friend WithEvents optImport As System.Windows.Forms.RadioButton
    Friend WithEvents optExport As System.Windows.Forms.RadioButton
End Class
