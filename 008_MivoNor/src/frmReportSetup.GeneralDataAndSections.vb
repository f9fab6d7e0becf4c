Option Strict Off
Option Explicit On

Imports PriroZo
Imports PriroZo.mCommonGlobals
Imports System.Drawing.Printing

''' <summary>
''' The pieces of the setup form that the other files call or that its controls raise, written as
''' the later version of the form has them.
''' </summary>
Partial Public Class frmReportSetup

    Private moGlobalGen As New PriroZo.cGlobalGen

    ''' <summary>
    ''' Copies the General tab into mocReport and reports the outcome in mbSetGeneralSettings, which
    ''' each caller checks right after the call before going on to SetSectionDataProperties or a
    ''' save. If validation fails, nothing is copied and the flag is False. If an exception occurs,
    ''' the flag keeps whatever value it had before, and mocReport may be partly updated.
    ''' </summary>
    Private Sub SetGeneralDataProperties()
        Try
            ' Validation runs before any assignment, so an out-of-range entry leaves every report
            ' property as it was.
            If Not ValidateGeneralData() Then
                mbSetGeneralSettings = False
                Exit Sub
            End If
            mocReport.ReportName = txtRpt.Text
            mocReport.ReportType = txtReportType.Text
            mocReport.ReportDescription = txtRptDescription.Text
            mocReport.IsDefault = chkSetDefault.Checked
            ' When neither option is checked, the orientation already in PageSettings is kept.
            If optPortrait.Checked Then
                mocReport.PageSettings.Orientation = EnumPageOrientation.Potrait
            ElseIf optLandScape.Checked Then
                mocReport.PageSettings.Orientation = EnumPageOrientation.Landscape
            End If
            ' These values have already passed CheckMargin, so each one converts to no more than
            ' 5.
            mocReport.PageSettings.LeftMargin = moGlobalGen.CSng1(txtLeft.Text)
            mocReport.PageSettings.RightMargin = moGlobalGen.CSng1(txtRight.Text)
            mocReport.PageSettings.BottomMargin = moGlobalGen.CSng1(txtBottom.Text)
            mocReport.PageSettings.TopMargin = moGlobalGen.CSng1(txtTop.Text)
            ' The location is chosen by matching the shown caption against msNone, msHeader and
            ' msFooter. Text that matches none of them keeps the previous PageNoLocation.
            If cboTitlePages.Text = msNone Then
                mocReport.PageNoLocation = EnumPageNoLocation.None
            ElseIf cboTitlePages.Text = msHeader Then
                mocReport.PageNoLocation = EnumPageNoLocation.Header
            ElseIf cboTitlePages.Text = msFooter Then
                mocReport.PageNoLocation = EnumPageNoLocation.Footer
            End If
            ' Only None and Header are matched here. Any other caption, msFooter included, leaves
            ' DateLocation unchanged.
            If cboDateLoc.Text = msNone Then
                mocReport.DateLocation = EnumDateLocation.None
            ElseIf cboDateLoc.Text = msHeader Then
                mocReport.DateLocation = EnumDateLocation.Header
            End If
            ' The labels hold "" after a cancelled file dialog, so cancelling there clears the
            ' logo path stored here.
            mocReport.LogoFile1.FilePath = lblGraFileDisp.Text
            mocReport.LogoFile2.FilePath = lblGraFileDisp2.Text
            ' The current alignment is passed as the fallback, so an unrecognised caption keeps it
            ' instead of resetting it.
            mocReport.LogoFile1.Alignment = GetAlign(cboGraAlign.Text, mocReport.LogoFile1.Alignment)
            mocReport.LogoFile2.Alignment = GetAlign(cboGraAlign2.Text, mocReport.LogoFile2.Alignment)
            mocReport.LogoWidth = moGlobalGen.CSng1(txtGraMaxWidth.Text)
            mocReport.LogoHeight = moGlobalGen.CSng1(txtGraMaxHeight.Text)
            ' Each call hands SetTextElement one element's controls in a fixed order: text, font
            ' name, size, bold, italic, alignment and colour. Swapping arguments would write one
            ' element's settings into another.
            SetTextElement(mocReport.ReportHeader, txtTitle, lblTitleFontDisp, lblTitleFontSizeDisp, chkTitleBold, chkTitleItalic, cboTitleAlign, lblTitleColorDisp)
            SetTextElement(mocReport.PageHeader, txtHeader, lblHeadFontDisp, lblHeadFontSizeDisp, chkHeadBold, chkHeadItalic, cboHeaderAlign, lblHeadColorDisp)
            SetTextElement(mocReport.PageFooter, txtFooter, lblFootFontDisp, lblFootFontSizeDisp, chkFootBold, chkFootItalic, cboFooterAlign, lblFootColorDisp)
            SetTextElement(mocReport.ReportFooter, txtComments, lblCommentsFont, lblCommentsFontSize, chkCommentsBold, chkCommentsItalic, cboCommentsAlign, lblCommentsColor)
            ' The list holds Letter and A4 (AddPaperSize); another item keeps the current paper.
            Select Case cboPaperSize.SelectedItem
                Case GetLangString(280)
                    mocReport.PageSettings.PageType = PaperKind.Letter
                Case GetLangString(281)
                    mocReport.PageSettings.PageType = PaperKind.A4
            End Select
            ' Reached only after every field has been copied; callers rely on this True to
            ' continue saving.
            mbSetGeneralSettings = True
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills one text element from its controls. The font size goes through CInt1, and the colour
    ''' is read from the colour label's BackColor, because that label shows the chosen colour as its
    ''' background.
    ''' </summary>
    Private Sub SetTextElement(ByVal oElement As cTextElement, ByVal txtText As TextBox, ByVal lblFont As Label, ByVal lblSize As Label, ByVal chkBold As CheckBox, ByVal chkItalic As CheckBox, ByVal cboAlign As ComboBox, ByVal lblColor As Label)
        oElement.Text = txtText.Text
        oElement.Font.Name = lblFont.Text
        oElement.Font.Size = moGlobalGen.CInt1(lblSize.Text)
        oElement.Font.Bold = chkBold.Checked
        oElement.Font.Italic = chkItalic.Checked
        ' The element's current alignment is the fallback, as for the logos above.
        oElement.Align = GetAlign(cboAlign.Text, oElement.Align)
        oElement.Color = lblColor.BackColor
    End Sub

    ''' <summary>
    ''' The alignment whose caption is shown; text that matches none keeps uAlign.
    ''' </summary>
    Private Function GetAlign(ByVal sText As String, ByVal uAlign As Alignments) As Alignments
        ' Comparisons are exact, so the captions must equal msLeft, msCenter and msRight. Example:
        ' msCenter gives CenterAlign, and "" returns uAlign unchanged.
        If sText = msLeft Then Return Alignments.LeftAlign
        If sText = msCenter Then Return Alignments.CenterAlign
        If sText = msRight Then Return Alignments.RightAlign
        Return uAlign
    End Function

    ''' <summary>
    ''' Margins, logo sizes, then logo alignment; the first failure selects its entry.
    ''' </summary>
    Private Function ValidateGeneralData() As Boolean
        ' Remembers which text box failed, so the shared tail below can focus it and select its
        ' text.
        Dim oText As TextBox = Nothing
        ' Checks run in a fixed order: left, right, bottom and top margins, then logo width and
        ' height. Each check shows its own message, and the first failure stops the chain, so only
        ' one message appears. Example: left 6 and right 7 report only the left margin and focus
        ' txtLeft.
        If Not CheckMargin(txtLeft.Text, msLeft) Then
            oText = txtLeft
        ElseIf Not CheckMargin(txtRight.Text, msRight) Then
            oText = txtRight
        ElseIf Not CheckMargin(txtBottom.Text, msBottom) Then
            oText = txtBottom
        ElseIf Not CheckMargin(txtTop.Text, msTop) Then
            oText = txtTop
        ElseIf Not CheckGraSize(txtGraMaxWidth.Text, msWidth) Then
            oText = txtGraMaxWidth
        ElseIf Not CheckGraSize(txtGraMaxHeight.Text, msHeight) Then
            oText = txtGraMaxHeight
        ElseIf Not CheckGraphicsAlign() Then
            MessageBox.Show(GetLangString(101), Text)
            cboGraAlign.Focus()
            Return False
        Else
            Return True
        End If
        ' Reached only when a text box failed. Home followed by Shift+End selects the whole entry,
        ' so typing replaces it.
        oText.Focus()
        SendKeys.Send("{home}+{end}")
        Return False
    End Function

    ''' <summary>
    ''' With a logo set, its size must lie from 0.2 to 2 inches.
    ''' </summary>
    Private Function CheckGraSize(ByVal sText As String, ByVal sGraSize As String) As Boolean
        ' The limits apply only when at least one logo path is set. With both labels empty, any
        ' value passes.
        If lblGraFileDisp.Text <> "" Or lblGraFileDisp2.Text <> "" Then
            ' Both bounds are inclusive. Example: 2 and 0.2 pass, 2.5 fails with the maximum
            ' message, and 0.1 fails with the minimum message.
            If moGlobalGen.CSng1(sText) > 2 Then
                MsgBox(sGraSize & " " & GetLangString(348) & " " & 2)
                Return False
            ElseIf moGlobalGen.CSng1(sText) < 0.2 Then
                MsgBox(sGraSize & " " & GetLangString(411) & " " & 0.2)
                Return False
            End If
        End If
        Return True
    End Function

    Private Function CheckMargin(ByVal sText As String, ByVal sMargin As String) As Boolean
        ' Only the upper bound is tested. Example: 5 passes and 5.01 fails.
        If moGlobalGen.CSng1(sText) > 5 Then
            MsgBox(sMargin & " " & GetLangString(349) & " " & 5)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Two logos must not share an alignment.
    ''' </summary>
    Private Function CheckGraphicsAlign() As Boolean
        ' Fails only when both logo paths are set and both combos show the same caption. Example:
        ' both show Left, so the result is False. With either path empty the result is True,
        ' whatever the combos show.
        Return Not (lblGraFileDisp.Text <> "" And lblGraFileDisp2.Text <> "" And cboGraAlign.Text = cboGraAlign2.Text)
    End Function

    ''' <summary>
    ''' Saves the shown section into mocReport after the general settings pass.
    ''' </summary>
    Private Sub SetSectionDataProperties()
        Dim i As Integer
        Try
            ' Validates the general data again, so a direct call also stops here with
            ' mbSetGeneralSettings False.
            If Not ValidateGeneralData() Then
                mbSetGeneralSettings = False
                Exit Sub
            End If
            ' The section is found by name, not by combo position. The first section whose Name
            ' equals the shown text is saved, and the loop stops there.
            For i = 0 To cmbSections.Items.Count - 1
                ' When the report has no sections at all, the flag is set True without anything
                ' being saved.
                If mocReport.Sections.Count > 0 Then
                    If mocReport.Sections.Item(i).Name = cmbSections.Text Then
                        ' Only a successful SaveSection re-enables section delete and row deletion
                        ' and locks the combo to its list. The detail flag below is cleared
                        ' whether or not the save succeeded.
                        If SaveSection(mocReport.Sections.Item(i)) Then
                            mbSetSectionSettings = True
                            btnSectionDelete.Enabled = True
                            cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
                            grdDetails.AllowUserToDeleteRows = True
                        End If
                        mbDetailChangeMade = False
                        Exit For
                    End If
                Else
                    mbSetSectionSettings = True
                End If
            Next
            ' Cleared even when no section matched the shown name.
            mbNewSectionAdded = False
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The arguments enable, in this order: Copy Report, Save, Delete and Cancel.
    ''' </summary>
    Private Sub ButtonStatus(ByVal bCopyReport As Boolean, ByVal bSave As Boolean, ByVal bDelete As Boolean, ByVal bCancel As Boolean)
        btnCopyReport.Enabled = bCopyReport
        btnSave.Enabled = bSave
        btnDelete.Enabled = bDelete
        btnCancel.Enabled = bCancel
    End Sub

    ''' <summary>
    ''' Clears the three change flags that btnRptLookup_Click tests before it asks whether to save.
    ''' </summary>
    Private Sub SetChangesToFalse()
        mbDetailChangeMade = False
        mbGeneralChangeMade = False
        mbFormControlChangeMade = False
    End Sub

    Private Sub cmbSections_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSections.Click
        Try
            ' With Save disabled there is nothing to save, so the detail flag is cleared and no
            ' prompt follows.
            If btnSave.Enabled = False Then mbDetailChangeMade = False
            ' For a new report, clicking saves the general data and the shown section without
            ' asking. This happens only when the list holds more than the "New Section" entry and
            ' a real section is selected.
            If mbNewReport Then
                If cmbSections.Items.Count > 1 AndAlso cmbSections.SelectedIndex > 0 Then
                    SetGeneralDataProperties()
                    If Not mbSetGeneralSettings Then Exit Sub
                    SetSectionDataProperties()
                End If
            ElseIf mbDetailChangeMade Then
                ' For a saved report with detail changes, the user is asked first. On Yes, general
                ' data and then section data are stored, and each step stops the handler if its
                ' flag comes back False.
                If MsgBox(GetLangString(95) & " " & cmbSections.Text, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    SetGeneralDataProperties()
                    If Not mbSetGeneralSettings Then Exit Sub
                    SetSectionDataProperties()
                    If Not mbSetSectionSettings Then Exit Sub
                    ' Each section is run through ValidateSection. Any section that passes sets
                    ' the flag and re-enables section delete, the list-only combo and row
                    ' deletion.
                    For i As Integer = 0 To mocReport.Sections.Count - 1
                        If mocReport.Sections.Count = 0 Then
                            mbSetSectionSettings = True
                        ElseIf mocReport.Sections.Item(i).ValidateSection Then
                            mbSetSectionSettings = True
                            btnSectionDelete.Enabled = True
                            cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
                            grdDetails.AllowUserToDeleteRows = True
                        End If
                    Next
                Else
                    ' An unsaved new last section is dropped from the list.
                    If mocReport.Sections.Item(mocReport.Sections.Count - 1).Status = ModifyStatus.NEW_RCD Then
                        ' The section is marked instead of removed, so Sections.Count and the
                        ' positions of the other sections stay the same. FillSectionName then
                        ' rebuilds the combo list.
                        mocReport.Sections.Item(mocReport.Sections.Count - 1).Status = ModifyStatus.DEL_RCD
                        FillSectionName()
                    End If
                    ' Index 1 is the first real section, because index 0 is the "New Section"
                    ' entry. btnSectionDelete_Click selects the same index.
                    cmbSections.SelectedIndex = 1
                    ShowSection()
                    mbDetailChangeMade = False
                    mbHandleEvent = False
                    ' Delete is enabled only when this is neither a new report nor programmer use.
                    ' Example: a saved report opened by a normal user gets True, False, True,
                    ' True.
                    ButtonStatus(True, False, Not (mbNewReport Or mbForProgramerUse), True)
                End If
            Else
                mbHandleEvent = False
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Section names take letters, digits and Backspace only.
    ''' </summary>
    Private Sub cmbSections_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbSections.KeyPress
        ' Any other key is replaced with Chr(0), so it is not typed. Example: "a" and "7" are
        ' accepted, while a space or "-" is dropped.
        If Not Char.IsLetterOrDigit(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then e.KeyChar = Chr(0)
    End Sub

    ''' <summary>
    ''' A name typed into the box (SelectedIndex -1) adds a new section, when the form may add one
    ''' and the name is free.
    ''' </summary>
    Private Sub cmbSections_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSections.Leave
        Dim bIsValid As Boolean
        ' Only a programmer on a master template, or a new report, may add a section by typing a
        ' name.
        Dim bMaster As Boolean = mocReport.MasterTemplate And mbForProgramerUse
        ' An empty name or the "New Section" placeholder is cleared and focus is kept in the
        ' combo, so the user must type a real name.
        If cmbSections.Text = "" OrElse cmbSections.Text.Trim = "New Section" Then
            cmbSections.Text = ""
            cmbSections.Focus()
        ElseIf cmbSections.SelectedIndex = -1 Then
            ' Section controls stay disabled unless the typed name is accepted below.
            SetSectionCtrl_Status(False)
            If bMaster Or mbNewReport Then
                ' bIsValid stays False unless this check runs and passes. In every other case
                ' nothing is added and the section controls remain disabled.
                bIsValid = ValidateSectionName(cmbSections.Text)
                If Not bIsValid Then
                    MessageBox.Show(GetLangString(419), Text)
                    ' A programmer on a master template falls back to the section before.
                    If bMaster And miIndex <> 0 Then
                        cmbSections.Text = mocReport.Sections.Item(miIndex - 1).Name
                        ShowSectionDetails(miIndex - 1)
                    Else
                        cmbSections.Text = ""
                        cmbSections.Focus()
                        If bMaster Then SetSectionDefaultValues()
                    End If
                End If
            End If
            If bIsValid Then
                SetSectionCtrl_Status(True)
                btnSectionDelete.Enabled = False
                ' The new section gets both Id and SequenceNo from the raw collection count before
                ' it is added. Sections marked DEL_RCD are included in that count. Example: three
                ' sections in the collection give Id 4 and SequenceNo 4.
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
                ' Row deletion stays off until the new section is saved. SaveSection success in
                ' SetSectionDataProperties or SelectedIndexChanged turns it back on.
                grdDetails.AllowUserToDeleteRows = False
                ' While a new section is unsaved, only Save and Cancel are enabled.
                ButtonStatus(False, True, False, True)
            End If
        End If
    End Sub

    Private Sub cmbSections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSections.SelectedIndexChanged
        Try
            ' The combo index is one ahead of the section position. Elsewhere the form reads
            ' Sections.Item(miIndex - 1) for the shown section, because index 0 is "New Section".
            miIndex = cmbSections.SelectedIndex
            ' And binds tighter than Or, so this reads: new report, or master template with
            ' programmer use.
            If mbNewReport = True Or mocReport.MasterTemplate And mbForProgramerUse Then
                ' When the selection change comes from a save, the pending new section is stored
                ' first. It keeps the status NEW_RCD, so it is still treated as a new record.
                If mbFromSave = True Then
                    SetGeneralDataProperties()
                    If Not mbSetGeneralSettings Then Exit Sub
                    If SaveSection(moNewSection) Then
                        moNewSection.Status = ModifyStatus.NEW_RCD
                        grdDetails.AllowUserToDeleteRows = True
                    End If
                End If
                ' Index 0 is "New Section": blank defaults and a box to type the name in.
                If cmbSections.SelectedIndex <> 0 Then
                    ShowSection()
                    cmbSections.DropDownStyle = ComboBoxStyle.DropDownList
                Else
                    btnSectionDelete.Enabled = False
                    SetSectionDefaultValues()
                    cmbSections.DropDownStyle = ComboBoxStyle.DropDown
                End If
            ElseIf cmbSections.Text <> "" Then
                ShowSection()
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub btnRptLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRptLookup.Click
        Try
            ' With Save disabled, all change flags are cleared, so switching reports asks nothing.
            If btnSave.Enabled = False Then SetChangesToFalse()
            If mbDetailChangeMade Or mbGeneralChangeMade Or mbFormControlChangeMade Then
                If MsgBox(GetLangString(97) & " " & txtRpt.Text, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    SetGeneralDataProperties()
                    If mbSetGeneralSettings = False Then Exit Sub
                    SetSectionDataProperties()
                    If mbSetSectionSettings = False Then Exit Sub
                    ' A failed save shows the report's own message and stays on the current
                    ' report.
                    If Not mocReport.SaveReport() Then
                        MsgBox(mocReport.ErrorMessage)
                        Exit Sub
                    End If
                    ButtonStatus(True, False, True, True)
                End If
                ' The flags are cleared after either answer, so No discards the pending edits.
                SetChangesToFalse()
            End If

            ' The lookup form replaces the name; an empty one means nothing was picked.
            gsSelectedReportName = txtRpt.Text
            ' Using disposes the lookup form once its modal dialog closes. The picked name comes
            ' back only through gsSelectedReportName.
            Using ofrmReportNameLookUp As New frmReportNameLookUp
                ofrmReportNameLookUp.ShowInTaskbar = False
                ofrmReportNameLookUp.ShowDialog()
            End Using
            If gsSelectedReportName = "" Then Exit Sub

            ' ReadReport loads by ReportName, so the picked name must be assigned first.
            mocReport.ReportName = gsSelectedReportName
            If Not mocReport.ReadReport() Then
                MsgBox(mocReport.ErrorMessage)
                Exit Sub
            End If
            ShowReportContent()
            tabReportSetting.SelectedTab = tabGeneral
            ' A master template opened without programmer use gets the restricted controls. Any
            ' other report gets the copy-report controls, and a master template under programmer
            ' use also unlocks the sequence number, section type and row deletion.
            If mocReport.MasterTemplate And Not mbForProgramerUse Then
                ButtonStatus(True, False, True, True)
                CtrlStatus_MasterTemplate()
            Else
                CtrlStatus_ForCopyReport()
                cmbPositionOnRpt.Enabled = True
                If mocReport.MasterTemplate Then
                    lblSectionSeqNo.Visible = True
                    txtSequenceNo.Visible = True
                    grpSectionType.Enabled = True
                    optValueOnNextRow.Enabled = True
                    optValueOnSameRow.Enabled = True
                    grdDetails.AllowUserToDeleteRows = True
                    ButtonStatus(True, False, False, True)
                End If
            End If
            AddChanges(grpLookUp)
            AddChanges(tabGeneral)
            AddChanges(tabDetail)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The chosen picture file, or "" when the dialog is cancelled.
    ''' </summary>
    Private Function OpenFileDialogResult() As String
        ' Preset to "", so both a cancelled dialog and an exception return "".
        OpenFileDialogResult = ""
        Try
            Using oDialog As New OpenFileDialog
                ' The filter pairs a localised description with the pattern list, so only .bmp and
                ' .jpg files are offered.
                oDialog.Filter = GetLangString(347) & "(*.bmp; *.jpg)|*.bmp; *.jpg"
                oDialog.Title = GetLangString(346)
                If oDialog.ShowDialog() = DialogResult.OK Then OpenFileDialogResult = oDialog.FileName
            End Using
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Function

    Private Sub btnGraFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraFile.Click
        ' A cancelled dialog returns "", which clears this logo.
        lblGraFileDisp.Text = OpenFileDialogResult()
    End Sub

    Private Sub btnGraFile2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGraFile2.Click
        lblGraFileDisp2.Text = OpenFileDialogResult()
    End Sub

    Private Sub optValueOnNextRow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optValueOnNextRow.CheckedChanged
        ' CheckedChanged also fires on the option being unchecked, so only the newly checked
        ' option adjusts the widths, and each switch is handled once.
        If optValueOnNextRow.Checked Then SetColumnWidthForSectionOnNewRow()
    End Sub

    Private Sub optValueOnSameRow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optValueOnSameRow.CheckedChanged
        If optValueOnSameRow.Checked Then SetColumnWidthForSectionOnSameRow()
    End Sub

    ''' <summary>
    ''' Header cells of the font columns paint their caption in the lower half only; grdDetails_Paint
    ''' draws the group captions in the upper half.
    ''' </summary>
    Private Sub grdDetails_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs)
        ' Row -1 is the header row. Example: a 41-pixel header moves the caption down by 20 and
        ' gives it 21 pixels. The background is painted over the full cell, and Handled stops the
        ' default painting, which would redraw the caption in the upper half.
        If e.RowIndex = -1 AndAlso e.ColumnIndex >= miColHeadFont Then
            Dim oRect As Rectangle = e.CellBounds
            oRect.Y += oRect.Height \ 2
            oRect.Height -= oRect.Height \ 2
            e.PaintBackground(e.CellBounds, False)
            e.PaintContent(oRect)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Draws the group captions over the upper half of the header cells that CellPainting leaves
    ''' blank. The header group spans miColHeadFont to miColHeadColor, and the detail group spans
    ''' miColDetailFont to miColDetailWidth.
    ''' </summary>
    Private Sub grdDetails_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try
            PaintColumnGroup(e.Graphics, miColHeadFont, miColHeadColor, msColumnHeader)
            PaintColumnGroup(e.Graphics, miColDetailFont, miColDetailWidth, msColumnDetail)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    Private Sub PaintColumnGroup(ByVal oGraphics As Graphics, ByVal iFirstCol As Integer, ByVal iLastCol As Integer, ByVal sCaption As String)
        Dim oRect As Rectangle = Rectangle.Empty
        ' The end column is clamped to the grid's last column. A header cell scrolled fully out of
        ' view gives an empty rectangle and is skipped, so the union covers only the visible part
        ' of the group.
        For iCol As Integer = iFirstCol To Math.Min(iLastCol, grdDetails.ColumnCount - 1)
            Dim oCellRect As Rectangle = grdDetails.GetCellDisplayRectangle(iCol, -1, True)
            If Not oCellRect.IsEmpty Then oRect = If(oRect.IsEmpty, oCellRect, Rectangle.Union(oRect, oCellRect))
        Next
        ' When no column of the group is visible, nothing is drawn.
        If oRect.IsEmpty Then Exit Sub
        ' Integer halving matches CellPainting. Example: a 41-pixel header gives a 20-pixel band,
        ' and cell captions start 20 pixels down.
        oRect.Height = oRect.Height \ 2
        Using oBrush As New SolidBrush(grdDetails.ColumnHeadersDefaultCellStyle.BackColor)
            oGraphics.FillRectangle(oBrush, oRect)
        End Using
        ' Width and height are reduced by 1, so the outline stays inside the filled band.
        oGraphics.DrawRectangle(SystemPens.ControlDark, oRect.X, oRect.Y, oRect.Width - 1, oRect.Height - 1)
        TextRenderer.DrawText(oGraphics, sCaption, grdDetails.ColumnHeadersDefaultCellStyle.Font, oRect, grdDetails.ColumnHeadersDefaultCellStyle.ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

    Private Sub grdDetails_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs)
        ' The group captions span several columns, so the whole grid is invalidated to repaint
        ' them at the new scroll position.
        grdDetails.Invalidate()
    End Sub

    Private Sub grdDetails_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs)
        ' A changed width moves the group edges, so the captions are repainted across their new
        ' span.
        grdDetails.Invalidate()
    End Sub

    Private Sub AddPageNoLocation(ByVal cbo As ComboBox)
        ' Each list entry pairs a caption with an enum value. The combo shows the text property
        ' and returns the enum through SelectedValue.
        FillComboBox(cbo, New ArrayList From {New cPageNoLocation(msNone, EnumPageNoLocation.None), New cPageNoLocation(msHeader, EnumPageNoLocation.Header),
                                              New cPageNoLocation(msFooter, EnumPageNoLocation.Footer)}, "PageNoLocationText", "PageNoLocation")
    End Sub

    Private Sub AddLineSpacing(ByVal cbo As ComboBox)
        FillComboBox(cbo, New ArrayList From {New cLineSpacing(msDefault, EnumLineSpacing.Spacing_Default), New cLineSpacing(msHalfLineSpacing, EnumLineSpacing.Spacing_Half),
                                              New cLineSpacing(msDoubleLineSpacing, EnumLineSpacing.Spacing_Double), New cLineSpacing(msOneHalfLineSpacing, EnumLineSpacing.Spacing_OneAndHalf),
                                              New cLineSpacing(msCustom, EnumLineSpacing.Spacing_Custom)}, "LineSpacingText", "LineSpacing")
    End Sub

    Private Sub AddTableBorderStyle(ByVal cbo As ComboBox)
        ' Bound by property name like the others; this pair type exposes its value as Object.
        FillComboBox(cbo, New ArrayList From {New cTableBorderStyle(msNone, EnumTableBorderStyle.None), New cTableBorderStyle(msBelowHeader, EnumTableBorderStyle.BelowHeader),
                                              New cTableBorderStyle(msTop, EnumTableBorderStyle.Top), New cTableBorderStyle(msTopBottom, EnumTableBorderStyle.TopBottom),
                                              New cTableBorderStyle(msBox, EnumTableBorderStyle.Box), New cTableBorderStyle(msBoxRows, EnumTableBorderStyle.BoxRows),
                                              New cTableBorderStyle(msBoxColumns, EnumTableBorderStyle.BoxColumns), New cTableBorderStyle(msColumns, EnumTableBorderStyle.Columns),
                                              New cTableBorderStyle(msAll, EnumTableBorderStyle.All), New cTableBorderStyle(msTableHeaderFooter, EnumTableBorderStyle.TableHeaderFooter)},
                     "TableBorderStyleText", "TableBorderStyle")
    End Sub

    ''' <summary>
    ''' The combo offers every position, Not Set first; the checked list offers the five real ones.
    ''' </summary>
    Private Sub AddPosOnReport(ByVal cbo As ComboBox)
        ' Builds fresh objects on each call. Not Set is inserted at index 0, so the combo offers
        ' six entries with Not Set first.
        Dim oPosList As New ArrayList(GetPosOnReportItems())
        oPosList.Insert(0, New cPosOnReport(msNotSet, EnumPosOnReport.Notset))
        FillComboBox(cbo, oPosList, "PosOnReportText", "PosOnReport")
    End Sub

    Private Sub AddPosOnReport(ByVal chk As CheckedListBox)
        ' The checked list holds the pair objects themselves and shows only their captions; it has
        ' no value member.
        chk.Items.Clear()
        chk.DisplayMember = "PosOnReportText"
        chk.Items.AddRange(GetPosOnReportItems())
    End Sub

    Private Function GetPosOnReportItems() As Object()
        Return New Object() {New cPosOnReport(msReportHeader, EnumPosOnReport.ReportHeader), New cPosOnReport(msPageHeader, EnumPosOnReport.PageHeader),
                             New cPosOnReport(msReportDetails, EnumPosOnReport.ReportDetail), New cPosOnReport(msPageFooter, EnumPosOnReport.PageFooter),
                             New cPosOnReport(msReportFooter, EnumPosOnReport.ReportFooter)}
    End Function

    ''' <summary>
    ''' The position combo offers only the positions checked in the list (all of them when none is
    ''' checked); uPosOnReport is selected when it is among them.
    ''' </summary>
    Private Sub FillPosOnReport(ByVal uPosOnReport As EnumPosOnReport)
        ' Example: with Report Header and Page Footer checked, the combo offers Not Set, Report
        ' Header and Page Footer. With nothing checked, it offers Not Set and all five positions.
        Dim oPosList As New ArrayList(chkPosOnReport.CheckedItems)
        If oPosList.Count = 0 Then oPosList.AddRange(chkPosOnReport.Items)
        oPosList.Insert(0, New cPosOnReport(msNotSet, EnumPosOnReport.Notset))
        FillComboBox(cmbPositionOnRpt, oPosList, "PosOnReportText", "PosOnReport")
        ' Not Set is always present, so the call from chkPosOnReport_Validated with Notset always
        ' selects it.
        cmbPositionOnRpt.SelectedValue = uPosOnReport
    End Sub

    Private Sub FillComboBox(ByVal cbo As ComboBox, ByVal oList As ArrayList, ByVal sDisplayMember As String, ByVal sValueMember As String)
        ' Binding to the new list replaces any earlier items. DropDownList then keeps the user
        ' from typing a value that is not in the list.
        cbo.DataSource = oList
        cbo.DisplayMember = sDisplayMember
        cbo.ValueMember = sValueMember
        cbo.DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

End Class
