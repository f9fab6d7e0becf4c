<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportSettings))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.grpReportControl = New System.Windows.Forms.GroupBox()
        Me.cboFooterSettings = New System.Windows.Forms.ComboBox()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.cboHeaderSettings = New System.Windows.Forms.ComboBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.grpReportControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(417, 111)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 2
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.CausesValidation = False
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(369, 111)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(42, 42)
        Me.btnSave.TabIndex = 1
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 161)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(471, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 3
        '
        'grpReportControl
        '
        Me.grpReportControl.Controls.Add(Me.cboFooterSettings)
        Me.grpReportControl.Controls.Add(Me.lblFooter)
        Me.grpReportControl.Controls.Add(Me.cboHeaderSettings)
        Me.grpReportControl.Controls.Add(Me.lblHeader)
        Me.grpReportControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpReportControl.Location = New System.Drawing.Point(13, 13)
        Me.grpReportControl.Name = "grpReportControl"
        Me.grpReportControl.Size = New System.Drawing.Size(446, 85)
        Me.grpReportControl.TabIndex = 0
        Me.grpReportControl.TabStop = False
        Me.grpReportControl.Text = "Report Control and Format"
        '
        'cboFooterSettings
        '
        Me.cboFooterSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFooterSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboFooterSettings.FormattingEnabled = True
        Me.cboFooterSettings.Items.AddRange(New Object() {"[Long Date]", "[Company Name]", "[Short Date]"})
        Me.cboFooterSettings.Location = New System.Drawing.Point(146, 49)
        Me.cboFooterSettings.Name = "cboFooterSettings"
        Me.cboFooterSettings.Size = New System.Drawing.Size(288, 21)
        Me.cboFooterSettings.TabIndex = 3
        '
        'lblFooter
        '
        Me.lblFooter.AutoSize = True
        Me.lblFooter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFooter.ForeColor = System.Drawing.Color.Black
        Me.lblFooter.Location = New System.Drawing.Point(12, 52)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(37, 13)
        Me.lblFooter.TabIndex = 2
        Me.lblFooter.Text = "Footer"
        '
        'cboHeaderSettings
        '
        Me.cboHeaderSettings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHeaderSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboHeaderSettings.FormattingEnabled = True
        Me.cboHeaderSettings.Items.AddRange(New Object() {"[Company Name]", "[Short Date]", "[Long Date]"})
        Me.cboHeaderSettings.Location = New System.Drawing.Point(146, 22)
        Me.cboHeaderSettings.Name = "cboHeaderSettings"
        Me.cboHeaderSettings.Size = New System.Drawing.Size(288, 21)
        Me.cboHeaderSettings.TabIndex = 1
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Black
        Me.lblHeader.Location = New System.Drawing.Point(12, 25)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(42, 13)
        Me.lblHeader.TabIndex = 0
        Me.lblHeader.Text = "Header"
        '
        'frmReportSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(471, 181)
        Me.Controls.Add(Me.grpReportControl)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSave)
        Me.KeyPreview = True
        Me.Name = "frmReportSettings"
        Me.Text = "Report Settings"
        Me.grpReportControl.ResumeLayout(False)
        Me.grpReportControl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents grpReportControl As System.Windows.Forms.GroupBox
    Friend WithEvents cboFooterSettings As System.Windows.Forms.ComboBox
    Friend WithEvents lblFooter As System.Windows.Forms.Label
    Friend WithEvents cboHeaderSettings As System.Windows.Forms.ComboBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
End Class
