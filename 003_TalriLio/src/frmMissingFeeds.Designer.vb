<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMissingFeeds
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMissingFeeds))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.grpMissingFeeds = New System.Windows.Forms.GroupBox()
        Me.btnAccept = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.grdFeedLibrary = New System.Windows.Forms.DataGridView()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.oStatusStrip = New System.Windows.Forms.StatusStrip()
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
        Me.grpMissingFeeds.Location = New System.Drawing.Point(12, 12)
        Me.grpMissingFeeds.Name = "grpMissingFeeds"
        Me.grpMissingFeeds.Size = New System.Drawing.Size(827, 355)
        Me.grpMissingFeeds.TabIndex = 0
        Me.grpMissingFeeds.TabStop = False
        Me.grpMissingFeeds.Text = "Missing Feeds"
        '
        'btnAccept
        '
        Me.btnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccept.CausesValidation = False
        Me.btnAccept.Image = CType(resources.GetObject("btnAccept.Image"), System.Drawing.Image)
        Me.btnAccept.Location = New System.Drawing.Point(729, 297)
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
        Me.btnClose.Location = New System.Drawing.Point(777, 297)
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
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.AliceBlue
        Me.grdFeedLibrary.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdFeedLibrary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdFeedLibrary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column4, Me.Column2})
        Me.grdFeedLibrary.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdFeedLibrary.Location = New System.Drawing.Point(6, 19)
        Me.grdFeedLibrary.Name = "grdFeedLibrary"
        Me.grdFeedLibrary.RowHeadersVisible = False
        Me.grdFeedLibrary.RowHeadersWidth = 10
        DataGridViewCellStyle11.BackColor = System.Drawing.Color.White
        Me.grdFeedLibrary.RowsDefaultCellStyle = DataGridViewCellStyle11
        Me.grdFeedLibrary.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdFeedLibrary.Size = New System.Drawing.Size(813, 272)
        Me.grdFeedLibrary.TabIndex = 29
        '
        'Column4
        '
        Me.Column4.HeaderText = "SourceID"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 90
        '
        'Column2
        '
        Me.Column2.HeaderText = "Feed Name / Source Id"
        Me.Column2.Items.AddRange(New Object() {"Almond Hulls 28 NDF               01001", "Almond Hulls 33 NDF               01002", "Almond Hulls 36 NDF               01003", "Almond Hulls 42 NDF               01004", "Apple Pomace                         01005", "Apple Pomace Dry                   01006", "Apple Pomace Wet                  01007", "Bakery Blend                           01008", "Bakery By Product                   01009", "Bakery By Prod Bread             01010", "Bakery By Prod Cereal            01011", "Bakery By Prod Cookie            01012", "Barley Grain 55% PI                01013", "Corn Grain Ground Fine           01014", "Soybean Meal 47.5 Solvent     01015"})
        Me.Column2.Name = "Column2"
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column2.Width = 225
        '
        'oStatusStrip
        '
        Me.oStatusStrip.AutoSize = False
        Me.oStatusStrip.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.oStatusStrip.Location = New System.Drawing.Point(0, 381)
        Me.oStatusStrip.Name = "oStatusStrip"
        Me.oStatusStrip.Size = New System.Drawing.Size(851, 20)
        Me.oStatusStrip.SizingGrip = False
        Me.oStatusStrip.TabIndex = 30
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Lookup")
        '
        'frmMissingFeeds
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(851, 401)
        Me.Controls.Add(Me.oStatusStrip)
        Me.Controls.Add(Me.grpMissingFeeds)
        Me.KeyPreview = True
        Me.Name = "frmMissingFeeds"
        Me.Text = "Match Missing Import Source Ids to MFB Feeds"
        Me.grpMissingFeeds.ResumeLayout(False)
        CType(Me.grdFeedLibrary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpMissingFeeds As System.Windows.Forms.GroupBox
    Friend WithEvents grdFeedLibrary As System.Windows.Forms.DataGridView
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents oStatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
End Class
