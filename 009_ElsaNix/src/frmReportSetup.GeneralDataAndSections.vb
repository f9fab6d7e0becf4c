' Copies the report-setup form's general page (margins, paper size, page-number and date
' placement, two logos, and the four title/header/footer/comment text blocks) into mocReport,
' after range checks on the numeric fields, and drives how sections are picked, named and saved
' through the cmbSections combo. SetGeneralDataProperties and SetSectionDataProperties report
' success through the shared flags mbSetGeneralSettings and mbSetSectionSettings, and the combo
' handlers read those flags after each call before going on. The general data is always applied
' before the section data. The handlers also share miIndex, moNewSection and several dirty flags
' (mbDetailChangeMade, mbHandleEvent, mbNewSectionAdded), which ButtonStatus and SetChangesToFalse
' help keep in step with the buttons.
Option Strict Off
Option Explicit On

Imports ElsaNix.mEnumerations
Imports ElsaNix.mGlobal
Imports ElsaNix.mCrystalFunctions
Imports ElsaNix.mC1Functions
Imports System.Drawing.Printing
Imports C1.C1Report

Imports PriroZo.mCommonGlobals
Imports ElsaNix.mGeneralFunctions


Partial Public Class frmReportSetup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every general-page control into mocReport, but only after ValidateGeneralData passes.
    ''' A failed check sets mbSetGeneralSettings to False and leaves the report untouched. The flag
    ''' becomes True only at the very end, so an exception partway through skips it.
    ''' </summary>
    Private Sub SetGeneralDataProperties()
        Try
            If Not ValidateGeneralData() Then
                mbSetGeneralSettings = False
                Exit Sub
            End If
            mocReport.ReportName = txtRpt.Text
            mocReport.ReportType = txtReportType.Text
            mocReport.ReportDescription = txtRptDescription.Text
            mocReport.IsDefault = chkSetDefault.Checked
            ' If neither option button is checked, Orientation keeps its earlier value. The same
            ' holds for each combo mapping below when its text matches none of the listed
            ' captions.
            If optPortrait.Checked Then
                mocReport.PageSettings.Orientation = EnumPageOrientation.Potrait
            ElseIf optLandScape.Checked Then
                mocReport.PageSettings.Orientation = EnumPageOrientation.Landscape
            End If
            ' Margins pass through moGlobalGen.CSng1. ValidateGeneralData has already checked them
            ' against the upper limit of 5 in CheckMargin.
            mocReport.PageSettings.LeftMargin = moGlobalGen.CSng1(txtLeft.Text)
            mocReport.PageSettings.RightMargin = moGlobalGen.CSng1(txtRight.Text)
            mocReport.PageSettings.BottomMargin = moGlobalGen.CSng1(txtBottom.Text)
            mocReport.PageSettings.TopMargin = moGlobalGen.CSng1(txtTop.Text)
            If cboTitlePages.Text = msNone Then
                mocReport.PageNoLocation = EnumPageNoLocation.None
            ElseIf cboTitlePages.Text = msHeader Then
                mocReport.PageNoLocation = EnumPageNoLocation.Header
            ElseIf cboTitlePages.Text = msFooter Then
                mocReport.PageNoLocation = EnumPageNoLocation.Footer
            End If
            ' Only the None and Header captions are mapped here, so any other text leaves
            ' DateLocation unchanged.
            If cboDateLoc.Text = msNone Then
                mocReport.DateLocation = EnumDateLocation.None
            ElseIf cboDateLoc.Text = msHeader Then
                mocReport.DateLocation = EnumDateLocation.Header
            End If
            ' The logo paths are taken from display labels. An empty label is what CheckGraSize
            ' and CheckGraphicsAlign treat as "no logo".
            mocReport.LogoFile1.FilePath = lblGraFileDisp.Text
            mocReport.LogoFile2.FilePath = lblGraFileDisp2.Text
            If cboGraAlign.Text = msLeft Then
                mocReport.LogoFile1.Alignment = Alignments.LeftAlign
            ElseIf cboGraAlign.Text = msCenter Then
                mocReport.LogoFile1.Alignment = Alignments.CenterAlign
            ElseIf cboGraAlign.Text = msRight Then
                mocReport.LogoFile1.Alignment = Alignments.RightAlign
            End If

            If cboGraAlign2.Text = msLeft Then
                mocReport.LogoFile2.Alignment = Alignments.LeftAlign
            ElseIf cboGraAlign2.Text = msCenter Then
                mocReport.LogoFile2.Alignment = Alignments.CenterAlign
            ElseIf cboGraAlign2.Text = msRight Then
                mocReport.LogoFile2.Alignment = Alignments.RightAlign
            End If
            mocReport.LogoWidth = moGlobalGen.CSng1(txtGraMaxWidth.Text)
            mocReport.LogoHeight = moGlobalGen.CSng1(txtGraMaxHeight.Text)
            mocReport.ReportHeader.Text = txtTitle.Text
            ' Font name and size come from display labels, not editable boxes. The size text is
            ' converted with CInt1, so a size such as "10" becomes 10.
            mocReport.ReportHeader.Font.Name = lblTitleFontDisp.Text
            mocReport.ReportHeader.Font.Size = moGlobalGen.CInt1(lblTitleFontSizeDisp.Text)
            mocReport.ReportHeader.Font.Bold = chkTitleBold.Checked
            mocReport.ReportHeader.Font.Italic = chkTitleItalic.Checked
            If cboTitleAlign.Text = msLeft Then
                mocReport.ReportHeader.Align = Alignments.LeftAlign
            ElseIf cboTitleAlign.Text = msCenter Then
                mocReport.ReportHeader.Align = Alignments.CenterAlign
            ElseIf cboTitleAlign.Text = msRight Then
                mocReport.ReportHeader.Align = Alignments.RightAlign
            End If
            ' The chosen colour is kept as the display label's BackColor, so the label's
            ' background is copied rather than any text.
            mocReport.ReportHeader.Color = lblTitleColorDisp.BackColor
            mocReport.PageHeader.Text = txtHeader.Text
            mocReport.PageHeader.Font.Name = lblHeadFontDisp.Text
            mocReport.PageHeader.Font.Size = moGlobalGen.CInt1(lblHeadFontSizeDisp.Text)
            mocReport.PageHeader.Font.Bold = chkHeadBold.Checked
            mocReport.PageHeader.Font.Italic = chkHeadItalic.Checked
            If cboHeaderAlign.Text = msLeft Then
                mocReport.PageHeader.Align = Alignments.LeftAlign
            ElseIf cboHeaderAlign.Text = msCenter Then
                mocReport.PageHeader.Align = Alignments.CenterAlign
            ElseIf cboHeaderAlign.Text = msRight Then
                mocReport.PageHeader.Align = Alignments.RightAlign
            End If
            mocReport.PageHeader.Color = lblHeadColorDisp.BackColor
            mocReport.PageFooter.Text = txtFooter.Text
            mocReport.PageFooter.Font.Name = lblFootFontDisp.Text
            mocReport.PageFooter.Font.Size = moGlobalGen.CInt1(lblFootFontSizeDisp.Text)
            mocReport.PageFooter.Font.Bold = chkFootBold.Checked
            mocReport.PageFooter.Font.Italic = chkFootItalic.Checked
            If cboFooterAlign.Text = msLeft Then
                mocReport.PageFooter.Align = Alignments.LeftAlign
            ElseIf cboFooterAlign.Text = msCenter Then
                mocReport.PageFooter.Align = Alignments.CenterAlign
            ElseIf cboFooterAlign.Text = msRight Then
                mocReport.PageFooter.Align = Alignments.RightAlign
            End If
            mocReport.PageFooter.Color = lblFootColorDisp.BackColor
            mocReport.ReportFooter.Text = txtComments.Text
            mocReport.ReportFooter.Font.Name = lblCommentsFont.Text
            mocReport.ReportFooter.Font.Size = moGlobalGen.CInt1(lblCommentsFontSize.Text)
            mocReport.ReportFooter.Font.Bold = chkCommentsBold.Checked
            mocReport.ReportFooter.Font.Italic = chkCommentsItalic.Checked
            If cboCommentsAlign.Text = msLeft Then
                mocReport.ReportFooter.Align = Alignments.LeftAlign
            ElseIf cboCommentsAlign.Text = msCenter Then
                mocReport.ReportFooter.Align = Alignments.CenterAlign
            ElseIf cboCommentsAlign.Text = msRight Then
                mocReport.ReportFooter.Align = Alignments.RightAlign
            End If
            mocReport.ReportFooter.Color = lblCommentsColor.BackColor
            ' The selected item is compared with localized captions fetched by number from
            ' GetLangString. Option Strict Off lets the Object item be compared with the strings.
            ' An unmatched or empty selection leaves PageType as it was.
            Select Case cboPaperSize.SelectedItem
                Case GetLangString(280)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_Letter
                Case GetLangString(281)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_A4
                Case GetLangString(423)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_A3
                Case GetLangString(424)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_B4_JIS
                Case GetLangString(425)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_B5_JIS
                Case GetLangString(426)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_Envelope
                Case GetLangString(427)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_MonarchEnvelope
                Case GetLangString(428)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_Executive
                Case GetLangString(429)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_Legal
                Case GetLangString(430)
                    mocReport.PageSettings.PageType = EnumPaperSize.PaperSize_Tabloid
            End Select
            mbSetGeneralSettings = True

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the fields in a fixed order (left, right, bottom, top margin, then logo width and
    ''' height, then logo alignment) and stops at the first failure. Only the final Else returns
    ''' True. The failing branches fall through to End Function, so the function returns the Boolean
    ''' default False.
    ''' </summary>
    Private Function ValidateGeneralData() As Boolean
        Dim bRetVal As Boolean = False
        If Not CheckMargin(txtLeft.Text, msLeft) Then
            txtLeft.Focus()
            ' Home followed by Shift+End selects the whole text of the box that just got focus, so
            ' the user can retype the rejected value at once.
            SendKeys.Send("{home}+{end}")
            bRetVal = False
        ElseIf Not CheckMargin(txtRight.Text, msRight) Then
            txtRight.Focus()
            SendKeys.Send("{home}+{end}")
            bRetVal = False
        ElseIf Not CheckMargin(txtBottom.Text, msBottom) Then
            txtBottom.Focus()
            SendKeys.Send("{home}+{end}")
            bRetVal = False
        ElseIf Not CheckMargin(txtTop.Text, msTop) Then
            txtTop.Focus()
            SendKeys.Send("{home}+{end}")
            bRetVal = False
        ElseIf Not CheckGraSize(txtGraMaxWidth.Text, msWidth) Then
            txtGraMaxWidth.Focus()
            SendKeys.Send("{home}+{end}")
            bRetVal = False
        ElseIf Not CheckGraSize(txtGraMaxHeight.Text, msHeight) Then
            txtGraMaxHeight.Focus()
            SendKeys.Send("{home}+{end}")
            bRetVal = False
        ElseIf Not CheckGraphicsAlign() Then
            bRetVal = False
            ' The localized message is shown with the form's own caption as the dialog title, and
            ' focus then moves to the first logo's alignment combo.
            MessageBox.Show(GetLangString(101), Text)
            cboGraAlign.Focus()
        Else
            bRetVal = True
            Return bRetVal
        End If
    End Function

    ''' <summary>
    ''' Logo size limits apply only when at least one logo file is set; otherwise any value passes.
    ''' Valid values run from 0.2 to 2 inclusive. For example, 2.5 fails the upper check, 0.1 fails
    ''' the lower check and 1 passes. sGraSize is only the field caption used in the message.
    ''' </summary>
    Private Function CheckGraSize(ByVal sText As String, ByVal sGraSize As String) As Boolean
        Dim bRetVal As Boolean = False
        If lblGraFileDisp.Text <> "" Or lblGraFileDisp2.Text <> "" Then
            If moGlobalGen.CSng1(sText) > 2 Then
                MsgBox(sGraSize & " " & GetLangString(348) & " " & 2)
                bRetVal = False
                ' Exit Function here returns the default False, the same result as the explicit
                ' Return in the next branch.
                Exit Function
            ElseIf moGlobalGen.CSng1(sText) < 0.2 Then
                MsgBox(sGraSize & " " & GetLangString(411) & " " & 0.2)
                bRetVal = False
                Return bRetVal
            Else
                bRetVal = True
            End If
        Else
            bRetVal = True
        End If
        Return bRetVal
    End Function

    ''' <summary>
    ''' A margin passes when its converted value is at most 5. For example, "5" passes and "5.1"
    ''' shows the limit message. Exit Function then returns the default False.
    ''' </summary>
    Private Function CheckMargin(ByVal sText As String, ByVal sMargin As String) As Boolean
        Dim bRetVal As Boolean = False
        If moGlobalGen.CSng1(sText) > 5 Then
            MsgBox(sMargin & " " & GetLangString(349) & " " & 5)
            bRetVal = False
            Exit Function
        Else
            bRetVal = True
            Return bRetVal
        End If
    End Function

    ''' <summary>
    ''' The two logos may not share an alignment: the check fails only when both file labels are
    ''' non-empty and both alignment combos show the same text. With one logo or none, it passes.
    ''' </summary>
    Private Function CheckGraphicsAlign() As Boolean
        Try
            CheckGraphicsAlign = True
            If lblGraFileDisp.Text <> "" And lblGraFileDisp2.Text <> "" Then
                If cboGraAlign.Text = cboGraAlign2.Text Then
                    CheckGraphicsAlign = False
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Repeats the general validation, then finds the section in mocReport.Sections whose Name
    ''' equals the combo text and passes it to SaveSection. A successful save locks the combo to
    ''' list-only and re-enables section deletion and grid row deletion.
    ''' </summary>
    Private Sub SetSectionDataProperties()
        Try
            If Not ValidateGeneralData() Then
                mbSetGeneralSettings = False
                Exit Sub
            End If
            Dim i As Integer
            Dim iTempSequenceNo As Integer
            iTempSequenceNo = miSequenceNo
            For i = 0 To cmbSections.Items.Count - 1
                ' With no sections in the report there is nothing to save, so the step counts as
                ' done for every loop pass.
                If mocReport.Sections.Count > 0 Then
                    If mocReport.Sections.Item(i).Name = cmbSections.Text Then
                        If SaveSection(mocReport.Sections.Item(i)) Then
                            mbSetSectionSettings = True
                            btnSectionDelete.Enabled = True
                            cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
                            grdDetails.AllowUserToDeleteRows = True
                        End If
                        ' The detail dirty flag is cleared once the matching section is found,
                        ' whether or not SaveSection succeeded.
                        mbDetailChangeMade = False
                        Exit For
                    End If
                Else
                    mbSetSectionSettings = True
                End If
            Next
            mbNewSectionAdded = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the two check-box states to one of four font styles. For example, bold True with italic
    ''' False gives Bold, and both False gives Regular.
    ''' </summary>
    Private Function SetStyleString(ByVal bBold As Boolean, ByVal bItalic As Boolean) As EnumFontStyle
        Try
            If bBold = True And bItalic = True Then
               Return EnumFontStyle.BoldItalic
            ElseIf bBold = True And bItalic = False Then
               Return EnumFontStyle.Bold
            ElseIf bBold = False And bItalic = True Then
               Return EnumFontStyle.Italic
            Else
              Return EnumFontStyle.Regular
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Sets the four main buttons together, so each caller states the whole button pattern for its
    ''' state in one call.
    ''' </summary>
    Private Sub ButtonStatus(ByVal bCopyReport As Boolean, ByVal bSave As Boolean, ByVal bDelete As Boolean, ByVal bCancel As Boolean)
        Try
            btnCopyReport.Enabled = bCopyReport
            btnSave.Enabled = bSave
            btnDelete.Enabled = bDelete
            btnCancel.Enabled = bCancel
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Before the user leaves the current section, pending edits are either saved or thrown away. A
    ''' disabled Save button means there is nothing to keep, so the dirty flag is cleared first.
    ''' </summary>
    Private Sub cmbSections_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSections.Click
        Try
            Dim i As Integer
            If btnSave.Enabled = False Then
                mbDetailChangeMade = False
            End If
            ' For a new report, saving happens only when the combo holds more than one item and
            ' something past index 0 is selected. Index 0 is the entry that SelectedIndexChanged
            ' resets to default values.
            If mbNewReport Then
                If cmbSections.Items.Count > 1 Then
                    If cmbSections.SelectedIndex > 0 Then
                        SetGeneralDataProperties()
                        If Not mbSetGeneralSettings Then Exit Sub
                        SetSectionDataProperties()
                        If Not mbSetSectionSettings Then Exit Sub
                    Else : Exit Sub
                    End If
                Else : Exit Sub
                End If

            Else : If mbDetailChangeMade Then
                    ' Asks with the localized prompt plus the section name. Yes saves the general
                    ' and section data and then re-validates every section. No discards the
                    ' change.
                    If MsgBox(GetLangString(95) & " " & cmbSections.Text, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        SetGeneralDataProperties()
                        If Not mbSetGeneralSettings Then Exit Sub
                        SetSectionDataProperties()
                        If Not mbSetSectionSettings Then Exit Sub
                        For i = 0 To mocReport.Sections.Count - 1
                            If mocReport.Sections.Count > 0 Then
                                If mocReport.Sections.Item(i).ValidateSection = True Then
                                    mbSetSectionSettings = True
                                    btnSectionDelete.Enabled = True
                                    cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
                                    grdDetails.AllowUserToDeleteRows = True
                                End If
                            Else
                                mbSetSectionSettings = True
                            End If
                        Next
                    Else
                        ' On No, a section still marked NEW_RCD at the end of the collection is
                        ' flagged DEL_RCD and the name list is rebuilt, so the unsaved section
                        ' drops out.
                        If mocReport.Sections.Item(mocReport.Sections.Count - 1).Status = ModifyStatus.NEW_RCD Then
                            mocReport.Sections.Item(mocReport.Sections.Count - 1).Status = ModifyStatus.DEL_RCD
                            FillSectionName()
                        End If
                        cmbSections.SelectedIndex = 1
                        ShowSection()
                        mbDetailChangeMade = False
                        mbHandleEvent = False
                        ' This branch runs only when mbNewReport is False, so Delete stays
                        ' disabled only in programmer mode.
                        If mbNewReport = True Or mbForProgramerUse Then
                            ButtonStatus(True, False, False, True)
                        Else : ButtonStatus(True, False, True, True)
                        End If
                    End If
                Else : mbHandleEvent = False
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Section names typed into the combo are limited to letters, digits and Backspace (code 8).
    ''' Any other key is replaced with Chr(0), so it inserts no character.
    ''' </summary>
    Private Sub cmbSections_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles cmbSections.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If Not Char.IsLetterOrDigit(eventArgs.KeyChar) Then
            If KeyAscii = 8 Then
            Else : eventArgs.KeyChar = Chr(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' When the user leaves the combo, typed text that is not in the list (SelectedIndex -1) is
    ''' treated as the name of a new section. The placeholder "New Section" and empty text are
    ''' cleared, and focus goes back to the combo.
    ''' </summary>
    Private Sub cmbSections_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSections.Leave
        Dim bIsValid As Boolean
        Dim iIndex As Integer = cmbSections.SelectedIndex
        If cmbSections.Text <> "" Then
            If cmbSections.Text.Trim <> "New Section" Then
                If iIndex = -1 Then
                    SetSectionCtrl_Status(False)
                    ' Only the master template in programmer mode, or a new report, may create a
                    ' section. In any other mode bIsValid stays False, so the name is not added
                    ' and section controls stay disabled.
                    If mocReport.MasterTemplate And mbForProgramerUse Then
                        If ValidateSectionName(cmbSections.Text) Then
                            bIsValid = True
                        Else : MessageBox.Show(GetLangString(419), Text)
                            ' When the name is rejected, the combo goes back to the section shown
                            ' before. miIndex comes from SelectedIndexChanged, and index 0 has no
                            ' section, so the name is cleared instead.
                            If miIndex = 0 Then
                                cmbSections.Focus()
                                cmbSections.Text = ""
                                SetSectionDefaultValues()
                            Else : cmbSections.Text = mocReport.Sections.Item(miIndex - 1).Name
                                ShowSectionDetails(miIndex - 1)
                            End If
                        End If
                    ElseIf mbNewReport Then
                        If ValidateSectionName(cmbSections.Text) Then
                            bIsValid = True
                        Else : MessageBox.Show(GetLangString(419), Text)
                            cmbSections.Text = ""
                            cmbSections.Focus()
                        End If
                    End If
                    If bIsValid Then
                        SetSectionCtrl_Status(True)
                        btnSectionDelete.Enabled = False
                        ' The new section is added to the combo and to mocReport.Sections, with Id
                        ' and SequenceNo one past the current count. For example, with 3 sections
                        ' it gets Id 4 and SequenceNo 4.
                        cmbSections.Items.Add(cmbSections.Text)
                        mbHandleEvent = True
                        miSectionIndex = miSectionIndex + 1
                        moNewSection = New cSection()
                        SetSectionDefaultValues()
                        moNewSection.Id = mocReport.Sections.Count + 1
                        moNewSection.Name = cmbSections.Text
                        moNewSection.Status = ModifyStatus.NEW_RCD
                        moNewSection.SequenceNo = mocReport.Sections.Count + 1
                        mbNewSectionAdded = True
                        mocReport.Sections.Add(moNewSection)
                        txtSequenceNo.ReadOnly = False
                        mbDetailChangeMade = True
                        ' Grid row deletion and every button except Save and Cancel stay off until
                        ' the new section is saved or discarded.
                        grdDetails.AllowUserToDeleteRows = False
                        mbDetailChangeMade = True
                        ButtonStatus(False, True, False, True)
                    End If
                End If
            Else
                cmbSections.Text = ""
                cmbSections.Focus()
            End If
        Else
            ' This path is reached only with empty text, so the inner test fails and the combo is
            ' just cleared and refocused.
            If cmbSections.Text <> "" Then
                If mocReport.Sections.Count > 1 Then
                    mocReport.Sections.Item(miIndex).Name = cmbSections.Text
                    ShowSectionDetails(miIndex)
                End If
            Else
                cmbSections.Text = ""
                cmbSections.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the selected index in miIndex, which the Leave and Click handlers use later.
    ''' </summary>
    Private Sub cmbSections_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbSections.SelectedIndexChanged
        Try
            miIndex = cmbSections.SelectedIndex
            ' And binds tighter than Or, so this branch runs for a new report, or for the master
            ' template in programmer mode.
            If mbNewReport = True Or mocReport.MasterTemplate And mbForProgramerUse Then
                ' When the change comes from a save, the pending general data and moNewSection are
                ' saved first. The section is then marked NEW_RCD again.
                If mbFromSave = True Then
                    SetGeneralDataProperties()
                    If Not mbSetGeneralSettings Then Exit Sub
                    If SaveSection(moNewSection) Then
                        moNewSection.Status = ModifyStatus.NEW_RCD
                        grdDetails.AllowUserToDeleteRows = True
                    End If
                End If
                ' Index 0 resets the section fields and leaves the combo editable so a new name
                ' can be typed. Any other index shows that section and locks the combo to
                ' list-only.
                If cmbSections.SelectedIndex <> 0 Then
                    ShowSection()
                    cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
                Else
                    btnSectionDelete.Enabled = False
                    SetSectionDefaultValues()
                    cmbSections.DropDownStyle = ComboBoxStyle.DropDown
                End If
            Else
                If cmbSections.Text <> "" Then
                    ShowSection()
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the three dirty flags that track unsaved detail, general and form-control changes.
    ''' </summary>
    Private Sub SetChangesToFalse()
        mbDetailChangeMade = False
        mbGeneralChangeMade = False
        mbFormControlChangeMade = False
    End Sub

End Class
