Partial Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    Friend WithEvents chklistMill As System.Windows.Forms.CheckedListBox
    Friend WithEvents chklistFeedtype As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnPaste As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripStatusLabel

    Friend WithEvents grdMasterFeeds As System.Windows.Forms.DataGridView
    Friend WithEvents cmbSearchIn As System.Windows.Forms.ComboBox
    Friend WithEvents txtSearchFor As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdateDates As System.Windows.Forms.Button
End Class
