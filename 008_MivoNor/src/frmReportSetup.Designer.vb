Partial Class frmReportSetup
    Inherits System.Windows.Forms.Form

    Friend WithEvents tabReportSetting As System.Windows.Forms.TabControl
    Friend WithEvents tabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents txtNoOfSections As System.Windows.Forms.TextBox
    Friend WithEvents lblNoOfSections As System.Windows.Forms.Label
    Friend WithEvents tabDetail As System.Windows.Forms.TabPage
    Friend WithEvents grpOrientation As System.Windows.Forms.GroupBox
    Friend WithEvents optLandScape As System.Windows.Forms.RadioButton
    Friend WithEvents optPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents grpMargins As System.Windows.Forms.GroupBox
    Friend WithEvents lblLeft As System.Windows.Forms.Label
    Friend WithEvents lblRight As System.Windows.Forms.Label
    Friend WithEvents lblTop As System.Windows.Forms.Label
    Friend WithEvents lblBottom As System.Windows.Forms.Label
    Friend WithEvents txtBottom As System.Windows.Forms.TextBox
    Friend WithEvents txtTop As System.Windows.Forms.TextBox
    Friend WithEvents txtRight As System.Windows.Forms.TextBox
    Friend WithEvents txtLeft As System.Windows.Forms.TextBox
    Friend WithEvents grpPageInfo As System.Windows.Forms.GroupBox
    Friend WithEvents cboTitlePages As System.Windows.Forms.ComboBox
    Friend WithEvents lblPageNoLocation As System.Windows.Forms.Label
    Friend WithEvents lblDatelocation As System.Windows.Forms.Label
    Friend WithEvents cboDateLoc As System.Windows.Forms.ComboBox
    Friend WithEvents grpGraphics As System.Windows.Forms.GroupBox
    Friend WithEvents lblGraAlign As System.Windows.Forms.Label
    Friend WithEvents lblGraAlign2 As System.Windows.Forms.Label
    Friend WithEvents cboGraAlign2 As System.Windows.Forms.ComboBox
    Friend WithEvents cboGraAlign As System.Windows.Forms.ComboBox
    Friend WithEvents lblGraFile As System.Windows.Forms.Label
    Friend WithEvents lblGraFile2 As System.Windows.Forms.Label
    Friend WithEvents btnGraFile2 As System.Windows.Forms.Button
    Friend WithEvents btnGraFile As System.Windows.Forms.Button
    Friend WithEvents grpGraphicsSize As System.Windows.Forms.GroupBox
    Friend WithEvents txtGraMaxHeight As System.Windows.Forms.TextBox
    Friend WithEvents txtGraMaxWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblGraMaxWidthp As System.Windows.Forms.Label
    Friend WithEvents lblGraMaxHeightp As System.Windows.Forms.Label
    Friend WithEvents grpReportHeader As System.Windows.Forms.GroupBox
    Friend WithEvents btnTitleFont As System.Windows.Forms.Button
    Friend WithEvents lblTitleFont As System.Windows.Forms.Label
    Friend WithEvents lblTitleFontSize As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblTitleAlign As System.Windows.Forms.Label
    Friend WithEvents lblTitleColor As System.Windows.Forms.Label
    Friend WithEvents cboTitleAlign As System.Windows.Forms.ComboBox
    Friend WithEvents chkTitleItalic As System.Windows.Forms.CheckBox
    Friend WithEvents chkTitleBold As System.Windows.Forms.CheckBox
    Friend WithEvents btnTitleColor As System.Windows.Forms.Button
    Friend WithEvents grpReportFooter As System.Windows.Forms.GroupBox
    Friend WithEvents btnCommentsColor As System.Windows.Forms.Button
    Friend WithEvents chkCommentsItalic As System.Windows.Forms.CheckBox
    Friend WithEvents chkCommentsBold As System.Windows.Forms.CheckBox
    Friend WithEvents lblCommentsAlignp As System.Windows.Forms.Label
    Friend WithEvents lblCommentsColorp As System.Windows.Forms.Label
    Friend WithEvents cboCommentsAlign As System.Windows.Forms.ComboBox
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents btnCommentsFont As System.Windows.Forms.Button
    Friend WithEvents lblCommentsFontp As System.Windows.Forms.Label
    Friend WithEvents lblCommentsFontSizep As System.Windows.Forms.Label
    Friend WithEvents grpPageFooter As System.Windows.Forms.GroupBox
    Friend WithEvents btnFootColor As System.Windows.Forms.Button
    Friend WithEvents chkFootItalic As System.Windows.Forms.CheckBox
    Friend WithEvents chkFootBold As System.Windows.Forms.CheckBox
    Friend WithEvents lblFootAlign As System.Windows.Forms.Label
    Friend WithEvents lblFootColor As System.Windows.Forms.Label
    Friend WithEvents cboFooterAlign As System.Windows.Forms.ComboBox
    Friend WithEvents txtFooter As System.Windows.Forms.TextBox
    Friend WithEvents btnFootFont As System.Windows.Forms.Button
    Friend WithEvents lblFootFont As System.Windows.Forms.Label
    Friend WithEvents lblFootFontSize As System.Windows.Forms.Label
    Friend WithEvents grpPageHeader As System.Windows.Forms.GroupBox
    Friend WithEvents btnHeadColor As System.Windows.Forms.Button
    Friend WithEvents chkHeadItalic As System.Windows.Forms.CheckBox
    Friend WithEvents chkHeadBold As System.Windows.Forms.CheckBox
    Friend WithEvents lblHeadAlign As System.Windows.Forms.Label
    Friend WithEvents lblHeadColor As System.Windows.Forms.Label
    Friend WithEvents cboHeaderAlign As System.Windows.Forms.ComboBox
    Friend WithEvents txtHeader As System.Windows.Forms.TextBox
    Friend WithEvents btnHeadFont As System.Windows.Forms.Button
    Friend WithEvents lblHeadFont As System.Windows.Forms.Label
    Friend WithEvents lblHeadFontSize As System.Windows.Forms.Label

    ''' <summary>
    ''' The layout of the form: every control is created, named and placed here. The names matter,
    ''' because the colour and font handlers match the buttons by Name; the captions come from
    ''' SetCaption.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim iTop As Integer
        Me.SuspendLayout()
        Me.ClientSize = New System.Drawing.Size(920, 660)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.KeyPreview = True
        Me.Name = "frmReportSetup"
        'Look up
        Me.grpLookUp = AddLayoutControl(Me, New GroupBox, "grpLookUp", 8, 4, 900, 78)
        Me.lblRpt = AddLayoutControl(grpLookUp, New Label, "lblRpt", 10, 21, 80)
        Me.txtRpt = AddLayoutControl(grpLookUp, New TextBox, "txtRpt", 95, 18, 180)
        Me.lblReportType = AddLayoutControl(grpLookUp, New Label, "lblReportType", 290, 21, 80)
        Me.txtReportType = AddLayoutControl(grpLookUp, New TextBox, "txtReportType", 375, 18, 150)
        Me.btnRptLookup = AddLayoutControl(grpLookUp, New Button With {.Text = "..."}, "btnRptLookup", 535, 16, 30, 24)
        Me.chkSetDefault = AddLayoutControl(grpLookUp, New CheckBox, "chkSetDefault", 580, 18, 200)
        Me.lblReportDescription = AddLayoutControl(grpLookUp, New Label, "lblReportDescription", 10, 49, 80)
        Me.txtRptDescription = AddLayoutControl(grpLookUp, New TextBox, "txtRptDescription", 95, 46, 470)
        Me.tabReportSetting = AddLayoutControl(Me, New TabControl, "tabReportSetting", 8, 86, 904, 526)
        Me.tabGeneral = AddLayoutControl(tabReportSetting, New TabPage With {.Text = "General"}, "tabGeneral", 0, 0, 896, 500)
        Me.tabDetail = AddLayoutControl(tabReportSetting, New TabPage With {.Text = "Detail"}, "tabDetail", 0, 0, 896, 500)
        'General tab: page
        Me.grpOrientation = AddLayoutControl(tabGeneral, New GroupBox, "grpOrientation", 8, 6, 200, 70)
        Me.optPortrait = AddLayoutControl(grpOrientation, New RadioButton, "optPortrait", 10, 20, 180)
        Me.optLandScape = AddLayoutControl(grpOrientation, New RadioButton, "optLandScape", 10, 44, 180)
        Me.grpPaperSize = AddLayoutControl(tabGeneral, New GroupBox, "grpPaperSize", 8, 80, 200, 52)
        Me.Label1 = AddLayoutControl(grpPaperSize, New Label, "Label1", 10, 23, 60)
        Me.cboPaperSize = AddLayoutControl(grpPaperSize, New ComboBox, "cboPaperSize", 75, 20, 115)
        Me.grpMargins = AddLayoutControl(tabGeneral, New GroupBox, "grpMargins", 8, 136, 200, 122)
        Me.lblLeft = AddLayoutControl(grpMargins, New Label, "lblLeft", 10, 23, 100)
        Me.txtLeft = AddLayoutControl(grpMargins, New TextBox, "txtLeft", 120, 20, 60)
        Me.lblRight = AddLayoutControl(grpMargins, New Label, "lblRight", 10, 47, 100)
        Me.txtRight = AddLayoutControl(grpMargins, New TextBox, "txtRight", 120, 44, 60)
        Me.lblTop = AddLayoutControl(grpMargins, New Label, "lblTop", 10, 71, 100)
        Me.txtTop = AddLayoutControl(grpMargins, New TextBox, "txtTop", 120, 68, 60)
        Me.lblBottom = AddLayoutControl(grpMargins, New Label, "lblBottom", 10, 95, 100)
        Me.txtBottom = AddLayoutControl(grpMargins, New TextBox, "txtBottom", 120, 92, 60)
        Me.grpPageInfo = AddLayoutControl(tabGeneral, New GroupBox, "grpPageInfo", 8, 262, 200, 76)
        Me.lblPageNoLocation = AddLayoutControl(grpPageInfo, New Label, "lblPageNoLocation", 10, 23, 90)
        Me.cboTitlePages = AddLayoutControl(grpPageInfo, New ComboBox, "cboTitlePages", 105, 20, 85)
        Me.lblDatelocation = AddLayoutControl(grpPageInfo, New Label, "lblDatelocation", 10, 49, 90)
        Me.cboDateLoc = AddLayoutControl(grpPageInfo, New ComboBox, "cboDateLoc", 105, 46, 85)
        Me.lblNoOfSections = AddLayoutControl(tabGeneral, New Label, "lblNoOfSections", 16, 350, 100)
        Me.txtNoOfSections = AddLayoutControl(tabGeneral, New TextBox, "txtNoOfSections", 128, 347, 60)
        'General tab: logos
        Me.grpGraphics = AddLayoutControl(tabGeneral, New GroupBox, "grpGraphics", 216, 6, 330, 130)
        Me.lblGraFile = AddLayoutControl(grpGraphics, New Label, "lblGraFile", 10, 22, 70)
        Me.btnGraFile = AddLayoutControl(grpGraphics, New Button With {.Text = "..."}, "btnGraFile", 85, 18, 30, 24)
        Me.lblGraFileDisp = AddLayoutControl(grpGraphics, New Label, "lblGraFileDisp", 120, 22, 200)
        Me.lblGraAlign = AddLayoutControl(grpGraphics, New Label, "lblGraAlign", 10, 48, 70)
        Me.cboGraAlign = AddLayoutControl(grpGraphics, New ComboBox, "cboGraAlign", 85, 45, 100)
        Me.lblGraFile2 = AddLayoutControl(grpGraphics, New Label, "lblGraFile2", 10, 76, 70)
        Me.btnGraFile2 = AddLayoutControl(grpGraphics, New Button With {.Text = "..."}, "btnGraFile2", 85, 72, 30, 24)
        Me.lblGraFileDisp2 = AddLayoutControl(grpGraphics, New Label, "lblGraFileDisp2", 120, 76, 200)
        Me.lblGraAlign2 = AddLayoutControl(grpGraphics, New Label, "lblGraAlign2", 10, 102, 70)
        Me.cboGraAlign2 = AddLayoutControl(grpGraphics, New ComboBox, "cboGraAlign2", 85, 99, 100)
        Me.grpGraphicsSize = AddLayoutControl(tabGeneral, New GroupBox, "grpGraphicsSize", 554, 6, 220, 76)
        Me.lblGraMaxHeightp = AddLayoutControl(grpGraphicsSize, New Label, "lblGraMaxHeightp", 10, 23, 120)
        Me.txtGraMaxHeight = AddLayoutControl(grpGraphicsSize, New TextBox, "txtGraMaxHeight", 140, 20, 60)
        Me.lblGraMaxWidthp = AddLayoutControl(grpGraphicsSize, New Label, "lblGraMaxWidthp", 10, 49, 120)
        Me.txtGraMaxWidth = AddLayoutControl(grpGraphicsSize, New TextBox, "txtGraMaxWidth", 140, 46, 60)
        'General tab: title, page header, page footer and comments, one group each
        iTop = 140
        Me.grpReportHeader = AddLayoutControl(tabGeneral, New GroupBox, "grpReportHeader", 216, iTop, 670, 86)
        Me.txtTitle = AddLayoutControl(grpReportHeader, New TextBox, "txtTitle", 10, 18, 645)
        Me.btnTitleFont = AddLayoutControl(grpReportHeader, New Button With {.Text = "..."}, "btnTitleFont", 10, 46, 30, 24)
        Me.lblTitleFont = AddLayoutControl(grpReportHeader, New Label, "lblTitleFont", 45, 50, 40)
        Me.lblTitleFontDisp = AddLayoutControl(grpReportHeader, New Label, "lblTitleFontDisp", 85, 50, 120)
        Me.lblTitleFontSize = AddLayoutControl(grpReportHeader, New Label, "lblTitleFontSize", 210, 50, 40)
        Me.lblTitleFontSizeDisp = AddLayoutControl(grpReportHeader, New Label, "lblTitleFontSizeDisp", 250, 50, 30)
        Me.chkTitleBold = AddLayoutControl(grpReportHeader, New CheckBox, "chkTitleBold", 285, 48, 60)
        Me.chkTitleItalic = AddLayoutControl(grpReportHeader, New CheckBox, "chkTitleItalic", 345, 48, 60)
        Me.lblTitleAlign = AddLayoutControl(grpReportHeader, New Label, "lblTitleAlign", 410, 50, 40)
        Me.cboTitleAlign = AddLayoutControl(grpReportHeader, New ComboBox, "cboTitleAlign", 450, 47, 90)
        Me.lblTitleColor = AddLayoutControl(grpReportHeader, New Label, "lblTitleColor", 545, 50, 40)
        Me.btnTitleColor = AddLayoutControl(grpReportHeader, New Button With {.Text = "..."}, "btnTitleColor", 585, 46, 30, 24)
        Me.lblTitleColorDisp = AddLayoutControl(grpReportHeader, New Label With {.BorderStyle = BorderStyle.FixedSingle}, "lblTitleColorDisp", 620, 48, 30, 20)
        iTop += 90
        Me.grpPageHeader = AddLayoutControl(tabGeneral, New GroupBox, "grpPageHeader", 216, iTop, 670, 86)
        Me.txtHeader = AddLayoutControl(grpPageHeader, New TextBox, "txtHeader", 10, 18, 645)
        Me.btnHeadFont = AddLayoutControl(grpPageHeader, New Button With {.Text = "..."}, "btnHeadFont", 10, 46, 30, 24)
        Me.lblHeadFont = AddLayoutControl(grpPageHeader, New Label, "lblHeadFont", 45, 50, 40)
        Me.lblHeadFontDisp = AddLayoutControl(grpPageHeader, New Label, "lblHeadFontDisp", 85, 50, 120)
        Me.lblHeadFontSize = AddLayoutControl(grpPageHeader, New Label, "lblHeadFontSize", 210, 50, 40)
        Me.lblHeadFontSizeDisp = AddLayoutControl(grpPageHeader, New Label, "lblHeadFontSizeDisp", 250, 50, 30)
        Me.chkHeadBold = AddLayoutControl(grpPageHeader, New CheckBox, "chkHeadBold", 285, 48, 60)
        Me.chkHeadItalic = AddLayoutControl(grpPageHeader, New CheckBox, "chkHeadItalic", 345, 48, 60)
        Me.lblHeadAlign = AddLayoutControl(grpPageHeader, New Label, "lblHeadAlign", 410, 50, 40)
        Me.cboHeaderAlign = AddLayoutControl(grpPageHeader, New ComboBox, "cboHeaderAlign", 450, 47, 90)
        Me.lblHeadColor = AddLayoutControl(grpPageHeader, New Label, "lblHeadColor", 545, 50, 40)
        Me.btnHeadColor = AddLayoutControl(grpPageHeader, New Button With {.Text = "..."}, "btnHeadColor", 585, 46, 30, 24)
        Me.lblHeadColorDisp = AddLayoutControl(grpPageHeader, New Label With {.BorderStyle = BorderStyle.FixedSingle}, "lblHeadColorDisp", 620, 48, 30, 20)
        iTop += 90
        Me.grpPageFooter = AddLayoutControl(tabGeneral, New GroupBox, "grpPageFooter", 216, iTop, 670, 86)
        Me.txtFooter = AddLayoutControl(grpPageFooter, New TextBox, "txtFooter", 10, 18, 645)
        Me.btnFootFont = AddLayoutControl(grpPageFooter, New Button With {.Text = "..."}, "btnFootFont", 10, 46, 30, 24)
        Me.lblFootFont = AddLayoutControl(grpPageFooter, New Label, "lblFootFont", 45, 50, 40)
        Me.lblFootFontDisp = AddLayoutControl(grpPageFooter, New Label, "lblFootFontDisp", 85, 50, 120)
        Me.lblFootFontSize = AddLayoutControl(grpPageFooter, New Label, "lblFootFontSize", 210, 50, 40)
        Me.lblFootFontSizeDisp = AddLayoutControl(grpPageFooter, New Label, "lblFootFontSizeDisp", 250, 50, 30)
        Me.chkFootBold = AddLayoutControl(grpPageFooter, New CheckBox, "chkFootBold", 285, 48, 60)
        Me.chkFootItalic = AddLayoutControl(grpPageFooter, New CheckBox, "chkFootItalic", 345, 48, 60)
        Me.lblFootAlign = AddLayoutControl(grpPageFooter, New Label, "lblFootAlign", 410, 50, 40)
        Me.cboFooterAlign = AddLayoutControl(grpPageFooter, New ComboBox, "cboFooterAlign", 450, 47, 90)
        Me.lblFootColor = AddLayoutControl(grpPageFooter, New Label, "lblFootColor", 545, 50, 40)
        Me.btnFootColor = AddLayoutControl(grpPageFooter, New Button With {.Text = "..."}, "btnFootColor", 585, 46, 30, 24)
        Me.lblFootColorDisp = AddLayoutControl(grpPageFooter, New Label With {.BorderStyle = BorderStyle.FixedSingle}, "lblFootColorDisp", 620, 48, 30, 20)
        iTop += 90
        Me.grpReportFooter = AddLayoutControl(tabGeneral, New GroupBox, "grpReportFooter", 216, iTop, 670, 86)
        Me.txtComments = AddLayoutControl(grpReportFooter, New TextBox, "txtComments", 10, 18, 645)
        Me.btnCommentsFont = AddLayoutControl(grpReportFooter, New Button With {.Text = "..."}, "btnCommentsFont", 10, 46, 30, 24)
        Me.lblCommentsFontp = AddLayoutControl(grpReportFooter, New Label, "lblCommentsFontp", 45, 50, 40)
        Me.lblCommentsFont = AddLayoutControl(grpReportFooter, New Label, "lblCommentsFont", 85, 50, 120)
        Me.lblCommentsFontSizep = AddLayoutControl(grpReportFooter, New Label, "lblCommentsFontSizep", 210, 50, 40)
        Me.lblCommentsFontSize = AddLayoutControl(grpReportFooter, New Label, "lblCommentsFontSize", 250, 50, 30)
        Me.chkCommentsBold = AddLayoutControl(grpReportFooter, New CheckBox, "chkCommentsBold", 285, 48, 60)
        Me.chkCommentsItalic = AddLayoutControl(grpReportFooter, New CheckBox, "chkCommentsItalic", 345, 48, 60)
        Me.lblCommentsAlignp = AddLayoutControl(grpReportFooter, New Label, "lblCommentsAlignp", 410, 50, 40)
        Me.cboCommentsAlign = AddLayoutControl(grpReportFooter, New ComboBox, "cboCommentsAlign", 450, 47, 90)
        Me.lblCommentsColorp = AddLayoutControl(grpReportFooter, New Label, "lblCommentsColorp", 545, 50, 40)
        Me.btnCommentsColor = AddLayoutControl(grpReportFooter, New Button With {.Text = "..."}, "btnCommentsColor", 585, 46, 30, 24)
        Me.lblCommentsColor = AddLayoutControl(grpReportFooter, New Label With {.BorderStyle = BorderStyle.FixedSingle}, "lblCommentsColor", 620, 48, 30, 20)
        'Detail tab
        Me.lblSection = AddLayoutControl(tabDetail, New Label, "lblSection", 10, 11, 70)
        Me.cmbSections = AddLayoutControl(tabDetail, New ComboBox, "cmbSections", 85, 8, 200)
        Me.btnSectionDelete = AddLayoutControl(tabDetail, New Button With {.Text = "X"}, "btnSectionDelete", 290, 6, 30, 24)
        Me.grpSection = AddLayoutControl(tabDetail, New GroupBox, "grpSection", 8, 36, 880, 150)
        Me.lblSectionSeqNo = AddLayoutControl(grpSection, New Label, "lblSectionSeqNo", 10, 122, 60)
        Me.txtSequenceNo = AddLayoutControl(grpSection, New TextBox, "txtSequenceNo", 75, 119, 50)
        Me.lblNoCols = AddLayoutControl(grpSection, New Label, "lblNoCols", 10, 23, 100)
        Me.txtNoCols = AddLayoutControl(grpSection, New TextBox, "txtNoCols", 115, 20, 50)
        Me.chkSelectSection = AddLayoutControl(grpSection, New CheckBox, "chkSelectSection", 10, 48, 170)
        Me.chkNewPage = AddLayoutControl(grpSection, New CheckBox, "chkNewPage", 10, 72, 170)
        Me.chkColHeaderWrap = AddLayoutControl(grpSection, New CheckBox, "chkColHeaderWrap", 10, 96, 170)
        Me.lblAvaiblablePosOnReport = AddLayoutControl(grpSection, New Label, "lblAvaiblablePosOnReport", 190, 23, 125)
        Me.chkPosOnReport = AddLayoutControl(grpSection, New CheckedListBox With {.CheckOnClick = True}, "chkPosOnReport", 320, 20, 150, 64)
        Me.lblSectionPosition = AddLayoutControl(grpSection, New Label, "lblSectionPosition", 190, 93, 125)
        Me.cmbPositionOnRpt = AddLayoutControl(grpSection, New ComboBox, "cmbPositionOnRpt", 320, 90, 150)
        Me.lblDefaultFont = AddLayoutControl(grpSection, New Label, "lblDefaultFont", 490, 23, 105)
        Me.btnDetailDefaultFontSelect = AddLayoutControl(grpSection, New Button With {.Text = "..."}, "btnDetailDefaultFontSelect", 600, 18, 30, 24)
        Me.lblSectionDefaultFont = AddLayoutControl(grpSection, New Label, "lblSectionDefaultFont", 635, 23, 150)
        Me.lblSectionTitleFontSizeDisp = AddLayoutControl(grpSection, New Label, "lblSectionTitleFontSizeDisp", 790, 23, 40)
        Me.lblTableBorder = AddLayoutControl(grpSection, New Label, "lblTableBorder", 490, 49, 105)
        Me.cboBorderStyle = AddLayoutControl(grpSection, New ComboBox, "cboBorderStyle", 600, 46, 150)
        Me.lblLineSpacing = AddLayoutControl(grpSection, New Label, "lblLineSpacing", 490, 75, 105)
        Me.cboLineSpacing = AddLayoutControl(grpSection, New ComboBox, "cboLineSpacing", 600, 72, 110)
        Me.txtCustomSpacing = AddLayoutControl(grpSection, New TextBox, "txtCustomSpacing", 715, 72, 40)
        Me.lblInch = AddLayoutControl(grpSection, New Label, "lblInch", 760, 75, 40)
        Me.lblSectionTitleAlign = AddLayoutControl(grpSection, New Label, "lblSectionTitleAlign", 490, 101, 105)
        Me.cboSectionTitleAlign = AddLayoutControl(grpSection, New ComboBox, "cboSectionTitleAlign", 600, 98, 150)
        Me.grpSectionTitle = AddLayoutControl(tabDetail, New GroupBox, "grpSectionTitle", 8, 190, 600, 76)
        Me.txtSectionTitle = AddLayoutControl(grpSectionTitle, New TextBox, "txtSectionTitle", 10, 18, 580)
        Me.lblSectionTitleFontSize = AddLayoutControl(grpSectionTitle, New Label, "lblSectionTitleFontSize", 10, 48, 60)
        Me.chkSectionTitleFontBold = AddLayoutControl(grpSectionTitle, New CheckBox, "chkSectionTitleFontBold", 80, 46, 70)
        Me.chkSectionTitleFontItalic = AddLayoutControl(grpSectionTitle, New CheckBox, "chkSectionTitleFontItalic", 155, 46, 70)
        Me.lblSectionTitleColor = AddLayoutControl(grpSectionTitle, New Label, "lblSectionTitleColor", 240, 48, 50)
        Me.btnSectionTitleColor = AddLayoutControl(grpSectionTitle, New Button With {.Text = "..."}, "btnSectionTitleColor", 295, 44, 30, 24)
        Me.lblSectionTitleColorValue = AddLayoutControl(grpSectionTitle, New Label With {.BorderStyle = BorderStyle.FixedSingle}, "lblSectionTitleColorValue", 330, 46, 30, 20)
        Me.grpSectionType = AddLayoutControl(tabDetail, New GroupBox, "grpSectionType", 616, 190, 272, 76)
        Me.optValueOnNextRow = AddLayoutControl(grpSectionType, New RadioButton, "optValueOnNextRow", 10, 20, 250)
        Me.optValueOnSameRow = AddLayoutControl(grpSectionType, New RadioButton, "optValueOnSameRow", 10, 46, 250)
        Me.grdDetails = AddLayoutControl(tabDetail, New DataGridView, "grdDetails", 8, 272, 880, 220)
        'Buttons
        Me.btnSave = AddLayoutControl(Me, New Button With {.Text = "Save"}, "btnSave", 560, 620, 80, 30)
        Me.btnCopyReport = AddLayoutControl(Me, New Button With {.Text = "Copy"}, "btnCopyReport", 650, 620, 80, 30)
        Me.btnDelete = AddLayoutControl(Me, New Button With {.Text = "Delete"}, "btnDelete", 740, 620, 80, 30)
        Me.btnCancel = AddLayoutControl(Me, New Button With {.Text = "Close"}, "btnCancel", 830, 620, 80, 30)
        Me.ResumeLayout(False)
    End Sub

    Private Function AddLayoutControl(Of T As Control)(ByVal oParent As Control, ByVal oControl As T, ByVal sName As String, ByVal iLeft As Integer, ByVal iTop As Integer, ByVal iWidth As Integer, Optional ByVal iHeight As Integer = 0) As T
        oControl.Name = sName
        oControl.SetBounds(iLeft, iTop, iWidth, If(iHeight = 0, oControl.Height, iHeight))
        oParent.Controls.Add(oControl)
        Return oControl
    End Function

End Class
