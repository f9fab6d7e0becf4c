' Builds the feedbank report and handles the form's events: creating, saving, deleting and
' cancelling report formats, the feed-type and feedbank selections, tab switching and closing.
' Selection handlers set mbSelectionCriteriaChanged and mbReportFormatChanged. The display tab,
' preview and print paths read these flags to decide whether GetUserFeedbankReportData must reload
' moUserFeedbank. mbHasChanges drives the save prompts on cancel and close. mbNewReport stops the
' format combo handler from loading a format file while a new, unsaved format is being added. Load
' must run InitializeCommonObjects before any grid or list is filled.
#Region "imports statements"
Imports System.IO
Imports ElsaNix
Imports ElsaNix.mEnumerations
Imports LanriVex
#End Region

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Pairs a component name with the index of the grid column that shows it.
    ''' </summary>
    Private Structure GridColumnsForReport
        Dim sCompName As String
        Dim iColumnIndex As Integer

    End Structure

    ''' <summary>
    ''' Saves the current format, reloads feedbank data only when the selection criteria changed,
    ''' then builds moReport section by section. bShowReport True views the report; False prints it.
    ''' Returns False when saving or loading fails or an exception is caught.
    ''' </summary>
    Private Function GenerateReport(ByVal bShowReport As Boolean) As Boolean

        Dim bOK As Boolean = False
        Dim bCriteriaSet As Boolean = False

        Dim l As Integer
        Dim iRowNo As Integer = 0

        Dim oTextElement As New cTextElement
        Dim c As Integer
        Dim iUserFeedbankSelIndex As Integer = 0
        Dim i As Integer = 0

        Dim sValues As String = 0
        Dim oColumn As cColumn


        Try

            ' When the criteria are unchanged, this save result is what the function returns.
            bOK = SaveReportFormat()

            If bOK Then

            End If

            ' Fresh data forces a rebuild, so mbReportGenerated is cleared before loading.
            If mbSelectionCriteriaChanged Then

                mbReportGenerated = False

                bOK = Me.GetUserFeedbankReportData()

                If bOK Then

                    ' An empty result shows a message and leaves bCriteriaSet False, so no report
                    ' is built or printed.
                    If moUserFeedbank.NoOfFeedsInUserFeedBank > 0 Then
                        bCriteriaSet = True
                    Else
                        bCriteriaSet = False
                        MessageBox.Show(GetLangString(534) & vbCr & GetLangString(519), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If


                Else
                    bCriteriaSet = False

                End If

            Else
                ' Unchanged criteria reuse whatever moUserFeedbank already holds from the last
                ' load.
                bCriteriaSet = True

            End If

            If bCriteriaSet Then

                If Not mbReportGenerated Then

                    ' ReportIcon and ReportCaption are set through the class rather than this
                    ' instance, so they are shared by every cReport.
                    moReport = New ElsaNix.cReport
                    moReport.ApplicationName = "JALNENEX"

                    moReport.ReportType = "UserFeedbankRpt"
                    moReport.ShowRTFReport = True
                    moReport.ShowExcelReport = True
                    moReport.ShowPDFReport = True
                    moReport.ViewReport = bShowReport

                    ElsaNix.cReport.ReportIcon = Me.Icon
                    ElsaNix.cReport.ReportCaption = GetLangString(535)

                    ' The steps run in a fixed order: ReadReport, StartReport, then StartSection
                    ' and EndSection for each section, then EndReport. A failure at any step shows
                    ' moReport.ErrorMessage. A failed section ends the loop, but EndReport is
                    ' still called.
                    If moReport.ReadReport Then
                        If moReport.StartReport() Then

                            For l = 0 To moReport.Sections.Count - 1
                                If moReport.StartSection(moReport.Sections(l).Name) Then

                                    Select Case moReport.Sections(l).Type
                                        ' The detail section uses column 0 from the format file as
                                        ' a template. Each further format detail gets a copy of
                                        ' its fonts, alignment, widths and format. Example: with 4
                                        ' details (indexes 0–3), c runs 1 to 3 and adds columns
                                        ' with ColId and OrderNo 2, 3 and 4. Column 0 then takes
                                        ' detail 0 as its header.
                                        Case EnumSectionType.ValueOnNextRow
                                            iUserFeedbankSelIndex = Me.cboReportFormats.SelectedIndex
                                            ' With one detail or none, this loop does not run, and
                                            ' only the template column remains.
                                            For c = 1 To moReportFormat.NoOfDetailsInFormat(iUserFeedbankSelIndex) - 1
                                                oColumn = New cColumn
                                                oColumn.Description = moReportFormat.FeedDetailsToShowInReport(iUserFeedbankSelIndex, c)
                                                oColumn.HeaderText = moReportFormat.FeedDetailsToShowInReport(iUserFeedbankSelIndex, c)
                                                oColumn.ColId = c + 1
                                                oColumn.OrderNo = c + 1
                                                oColumn.ColumnFormat = moReport.CurrentSection.Columns(0).ColumnFormat
                                                oColumn.DetailAlignment = moReport.CurrentSection.Columns(0).DetailAlignment
                                                oColumn.DetailFont = moReport.CurrentSection.Columns(0).DetailFont
                                                oColumn.DetailFontColor = moReport.CurrentSection.Columns(0).DetailFontColor
                                                oColumn.DetailWidth = moReport.CurrentSection.Columns(0).DetailWidth
                                                oColumn.HeaderAlignment = moReport.CurrentSection.Columns(0).HeaderAlignment
                                                oColumn.HeaderFont = moReport.CurrentSection.Columns(0).HeaderFont
                                                oColumn.HeaderFontColor = moReport.CurrentSection.Columns(0).HeaderFontColor
                                                oColumn.Width = moReport.CurrentSection.Columns(0).Width

                                                moReport.CurrentSection.Columns.Add(oColumn)

                                            Next
                                            moReport.CurrentSection.Columns(0).HeaderText = moReportFormat.FeedDetailsToShowInReport(iUserFeedbankSelIndex, 0)
                                            moReport.CurrentSection.Columns(0).Width = "6"

                                            moReport.CurrentSection.Columns(0).DetailAlignment = PriroZo.mCommonGlobals.Alignments.LeftAlign
                                            c = 0
                                            ' Adds one report row per feed.
                                            ' FillChemicalComponent_InReport fills row iRowNo from
                                            ' feed i. The status strip is refreshed on each pass
                                            ' so the progress text is drawn while the loop keeps
                                            ' the UI thread busy.
                                            For i = 0 To moUserFeedbank.NoOfFeedsInUserFeedBank - 1
                                                iRowNo = moReport.CurrentSection.AddRow
                                                Call FillChemicalComponent_InReport(i, iRowNo)

                                                Me.lblStatus.Text = GetLangString(539) & Me.moUserFeedbank.FeedName(i)
                                                oStatusStrip.Refresh()
                                            Next i
                                            Me.lblStatus.Text = ""
                                            oStatusStrip.Refresh()

                                        ' Same-row sections are matched by name. Cell 1 gets the
                                        ' format name or the header/footer text, and
                                        ' SetReportHeaderFooter's flag picks header (True) or
                                        ' footer (False).
                                        Case EnumSectionType.ValueOnSameRow
                                            Select Case moReport.Sections(l).Name
                                                Case msSection_UserFeedbankRptHeader
                                                    ' Adds the text element created at the start of the
                                                    ' method, with no properties set on it here.
                                                    moReport.RenderObjects.Add(oTextElement)
                                                    moReport.CurrentSection.Columns(0).HeaderText = GetLangString(168)
                                                    moReport.CurrentSection.CellValue(1) = cboReportFormats.Text

                                                Case msSection_RptFooter
                                                    moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(False)

                                                Case msSection_RptHeader
                                                    moReport.CurrentSection.CellValue(1) = SetReportHeaderFooter(True)

                                            End Select
                                    End Select
                                    moReport.EndSection()
                                Else
                                    MessageBox.Show(moReport.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit For
                                End If

                            Next l

                            If moReport.EndReport Then
                            Else
                                MessageBox.Show(moReport.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If

                        Else
                            MessageBox.Show(moReport.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If
                    Else
                        MessageBox.Show(moReport.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                Else

                End If

                ' Printing runs whenever the criteria are set, including when no rebuild happened.
                ' In that case the moReport kept from the earlier run is the one printed.
                If Not bShowReport Then
                    moReport.PrintReport()
                End If

            Else

            End If

        Catch ex As Exception
            ' Any exception is passed to moException, and the function reports failure.
            bOK = False
            moException.HandleException(ex)

        Finally
            ' Assigning the function name in Finally makes bOK the return value on every path,
            ' including the Catch path.
            GenerateReport = bOK
        End Try

    End Function


    ''' <summary>
    ''' KeyDown handler attached to the component grid's editing TextBox. It suppresses the
    ''' numeric-keypad decimal key and the Delete key.
    ''' </summary>
    Private Sub CheckKeyISAllowd(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Decimal Or e.KeyCode = Keys.Delete Then
            e.SuppressKeyPress = True
        End If
    End Sub

    ''' <summary>
    ''' With unsaved changes, asks Yes/No/Cancel. Cancel keeps the form open. No closes and
    ''' discards. Yes closes only if SaveReportFormat succeeds, otherwise the form stays open.
    ''' DestroyCommonObjects is called only on the two closing answers of this prompt.
    ''' </summary>
    Private Sub frmFeedbankReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim dlgResult As DialogResult

        If mbHasChanges Then

            dlgResult = DialogResult.OK

            If mbHasChanges Then
                dlgResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel)

                If dlgResult = DialogResult.Cancel Then
                    e.Cancel = True
                ElseIf dlgResult = DialogResult.No Then
                    e.Cancel = False
                    Call DestroyCommonObjects()
                ElseIf dlgResult = DialogResult.Yes Then
                    If SaveReportFormat() Then
                        Call DestroyCommonObjects()
                    Else
                        e.Cancel = True
                    End If
                End If
            Else
                e.Cancel = False
            End If

        Else
            ' With no pending changes, the form closes without the prompt and without calling
            ' DestroyCommonObjects.
            e.Cancel = False

        End If
    End Sub

    ''' <summary>
    ''' InitializeCommonObjects runs outside the Try, so an exception from it is not routed to
    ''' moException.
    ''' </summary>
    Private Sub frmFeedbankReport_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call InitializeCommonObjects()

        Try
            ' Grid columns are added before the grids are configured and filled. The format list
            ' is filled before SetDefaultStatus sets the initial state.
            LoadFromLaguageFile()
            AddColumnsToComponentGrid()
            AddColumnsToFeedTypeGrid()
            SetFormProperties()

            SetChemicalCompGrid()
            FillFeedTypes()
            FillFeedbank()
            FillReportFormats()
            SetDefaultStatus()

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' In the Include column, row 0 works as a select-all box. Clicking any other row clears row 0,
    ''' because rowno is still 0 at that point. Clicking row 0 copies its new state to every row.
    ''' After either case, the criteria are revalidated and the buttons are enabled or disabled to
    ''' match.
    ''' </summary>
    Private Sub grdFeedTypes_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedTypes.CellContentClick
        Dim bChecked As Boolean
        Dim rowno As Integer = 0

        Try
            If Me.grdFeedTypes.Columns(e.ColumnIndex).Name = msGridCol_Include Then
                If e.RowIndex <> 0 Then
                    grdFeedTypes.Rows(rowno).Cells(msGridCol_Include).Value = False
                Else
                    ' EditedFormattedValue is read because the checkbox's new state is not yet
                    ' committed to Value while CellContentClick runs.
                    If Me.grdFeedTypes.CurrentCell.EditedFormattedValue = True Then
                        bChecked = True
                    Else
                        bChecked = False
                    End If

                    For rowno = 0 To grdFeedTypes.RowCount - 1
                        grdFeedTypes.Rows(rowno).Cells(msGridCol_Include).Value = bChecked
                    Next
                End If
                If ValidateSelectionCriteria(False) Then
                    mbSelectionCriteriaChanged = True
                    ' Only the fifth and sixth flags differ between the valid and invalid cases;
                    ' they are True when the criteria are valid.
                    Call SetButtonStatus(True, False, True, True, True, True, True)
                Else
                    Call SetButtonStatus(True, False, True, True, False, False, True)
                End If
            Else
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    Private Sub grdFeedTypes_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdFeedTypes.CellEnter
        ' Sends Tab so focus moves past read-only cells.
        If grdFeedTypes.CurrentCell.ReadOnly Then
            SendKeys.Send("{tab}")
        End If
    End Sub


    ''' <summary>
    ''' Any comparison involving row 0 is marked handled, with SortResult left at 0. Such pairs
    ''' count as equal instead of being compared by cell value.
    ''' </summary>
    Private Sub grdFeedTypes_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles grdFeedTypes.SortCompare
        If e.RowIndex1 = 0 Or e.RowIndex2 = 0 Then
            e.Handled = True
        End If
    End Sub

    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        Dim sInputString As String = ""
        Dim iIndex As Integer = 0
        Dim sMessage As String = ""

        Try

            ' The name is limited to 50 characters. An empty return value adds nothing.
            frmInputBoxDialog.InputBoxCaption = GetLangString(536)
            frmInputBoxDialog.InputBoxTitle = GetLangString(481)
            frmInputBoxDialog.MaxInputLength = 50

            frmInputBoxDialog.ShowDialog()
            sInputString = frmInputBoxDialog.ReturnValue
            ' Setting the default instance to Nothing releases it, so the next use of
            ' frmInputBoxDialog gets a new dialog.
            frmInputBoxDialog = Nothing

            If sInputString = "" Then
            Else
                ' When AddReportFormat returns False, a message naming the input is shown and
                ' nothing else changes.
                If moReportFormat.AddReportFormat(iIndex, sInputString) Then
                    Call MakeGridRowsClear(grdComponentdetails, msGridCol_ColumnNo, False)
                    Call SetDefaultStatus()
                    ' mbNewReport is set before the new name is selected in the combo, so
                    ' cboReportFormats_SelectedIndexChanged skips loading a format file for it.
                    mbNewReport = True
                    Call ChangesMade(True)

                    iIndex = cboReportFormats.Items.Add(sInputString)

                    cboReportFormats.SelectedIndex = iIndex
                    Call SetGridRows(grdComponentdetails, True)
                    Call SetGridRows(grdFeedTypes, True)

                Else
                    sMessage = GetLangString(538) & sInputString & vbCrLf & GetLangString(537)
                    MessageBox.Show(sMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    Private Sub grdComponentdetails_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdComponentdetails.CellEnter
        ' Read-only cells are skipped with Tab, except those in column 0.
        If grdComponentdetails.CurrentCell.ReadOnly Then
            If e.ColumnIndex = 0 Then
            Else
                SendKeys.Send("{tab}")
            End If

        End If
    End Sub

    Private Sub mnuSaveReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSaveReport.Click
        Try
            ' tabRptDetails_Selecting also reads this flag, so the display tab reloads its data
            ' after a save.
            Me.mbReportFormatChanged = True
            SaveReportFormat()

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Ignored while a new format is being added. Otherwise it resolves the selected format's file
    ''' path. An empty path or a missing file clears the component grid and warns. An existing file
    ''' is shown on screen, the feedbank list is enabled, and the display is refreshed when the
    ''' criteria are valid.
    ''' </summary>
    Private Sub cboReportFormats_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboReportFormats.SelectedIndexChanged

        Dim sFilename As String = ""
        Try
            If Not mbNewReport Then
                If cboReportFormats.SelectedIndex <> -1 Then

                    Call SetGridRows(grdComponentdetails, True)
                    Call SetGridRows(grdFeedTypes, True)

                    sFilename = moReportFormat.ReportFormatPath(cboReportFormats.SelectedIndex())

                    If sFilename <> "" Then
                        If File.Exists(sFilename) Then
                            mbReportFormatChanged = True
                            chklstFeedbanks.Enabled = True

                            Call AssignReportFormatDetailsOnScreen()

                            If ValidateSelectionCriteria(False) Then
                                Call AssignReportDataToScreen()
                            End If

                        Else
                            Call MakeGridRowsClear(grdComponentdetails, msGridCol_ColumnNo, False)
                            MessageBox.Show(GetLangString(532) & sFilename, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        End If
                    Else
                        Call MakeGridRowsClear(grdComponentdetails, msGridCol_ColumnNo, False)
                        MessageBox.Show(GetLangString(531), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Else
                    Call MakeGridRowsClear(grdComponentdetails, msGridCol_ColumnNo, False)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' The grid can hand back the same editing TextBox for each edit, so handlers are removed
    ''' before being added again. Otherwise each edit would stack another copy. Removing a handler
    ''' that is not attached does nothing.
    ''' </summary>
    Private Sub grdComponentdetails_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles grdComponentdetails.EditingControlShowing

        Dim txt As TextBox = Nothing

        Try
            If TypeOf e.Control Is TextBox Then
                txt = DirectCast(e.Control, TextBox)
                RemoveHandler txt.KeyPress, AddressOf ChangesDone
                RemoveHandler txt.KeyPress, AddressOf CheckNumericInput
                RemoveHandler txt.KeyDown, AddressOf CheckKeyISAllowd
                AddHandler txt.KeyPress, AddressOf ChangesDone
                AddHandler txt.KeyPress, AddressOf CheckNumericInput
                AddHandler txt.KeyDown, AddressOf CheckKeyISAllowd
            End If


        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Attached to editing keystrokes. Only the first keystroke calls ChangesMade; later ones find
    ''' mbHasChanges already set.
    ''' </summary>
    Private Sub ChangesDone(ByVal Sendor As Object, ByVal e As System.EventArgs)
        Try
            If Not mbHasChanges Then
                Call ChangesMade(True)
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        Finally
        End Try
    End Sub

    Private Sub mnuClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClear.Click
        Dim i As Integer = 0
        Try

            ' Clearing the selection counts as a change, so the user is prompted on cancel or
            ' close.
            Call ClearSelection()
            Me.tabRptDetails.SelectedTab = Me.oPageComponents
            Call ChangesMade(True)

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Cancel on the prompt does nothing. No discards the changes; if the format was new, its saved
    ''' entry is deleted and its name is removed from the combo by the current text. Yes resets the
    ''' form only when the save succeeds.
    ''' </summary>
    Private Sub mnuCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCancel.Click

        Dim dlgResult As DialogResult

        If mbHasChanges Then
            dlgResult = DialogResult.OK

            If mbHasChanges Then
                dlgResult = MessageBox.Show(GetLangString(32), gsMessageBox_Title, MessageBoxButtons.YesNoCancel)

                If dlgResult = DialogResult.Cancel Then
                ElseIf dlgResult = DialogResult.No Then
                    If mbNewReport Then
                        moReportFormat.DeleteReportFormat(Me.cboReportFormats.Text)
                        Me.cboReportFormats.Items.Remove(Me.cboReportFormats.Text)
                    End If
                    Call SetDefaultStatus()
                ElseIf dlgResult = DialogResult.Yes Then
                    If SaveReportFormat() Then
                        Call SetDefaultStatus()
                    Else
                    End If
                End If
            Else
                Call SetDefaultStatus()
            End If
        Else
            Call SetDefaultStatus()

        End If
    End Sub

    Private Sub btnPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPreview.Click
        Try
            ' Both flags are cleared first, so GenerateReport takes the unchanged-criteria path
            ' and uses the data already loaded.
            If AssignReportDataToScreen() Then
                mbSelectionCriteriaChanged = False
                mbReportFormatChanged = False
                Call GenerateReport(True)
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' A valid selection enables the output buttons and marks the criteria changed. The display
    ''' grid is reloaded only while the display tab is showing. If the load fails, the grid is
    ''' cleared and the components tab is shown. An invalid selection also clears the output,
    ''' returns to the components tab and disables those buttons.
    ''' </summary>
    Private Sub chklstFeedbanks_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chklstFeedbanks.SelectedIndexChanged
        Dim bOK As Boolean

        bOK = ValidateSelectionCriteria(False)

        If bOK Then
            Call SetButtonStatus(True, False, True, True, True, True, True)
            Me.mbSelectionCriteriaChanged = True

            If Me.tabRptDetails.SelectedTab Is Me.oPageDisplay Then
                If Me.GetUserFeedbankReportData() Then
                    AssignReportDataToScreen()
                Else
                    Me.grdRptOutput.Rows.Clear()
                    Me.tabRptDetails.SelectedTab = Me.oPageComponents
                End If
            End If
        Else
            Me.tabRptDetails.SelectedTab = Me.oPageComponents
            grdRptOutput.Rows.Clear()
            Call SetButtonStatus(True, False, True, True, False, False, True)
        End If

    End Sub

    ''' <summary>
    ''' Switching to the display tab is cancelled when validation fails or the data cannot be
    ''' loaded. Data is reloaded only when the criteria or the format flag is set; otherwise the
    ''' grid keeps its current contents.
    ''' </summary>
    Private Sub tabRptDetails_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabRptDetails.Selecting
        If e.TabPage Is Me.oPageDisplay Then
            If ValidateSelectionCriteria(True) Then
                If Me.mbSelectionCriteriaChanged Or Me.mbReportFormatChanged Then
                    If Me.GetUserFeedbankReportData() Then
                        AssignReportDataToScreen()
                    Else
                        e.Cancel = True
                    End If
                Else

                End If
            Else
                e.Cancel = True
            End If
        Else

        End If
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        Dim dlgResult As DialogResult

        Try

            dlgResult = MessageBox.Show(GetLangString(540), gsMessageBox_Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

            ' After a successful delete, the combo is refilled and its first entry selected, which
            ' fires cboReportFormats_SelectedIndexChanged to load that format. A failure shows
            ' moReportFormat.ErrorMessage.
            If dlgResult = Windows.Forms.DialogResult.Yes Then
                If moReportFormat.DeleteReportFormat(Me.cboReportFormats.Text) Then
                    Call FillReportFormats()
                    If cboReportFormats.Items.Count > 0 Then
                        Me.cboReportFormats.SelectedIndex = 0
                    End If
                Else
                    MessageBox.Show(moReportFormat.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If

        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' Shows progress raised by moReport and moUserFeedbank. The refresh draws it at once while
    ''' long work keeps the UI thread busy.
    ''' </summary>
    Private Sub moReport_ShowStatus(ByVal sStatus As String) Handles moReport.ShowStatus
        lblStatus.Text = sStatus
        oStatusStrip.Refresh()
    End Sub


    Private Sub moUserFeedbank_DisplayMessage(ByVal sMessage As String) Handles moUserFeedbank.DisplayMessage
        lblStatus.Text = sMessage
        oStatusStrip.Refresh()
    End Sub

    Private Sub frmFeedbankReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' StartPosition only affects where the form is placed when first shown, so setting it here
        ' does not move a form that is already open.
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        Try
            ' Builds the report without viewing it and prints it. Data is reloaded only if the
            ' selection criteria changed since the last load.
            GenerateReport(False)
        Catch ex As Exception
            moException.HandleException(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Sets the form, tab, group and label captions from the language strings.
    ''' </summary>
    Private Sub LoadFromLaguageFile()
        Me.Text = GetLangString(495)
        oPageComponents.Text = GetLangString(971)
        oPageDisplay.Text = GetLangString(972)
        grpReportFormat.Text = GetLangString(973)
        lblSelectRptFormat.Text = GetLangString(974)
        lblSelectFeedbanks.Text = GetLangString(964)
    End Sub

End Class
