' Loads a report's settings into the report setup form and decides, when the form closes, whether
' to save them. Load fetches localized captions, creates fresh report, font and section objects,
' fills the combo lists, and then either prepares a blank new report or rearranges the controls
' for programmer or normal mode. ShowReportContent copies the report's general settings into the
' controls, and for an existing report FillSectionName and ShowSection then fill the section list
' and show the chosen section. mbHandleEvent is cleared while controls are filled and set back to
' True afterwards, by ShowSection or, for a new report, by Load. FormClosing offers to save when
' any change flag is set and cancels the close if applying or saving fails.
#Region "Imports"
Imports PriroZo.mCommonGlobals
Imports MivoNor.mEnumerations
Imports BRASATECUtils.Language.Resources
Imports BRASATECUtils.Utils
#End Region

Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#Region " Variable Declaration "
#End Region

#End Region

#Region "Properties"
    ''' <summary>
    ''' Must be set before the form loads, because Load reads mbNewReport to choose between the
    ''' new-report and existing-report setup; FormClosed resets it to False.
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
    ''' Like NewReport, this must be set before Load runs; it decides whether section delete and
    ''' position controls are shown and whether "New Section" can be typed into the section list.
    ''' FormClosed resets it to False.
    ''' </summary>
    Friend Property ForProgrammerUse() As Boolean
        Get
            Return mbForProgramerUse
        End Get
        Set(ByVal Value As Boolean)
            mbForProgramerUse = Value
        End Set
    End Property
#End Region

#Region "Private Code"

    ''' <summary>
    ''' Copies the report's general settings (type, margins, page number and date positions, logos,
    ''' title, header, footer, comments) into the General tab controls. It relies on the ms caption
    ''' fields, so SetGetLangString must have run first.
    ''' </summary>
    Private Sub ShowReportContent()
        'This procedure is to show the record details
        Try
            ' Cleared while values are pushed into controls, so programmatic edits are kept apart
            ' from user edits; ShowSection or Load turns it back on.
            mbHandleEvent = False

            txtRpt.Text = mocReport.ReportName
            txtReportType.Text = mocReport.ReportType
            txtRptDescription.Text = mocReport.ReportDescription
            chkSetDefault.Checked = mocReport.IsDefault
            ' A report with no sections shows an empty box instead of "0".
            If mocReport.Sections.Count > 0 Then
                txtNoOfSections.Text = mocReport.Sections.Count
            Else
                txtNoOfSections.Text = ""
            End If

            ' An orientation that is neither value leaves both option buttons as they were.
            If mocReport.PageSettings.Orientation = EnumPageOrientation.Potrait Then
                optPortrait.Checked = True
            ElseIf mocReport.PageSettings.Orientation = EnumPageOrientation.Landscape Then
                optLandScape.Checked = True
            End If

            ' A zero margin shows as blank rather than "0"; for example, a LeftMargin of 2.5 shows
            ' "2.5" and 0 shows "". The same rule applies to the other margins and to the logo
            ' size.
            If mocReport.PageSettings.LeftMargin <> 0 Then
                txtLeft.Text = mocReport.PageSettings.LeftMargin
            Else
                txtLeft.Text = ""
            End If
            If mocReport.PageSettings.RightMargin <> 0 Then
                txtRight.Text = mocReport.PageSettings.RightMargin
            Else
                txtRight.Text = ""
            End If
            If mocReport.PageSettings.BottomMargin <> 0 Then
                txtBottom.Text = mocReport.PageSettings.BottomMargin
            Else
                txtBottom.Text = ""
            End If
            If mocReport.PageSettings.TopMargin <> 0 Then
                txtTop.Text = mocReport.PageSettings.TopMargin
            Else
                txtTop.Text = ""
            End If

            'showing page no and date lacation
            Select Case mocReport.PageNoLocation
                Case EnumPageNoLocation.Footer
                    cboTitlePages.Text = msFooter
                Case EnumPageNoLocation.Header
                    cboTitlePages.Text = msHeader
                Case EnumPageNoLocation.None
                    cboTitlePages.Text = msNone
            End Select

            ' Only Header and None are mapped for the date; any other value leaves the combo text
            ' unchanged.
            Select Case mocReport.DateLocation
                Case EnumDateLocation.Header
                    cboDateLoc.Text = msHeader
                Case EnumDateLocation.None
                    cboDateLoc.Text = msNone
            End Select

            'Graphics
            lblGraFileDisp.Text = mocReport.LogoFile1.FilePath
            lblGraFileDisp2.Text = mocReport.LogoFile2.FilePath
            ' Each alignment is shown as the localized Left, Center or Right caption; a value
            ' outside these three leaves the combo text as it was.
            If mocReport.LogoFile1.Alignment = Alignments.LeftAlign Then
                cboGraAlign.Text = msLeft
            ElseIf mocReport.LogoFile1.Alignment = Alignments.CenterAlign Then
                cboGraAlign.Text = msCenter
            ElseIf mocReport.LogoFile1.Alignment = Alignments.RightAlign Then
                cboGraAlign.Text = msRight
            End If
            If mocReport.LogoFile2.Alignment = Alignments.LeftAlign Then
                cboGraAlign2.Text = msLeft
            ElseIf mocReport.LogoFile2.Alignment = Alignments.CenterAlign Then
                cboGraAlign2.Text = msCenter
            ElseIf mocReport.LogoFile2.Alignment = Alignments.RightAlign Then
                cboGraAlign2.Text = msRight
            End If
            If mocReport.LogoWidth <> 0 Then
                txtGraMaxWidth.Text = mocReport.LogoWidth
            Else
                txtGraMaxWidth.Text = ""
            End If
            If mocReport.LogoHeight <> 0 Then
                txtGraMaxHeight.Text = mocReport.LogoHeight
            Else
                txtGraMaxHeight.Text = ""
            End If
            'Title
            txtTitle.Text = mocReport.ReportHeader.Text
            lblTitleFontDisp.Text = mocReport.ReportHeader.Font.Name
            lblTitleFontSizeDisp.Text = mocReport.ReportHeader.Font.Size
            chkTitleBold.Checked = mocReport.ReportHeader.Font.Bold
            chkTitleItalic.Checked = mocReport.ReportHeader.Font.Italic
            If mocReport.ReportHeader.Align = Alignments.LeftAlign Then
                cboTitleAlign.Text = msLeft
            ElseIf mocReport.ReportHeader.Align = Alignments.CenterAlign Then
                cboTitleAlign.Text = msCenter
            ElseIf mocReport.ReportHeader.Align = Alignments.RightAlign Then
                cboTitleAlign.Text = msRight
            End If
            lblTitleColorDisp.BackColor = mocReport.ReportHeader.Color
            'Header
            txtHeader.Text = mocReport.PageHeader.Text
            lblHeadFontDisp.Text = mocReport.PageHeader.Font.Name
            lblHeadFontSizeDisp.Text = mocReport.PageHeader.Font.Size
            chkHeadBold.Checked = mocReport.PageHeader.Font.Bold
            chkHeadItalic.Checked = mocReport.PageHeader.Font.Italic
            If mocReport.PageHeader.Align = Alignments.LeftAlign Then
                cboHeaderAlign.Text = msLeft
            ElseIf mocReport.PageHeader.Align = Alignments.CenterAlign Then
                cboHeaderAlign.Text = msCenter
            ElseIf mocReport.PageHeader.Align = Alignments.RightAlign Then
                cboHeaderAlign.Text = msRight
            End If
            lblHeadColorDisp.BackColor = mocReport.PageHeader.Color

            'Footer
            txtFooter.Text = mocReport.PageFooter.Text
            lblFootFontDisp.Text = mocReport.PageFooter.Font.Name
            lblFootFontSizeDisp.Text = mocReport.PageFooter.Font.Size
            chkFootBold.Checked = mocReport.PageFooter.Font.Bold
            chkFootItalic.Checked = mocReport.PageFooter.Font.Italic
            If mocReport.PageFooter.Align = Alignments.LeftAlign Then
                cboFooterAlign.Text = msLeft
            ElseIf mocReport.PageFooter.Align = Alignments.CenterAlign Then
                cboFooterAlign.Text = msCenter
            ElseIf mocReport.PageFooter.Align = Alignments.RightAlign Then
                cboFooterAlign.Text = msRight
            End If
            lblFootColorDisp.BackColor = mocReport.PageFooter.Color

            'comments
            txtComments.Text = mocReport.ReportFooter.Text
            lblCommentsFont.Text = mocReport.ReportFooter.Font.Name
            lblCommentsFontSize.Text = mocReport.ReportFooter.Font.Size
            chkCommentsBold.Checked = mocReport.ReportFooter.Font.Bold
            chkCommentsItalic.Checked = mocReport.ReportFooter.Font.Italic
            If mocReport.ReportFooter.Align = Alignments.LeftAlign Then
                cboCommentsAlign.Text = msLeft
            ElseIf mocReport.ReportFooter.Align = Alignments.CenterAlign Then
                cboCommentsAlign.Text = msCenter
            ElseIf mocReport.ReportFooter.Align = Alignments.RightAlign Then
                cboCommentsAlign.Text = msRight
            End If
            lblCommentsColor.BackColor = mocReport.ReportFooter.Color

            ' Sections are listed only for an existing report; for a new report Load turns event
            ' handling on after applying defaults.
            If mbNewReport = False Then
                FillSectionName()
                ShowSection()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the section combo from the report's sections, skipping those marked deleted.
    ''' Because of the skipped entries and the optional "New Section" entry, combo positions do not
    ''' line up with Sections indices, which is why ShowSection matches by name.
    ''' </summary>
    Private Sub FillSectionName()
        Dim icount As Integer
        Try
            mbHandleEvent = False
            cmbSections.Items.Clear()

            ' And binds tighter than Or, so this reads (programmer mode And master template) Or
            ' new report. For example, programmer mode with a non-master report that is not new
            ' gets a fixed DropDownList with no "New Section" entry.
            If mbForProgramerUse And mocReport.MasterTemplate Or mbNewReport Then
                cmbSections.Items.Add("New Section")
                ' DropDown style lets a new section name be typed; DropDownList allows only
                ' existing names.
                cmbSections.DropDownStyle = ComboBoxStyle.DropDown
            Else
                cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
            End If

            For icount = 0 To mocReport.Sections.Count - 1
                If mocReport.Sections(icount).Status <> ModifyStatus.DEL_RCD Then
                    cmbSections.Items.Add(mocReport.Sections(icount).Name)
                End If
            Next icount
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a section is chosen and shows its details by looking up the combo text among the
    ''' report's section names.
    ''' </summary>
    Private Sub ShowSection()
        'Set current section details
        Dim isectionCtr As Integer
        Try
            mbHandleEvent = False
            'setting the current details

            If Not (mocReport.Sections.Count = 0) Then
                ' With nothing chosen, the first section in the collection is picked by name.
                If cmbSections.Text = "" Then
                    cmbSections.Text = mocReport.Sections.Item(0).Name
                End If
            End If

            ' The loop does not stop at the first match, so when two sections share a name each is
            ' shown in turn and the last one's details stay on screen. ShowSectionDetails gets the
            ' Sections index, not the combo index.
            For isectionCtr = 0 To mocReport.Sections.Count - 1
                If cmbSections.Text = mocReport.Sections.Item(isectionCtr).Name Then
                    ' Skips the details when the text does not correspond to an item in the list.
                    If cmbSections.SelectedIndex <> -1 Then
                        ShowSectionDetails(isectionCtr)
                    End If
                End If
            Next isectionCtr
            ' Turned back on only after all section controls are filled.
            mbHandleEvent = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Combines the two check box states into one style value; for example, bold True and italic
    ''' False gives Bold, and both False gives Regular.
    ''' </summary>
    Private Function GetStyleString(ByVal bBold As Boolean, ByVal bItalic As Boolean) As EnumFontStyle
        Dim lStyle As EnumFontStyle
        Try
            If bBold = True And bItalic = True Then
                lStyle = EnumFontStyle.BoldItalic
            ElseIf bBold = True And bItalic = False Then
                lStyle = EnumFontStyle.Bold
            ElseIf bBold = False And bItalic = True Then
                lStyle = EnumFontStyle.Italic
            Else
                lStyle = EnumFontStyle.Regular
            End If
            Return lStyle
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Drops the form's references to the report, font, exception handler and culture objects once
    ''' the form is going to close without keeping its data.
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

