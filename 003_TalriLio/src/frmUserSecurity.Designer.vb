<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserSecurity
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserSecurity))
    Me.grpLoginDetails = New System.Windows.Forms.GroupBox()
    Me.txtUserId = New System.Windows.Forms.TextBox()
    Me.lblUserId = New System.Windows.Forms.Label()
    Me.btnSelectUserId = New System.Windows.Forms.Button()
    Me.cmbAccess = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.txtColumnMenu = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.grpUserAccess = New System.Windows.Forms.GroupBox()
    Me.grdUserSecurity = New System.Windows.Forms.DataGridView()
    Me.btnClose = New System.Windows.Forms.Button()
    Me.btnSave = New System.Windows.Forms.Button()
    Me.grpLoginDetails.SuspendLayout()
    Me.grpUserAccess.SuspendLayout()
    CType(Me.grdUserSecurity, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'grpLoginDetails
    '
    Me.grpLoginDetails.Controls.Add(Me.txtUserId)
    Me.grpLoginDetails.Controls.Add(Me.lblUserId)
    Me.grpLoginDetails.Controls.Add(Me.btnSelectUserId)
    Me.grpLoginDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpLoginDetails.Location = New System.Drawing.Point(3, 6)
    Me.grpLoginDetails.Name = "grpLoginDetails"
    Me.grpLoginDetails.Size = New System.Drawing.Size(555, 64)
    Me.grpLoginDetails.TabIndex = 0
    Me.grpLoginDetails.TabStop = False
    Me.grpLoginDetails.Text = "User Details"
    '
    'txtUserId
    '
    Me.txtUserId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.txtUserId.Location = New System.Drawing.Point(145, 23)
    Me.txtUserId.Name = "txtUserId"
    Me.txtUserId.Size = New System.Drawing.Size(130, 20)
    Me.txtUserId.TabIndex = 1
    '
    'lblUserId
    '
    Me.lblUserId.AutoSize = True
    Me.lblUserId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblUserId.Location = New System.Drawing.Point(41, 23)
    Me.lblUserId.Name = "lblUserId"
    Me.lblUserId.Size = New System.Drawing.Size(50, 13)
    Me.lblUserId.TabIndex = 0
    Me.lblUserId.Text = "User ID"
    '
    'btnSelectUserId
    '
    Me.btnSelectUserId.Image = CType(resources.GetObject("btnSelectUserId.Image"), System.Drawing.Image)
    Me.btnSelectUserId.Location = New System.Drawing.Point(281, 23)
    Me.btnSelectUserId.Name = "btnSelectUserId"
    Me.btnSelectUserId.Size = New System.Drawing.Size(31, 27)
    Me.btnSelectUserId.TabIndex = 2
    Me.btnSelectUserId.UseVisualStyleBackColor = True
    '
    'cmbAccess
    '
    Me.cmbAccess.HeaderText = "Access"
    Me.cmbAccess.Items.AddRange(New Object() {"No Access", "Read Only", "Read/Write", "Read/Write/Delete"})
    Me.cmbAccess.Name = "cmbAccess"
    Me.cmbAccess.Width = 170
    '
    'txtColumnMenu
    '
    Me.txtColumnMenu.HeaderText = "Menu"
    Me.txtColumnMenu.Name = "txtColumnMenu"
    Me.txtColumnMenu.Width = 250
    '
    'grpUserAccess
    '
    Me.grpUserAccess.Controls.Add(Me.grdUserSecurity)
    Me.grpUserAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grpUserAccess.Location = New System.Drawing.Point(3, 76)
    Me.grpUserAccess.Name = "grpUserAccess"
    Me.grpUserAccess.Size = New System.Drawing.Size(557, 463)
    Me.grpUserAccess.TabIndex = 1
    Me.grpUserAccess.TabStop = False
    Me.grpUserAccess.Text = "User Access"
    '
    'grdUserSecurity
    '
    Me.grdUserSecurity.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.grdUserSecurity.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.txtColumnMenu, Me.cmbAccess})
    Me.grdUserSecurity.Location = New System.Drawing.Point(5, 17)
    Me.grdUserSecurity.Name = "grdUserSecurity"
    Me.grdUserSecurity.RowHeadersWidth = 30
    Me.grdUserSecurity.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.grdUserSecurity.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
    Me.grdUserSecurity.Size = New System.Drawing.Size(549, 440)
    Me.grdUserSecurity.TabIndex = 0
    '
    'btnClose
    '
    Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
    Me.btnClose.Location = New System.Drawing.Point(515, 545)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(42, 42)
    Me.btnClose.TabIndex = 3
    Me.btnClose.UseVisualStyleBackColor = True
    '
    'btnSave
    '
    Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
    Me.btnSave.Location = New System.Drawing.Point(467, 545)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(42, 42)
    Me.btnSave.TabIndex = 2
    Me.btnSave.UseVisualStyleBackColor = True
    '
    'frmUserSecurity
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btnClose
    Me.ClientSize = New System.Drawing.Size(563, 599)
    Me.Controls.Add(Me.btnSave)
    Me.Controls.Add(Me.btnClose)
    Me.Controls.Add(Me.grpLoginDetails)
    Me.Controls.Add(Me.grpUserAccess)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmUserSecurity"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "User Security"
    Me.grpLoginDetails.ResumeLayout(False)
    Me.grpLoginDetails.PerformLayout()
    Me.grpUserAccess.ResumeLayout(False)
    CType(Me.grdUserSecurity, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents grpLoginDetails As System.Windows.Forms.GroupBox
  Friend WithEvents txtUserId As System.Windows.Forms.TextBox
  Friend WithEvents lblUserId As System.Windows.Forms.Label
  Friend WithEvents btnSelectUserId As System.Windows.Forms.Button
  Friend WithEvents cmbAccess As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents txtColumnMenu As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents grpUserAccess As System.Windows.Forms.GroupBox
  Friend WithEvents grdUserSecurity As System.Windows.Forms.DataGridView
  Friend WithEvents btnSave As System.Windows.Forms.Button
  Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
