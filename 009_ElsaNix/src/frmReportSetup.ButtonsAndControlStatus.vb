' Handles the buttons of the report setup form and switches its controls between editable,
' read-only and lookup-only layouts. Report data goes through mocReport: lookup and copy call
' ReadReport and then ShowReportContent, while save and the lookup's save prompt first copy form
' values into it with SetGeneralDataProperties and SetSectionDataProperties, checking
' mbSetGeneralSettings and mbSetSectionSettings after each step. The flags mbGeneralChangeMade,
' mbDetailChangeMade and mbFormControlChangeMade decide whether leaving a report asks to save, and
' SetChangesToFalse resets them after each save or discard. Several CtrlStatus routines call
' ButtonStatus themselves, so when a caller makes another ButtonStatus call afterwards, the later
' call wins. Option Strict Off lets the dialog handlers read sender.Name late-bound from a plain
' Object.
Option Strict Off
Option Explicit On

Partial Public Class frmReportSetup
#Region "Load Data"

    ''' <summary>
    ''' Offers to save unsaved edits, opens the report lookup dialog modally, then loads and shows
    ''' the chosen report. The control layout depends on whether the report is a master template and
    ''' on mbForProgramerUse.
    ''' </summary>
    Private Sub btnRptLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRptLookup.Click
        Dim sModelessMessage As String
        Dim ofrmReportNameLookUp As New frmReportNameLookUp

        Try
            ' With Save disabled there is nothing to save, so stale change flags are cleared here
            ' and the save prompt below is skipped.
            If btnSave.Enabled = False Then
                SetChangesToFalse()
            End If

            ' Any one of the three flags triggers the prompt. On Yes the form values are copied
            ' into mocReport in two steps, and if either step reports failure through its flag the
            ' whole lookup is abandoned with the current report left on screen. A failed
            ' SaveReport also stops here after showing its error. On No the edits are discarded by
            ' clearing the flags.
            If mbDetailChangeMade = True Or mbGeneralChangeMade = True Or mbFormControlChangeMade = True Then
                sModelessMessage = GetLangString(97) & " " & txtRpt.Text
                Select Case MsgBox(sModelessMessage, MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                        SetGeneralDataProperties()
                        If mbSetGeneralSettings = False Then
                            Exit Sub
                        End If
                        SetSectionDataProperties()
                        If mbSetSectionSettings = False Then
                            Exit Sub
                        End If
                        If mocReport.SaveReport() = True Then
                            ButtonStatus(True, False, True, True)
                            SetChangesToFalse()
                        Else
                            MsgBox(mocReport.ErrorMessage)
                            Exit Sub
                        End If
                    Case Else
                        SetChangesToFalse()
                End Select
            End If

            ' gsSelectedReportName carries the name between this form and the lookup dialog. It is
            ' seeded with the current report, and whatever it holds after the dialog closes is
            ' loaded. An empty value loads nothing and leaves the form as it was.
            gsSelectedReportName = txtRpt.Text

            ofrmReportNameLookUp.ShowInTaskbar = False
            ofrmReportNameLookUp.ShowDialog()
            ofrmReportNameLookUp.Dispose()
            ofrmReportNameLookUp = Nothing

            If gsSelectedReportName <> "" Then
                mocReport.ReportName = gsSelectedReportName    ' restore object name property

                ' ReadReport fills mocReport for the chosen name. Only on success are the controls
                ' refreshed and the General tab brought to the front; otherwise the error is shown
                ' and the old controls stay.
                If mocReport.ReadReport() Then
                    ShowReportContent()
                    tabReportSetting.SelectedTab = tabGeneral
                    If mocReport.MasterTemplate Then
                        ' A master template opened normally ends read-only. The ButtonStatus call
                        ' here is overridden by the one inside CtrlStatus_MasterTemplate, which
                        ' runs last.
                        If mbForProgramerUse = False Then
                            ButtonStatus(True, False, True, True)
                            CtrlStatus_MasterTemplate()
                            AddChanges(grpLookUp)
                            AddChanges(tabGeneral)
                            AddChanges(tabDetail)
                        Else
                            CtrlStatus_ForCopyReport()
                            cmbPositionOnRpt.Enabled = True
                            lblSectionSeqNo.Visible = True
                            txtSequenceNo.Visible = True
                            grpSectionType.Enabled = True
                            optValueOnNextRow.Enabled = True
                            optValueOnSameRow.Enabled = True
                            AddChanges(grpLookUp)
                            AddChanges(tabGeneral)
                            AddChanges(tabDetail)
                            grdDetails.AllowUserToDeleteRows = True
                            ButtonStatus(True, False, False, True)
                        End If


                    Else
                        ' An ordinary report gets the same editable layout used after a copy, plus
                        ' the position combo.
                        cmbPositionOnRpt.Enabled = True
                        ' display report
                        CtrlStatus_ForCopyReport()
                        AddChanges(grpLookUp)
                        AddChanges(tabGeneral)
                        AddChanges(tabDetail)
                    End If
                Else
                    MsgBox(mocReport.ErrorMessage)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub


#End Region

#Region "Save Data"

    ''' <summary>
    ''' Shows an open-file dialog limited to .bmp and .jpg files and returns the chosen path. It
    ''' returns an empty string when nothing was chosen or an exception was handled.
    ''' </summary>
    Private Function OpenFileDialogResult() As String
        Dim OpenFileDialog As New OpenFileDialog
        OpenFileDialogResult = ""
        Dim sbuff As String

        Try
            sbuff = ""
            With OpenFileDialog
                .Filter = GetLangString(347) & "(*.bmp; *.jpg)|*.bmp; *.jpg"
                .Title = GetLangString(346)
                .ShowDialog()

                If .CheckPathExists Or .CheckFileExists Then
                    If .FileName <> "" Then
                        sbuff = .FileName
                    Else
                        sbuff = ""      ' cancel button clicked 
                    End If
                End If


            End With
            OpenFileDialog = Nothing
            OpenFileDialogResult = sbuff
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Function

    ''' <summary>
    ''' Both picture buttons share one file dialog, and each writes the result to its own label. A
    ''' cancelled dialog returns an empty string, which blanks that label.
    ''' </summary>
    Private Sub btnGraFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraFile.Click
        lblGraFileDisp.Text = OpenFileDialogResult()
    End Sub
    Private Sub btnGraFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraFile2.Click
        lblGraFileDisp2.Text = OpenFileDialogResult()
    End Sub

    ''' <summary>
    ''' Saves the form into mocReport: a new report is added with AddReport, and an existing one is
    ''' updated with SaveReport. Both paths first copy form values into mocReport and return without
    ''' saving or any message when either copy step sets its success flag to False.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim ocReport As New cReport

        Try
            ' for ocReport variable, copy by reference,i.e. must work
            ' "mocReport = ocReport" doesn't work here (temporary sol)
            If mbNewReport Then

                SetGeneralDataProperties()
                If mbSetGeneralSettings = False Then
                    Exit Sub
                End If
                SetSectionDataProperties()
                If mbSetSectionSettings = False Then
                    Exit Sub
                End If

                ' When ValidateReportData fails, nothing is added. The section view is refreshed
                ' and the section combo moves to the index equal to Sections.Count.
                If ValidateReportData() Then
                    ' mbFromSave is set before AddReport and is not reset anywhere in this
                    ' routine.
                    mbFromSave = True
                    If mocReport.AddReport() Then
                        btnSave.Enabled = False
                        txtReportType.Enabled = False
                        ' Once added, the report is no longer new: Save and the type box are
                        ' locked. mbForProgramerUse is also set, so a later lookup of a master
                        ' template opens it in the editable programmer layout.
                        mbNewReport = False
                        ' After these assignments mocReport refers to the report object that was
                        ' just added. Its ReportType is set again and ReadReport reloads it before
                        ' the change flags are cleared.
                        ocReport = mocReport
                        mocReport = Nothing
                        mocReport = New cReport
                        mocReport = ocReport
                        mocReport.ReportType = ocReport.ReportType
                        mocReport.ReadReport()

                        mbForProgramerUse = True

                        SetChangesToFalse()

                        ' Index 1 is selected and the section is shown so the form displays a
                        ' section of the saved report.
                        cmbSections.SelectedIndex = 1
                        ShowSection()
                    Else
                        System.Windows.Forms.MessageBox.Show(mocReport.ErrorMessage, MyBase.Text)
                    End If
                Else
                    ShowSection()
                    cmbSections.SelectedIndex = mocReport.Sections.Count
                End If

            Else

                SetGeneralDataProperties()
                If mbSetGeneralSettings = False Then
                    Exit Sub
                End If
                SetSectionDataProperties()
                If mbSetSectionSettings = False Then
                    Exit Sub
                End If

                If ValidateReportData() Then
                    If mocReport.SaveReport() Then
                        ' IsDefault is read after the save; when it is set, the global
                        ' gbActiveTemplateChanged signals that the active template changed.
                        If mocReport.IsDefault Then
                            gbActiveTemplateChanged = True
                        End If
                        SetChangesToFalse()

                        cmbSections.SelectedIndex = 1

                        ShowSection()

                        ' Master templates keep the restricted button set after saving and other
                        ' reports the fuller one, matching the layouts chosen on lookup.
                        If mocReport.MasterTemplate Then
                            ButtonStatus(True, False, False, True)
                        Else
                            ButtonStatus(True, False, True, True)
                        End If


                    Else
                        MsgBox(mocReport.ErrorMessage)
                    End If
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Cancel only closes the form; this routine neither saves nor prompts about pending edits.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Call Me.Close()
    End Sub

#End Region

#Region "Copy Report & Delete Report"

    ''' <summary>
    ''' Asks for a name and copies the current report under it with CopyReport. It then loads the
    ''' copy and switches to the editable copy layout.
    ''' </summary>
    Private Sub btnCopyReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyReport.Click

        Dim sNewName As String
        Dim sOldRptName As String


        Try
            sOldRptName = txtRpt.Text

            sNewName = InputBox(GetLangString(345) & " " & txtRpt.Text, GetLangString(228), "", -1, -1)
            ' Only non-blank names are length-checked, and the length counts any surrounding
            ' spaces. A name of 26 characters or more is refused with a message and nothing is
            ' copied; 25 passes. A blank name is not stopped here and goes to CopyReport, whose
            ' return value decides the outcome.
            If sNewName.Trim <> "" Then
                If sNewName.Length > 25 Then
                    Call MessageBox.Show(GetLangString(422), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If mocReport.CopyReport(sOldRptName, sNewName) Then
                ' On success the copy becomes the current report: its name replaces txtRpt and is
                ' put into mocReport before ReadReport. If the copy cannot be read back, the
                ' restricted button set is shown along with the error.
                txtRpt.Text = sNewName
                If txtRpt.Text <> "" Then

                    mocReport.ReportName = txtRpt.Text    ' restore object name property

                    If mocReport.ReadReport() Then
                        ButtonStatus(True, False, True, True)
                        CtrlStatus_ForCopyReport()
                        ShowReportContent()
                    Else
                        ButtonStatus(True, False, False, True)
                        MsgBox(mocReport.ErrorMessage)
                    End If

                End If
            Else
                MsgBox(mocReport.ErrorMessage)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub

#End Region

#Region "SetControlStatus"

    ''' <summary>
    ''' Sets the layout used at form load and after a delete. With bEnableCtrl True the description,
    ''' default box and tabs are editable and lookup is off; with False only lookup is available.
    ''' The type box is editable only for a new report and the name box never is. The section delete
    ''' button is hidden either way.
    ''' </summary>
    Private Sub CtrlStatus_FormLoad(ByVal bEnableCtrl As Boolean)
        ' bEnableCtrl: true = enable white-background ctrl; false = disable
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

            ButtonStatus(False, False, False, True)

        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Applies bFlag to the General tab's page layout, picture and text-block controls in one pass.
    ''' Each of the four text blocks (title, header, footer, comments) gets the same set of font,
    ''' size, colour, style and alignment controls.
    ''' </summary>
    Private Sub CtrlStatus_MasterTemplateGeneralTab(ByVal bFlag As Boolean)
        ' bFlag: true = enable white-background ctrl; false = disable 
        ' for master template, read only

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
            lblGraFileDisp2.Enabled = bFlag     ' second picture
            cboGraAlign.Enabled = bFlag
            cboGraAlign2.Enabled = bFlag        ' second picture
            btnGraFile.Enabled = bFlag
            btnGraFile2.Enabled = bFlag         ' second picture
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
    ''' Applies bFlag to the Detail tab's section controls, with two fixed exceptions whatever bFlag
    ''' is. The new-page box is always unchecked, and the section-count box is always disabled.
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
    ''' Read-only layout for a master template. The tab control stays enabled so its pages can still
    ''' be browsed, while the controls inside both tabs are disabled. The default checkbox and
    ''' lookup stay usable, and the buttons end as (True, False, False, True).
    ''' </summary>
    Private Sub CtrlStatus_MasterTemplate()
        ' if master rpt, disable all white-background ctrls
        ' user should be able to set default template(master rpt too) 
        ' not new rpt button and rts
        Try
            '21 nov: add for default setting 
            chkSetDefault.Enabled = True

            btnRptLookup.Enabled = True
            txtReportType.Enabled = False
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

    ''' <summary>
    ''' Deletes the current report after a yes/no prompt. A master template is ignored: the handler
    ''' returns without any message.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim sDelMsg As String


        Try
            If mocReport.MasterTemplate Then
                Exit Sub

            Else
                sDelMsg = GetLangString(237) & Space(1) & "?"
                Select Case MsgBox(sDelMsg, MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                        If mocReport.DeleteReport() = True Then
                            ' IsDefault is checked on the report just deleted, so deleting the
                            ' default report raises gbActiveTemplateChanged. The form is then
                            ' cleared and returned to the lookup-only layout, because
                            ' CtrlStatus_FormLoad(False) disables the fields and enables lookup.
                            If mocReport.IsDefault Then
                                gbActiveTemplateChanged = True
                            End If
                            ClearAll()
                            CtrlStatus_FormLoad(False)
                        Else
                            MsgBox(mocReport.ErrorMessage)
                        End If


                    Case Else
                End Select
            End If


        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub


#End Region

#Region "Grid: Details"

    ''' <summary>
    ''' Replacing KeyChar with ChrW(0) discards the typed character. The second test applies
    ''' whenever no earlier handler has set Handled, which starts as False, so each character typed
    ''' into txtNoCols is dropped.
    ''' </summary>
    Private Sub txtNoCols_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtNoCols.KeyPress
        Try
            If mbDeleteKeyDown Then
                e.KeyChar = ChrW(0)
            End If
            If e.Handled = False Then
                e.KeyChar = ChrW(0)
            End If

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "ComboBox: Section Title Line Spacing"

    ''' <summary>
    ''' Only the entry matching msCustom unlocks the custom spacing box. Any other entry clears the
    ''' box and locks it again, so an old custom value is not kept.
    ''' </summary>
    Private Sub cboLineSpacing_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLineSpacing.SelectedIndexChanged
        Try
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