#End Region

#Region "Event"

    Private Sub frmReportSetup_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' A disabled Save button clears the change flags, so no save prompt appears below.
            If btnSave.Enabled = False Then
                SetChangesToFalse()
            End If

            ' Any of the three change flags triggers a Yes/No prompt built from language string
            ' 97, the report name and a question mark.
            If mbDetailChangeMade Or mbGeneralChangeMade Or mbFormControlChangeMade Then
                If MsgBox(GetLangString(97) & " " & txtRpt.Text & Space(1) & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    ' Moves the General tab values into the report; if that fails, the close is
                    ' cancelled so the user can correct the input.
                    SetGeneralDataProperties()
                    If mbSetGeneralSettings = False Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' Same check for the section data, done only after the general data was
                    ' applied.
                    SetSectionDataProperties()
                    If mbSetSectionSettings = False Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' A new report must pass validation before AddReport; a validation failure
                    ' cancels the close and keeps the change flags.
                    If mbNewReport Then
                        If ValidateReportData() = True Then
                            If mocReport.AddReport() Then
                            Else
                                MessageBox.Show(mocReport.ErrorMessage, Text)
                                e.Cancel = True
                                ' After a failed add, the flags are cleared, so the next close
                                ' attempt closes without asking again.
                                mbDetailChangeMade = False
                                mbGeneralChangeMade = False
                                mbFormControlChangeMade = False
                            End If
                        Else
                            e.Cancel = True
                        End If
                    Else
                        ' An existing report is saved in place; on success the buttons are reset
                        ' and the references released, and on failure the close is cancelled with
                        ' the flags left set, so the next attempt prompts again.
                        If mocReport.SaveReport() Then
                            ButtonStatus(True, False, True, True)
                            SetChangesToFalse()
                            On_FormClosingSettings()
                        Else
                            MsgBox(mocReport.ErrorMessage)
                            e.Cancel = True
                        End If
                    End If
                Else
                    ' Answering No discards the edits by clearing the flags before the form
                    ' closes.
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
    ''' Resets both mode flags, so the next time the form is shown it starts as an existing,
    ''' non-programmer setup unless the caller sets them again.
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
    ''' Builds the form for one session: captions first, then a fresh report object, combo lists and
    ''' defaults, then the mode-specific layout, and finally validation and dialog handlers and
    ''' field length limits.
    ''' </summary>
    Private Sub frmReportSetup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Must come first, because ShowReportContent and the combo captions depend on the ms
            ' strings it fills.
            SetGetLangString()

            Text = GetLangString(51)

            MaximizeBox = False
            mocFont = New cFont
            mocSection = New cSection
            ' A new report object is created on every load and stamped with the global report
            ' type.
            mocReport = New cReport
            mocReport.ReportType = gsReportType
            ' The section sequence number is hidden in every mode.
            lblSectionSeqNo.Visible = False
            txtSequenceNo.Visible = False
            SetGrid()
            SetHandlers_ForGridColumnGrouping()
            SetToolTip()
            SetCaption()
            SetAlignList_ForComboBoxes()
            AddPaperSize()
            AddDateLocation(cboDateLoc)
            AddPageNoLocation(cboTitlePages)
            AddLineSpacing(cboLineSpacing)
            AddTableBorderStyle(cboBorderStyle)
            AddPosOnReport(cmbPositionOnRpt)
            AddPosOnReport(chkPosOnReport)
            DisplaysDefaultValue()

            ' For a new report the controls are enabled and filled with defaults before event
            ' handling is turned on, so the defaults do not count as changes. AddChanges is then
            ' attached to the lookup group and both tabs, and section delete and the
            ' master-template controls stay disabled.
            If mbNewReport Then
                CtrlStatus_FormLoad(True)
                ShowReportContent()
                SetControlStatusAndDefaultValues_ForNewRpt()
                mbHandleEvent = True
                AddChanges(grpLookUp)
                AddChanges(tabGeneral)
                AddChanges(tabDetail)
                btnSectionDelete.Enabled = False
                CtrlStatus_MasterTemplateDetailTab(False)
                CtrlStatus_MasterTemplateGeneralTab(False)
            Else
                ' Programmer mode exposes section deletion and the position checklist.
                If mbForProgramerUse Then
                    CtrlStatus_FormLoad(False)
                    btnSectionDelete.Visible = True
                    chkPosOnReport.Visible = True
                    lblAvaiblablePosOnReport.Visible = True
                Else
                    ' In normal mode the position checklist is hidden, the grid grows by 30
                    ' pixels, and the position, border style and section title align controls are
                    ' moved up into the freed rows.
                    CtrlStatus_FormLoad(False)
                    grdDetails.Height = grdDetails.Height + 30
                    chkPosOnReport.Visible = False
                    lblAvaiblablePosOnReport.Visible = False
                    lblSectionPosition.Top = lblAvaiblablePosOnReport.Top
                    cmbPositionOnRpt.Top = chkPosOnReport.Top

                    lblTableBorder.Top = lblNoCols.Top
                    cboBorderStyle.Top = lblTableBorder.Top

                    lblSectionTitleAlign.Top = lblLineSpacing.Top
                    ' Right-aligns the title align label with the section position label; for
                    ' example, a Right of 200 and a Width of 80 gives a Left of 120.
                    lblSectionTitleAlign.Left = lblSectionPosition.Right - lblSectionTitleAlign.Width
                    cboSectionTitleAlign.Top = lblSectionTitleAlign.Top
                    cboSectionTitleAlign.Left = cboBorderStyle.Left
                End If
            End If

            ' Validation and dialog handlers are attached after the layout changes, for both
            ' modes.
            SetValidationHandlers_ForControls()
            AddHandler_ColorDialog(Me)
            AddHandler_FontDialog(Me)
            txtNoCols.ReadOnly = True


            ' Free text fields are limited to 50 characters, and numeric fields such as margins,
            ' logo size and sequence number to 5.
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
            ' Uses the shared report icon only when one has been set; otherwise the form keeps its
            ' own icon.
            If cReport.ReportIcon IsNot Nothing Then
                Me.Icon = cReport.ReportIcon
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Caches the localized captions used across the form, looked up mostly by numeric resource id
    ''' and in one case by a text key.
    ''' </summary>
    Private Sub SetGetLangString()
        Try
            msLeft = GetLangString(32)
            msRight = GetLangString(33)
            msBottom = GetLangString(35)
            msCenter = GetLangString(86)

            msRegular = GetLangString(271)
            msBold = GetLangString(43)
            msItalic = GetLangString(44)
            msBoldItalic = GetLangString(272)

            msNone = GetLangString(282)
            msHeader = GetLangString(48)
            msFooter = GetLangString(49)
            msNotSet = GetLangString(295)

            msPageFooter = GetLangString(262)
            msPageHeader = GetLangString(261)
            msReportDetails = GetLangString(58)
            msReportFooter = GetLangString(263)
            msReportHeader = GetLangString(216)
            msAll = GetLangString(288)

            msBelowHeader = GetLangString(283)
            msBox = GetLangString(285)
            msBoxColumns = GetLangString(287)
            msBoxRows = GetLangString(286)
            msColumns = GetLangString(59)
            msTop = GetLangString(34)
            msTopBottom = GetLangString(284)
            msTableHeaderFooter = GetLangString("TableHeaderFooter")
            msSelect = GetLangString(64)
            msWidth = GetLangString(65)
            msHeight = GetLangString(293)
            msFont = GetLangString(41)
            msSize = GetLangString(68)
            msStyle = GetLangString(69)
            msAlign = GetLangString(29)
            msColor = GetLangString(45)

            msCustom = GetLangString(245)
            msDefault = GetLangString(241)
            msDoubleLineSpacing = GetLangString(243)
            msHalfLineSpacing = GetLangString(244)
            msOneHalfLineSpacing = GetLangString(242)

            msBrowseGraphicsFile = GetLangString(28)
            msFontSize = GetLangString(22)
            msFileName = GetLangString(27)

            msColumnHeader = GetLangString(60)
            msColumnDetail = GetLangString(61)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Attaches input validation to the margin, graphics size and section groups.
    ''' </summary>
    Private Sub SetValidationHandlers_ForControls()
        AddValidation_EventHandler(grpMargins)
        AddValidation_EventHandler(grpGraphicsSize)
        AddValidation_EventHandler(grpSection)
    End Sub

    ''' <summary>
    ''' Gives all seven alignment combos the same list, whose entries match the captions
    ''' ShowReportContent writes into them.
    ''' </summary>
    Private Sub SetAlignList_ForComboBoxes()
        AddAlign(cboGraAlign)
        AddAlign(cboGraAlign2)
        AddAlign(cboTitleAlign)
        AddAlign(cboHeaderAlign)
        AddAlign(cboFooterAlign)
        AddAlign(cboCommentsAlign)
        AddAlign(cboSectionTitleAlign)
    End Sub

#End Region

End Class
