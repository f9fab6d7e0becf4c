<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModifyDatabase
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmModifyDatabase))
        Me.grpDbTypes = New System.Windows.Forms.GroupBox()
        Me.rdbSqlServer = New System.Windows.Forms.RadioButton()
        Me.rdbAccess = New System.Windows.Forms.RadioButton()
        Me.grpAccess = New System.Windows.Forms.GroupBox()
        Me.lblMdbPath = New System.Windows.Forms.Label()
        Me.btnSelectMdbFile = New System.Windows.Forms.Button()
        Me.lblMdbPathDisp = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.grpSelectDatFile = New System.Windows.Forms.GroupBox()
        Me.lblDatFile = New System.Windows.Forms.Label()
        Me.btnSelectDatFile = New System.Windows.Forms.Button()
        Me.lblDatFileDisp = New System.Windows.Forms.Label()
        Me.grpSqlServer = New System.Windows.Forms.GroupBox()
        Me.lblServerName = New System.Windows.Forms.Label()
        Me.lblDbName = New System.Windows.Forms.Label()
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.txtDbName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.btnViewLogFile = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.lblPWRD = New System.Windows.Forms.Label()
        Me.lblTrustedConn = New System.Windows.Forms.Label()
        Me.optNo = New System.Windows.Forms.RadioButton()
        Me.optYes = New System.Windows.Forms.RadioButton()
        Me.grpDbTypes.SuspendLayout()
        Me.grpAccess.SuspendLayout()
        Me.grpSelectDatFile.SuspendLayout()
        Me.grpSqlServer.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDbTypes
        '
        Me.grpDbTypes.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpDbTypes.Controls.Add(Me.rdbSqlServer)
        Me.grpDbTypes.Controls.Add(Me.rdbAccess)
        Me.grpDbTypes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDbTypes.Location = New System.Drawing.Point(7, 1)
        Me.grpDbTypes.Name = "grpDbTypes"
        Me.grpDbTypes.Size = New System.Drawing.Size(532, 50)
        Me.grpDbTypes.TabIndex = 0
        Me.grpDbTypes.TabStop = False
        Me.grpDbTypes.Text = "Database Types"
        '
        'rdbSqlServer
        '
        Me.rdbSqlServer.AutoSize = True
        Me.rdbSqlServer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbSqlServer.Location = New System.Drawing.Point(273, 20)
        Me.rdbSqlServer.Name = "rdbSqlServer"
        Me.rdbSqlServer.Size = New System.Drawing.Size(97, 17)
        Me.rdbSqlServer.TabIndex = 1
        Me.rdbSqlServer.TabStop = True
        Me.rdbSqlServer.Text = "SQL Server"
        Me.rdbSqlServer.UseVisualStyleBackColor = True
        '
        'rdbAccess
        '
        Me.rdbAccess.AutoSize = True
        Me.rdbAccess.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbAccess.Location = New System.Drawing.Point(91, 20)
        Me.rdbAccess.Name = "rdbAccess"
        Me.rdbAccess.Size = New System.Drawing.Size(70, 17)
        Me.rdbAccess.TabIndex = 0
        Me.rdbAccess.TabStop = True
        Me.rdbAccess.Text = "Access"
        Me.rdbAccess.UseVisualStyleBackColor = True
        '
        'grpAccess
        '
        Me.grpAccess.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpAccess.Controls.Add(Me.lblMdbPath)
        Me.grpAccess.Controls.Add(Me.btnSelectMdbFile)
        Me.grpAccess.Controls.Add(Me.lblMdbPathDisp)
        Me.grpAccess.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAccess.Location = New System.Drawing.Point(7, 57)
        Me.grpAccess.Name = "grpAccess"
        Me.grpAccess.Size = New System.Drawing.Size(532, 79)
        Me.grpAccess.TabIndex = 1
        Me.grpAccess.TabStop = False
        Me.grpAccess.Text = "Access"
        '
        'lblMdbPath
        '
        Me.lblMdbPath.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMdbPath.Location = New System.Drawing.Point(8, 19)
        Me.lblMdbPath.Name = "lblMdbPath"
        Me.lblMdbPath.Size = New System.Drawing.Size(69, 13)
        Me.lblMdbPath.TabIndex = 0
        Me.lblMdbPath.Text = "Database"
        '
        'btnSelectMdbFile
        '
        Me.btnSelectMdbFile.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectMdbFile.Image = CType(resources.GetObject("btnSelectMdbFile.Image"), System.Drawing.Image)
        Me.btnSelectMdbFile.Location = New System.Drawing.Point(496, 19)
        Me.btnSelectMdbFile.Name = "btnSelectMdbFile"
        Me.btnSelectMdbFile.Size = New System.Drawing.Size(30, 25)
        Me.btnSelectMdbFile.TabIndex = 2
        Me.btnSelectMdbFile.UseVisualStyleBackColor = True
        '
        'lblMdbPathDisp
        '
        Me.lblMdbPathDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMdbPathDisp.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMdbPathDisp.Location = New System.Drawing.Point(91, 19)
        Me.lblMdbPathDisp.Name = "lblMdbPathDisp"
        Me.lblMdbPathDisp.Size = New System.Drawing.Size(400, 51)
        Me.lblMdbPathDisp.TabIndex = 1
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnAccept.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(445, 377)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 9
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnExit.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.Location = New System.Drawing.Point(493, 377)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(42, 42)
        Me.btnExit.TabIndex = 10
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'grpSelectDatFile
        '
        Me.grpSelectDatFile.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpSelectDatFile.Controls.Add(Me.lblDatFile)
        Me.grpSelectDatFile.Controls.Add(Me.btnSelectDatFile)
        Me.grpSelectDatFile.Controls.Add(Me.lblDatFileDisp)
        Me.grpSelectDatFile.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSelectDatFile.Location = New System.Drawing.Point(7, 275)
        Me.grpSelectDatFile.Name = "grpSelectDatFile"
        Me.grpSelectDatFile.Size = New System.Drawing.Size(532, 79)
        Me.grpSelectDatFile.TabIndex = 7
        Me.grpSelectDatFile.TabStop = False
        Me.grpSelectDatFile.Text = "Select Dat File"
        '
        'lblDatFile
        '
        Me.lblDatFile.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatFile.Location = New System.Drawing.Point(8, 19)
        Me.lblDatFile.Name = "lblDatFile"
        Me.lblDatFile.Size = New System.Drawing.Size(69, 13)
        Me.lblDatFile.TabIndex = 0
        Me.lblDatFile.Text = "Dat File"
        '
        'btnSelectDatFile
        '
        Me.btnSelectDatFile.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectDatFile.Image = CType(resources.GetObject("btnSelectDatFile.Image"), System.Drawing.Image)
        Me.btnSelectDatFile.Location = New System.Drawing.Point(496, 19)
        Me.btnSelectDatFile.Name = "btnSelectDatFile"
        Me.btnSelectDatFile.Size = New System.Drawing.Size(30, 25)
        Me.btnSelectDatFile.TabIndex = 2
        Me.btnSelectDatFile.UseVisualStyleBackColor = True
        '
        'lblDatFileDisp
        '
        Me.lblDatFileDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDatFileDisp.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatFileDisp.Location = New System.Drawing.Point(91, 19)
        Me.lblDatFileDisp.Name = "lblDatFileDisp"
        Me.lblDatFileDisp.Size = New System.Drawing.Size(400, 51)
        Me.lblDatFileDisp.TabIndex = 1
        '
        'grpSqlServer
        '
        Me.grpSqlServer.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpSqlServer.Controls.Add(Me.optNo)
        Me.grpSqlServer.Controls.Add(Me.optYes)
        Me.grpSqlServer.Controls.Add(Me.lblTrustedConn)
        Me.grpSqlServer.Controls.Add(Me.lblServerName)
        Me.grpSqlServer.Controls.Add(Me.lblDbName)
        Me.grpSqlServer.Controls.Add(Me.txtServerName)
        Me.grpSqlServer.Controls.Add(Me.txtDbName)
        Me.grpSqlServer.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSqlServer.Location = New System.Drawing.Point(7, 142)
        Me.grpSqlServer.Name = "grpSqlServer"
        Me.grpSqlServer.Size = New System.Drawing.Size(532, 99)
        Me.grpSqlServer.TabIndex = 2
        Me.grpSqlServer.TabStop = False
        Me.grpSqlServer.Text = "SQL Server"
        '
        'lblServerName
        '
        Me.lblServerName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblServerName.Location = New System.Drawing.Point(270, 22)
        Me.lblServerName.Name = "lblServerName"
        Me.lblServerName.Size = New System.Drawing.Size(92, 13)
        Me.lblServerName.TabIndex = 2
        Me.lblServerName.Text = "Server Name"
        '
        'lblDbName
        '
        Me.lblDbName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDbName.Location = New System.Drawing.Point(8, 22)
        Me.lblDbName.Name = "lblDbName"
        Me.lblDbName.Size = New System.Drawing.Size(70, 13)
        Me.lblDbName.TabIndex = 0
        Me.lblDbName.Text = "DB Name"
        '
        'txtServerName
        '
        Me.txtServerName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtServerName.Location = New System.Drawing.Point(368, 22)
        Me.txtServerName.Name = "txtServerName"
        Me.txtServerName.Size = New System.Drawing.Size(155, 21)
        Me.txtServerName.TabIndex = 3
        '
        'txtDbName
        '
        Me.txtDbName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDbName.Location = New System.Drawing.Point(91, 22)
        Me.txtDbName.Name = "txtDbName"
        Me.txtDbName.Size = New System.Drawing.Size(155, 21)
        Me.txtDbName.TabIndex = 1
        '
        'lblPassword
        '
        Me.lblPassword.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(277, 247)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(92, 13)
        Me.lblPassword.TabIndex = 5
        Me.lblPassword.Text = "Password"
        '
        'lblUserName
        '
        Me.lblUserName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblUserName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(15, 247)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(78, 13)
        Me.lblUserName.TabIndex = 3
        Me.lblUserName.Text = "User Name"
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtPassword.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(375, 247)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(155, 21)
        Me.txtPassword.TabIndex = 6
        '
        'txtUserName
        '
        Me.txtUserName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtUserName.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(98, 247)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(155, 21)
        Me.txtUserName.TabIndex = 4
        '
        'btnViewLogFile
        '
        Me.btnViewLogFile.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnViewLogFile.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnViewLogFile.Image = CType(resources.GetObject("btnViewLogFile.Image"), System.Drawing.Image)
        Me.btnViewLogFile.Location = New System.Drawing.Point(397, 377)
        Me.btnViewLogFile.Name = "btnViewLogFile"
        Me.btnViewLogFile.Size = New System.Drawing.Size(42, 42)
        Me.btnViewLogFile.TabIndex = 8
        Me.btnViewLogFile.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 427)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(546, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'lblUserID
        '
        Me.lblUserID.Location = New System.Drawing.Point(15, 377)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(97, 19)
        Me.lblUserID.TabIndex = 12
        Me.lblUserID.Visible = False
        '
        'lblPWRD
        '
        Me.lblPWRD.Location = New System.Drawing.Point(200, 377)
        Me.lblPWRD.Name = "lblPWRD"
        Me.lblPWRD.Size = New System.Drawing.Size(97, 19)
        Me.lblPWRD.TabIndex = 13
        Me.lblPWRD.Visible = False
        '
        'lblTrustedConn
        '
        Me.lblTrustedConn.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTrustedConn.Location = New System.Drawing.Point(8, 66)
        Me.lblTrustedConn.Name = "lblTrustedConn"
        Me.lblTrustedConn.Size = New System.Drawing.Size(161, 23)
        Me.lblTrustedConn.TabIndex = 4
        Me.lblTrustedConn.Text = "Trusted Connection"
        '
        'optNo
        '
        Me.optNo.AutoSize = True
        Me.optNo.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optNo.Location = New System.Drawing.Point(273, 64)
        Me.optNo.Name = "optNo"
        Me.optNo.Size = New System.Drawing.Size(42, 17)
        Me.optNo.TabIndex = 6
        Me.optNo.TabStop = True
        Me.optNo.Text = "No"
        Me.optNo.UseVisualStyleBackColor = True
        '
        'optYes
        '
        Me.optYes.AutoSize = True
        Me.optYes.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optYes.Location = New System.Drawing.Point(176, 64)
        Me.optYes.Name = "optYes"
        Me.optYes.Size = New System.Drawing.Size(48, 17)
        Me.optYes.TabIndex = 5
        Me.optYes.TabStop = True
        Me.optYes.Text = "Yes"
        Me.optYes.UseVisualStyleBackColor = True
        '
        'frmModifyDatabase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(546, 449)
        Me.Controls.Add(Me.lblPWRD)
        Me.Controls.Add(Me.lblUserID)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnViewLogFile)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.grpSqlServer)
        Me.Controls.Add(Me.grpSelectDatFile)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.grpAccess)
        Me.Controls.Add(Me.grpDbTypes)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmModifyDatabase"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Modify"
        Me.grpDbTypes.ResumeLayout(False)
        Me.grpDbTypes.PerformLayout()
        Me.grpAccess.ResumeLayout(False)
        Me.grpSelectDatFile.ResumeLayout(False)
        Me.grpSqlServer.ResumeLayout(False)
        Me.grpSqlServer.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpDbTypes As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSqlServer As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAccess As System.Windows.Forms.RadioButton
    Friend WithEvents grpAccess As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectMdbFile As System.Windows.Forms.Button
    Friend WithEvents lblMdbPathDisp As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents grpSelectDatFile As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectDatFile As System.Windows.Forms.Button
    Friend WithEvents lblDatFileDisp As System.Windows.Forms.Label
    Friend WithEvents grpSqlServer As System.Windows.Forms.GroupBox
    Friend WithEvents lblServerName As System.Windows.Forms.Label
    Friend WithEvents lblDbName As System.Windows.Forms.Label
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents txtDbName As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblMdbPath As System.Windows.Forms.Label
    Friend WithEvents lblDatFile As System.Windows.Forms.Label
    Friend WithEvents btnViewLogFile As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblPWRD As System.Windows.Forms.Label
    Friend WithEvents optNo As System.Windows.Forms.RadioButton
    Friend WithEvents optYes As System.Windows.Forms.RadioButton
    Friend WithEvents lblTrustedConn As System.Windows.Forms.Label

End Class