#End Region

#Region "Copy Report Setup"

    ''' <summary>
    ''' Editable layout shared by copied reports and by ordinary reports opened from the lookup.
    ''' Name and type stay locked, while description, default flag, lookup and both tabs are
    ''' enabled. The two CopyReport tab routines set the tab contents, and the buttons end as (True,
    ''' False, True, True) unless the caller overrides them afterwards.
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

#End Region

#Region "Color & Font Dialog"

    ''' <summary>
    ''' Shared click handler for the five colour buttons. ColorDialogResult is passed moColor, and
    ''' when it returns True the colour in moColor is painted onto the label paired with the
    ''' clicking button. The button is matched by control name.
    ''' </summary>
    Private Sub ColorDialog_OnButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)

        Try
            If ColorDialogResult(moColor) = True Then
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
    ''' Walks the control tree under Container depth-first and attaches the colour handler to the
    ''' five colour buttons by name. It recurses into any control that has children, such as panels
    ''' or tab pages. Each call adds another subscription, so running it twice over the same tree
    ''' would open the dialog twice per click.
    ''' </summary>
    Private Sub AddHandler_ColorDialog(ByVal Container As System.Windows.Forms.Control)

        ' Color Dialog Button Click Event Handler
        Dim oEventHandler As EventHandler = New System.EventHandler(AddressOf ColorDialog_OnButtonClick)
        Dim r As System.Windows.Forms.Control

        Try
            For Each r In Container.Controls
                If TypeOf r Is Button Then
                    If r.Name = btnCommentsColor.Name Or r.Name = btnFootColor.Name Or r.Name = btnHeadColor.Name Or r.Name = btnSectionTitleColor.Name Or r.Name = btnTitleColor.Name Then
                        AddHandler r.Click, oEventHandler
                    End If

                End If
                If r.Controls.Count <> 0 Then
                    AddHandler_ColorDialog(r)
                End If
            Next
        Catch ex As Exception
            moException.HandleException(ex)
        End Try

    End Sub
#End Region

#Region "Font Dialog Procedures"
    ''' <summary>
    ''' Shared click handler for the five font buttons. It first loads mocFont from the label and
    ''' checkboxes paired with the clicked button, so the dialog opens on the current settings. Only
    ''' if SelectFont returns True is the result copied back, with the size going in through
    ''' moGlobalGen.CInt1 and coming out through CStr.
    ''' </summary>
    Private Sub FontDialog_OnButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If sender.Name = btnCommentsFont.Name Then
                mocFont.Name = lblCommentsFont.Text
                mocFont.Size = moGlobalGen.CInt1(lblCommentsFontSize.Text)
                mocFont.Bold = chkCommentsBold.Checked
                mocFont.Italic = chkCommentsItalic.Checked

            ElseIf sender.Name = btnFootFont.Name Then
                mocFont.Name = lblFootFontDisp.Text
                mocFont.Size = moGlobalGen.CInt1(lblFootFontSizeDisp.Text)
                mocFont.Bold = chkFootBold.Checked
                mocFont.Italic = chkFootItalic.Checked

            ElseIf sender.Name = btnHeadFont.Name Then
                mocFont.Name = lblHeadFontDisp.Text
                mocFont.Size = moGlobalGen.CInt1(lblHeadFontSizeDisp.Text)
                mocFont.Bold = chkHeadBold.Checked
                mocFont.Italic = chkHeadItalic.Checked

            ElseIf sender.Name = btnTitleFont.Name Then

                mocFont.Name = lblTitleFontDisp.Text
                mocFont.Size = moGlobalGen.CInt1(lblTitleFontSizeDisp.Text)
                mocFont.Bold = chkTitleBold.Checked
                mocFont.Italic = chkTitleItalic.Checked

            ElseIf sender.Name = btnDetailDefaultFontSelect.Name Then
                ' The section font button pairs lblSectionDefaultFont with the section title size
                ' label and bold and italic boxes.
                mocFont.Name = lblSectionDefaultFont.Text
                mocFont.Size = moGlobalGen.CInt1(lblSectionTitleFontSizeDisp.Text)
                mocFont.Bold = chkSectionTitleFontBold.Checked
                mocFont.Italic = chkSectionTitleFontItalic.Checked

            End If
            If mocFont.SelectFont Then
                If sender.Name = btnCommentsFont.Name Then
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
    ''' Same recursive walk as AddHandler_ColorDialog, wiring the five font buttons to
    ''' FontDialog_OnButtonClick. Like that routine, it must run once per tree to avoid duplicate
    ''' dialogs.
    ''' </summary>
    Private Sub AddHandler_FontDialog(ByVal Container As System.Windows.Forms.Control)

        Dim oEventHandler As EventHandler = New System.EventHandler(AddressOf FontDialog_OnButtonClick)
        Dim r As System.Windows.Forms.Control
        Try
            For Each r In Container.Controls
                If TypeOf r Is Button Then
                    If r.Name = btnCommentsFont.Name Or r.Name = btnFootFont.Name Or r.Name = btnHeadFont.Name Or r.Name = btnTitleFont.Name Or r.Name = btnDetailDefaultFontSelect.Name Then
                        AddHandler r.Click, oEventHandler
                    End If

                End If
                If r.Controls.Count <> 0 Then
                    AddHandler_FontDialog(r)
                End If
            Next

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

#End Region

#Region "Form Control Events"
    ''' <summary>
    ''' This handler has no Handles clause, so it runs only for controls it has been attached to
    ''' with AddHandler. It does nothing while mbHandleEvent is False. Otherwise it sets the buttons
    ''' to (False, True, False, True) and marks a form-control change, which makes the next lookup
    ''' ask to save.
    ''' </summary>
    Private Sub ChangesMade_FormControl(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' moved the setting of changes from here to method AddChanges()
            ' note:  due to controls like list and combo, need to allow both 
            '        keyup and click events, however both (if handled here) seem
            '		 to be handling the same change, therefore redundancy

            If mbHandleEvent = False Then Exit Sub

            ButtonStatus(False, True, False, True)

            mbFormControlChangeMade = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
#End Region

End Class
