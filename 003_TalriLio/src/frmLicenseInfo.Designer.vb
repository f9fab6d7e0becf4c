<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLicenseInfo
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
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnOpenJALNENEXPortal = New System.Windows.Forms.Button()
        Me.btnRelease = New System.Windows.Forms.Button()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.lblFingerprint = New System.Windows.Forms.Label()
        Me.lblLicInfo = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblInfo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblInfo.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(22, 31)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(697, 197)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnOpenJALNENEXPortal
        '
        Me.btnOpenJALNENEXPortal.Location = New System.Drawing.Point(48, 404)
        Me.btnOpenJALNENEXPortal.Name = "btnOpenJALNENEXPortal"
        Me.btnOpenJALNENEXPortal.Size = New System.Drawing.Size(301, 42)
        Me.btnOpenJALNENEXPortal.TabIndex = 0
        Me.btnOpenJALNENEXPortal.Text = "Open JALNENEX Account Dashboard"
        Me.btnOpenJALNENEXPortal.UseVisualStyleBackColor = True
        '
        'btnRelease
        '
        Me.btnRelease.Location = New System.Drawing.Point(48, 500)
        Me.btnRelease.Name = "btnRelease"
        Me.btnRelease.Size = New System.Drawing.Size(301, 42)
        Me.btnRelease.TabIndex = 2
        Me.btnRelease.Text = "End License on this Computer"
        Me.btnRelease.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(392, 404)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(301, 42)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'lblFingerprint
        '
        Me.lblFingerprint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFingerprint.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.lblFingerprint.Location = New System.Drawing.Point(12, 545)
        Me.lblFingerprint.Name = "lblFingerprint"
        Me.lblFingerprint.Size = New System.Drawing.Size(724, 26)
        Me.lblFingerprint.TabIndex = 3
        Me.lblFingerprint.Text = "BFEBFBFF000306A900:1C:42:72:D9:0C"
        Me.lblFingerprint.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblFingerprint.Visible = False
        '
        'lblLicInfo
        '
        Me.lblLicInfo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblLicInfo.Font = New System.Drawing.Font("Verdana", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicInfo.Location = New System.Drawing.Point(79, 254)
        Me.lblLicInfo.Name = "lblLicInfo"
        Me.lblLicInfo.Size = New System.Drawing.Size(583, 102)
        Me.lblLicInfo.TabIndex = 4
        Me.lblLicInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmLicenseInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(740, 570)
        Me.Controls.Add(Me.lblLicInfo)
        Me.Controls.Add(Me.lblFingerprint)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnOpenJALNENEXPortal)
        Me.Controls.Add(Me.btnRelease)
        Me.Controls.Add(Me.lblInfo)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLicenseInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "JALNENEX.Cattle.Professional License Information"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents btnOpenJALNENEXPortal As System.Windows.Forms.Button
    Friend WithEvents btnRelease As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents lblFingerprint As System.Windows.Forms.Label
    Friend WithEvents lblLicInfo As System.Windows.Forms.Label
End Class
