<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.pnlImage = New System.Windows.Forms.Panel()
        Me.pnlLicenseDetails = New System.Windows.Forms.Panel()
        Me.btnViewLicense = New System.Windows.Forms.Button()
        Me.lnkWebSite = New System.Windows.Forms.LinkLabel()
        Me.lblRightsReserved = New System.Windows.Forms.Label()
        Me.lblRights = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.pnlLicenseDetails.SuspendLayout
        Me.SuspendLayout
        '
        'pnlImage
        '
        Me.pnlImage.BackgroundImage = CType(resources.GetObject("pnlImage.BackgroundImage"),System.Drawing.Image)
        Me.pnlImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.pnlImage.Location = New System.Drawing.Point(1, 1)
        Me.pnlImage.Name = "pnlImage"
        Me.pnlImage.Size = New System.Drawing.Size(649, 432)
        Me.pnlImage.TabIndex = 0
        '
        'pnlLicenseDetails
        '
        Me.pnlLicenseDetails.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLicenseDetails.BackgroundImage = CType(resources.GetObject("pnlLicenseDetails.BackgroundImage"),System.Drawing.Image)
        Me.pnlLicenseDetails.Controls.Add(Me.btnViewLicense)
        Me.pnlLicenseDetails.Controls.Add(Me.lnkWebSite)
        Me.pnlLicenseDetails.Controls.Add(Me.lblRightsReserved)
        Me.pnlLicenseDetails.Controls.Add(Me.lblRights)
        Me.pnlLicenseDetails.Controls.Add(Me.lblVersion)
        Me.pnlLicenseDetails.Location = New System.Drawing.Point(1, 300)
        Me.pnlLicenseDetails.Name = "pnlLicenseDetails"
        Me.pnlLicenseDetails.Size = New System.Drawing.Size(649, 135)
        Me.pnlLicenseDetails.TabIndex = 1
        '
        'btnViewLicense
        '
        Me.btnViewLicense.Location = New System.Drawing.Point(21, 107)
        Me.btnViewLicense.Name = "btnViewLicense"
        Me.btnViewLicense.Size = New System.Drawing.Size(125, 24)
        Me.btnViewLicense.TabIndex = 4
        Me.btnViewLicense.Text = "View License Details"
        Me.btnViewLicense.UseVisualStyleBackColor = true
        '
        'lnkWebSite
        '
        Me.lnkWebSite.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lnkWebSite.BackColor = System.Drawing.Color.Transparent
        Me.lnkWebSite.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lnkWebSite.ForeColor = System.Drawing.SystemColors.Control
        Me.lnkWebSite.LinkColor = System.Drawing.Color.White
        Me.lnkWebSite.Location = New System.Drawing.Point(0, 102)
        Me.lnkWebSite.Name = "lnkWebSite"
        Me.lnkWebSite.Size = New System.Drawing.Size(649, 15)
        Me.lnkWebSite.TabIndex = 3
        Me.lnkWebSite.TabStop = true
        Me.lnkWebSite.Text = "www.vendor.example"
        Me.lnkWebSite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRightsReserved
        '
        Me.lblRightsReserved.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblRightsReserved.BackColor = System.Drawing.Color.Transparent
        Me.lblRightsReserved.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblRightsReserved.ForeColor = System.Drawing.SystemColors.Control
        Me.lblRightsReserved.Location = New System.Drawing.Point(0, 74)
        Me.lblRightsReserved.Name = "lblRightsReserved"
        Me.lblRightsReserved.Size = New System.Drawing.Size(646, 15)
        Me.lblRightsReserved.TabIndex = 2
        Me.lblRightsReserved.Text = "All Rights Reserved"
        Me.lblRightsReserved.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRights
        '
        Me.lblRights.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblRights.BackColor = System.Drawing.Color.Transparent
        Me.lblRights.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblRights.ForeColor = System.Drawing.SystemColors.Control
        Me.lblRights.Location = New System.Drawing.Point(0, 44)
        Me.lblRights.Name = "lblRights"
        Me.lblRights.Size = New System.Drawing.Size(649, 15)
        Me.lblRights.TabIndex = 1
        Me.lblRights.Text = "@2010 Example Vendor, LLC"
        Me.lblRights.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblVersion
        '
        Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblVersion.ForeColor = System.Drawing.SystemColors.Control
        Me.lblVersion.Location = New System.Drawing.Point(0, 20)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(646, 15)
        Me.lblVersion.TabIndex = 0
        Me.lblVersion.Text = "Version 1.0.0.0"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 435)
        Me.Controls.Add(Me.pnlLicenseDetails)
        Me.Controls.Add(Me.pnlImage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = true
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About JALNENEX Feedbank Manager"
        Me.pnlLicenseDetails.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents pnlImage As System.Windows.Forms.Panel
    Friend WithEvents pnlLicenseDetails As System.Windows.Forms.Panel
    Friend WithEvents lnkWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents lblRightsReserved As System.Windows.Forms.Label
    Friend WithEvents lblRights As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnViewLicense As System.Windows.Forms.Button
End Class
