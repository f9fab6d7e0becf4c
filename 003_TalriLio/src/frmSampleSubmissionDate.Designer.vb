<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSampleSubmissionDate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSampleSubmissionDate))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.dtpSubmissionDate = New System.Windows.Forms.DateTimePicker()
        Me.grpSubmissionDate = New System.Windows.Forms.GroupBox()
        Me.chkSampleSubmissionDate = New System.Windows.Forms.CheckBox()
        Me.grpSubmissionDate.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(406, 103)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 8
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Enabled = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(360, 103)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 7
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'dtpSubmissionDate
        '
        Me.dtpSubmissionDate.Enabled = False
        Me.dtpSubmissionDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtpSubmissionDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpSubmissionDate.Location = New System.Drawing.Point(205, 30)
        Me.dtpSubmissionDate.Name = "dtpSubmissionDate"
        Me.dtpSubmissionDate.Size = New System.Drawing.Size(120, 20)
        Me.dtpSubmissionDate.TabIndex = 9
        '
        'grpSubmissionDate
        '
        Me.grpSubmissionDate.Controls.Add(Me.chkSampleSubmissionDate)
        Me.grpSubmissionDate.Controls.Add(Me.dtpSubmissionDate)
        Me.grpSubmissionDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSubmissionDate.Location = New System.Drawing.Point(12, 22)
        Me.grpSubmissionDate.Name = "grpSubmissionDate"
        Me.grpSubmissionDate.Size = New System.Drawing.Size(434, 76)
        Me.grpSubmissionDate.TabIndex = 10
        Me.grpSubmissionDate.TabStop = False
        Me.grpSubmissionDate.Text = "Sample Submission Date"
        '
        'chkSampleSubmissionDate
        '
        Me.chkSampleSubmissionDate.AutoSize = True
        Me.chkSampleSubmissionDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSampleSubmissionDate.Location = New System.Drawing.Point(36, 30)
        Me.chkSampleSubmissionDate.Name = "chkSampleSubmissionDate"
        Me.chkSampleSubmissionDate.Size = New System.Drawing.Size(143, 17)
        Me.chkSampleSubmissionDate.TabIndex = 10
        Me.chkSampleSubmissionDate.Text = "Sample Submission Date"
        Me.chkSampleSubmissionDate.UseVisualStyleBackColor = True
        '
        'frmSampleSubmissionDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(458, 157)
        Me.Controls.Add(Me.grpSubmissionDate)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnAccept)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSampleSubmissionDate"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Submission Date"
        Me.grpSubmissionDate.ResumeLayout(False)
        Me.grpSubmissionDate.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents dtpSubmissionDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents grpSubmissionDate As System.Windows.Forms.GroupBox
    Friend WithEvents chkSampleSubmissionDate As System.Windows.Forms.CheckBox
End Class
