<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDateDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDateDialog))
        Me.grpEditDate = New System.Windows.Forms.GroupBox()
        Me.dtpLastUpdatedDate = New System.Windows.Forms.DateTimePicker()
        Me.chkLastUpdatedDate = New System.Windows.Forms.CheckBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpPriceDate = New System.Windows.Forms.GroupBox()
        Me.dtpLastPriceUpdatedDate = New System.Windows.Forms.DateTimePicker()
        Me.chkLastPriceUpdatedDate = New System.Windows.Forms.CheckBox()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.grpEditDate.SuspendLayout()
        Me.grpPriceDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpEditDate
        '
        Me.grpEditDate.Controls.Add(Me.dtpLastUpdatedDate)
        Me.grpEditDate.Controls.Add(Me.chkLastUpdatedDate)
        Me.grpEditDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpEditDate.Location = New System.Drawing.Point(12, 22)
        Me.grpEditDate.Name = "grpEditDate"
        Me.grpEditDate.Size = New System.Drawing.Size(420, 69)
        Me.grpEditDate.TabIndex = 0
        Me.grpEditDate.TabStop = False
        Me.grpEditDate.Text = "Select Last Edit Date"
        '
        'dtpLastUpdatedDate
        '
        Me.dtpLastUpdatedDate.Enabled = False
        Me.dtpLastUpdatedDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpLastUpdatedDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpLastUpdatedDate.Location = New System.Drawing.Point(172, 29)
        Me.dtpLastUpdatedDate.Name = "dtpLastUpdatedDate"
        Me.dtpLastUpdatedDate.Size = New System.Drawing.Size(107, 20)
        Me.dtpLastUpdatedDate.TabIndex = 1
        '
        'chkLastUpdatedDate
        '
        Me.chkLastUpdatedDate.AutoSize = True
        Me.chkLastUpdatedDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLastUpdatedDate.Location = New System.Drawing.Point(24, 29)
        Me.chkLastUpdatedDate.Name = "chkLastUpdatedDate"
        Me.chkLastUpdatedDate.Size = New System.Drawing.Size(91, 17)
        Me.chkLastUpdatedDate.TabIndex = 0
        Me.chkLastUpdatedDate.Text = "Last Edit date"
        Me.chkLastUpdatedDate.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(390, 189)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 3
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grpPriceDate
        '
        Me.grpPriceDate.Controls.Add(Me.dtpLastPriceUpdatedDate)
        Me.grpPriceDate.Controls.Add(Me.chkLastPriceUpdatedDate)
        Me.grpPriceDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpPriceDate.Location = New System.Drawing.Point(12, 109)
        Me.grpPriceDate.Name = "grpPriceDate"
        Me.grpPriceDate.Size = New System.Drawing.Size(420, 74)
        Me.grpPriceDate.TabIndex = 1
        Me.grpPriceDate.TabStop = False
        Me.grpPriceDate.Text = "Select Last Price Updated date"
        '
        'dtpLastPriceUpdatedDate
        '
        Me.dtpLastPriceUpdatedDate.Enabled = False
        Me.dtpLastPriceUpdatedDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpLastPriceUpdatedDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpLastPriceUpdatedDate.Location = New System.Drawing.Point(173, 29)
        Me.dtpLastPriceUpdatedDate.Name = "dtpLastPriceUpdatedDate"
        Me.dtpLastPriceUpdatedDate.Size = New System.Drawing.Size(106, 20)
        Me.dtpLastPriceUpdatedDate.TabIndex = 1
        '
        'chkLastPriceUpdatedDate
        '
        Me.chkLastPriceUpdatedDate.AutoSize = True
        Me.chkLastPriceUpdatedDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLastPriceUpdatedDate.Location = New System.Drawing.Point(24, 29)
        Me.chkLastPriceUpdatedDate.Name = "chkLastPriceUpdatedDate"
        Me.chkLastPriceUpdatedDate.Size = New System.Drawing.Size(143, 17)
        Me.chkLastPriceUpdatedDate.TabIndex = 0
        Me.chkLastPriceUpdatedDate.Text = "Last Price Updated Date"
        Me.chkLastPriceUpdatedDate.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Enabled = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(342, 189)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 2
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'frmDateDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(451, 247)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.grpEditDate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpPriceDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDateDialog"
        Me.ShowInTaskbar = False
        Me.Text = "Update Dates"
        Me.grpEditDate.ResumeLayout(False)
        Me.grpEditDate.PerformLayout()
        Me.grpPriceDate.ResumeLayout(False)
        Me.grpPriceDate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpEditDate As System.Windows.Forms.GroupBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpPriceDate As System.Windows.Forms.GroupBox
    Friend WithEvents dtpLastPriceUpdatedDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkLastPriceUpdatedDate As System.Windows.Forms.CheckBox
    Friend WithEvents chkLastUpdatedDate As System.Windows.Forms.CheckBox
    Friend WithEvents dtpLastUpdatedDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnAccept As System.Windows.Forms.Button
End Class
