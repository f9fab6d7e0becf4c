<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMillSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMillSettings))
        Me.cboMills = New System.Windows.Forms.ComboBox()
        Me.lblSelectDefaultMill = New System.Windows.Forms.Label()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.oMenu = New System.Windows.Forms.ToolStrip()
        Me.mnuNewIngredeint = New System.Windows.Forms.ToolStripButton()
        Me.mnuDelete = New System.Windows.Forms.ToolStripButton()
        Me.mnuCopyIngredient = New System.Windows.Forms.ToolStripButton()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.grpMillSetings = New System.Windows.Forms.GroupBox()
        Me.oMenu.SuspendLayout()
        Me.grpMillSetings.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboMills
        '
        Me.cboMills.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMills.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboMills.FormattingEnabled = True
        Me.cboMills.Location = New System.Drawing.Point(145, 16)
        Me.cboMills.Name = "cboMills"
        Me.cboMills.Size = New System.Drawing.Size(237, 21)
        Me.cboMills.TabIndex = 18
        '
        'lblSelectDefaultMill
        '
        Me.lblSelectDefaultMill.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSelectDefaultMill.ForeColor = System.Drawing.Color.Black
        Me.lblSelectDefaultMill.Location = New System.Drawing.Point(8, 17)
        Me.lblSelectDefaultMill.Name = "lblSelectDefaultMill"
        Me.lblSelectDefaultMill.Size = New System.Drawing.Size(131, 13)
        Me.lblSelectDefaultMill.TabIndex = 17
        Me.lblSelectDefaultMill.Text = "Select Default Mill"
        '
        'btnAccept
        '
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(327, 80)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 19
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(375, 80)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 20
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'oMenu
        '
        Me.oMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNewIngredeint, Me.mnuDelete, Me.mnuCopyIngredient})
        Me.oMenu.Location = New System.Drawing.Point(0, 0)
        Me.oMenu.Name = "oMenu"
        Me.oMenu.Size = New System.Drawing.Size(394, 25)
        Me.oMenu.TabIndex = 31
        Me.oMenu.TabStop = True
        Me.oMenu.Visible = False
        '
        'mnuNewIngredeint
        '
        Me.mnuNewIngredeint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuNewIngredeint.Image = CType(resources.GetObject("mnuNewIngredeint.Image"), System.Drawing.Image)
        Me.mnuNewIngredeint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuNewIngredeint.Name = "mnuNewIngredeint"
        Me.mnuNewIngredeint.Size = New System.Drawing.Size(23, 22)
        Me.mnuNewIngredeint.Text = "New Mill"
        '
        'mnuDelete
        '
        Me.mnuDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDelete.Image = CType(resources.GetObject("mnuDelete.Image"), System.Drawing.Image)
        Me.mnuDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(23, 22)
        Me.mnuDelete.Text = "Delete Mill"
        '
        'mnuCopyIngredient
        '
        Me.mnuCopyIngredient.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuCopyIngredient.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCopyIngredient.Name = "mnuCopyIngredient"
        Me.mnuCopyIngredient.Size = New System.Drawing.Size(25, 22)
        Me.mnuCopyIngredient.Text = "SD"
        Me.mnuCopyIngredient.ToolTipText = "Set Default"
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 135)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(429, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 32
        '
        'grpMillSetings
        '
        Me.grpMillSetings.Controls.Add(Me.lblSelectDefaultMill)
        Me.grpMillSetings.Controls.Add(Me.cboMills)
        Me.grpMillSetings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMillSetings.Location = New System.Drawing.Point(12, 13)
        Me.grpMillSetings.Name = "grpMillSetings"
        Me.grpMillSetings.Size = New System.Drawing.Size(405, 61)
        Me.grpMillSetings.TabIndex = 33
        Me.grpMillSetings.TabStop = False
        Me.grpMillSetings.Text = "Default Mill"
        '
        'frmMillSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(429, 155)
        Me.Controls.Add(Me.grpMillSetings)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.oMenu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMillSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mill Settings"
        Me.oMenu.ResumeLayout(False)
        Me.oMenu.PerformLayout()
        Me.grpMillSetings.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboMills As System.Windows.Forms.ComboBox
    Friend WithEvents lblSelectDefaultMill As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents oMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuNewIngredeint As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuCopyIngredient As System.Windows.Forms.ToolStripButton
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents grpMillSetings As System.Windows.Forms.GroupBox
End Class
