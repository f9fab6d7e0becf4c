<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbbreviatedReportSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbbreviatedReportSetup))
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblComments = New System.Windows.Forms.Label
        Me.lblCustLogoAlignment = New System.Windows.Forms.Label
        Me.lblCustLogoFileName = New System.Windows.Forms.Label
        Me.lblReportHeader = New System.Windows.Forms.Label
        Me.lblCustLogoFileNameDisplay = New System.Windows.Forms.Label
        Me.optLeft = New System.Windows.Forms.RadioButton
        Me.txtUserName = New System.Windows.Forms.TextBox
        Me.txtReportHeader = New System.Windows.Forms.TextBox
        Me.txtComments = New System.Windows.Forms.TextBox
        Me.btnCustSelectLogo = New System.Windows.Forms.Button
        Me.btnClearAll = New System.Windows.Forms.Button
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.optRight = New System.Windows.Forms.RadioButton
        Me.optCenter = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'lblUserName
        '
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(60, 11)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(100, 23)
        Me.lblUserName.TabIndex = 0
        Me.lblUserName.Text = "User Name"
        Me.lblUserName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblComments
        '
        Me.lblComments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComments.Location = New System.Drawing.Point(60, 76)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(100, 23)
        Me.lblComments.TabIndex = 1
        Me.lblComments.Text = "Comments"
        Me.lblComments.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustLogoAlignment
        '
        Me.lblCustLogoAlignment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustLogoAlignment.Location = New System.Drawing.Point(8, 151)
        Me.lblCustLogoAlignment.Name = "lblCustLogoAlignment"
        Me.lblCustLogoAlignment.Size = New System.Drawing.Size(152, 23)
        Me.lblCustLogoAlignment.TabIndex = 3
        Me.lblCustLogoAlignment.Text = "Customer Logo Alignment"
        Me.lblCustLogoAlignment.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustLogoFileName
        '
        Me.lblCustLogoFileName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustLogoFileName.Location = New System.Drawing.Point(8, 116)
        Me.lblCustLogoFileName.Name = "lblCustLogoFileName"
        Me.lblCustLogoFileName.Size = New System.Drawing.Size(152, 23)
        Me.lblCustLogoFileName.TabIndex = 4
        Me.lblCustLogoFileName.Text = "Customer Logo File Name"
        Me.lblCustLogoFileName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblReportHeader
        '
        Me.lblReportHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReportHeader.Location = New System.Drawing.Point(60, 37)
        Me.lblReportHeader.Name = "lblReportHeader"
        Me.lblReportHeader.Size = New System.Drawing.Size(100, 23)
        Me.lblReportHeader.TabIndex = 5
        Me.lblReportHeader.Text = "Header"
        Me.lblReportHeader.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblCustLogoFileNameDisplay
        '
        Me.lblCustLogoFileNameDisplay.BackColor = System.Drawing.Color.White
        Me.lblCustLogoFileNameDisplay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCustLogoFileNameDisplay.Location = New System.Drawing.Point(166, 116)
        Me.lblCustLogoFileNameDisplay.Name = "lblCustLogoFileNameDisplay"
        Me.lblCustLogoFileNameDisplay.Size = New System.Drawing.Size(366, 23)
        Me.lblCustLogoFileNameDisplay.TabIndex = 6
        '
        'optLeft
        '
        Me.optLeft.AutoSize = True
        Me.optLeft.Checked = True
        Me.optLeft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optLeft.Location = New System.Drawing.Point(176, 151)
        Me.optLeft.Name = "optLeft"
        Me.optLeft.Size = New System.Drawing.Size(47, 17)
        Me.optLeft.TabIndex = 8
        Me.optLeft.TabStop = True
        Me.optLeft.Text = "Left"
        Me.optLeft.UseVisualStyleBackColor = True
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(166, 11)
        Me.txtUserName.MaxLength = 50
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(366, 20)
        Me.txtUserName.TabIndex = 113
        '
        'txtReportHeader
        '
        Me.txtReportHeader.Location = New System.Drawing.Point(166, 37)
        Me.txtReportHeader.MaxLength = 100
        Me.txtReportHeader.Multiline = True
        Me.txtReportHeader.Name = "txtReportHeader"
        Me.txtReportHeader.Size = New System.Drawing.Size(366, 33)
        Me.txtReportHeader.TabIndex = 114
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(166, 76)
        Me.txtComments.MaxLength = 100
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(366, 33)
        Me.txtComments.TabIndex = 115
        '
        'btnCustSelectLogo
        '
        Me.btnCustSelectLogo.Image = CType(resources.GetObject("btnCustSelectLogo.Image"), System.Drawing.Image)
        Me.btnCustSelectLogo.Location = New System.Drawing.Point(534, 116)
        Me.btnCustSelectLogo.Name = "btnCustSelectLogo"
        Me.btnCustSelectLogo.Size = New System.Drawing.Size(31, 24)
        Me.btnCustSelectLogo.TabIndex = 116
        Me.btnCustSelectLogo.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.Location = New System.Drawing.Point(427, 181)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(42, 42)
        Me.btnClearAll.TabIndex = 112
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnAccept
        '
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(475, 181)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 111
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(523, 181)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 110
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'optRight
        '
        Me.optRight.AutoSize = True
        Me.optRight.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optRight.Location = New System.Drawing.Point(274, 151)
        Me.optRight.Name = "optRight"
        Me.optRight.Size = New System.Drawing.Size(55, 17)
        Me.optRight.TabIndex = 117
        Me.optRight.Text = "Right"
        Me.optRight.UseVisualStyleBackColor = True
        '
        'optCenter
        '
        Me.optCenter.AutoSize = True
        Me.optCenter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optCenter.Location = New System.Drawing.Point(378, 151)
        Me.optCenter.Name = "optCenter"
        Me.optCenter.Size = New System.Drawing.Size(62, 17)
        Me.optCenter.TabIndex = 118
        Me.optCenter.Text = "Center"
        Me.optCenter.UseVisualStyleBackColor = True
        '
        'frmAbbreviatedReportSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(570, 226)
        Me.Controls.Add(Me.optCenter)
        Me.Controls.Add(Me.optRight)
        Me.Controls.Add(Me.btnCustSelectLogo)
        Me.Controls.Add(Me.txtComments)
        Me.Controls.Add(Me.txtReportHeader)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.optLeft)
        Me.Controls.Add(Me.lblCustLogoFileNameDisplay)
        Me.Controls.Add(Me.lblReportHeader)
        Me.Controls.Add(Me.lblCustLogoFileName)
        Me.Controls.Add(Me.lblCustLogoAlignment)
        Me.Controls.Add(Me.lblComments)
        Me.Controls.Add(Me.lblUserName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmAbbreviatedReportSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Report Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents lblCustLogoAlignment As System.Windows.Forms.Label
    Friend WithEvents lblCustLogoFileName As System.Windows.Forms.Label
    Friend WithEvents lblReportHeader As System.Windows.Forms.Label
    Friend WithEvents lblCustLogoFileNameDisplay As System.Windows.Forms.Label
    Friend WithEvents optLeft As System.Windows.Forms.RadioButton
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtReportHeader As System.Windows.Forms.TextBox
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents btnCustSelectLogo As System.Windows.Forms.Button
    Friend WithEvents optRight As System.Windows.Forms.RadioButton
    Friend WithEvents optCenter As System.Windows.Forms.RadioButton
End Class
