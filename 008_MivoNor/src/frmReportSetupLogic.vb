' Event handlers and control-state helpers for the report setup form, which edits the report held
' in mocReport and stores it either as a new report through AddReport or as an existing one
' through SaveReport, as mbNewReport decides. The CtrlStatus_ routines and ButtonStatus set which
' controls may be edited for a loaded, copied or master-template report. The AddHandler_ routines
' and AddChanges walk the control tree recursively and attach shared handlers in code, so one
' color routine and one font routine serve several buttons and any edit can raise the change
' flags. The change handlers do nothing while mbHandleEvent is False, and AddChanges attaches
' nothing then, so loading can fill controls without marking the report as changed. Every handler
' passes exceptions to moException.HandleException instead of letting them reach the form.
Option Strict Off
Option Explicit On


Partial Public Class frmReportSetup
	Inherits System.Windows.Forms.Form


#Region " Method Event Handlers From Section 7 Form Events "

    ''' <summary>
    ''' Saving takes one of two paths: a new report is filled from the form, validated and inserted
    ''' with AddReport, after which mbNewReport is cleared so later saves use SaveReport; an
    ''' existing report is filled and saved directly. In both paths SetGeneralDataProperties and
    ''' then SetSectionDataProperties must run first, since each signals success only through its
    ''' module flag, and a False flag ends the save with nothing written.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' ocReport only serves as a holder for the current mocReport object after a successful
        ' add; the instance created here is replaced before it is used.
        Dim ocReport As New cReport()
        Try
            If mbNewReport Then
                'For New Report
                'mbSetGeneralSettings & mbSetSectionSettings are False. Set to True by SetGeneralDataProperties & ValidateReportData functions
                SetGeneralDataProperties()
                If mbSetGeneralSettings = False Then
                    Exit Sub
                End If

                SetSectionDataProperties()
                If mbSetSectionSettings = False Then
                    Exit Sub
                End If

                If ValidateReportData Then
                    'Add Report
                    mbFromSave = True
                    ' When AddReport fails, its reason is read from mocReport.ErrorMessage and
                    ' shown, and mbNewReport stays True, so the next click tries the add again.
                    If mocReport.AddReport() Then
                        'Report has been saved/added
                        btnSave.Enabled = False
                        txtReportType.Enabled = False
                        ' Clearing mbNewReport sends later saves to the SaveReport branch and
                        ' makes ChangesMade_DetailTab apply its master-template rules to detail
                        ' edits.
                        mbNewReport = False

                        'The active report is left on the detail screen
                        'Now that the report has been saved, we want to read the report from the database again
                        'This will clear anything left in the detail's screen variables like mocReport.ReportSectionDetailScreen (if programmer has done something there)
                        'Then, at the end of this function, when btnSectionDetails_Click is clicked by the programmer it should be
                        'using the correct screen variables.
                        ocReport = mocReport
                        mocReport = Nothing
                        mocReport = New cReport()
                        mocReport = ocReport

                        mocReport.ReportType = ocReport.ReportType
                        mocReport.ReadReport()

                        ' Setting mbForProgramerUse lets ChangesMade_DetailTab count detail-tab
                        ' edits on a master template until something resets it; without it those
                        ' edits are ignored.
                        mbForProgramerUse = True
                        'Added: To see sections list.
                        SetChangesToFalse()
                        ' Index 1 selects the second entry of cmbSections; the combo must already
                        ' hold at least two entries or the assignment throws
                        ' ArgumentOutOfRangeException, which lands in the Catch below.
                        cmbSections.SelectedIndex = 1

                        ShowSection()
                    Else
                        MessageBox.Show(mocReport.ErrorMessage, Me.Text)
                    End If
                Else
                    'The validation indicates there is a problem.
                    '8-22-05 need to see the last section when a section validation problem occurs
                    ShowSection()
                    ' The index equals the number of sections, so with 3 sections entry 3, the
                    ' fourth in the list, is selected; the combo must hold at least Sections.Count
                    ' + 1 entries for this to succeed.
                    cmbSections.SelectedIndex = mocReport.Sections.Count
                End If
            Else
                SetGeneralDataProperties()
                'mbSetGeneralSettings will be True, set by ValidateAndSetData
                If mbSetGeneralSettings = False Then
                    Exit Sub
                End If

                SetSectionDataProperties()
                'mbSetSectionSettings will be True, set by ValidateAndSetData
                If mbSetSectionSettings = False Then
                    Exit Sub
                End If

                'After validation the report must be saved.
                If mocReport.SaveReport() Then
                    ' For a default report the global gbActiveTemplateChanged is raised so other
                    ' code can react; this handler only ever sets it, never clears it.
                    If mocReport.IsDefault Then
                        gbActiveTemplateChanged = True
                    End If 'If mocReport.IsDefault()
                    SetChangesToFalse()

                    'Added: To see sections list.
                    cmbSections.SelectedIndex = 1
                    ShowSection()

                    ' The two calls differ only in the third argument, False for a master template
                    ' and True otherwise; btnCopyReport_Click and CtrlStatus_MasterTemplate use
                    ' the same two patterns.
                    If mocReport.MasterTemplate Then
                        ButtonStatus(True, False, False, True)
                    Else 'If mocReport.MasterTemplate
                        ButtonStatus(True, False, True, True)
                    End If 'If mocReport.MasterTemplate
                Else 'If mocReport.SaveReport()
                    MsgBox(mocReport.ErrorMessage)
                End If 'If mocReport.SaveReport()
            End If 'If mbNewReport
        Catch ex As Exception
            ' Any exception from the report object or from control updates ends here, so a click
            ' never raises an unhandled exception into the form.
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnCopyReport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCopyReport.Click
        Dim sNewReportName As String
        Dim sOldReportName As String
        Try
            sOldReportName = txtRpt.Text
            ' InputBox returns an empty string when the user cancels or enters nothing, and that
            ' value is passed to CopyReport as it is.
            sNewReportName = InputBox(GetLangString(345) & " " & txtRpt.Text, GetLangString(228))
            ' CopyReport receives the old name read from txtRpt before the box is overwritten; on
            ' failure nothing on the form changes and only the error message is shown.
            If mocReport.CopyReport(sOldReportName, sNewReportName) Then
                txtRpt.Text = sNewReportName
                ' The copy is loaded only after a successful copy with a non-empty name;
                ' ReadReport works from the ReportName assigned on the next line.
                If txtRpt.Text <> "" Then
                    mocReport.ReportName = txtRpt.Text
                    ' On a successful read the copy becomes the editable report:
                    ' CtrlStatus_ForCopyReport opens the tabs and ShowReportContent fills them; on
                    ' a failed read ButtonStatus gets False as its third argument, as for a master
                    ' template.
                    If mocReport.ReadReport Then
                        ButtonStatus(True, False, True, True)
                        CtrlStatus_ForCopyReport()
                        ShowReportContent()
                    Else 'If mocReport.ReadReport Then
                        ButtonStatus(True, False, False, True)
                        MsgBox(mocReport.ErrorMessage)
                    End If 'If mocReport.ReadReport Then
                End If
            Else
                MsgBox(mocReport.ErrorMessage)
            End If 'If mocReport.CopyReport(sOldReportName, sNewReportName) Then

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the header controls into their starting state: the report type box is editable only
    ''' while a new report is being created, the name box is always locked, and bEnableCtrl opens or
    ''' locks description, default check and tabs while the lookup button takes the opposite state,
    ''' so with False only the lookup is usable.
    ''' </summary>
    Private Sub CtrlStatus_FormLoad(ByVal bEnableCtrl As Boolean)
        Try
            If mbNewReport Then
                txtReportType.Enabled = True
            Else
                txtReportType.Enabled = False
            End If

            txtRpt.Enabled = False
            txtRptDescription.Enabled = bEnableCtrl
            chkSetDefault.Enabled = bEnableCtrl
            btnRptLookup.Enabled = Not bEnableCtrl
            tabReportSetting.Enabled = bEnableCtrl
            btnSectionDelete.Visible = False
            ' btnDelete_Click calls this routine with False after a deletion, returning the form
            ' to this state.
            ButtonStatus(False, False, False, True)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or locks every general-tab control together (orientation, margins, page options,
    ''' both graphics, and the title, header, footer and comment text with their font and color
    ''' pickers); CtrlStatus_MasterTemplate calls it with False to show a master template read-only.
    ''' </summary>
    Private Sub CtrlStatus_MasterTemplateGeneralTab(ByVal bFlag As Boolean)
        Try
            optLandScape.Enabled = bFlag
            optPortrait.Enabled = bFlag
            txtLeft.Enabled = bFlag
            txtRight.Enabled = bFlag
            txtBottom.Enabled = bFlag
            txtTop.Enabled = bFlag
            cboTitlePages.Enabled = bFlag
            cboDateLoc.Enabled = bFlag
            cboPaperSize.Enabled = bFlag

            lblGraFileDisp.Enabled = bFlag
            lblGraFileDisp2.Enabled = bFlag
            cboGraAlign.Enabled = bFlag
            cboGraAlign2.Enabled = bFlag
            btnGraFile.Enabled = bFlag
            btnGraFile2.Enabled = bFlag
            txtGraMaxWidth.Enabled = bFlag
            txtGraMaxHeight.Enabled = bFlag

            txtTitle.Enabled = bFlag
            lblTitleFontDisp.Enabled = bFlag
            lblTitleFontSizeDisp.Enabled = bFlag
            lblTitleColorDisp.Enabled = bFlag
            chkTitleBold.Enabled = bFlag
            chkTitleItalic.Enabled = bFlag
            cboTitleAlign.Enabled = bFlag
            btnTitleColor.Enabled = bFlag
            btnTitleFont.Enabled = bFlag

            txtHeader.Enabled = bFlag
            lblHeadFontDisp.Enabled = bFlag
            lblHeadFontSizeDisp.Enabled = bFlag
            lblHeadColorDisp.Enabled = bFlag
            chkHeadBold.Enabled = bFlag
            chkHeadItalic.Enabled = bFlag
            cboHeaderAlign.Enabled = bFlag
            btnHeadColor.Enabled = bFlag
            btnHeadFont.Enabled = bFlag

            txtFooter.Enabled = bFlag
            lblFootFontDisp.Enabled = bFlag
            lblFootFontSizeDisp.Enabled = bFlag
            lblFootColorDisp.Enabled = bFlag
            chkFootBold.Enabled = bFlag
            chkFootItalic.Enabled = bFlag
            cboFooterAlign.Enabled = bFlag
            btnFootColor.Enabled = bFlag
            btnFootFont.Enabled = bFlag

            txtComments.Enabled = bFlag
            lblCommentsFont.Enabled = bFlag
            lblCommentsFontSize.Enabled = bFlag
            lblCommentsColor.Enabled = bFlag
            chkCommentsBold.Enabled = bFlag
            chkCommentsItalic.Enabled = bFlag
            cboCommentsAlign.Enabled = bFlag
            btnCommentsColor.Enabled = bFlag
            btnCommentsFont.Enabled = bFlag
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Works like the general-tab routine for the detail tab, with two exceptions: chkNewPage is
    ''' always unchecked before its Enabled state is set, and txtNoOfSections is locked whatever
    ''' bFlag is.
    ''' </summary>
    Private Sub CtrlStatus_MasterTemplateDetailTab(ByVal bFlag As Boolean)
        Try
            chkNewPage.Checked = False
            txtCustomSpacing.Enabled = bFlag
            txtNoCols.Enabled = bFlag
            txtNoOfSections.Enabled = False
            chkColHeaderWrap.Enabled = bFlag
            chkNewPage.Enabled = bFlag
            chkSelectSection.Enabled = bFlag
            cmbPositionOnRpt.Enabled = bFlag
            cboBorderStyle.Enabled = bFlag
            cboLineSpacing.Enabled = bFlag
            cboSectionTitleAlign.Enabled = bFlag
            grdDetails.Enabled = bFlag
            optValueOnNextRow.Enabled = bFlag
            optValueOnSameRow.Enabled = bFlag
            txtSectionTitle.Enabled = bFlag
            lblSectionDefaultFont.Enabled = bFlag
            lblSectionTitleFontSizeDisp.Enabled = bFlag
            lblSectionTitleColorValue.Enabled = bFlag
            chkSectionTitleFontBold.Enabled = bFlag
            chkSectionTitleFontItalic.Enabled = bFlag
            btnDetailDefaultFontSelect.Enabled = bFlag
            btnSectionTitleColor.Enabled = bFlag
            lblSectionSeqNo.Enabled = bFlag
            txtSequenceNo.Enabled = bFlag
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Master templates are shown read-only: both tabs' contents are locked through the helpers
    ''' while the tab control itself stays enabled, so the user can still switch pages and view
    ''' values, and lookup and the default check stay usable.
    ''' </summary>
    Private Sub CtrlStatus_MasterTemplate()
        Try
            chkSetDefault.Enabled = True
            btnRptLookup.Enabled = True
            txtReportType.Enabled = False
            'txtReportType Control is controlled by Show Rept Type command button at Screen: Report Setup Type.
            txtRpt.Enabled = False
            txtRptDescription.Enabled = False
            tabReportSetting.Enabled = True
            CtrlStatus_MasterTemplateGeneralTab(False)
            CtrlStatus_MasterTemplateDetailTab(False)
            ButtonStatus(True, False, False, True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Try
            ' Master templates cannot be deleted here; the click returns without any message.
            If mocReport.MasterTemplate Then
                Exit Sub
            End If
            ' The prompt is language string 237 followed by a space, Space(1) and "?", so it ends
            ' with two spaces before the question mark; only a Yes answer goes on to delete.
            If MsgBox(GetLangString(237) & " " & Space(1) & "?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                If mocReport.DeleteReport() Then
                    If mocReport.IsDefault Then
                        gbActiveTemplateChanged = True
                    End If 'If mocReport.IsDefault()
                    ' After a delete the form is cleared and reset with bEnableCtrl False, which
                    ' leaves only the lookup open for choosing another report.
                    ClearAll() 'Clear all data on the form (tabs) 
                    CtrlStatus_FormLoad(False) 'Set controls to init state 
                Else 'If mocReport.DeleteReport() 
                    MsgBox(mocReport.ErrorMessage)
                End If 'If mocReport.DeleteReport() 
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    'Prevent from DEL Key Down. 
    Private Sub txtNoCols_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNoCols.KeyPress
        Try
            ' Setting KeyChar to ChrW(0) makes the TextBox discard the key. The first test drops
            ' it when mbDeleteKeyDown is set; the second drops it whenever no earlier handler
            ' marked it handled, and since Handled starts False for each key press, typed
            ' characters do not reach txtNoCols.
            If mbDeleteKeyDown Then
                e.KeyChar = ChrW(0)
            End If
            If Not e.Handled Then
                e.KeyChar = ChrW(0)
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    Private Sub cboLineSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLineSpacing.SelectedIndexChanged
        Try
            ' Only the entry equal to msCustom allows a custom spacing; any other choice clears
            ' txtCustomSpacing before locking it, so a value typed under the custom choice does
            ' not stay in the box.
            If cboLineSpacing.Text = msCustom Then
                txtCustomSpacing.Enabled = True
            Else
                txtCustomSpacing.Text = ""
                txtCustomSpacing.Enabled = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' A freshly copied report gets an editable description, default check, lookup and tabs, with
    ''' tab contents set by the two copy helpers, while type and name stay locked because the name
    ''' was fixed in the copy prompt.
    ''' </summary>
    Private Sub CtrlStatus_ForCopyReport()
        Try
            txtReportType.Enabled = False
            txtRpt.Enabled = False
            txtRptDescription.Enabled = True
            chkSetDefault.Enabled = True
            btnRptLookup.Enabled = True
            tabReportSetting.Enabled = True
            CtrlStatus_CopyReportGeneralTab()
            CtrlStatus_CopyReportDetailTab()
            ButtonStatus(True, False, True, True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Shared Click handler for the five color buttons: it opens the dialog through
    ''' ColorDialogResult and, on a True result, paints moColor into the BackColor of the label
    ''' paired with the button that raised the event.
    ''' </summary>
    Private Sub ColorDialog_OnButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If ColorDialogResult(moColor) Then
                ' sender is typed Object, and with Option Strict Off sender.Name is resolved at
                ' run time; buttons are matched by name, and the BackColor change then raises the
                ' label's BackColorChanged handlers attached by AddChanges.
                If sender.Name = btnCommentsColor.Name Then
                    lblCommentsColor.BackColor = moColor
                ElseIf sender.Name = btnFootColor.Name Then
                    lblFootColorDisp.BackColor = moColor
                ElseIf sender.Name = btnHeadColor.Name Then
                    lblHeadColorDisp.BackColor = moColor
                ElseIf sender.Name = btnSectionTitleColor.Name Then
                    lblSectionTitleColorValue.BackColor = moColor
                ElseIf sender.Name = btnTitleColor.Name Then
                    lblTitleColorDisp.BackColor = moColor
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks Container and every nested control recursively, so buttons inside tab pages and group
    ''' boxes are found, and attaches the single color handler to the five color buttons by name.
    ''' Each call adds another subscription, so two calls on the same tree make one click open the
    ''' dialog twice.
    ''' </summary>
    Private Sub AddHandler_ColorDialog(ByVal Container As Control)
        Dim oControl As Control
        Dim oCtrlEvent As New EventHandler(AddressOf ColorDialog_OnButtonClick)
        Try
            For Each oControl In Container.Controls
                If TypeOf (oControl) Is Button Then
                    If oControl.Name = btnCommentsColor.Name Or _
                        oControl.Name = btnFootColor.Name Or _
                        oControl.Name = btnHeadColor.Name Or _
                        oControl.Name = btnSectionTitleColor.Name Or _
                        oControl.Name = btnTitleColor.Name Then
                        AddHandler oControl.Click, oCtrlEvent
                    End If
                End If
                If oControl.Controls.Count <> 0 Then
                    AddHandler_ColorDialog(oControl)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shared handler for the five font buttons: it loads mocFont from the labels and check boxes
    ''' paired with the clicked button, lets SelectFont present that choice, and only on True writes
    ''' name, size, bold and italic back to the same controls.
    ''' </summary>
    Private Sub FontDialog_OnButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender.Name = btnCommentsFont.Name Then
                mocFont.Name = lblCommentsFont.Text
                ' CInt rounds the size text to an integer with halves going to the even number, so
                ' "10.5" becomes 10 and "11.5" becomes 12; text that is not numeric throws, the
                ' Catch reports it, and the dialog is not shown.
                mocFont.Size = CInt(lblCommentsFontSize.Text)
                mocFont.Bold = chkCommentsBold.Checked
                mocFont.Italic = chkCommentsItalic.Checked
            ElseIf sender.Name = btnFootFont.Name Then
                mocFont.Name = lblFootFontDisp.Text
                mocFont.Size = CInt(lblFootFontSizeDisp.Text)
                mocFont.Bold = chkFootBold.Checked
                mocFont.Italic = chkFootItalic.Checked
            ElseIf sender.Name = btnHeadFont.Name Then
                mocFont.Name = lblHeadFontDisp.Text
                mocFont.Size = CInt(lblHeadFontSizeDisp.Text)
                mocFont.Bold = chkHeadBold.Checked
                mocFont.Italic = chkHeadItalic.Checked
            ElseIf sender.Name = btnTitleFont.Name Then
                mocFont.Name = lblTitleFontDisp.Text
                mocFont.Size = CInt(lblTitleFontSizeDisp.Text)
                mocFont.Bold = chkTitleBold.Checked
                mocFont.Italic = chkTitleItalic.Checked
            ElseIf sender.Name = btnDetailDefaultFontSelect.Name Then
                mocFont.Name = lblSectionDefaultFont.Text
                mocFont.Size = CInt(lblSectionTitleFontSizeDisp.Text)
                mocFont.Bold = chkSectionTitleFontBold.Checked
                mocFont.Italic = chkSectionTitleFontItalic.Checked
            End If

            If mocFont.SelectFont() Then
                If sender.Name = btnCommentsFont.Name Then
                    ' Writing label text raises TextChanged, which the AddChanges handlers turn
                    ' into change flags, so a confirmed font choice marks the report as changed
                    ' once those handlers are attached.
                    lblCommentsFont.Text = mocFont.Name
                    lblCommentsFontSize.Text = CStr(mocFont.Size)
                    chkCommentsBold.Checked = mocFont.Bold
                    chkCommentsItalic.Checked = mocFont.Italic
                ElseIf sender.Name = btnFootFont.Name Then
                    lblFootFontDisp.Text = mocFont.Name
                    lblFootFontSizeDisp.Text = CStr(mocFont.Size)
                    chkFootBold.Checked = mocFont.Bold
                    chkFootItalic.Checked = mocFont.Italic
                ElseIf sender.Name = btnHeadFont.Name Then
                    lblHeadFontDisp.Text = mocFont.Name
                    lblHeadFontSizeDisp.Text = CStr(mocFont.Size)
                    chkHeadBold.Checked = mocFont.Bold
                    chkHeadItalic.Checked = mocFont.Italic
                ElseIf sender.Name = btnTitleFont.Name Then
                    lblTitleFontDisp.Text = mocFont.Name
                    lblTitleFontSizeDisp.Text = CStr(mocFont.Size)
                    chkTitleBold.Checked = mocFont.Bold
                    chkTitleItalic.Checked = mocFont.Italic
                ElseIf sender.Name = btnDetailDefaultFontSelect.Name Then
                    lblSectionDefaultFont.Text = mocFont.Name
                    lblSectionTitleFontSizeDisp.Text = CStr(mocFont.Size)
                    chkSectionTitleFontBold.Checked = mocFont.Bold
                    chkSectionTitleFontItalic.Checked = mocFont.Italic
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same recursive walk as AddHandler_ColorDialog, for the five font buttons; repeated calls
    ''' likewise stack the handler.
    ''' </summary>
    Private Sub AddHandler_FontDialog(ByVal Container As Control)
        Dim oControl As Control
        Dim oCtrlEvent As New EventHandler(AddressOf FontDialog_OnButtonClick)
        Try
            For Each oControl In Container.Controls
                If TypeOf (oControl) Is Button Then
                    If oControl.Name = btnCommentsFont.Name Or _
                        oControl.Name = btnFootFont.Name Or _
                        oControl.Name = btnHeadFont.Name Or _
                        oControl.Name = btnTitleFont.Name Or _
                        oControl.Name = btnDetailDefaultFontSelect.Name Then
                        AddHandler oControl.Click, oCtrlEvent
                    End If
                End If
                If oControl.Controls.Count <> 0 Then
                    AddHandler_FontDialog(oControl)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' The three change handlers share one guard: while mbHandleEvent is False, as during loading,
    ''' edits are ignored; otherwise each calls ButtonStatus(False, True, False, True) and sets its
    ''' own flag.
    ''' </summary>
    Private Sub ChangesMade_FormControl(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            'mbHandleEvent is False when the form loads
            If mbHandleEvent = False Then Exit Sub
            ButtonStatus(False, True, False, True)
            mbFormControlChangeMade = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    Private Sub ChangesMade_GeneralTab(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            'mbHandleEvent is False when the form loads
            If mbHandleEvent = False Then Exit Sub
            ButtonStatus(False, True, False, True)
            mbGeneralChangeMade = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Outcomes by case: for a new report, or an existing one that is not a master template, the
    ''' buttons are updated and mbDetailChangeMade becomes True; for a master template with
    ''' mbForProgramerUse True the same happens; for any other master template the flag is forced
    ''' False and the buttons are left alone.
    ''' </summary>
    Private Sub ChangesMade_DetailTab(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            'mbHandleEvent is False when the form loads
            If mbHandleEvent = False Then Exit Sub
            'An outline report type signifies that the report is a master template
            'Make sure that the Save buttons are not enabled for a detail template

            If mbNewReport = False Then
                If mocReport.MasterTemplate And mbForProgramerUse Then
                    mbDetailChangeMade = True
                Else
                    If mocReport.MasterTemplate Then
                        mbDetailChangeMade = False
                        Exit Sub
                    End If
                End If

            End If
            ButtonStatus(False, True, False, True)
            mbDetailChangeMade = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Recursively attaches all three change handlers to each text box, label, combo box and check
    ''' box, so one edit raises all three in turn; radio buttons get only the general and detail
    ''' handlers. Labels also listen to BackColorChanged because a color pick changes only a label's
    ''' BackColor.
    ''' </summary>
    Private Sub AddChanges(ByVal Container As Control)
        Dim oControl As Control
        Dim oCtrlEventFormControl As New EventHandler(AddressOf ChangesMade_FormControl)
        Dim oCtrlEventGeneralTab As New EventHandler(AddressOf ChangesMade_GeneralTab)
        Dim oCtrlEventDetailTab As New EventHandler(AddressOf ChangesMade_DetailTab)
        Try
            'mbHandleEvent is False when the form loads
            If mbHandleEvent = False Then Exit Sub
            For Each oControl In Container.Controls
                If TypeOf (oControl) Is TextBox Then
                    AddHandler oControl.TextChanged, oCtrlEventFormControl
                    AddHandler oControl.TextChanged, oCtrlEventGeneralTab
                    AddHandler oControl.TextChanged, oCtrlEventDetailTab
                ElseIf TypeOf (oControl) Is Label Then
                    AddHandler CType(oControl, Label).TextChanged, oCtrlEventFormControl
                    AddHandler CType(oControl, Label).BackColorChanged, oCtrlEventFormControl
                    'Adding to GeneralTab to set mbGeneralChangeMade=True
                    AddHandler CType(oControl, Label).TextChanged, oCtrlEventGeneralTab
                    AddHandler CType(oControl, Label).BackColorChanged, oCtrlEventGeneralTab
                    AddHandler CType(oControl, Label).TextChanged, oCtrlEventDetailTab
                    AddHandler CType(oControl, Label).BackColorChanged, oCtrlEventDetailTab
                ElseIf TypeOf (oControl) Is ComboBox Then
                    AddHandler CType(oControl, ComboBox).TextChanged, oCtrlEventFormControl
                    AddHandler CType(oControl, ComboBox).TextChanged, oCtrlEventGeneralTab
                    AddHandler CType(oControl, ComboBox).TextChanged, oCtrlEventDetailTab
                ElseIf TypeOf (oControl) Is CheckBox Then
                    AddHandler CType(oControl, CheckBox).CheckedChanged, oCtrlEventFormControl
                    AddHandler CType(oControl, CheckBox).CheckedChanged, oCtrlEventGeneralTab
                    AddHandler CType(oControl, CheckBox).CheckedChanged, oCtrlEventDetailTab
                ElseIf TypeOf (oControl) Is RadioButton Then
                    AddHandler CType(oControl, RadioButton).CheckedChanged, oCtrlEventGeneralTab
                    AddHandler CType(oControl, RadioButton).CheckedChanged, oCtrlEventDetailTab
                End If
                ' Recursion reaches controls inside tab pages and panels; as with the dialog
                ' helpers, each call adds the handlers again.
                If oControl.Controls.Count <> 0 Then
                    AddChanges(oControl)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region


End Class
