<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserLogReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserLogReport))
        Me.grpDateSelection = New System.Windows.Forms.GroupBox()
        Me.dtpToDate = New System.Windows.Forms.DateTimePicker()
        Me.chkToDate = New System.Windows.Forms.CheckBox()
        Me.dtpFromDate = New System.Windows.Forms.DateTimePicker()
        Me.chkFromDate = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpUserSelection = New System.Windows.Forms.GroupBox()
        Me.btnSelectUSer = New System.Windows.Forms.Button()
        Me.optSelectedUsers = New System.Windows.Forms.RadioButton()
        Me.optAllUsers = New System.Windows.Forms.RadioButton()
        Me.oToolStrip = New System.Windows.Forms.ToolStrip()
        Me.mnuShowReport = New System.Windows.Forms.ToolStripButton()
        Me.mnuPrint = New System.Windows.Forms.ToolStripButton()
        Me.grpDateSelection.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.grpUserSelection.SuspendLayout()
        Me.oToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDateSelection
        '
        Me.grpDateSelection.Controls.Add(Me.dtpToDate)
        Me.grpDateSelection.Controls.Add(Me.chkToDate)
        Me.grpDateSelection.Controls.Add(Me.dtpFromDate)
        Me.grpDateSelection.Controls.Add(Me.chkFromDate)
        Me.grpDateSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDateSelection.Location = New System.Drawing.Point(12, 107)
        Me.grpDateSelection.Name = "grpDateSelection"
        Me.grpDateSelection.Size = New System.Drawing.Size(420, 59)
        Me.grpDateSelection.TabIndex = 2
        Me.grpDateSelection.TabStop = False
        Me.grpDateSelection.Text = "Date Selection"
        '
        'dtpToDate
        '
        Me.dtpToDate.Enabled = False
        Me.dtpToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpToDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpToDate.Location = New System.Drawing.Point(300, 24)
        Me.dtpToDate.Name = "dtpToDate"
        Me.dtpToDate.Size = New System.Drawing.Size(106, 20)
        Me.dtpToDate.TabIndex = 3
        '
        'chkToDate
        '
        Me.chkToDate.AutoSize = True
        Me.chkToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkToDate.Location = New System.Drawing.Point(221, 27)
        Me.chkToDate.Name = "chkToDate"
        Me.chkToDate.Size = New System.Drawing.Size(65, 17)
        Me.chkToDate.TabIndex = 2
        Me.chkToDate.Text = "To Date"
        Me.chkToDate.UseVisualStyleBackColor = True
        '
        'dtpFromDate
        '
        Me.dtpFromDate.Enabled = False
        Me.dtpFromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFromDate.Location = New System.Drawing.Point(94, 24)
        Me.dtpFromDate.Name = "dtpFromDate"
        Me.dtpFromDate.Size = New System.Drawing.Size(107, 20)
        Me.dtpFromDate.TabIndex = 1
        '
        'chkFromDate
        '
        Me.chkFromDate.AutoSize = True
        Me.chkFromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFromDate.Location = New System.Drawing.Point(13, 27)
        Me.chkFromDate.Name = "chkFromDate"
        Me.chkFromDate.Size = New System.Drawing.Size(75, 17)
        Me.chkFromDate.TabIndex = 0
        Me.chkFromDate.Text = "From Date"
        Me.chkFromDate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(390, 172)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 3
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 221)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(447, 22)
        Me.oStatusStrip.TabIndex = 4
        Me.oStatusStrip.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(121, 17)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'grpUserSelection
        '
        Me.grpUserSelection.Controls.Add(Me.btnSelectUSer)
        Me.grpUserSelection.Controls.Add(Me.optSelectedUsers)
        Me.grpUserSelection.Controls.Add(Me.optAllUsers)
        Me.grpUserSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpUserSelection.Location = New System.Drawing.Point(12, 34)
        Me.grpUserSelection.Name = "grpUserSelection"
        Me.grpUserSelection.Size = New System.Drawing.Size(420, 59)
        Me.grpUserSelection.TabIndex = 1
        Me.grpUserSelection.TabStop = False
        Me.grpUserSelection.Text = "User Selection"
        '
        'btnSelectUSer
        '
        Me.btnSelectUSer.Image = CType(resources.GetObject("btnSelectUSer.Image"), System.Drawing.Image)
        Me.btnSelectUSer.Location = New System.Drawing.Point(300, 19)
        Me.btnSelectUSer.Name = "btnSelectUSer"
        Me.btnSelectUSer.Size = New System.Drawing.Size(31, 27)
        Me.btnSelectUSer.TabIndex = 2
        Me.btnSelectUSer.UseVisualStyleBackColor = True
        '
        'optSelectedUsers
        '
        Me.optSelectedUsers.AutoSize = True
        Me.optSelectedUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSelectedUsers.Location = New System.Drawing.Point(168, 20)
        Me.optSelectedUsers.Name = "optSelectedUsers"
        Me.optSelectedUsers.Size = New System.Drawing.Size(103, 17)
        Me.optSelectedUsers.TabIndex = 1
        Me.optSelectedUsers.Text = "Selected User(s)"
        Me.optSelectedUsers.UseVisualStyleBackColor = True
        '
        'optAllUsers
        '
        Me.optAllUsers.AutoSize = True
        Me.optAllUsers.Checked = True
        Me.optAllUsers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllUsers.Location = New System.Drawing.Point(13, 20)
        Me.optAllUsers.Name = "optAllUsers"
        Me.optAllUsers.Size = New System.Drawing.Size(66, 17)
        Me.optAllUsers.TabIndex = 0
        Me.optAllUsers.TabStop = True
        Me.optAllUsers.Text = "All Users"
        Me.optAllUsers.UseVisualStyleBackColor = True
        '
        'oToolStrip
        '
        Me.oToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuShowReport, Me.mnuPrint})
        Me.oToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.oToolStrip.Name = "oToolStrip"
        Me.oToolStrip.Size = New System.Drawing.Size(447, 25)
        Me.oToolStrip.TabIndex = 0
        Me.oToolStrip.TabStop = True
        Me.oToolStrip.Text = "ToolStrip1"
        '
        'mnuShowReport
        '
        Me.mnuShowReport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuShowReport.Image = CType(resources.GetObject("mnuShowReport.Image"), System.Drawing.Image)
        Me.mnuShowReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuShowReport.Name = "mnuShowReport"
        Me.mnuShowReport.Size = New System.Drawing.Size(23, 22)
        Me.mnuShowReport.Text = "ToolStripButton1"
        '
        'mnuPrint
        '
        Me.mnuPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuPrint.Image = CType(resources.GetObject("mnuPrint.Image"), System.Drawing.Image)
        Me.mnuPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuPrint.Name = "mnuPrint"
        Me.mnuPrint.Size = New System.Drawing.Size(23, 22)
        Me.mnuPrint.Text = "ToolStripButton2"
        '
        'frmUserLogReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(447, 243)
        Me.Controls.Add(Me.oToolStrip)
        Me.Controls.Add(Me.grpUserSelection)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpDateSelection)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserLogReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "User Log"
        Me.grpDateSelection.ResumeLayout(False)
        Me.grpDateSelection.PerformLayout()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.grpUserSelection.ResumeLayout(False)
        Me.grpUserSelection.PerformLayout()
        Me.oToolStrip.ResumeLayout(False)
        Me.oToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpDateSelection As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dtpToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkToDate As System.Windows.Forms.CheckBox
    Friend WithEvents dtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkFromDate As System.Windows.Forms.CheckBox
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents grpUserSelection As System.Windows.Forms.GroupBox
    Friend WithEvents optSelectedUsers As System.Windows.Forms.RadioButton
    Friend WithEvents optAllUsers As System.Windows.Forms.RadioButton
    Friend WithEvents btnSelectUSer As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents oToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuShowReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuPrint As System.Windows.Forms.ToolStripButton
End Class
