<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEmailFeedbank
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEmailFeedbank))
        Me.grpEmailFeedbank = New System.Windows.Forms.GroupBox()
        Me.lblEmailId = New System.Windows.Forms.Label()
        Me.txtEmailId = New System.Windows.Forms.TextBox()
        Me.optSelected = New System.Windows.Forms.RadioButton()
        Me.optDefault = New System.Windows.Forms.RadioButton()
        Me.lblEmailTo = New System.Windows.Forms.Label()
        Me.lblLastEdit = New System.Windows.Forms.Label()
        Me.lblEditedOn = New System.Windows.Forms.Label()
        Me.lblSelectFeedbank = New System.Windows.Forms.Label()
        Me.cmbSelectFeedbank = New System.Windows.Forms.ComboBox()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblStatusDisplay = New System.Windows.Forms.ToolStripStatusLabel()
        Me.grpEmailFeedbank.SuspendLayout()
        Me.oStatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpEmailFeedbank
        '
        Me.grpEmailFeedbank.Controls.Add(Me.lblEmailId)
        Me.grpEmailFeedbank.Controls.Add(Me.txtEmailId)
        Me.grpEmailFeedbank.Controls.Add(Me.optSelected)
        Me.grpEmailFeedbank.Controls.Add(Me.optDefault)
        Me.grpEmailFeedbank.Controls.Add(Me.lblEmailTo)
        Me.grpEmailFeedbank.Controls.Add(Me.lblLastEdit)
        Me.grpEmailFeedbank.Controls.Add(Me.lblEditedOn)
        Me.grpEmailFeedbank.Controls.Add(Me.lblSelectFeedbank)
        Me.grpEmailFeedbank.Controls.Add(Me.cmbSelectFeedbank)
        Me.grpEmailFeedbank.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpEmailFeedbank.Location = New System.Drawing.Point(13, 13)
        Me.grpEmailFeedbank.Name = "grpEmailFeedbank"
        Me.grpEmailFeedbank.Size = New System.Drawing.Size(403, 149)
        Me.grpEmailFeedbank.TabIndex = 0
        Me.grpEmailFeedbank.TabStop = False
        Me.grpEmailFeedbank.Text = "Email Feedbank"
        '
        'lblEmailId
        '
        Me.lblEmailId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmailId.ForeColor = System.Drawing.Color.Black
        Me.lblEmailId.Location = New System.Drawing.Point(6, 110)
        Me.lblEmailId.Name = "lblEmailId"
        Me.lblEmailId.Size = New System.Drawing.Size(159, 24)
        Me.lblEmailId.TabIndex = 63
        Me.lblEmailId.Text = "Email ID"
        '
        'txtEmailId
        '
        Me.txtEmailId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmailId.Location = New System.Drawing.Point(171, 110)
        Me.txtEmailId.Name = "txtEmailId"
        Me.txtEmailId.Size = New System.Drawing.Size(226, 20)
        Me.txtEmailId.TabIndex = 62
        '
        'optSelected
        '
        Me.optSelected.AutoSize = True
        Me.optSelected.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSelected.Location = New System.Drawing.Point(256, 79)
        Me.optSelected.Name = "optSelected"
        Me.optSelected.Size = New System.Drawing.Size(67, 17)
        Me.optSelected.TabIndex = 61
        Me.optSelected.Text = "Selected"
        Me.optSelected.UseVisualStyleBackColor = True
        '
        'optDefault
        '
        Me.optDefault.AutoSize = True
        Me.optDefault.Checked = True
        Me.optDefault.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optDefault.Location = New System.Drawing.Point(172, 79)
        Me.optDefault.Name = "optDefault"
        Me.optDefault.Size = New System.Drawing.Size(59, 17)
        Me.optDefault.TabIndex = 60
        Me.optDefault.TabStop = True
        Me.optDefault.Text = "Default"
        Me.optDefault.UseVisualStyleBackColor = True
        '
        'lblEmailTo
        '
        Me.lblEmailTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmailTo.ForeColor = System.Drawing.Color.Black
        Me.lblEmailTo.Location = New System.Drawing.Point(6, 79)
        Me.lblEmailTo.Name = "lblEmailTo"
        Me.lblEmailTo.Size = New System.Drawing.Size(159, 24)
        Me.lblEmailTo.TabIndex = 59
        Me.lblEmailTo.Text = "Email To"
        '
        'lblLastEdit
        '
        Me.lblLastEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLastEdit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLastEdit.ForeColor = System.Drawing.Color.Black
        Me.lblLastEdit.Location = New System.Drawing.Point(172, 51)
        Me.lblLastEdit.Name = "lblLastEdit"
        Me.lblLastEdit.Size = New System.Drawing.Size(124, 21)
        Me.lblLastEdit.TabIndex = 58
        '
        'lblEditedOn
        '
        Me.lblEditedOn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEditedOn.ForeColor = System.Drawing.Color.Black
        Me.lblEditedOn.Location = New System.Drawing.Point(6, 50)
        Me.lblEditedOn.Name = "lblEditedOn"
        Me.lblEditedOn.Size = New System.Drawing.Size(159, 24)
        Me.lblEditedOn.TabIndex = 49
        Me.lblEditedOn.Text = "Edited On"
        '
        'lblSelectFeedbank
        '
        Me.lblSelectFeedbank.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectFeedbank.ForeColor = System.Drawing.Color.Black
        Me.lblSelectFeedbank.Location = New System.Drawing.Point(6, 16)
        Me.lblSelectFeedbank.Name = "lblSelectFeedbank"
        Me.lblSelectFeedbank.Size = New System.Drawing.Size(159, 21)
        Me.lblSelectFeedbank.TabIndex = 48
        Me.lblSelectFeedbank.Text = "Select Feedbank to email"
        '
        'cmbSelectFeedbank
        '
        Me.cmbSelectFeedbank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectFeedbank.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSelectFeedbank.FormattingEnabled = True
        Me.cmbSelectFeedbank.Items.AddRange(New Object() {"Miriam Feedbank", "Feedbank 1", "Feedbank 2"})
        Me.cmbSelectFeedbank.Location = New System.Drawing.Point(171, 16)
        Me.cmbSelectFeedbank.Name = "cmbSelectFeedbank"
        Me.cmbSelectFeedbank.Size = New System.Drawing.Size(226, 21)
        Me.cmbSelectFeedbank.TabIndex = 47
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatusDisplay})
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 222)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(422, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 53
        '
        'btnAccept
        '
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(326, 168)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 51
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(374, 168)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 52
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblStatusDisplay
        '
        Me.lblStatusDisplay.Name = "lblStatusDisplay"
        Me.lblStatusDisplay.Size = New System.Drawing.Size(0, 15)
        '
        'frmEmailFeedbank
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(422, 242)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpEmailFeedbank)
        Me.KeyPreview = True
        Me.Name = "frmEmailFeedbank"
        Me.Text = "Email Feedbank"
        Me.grpEmailFeedbank.ResumeLayout(False)
        Me.grpEmailFeedbank.PerformLayout()
        Me.oStatusStrip.ResumeLayout(False)
        Me.oStatusStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpEmailFeedbank As System.Windows.Forms.GroupBox
    Friend WithEvents lblSelectFeedbank As System.Windows.Forms.Label
    Friend WithEvents cmbSelectFeedbank As System.Windows.Forms.ComboBox
    Friend WithEvents lblEditedOn As System.Windows.Forms.Label
    Friend WithEvents lblEmailId As System.Windows.Forms.Label
    Friend WithEvents txtEmailId As System.Windows.Forms.TextBox
    Friend WithEvents optSelected As System.Windows.Forms.RadioButton
    Friend WithEvents optDefault As System.Windows.Forms.RadioButton
    Friend WithEvents lblEmailTo As System.Windows.Forms.Label
    Friend WithEvents lblLastEdit As System.Windows.Forms.Label
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblStatusDisplay As System.Windows.Forms.ToolStripStatusLabel
End Class
