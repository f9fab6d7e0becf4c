<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReport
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReport))
        Me.C1PrintPreview = New C1.Win.C1Preview.C1PrintPreviewControl
        Me.mnuSave = New System.Windows.Forms.ToolStripButton
        Me.mnuSaveAll = New System.Windows.Forms.ToolStripDropDownButton
        Me.mnuPDF = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuExcel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRTF = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.C1PrintPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1PrintPreview.PreviewPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1PrintPreview.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1PrintPreview
        '
        Me.C1PrintPreview.AvailablePreviewActions = CType(57802508, C1.Win.C1Preview.C1PreviewActionFlags)
        Me.C1PrintPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PrintPreview.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreview.Name = "C1PrintPreview"
        Me.C1PrintPreview.NavigationPanelVisible = False
        Me.C1PrintPreview.PreviewOutlineView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PrintPreview.PreviewOutlineView.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreview.PreviewOutlineView.Name = "OutlineView"
        Me.C1PrintPreview.PreviewOutlineView.Size = New System.Drawing.Size(165, 427)
        Me.C1PrintPreview.PreviewOutlineView.TabIndex = 0
        Me.C1PrintPreview.PreviewPane.ExportOptions.Content = New C1.Win.C1Preview.ExporterOptions() {New C1.Win.C1Preview.ExporterOptions("C1dExportProvider", "", False, False, False), New C1.Win.C1Preview.ExporterOptions("DocxExportProvider", "C1.C1Preview.Export.DocxOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("XlsxExportProvider", "C1.C1Preview.Export.XlsxOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("EmfExportProvider", "C1.C1Preview.Export.EmfOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("TiffExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("PngExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("JpegExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("GifExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True), New C1.Win.C1Preview.ExporterOptions("BmpExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True)}
        Me.C1PrintPreview.PreviewPane.IntegrateExternalTools = True
        Me.C1PrintPreview.PreviewPane.TabIndex = 0
        Me.C1PrintPreview.PreviewPane.ZoomMode = C1.Win.C1Preview.ZoomModeEnum.Custom
        Me.C1PrintPreview.PreviewTextSearchPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.C1PrintPreview.PreviewTextSearchPanel.Location = New System.Drawing.Point(530, 0)
        Me.C1PrintPreview.PreviewTextSearchPanel.MinimumSize = New System.Drawing.Size(200, 240)
        Me.C1PrintPreview.PreviewTextSearchPanel.Name = "PreviewTextSearchPanel"
        Me.C1PrintPreview.PreviewTextSearchPanel.Size = New System.Drawing.Size(200, 453)
        Me.C1PrintPreview.PreviewTextSearchPanel.TabIndex = 0
        Me.C1PrintPreview.PreviewTextSearchPanel.Visible = False
        Me.C1PrintPreview.PreviewThumbnailView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1PrintPreview.PreviewThumbnailView.HideSelection = False
        Me.C1PrintPreview.PreviewThumbnailView.Location = New System.Drawing.Point(0, 0)
        Me.C1PrintPreview.PreviewThumbnailView.Name = "ThumbnailView"
        Me.C1PrintPreview.PreviewThumbnailView.OwnerDraw = True
        Me.C1PrintPreview.PreviewThumbnailView.Size = New System.Drawing.Size(165, 427)
        Me.C1PrintPreview.PreviewThumbnailView.TabIndex = 0
        Me.C1PrintPreview.PreviewThumbnailView.ThumbnailSize = New System.Drawing.Size(96, 96)
        Me.C1PrintPreview.PreviewThumbnailView.UseImageAsThumbnail = False
        Me.C1PrintPreview.Size = New System.Drawing.Size(741, 548)
        Me.C1PrintPreview.TabIndex = 1
        Me.C1PrintPreview.Text = "C1PrintPreviewControl1"
        Me.C1PrintPreview.ToolBars.File.Open.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.File.Open.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.File.Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.File.Open.Name = "btnFileOpen"
        Me.C1PrintPreview.ToolBars.File.Open.Size = New System.Drawing.Size(32, 22)
        Me.C1PrintPreview.ToolBars.File.Open.Tag = "C1PreviewActionEnum.FileOpen"
        Me.C1PrintPreview.ToolBars.File.Open.ToolTipText = "Open File"
        Me.C1PrintPreview.ToolBars.File.Open.Visible = False
        Me.C1PrintPreview.ToolBars.File.Reflow.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.File.Reflow.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.File.Reflow.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.File.Reflow.Name = "btnReflow"
        Me.C1PrintPreview.ToolBars.File.Reflow.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreview.ToolBars.File.Reflow.Tag = "C1PreviewActionEnum.Reflow"
        Me.C1PrintPreview.ToolBars.File.Reflow.ToolTipText = "Reflow"
        Me.C1PrintPreview.ToolBars.File.Reflow.Visible = False
        Me.C1PrintPreview.ToolBars.File.Save.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.File.Save.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.File.Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.File.Save.Name = "btnFileSave"
        Me.C1PrintPreview.ToolBars.File.Save.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreview.ToolBars.File.Save.Tag = "C1PreviewActionEnum.FileSave"
        Me.C1PrintPreview.ToolBars.File.Save.ToolTipText = "Save File"
        Me.C1PrintPreview.ToolBars.File.Save.Visible = False
        Me.C1PrintPreview.ToolBars.File.ToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.C1PrintPreview.ToolBars.File.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.C1PrintPreview.ToolBars.File.Save, Me.C1PrintPreview.ToolBars.File.Open, Me.C1PrintPreview.ToolBars.File.PageSetup, Me.C1PrintPreview.ToolBars.File.Print, Me.C1PrintPreview.ToolBars.File.Reflow, Me.mnuSave, Me.mnuSaveAll})
        Me.C1PrintPreview.ToolBars.File.ToolStrip.Location = New System.Drawing.Point(3, 0)
        Me.C1PrintPreview.ToolBars.File.ToolStrip.Name = "fileStrip"
        Me.C1PrintPreview.ToolBars.File.ToolStrip.Size = New System.Drawing.Size(110, 25)
        Me.C1PrintPreview.ToolBars.File.ToolStrip.TabIndex = 0
        Me.C1PrintPreview.ToolBars.Navigation.HistoryNext.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.Navigation.HistoryNext.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.Navigation.HistoryNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.Navigation.HistoryNext.Name = "btnHistoryNext"
        Me.C1PrintPreview.ToolBars.Navigation.HistoryNext.Size = New System.Drawing.Size(32, 22)
        Me.C1PrintPreview.ToolBars.Navigation.HistoryNext.Tag = "C1PreviewActionEnum.HistoryNext"
        Me.C1PrintPreview.ToolBars.Navigation.HistoryNext.ToolTipText = "Next View"
        Me.C1PrintPreview.ToolBars.Navigation.HistoryNext.Visible = False
        Me.C1PrintPreview.ToolBars.Navigation.HistoryPrev.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.Navigation.HistoryPrev.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.Navigation.HistoryPrev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.Navigation.HistoryPrev.Name = "btnHistoryPrev"
        Me.C1PrintPreview.ToolBars.Navigation.HistoryPrev.Size = New System.Drawing.Size(32, 22)
        Me.C1PrintPreview.ToolBars.Navigation.HistoryPrev.Tag = "C1PreviewActionEnum.HistoryPrev"
        Me.C1PrintPreview.ToolBars.Navigation.HistoryPrev.ToolTipText = "Previous View"
        Me.C1PrintPreview.ToolBars.Navigation.HistoryPrev.Visible = False
        Me.C1PrintPreview.ToolBars.Navigation.ToolTipPageNo = Nothing
        Me.C1PrintPreview.ToolBars.Text.Find.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.Text.Find.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.Text.Find.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.Text.Find.Name = "btnFind"
        Me.C1PrintPreview.ToolBars.Text.Find.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreview.ToolBars.Text.Find.Tag = "C1PreviewActionEnum.Find"
        Me.C1PrintPreview.ToolBars.Text.Find.ToolTipText = "Find Text"
        Me.C1PrintPreview.ToolBars.Text.Find.Visible = False
        Me.C1PrintPreview.ToolBars.Text.Hand.Checked = True
        Me.C1PrintPreview.ToolBars.Text.Hand.CheckState = System.Windows.Forms.CheckState.Checked
        Me.C1PrintPreview.ToolBars.Text.Hand.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.Text.Hand.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.Text.Hand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.Text.Hand.Name = "btnHandTool"
        Me.C1PrintPreview.ToolBars.Text.Hand.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreview.ToolBars.Text.Hand.Tag = "C1PreviewActionEnum.HandTool"
        Me.C1PrintPreview.ToolBars.Text.Hand.ToolTipText = "Hand Tool"
        Me.C1PrintPreview.ToolBars.Text.Hand.Visible = False
        Me.C1PrintPreview.ToolBars.Text.SelectText.Image = CType(resources.GetObject("C1PrintPreview.ToolBars.Text.SelectText.Image"), System.Drawing.Image)
        Me.C1PrintPreview.ToolBars.Text.SelectText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.C1PrintPreview.ToolBars.Text.SelectText.Name = "btnSelectTextTool"
        Me.C1PrintPreview.ToolBars.Text.SelectText.Size = New System.Drawing.Size(23, 22)
        Me.C1PrintPreview.ToolBars.Text.SelectText.Tag = "C1PreviewActionEnum.SelectTextTool"
        Me.C1PrintPreview.ToolBars.Text.SelectText.ToolTipText = "Text Select Tool"
        Me.C1PrintPreview.ToolBars.Text.SelectText.Visible = False
        '
        'mnuSave
        '
        Me.mnuSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuSave.Image = CType(resources.GetObject("mnuSave.Image"), System.Drawing.Image)
        Me.mnuSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuSave.Name = "mnuSave"
        Me.mnuSave.Size = New System.Drawing.Size(23, 22)
        Me.mnuSave.Text = "Save As"
        Me.mnuSave.Visible = False
        '
        'mnuSaveAll
        '
        Me.mnuSaveAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.mnuSaveAll.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPDF, Me.mnuExcel, Me.mnuRTF})
        Me.mnuSaveAll.Image = CType(resources.GetObject("mnuSaveAll.Image"), System.Drawing.Image)
        Me.mnuSaveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.mnuSaveAll.Name = "mnuSaveAll"
        Me.mnuSaveAll.Size = New System.Drawing.Size(29, 22)
        Me.mnuSaveAll.Text = "Save As"
        '
        'mnuPDF
        '
        Me.mnuPDF.Name = "mnuPDF"
        Me.mnuPDF.Size = New System.Drawing.Size(152, 22)
        Me.mnuPDF.Text = "PDF"
        '
        'mnuExcel
        '
        Me.mnuExcel.Name = "mnuExcel"
        Me.mnuExcel.Size = New System.Drawing.Size(152, 22)
        Me.mnuExcel.Text = "EXCEL"
        '
        'mnuRTF
        '
        Me.mnuRTF.Name = "mnuRTF"
        Me.mnuRTF.Size = New System.Drawing.Size(152, 22)
        Me.mnuRTF.Text = "RTF"
        '
        'frmReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(741, 548)
        Me.Controls.Add(Me.C1PrintPreview)
        Me.Name = "frmReport"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmReport"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.C1PrintPreview.PreviewPane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1PrintPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1PrintPreview.ResumeLayout(False)
        Me.C1PrintPreview.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents C1PrintPreview As C1.Win.C1Preview.C1PrintPreviewControl
    Friend WithEvents mnuSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnuSaveAll As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents mnuPDF As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuExcel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRTF As System.Windows.Forms.ToolStripMenuItem
End Class
