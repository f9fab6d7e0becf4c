<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseSettings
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseSettings))
        Me.grpDatabase = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.optInitializeDatabase = New System.Windows.Forms.RadioButton()
        Me.rdbSQLServer = New System.Windows.Forms.RadioButton()
        Me.rdbAccess = New System.Windows.Forms.RadioButton()
        Me.grpAccess = New System.Windows.Forms.GroupBox()
        Me.pnlAccess = New System.Windows.Forms.Panel()
        Me.btnOpenDatabase = New System.Windows.Forms.Button()
        Me.txtDatabasePath = New System.Windows.Forms.Label()
        Me.lblDatabasePath = New System.Windows.Forms.Label()
        Me.grpInitialieDB = New System.Windows.Forms.GroupBox()
        Me.btnOpenFolder = New System.Windows.Forms.Button()
        Me.txtDbName = New System.Windows.Forms.TextBox()
        Me.lblInitDbPath = New System.Windows.Forms.Label()
        Me.lblInitDatabasePath = New System.Windows.Forms.Label()
        Me.lblInitDatabaseName = New System.Windows.Forms.Label()
        Me.optStartupDatabase = New System.Windows.Forms.RadioButton()
        Me.optSampleDatabase = New System.Windows.Forms.RadioButton()
        Me.grpSQLServer = New System.Windows.Forms.GroupBox()
        Me.grpExpressEdition = New System.Windows.Forms.GroupBox()
        Me.optExpress_NoOption = New System.Windows.Forms.RadioButton()
        Me.optExpress_YesOption = New System.Windows.Forms.RadioButton()
        Me.grpTrustedConnection = New System.Windows.Forms.GroupBox()
        Me.optTrusted_NoOption = New System.Windows.Forms.RadioButton()
        Me.optTrusted_YesOption = New System.Windows.Forms.RadioButton()
        Me.grpSQLUser = New System.Windows.Forms.GroupBox()
        Me.txtSQLUserPassword = New System.Windows.Forms.TextBox()
        Me.lblSQLUserPassword = New System.Windows.Forms.Label()
        Me.txtSQLUserName = New System.Windows.Forms.TextBox()
        Me.lblSQLUserName = New System.Windows.Forms.Label()
        Me.txtSQLDatabaseName = New System.Windows.Forms.TextBox()
        Me.txtSQLServerName = New System.Windows.Forms.TextBox()
        Me.lblSQLDatabaseName = New System.Windows.Forms.Label()
        Me.lblSQLServerName = New System.Windows.Forms.Label()
        Me.pnlBottomButtons = New System.Windows.Forms.Panel()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grpDatabase.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpAccess.SuspendLayout()
        Me.pnlAccess.SuspendLayout()
        Me.grpInitialieDB.SuspendLayout()
        Me.grpSQLServer.SuspendLayout()
        Me.grpExpressEdition.SuspendLayout()
        Me.grpTrustedConnection.SuspendLayout()
        Me.grpSQLUser.SuspendLayout()
        Me.pnlBottomButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDatabase
        '
        Me.grpDatabase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpDatabase.Controls.Add(Me.Panel1)
        Me.grpDatabase.Controls.Add(Me.rdbSQLServer)
        Me.grpDatabase.Controls.Add(Me.rdbAccess)
        Me.grpDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDatabase.Location = New System.Drawing.Point(12, 12)
        Me.grpDatabase.Name = "grpDatabase"
        Me.grpDatabase.Size = New System.Drawing.Size(591, 78)
        Me.grpDatabase.TabIndex = 0
        Me.grpDatabase.TabStop = False
        Me.grpDatabase.Text = "Database "
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optInitializeDatabase)
        Me.Panel1.Location = New System.Drawing.Point(164, 45)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 27)
        Me.Panel1.TabIndex = 2
        '
        'optInitializeDatabase
        '
        Me.optInitializeDatabase.AutoSize = True
        Me.optInitializeDatabase.Location = New System.Drawing.Point(10, 7)
        Me.optInitializeDatabase.Name = "optInitializeDatabase"
        Me.optInitializeDatabase.Size = New System.Drawing.Size(130, 17)
        Me.optInitializeDatabase.TabIndex = 0
        Me.optInitializeDatabase.TabStop = True
        Me.optInitializeDatabase.Text = "Initialize Database"
        Me.optInitializeDatabase.UseVisualStyleBackColor = True
        '
        'rdbSQLServer
        '
        Me.rdbSQLServer.AutoSize = True
        Me.rdbSQLServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbSQLServer.Location = New System.Drawing.Point(389, 19)
        Me.rdbSQLServer.Name = "rdbSQLServer"
        Me.rdbSQLServer.Size = New System.Drawing.Size(80, 17)
        Me.rdbSQLServer.TabIndex = 1
        Me.rdbSQLServer.TabStop = True
        Me.rdbSQLServer.Text = "SQL Server"
        Me.rdbSQLServer.UseVisualStyleBackColor = True
        '
        'rdbAccess
        '
        Me.rdbAccess.AutoSize = True
        Me.rdbAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbAccess.Location = New System.Drawing.Point(174, 19)
        Me.rdbAccess.Name = "rdbAccess"
        Me.rdbAccess.Size = New System.Drawing.Size(60, 17)
        Me.rdbAccess.TabIndex = 0
        Me.rdbAccess.TabStop = True
        Me.rdbAccess.Text = "Access"
        Me.rdbAccess.UseVisualStyleBackColor = True
        '
        'grpAccess
        '
        Me.grpAccess.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAccess.Controls.Add(Me.pnlAccess)
        Me.grpAccess.Controls.Add(Me.grpInitialieDB)
        Me.grpAccess.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAccess.Location = New System.Drawing.Point(12, 97)
        Me.grpAccess.Name = "grpAccess"
        Me.grpAccess.Size = New System.Drawing.Size(591, 197)
        Me.grpAccess.TabIndex = 1
        Me.grpAccess.TabStop = False
        Me.grpAccess.Text = "Access"
        '
        'pnlAccess
        '
        Me.pnlAccess.Controls.Add(Me.btnOpenDatabase)
        Me.pnlAccess.Controls.Add(Me.txtDatabasePath)
        Me.pnlAccess.Controls.Add(Me.lblDatabasePath)
        Me.pnlAccess.Location = New System.Drawing.Point(6, 19)
        Me.pnlAccess.Name = "pnlAccess"
        Me.pnlAccess.Size = New System.Drawing.Size(579, 61)
        Me.pnlAccess.TabIndex = 0
        '
        'btnOpenDatabase
        '
        Me.btnOpenDatabase.Image = CType(resources.GetObject("btnOpenDatabase.Image"), System.Drawing.Image)
        Me.btnOpenDatabase.Location = New System.Drawing.Point(547, 9)
        Me.btnOpenDatabase.Name = "btnOpenDatabase"
        Me.btnOpenDatabase.Size = New System.Drawing.Size(25, 23)
        Me.btnOpenDatabase.TabIndex = 2
        Me.btnOpenDatabase.UseVisualStyleBackColor = True
        '
        'txtDatabasePath
        '
        Me.txtDatabasePath.BackColor = System.Drawing.Color.White
        Me.txtDatabasePath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtDatabasePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDatabasePath.Location = New System.Drawing.Point(168, 10)
        Me.txtDatabasePath.Name = "txtDatabasePath"
        Me.txtDatabasePath.Size = New System.Drawing.Size(372, 47)
        Me.txtDatabasePath.TabIndex = 1
        '
        'lblDatabasePath
        '
        Me.lblDatabasePath.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblDatabasePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDatabasePath.Location = New System.Drawing.Point(19, 9)
        Me.lblDatabasePath.Name = "lblDatabasePath"
        Me.lblDatabasePath.Size = New System.Drawing.Size(100, 20)
        Me.lblDatabasePath.TabIndex = 0
        Me.lblDatabasePath.Text = "Database Path"
        '
        'grpInitialieDB
        '
        Me.grpInitialieDB.Controls.Add(Me.btnOpenFolder)
        Me.grpInitialieDB.Controls.Add(Me.txtDbName)
        Me.grpInitialieDB.Controls.Add(Me.lblInitDbPath)
        Me.grpInitialieDB.Controls.Add(Me.lblInitDatabasePath)
        Me.grpInitialieDB.Controls.Add(Me.lblInitDatabaseName)
        Me.grpInitialieDB.Controls.Add(Me.optStartupDatabase)
        Me.grpInitialieDB.Controls.Add(Me.optSampleDatabase)
        Me.grpInitialieDB.Location = New System.Drawing.Point(6, 78)
        Me.grpInitialieDB.Name = "grpInitialieDB"
        Me.grpInitialieDB.Size = New System.Drawing.Size(579, 112)
        Me.grpInitialieDB.TabIndex = 1
        Me.grpInitialieDB.TabStop = False
        '
        'btnOpenFolder
        '
        Me.btnOpenFolder.Image = CType(resources.GetObject("btnOpenFolder.Image"), System.Drawing.Image)
        Me.btnOpenFolder.Location = New System.Drawing.Point(547, 76)
        Me.btnOpenFolder.Name = "btnOpenFolder"
        Me.btnOpenFolder.Size = New System.Drawing.Size(26, 23)
        Me.btnOpenFolder.TabIndex = 6
        Me.btnOpenFolder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnOpenFolder.UseVisualStyleBackColor = True
        '
        'txtDbName
        '
        Me.txtDbName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDbName.Location = New System.Drawing.Point(168, 46)
        Me.txtDbName.Name = "txtDbName"
        Me.txtDbName.Size = New System.Drawing.Size(190, 20)
        Me.txtDbName.TabIndex = 3
        '
        'lblInitDbPath
        '
        Me.lblInitDbPath.BackColor = System.Drawing.Color.White
        Me.lblInitDbPath.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblInitDbPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInitDbPath.Location = New System.Drawing.Point(168, 76)
        Me.lblInitDbPath.Name = "lblInitDbPath"
        Me.lblInitDbPath.Size = New System.Drawing.Size(372, 33)
        Me.lblInitDbPath.TabIndex = 5
        '
        'lblInitDatabasePath
        '
        Me.lblInitDatabasePath.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblInitDatabasePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInitDatabasePath.Location = New System.Drawing.Point(19, 77)
        Me.lblInitDatabasePath.Name = "lblInitDatabasePath"
        Me.lblInitDatabasePath.Size = New System.Drawing.Size(100, 20)
        Me.lblInitDatabasePath.TabIndex = 4
        Me.lblInitDatabasePath.Text = "Database Path"
        '
        'lblInitDatabaseName
        '
        Me.lblInitDatabaseName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblInitDatabaseName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInitDatabaseName.Location = New System.Drawing.Point(19, 46)
        Me.lblInitDatabaseName.Name = "lblInitDatabaseName"
        Me.lblInitDatabaseName.Size = New System.Drawing.Size(100, 20)
        Me.lblInitDatabaseName.TabIndex = 2
        Me.lblInitDatabaseName.Text = "Database Name"
        '
        'optStartupDatabase
        '
        Me.optStartupDatabase.AutoSize = True
        Me.optStartupDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optStartupDatabase.Location = New System.Drawing.Point(383, 19)
        Me.optStartupDatabase.Name = "optStartupDatabase"
        Me.optStartupDatabase.Size = New System.Drawing.Size(111, 17)
        Me.optStartupDatabase.TabIndex = 1
        Me.optStartupDatabase.TabStop = True
        Me.optStartupDatabase.Text = "Startup  Database"
        Me.optStartupDatabase.UseVisualStyleBackColor = True
        '
        'optSampleDatabase
        '
        Me.optSampleDatabase.AutoSize = True
        Me.optSampleDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optSampleDatabase.Location = New System.Drawing.Point(170, 19)
        Me.optSampleDatabase.Name = "optSampleDatabase"
        Me.optSampleDatabase.Size = New System.Drawing.Size(109, 17)
        Me.optSampleDatabase.TabIndex = 0
        Me.optSampleDatabase.TabStop = True
        Me.optSampleDatabase.Text = "Sample Database"
        Me.optSampleDatabase.UseVisualStyleBackColor = True
        '
        'grpSQLServer
        '
        Me.grpSQLServer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSQLServer.Controls.Add(Me.grpExpressEdition)
        Me.grpSQLServer.Controls.Add(Me.grpTrustedConnection)
        Me.grpSQLServer.Controls.Add(Me.grpSQLUser)
        Me.grpSQLServer.Controls.Add(Me.txtSQLDatabaseName)
        Me.grpSQLServer.Controls.Add(Me.txtSQLServerName)
        Me.grpSQLServer.Controls.Add(Me.lblSQLDatabaseName)
        Me.grpSQLServer.Controls.Add(Me.lblSQLServerName)
        Me.grpSQLServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSQLServer.Location = New System.Drawing.Point(12, 365)
        Me.grpSQLServer.Name = "grpSQLServer"
        Me.grpSQLServer.Size = New System.Drawing.Size(591, 224)
        Me.grpSQLServer.TabIndex = 2
        Me.grpSQLServer.TabStop = False
        Me.grpSQLServer.Text = "SQL Server"
        '
        'grpExpressEdition
        '
        Me.grpExpressEdition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpExpressEdition.Controls.Add(Me.optExpress_NoOption)
        Me.grpExpressEdition.Controls.Add(Me.optExpress_YesOption)
        Me.grpExpressEdition.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpExpressEdition.Location = New System.Drawing.Point(305, 81)
        Me.grpExpressEdition.Name = "grpExpressEdition"
        Me.grpExpressEdition.Size = New System.Drawing.Size(280, 50)
        Me.grpExpressEdition.TabIndex = 5
        Me.grpExpressEdition.TabStop = False
        Me.grpExpressEdition.Text = "Express Edition"
        '
        'optExpress_NoOption
        '
        Me.optExpress_NoOption.AutoSize = True
        Me.optExpress_NoOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpress_NoOption.Location = New System.Drawing.Point(170, 22)
        Me.optExpress_NoOption.Name = "optExpress_NoOption"
        Me.optExpress_NoOption.Size = New System.Drawing.Size(39, 17)
        Me.optExpress_NoOption.TabIndex = 1
        Me.optExpress_NoOption.TabStop = True
        Me.optExpress_NoOption.Text = "No"
        Me.optExpress_NoOption.UseVisualStyleBackColor = True
        '
        'optExpress_YesOption
        '
        Me.optExpress_YesOption.AutoSize = True
        Me.optExpress_YesOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optExpress_YesOption.Location = New System.Drawing.Point(55, 22)
        Me.optExpress_YesOption.Name = "optExpress_YesOption"
        Me.optExpress_YesOption.Size = New System.Drawing.Size(43, 17)
        Me.optExpress_YesOption.TabIndex = 0
        Me.optExpress_YesOption.TabStop = True
        Me.optExpress_YesOption.Text = "Yes"
        Me.optExpress_YesOption.UseVisualStyleBackColor = True
        '
        'grpTrustedConnection
        '
        Me.grpTrustedConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpTrustedConnection.Controls.Add(Me.optTrusted_NoOption)
        Me.grpTrustedConnection.Controls.Add(Me.optTrusted_YesOption)
        Me.grpTrustedConnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpTrustedConnection.Location = New System.Drawing.Point(6, 81)
        Me.grpTrustedConnection.Name = "grpTrustedConnection"
        Me.grpTrustedConnection.Size = New System.Drawing.Size(280, 50)
        Me.grpTrustedConnection.TabIndex = 4
        Me.grpTrustedConnection.TabStop = False
        Me.grpTrustedConnection.Text = "Trusted Connection"
        '
        'optTrusted_NoOption
        '
        Me.optTrusted_NoOption.AutoSize = True
        Me.optTrusted_NoOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTrusted_NoOption.Location = New System.Drawing.Point(170, 22)
        Me.optTrusted_NoOption.Name = "optTrusted_NoOption"
        Me.optTrusted_NoOption.Size = New System.Drawing.Size(39, 17)
        Me.optTrusted_NoOption.TabIndex = 1
        Me.optTrusted_NoOption.TabStop = True
        Me.optTrusted_NoOption.Text = "No"
        Me.optTrusted_NoOption.UseVisualStyleBackColor = True
        '
        'optTrusted_YesOption
        '
        Me.optTrusted_YesOption.AutoSize = True
        Me.optTrusted_YesOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTrusted_YesOption.Location = New System.Drawing.Point(55, 22)
        Me.optTrusted_YesOption.Name = "optTrusted_YesOption"
        Me.optTrusted_YesOption.Size = New System.Drawing.Size(43, 17)
        Me.optTrusted_YesOption.TabIndex = 0
        Me.optTrusted_YesOption.TabStop = True
        Me.optTrusted_YesOption.Text = "Yes"
        Me.optTrusted_YesOption.UseVisualStyleBackColor = True
        '
        'grpSQLUser
        '
        Me.grpSQLUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSQLUser.Controls.Add(Me.txtSQLUserPassword)
        Me.grpSQLUser.Controls.Add(Me.lblSQLUserPassword)
        Me.grpSQLUser.Controls.Add(Me.txtSQLUserName)
        Me.grpSQLUser.Controls.Add(Me.lblSQLUserName)
        Me.grpSQLUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpSQLUser.Location = New System.Drawing.Point(6, 137)
        Me.grpSQLUser.Name = "grpSQLUser"
        Me.grpSQLUser.Size = New System.Drawing.Size(579, 76)
        Me.grpSQLUser.TabIndex = 6
        Me.grpSQLUser.TabStop = False
        '
        'txtSQLUserPassword
        '
        Me.txtSQLUserPassword.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtSQLUserPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSQLUserPassword.Location = New System.Drawing.Point(170, 50)
        Me.txtSQLUserPassword.Name = "txtSQLUserPassword"
        Me.txtSQLUserPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtSQLUserPassword.Size = New System.Drawing.Size(175, 20)
        Me.txtSQLUserPassword.TabIndex = 4
        '
        'lblSQLUserPassword
        '
        Me.lblSQLUserPassword.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSQLUserPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSQLUserPassword.Location = New System.Drawing.Point(9, 53)
        Me.lblSQLUserPassword.Name = "lblSQLUserPassword"
        Me.lblSQLUserPassword.Size = New System.Drawing.Size(98, 20)
        Me.lblSQLUserPassword.TabIndex = 3
        Me.lblSQLUserPassword.Text = "User Password"
        '
        'txtSQLUserName
        '
        Me.txtSQLUserName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtSQLUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSQLUserName.Location = New System.Drawing.Point(170, 19)
        Me.txtSQLUserName.Name = "txtSQLUserName"
        Me.txtSQLUserName.Size = New System.Drawing.Size(175, 20)
        Me.txtSQLUserName.TabIndex = 2
        '
        'lblSQLUserName
        '
        Me.lblSQLUserName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSQLUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSQLUserName.Location = New System.Drawing.Point(9, 20)
        Me.lblSQLUserName.Name = "lblSQLUserName"
        Me.lblSQLUserName.Size = New System.Drawing.Size(98, 20)
        Me.lblSQLUserName.TabIndex = 1
        Me.lblSQLUserName.Text = "User Name"
        '
        'txtSQLDatabaseName
        '
        Me.txtSQLDatabaseName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtSQLDatabaseName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSQLDatabaseName.Location = New System.Drawing.Point(176, 47)
        Me.txtSQLDatabaseName.Name = "txtSQLDatabaseName"
        Me.txtSQLDatabaseName.Size = New System.Drawing.Size(373, 20)
        Me.txtSQLDatabaseName.TabIndex = 3
        '
        'txtSQLServerName
        '
        Me.txtSQLServerName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.txtSQLServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSQLServerName.Location = New System.Drawing.Point(176, 16)
        Me.txtSQLServerName.Name = "txtSQLServerName"
        Me.txtSQLServerName.Size = New System.Drawing.Size(373, 20)
        Me.txtSQLServerName.TabIndex = 1
        '
        'lblSQLDatabaseName
        '
        Me.lblSQLDatabaseName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSQLDatabaseName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSQLDatabaseName.Location = New System.Drawing.Point(16, 47)
        Me.lblSQLDatabaseName.Name = "lblSQLDatabaseName"
        Me.lblSQLDatabaseName.Size = New System.Drawing.Size(155, 20)
        Me.lblSQLDatabaseName.TabIndex = 2
        Me.lblSQLDatabaseName.Text = "Database Name"
        '
        'lblSQLServerName
        '
        Me.lblSQLServerName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblSQLServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSQLServerName.Location = New System.Drawing.Point(15, 19)
        Me.lblSQLServerName.Name = "lblSQLServerName"
        Me.lblSQLServerName.Size = New System.Drawing.Size(155, 20)
        Me.lblSQLServerName.TabIndex = 0
        Me.lblSQLServerName.Text = "Database Server Name"
        '
        'pnlBottomButtons
        '
        Me.pnlBottomButtons.Controls.Add(Me.btnAccept)
        Me.pnlBottomButtons.Controls.Add(Me.btnClose)
        Me.pnlBottomButtons.Location = New System.Drawing.Point(12, 300)
        Me.pnlBottomButtons.Name = "pnlBottomButtons"
        Me.pnlBottomButtons.Size = New System.Drawing.Size(596, 59)
        Me.pnlBottomButtons.TabIndex = 4
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(502, 8)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 0
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(550, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 1
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmDatabaseSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(615, 562)
        Me.Controls.Add(Me.pnlBottomButtons)
        Me.Controls.Add(Me.grpSQLServer)
        Me.Controls.Add(Me.grpAccess)
        Me.Controls.Add(Me.grpDatabase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDatabaseSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmDatabaseSettings"
        Me.grpDatabase.ResumeLayout(False)
        Me.grpDatabase.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpAccess.ResumeLayout(False)
        Me.pnlAccess.ResumeLayout(False)
        Me.grpInitialieDB.ResumeLayout(False)
        Me.grpInitialieDB.PerformLayout()
        Me.grpSQLServer.ResumeLayout(False)
        Me.grpSQLServer.PerformLayout()
        Me.grpExpressEdition.ResumeLayout(False)
        Me.grpExpressEdition.PerformLayout()
        Me.grpTrustedConnection.ResumeLayout(False)
        Me.grpTrustedConnection.PerformLayout()
        Me.grpSQLUser.ResumeLayout(False)
        Me.grpSQLUser.PerformLayout()
        Me.pnlBottomButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDatabase As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSQLServer As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAccess As System.Windows.Forms.RadioButton
    Friend WithEvents grpAccess As System.Windows.Forms.GroupBox
    Friend WithEvents grpSQLServer As System.Windows.Forms.GroupBox
    Friend WithEvents lblSQLDatabaseName As System.Windows.Forms.Label
    Friend WithEvents lblSQLServerName As System.Windows.Forms.Label
    Friend WithEvents txtSQLDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents txtSQLServerName As System.Windows.Forms.TextBox
    Friend WithEvents grpSQLUser As System.Windows.Forms.GroupBox
    Friend WithEvents txtSQLUserPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblSQLUserPassword As System.Windows.Forms.Label
    Friend WithEvents txtSQLUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblSQLUserName As System.Windows.Forms.Label
    Friend WithEvents pnlBottomButtons As System.Windows.Forms.Panel
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grpInitialieDB As System.Windows.Forms.GroupBox
    Friend WithEvents lblInitDbPath As System.Windows.Forms.Label
    Friend WithEvents lblInitDatabasePath As System.Windows.Forms.Label
    Friend WithEvents lblInitDatabaseName As System.Windows.Forms.Label
    Friend WithEvents optStartupDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents optSampleDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents txtDbName As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optInitializeDatabase As System.Windows.Forms.RadioButton
    Friend WithEvents btnOpenFolder As System.Windows.Forms.Button
    Friend WithEvents pnlAccess As System.Windows.Forms.Panel
    Friend WithEvents btnOpenDatabase As System.Windows.Forms.Button
    Friend WithEvents txtDatabasePath As System.Windows.Forms.Label
    Friend WithEvents lblDatabasePath As System.Windows.Forms.Label
    Friend WithEvents grpTrustedConnection As System.Windows.Forms.GroupBox
    Friend WithEvents grpExpressEdition As System.Windows.Forms.GroupBox
    Friend WithEvents optExpress_NoOption As System.Windows.Forms.RadioButton
    Friend WithEvents optExpress_YesOption As System.Windows.Forms.RadioButton
    Friend WithEvents optTrusted_NoOption As System.Windows.Forms.RadioButton
    Friend WithEvents optTrusted_YesOption As System.Windows.Forms.RadioButton

End Class
