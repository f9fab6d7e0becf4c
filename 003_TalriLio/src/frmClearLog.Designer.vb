<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClearLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmClearLog))
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel
        Me.grpDateSelection = New System.Windows.Forms.GroupBox
        Me.dtpToDate = New System.Windows.Forms.DateTimePicker
        Me.chkToDate = New System.Windows.Forms.CheckBox
        Me.dtpFromDate = New System.Windows.Forms.DateTimePicker
        Me.chkFromDate = New System.Windows.Forms.CheckBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnAccept = New System.Windows.Forms.Button
        Me.chkClearCurrentLog = New System.Windows.Forms.CheckBox
        Me.chkArchivedLog = New System.Windows.Forms.CheckBox
        Me.StatusStrip1.SuspendLayout()
        Me.grpDateSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 183)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 16, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(519, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(121, 17)
        Me.lblStatus.Text = "ToolStripStatusLabel1"
        '
        'grpDateSelection
        '
        Me.grpDateSelection.Controls.Add(Me.dtpToDate)
        Me.grpDateSelection.Controls.Add(Me.chkToDate)
        Me.grpDateSelection.Controls.Add(Me.dtpFromDate)
        Me.grpDateSelection.Controls.Add(Me.chkFromDate)
        Me.grpDateSelection.Location = New System.Drawing.Point(14, 60)
        Me.grpDateSelection.Name = "grpDateSelection"
        Me.grpDateSelection.Size = New System.Drawing.Size(490, 59)
        Me.grpDateSelection.TabIndex = 2
        Me.grpDateSelection.TabStop = False
        Me.grpDateSelection.Text = "Date Selection"
        '
        'dtpToDate
        '
        Me.dtpToDate.Enabled = False
        Me.dtpToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpToDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpToDate.Location = New System.Drawing.Point(358, 24)
        Me.dtpToDate.Name = "dtpToDate"
        Me.dtpToDate.Size = New System.Drawing.Size(116, 20)
        Me.dtpToDate.TabIndex = 3
        '
        'chkToDate
        '
        Me.chkToDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkToDate.Location = New System.Drawing.Point(258, 27)
        Me.chkToDate.Name = "chkToDate"
        Me.chkToDate.Size = New System.Drawing.Size(94, 17)
        Me.chkToDate.TabIndex = 2
        Me.chkToDate.Text = "To Date"
        Me.chkToDate.UseVisualStyleBackColor = True
        '
        'dtpFromDate
        '
        Me.dtpFromDate.Enabled = False
        Me.dtpFromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpFromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpFromDate.Location = New System.Drawing.Point(129, 27)
        Me.dtpFromDate.Name = "dtpFromDate"
        Me.dtpFromDate.Size = New System.Drawing.Size(106, 20)
        Me.dtpFromDate.TabIndex = 1
        '
        'chkFromDate
        '
        Me.chkFromDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFromDate.Location = New System.Drawing.Point(15, 27)
        Me.chkFromDate.Name = "chkFromDate"
        Me.chkFromDate.Size = New System.Drawing.Size(108, 17)
        Me.chkFromDate.TabIndex = 0
        Me.chkFromDate.Text = "From Date"
        Me.chkFromDate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(455, 125)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(49, 42)
        Me.btnClose.TabIndex = 4
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(399, 125)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(49, 42)
        Me.btnAccept.TabIndex = 3
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'chkClearCurrentLog
        '
        Me.chkClearCurrentLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkClearCurrentLog.Location = New System.Drawing.Point(272, 24)
        Me.chkClearCurrentLog.Name = "chkClearCurrentLog"
        Me.chkClearCurrentLog.Size = New System.Drawing.Size(137, 17)
        Me.chkClearCurrentLog.TabIndex = 1
        Me.chkClearCurrentLog.Text = "Clear Current Log"
        Me.chkClearCurrentLog.UseVisualStyleBackColor = True
        '
        'chkArchivedLog
        '
        Me.chkArchivedLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkArchivedLog.Location = New System.Drawing.Point(14, 24)
        Me.chkArchivedLog.Name = "chkArchivedLog"
        Me.chkArchivedLog.Size = New System.Drawing.Size(146, 17)
        Me.chkArchivedLog.TabIndex = 0
        Me.chkArchivedLog.Text = "Clear Archived Log"
        Me.chkArchivedLog.UseVisualStyleBackColor = True
        '
        'frmClearLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(519, 205)
        Me.Controls.Add(Me.chkArchivedLog)
        Me.Controls.Add(Me.chkClearCurrentLog)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.grpDateSelection)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAccept)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frmClearLog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Clear Log"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.grpDateSelection.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents grpDateSelection As System.Windows.Forms.GroupBox
    Friend WithEvents dtpToDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkToDate As System.Windows.Forms.CheckBox
    Friend WithEvents dtpFromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkFromDate As System.Windows.Forms.CheckBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents chkClearCurrentLog As System.Windows.Forms.CheckBox
    Friend WithEvents chkArchivedLog As System.Windows.Forms.CheckBox
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
End Class
