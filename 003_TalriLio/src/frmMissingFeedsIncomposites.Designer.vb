Imports PriroZo.cGlobalGen
Imports PriroZo.cException
Imports PriroZo.mGeneral
Imports LanriVex.cHelper
Imports System.Windows.Forms.ControlStyles
Imports DBModifyNet.DBModify
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMissingFeedsIncomposites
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMissingFeedsIncomposites))
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.grpMissingFeeds = New System.Windows.Forms.GroupBox
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.grdFeedLibrary = New System.Windows.Forms.DataGridView
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.grpMissingFeeds.SuspendLayout()
        CType(Me.grdFeedLibrary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpMissingFeeds
        '
        Me.grpMissingFeeds.Controls.Add(Me.btnAccept)
        Me.grpMissingFeeds.Controls.Add(Me.btnClose)
        Me.grpMissingFeeds.Controls.Add(Me.grdFeedLibrary)
        Me.grpMissingFeeds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpMissingFeeds.Location = New System.Drawing.Point(12, 6)
        Me.grpMissingFeeds.Name = "grpMissingFeeds"
        Me.grpMissingFeeds.Size = New System.Drawing.Size(811, 336)
        Me.grpMissingFeeds.TabIndex = 31
        Me.grpMissingFeeds.TabStop = False
        Me.grpMissingFeeds.Text = "Missing Feeds"
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(715, 281)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(42, 42)
        Me.btnAccept.TabIndex = 45
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.CausesValidation = False
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.Location = New System.Drawing.Point(763, 281)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(42, 42)
        Me.btnClose.TabIndex = 44
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'grdFeedLibrary
        '
        Me.grdFeedLibrary.AllowUserToAddRows = False
        Me.grdFeedLibrary.AllowUserToDeleteRows = False
        Me.grdFeedLibrary.AllowUserToResizeColumns = False
        Me.grdFeedLibrary.AllowUserToResizeRows = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.AliceBlue
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedLibrary.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.grdFeedLibrary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedLibrary.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedLibrary.Location = New System.Drawing.Point(6, 19)
        Me.grdFeedLibrary.Name = "grdFeedLibrary"
        Me.grdFeedLibrary.RowHeadersVisible = False
        Me.grdFeedLibrary.RowHeadersWidth = 10
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.White
        Me.grdFeedLibrary.RowsDefaultCellStyle = DataGridViewCellStyle5
        Me.grdFeedLibrary.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedLibrary.Size = New System.Drawing.Size(799, 256)
        Me.grdFeedLibrary.TabIndex = 29
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 351)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(835, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 32
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Lookup")
        '
        'frmMissingFeedsIncomposites
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(835, 371)
        Me.Controls.Add(Me.grpMissingFeeds)
        Me.Controls.Add(Me.oStatusStrip)
        Me.KeyPreview = True
        Me.Name = "frmMissingFeedsIncomposites"
        Me.Text = "Assign Source ID For Missing Feeds"
        Me.grpMissingFeeds.ResumeLayout(False)
        CType(Me.grdFeedLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpMissingFeeds As System.Windows.Forms.GroupBox
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents grdFeedLibrary As System.Windows.Forms.DataGridView
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
