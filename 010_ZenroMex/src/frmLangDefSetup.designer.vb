<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLangDefSetup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLangDefSetup))
        Me.cboLanguage = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.fraLangDefinition = New System.Windows.Forms.Panel()
        Me.lblFontCharSet = New System.Windows.Forms.Label()
        Me.cboLangID = New System.Windows.Forms.ComboBox()
        Me.txtLangID = New System.Windows.Forms.TextBox()
        Me.cmdChangeFont = New System.Windows.Forms.Button()
        Me.txtLangName = New System.Windows.Forms.TextBox()
        Me.lblFontName = New System.Windows.Forms.Label()
        Me.lblFontNameDisplay = New System.Windows.Forms.Label()
        Me.lblLangID = New System.Windows.Forms.Label()
        Me.lblFontSize = New System.Windows.Forms.Label()
        Me.lblFontSizeDisplay = New System.Windows.Forms.Label()
        Me.DlgFont = New System.Windows.Forms.FontDialog()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.mnuAdd = New System.Windows.Forms.ToolStripButton()
        Me.mnuDelete = New System.Windows.Forms.ToolStripButton()
        Me.mnuAccept = New System.Windows.Forms.ToolStripButton()
        Me.mnuCancel = New System.Windows.Forms.ToolStripButton()
        Me.fraLangDefinition.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboLanguage
        '
        Me.cboLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguage.FormattingEnabled = True
        Me.cboLanguage.Location = New System.Drawing.Point(172, 43)
        Me.cboLanguage.Name = "cboLanguage"
        Me.cboLanguage.Size = New System.Drawing.Size(191, 21)
        Me.cboLanguage.TabIndex = 2
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanguage.Location = New System.Drawing.Point(36, 46)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(63, 13)
        Me.lblLanguage.TabIndex = 1
        Me.lblLanguage.Text = "Language"
        '
        'fraLangDefinition
        '
        Me.fraLangDefinition.BackColor = System.Drawing.SystemColors.Control
        Me.fraLangDefinition.Controls.Add(Me.lblFontCharSet)
        Me.fraLangDefinition.Controls.Add(Me.cboLangID)
        Me.fraLangDefinition.Controls.Add(Me.txtLangID)
        Me.fraLangDefinition.Controls.Add(Me.cmdChangeFont)
        Me.fraLangDefinition.Controls.Add(Me.txtLangName)
        Me.fraLangDefinition.Controls.Add(Me.lblFontName)
        Me.fraLangDefinition.Controls.Add(Me.lblFontNameDisplay)
        Me.fraLangDefinition.Controls.Add(Me.lblLangID)
        Me.fraLangDefinition.Controls.Add(Me.lblFontSize)
        Me.fraLangDefinition.Controls.Add(Me.lblFontSizeDisplay)
        Me.fraLangDefinition.Cursor = System.Windows.Forms.Cursors.Default
        Me.fraLangDefinition.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraLangDefinition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraLangDefinition.Location = New System.Drawing.Point(12, 71)
        Me.fraLangDefinition.Name = "fraLangDefinition"
        Me.fraLangDefinition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraLangDefinition.Size = New System.Drawing.Size(512, 152)
        Me.fraLangDefinition.TabIndex = 3
        '
        'lblFontCharSet
        '
        Me.lblFontCharSet.BackColor = System.Drawing.Color.White
        Me.lblFontCharSet.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFontCharSet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontCharSet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontCharSet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontCharSet.Location = New System.Drawing.Point(224, 120)
        Me.lblFontCharSet.Name = "lblFontCharSet"
        Me.lblFontCharSet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontCharSet.Size = New System.Drawing.Size(58, 25)
        Me.lblFontCharSet.TabIndex = 12
        Me.lblFontCharSet.Visible = False
        '
        'cboLangID
        '
        Me.cboLangID.AccessibleRole = System.Windows.Forms.AccessibleRole.ListItem
        Me.cboLangID.BackColor = System.Drawing.SystemColors.Window
        Me.cboLangID.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLangID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLangID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLangID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLangID.Location = New System.Drawing.Point(160, 48)
        Me.cboLangID.Name = "cboLangID"
        Me.cboLangID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLangID.Size = New System.Drawing.Size(191, 21)
        Me.cboLangID.TabIndex = 5
        '
        'txtLangID
        '
        Me.txtLangID.AcceptsReturn = True
        Me.txtLangID.BackColor = System.Drawing.SystemColors.Window
        Me.txtLangID.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLangID.Enabled = False
        Me.txtLangID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLangID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLangID.Location = New System.Drawing.Point(357, 48)
        Me.txtLangID.MaxLength = 3
        Me.txtLangID.Name = "txtLangID"
        Me.txtLangID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLangID.Size = New System.Drawing.Size(58, 21)
        Me.txtLangID.TabIndex = 6
        '
        'cmdChangeFont
        '
        Me.cmdChangeFont.BackColor = System.Drawing.SystemColors.Control
        Me.cmdChangeFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdChangeFont.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdChangeFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdChangeFont.Image = CType(resources.GetObject("cmdChangeFont.Image"), System.Drawing.Image)
        Me.cmdChangeFont.Location = New System.Drawing.Point(453, 83)
        Me.cmdChangeFont.Name = "cmdChangeFont"
        Me.cmdChangeFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdChangeFont.Size = New System.Drawing.Size(41, 33)
        Me.cmdChangeFont.TabIndex = 9
        Me.cmdChangeFont.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdChangeFont.UseVisualStyleBackColor = False
        '
        'txtLangName
        '
        Me.txtLangName.AcceptsReturn = True
        Me.txtLangName.BackColor = System.Drawing.SystemColors.Window
        Me.txtLangName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLangName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLangName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLangName.Location = New System.Drawing.Point(160, 8)
        Me.txtLangName.MaxLength = 36
        Me.txtLangName.Name = "txtLangName"
        Me.txtLangName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLangName.Size = New System.Drawing.Size(334, 21)
        Me.txtLangName.TabIndex = 3
        '
        'lblFontName
        '
        Me.lblFontName.AutoSize = True
        Me.lblFontName.BackColor = System.Drawing.Color.Transparent
        Me.lblFontName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontName.Location = New System.Drawing.Point(24, 85)
        Me.lblFontName.Name = "lblFontName"
        Me.lblFontName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontName.Size = New System.Drawing.Size(74, 13)
        Me.lblFontName.TabIndex = 7
        Me.lblFontName.Text = "Screen Font"
        Me.lblFontName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFontNameDisplay
        '
        Me.lblFontNameDisplay.BackColor = System.Drawing.Color.White
        Me.lblFontNameDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFontNameDisplay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontNameDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontNameDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontNameDisplay.Location = New System.Drawing.Point(160, 84)
        Me.lblFontNameDisplay.Name = "lblFontNameDisplay"
        Me.lblFontNameDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontNameDisplay.Size = New System.Drawing.Size(290, 25)
        Me.lblFontNameDisplay.TabIndex = 8
        '
        'lblLangID
        '
        Me.lblLangID.AutoSize = True
        Me.lblLangID.BackColor = System.Drawing.Color.Transparent
        Me.lblLangID.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLangID.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLangID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLangID.Location = New System.Drawing.Point(25, 48)
        Me.lblLangID.Name = "lblLangID"
        Me.lblLangID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLangID.Size = New System.Drawing.Size(78, 13)
        Me.lblLangID.TabIndex = 4
        Me.lblLangID.Text = "Language ID"
        Me.lblLangID.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFontSize
        '
        Me.lblFontSize.AutoSize = True
        Me.lblFontSize.BackColor = System.Drawing.Color.Transparent
        Me.lblFontSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontSize.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontSize.Location = New System.Drawing.Point(25, 120)
        Me.lblFontSize.Name = "lblFontSize"
        Me.lblFontSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontSize.Size = New System.Drawing.Size(58, 13)
        Me.lblFontSize.TabIndex = 10
        Me.lblFontSize.Text = "Font Size"
        Me.lblFontSize.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblFontSizeDisplay
        '
        Me.lblFontSizeDisplay.BackColor = System.Drawing.Color.White
        Me.lblFontSizeDisplay.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFontSizeDisplay.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontSizeDisplay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontSizeDisplay.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontSizeDisplay.Location = New System.Drawing.Point(160, 120)
        Me.lblFontSizeDisplay.Name = "lblFontSizeDisplay"
        Me.lblFontSizeDisplay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontSizeDisplay.Size = New System.Drawing.Size(58, 25)
        Me.lblFontSizeDisplay.TabIndex = 11
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuDelete, Me.mnuAccept, Me.mnuCancel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(530, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.TabStop = True
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'mnuAdd
        '
        Me.mnuAdd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuAdd.Image = CType(resources.GetObject("mnuAdd.Image"), System.Drawing.Image)
        Me.mnuAdd.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuAdd.Name = "mnuAdd"
        Me.mnuAdd.Size = New System.Drawing.Size(23, 22)
        '
        'mnuDelete
        '
        Me.mnuDelete.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuDelete.Image = CType(resources.GetObject("mnuDelete.Image"), System.Drawing.Image)
        Me.mnuDelete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.Size = New System.Drawing.Size(23, 22)
        '
        'mnuAccept
        '
        Me.mnuAccept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuAccept.Image = CType(resources.GetObject("mnuAccept.Image"), System.Drawing.Image)
        Me.mnuAccept.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuAccept.Name = "mnuAccept"
        Me.mnuAccept.Size = New System.Drawing.Size(23, 22)
        '
        'mnuCancel
        '
        Me.mnuCancel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuCancel.Image = CType(resources.GetObject("mnuCancel.Image"), System.Drawing.Image)
        Me.mnuCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuCancel.Name = "mnuCancel"
        Me.mnuCancel.Size = New System.Drawing.Size(23, 22)
        '
        'frmLangDefSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(530, 228)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.fraLangDefinition)
        Me.Controls.Add(Me.lblLanguage)
        Me.Controls.Add(Me.cboLanguage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLangDefSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Language Setup"
        Me.fraLangDefinition.ResumeLayout(False)
        Me.fraLangDefinition.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Public WithEvents fraLangDefinition As System.Windows.Forms.Panel
    Public WithEvents cboLangID As System.Windows.Forms.ComboBox
    Public WithEvents txtLangID As System.Windows.Forms.TextBox
    Public WithEvents cmdChangeFont As System.Windows.Forms.Button
    Public WithEvents txtLangName As System.Windows.Forms.TextBox
    Public WithEvents lblFontName As System.Windows.Forms.Label
    Public WithEvents lblFontNameDisplay As System.Windows.Forms.Label
    Public WithEvents lblLangID As System.Windows.Forms.Label
    Public WithEvents lblFontSize As System.Windows.Forms.Label
    Public WithEvents lblFontSizeDisplay As System.Windows.Forms.Label
    Friend WithEvents DlgFont As System.Windows.Forms.FontDialog
    Public WithEvents lblFontCharSet As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuAccept As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuCancel As System.Windows.Forms.ToolStripButton
End Class
