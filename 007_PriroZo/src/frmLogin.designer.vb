<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogin))
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.fraSqlServer = New System.Windows.Forms.GroupBox
        Me.txtServerName = New System.Windows.Forms.TextBox
        Me.fraAuthentication = New System.Windows.Forms.GroupBox
        Me.fraUserInfo = New System.Windows.Forms.GroupBox
        Me.txtSqlPassword = New System.Windows.Forms.TextBox
        Me.txtSqlUser = New System.Windows.Forms.TextBox
        Me.lblSqlUserName = New System.Windows.Forms.Label
        Me.lblSqlPassword = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optWindowsAuth = New System.Windows.Forms.RadioButton
        Me.optSqlAuth = New System.Windows.Forms.RadioButton
        Me.lblServerName = New System.Windows.Forms.Label
        Me.fraSystemPassword = New System.Windows.Forms.GroupBox
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.txtUserId = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.pnlLogin = New System.Windows.Forms.Panel
        Me.chkRemPassword = New System.Windows.Forms.CheckBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdAccept = New System.Windows.Forms.Button
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraSqlServer.SuspendLayout()
        Me.fraAuthentication.SuspendLayout()
        Me.fraUserInfo.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.fraSystemPassword.SuspendLayout()
        Me.pnlLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Location = New System.Drawing.Point(9, 3)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(168, 408)
        Me.LogoPictureBox.TabIndex = 0
        Me.LogoPictureBox.TabStop = False
        '
        'fraSqlServer
        '
        Me.fraSqlServer.Controls.Add(Me.txtServerName)
        Me.fraSqlServer.Controls.Add(Me.fraAuthentication)
        Me.fraSqlServer.Controls.Add(Me.lblServerName)
        Me.fraSqlServer.Location = New System.Drawing.Point(183, 7)
        Me.fraSqlServer.Name = "fraSqlServer"
        Me.fraSqlServer.Size = New System.Drawing.Size(284, 210)
        Me.fraSqlServer.TabIndex = 1
        Me.fraSqlServer.TabStop = False
        Me.fraSqlServer.Text = "Sql Server"
        '
        'txtServerName
        '
        Me.txtServerName.Location = New System.Drawing.Point(81, 21)
        Me.txtServerName.MaxLength = 20
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(197, 20)
        Me.txtServerName.TabIndex = 1
        '
        'fraAuthentication
        '
        Me.fraAuthentication.Controls.Add(Me.fraUserInfo)
        Me.fraAuthentication.Controls.Add(Me.GroupBox1)
        Me.fraAuthentication.Location = New System.Drawing.Point(6, 47)
        Me.fraAuthentication.Name = "fraAuthentication"
        Me.fraAuthentication.Size = New System.Drawing.Size(272, 154)
        Me.fraAuthentication.TabIndex = 3
        Me.fraAuthentication.TabStop = False
        Me.fraAuthentication.Text = "Authentication"
        '
        'fraUserInfo
        '
        Me.fraUserInfo.Controls.Add(Me.txtSqlPassword)
        Me.fraUserInfo.Controls.Add(Me.txtSqlUser)
        Me.fraUserInfo.Controls.Add(Me.lblSqlUserName)
        Me.fraUserInfo.Controls.Add(Me.lblSqlPassword)
        Me.fraUserInfo.Enabled = False
        Me.fraUserInfo.Location = New System.Drawing.Point(15, 69)
        Me.fraUserInfo.Name = "fraUserInfo"
        Me.fraUserInfo.Size = New System.Drawing.Size(242, 65)
        Me.fraUserInfo.TabIndex = 7
        Me.fraUserInfo.TabStop = False
        '
        'txtSqlPassword
        '
        Me.txtSqlPassword.Location = New System.Drawing.Point(81, 39)
        Me.txtSqlPassword.MaxLength = 20
        Me.txtSqlPassword.Name = "txtSqlPassword"
        Me.txtSqlPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSqlPassword.Size = New System.Drawing.Size(155, 20)
        Me.txtSqlPassword.TabIndex = 5
        '
        'txtSqlUser
        '
        Me.txtSqlUser.Location = New System.Drawing.Point(81, 13)
        Me.txtSqlUser.MaxLength = 20
        Me.txtSqlUser.Name = "txtSqlUser"
        Me.txtSqlUser.Size = New System.Drawing.Size(155, 20)
        Me.txtSqlUser.TabIndex = 4
        '
        'lblSqlUserName
        '
        Me.lblSqlUserName.AutoSize = True
        Me.lblSqlUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSqlUserName.Location = New System.Drawing.Point(6, 16)
        Me.lblSqlUserName.Name = "lblSqlUserName"
        Me.lblSqlUserName.Size = New System.Drawing.Size(69, 13)
        Me.lblSqlUserName.TabIndex = 3
        Me.lblSqlUserName.Text = "User Name"
        '
        'lblSqlPassword
        '
        Me.lblSqlPassword.AutoSize = True
        Me.lblSqlPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSqlPassword.Location = New System.Drawing.Point(6, 39)
        Me.lblSqlPassword.Name = "lblSqlPassword"
        Me.lblSqlPassword.Size = New System.Drawing.Size(61, 13)
        Me.lblSqlPassword.TabIndex = 2
        Me.lblSqlPassword.Text = "Password"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optWindowsAuth)
        Me.GroupBox1.Controls.Add(Me.optSqlAuth)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(254, 130)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'optWindowsAuth
        '
        Me.optWindowsAuth.AutoSize = True
        Me.optWindowsAuth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optWindowsAuth.Location = New System.Drawing.Point(8, 11)
        Me.optWindowsAuth.Name = "optWindowsAuth"
        Me.optWindowsAuth.Size = New System.Drawing.Size(162, 17)
        Me.optWindowsAuth.TabIndex = 2
        Me.optWindowsAuth.TabStop = True
        Me.optWindowsAuth.Text = "Windows Authentication"
        Me.optWindowsAuth.UseVisualStyleBackColor = True
        '
        'optSqlAuth
        '
        Me.optSqlAuth.AutoSize = True
        Me.optSqlAuth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSqlAuth.Location = New System.Drawing.Point(8, 31)
        Me.optSqlAuth.Name = "optSqlAuth"
        Me.optSqlAuth.Size = New System.Drawing.Size(176, 17)
        Me.optSqlAuth.TabIndex = 3
        Me.optSqlAuth.TabStop = True
        Me.optSqlAuth.Text = "SQL Server Authentication"
        Me.optSqlAuth.UseVisualStyleBackColor = True
        '
        'lblServerName
        '
        Me.lblServerName.AutoSize = True
        Me.lblServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServerName.Location = New System.Drawing.Point(6, 25)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(80, 13)
        Me.lblServerName.TabIndex = 0
        Me.lblServerName.Text = "Server Name"
        '
        'fraSystemPassword
        '
        Me.fraSystemPassword.Controls.Add(Me.txtPassword)
        Me.fraSystemPassword.Controls.Add(Me.txtUserId)
        Me.fraSystemPassword.Controls.Add(Me.lblPassword)
        Me.fraSystemPassword.Controls.Add(Me.lblUserName)
        Me.fraSystemPassword.Location = New System.Drawing.Point(183, 223)
        Me.fraSystemPassword.Name = "fraSystemPassword"
        Me.fraSystemPassword.Size = New System.Drawing.Size(284, 127)
        Me.fraSystemPassword.TabIndex = 10
        Me.fraSystemPassword.TabStop = False
        Me.fraSystemPassword.Text = "System Details"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(9, 92)
        Me.txtPassword.MaxLength = 20
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(180, 20)
        Me.txtPassword.TabIndex = 7
        '
        'txtUserId
        '
        Me.txtUserId.Location = New System.Drawing.Point(12, 43)
        Me.txtUserId.MaxLength = 20
        Me.txtUserId.Name = "txtUserId"
        Me.txtUserId.Size = New System.Drawing.Size(177, 20)
        Me.txtUserId.TabIndex = 6
        '
        'lblPassword
        '
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(9, 66)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(220, 23)
        Me.lblPassword.TabIndex = 17
        Me.lblPassword.Text = "&Password"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUserName
        '
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(6, 15)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(220, 23)
        Me.lblUserName.TabIndex = 16
        Me.lblUserName.Text = "&User name"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlLogin
        '
        Me.pnlLogin.Controls.Add(Me.chkRemPassword)
        Me.pnlLogin.Controls.Add(Me.cmdCancel)
        Me.pnlLogin.Controls.Add(Me.cmdAccept)
        Me.pnlLogin.Location = New System.Drawing.Point(183, 348)
        Me.pnlLogin.Name = "pnlLogin"
        Me.pnlLogin.Size = New System.Drawing.Size(280, 63)
        Me.pnlLogin.TabIndex = 18
        '
        'chkRemPassword
        '
        Me.chkRemPassword.AutoSize = True
        Me.chkRemPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRemPassword.Location = New System.Drawing.Point(3, 7)
        Me.chkRemPassword.Name = "chkRemPassword"
        Me.chkRemPassword.Size = New System.Drawing.Size(143, 17)
        Me.chkRemPassword.TabIndex = 11
        Me.chkRemPassword.Text = "Remember Password"
        Me.chkRemPassword.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
        Me.cmdCancel.Location = New System.Drawing.Point(238, 21)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(42, 42)
        Me.cmdCancel.TabIndex = 13
        '
        'cmdAccept
        '
        Me.cmdAccept.Image = CType(resources.GetObject("cmdAccept.Image"), System.Drawing.Image)
        Me.cmdAccept.Location = New System.Drawing.Point(190, 21)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(42, 42)
        Me.cmdAccept.TabIndex = 12
        '
        'frmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(471, 423)
        Me.Controls.Add(Me.pnlLogin)
        Me.Controls.Add(Me.fraSystemPassword)
        Me.Controls.Add(Me.fraSqlServer)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LoginForm"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraSqlServer.ResumeLayout(False)
        Me.fraSqlServer.PerformLayout()
        Me.fraAuthentication.ResumeLayout(False)
        Me.fraUserInfo.ResumeLayout(False)
        Me.fraUserInfo.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.fraSystemPassword.ResumeLayout(False)
        Me.fraSystemPassword.PerformLayout()
        Me.pnlLogin.ResumeLayout(False)
        Me.pnlLogin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraSqlServer As System.Windows.Forms.GroupBox
    Friend WithEvents fraAuthentication As System.Windows.Forms.GroupBox
    Friend WithEvents optWindowsAuth As System.Windows.Forms.RadioButton
    Friend WithEvents lblSqlUserName As System.Windows.Forms.Label
    Friend WithEvents lblSqlPassword As System.Windows.Forms.Label
    Friend WithEvents lblServerName As System.Windows.Forms.Label
    Friend WithEvents fraUserInfo As System.Windows.Forms.GroupBox
    Friend WithEvents optSqlAuth As System.Windows.Forms.RadioButton
    Friend WithEvents txtSqlPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtSqlUser As System.Windows.Forms.TextBox
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents fraSystemPassword As System.Windows.Forms.GroupBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserId As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents pnlLogin As System.Windows.Forms.Panel
    Friend WithEvents chkRemPassword As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
End Class
