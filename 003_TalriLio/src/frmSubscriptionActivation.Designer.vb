<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubscriptionActivation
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubscriptionActivation))
        Me.lblLicenseKey = New System.Windows.Forms.Label
        Me.txtSubscriptionToken = New System.Windows.Forms.TextBox
        Me.lblWelcome = New System.Windows.Forms.Label
        Me.btnPasteCode = New System.Windows.Forms.Button
        Me.btnActivate = New System.Windows.Forms.Button
        Me.btnOpenJALNENEXPortal = New System.Windows.Forms.Button
        Me.btnPasteEmail = New System.Windows.Forms.Button
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblEmail = New System.Windows.Forms.Label
        Me.btnExit = New System.Windows.Forms.Button
        Me.lblNumLicenseDays = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblLicenseKey
        '
        Me.lblLicenseKey.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenseKey.Location = New System.Drawing.Point(31, 214)
        Me.lblLicenseKey.Name = "lblLicenseKey"
        Me.lblLicenseKey.Size = New System.Drawing.Size(356, 38)
        Me.lblLicenseKey.TabIndex = 5
        Me.lblLicenseKey.Text = "License Key"
        Me.lblLicenseKey.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'txtSubscriptionToken
        '
        Me.txtSubscriptionToken.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSubscriptionToken.Location = New System.Drawing.Point(31, 254)
        Me.txtSubscriptionToken.Name = "txtSubscriptionToken"
        Me.txtSubscriptionToken.Size = New System.Drawing.Size(355, 24)
        Me.txtSubscriptionToken.TabIndex = 0
        Me.txtSubscriptionToken.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblWelcome
        '
        Me.lblWelcome.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWelcome.Location = New System.Drawing.Point(13, 9)
        Me.lblWelcome.Margin = New System.Windows.Forms.Padding(0)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(814, 137)
        Me.lblWelcome.TabIndex = 2
        Me.lblWelcome.Text = resources.GetString("lblWelcome.Text")
        Me.lblWelcome.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnPasteCode
        '
        Me.btnPasteCode.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPasteCode.Location = New System.Drawing.Point(56, 291)
        Me.btnPasteCode.Name = "btnPasteCode"
        Me.btnPasteCode.Size = New System.Drawing.Size(306, 31)
        Me.btnPasteCode.TabIndex = 1
        Me.btnPasteCode.Text = "Paste License Key From Clipboard"
        Me.btnPasteCode.UseVisualStyleBackColor = True
        '
        'btnActivate
        '
        Me.btnActivate.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnActivate.Location = New System.Drawing.Point(62, 374)
        Me.btnActivate.Name = "btnActivate"
        Me.btnActivate.Size = New System.Drawing.Size(295, 36)
        Me.btnActivate.TabIndex = 4
        Me.btnActivate.Text = "Activate License"
        Me.btnActivate.UseVisualStyleBackColor = True
        '
        'btnOpenJALNENEXPortal
        '
        Me.btnOpenJALNENEXPortal.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenJALNENEXPortal.Location = New System.Drawing.Point(62, 435)
        Me.btnOpenJALNENEXPortal.Name = "btnOpenJALNENEXPortal"
        Me.btnOpenJALNENEXPortal.Size = New System.Drawing.Size(295, 36)
        Me.btnOpenJALNENEXPortal.TabIndex = 5
        Me.btnOpenJALNENEXPortal.Text = "Open JALNENEX Account Dashboard"
        Me.btnOpenJALNENEXPortal.UseVisualStyleBackColor = True
        '
        'btnPasteEmail
        '
        Me.btnPasteEmail.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPasteEmail.Location = New System.Drawing.Point(478, 291)
        Me.btnPasteEmail.Name = "btnPasteEmail"
        Me.btnPasteEmail.Size = New System.Drawing.Size(306, 31)
        Me.btnPasteEmail.TabIndex = 3
        Me.btnPasteEmail.Text = "Paste E-Mail From Clipboard"
        Me.btnPasteEmail.UseVisualStyleBackColor = True
        '
        'txtEmail
        '
        Me.txtEmail.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEmail.Location = New System.Drawing.Point(453, 254)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(355, 24)
        Me.txtEmail.TabIndex = 2
        Me.txtEmail.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblEmail
        '
        Me.lblEmail.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEmail.Location = New System.Drawing.Point(453, 214)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(356, 38)
        Me.lblEmail.TabIndex = 6
        Me.lblEmail.Text = "E-Mail Address"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnExit
        '
        Me.btnExit.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExit.Location = New System.Drawing.Point(484, 401)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(295, 36)
        Me.btnExit.TabIndex = 6
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'lblNumLicenseDays
        '
        Me.lblNumLicenseDays.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumLicenseDays.Location = New System.Drawing.Point(35, 166)
        Me.lblNumLicenseDays.Name = "lblNumLicenseDays"
        Me.lblNumLicenseDays.Size = New System.Drawing.Size(770, 34)
        Me.lblNumLicenseDays.TabIndex = 7
        Me.lblNumLicenseDays.Text = "Number of License Days Remaining:"
        Me.lblNumLicenseDays.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmSubscriptionActivation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(840, 506)
        Me.Controls.Add(Me.lblNumLicenseDays)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnPasteEmail)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.btnOpenJALNENEXPortal)
        Me.Controls.Add(Me.btnActivate)
        Me.Controls.Add(Me.btnPasteCode)
        Me.Controls.Add(Me.lblWelcome)
        Me.Controls.Add(Me.txtSubscriptionToken)
        Me.Controls.Add(Me.lblLicenseKey)
        Me.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SubscriptionActivationForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Activate Subscription"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLicenseKey As System.Windows.Forms.Label
    Friend WithEvents txtSubscriptionToken As System.Windows.Forms.TextBox
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents btnPasteCode As System.Windows.Forms.Button
    Friend WithEvents btnActivate As System.Windows.Forms.Button
    Friend WithEvents btnOpenJALNENEXPortal As System.Windows.Forms.Button
    Friend WithEvents btnPasteEmail As System.Windows.Forms.Button
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblNumLicenseDays As System.Windows.Forms.Label
End Class
