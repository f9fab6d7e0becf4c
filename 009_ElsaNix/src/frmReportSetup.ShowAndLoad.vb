' Loads a report definition into the report setup form and controls how the form closes. Load
' creates new cFont, cSection and cReport objects, fills the combo lists and defaults, then lays
' out the controls for one of three modes: new report, programmer use, or ordinary user.
' ShowReportContent copies the report's properties into the controls and, for an existing report,
' chains FillSectionName and ShowSection, which shows the chosen section through
' ShowSectionDetails. mbHandleEvent is cleared at the start of these fill routines and set again
' by ShowSection or by the new-report load path. FormClosing offers to save when any change flag
' is set and cancels the close if applying or saving fails; FormClosed resets the two mode flags.
Option Strict Off
Option Explicit On

Imports C1.C1Report
Imports VB = Microsoft.VisualBasic
Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports PriroZo.mBRASATECGeneralRoutines
Imports PriroZo.cException
Imports ZenroMex.BRASATECUtilRoutines
Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backs mbNewReport, which Load reads to pick the new-report layout and FormClosed clears, so
    ''' the caller must set it before each showing of the form.
    ''' </summary>
    Friend Property NewReport() As Boolean
        Get
            Return mbNewReport
        End Get
        Set(ByVal Value As Boolean)
            mbNewReport = Value
        End Set
    End Property

    ''' <summary>
    ''' Backs mbForProgramerUse; Load uses it for the programmer layout, and FillSectionName uses it
    ''' together with the report's MasterTemplate flag to offer an editable "New Section" entry.
    ''' </summary>
    Friend Property ForProgrammerUse() As Boolean
        Get
            Return mbForProgramerUse
        End Get
        Set(ByVal Value As Boolean)
            mbForProgramerUse = Value
        End Set
    End Property
    ''' <summary>
    ''' Copies every report-level property of mocReport into the General tab controls; enum values
    ''' are shown as the localized strings held in the ms* fields.
    ''' </summary>
    Private Sub ShowReportContent()
        Try
            'Purpose-This Function shows the Report Properties
            mbHandleEvent = False
            txtRpt.Text = mocReport.ReportName
            txtReportType.Text = mocReport.ReportType
            txtRptDescription.Text = mocReport.ReportDescription
            chkSetDefault.Checked = mocReport.IsDefault
            ' A report with no sections shows an empty box rather than "0".
            If mocReport.Sections.Count > 0 Then
                txtNoOfSections.Text = CStr(mocReport.Sections.Count)
            Else
                txtNoOfSections.Text = ""
            End If
            ' If the orientation is neither value, both option buttons keep their current state.
            If mocReport.PageSettings.Orientation = mEnumerations.EnumPageOrientation.Potrait Then
                optPortrait.Checked = True
            ElseIf mocReport.PageSettings.Orientation = mEnumerations.EnumPageOrientation.Landscape Then
                optLandScape.Checked = True
            End If
            ' The margin, logo width and logo height boxes show zero as blank, e.g. LeftMargin 0
            ' gives "" and LeftMargin 2 gives "2".
            If Not mocReport.PageSettings.LeftMargin = 0 Then
                txtLeft.Text = CStr(mocReport.PageSettings.LeftMargin)
            Else : txtLeft.Text = ""
            End If
            If Not mocReport.PageSettings.RightMargin = 0 Then
                txtRight.Text = CStr(mocReport.PageSettings.RightMargin)
            Else : txtRight.Text = ""
            End If
            If Not mocReport.PageSettings.BottomMargin = 0 Then
                txtBottom.Text = CStr(mocReport.PageSettings.BottomMargin)
            Else : txtBottom.Text = ""
            End If
            If Not mocReport.PageSettings.TopMargin = 0 Then
                txtTop.Text = CStr(mocReport.PageSettings.TopMargin)
            Else : txtTop.Text = ""
            End If
            ' Any value not listed in these Select blocks leaves the combo's text unchanged.
            Select Case mocReport.PageNoLocation
                Case mEnumerations.EnumPageNoLocation.Footer
                    cboTitlePages.Text = msFooter
                Case mEnumerations.EnumPageNoLocation.Header
                    cboTitlePages.Text = msHeader
                Case mEnumerations.EnumPageNoLocation.None
                    cboTitlePages.Text = msNone
            End Select
            Select Case mocReport.DateLocation
                Case mEnumerations.EnumDateLocation.Header
                    cboDateLoc.Text = msHeader
                Case mEnumerations.EnumDateLocation.None
                    cboDateLoc.Text = msNone
            End Select
            ' The numeric PageType is used directly as the list position, so the order of items
            ' added by AddPaperSize must match the enum; an out-of-range value throws, and the
            ' catch skips every assignment below.
            cboPaperSize.SelectedIndex = CInt(mocReport.PageSettings.PageType)
            lblGraFileDisp.Text = mocReport.LogoFile1.FilePath
            lblGraFileDisp2.Text = mocReport.LogoFile2.FilePath
            ' The logo, title, header, footer and comments blocks all map Left, Center and Right
            ' alignment to the matching localized combo text; any other alignment leaves the combo
            ' as it was.
            If mocReport.LogoFile1.Alignment = mCommonGlobals.Alignments.LeftAlign Then
                cboGraAlign.Text = msLeft
            ElseIf mocReport.LogoFile1.Alignment = mCommonGlobals.Alignments.CenterAlign Then
                cboGraAlign.Text = msCenter
            ElseIf mocReport.LogoFile1.Alignment = mCommonGlobals.Alignments.RightAlign Then
                cboGraAlign.Text = msRight
            End If
            If mocReport.LogoFile2.Alignment = mCommonGlobals.Alignments.LeftAlign Then
                cboGraAlign2.Text = msLeft
            ElseIf mocReport.LogoFile2.Alignment = mCommonGlobals.Alignments.CenterAlign Then
                cboGraAlign2.Text = msCenter
            ElseIf mocReport.LogoFile2.Alignment = mCommonGlobals.Alignments.RightAlign Then
                cboGraAlign2.Text = msRight
            End If
            If Not mocReport.LogoWidth = 0 Then
                txtGraMaxWidth.Text = CStr(mocReport.LogoWidth)
            Else : txtGraMaxWidth.Text = ""
            End If
            If Not mocReport.LogoHeight = 0 Then
                txtGraMaxHeight.Text = CStr(mocReport.LogoHeight)
            Else : txtGraMaxHeight.Text = ""
            End If
            txtTitle.Text = mocReport.ReportHeader.Text
            lblTitleFontDisp.Text = mocReport.ReportHeader.Font.Name
            lblTitleFontSizeDisp.Text = CStr(mocReport.ReportHeader.Font.Size)
            chkTitleBold.Checked = mocReport.ReportHeader.Font.Bold
            chkTitleItalic.Checked = mocReport.ReportHeader.Font.Italic
            If mocReport.ReportHeader.Align = mCommonGlobals.Alignments.LeftAlign Then
                cboTitleAlign.Text = msLeft
            ElseIf mocReport.ReportHeader.Align = mCommonGlobals.Alignments.CenterAlign Then
                cboTitleAlign.Text = msCenter
            ElseIf mocReport.ReportHeader.Align = mCommonGlobals.Alignments.RightAlign Then
                cboTitleAlign.Text = msRight
            End If
            ' Colors are shown as the back color of a display label, not as text.
            lblTitleColorDisp.BackColor = mocReport.ReportHeader.Color
            txtHeader.Text = mocReport.PageHeader.Text
            lblHeadFontDisp.Text = mocReport.PageHeader.Font.Name
            lblHeadFontSizeDisp.Text = CStr(mocReport.PageHeader.Font.Size)
            chkHeadBold.Checked = mocReport.PageHeader.Font.Bold
            chkHeadItalic.Checked = mocReport.PageHeader.Font.Italic
            If mocReport.PageHeader.Align = mCommonGlobals.Alignments.LeftAlign Then
                cboHeaderAlign.Text = msLeft
            ElseIf mocReport.PageHeader.Align = mCommonGlobals.Alignments.CenterAlign Then
                cboHeaderAlign.Text = msCenter
            ElseIf mocReport.PageHeader.Align = mCommonGlobals.Alignments.RightAlign Then
                cboHeaderAlign.Text = msRight
            End If
            lblHeadColorDisp.BackColor = mocReport.PageHeader.Color
            txtFooter.Text = mocReport.PageFooter.Text
            lblFootFontDisp.Text = mocReport.PageFooter.Font.Name
            lblFootFontSizeDisp.Text = CStr(mocReport.PageFooter.Font.Size)
            chkFootBold.Checked = mocReport.PageFooter.Font.Bold
            chkFootItalic.Checked = mocReport.PageFooter.Font.Italic
            If mocReport.PageFooter.Align = mCommonGlobals.Alignments.LeftAlign Then
                cboFooterAlign.Text = msLeft
            ElseIf mocReport.PageFooter.Align = mCommonGlobals.Alignments.CenterAlign Then
                cboFooterAlign.Text = msCenter
            ElseIf mocReport.PageFooter.Align = mCommonGlobals.Alignments.RightAlign Then
                cboFooterAlign.Text = msRight
            End If
            lblFootColorDisp.BackColor = mocReport.PageFooter.Color
            txtComments.Text = mocReport.ReportFooter.Text
            lblCommentsFont.Text = mocReport.ReportFooter.Font.Name
            lblCommentsFontSize.Text = CStr(mocReport.ReportFooter.Font.Size)
            chkCommentsBold.Checked = mocReport.ReportFooter.Font.Bold
            chkCommentsItalic.Checked = mocReport.ReportFooter.Font.Italic
            If mocReport.ReportFooter.Align = mCommonGlobals.Alignments.LeftAlign Then
                cboCommentsAlign.Text = msLeft
            ElseIf mocReport.ReportFooter.Align = mCommonGlobals.Alignments.CenterAlign Then
                cboCommentsAlign.Text = msCenter
            ElseIf mocReport.ReportFooter.Align = mCommonGlobals.Alignments.RightAlign Then
                cboCommentsAlign.Text = msRight
            End If
            lblCommentsColor.BackColor = mocReport.ReportFooter.Color
            ' For a new report the section list and details are not touched here, so mbHandleEvent
            ' stays False until the caller sets it.
            If Not mbNewReport Then
                FillSectionName()
                ShowSection()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the section combo from mocReport.Sections and chooses whether the user may type a
    ''' new section name.
    ''' </summary>
    Private Sub FillSectionName()
        Try
            mbHandleEvent = False
            cmbSections.Items.Clear()
            ' VB And does not short-circuit, so MasterTemplate is read even when mbForProgramerUse
            ' is False. Programmer use on a master template, or a new report, gets the "New
            ' Section" entry and an editable DropDown; all other cases get a pick-only
            ' DropDownList.
            If (mbForProgramerUse And mocReport.MasterTemplate) Or mbNewReport Then
                cmbSections.Items.Add("New Section")
                cmbSections.DropDownStyle = ComboBoxStyle.DropDown
            Else
                cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
            End If
            Dim i As Int32
            For i = 0 To mocReport.Sections.Count - 1
                ' Sections marked DEL_RCD are left out, so combo positions do not line up with
                ' Sections indices; ShowSection therefore matches by name.
                If Not mocReport.Sections(i).Status = mCommonGlobals.ModifyStatus.DEL_RCD Then
                    cmbSections.Items.Add(mocReport.Sections(i).Name)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the details of the section whose name is in the combo, and defaults to the first
    ''' section when the combo is empty.
    ''' </summary>
    Private Sub ShowSection()
        Try
            mbHandleEvent = False
            If mocReport.Sections.Count <> 0 Then
                ' This only fills a blank combo; a name the user has already chosen is kept.
                If cmbSections.Text = "" Then
                    cmbSections.Text = mocReport.Sections(0).Name
                End If
            End If
            Dim i As Int32
            ' The search is by name, and ShowSectionDetails receives the index into Sections, not
            ' into the combo; if two sections share a name, each match is shown in turn.
            For i = 0 To mocReport.Sections.Count - 1
                If cmbSections.Text = mocReport.Sections(i).Name Then
                    ' The details are shown only when the combo text has also selected a list
                    ' entry, so a typed name that is not in the list shows nothing.
                    If Not cmbSections.SelectedIndex = -1 Then
                        ShowSectionDetails(i)
                    End If
                End If
            Next
            ' Event handling is turned back on only after the section has been shown, so handlers
            ' do not treat the programmatic fill as user edits.
            mbHandleEvent = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Despite its name, this returns a font-style enum built from two flags, e.g. bold True and
    ''' italic False gives Bold, and both False gives Regular.
    ''' </summary>
    Private Function GetStyleString(ByVal bBold As Boolean, ByVal bItalic As Boolean) As mEnumerations.EnumFontStyle
        Try
            If bBold = True And bItalic = True Then
                GetStyleString = mEnumerations.EnumFontStyle.BoldItalic
            ElseIf bBold = True And bItalic = False Then
                GetStyleString = mEnumerations.EnumFontStyle.Bold
            ElseIf bBold = False And bItalic = True Then
                GetStyleString = mEnumerations.EnumFontStyle.Italic
            Else
                GetStyleString = mEnumerations.EnumFontStyle.Regular
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function
    ''' <summary>
    ''' Drops the form's references to the report, font, exception handler and culture objects once
    ''' the form is really closing.
    ''' </summary>
    Private Sub On_FormClosingSettings()
        Try
            mocReport = Nothing
            mocFont = Nothing
            moException = Nothing
            cultureInfo = Nothing
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Asks whether to save pending changes and cancels the close whenever applying, validating or
    ''' saving fails, so the user keeps their edits.
    ''' </summary>
    Private Sub frmReportSetup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' A disabled Save button means nothing can be saved, so the change flags are cleared
            ' and no prompt is shown.
            If Not btnSave.Enabled Then
                SetChangesToFalse()
            End If
            If mbDetailChangeMade Or mbGeneralChangeMade Or mbFormControlChangeMade Then
                ' The prompt is localized string 97 followed by the report name and a question
                ' mark.
                If VB.MsgBox(GetLangString(97) & " " & txtRpt.Text & VB.Space(1) & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' General settings are applied before section settings; each sets its own
                    ' success flag, and a False flag stops the close before anything is written.
                    SetGeneralDataProperties()
                    If mbSetGeneralSettings = False Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    SetSectionDataProperties()
                    If mbSetSectionSettings = False Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    ' A new report is validated and inserted with AddReport; an existing one is
                    ' updated with SaveReport.
                    If mbNewReport Then
                        If ValidateReportData() = True Then
                            ' After a failed insert the change flags are cleared, so the next
                            ' close attempt closes without asking again.
                            If mocReport.AddReport() = False Then
                                MessageBox.Show(mocReport.ErrorMessage, Me.Text)
                                e.Cancel = True
                                mbDetailChangeMade = False
                                mbGeneralChangeMade = False
                                mbFormControlChangeMade = False
                                Exit Sub
                            End If
                        Else
                            e.Cancel = True
                            Exit Sub
                        End If
                    Else
                        ' Only a successful save of an existing report resets the buttons and
                        ' change flags and releases the objects; a failed save shows the error and
                        ' keeps the form open.
                        If mocReport.SaveReport() = True Then
                            ButtonStatus(True, False, True, True)
                            SetChangesToFalse()
                            On_FormClosingSettings()
                        Else
                            VB.MsgBox(mocReport.ErrorMessage)
                            e.Cancel = True
                        End If
                    End If
                Else
                    ' Answering No discards the changes and lets the form close.
                    SetChangesToFalse()
                    On_FormClosingSettings()
                End If
            Else
                On_FormClosingSettings()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Resetting both flags means that if this instance is shown again, it opens in ordinary
    ''' existing-report mode unless the caller sets them again.
    ''' </summary>
    Private Sub frmReportSetup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            mbNewReport = False
            mbForProgramerUse = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates the working objects, fills the lists, then applies the layout for the mode chosen by
    ''' mbNewReport and mbForProgramerUse, checked in that order.
    ''' </summary>
    Private Sub frmReportSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Language strings must be loaded before the title and captions, which read
            ' GetLangString.
            Me.SetGetLangString()
            Me.Text = GetLangString(51)
            Me.MaximizeBox = False
            mocFont = New cFont
            mocSection = New cSection
            ' A fresh cReport takes its report type from the global gsReportType.
            mocReport = New cReport
            mocReport.ReportType = gsReportType
            lblSectionSeqNo.Visible = False
            txtSequenceNo.Visible = False
            SetGrid()
            SetHandlers_ForGridColumnGrouping()
            SetToolTip()
            SetCaption()
            SetAlignList_ForComboBoxes()
            ' The combos are filled before ShowReportContent runs, because it sets their Text and,
            ' for paper size, their SelectedIndex.
            AddPaperSize()
            AddDateLocation(cboDateLoc)
            AddPageNoLocation(cboTitlePages)
            AddLineSpacing(cboLineSpacing)
            AddTableBorderStyle(cboBorderStyle)
            AddPosOnReport(cmbPositionOnRpt)
            ' chkPosOnReport is filled with the same position list as cmbPositionOnRpt.
            AddPosOnReport(chkPosOnReport)
            DisplaysDefaultValue()
            If mbNewReport = True Then
                CtrlStatus_FormLoad(True)
                ShowReportContent()
                SetControlStatusAndDefaultValues_ForNewRpt()
                ' Handling is enabled only after content and defaults are in place, so filling the
                ' controls for a new report is not counted as a change.
                mbHandleEvent = True
                AddChanges(grpLookUp)
                AddChanges(tabGeneral)
                AddChanges(tabDetail)
                btnSectionDelete.Enabled = False
                ' A new report starts with the master-template controls on both tabs disabled.
                CtrlStatus_MasterTemplateDetailTab(False)
                CtrlStatus_MasterTemplateGeneralTab(False)
            ElseIf mbForProgramerUse = True Then
                CtrlStatus_FormLoad(False)
                btnSectionDelete.Visible = True
                chkPosOnReport.Visible = True
                lblAvaiblablePosOnReport.Visible = True
            Else
                ' Ordinary users do not see the position-on-report list; the grid grows by 30 and
                ' the section controls move up into the space it leaves.
                CtrlStatus_FormLoad(False)
                grdDetails.Height = grdDetails.Height + 30
                chkPosOnReport.Visible = False
                lblAvaiblablePosOnReport.Visible = False
                lblSectionPosition.Top = lblAvaiblablePosOnReport.Top
                cmbPositionOnRpt.Top = chkPosOnReport.Top
                lblTableBorder.Top = lblNoCols.Top
                cboBorderStyle.Top = lblTableBorder.Top
                lblSectionTitleAlign.Top = lblLineSpacing.Top
                lblSectionTitleAlign.Left = lblSectionPosition.Right - lblSectionTitleAlign.Width
                cboSectionTitleAlign.Top = lblSectionTitleAlign.Top
                cboSectionTitleAlign.Left = cboBorderStyle.Left
            End If
            ' Validation, color and font dialog handlers are attached after all initial values are
            ' set.
            SetValidationHandlers_ForControls()
            AddHandler_ColorDialog(Me)
            AddHandler_FontDialog(Me)
            ' Descriptive text boxes accept up to 50 characters, and the numeric boxes for
            ' spacing, margins, logo size and sequence number accept up to 5.
            txtNoCols.ReadOnly = True
            txtRptDescription.MaxLength = 50
            txtTitle.MaxLength = 50
            txtHeader.MaxLength = 50
            txtFooter.MaxLength = 50
            txtComments.MaxLength = 50
            txtSectionTitle.MaxLength = 50
            txtCustomSpacing.MaxLength = 5
            txtLeft.MaxLength = 5
            txtRight.MaxLength = 5
            txtTop.MaxLength = 5
            txtBottom.MaxLength = 5
            txtGraMaxHeight.MaxLength = 5
            txtGraMaxWidth.MaxLength = 5
            txtSequenceNo.MaxLength = 5
            mbFromSave = False
            ' A shared report icon, if one has been set, replaces the form's default icon.
            If Not cReport.ReportIcon Is Nothing Then
                Me.Icon = cReport.ReportIcon
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
End Class
