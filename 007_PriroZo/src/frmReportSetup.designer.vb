<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportSetup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportSetup))
        Me.grpHeaderFont = New System.Windows.Forms.GroupBox
        Me.lblHeaderFontSizeDisp = New System.Windows.Forms.Label
        Me.lblHeaderFontNameDisp = New System.Windows.Forms.Label
        Me.lblHeaderFontSize = New System.Windows.Forms.Label
        Me.btnSelectHeaderFont = New System.Windows.Forms.Button
        Me.btnSelectHeaderFontColor = New System.Windows.Forms.Button
        Me.lblHeaderFontColorDisp = New System.Windows.Forms.Label
        Me.lblHeaderFontName = New System.Windows.Forms.Label
        Me.lblHeaderFontColor = New System.Windows.Forms.Label
        Me.grpDetailFont = New System.Windows.Forms.GroupBox
        Me.lblDetailFontSize = New System.Windows.Forms.Label
        Me.lblDetailFontSizeDisp = New System.Windows.Forms.Label
        Me.lblDetailFontNameDisp = New System.Windows.Forms.Label
        Me.btnSelectDetailFontColor = New System.Windows.Forms.Button
        Me.btnSelectDetailFont = New System.Windows.Forms.Button
        Me.lblDetailFontName = New System.Windows.Forms.Label
        Me.lblDetailFontColorDisp = New System.Windows.Forms.Label
        Me.lblDetailFontColor = New System.Windows.Forms.Label
        Me.grpCustLogoDetails = New System.Windows.Forms.GroupBox
        Me.rdbRightAlign = New System.Windows.Forms.RadioButton
        Me.lblCustLogoFileNameDisp = New System.Windows.Forms.Label
        Me.btnSelectLogoFile = New System.Windows.Forms.Button
        Me.rdbCenterAlign = New System.Windows.Forms.RadioButton
        Me.rdbLeftAlign = New System.Windows.Forms.RadioButton
        Me.lblCustLogoAlign = New System.Windows.Forms.Label
        Me.lblCustLogoFileName = New System.Windows.Forms.Label
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.mnuItmHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.toolStripBtnHelp = New System.Windows.Forms.ToolStripButton
        Me.mnuClear = New System.Windows.Forms.ToolStripButton
        Me.mnuAccept = New System.Windows.Forms.ToolStripButton
        Me.mnuClose = New System.Windows.Forms.ToolStripButton
        Me.grpDisplayOptions = New System.Windows.Forms.GroupBox
        Me.chkDisplayDate = New System.Windows.Forms.CheckBox
        Me.chkDisplayPageNo = New System.Windows.Forms.CheckBox
        Me.grpUserName = New System.Windows.Forms.GroupBox
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.lblUserName = New System.Windows.Forms.Label
        Me.grpHeaderInfo = New System.Windows.Forms.GroupBox
        Me.txtHeaderInfo = New System.Windows.Forms.TextBox
        Me.lblHeaderInfo = New System.Windows.Forms.Label
        Me.grpHeaderFont.SuspendLayout()
        Me.grpDetailFont.SuspendLayout()
        Me.grpCustLogoDetails.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.grpDisplayOptions.SuspendLayout()
        Me.grpUserName.SuspendLayout()
        Me.grpHeaderInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpHeaderFont
        '
        Me.grpHeaderFont.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpHeaderFont.Controls.Add(Me.lblHeaderFontSizeDisp)
        Me.grpHeaderFont.Controls.Add(Me.lblHeaderFontNameDisp)
        Me.grpHeaderFont.Controls.Add(Me.lblHeaderFontSize)
        Me.grpHeaderFont.Controls.Add(Me.btnSelectHeaderFont)
        Me.grpHeaderFont.Controls.Add(Me.btnSelectHeaderFontColor)
        Me.grpHeaderFont.Controls.Add(Me.lblHeaderFontColorDisp)
        Me.grpHeaderFont.Controls.Add(Me.lblHeaderFontName)
        Me.grpHeaderFont.Controls.Add(Me.lblHeaderFontColor)
        Me.grpHeaderFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpHeaderFont.Location = New System.Drawing.Point(10, 271)
        Me.grpHeaderFont.Name = "grpHeaderFont"
        Me.grpHeaderFont.Size = New System.Drawing.Size(259, 129)
        Me.grpHeaderFont.TabIndex = 16
        Me.grpHeaderFont.TabStop = False
        Me.grpHeaderFont.Text = "Header Font"
        '
        'lblHeaderFontSizeDisp
        '
        Me.lblHeaderFontSizeDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHeaderFontSizeDisp.Location = New System.Drawing.Point(78, 55)
        Me.lblHeaderFontSizeDisp.Name = "lblHeaderFontSizeDisp"
        Me.lblHeaderFontSizeDisp.Size = New System.Drawing.Size(85, 23)
        Me.lblHeaderFontSizeDisp.TabIndex = 21
        '
        'lblHeaderFontNameDisp
        '
        Me.lblHeaderFontNameDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHeaderFontNameDisp.Location = New System.Drawing.Point(78, 19)
        Me.lblHeaderFontNameDisp.Name = "lblHeaderFontNameDisp"
        Me.lblHeaderFontNameDisp.Size = New System.Drawing.Size(133, 21)
        Me.lblHeaderFontNameDisp.TabIndex = 18
        '
        'lblHeaderFontSize
        '
        Me.lblHeaderFontSize.AutoSize = True
        Me.lblHeaderFontSize.Location = New System.Drawing.Point(6, 55)
        Me.lblHeaderFontSize.Name = "lblHeaderFontSize"
        Me.lblHeaderFontSize.Size = New System.Drawing.Size(60, 13)
        Me.lblHeaderFontSize.TabIndex = 20
        Me.lblHeaderFontSize.Text = "Font Size"
        '
        'btnSelectHeaderFont
        '
        Me.btnSelectHeaderFont.Image = CType(resources.GetObject("btnSelectHeaderFont.Image"), System.Drawing.Image)
        Me.btnSelectHeaderFont.Location = New System.Drawing.Point(223, 19)
        Me.btnSelectHeaderFont.Name = "btnSelectHeaderFont"
        Me.btnSelectHeaderFont.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectHeaderFont.TabIndex = 19
        Me.btnSelectHeaderFont.UseVisualStyleBackColor = True
        '
        'btnSelectHeaderFontColor
        '
        Me.btnSelectHeaderFontColor.Image = CType(resources.GetObject("btnSelectHeaderFontColor.Image"), System.Drawing.Image)
        Me.btnSelectHeaderFontColor.Location = New System.Drawing.Point(223, 93)
        Me.btnSelectHeaderFontColor.Name = "btnSelectHeaderFontColor"
        Me.btnSelectHeaderFontColor.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectHeaderFontColor.TabIndex = 24
        Me.btnSelectHeaderFontColor.UseVisualStyleBackColor = True
        '
        'lblHeaderFontColorDisp
        '
        Me.lblHeaderFontColorDisp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblHeaderFontColorDisp.Location = New System.Drawing.Point(78, 93)
        Me.lblHeaderFontColorDisp.Name = "lblHeaderFontColorDisp"
        Me.lblHeaderFontColorDisp.Size = New System.Drawing.Size(30, 30)
        Me.lblHeaderFontColorDisp.TabIndex = 23
        '
        'lblHeaderFontName
        '
        Me.lblHeaderFontName.AutoSize = True
        Me.lblHeaderFontName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderFontName.Location = New System.Drawing.Point(6, 19)
        Me.lblHeaderFontName.Name = "lblHeaderFontName"
        Me.lblHeaderFontName.Size = New System.Drawing.Size(32, 13)
        Me.lblHeaderFontName.TabIndex = 17
        Me.lblHeaderFontName.Text = "Font"
        '
        'lblHeaderFontColor
        '
        Me.lblHeaderFontColor.AutoSize = True
        Me.lblHeaderFontColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderFontColor.Location = New System.Drawing.Point(6, 93)
        Me.lblHeaderFontColor.Name = "lblHeaderFontColor"
        Me.lblHeaderFontColor.Size = New System.Drawing.Size(65, 13)
        Me.lblHeaderFontColor.TabIndex = 22
        Me.lblHeaderFontColor.Text = "Font Color"
        '
        'grpDetailFont
        '
        Me.grpDetailFont.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpDetailFont.Controls.Add(Me.lblDetailFontSize)
        Me.grpDetailFont.Controls.Add(Me.lblDetailFontSizeDisp)
        Me.grpDetailFont.Controls.Add(Me.lblDetailFontNameDisp)
        Me.grpDetailFont.Controls.Add(Me.btnSelectDetailFontColor)
        Me.grpDetailFont.Controls.Add(Me.btnSelectDetailFont)
        Me.grpDetailFont.Controls.Add(Me.lblDetailFontName)
        Me.grpDetailFont.Controls.Add(Me.lblDetailFontColorDisp)
        Me.grpDetailFont.Controls.Add(Me.lblDetailFontColor)
        Me.grpDetailFont.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDetailFont.Location = New System.Drawing.Point(279, 271)
        Me.grpDetailFont.Name = "grpDetailFont"
        Me.grpDetailFont.Size = New System.Drawing.Size(259, 129)
        Me.grpDetailFont.TabIndex = 25
        Me.grpDetailFont.TabStop = False
        Me.grpDetailFont.Text = "Detail Font"
        '
        'lblDetailFontSize
        '
        Me.lblDetailFontSize.AutoSize = True
        Me.lblDetailFontSize.Location = New System.Drawing.Point(6, 55)
        Me.lblDetailFontSize.Name = "lblDetailFontSize"
        Me.lblDetailFontSize.Size = New System.Drawing.Size(60, 13)
        Me.lblDetailFontSize.TabIndex = 29
        Me.lblDetailFontSize.Text = "Font Size"
        '
        'lblDetailFontSizeDisp
        '
        Me.lblDetailFontSizeDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDetailFontSizeDisp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDetailFontSizeDisp.Location = New System.Drawing.Point(85, 55)
        Me.lblDetailFontSizeDisp.Name = "lblDetailFontSizeDisp"
        Me.lblDetailFontSizeDisp.Size = New System.Drawing.Size(85, 23)
        Me.lblDetailFontSizeDisp.TabIndex = 30
        '
        'lblDetailFontNameDisp
        '
        Me.lblDetailFontNameDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblDetailFontNameDisp.Location = New System.Drawing.Point(85, 19)
        Me.lblDetailFontNameDisp.Name = "lblDetailFontNameDisp"
        Me.lblDetailFontNameDisp.Size = New System.Drawing.Size(133, 21)
        Me.lblDetailFontNameDisp.TabIndex = 27
        '
        'btnSelectDetailFontColor
        '
        Me.btnSelectDetailFontColor.Image = CType(resources.GetObject("btnSelectDetailFontColor.Image"), System.Drawing.Image)
        Me.btnSelectDetailFontColor.Location = New System.Drawing.Point(226, 93)
        Me.btnSelectDetailFontColor.Name = "btnSelectDetailFontColor"
        Me.btnSelectDetailFontColor.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectDetailFontColor.TabIndex = 33
        Me.btnSelectDetailFontColor.UseVisualStyleBackColor = True
        '
        'btnSelectDetailFont
        '
        Me.btnSelectDetailFont.Image = CType(resources.GetObject("btnSelectDetailFont.Image"), System.Drawing.Image)
        Me.btnSelectDetailFont.Location = New System.Drawing.Point(227, 19)
        Me.btnSelectDetailFont.Name = "btnSelectDetailFont"
        Me.btnSelectDetailFont.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectDetailFont.TabIndex = 28
        Me.btnSelectDetailFont.UseVisualStyleBackColor = True
        '
        'lblDetailFontName
        '
        Me.lblDetailFontName.AutoSize = True
        Me.lblDetailFontName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetailFontName.Location = New System.Drawing.Point(6, 19)
        Me.lblDetailFontName.Name = "lblDetailFontName"
        Me.lblDetailFontName.Size = New System.Drawing.Size(36, 13)
        Me.lblDetailFontName.TabIndex = 26
        Me.lblDetailFontName.Text = "Font "
        '
        'lblDetailFontColorDisp
        '
        Me.lblDetailFontColorDisp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDetailFontColorDisp.Location = New System.Drawing.Point(85, 93)
        Me.lblDetailFontColorDisp.Name = "lblDetailFontColorDisp"
        Me.lblDetailFontColorDisp.Size = New System.Drawing.Size(30, 30)
        Me.lblDetailFontColorDisp.TabIndex = 32
        '
        'lblDetailFontColor
        '
        Me.lblDetailFontColor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDetailFontColor.Location = New System.Drawing.Point(6, 93)
        Me.lblDetailFontColor.Name = "lblDetailFontColor"
        Me.lblDetailFontColor.Size = New System.Drawing.Size(73, 20)
        Me.lblDetailFontColor.TabIndex = 31
        Me.lblDetailFontColor.Text = "Font Color"
        '
        'grpCustLogoDetails
        '
        Me.grpCustLogoDetails.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpCustLogoDetails.Controls.Add(Me.rdbRightAlign)
        Me.grpCustLogoDetails.Controls.Add(Me.lblCustLogoFileNameDisp)
        Me.grpCustLogoDetails.Controls.Add(Me.btnSelectLogoFile)
        Me.grpCustLogoDetails.Controls.Add(Me.rdbCenterAlign)
        Me.grpCustLogoDetails.Controls.Add(Me.rdbLeftAlign)
        Me.grpCustLogoDetails.Controls.Add(Me.lblCustLogoAlign)
        Me.grpCustLogoDetails.Controls.Add(Me.lblCustLogoFileName)
        Me.grpCustLogoDetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCustLogoDetails.Location = New System.Drawing.Point(10, 105)
        Me.grpCustLogoDetails.Name = "grpCustLogoDetails"
        Me.grpCustLogoDetails.Size = New System.Drawing.Size(528, 98)
        Me.grpCustLogoDetails.TabIndex = 5
        Me.grpCustLogoDetails.TabStop = False
        Me.grpCustLogoDetails.Text = "Customer Logo Details"
        '
        'rdbRightAlign
        '
        Me.rdbRightAlign.AutoSize = True
        Me.rdbRightAlign.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbRightAlign.Location = New System.Drawing.Point(379, 73)
        Me.rdbRightAlign.Name = "rdbRightAlign"
        Me.rdbRightAlign.Size = New System.Drawing.Size(55, 17)
        Me.rdbRightAlign.TabIndex = 12
        Me.rdbRightAlign.TabStop = True
        Me.rdbRightAlign.Text = "Right"
        Me.rdbRightAlign.UseVisualStyleBackColor = True
        '
        'lblCustLogoFileNameDisp
        '
        Me.lblCustLogoFileNameDisp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCustLogoFileNameDisp.Location = New System.Drawing.Point(163, 26)
        Me.lblCustLogoFileNameDisp.Name = "lblCustLogoFileNameDisp"
        Me.lblCustLogoFileNameDisp.Size = New System.Drawing.Size(324, 30)
        Me.lblCustLogoFileNameDisp.TabIndex = 7
        '
        'btnSelectLogoFile
        '
        Me.btnSelectLogoFile.Image = CType(resources.GetObject("btnSelectLogoFile.Image"), System.Drawing.Image)
        Me.btnSelectLogoFile.Location = New System.Drawing.Point(494, 26)
        Me.btnSelectLogoFile.Name = "btnSelectLogoFile"
        Me.btnSelectLogoFile.Size = New System.Drawing.Size(30, 30)
        Me.btnSelectLogoFile.TabIndex = 8
        Me.btnSelectLogoFile.UseVisualStyleBackColor = True
        '
        'rdbCenterAlign
        '
        Me.rdbCenterAlign.AutoSize = True
        Me.rdbCenterAlign.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbCenterAlign.Location = New System.Drawing.Point(271, 73)
        Me.rdbCenterAlign.Name = "rdbCenterAlign"
        Me.rdbCenterAlign.Size = New System.Drawing.Size(62, 17)
        Me.rdbCenterAlign.TabIndex = 11
        Me.rdbCenterAlign.TabStop = True
        Me.rdbCenterAlign.Text = "Center"
        Me.rdbCenterAlign.UseVisualStyleBackColor = True
        '
        'rdbLeftAlign
        '
        Me.rdbLeftAlign.AutoSize = True
        Me.rdbLeftAlign.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbLeftAlign.Location = New System.Drawing.Point(178, 73)
        Me.rdbLeftAlign.Name = "rdbLeftAlign"
        Me.rdbLeftAlign.Size = New System.Drawing.Size(47, 17)
        Me.rdbLeftAlign.TabIndex = 10
        Me.rdbLeftAlign.TabStop = True
        Me.rdbLeftAlign.Text = "Left"
        Me.rdbLeftAlign.UseVisualStyleBackColor = True
        '
        'lblCustLogoAlign
        '
        Me.lblCustLogoAlign.AutoSize = True
        Me.lblCustLogoAlign.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustLogoAlign.Location = New System.Drawing.Point(6, 73)
        Me.lblCustLogoAlign.Name = "lblCustLogoAlign"
        Me.lblCustLogoAlign.Size = New System.Drawing.Size(150, 13)
        Me.lblCustLogoAlign.TabIndex = 9
        Me.lblCustLogoAlign.Text = "Customer Logo Alignment"
        '
        'lblCustLogoFileName
        '
        Me.lblCustLogoFileName.AutoSize = True
        Me.lblCustLogoFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustLogoFileName.Location = New System.Drawing.Point(6, 26)
        Me.lblCustLogoFileName.Name = "lblCustLogoFileName"
        Me.lblCustLogoFileName.Size = New System.Drawing.Size(151, 13)
        Me.lblCustLogoFileName.TabIndex = 6
        Me.lblCustLogoFileName.Text = "Customer Logo File Name"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuItmHelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(550, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnuItmHelp
        '
        Me.mnuItmHelp.Name = "mnuItmHelp"
        Me.mnuItmHelp.Size = New System.Drawing.Size(40, 20)
        Me.mnuItmHelp.Text = "Help"
        Me.mnuItmHelp.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripBtnHelp, Me.mnuClear, Me.mnuAccept, Me.mnuClose})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(550, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'toolStripBtnHelp
        '
        Me.toolStripBtnHelp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolStripBtnHelp.Image = CType(resources.GetObject("toolStripBtnHelp.Image"), System.Drawing.Image)
        Me.toolStripBtnHelp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolStripBtnHelp.Name = "toolStripBtnHelp"
        Me.toolStripBtnHelp.Size = New System.Drawing.Size(23, 22)
        Me.toolStripBtnHelp.Text = "ToolStripButton1"
        Me.toolStripBtnHelp.Visible = False
        '
        'mnuClear
        '
        Me.mnuClear.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuClear.Image = CType(resources.GetObject("mnuClear.Image"), System.Drawing.Image)
        Me.mnuClear.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuClear.Name = "mnuClear"
        Me.mnuClear.Size = New System.Drawing.Size(23, 22)
        '
        'mnuAccept
        '
        Me.mnuAccept.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuAccept.Image = CType(resources.GetObject("mnuAccept.Image"), System.Drawing.Image)
        Me.mnuAccept.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuAccept.Name = "mnuAccept"
        Me.mnuAccept.Size = New System.Drawing.Size(23, 22)
        '
        'mnuClose
        '
        Me.mnuClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuClose.Image = CType(resources.GetObject("mnuClose.Image"), System.Drawing.Image)
        Me.mnuClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuClose.Name = "mnuClose"
        Me.mnuClose.Size = New System.Drawing.Size(23, 22)
        '
        'grpDisplayOptions
        '
        Me.grpDisplayOptions.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpDisplayOptions.Controls.Add(Me.chkDisplayDate)
        Me.grpDisplayOptions.Controls.Add(Me.chkDisplayPageNo)
        Me.grpDisplayOptions.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpDisplayOptions.Location = New System.Drawing.Point(10, 406)
        Me.grpDisplayOptions.Name = "grpDisplayOptions"
        Me.grpDisplayOptions.Size = New System.Drawing.Size(528, 47)
        Me.grpDisplayOptions.TabIndex = 34
        Me.grpDisplayOptions.TabStop = False
        Me.grpDisplayOptions.Text = "Display Options"
        '
        'chkDisplayDate
        '
        Me.chkDisplayDate.AutoSize = True
        Me.chkDisplayDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayDate.Location = New System.Drawing.Point(250, 24)
        Me.chkDisplayDate.Name = "chkDisplayDate"
        Me.chkDisplayDate.Size = New System.Drawing.Size(98, 17)
        Me.chkDisplayDate.TabIndex = 36
        Me.chkDisplayDate.Text = "Display Date"
        Me.chkDisplayDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDisplayDate.UseVisualStyleBackColor = True
        '
        'chkDisplayPageNo
        '
        Me.chkDisplayPageNo.AutoSize = True
        Me.chkDisplayPageNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisplayPageNo.Location = New System.Drawing.Point(61, 24)
        Me.chkDisplayPageNo.Name = "chkDisplayPageNo"
        Me.chkDisplayPageNo.Size = New System.Drawing.Size(124, 17)
        Me.chkDisplayPageNo.TabIndex = 35
        Me.chkDisplayPageNo.Text = "Display Page No."
        Me.chkDisplayPageNo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDisplayPageNo.UseVisualStyleBackColor = True
        '
        'grpUserName
        '
        Me.grpUserName.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpUserName.Controls.Add(Me.txtUserName)
        Me.grpUserName.Controls.Add(Me.lblUserName)
        Me.grpUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpUserName.Location = New System.Drawing.Point(10, 52)
        Me.grpUserName.Name = "grpUserName"
        Me.grpUserName.Size = New System.Drawing.Size(528, 47)
        Me.grpUserName.TabIndex = 2
        Me.grpUserName.TabStop = False
        Me.grpUserName.Text = "User Name"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(163, 16)
        Me.txtUserName.MaxLength = 200
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(357, 20)
        Me.txtUserName.TabIndex = 4
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(6, 16)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(69, 13)
        Me.lblUserName.TabIndex = 3
        Me.lblUserName.Text = "User Name"
        '
        'grpHeaderInfo
        '
        Me.grpHeaderInfo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.grpHeaderInfo.Controls.Add(Me.txtHeaderInfo)
        Me.grpHeaderInfo.Controls.Add(Me.lblHeaderInfo)
        Me.grpHeaderInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpHeaderInfo.Location = New System.Drawing.Point(10, 209)
        Me.grpHeaderInfo.Name = "grpHeaderInfo"
        Me.grpHeaderInfo.Size = New System.Drawing.Size(528, 56)
        Me.grpHeaderInfo.TabIndex = 13
        Me.grpHeaderInfo.TabStop = False
        Me.grpHeaderInfo.Text = "Header Information"
        '
        'txtHeaderInfo
        '
        Me.txtHeaderInfo.Location = New System.Drawing.Point(163, 16)
        Me.txtHeaderInfo.MaxLength = 200
        Me.txtHeaderInfo.Multiline = True
        Me.txtHeaderInfo.Name = "txtHeaderInfo"
        Me.txtHeaderInfo.Size = New System.Drawing.Size(357, 30)
        Me.txtHeaderInfo.TabIndex = 15
        '
        'lblHeaderInfo
        '
        Me.lblHeaderInfo.AutoSize = True
        Me.lblHeaderInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeaderInfo.Location = New System.Drawing.Point(6, 16)
        Me.lblHeaderInfo.Name = "lblHeaderInfo"
        Me.lblHeaderInfo.Size = New System.Drawing.Size(115, 13)
        Me.lblHeaderInfo.TabIndex = 14
        Me.lblHeaderInfo.Text = "Header Information"
        '
        'frmReportSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(550, 459)
        Me.Controls.Add(Me.grpHeaderInfo)
        Me.Controls.Add(Me.grpUserName)
        Me.Controls.Add(Me.grpDisplayOptions)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.grpCustLogoDetails)
        Me.Controls.Add(Me.grpHeaderFont)
        Me.Controls.Add(Me.grpDetailFont)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Setup"
        Me.grpHeaderFont.ResumeLayout(False)
        Me.grpHeaderFont.PerformLayout()
        Me.grpDetailFont.ResumeLayout(False)
        Me.grpDetailFont.PerformLayout()
        Me.grpCustLogoDetails.ResumeLayout(False)
        Me.grpCustLogoDetails.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.grpDisplayOptions.ResumeLayout(False)
        Me.grpDisplayOptions.PerformLayout()
        Me.grpUserName.ResumeLayout(False)
        Me.grpUserName.PerformLayout()
        Me.grpHeaderInfo.ResumeLayout(False)
        Me.grpHeaderInfo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpHeaderFont As System.Windows.Forms.GroupBox
    Friend WithEvents lblHeaderFontSizeDisp As System.Windows.Forms.Label
    Friend WithEvents lblHeaderFontNameDisp As System.Windows.Forms.Label
    Friend WithEvents lblHeaderFontSize As System.Windows.Forms.Label
    Friend WithEvents btnSelectHeaderFont As System.Windows.Forms.Button
    Friend WithEvents btnSelectHeaderFontColor As System.Windows.Forms.Button
    Friend WithEvents lblHeaderFontColorDisp As System.Windows.Forms.Label
    Friend WithEvents lblHeaderFontName As System.Windows.Forms.Label
    Friend WithEvents lblHeaderFontColor As System.Windows.Forms.Label
    Friend WithEvents grpDetailFont As System.Windows.Forms.GroupBox
    Friend WithEvents lblDetailFontSize As System.Windows.Forms.Label
    Friend WithEvents lblDetailFontSizeDisp As System.Windows.Forms.Label
    Friend WithEvents lblDetailFontNameDisp As System.Windows.Forms.Label
    Friend WithEvents btnSelectDetailFontColor As System.Windows.Forms.Button
    Friend WithEvents btnSelectDetailFont As System.Windows.Forms.Button
    Friend WithEvents lblDetailFontName As System.Windows.Forms.Label
    Friend WithEvents lblDetailFontColorDisp As System.Windows.Forms.Label
    Friend WithEvents lblDetailFontColor As System.Windows.Forms.Label
    Friend WithEvents grpCustLogoDetails As System.Windows.Forms.GroupBox
    Friend WithEvents lblCustLogoFileNameDisp As System.Windows.Forms.Label
    Friend WithEvents btnSelectLogoFile As System.Windows.Forms.Button
    Friend WithEvents rdbCenterAlign As System.Windows.Forms.RadioButton
    Friend WithEvents rdbLeftAlign As System.Windows.Forms.RadioButton
    Friend WithEvents lblCustLogoAlign As System.Windows.Forms.Label
    Friend WithEvents lblCustLogoFileName As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuItmHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents toolStripBtnHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents grpDisplayOptions As System.Windows.Forms.GroupBox
    Friend WithEvents chkDisplayDate As System.Windows.Forms.CheckBox
    Friend WithEvents chkDisplayPageNo As System.Windows.Forms.CheckBox
    Friend WithEvents grpUserName As System.Windows.Forms.GroupBox
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents grpHeaderInfo As System.Windows.Forms.GroupBox
    Friend WithEvents txtHeaderInfo As System.Windows.Forms.TextBox
    Friend WithEvents lblHeaderInfo As System.Windows.Forms.Label
    Friend WithEvents rdbRightAlign As System.Windows.Forms.RadioButton
    Friend WithEvents mnuClear As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuAccept As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuClose As System.Windows.Forms.ToolStripButton

End Class
