<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddUser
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddUser))
        Me.grpUserName = New System.Windows.Forms.GroupBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.grpSetPassword = New System.Windows.Forms.GroupBox()
        Me.txtReEnterPwd = New System.Windows.Forms.TextBox()
        Me.lblReEnterPwd = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
        Me.grpUserName.SuspendLayout()
        Me.grpSetPassword.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpUserName
        '
        Me.grpUserName.Controls.Add(Me.txtUserName)
        Me.grpUserName.Controls.Add(Me.lblUserName)
        Me.grpUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpUserName.Location = New System.Drawing.Point(13, 13)
        Me.grpUserName.Name = "grpUserName"
        Me.grpUserName.Size = New System.Drawing.Size(353, 50)
        Me.grpUserName.TabIndex = 0
        Me.grpUserName.TabStop = False
        Me.grpUserName.Text = "User Name"
        '
        'txtUserName
        '
        Me.txtUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(138, 19)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(203, 20)
        Me.txtUserName.TabIndex = 1
        '
        'lblUserName
        '
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.ForeColor = System.Drawing.Color.Black
        Me.lblUserName.Location = New System.Drawing.Point(6, 19)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(106, 20)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = "Enter User Name "
        '
        'grpSetPassword
        '
        Me.grpSetPassword.Controls.Add(Me.txtReEnterPwd)
        Me.grpSetPassword.Controls.Add(Me.lblReEnterPwd)
        Me.grpSetPassword.Controls.Add(Me.txtPassword)
        Me.grpSetPassword.Controls.Add(Me.lblPassword)
        Me.grpSetPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSetPassword.Location = New System.Drawing.Point(13, 69)
        Me.grpSetPassword.Name = "grpSetPassword"
        Me.grpSetPassword.Size = New System.Drawing.Size(353, 99)
        Me.grpSetPassword.TabIndex = 1
        Me.grpSetPassword.TabStop = False
        Me.grpSetPassword.Text = "Set Password"
        '
        'txtReEnterPwd
        '
        Me.txtReEnterPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtReEnterPwd.Location = New System.Drawing.Point(138, 54)
        Me.txtReEnterPwd.Name = "txtReEnterPwd"
        Me.txtReEnterPwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReEnterPwd.Size = New System.Drawing.Size(203, 20)
        Me.txtReEnterPwd.TabIndex = 3
        '
        'lblReEnterPwd
        '
        Me.lblReEnterPwd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReEnterPwd.ForeColor = System.Drawing.Color.Black
        Me.lblReEnterPwd.Location = New System.Drawing.Point(6, 54)
        Me.lblReEnterPwd.Name = "lblReEnterPwd"
        Me.lblReEnterPwd.Size = New System.Drawing.Size(116, 31)
        Me.lblReEnterPwd.TabIndex = 2
        Me.lblReEnterPwd.Text = "Re-Enter Password"
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(138, 19)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(203, 20)
        Me.txtPassword.TabIndex = 1
        '
        'lblPassword
        '
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.ForeColor = System.Drawing.Color.Black
        Me.lblPassword.Location = New System.Drawing.Point(6, 19)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(106, 20)
        Me.lblPassword.TabIndex = 0
        Me.lblPassword.Text = "Password"
        '
        'btnAccept
        '
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(276, 174)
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
        Me.btnClose.Location = New System.Drawing.Point(324, 174)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 3
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 225)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(378, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 4
        '
        'frmAddUser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(378, 245)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.grpSetPassword)
        Me.Controls.Add(Me.grpUserName)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddUser"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assign User Information"
        Me.grpUserName.ResumeLayout(False)
        Me.grpUserName.PerformLayout()
        Me.grpSetPassword.ResumeLayout(False)
        Me.grpSetPassword.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpUserName As System.Windows.Forms.GroupBox
    Friend WithEvents grpSetPassword As System.Windows.Forms.GroupBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtReEnterPwd As System.Windows.Forms.TextBox
    Friend WithEvents lblReEnterPwd As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label

End Class
