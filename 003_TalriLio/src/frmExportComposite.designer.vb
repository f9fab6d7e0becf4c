<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportComposite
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportComposite))
        Me.grpSelectFormat = New System.Windows.Forms.GroupBox()
        Me.optTAGS = New System.Windows.Forms.RadioButton()
        Me.lblExportType = New System.Windows.Forms.Label()
        Me.optXML = New System.Windows.Forms.RadioButton()
        Me.optXF1 = New System.Windows.Forms.RadioButton()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpCompositeSelection = New System.Windows.Forms.GroupBox()
        Me.grpMillCompSelection = New System.Windows.Forms.GroupBox()
        Me.cboMills = New System.Windows.Forms.ComboBox()
        Me.lblSelectMill = New System.Windows.Forms.Label()
        Me.btnSelectComposite = New System.Windows.Forms.Button()
        Me.lblComposite = New System.Windows.Forms.Label()
        Me.optSelectComposites = New System.Windows.Forms.RadioButton()
        Me.optAllComposites = New System.Windows.Forms.RadioButton()
        Me.grpFileSelection = New System.Windows.Forms.GroupBox()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.lblFileToExport = New System.Windows.Forms.Label()
        Me.lblSelectFile = New System.Windows.Forms.Label()
        Me.grpSelectFormat.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.grpCompositeSelection.SuspendLayout()
        Me.grpMillCompSelection.SuspendLayout()
        Me.grpFileSelection.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpSelectFormat
        '
        Me.grpSelectFormat.Controls.Add(Me.optTAGS)
        Me.grpSelectFormat.Controls.Add(Me.lblExportType)
        Me.grpSelectFormat.Controls.Add(Me.optXML)
        Me.grpSelectFormat.Controls.Add(Me.optXF1)
        Me.grpSelectFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSelectFormat.Location = New System.Drawing.Point(12, 12)
        Me.grpSelectFormat.Name = "grpSelectFormat"
        Me.grpSelectFormat.Size = New System.Drawing.Size(486, 42)
        Me.grpSelectFormat.TabIndex = 0
        Me.grpSelectFormat.TabStop = False
        Me.grpSelectFormat.Text = "Select Format"
        '
        'optTAGS
        '
        Me.optTAGS.Location = New System.Drawing.Point(378, 14)
        Me.optTAGS.Name = "optTAGS"
        Me.optTAGS.Size = New System.Drawing.Size(86, 17)
        Me.optTAGS.TabIndex = 3
        Me.optTAGS.TabStop = True
        Me.optTAGS.Text = "TAGS"
        Me.optTAGS.UseVisualStyleBackColor = True
        '
        'lblExportType
        '
        Me.lblExportType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExportType.ForeColor = System.Drawing.Color.Black
        Me.lblExportType.Location = New System.Drawing.Point(11, 16)
        Me.lblExportType.Name = "lblExportType"
        Me.lblExportType.Size = New System.Drawing.Size(121, 13)
        Me.lblExportType.TabIndex = 0
        Me.lblExportType.Text = "Select Type"
        '
        'optXML
        '
        Me.optXML.Location = New System.Drawing.Point(275, 14)
        Me.optXML.Name = "optXML"
        Me.optXML.Size = New System.Drawing.Size(60, 17)
        Me.optXML.TabIndex = 2
        Me.optXML.TabStop = True
        Me.optXML.Text = "XML"
        Me.optXML.UseVisualStyleBackColor = True
        '
        'optXF1
        '
        Me.optXF1.Checked = True
        Me.optXF1.Location = New System.Drawing.Point(158, 14)
        Me.optXF1.Name = "optXF1"
        Me.optXF1.Size = New System.Drawing.Size(57, 17)
        Me.optXF1.TabIndex = 1
        Me.optXF1.TabStop = True
        Me.optXF1.Text = "XF1"
        Me.optXF1.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 332)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(504, 22)
        Me.oStatusStrip.TabIndex = 5
        Me.oStatusStrip.Text = "StatusStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 17)
        '
        'btnExport
        '
        Me.btnExport.CausesValidation = False
        Me.btnExport.Image = CType(resources.GetObject("btnExport.Image"), System.Drawing.Image)
        Me.btnExport.Location = New System.Drawing.Point(408, 282)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(42, 42)
        Me.btnExport.TabIndex = 3
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(456, 282)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 4
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grpCompositeSelection
        '
        Me.grpCompositeSelection.Controls.Add(Me.grpMillCompSelection)
        Me.grpCompositeSelection.Controls.Add(Me.optSelectComposites)
        Me.grpCompositeSelection.Controls.Add(Me.optAllComposites)
        Me.grpCompositeSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCompositeSelection.Location = New System.Drawing.Point(12, 60)
        Me.grpCompositeSelection.Name = "grpCompositeSelection"
        Me.grpCompositeSelection.Size = New System.Drawing.Size(486, 142)
        Me.grpCompositeSelection.TabIndex = 1
        Me.grpCompositeSelection.TabStop = False
        Me.grpCompositeSelection.Text = "Composite Selection"
        '
        'grpMillCompSelection
        '
        Me.grpMillCompSelection.Controls.Add(Me.cboMills)
        Me.grpMillCompSelection.Controls.Add(Me.lblSelectMill)
        Me.grpMillCompSelection.Controls.Add(Me.btnSelectComposite)
        Me.grpMillCompSelection.Controls.Add(Me.lblComposite)
        Me.grpMillCompSelection.Enabled = False
        Me.grpMillCompSelection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMillCompSelection.Location = New System.Drawing.Point(153, 47)
        Me.grpMillCompSelection.Name = "grpMillCompSelection"
        Me.grpMillCompSelection.Size = New System.Drawing.Size(327, 86)
        Me.grpMillCompSelection.TabIndex = 2
        Me.grpMillCompSelection.TabStop = False
        '
        'cboMills
        '
        Me.cboMills.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMills.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMills.FormattingEnabled = True
        Me.cboMills.Items.AddRange(New Object() {"Central", "West", "DURBAL", "Main Mill", "Test", "Secondary Mill"})
        Me.cboMills.Location = New System.Drawing.Point(145, 19)
        Me.cboMills.Name = "cboMills"
        Me.cboMills.Size = New System.Drawing.Size(166, 21)
        Me.cboMills.TabIndex = 1
        '
        'lblSelectMill
        '
        Me.lblSelectMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectMill.ForeColor = System.Drawing.Color.Black
        Me.lblSelectMill.Location = New System.Drawing.Point(14, 22)
        Me.lblSelectMill.Name = "lblSelectMill"
        Me.lblSelectMill.Size = New System.Drawing.Size(84, 18)
        Me.lblSelectMill.TabIndex = 0
        Me.lblSelectMill.Text = "* Select Mill"
        '
        'btnSelectComposite
        '
        Me.btnSelectComposite.Image = CType(resources.GetObject("btnSelectComposite.Image"), System.Drawing.Image)
        Me.btnSelectComposite.Location = New System.Drawing.Point(145, 50)
        Me.btnSelectComposite.Name = "btnSelectComposite"
        Me.btnSelectComposite.Size = New System.Drawing.Size(31, 27)
        Me.btnSelectComposite.TabIndex = 3
        Me.btnSelectComposite.UseVisualStyleBackColor = True
        '
        'lblComposite
        '
        Me.lblComposite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComposite.Location = New System.Drawing.Point(14, 57)
        Me.lblComposite.Name = "lblComposite"
        Me.lblComposite.Size = New System.Drawing.Size(125, 20)
        Me.lblComposite.TabIndex = 2
        Me.lblComposite.Text = "* Composites"
        '
        'optSelectComposites
        '
        Me.optSelectComposites.AutoSize = True
        Me.optSelectComposites.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSelectComposites.Location = New System.Drawing.Point(158, 24)
        Me.optSelectComposites.Name = "optSelectComposites"
        Me.optSelectComposites.Size = New System.Drawing.Size(143, 17)
        Me.optSelectComposites.TabIndex = 1
        Me.optSelectComposites.TabStop = True
        Me.optSelectComposites.Text = "Selected Composites"
        Me.optSelectComposites.UseVisualStyleBackColor = True
        '
        'optAllComposites
        '
        Me.optAllComposites.AutoSize = True
        Me.optAllComposites.Checked = True
        Me.optAllComposites.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optAllComposites.Location = New System.Drawing.Point(14, 24)
        Me.optAllComposites.Name = "optAllComposites"
        Me.optAllComposites.Size = New System.Drawing.Size(107, 17)
        Me.optAllComposites.TabIndex = 0
        Me.optAllComposites.TabStop = True
        Me.optAllComposites.Text = "All Composites"
        Me.optAllComposites.UseVisualStyleBackColor = True
        '
        'grpFileSelection
        '
        Me.grpFileSelection.Controls.Add(Me.btnSelectFile)
        Me.grpFileSelection.Controls.Add(Me.lblFileToExport)
        Me.grpFileSelection.Controls.Add(Me.lblSelectFile)
        Me.grpFileSelection.Location = New System.Drawing.Point(12, 205)
        Me.grpFileSelection.Name = "grpFileSelection"
        Me.grpFileSelection.Size = New System.Drawing.Size(486, 71)
        Me.grpFileSelection.TabIndex = 2
        Me.grpFileSelection.TabStop = False
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Image = CType(resources.GetObject("btnSelectFile.Image"), System.Drawing.Image)
        Me.btnSelectFile.Location = New System.Drawing.Point(455, 16)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(25, 23)
        Me.btnSelectFile.TabIndex = 2
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'lblFileToExport
        '
        Me.lblFileToExport.BackColor = System.Drawing.SystemColors.Control
        Me.lblFileToExport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFileToExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFileToExport.ForeColor = System.Drawing.Color.Black
        Me.lblFileToExport.Location = New System.Drawing.Point(153, 16)
        Me.lblFileToExport.Name = "lblFileToExport"
        Me.lblFileToExport.Size = New System.Drawing.Size(296, 47)
        Me.lblFileToExport.TabIndex = 1
        '
        'lblSelectFile
        '
        Me.lblSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFile.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFile.Location = New System.Drawing.Point(6, 16)
        Me.lblSelectFile.Name = "lblSelectFile"
        Me.lblSelectFile.Size = New System.Drawing.Size(141, 13)
        Me.lblSelectFile.TabIndex = 0
        Me.lblSelectFile.Text = "Select File to Export"
        '
        'frmExportComposite
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(504, 354)
        Me.Controls.Add(Me.grpFileSelection)
        Me.Controls.Add(Me.grpCompositeSelection)
        Me.Controls.Add(Me.btnExport)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpSelectFormat)
        Me.KeyPreview = True
        Me.Name = "frmExportComposite"
        Me.Text = "Export Composites"
        Me.grpSelectFormat.ResumeLayout(False)
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.grpCompositeSelection.ResumeLayout(False)
        Me.grpCompositeSelection.PerformLayout()
        Me.grpMillCompSelection.ResumeLayout(False)
        Me.grpFileSelection.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpSelectFormat As System.Windows.Forms.GroupBox
    Friend WithEvents lblExportType As System.Windows.Forms.Label
    Friend WithEvents optXML As System.Windows.Forms.RadioButton
    Friend WithEvents optXF1 As System.Windows.Forms.RadioButton
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpCompositeSelection As System.Windows.Forms.GroupBox
    Friend WithEvents grpMillCompSelection As System.Windows.Forms.GroupBox
    Friend WithEvents optSelectComposites As System.Windows.Forms.RadioButton
    Friend WithEvents optAllComposites As System.Windows.Forms.RadioButton
    Friend WithEvents cboMills As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectMill As System.Windows.Forms.Label
    Friend WithEvents btnSelectComposite As System.Windows.Forms.Button
    Friend WithEvents lblComposite As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents grpFileSelection As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectFile As System.Windows.Forms.Button
    Friend WithEvents lblFileToExport As System.Windows.Forms.Label
    Friend WithEvents lblSelectFile As System.Windows.Forms.Label
    Friend WithEvents optTAGS As System.Windows.Forms.RadioButton

End Class
