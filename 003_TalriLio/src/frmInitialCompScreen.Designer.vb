<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInitialCompScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInitialCompScreen))
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpCompanyId = New System.Windows.Forms.GroupBox()
        Me.btnSetCompnayID = New System.Windows.Forms.Button()
        Me.txtCompanyId = New System.Windows.Forms.TextBox()
        Me.grpAdminInfo = New System.Windows.Forms.GroupBox()
        Me.txtReEnterPwd = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtAdminName = New System.Windows.Forms.TextBox()
        Me.lblReEnterPwd = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblAdminName = New System.Windows.Forms.Label()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.grpCompanyId.SuspendLayout()
        Me.grpAdminInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAccept
        '
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(364, 215)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 2
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(412, 215)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 3
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grpCompanyId
        '
        Me.grpCompanyId.Controls.Add(Me.btnSetCompnayID)
        Me.grpCompanyId.Controls.Add(Me.txtCompanyId)
        Me.grpCompanyId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCompanyId.Location = New System.Drawing.Point(12, 12)
        Me.grpCompanyId.Name = "grpCompanyId"
        Me.grpCompanyId.Size = New System.Drawing.Size(442, 55)
        Me.grpCompanyId.TabIndex = 0
        Me.grpCompanyId.TabStop = False
        Me.grpCompanyId.Text = "Company-Id"
        '
        'btnSetCompnayID
        '
        Me.btnSetCompnayID.Location = New System.Drawing.Point(297, 16)
        Me.btnSetCompnayID.Name = "btnSetCompnayID"
        Me.btnSetCompnayID.Size = New System.Drawing.Size(129, 23)
        Me.btnSetCompnayID.TabIndex = 1
        Me.btnSetCompnayID.Text = "Set Company ID"
        Me.btnSetCompnayID.UseVisualStyleBackColor = True
        '
        'txtCompanyId
        '
        Me.txtCompanyId.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCompanyId.Location = New System.Drawing.Point(9, 19)
        Me.txtCompanyId.Name = "txtCompanyId"
        Me.txtCompanyId.ReadOnly = True
        Me.txtCompanyId.Size = New System.Drawing.Size(282, 20)
        Me.txtCompanyId.TabIndex = 0
        Me.txtCompanyId.TabStop = False
        '
        'grpAdminInfo
        '
        Me.grpAdminInfo.Controls.Add(Me.txtReEnterPwd)
        Me.grpAdminInfo.Controls.Add(Me.txtPassword)
        Me.grpAdminInfo.Controls.Add(Me.txtAdminName)
        Me.grpAdminInfo.Controls.Add(Me.lblReEnterPwd)
        Me.grpAdminInfo.Controls.Add(Me.lblPassword)
        Me.grpAdminInfo.Controls.Add(Me.lblAdminName)
        Me.grpAdminInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAdminInfo.Location = New System.Drawing.Point(12, 73)
        Me.grpAdminInfo.Name = "grpAdminInfo"
        Me.grpAdminInfo.Size = New System.Drawing.Size(442, 126)
        Me.grpAdminInfo.TabIndex = 1
        Me.grpAdminInfo.TabStop = False
        Me.grpAdminInfo.Text = "Administrator Information"
        '
        'txtReEnterPwd
        '
        Me.txtReEnterPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReEnterPwd.Location = New System.Drawing.Point(137, 92)
        Me.txtReEnterPwd.Name = "txtReEnterPwd"
        Me.txtReEnterPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReEnterPwd.Size = New System.Drawing.Size(289, 20)
        Me.txtReEnterPwd.TabIndex = 5
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(137, 60)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(289, 20)
        Me.txtPassword.TabIndex = 3
        '
        'txtAdminName
        '
        Me.txtAdminName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAdminName.Location = New System.Drawing.Point(137, 28)
        Me.txtAdminName.Name = "txtAdminName"
        Me.txtAdminName.Size = New System.Drawing.Size(289, 20)
        Me.txtAdminName.TabIndex = 1
        '
        'lblReEnterPwd
        '
        Me.lblReEnterPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReEnterPwd.ForeColor = System.Drawing.Color.Black
        Me.lblReEnterPwd.Location = New System.Drawing.Point(6, 92)
        Me.lblReEnterPwd.Name = "lblReEnterPwd"
        Me.lblReEnterPwd.Size = New System.Drawing.Size(125, 20)
        Me.lblReEnterPwd.TabIndex = 4
        Me.lblReEnterPwd.Text = "Re-Enter Password"
        Me.lblReEnterPwd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPassword
        '
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.Color.Black
        Me.lblPassword.Location = New System.Drawing.Point(6, 60)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(125, 20)
        Me.lblPassword.TabIndex = 2
        Me.lblPassword.Text = "Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAdminName
        '
        Me.lblAdminName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdminName.ForeColor = System.Drawing.Color.Black
        Me.lblAdminName.Location = New System.Drawing.Point(6, 28)
        Me.lblAdminName.Name = "lblAdminName"
        Me.lblAdminName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAdminName.Size = New System.Drawing.Size(125, 20)
        Me.lblAdminName.TabIndex = 0
        Me.lblAdminName.Text = "Administrator Name"
        Me.lblAdminName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 265)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(466, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 4
        '
        'frmInitialCompScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(466, 285)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpAdminInfo)
        Me.Controls.Add(Me.grpCompanyId)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInitialCompScreen"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "JALNENEX Feedbank Manager - Initial Setup"
        Me.grpCompanyId.ResumeLayout(False)
        Me.grpCompanyId.PerformLayout()
        Me.grpAdminInfo.ResumeLayout(False)
        Me.grpAdminInfo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpCompanyId As System.Windows.Forms.GroupBox
    Friend WithEvents txtCompanyId As System.Windows.Forms.TextBox
    Friend WithEvents grpAdminInfo As System.Windows.Forms.GroupBox
    Friend WithEvents txtReEnterPwd As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtAdminName As System.Windows.Forms.TextBox
    Friend WithEvents lblReEnterPwd As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblAdminName As System.Windows.Forms.Label
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents btnSetCompnayID As System.Windows.Forms.Button
End Class
