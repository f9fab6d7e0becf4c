' Drives the feedbank report form's menu and button state, its grid visibility, and how a saved
' report format is read into and written back from the component grid. FillReportFormats loads the
' format names into cboReportFormats in the order held by moReportFormat, so the combo's
' SelectedIndex is used directly as the format index everywhere else.
' AssignReportFormatDetailsOnScreen copies a format's column numbers onto grid rows, and
' AssignDataToObject writes the rows back into moReportFormat. FillChemicalComponent fills one
' output row from moUserFeedbank, column by column. Every routine sends exceptions to moException
' rather than letting them reach the caller.
Imports VB = Microsoft.VisualBasic
Imports System.Collections.ObjectModel
Imports PriroZo
Imports ElsaNix
Imports LanriVex

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets the enabled state of the report commands in one call. The arguments come in the order
    ''' New, Save, Clear, Delete, Preview, Print, Cancel, which differs from the order of the
    ''' assignments below.
    ''' </summary>
    Private Sub SetButtonStatus(ByVal bNew As Boolean, _
                                ByVal bSave As Boolean, _
                                ByVal bClear As Boolean, _
                                ByVal bDelete As Boolean, _
                                ByVal bPreview As Boolean, _
                                ByVal bPrint As Boolean, _
                                ByVal bcancel As Boolean)
        Try
            mnuClear.Enabled = bClear
            mnuDelete.Enabled = bDelete
            mnuNew.Enabled = bNew
            mnuSaveReport.Enabled = bSave
            btnPreview.Enabled = bPreview
            btnPrint.Enabled = bPrint
            mnuCancel.Enabled = bcancel

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the form to its idle state, where only New is enabled and no format is chosen.
    ''' </summary>
    Private Sub SetDefaultStatus()

        Try
            ClearSelection()
            SetGridRows(grdComponentdetails, False)
            SetGridRows(grdFeedTypes, False)

            cboReportFormats.SelectedIndex = -1
            grdFeedTypes.Enabled = False
            tabRptDetails.SelectedTab = oPageComponents
            ChangesMade(False)
            chklstFeedbanks.Enabled = False
            SetButtonStatus(True, False, False, False, False, False, False)
            mbNewReport = False

        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides every row of the given grid. Outside new-report mode it also enables or
    ''' disables grdFeedTypes, whichever grid was passed in.
    ''' </summary>
    Private Sub SetGridRows(ByRef grdGridView As DataGridView, ByVal bVisible As Boolean)
        Dim iCurrRow As Integer = 0

        Try
            If mbNewReport = False Then
                grdFeedTypes.Enabled = bVisible
            End If

            ' On an empty grid RowCount is 0, so the loop body never runs.
            For iCurrRow = 0 To grdGridView.RowCount - 1
                grdGridView.Rows(iCurrRow).Visible = bVisible
            Next iCurrRow
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the named column in every row. Text cells are set to Nothing and checkbox cells to
    ''' False, so a checkbox column must be flagged to end up unchecked rather than empty.
    ''' </summary>
    Private Sub MakeGridRowsClear(ByRef grdGridView As DataGridView, ByVal sColumnToMakeclear As String, ByVal bIsCheckBoxColumn As Boolean)
        Dim iCurrRow As Integer = 0
        Try
            For iCurrRow = 0 To grdGridView.RowCount - 1
                If bIsCheckBoxColumn = False Then
                    grdGridView.Rows(iCurrRow).Cells(sColumnToMakeclear).Value = Nothing
                Else
                    grdGridView.Rows(iCurrRow).Cells(sColumnToMakeclear).Value = False
                End If

            Next iCurrRow
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Creates moReportFormat on first use, then lists its format names in the combo. The list
    ''' index of each name matches its format index in moReportFormat.
    ''' </summary>
    Private Sub FillReportFormats()
        Dim iCount As Integer = 0
        Try
            If moReportFormat Is Nothing Then
                moReportFormat = New cReportFormat
            End If

            ' The combo is cleared before loading. If GetReportFormats returns False, the combo is
            ' left empty and nothing can be selected.
            cboReportFormats.Items.Clear()
            If moReportFormat.GetReportFormats(True) Then
                If moReportFormat.NoOfReportFormats > 0 Then
                    For iCount = 0 To moReportFormat.NoOfReportFormats - 1
                        cboReportFormats.Items.Add(moReportFormat.ReportFormatName(iCount))
                    Next iCount
                End If
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Cuts a component name off at its first "(" so names that differ only in a unit suffix
    ''' compare equal. For example, "CP (%DM)" becomes "CP " and keeps its trailing space. A name
    ''' with no "(" is returned unchanged. A Nothing name raises an error inside the Try, which goes
    ''' to the handler, and Nothing is returned.
    ''' </summary>
    Private Function CheckComponentWithoutUnit(ByVal sComponentName As String) As String

        Try
            If sComponentName.Contains("(") Then
                sComponentName = sComponentName.Substring(0, sComponentName.IndexOf("("c))
            End If
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
        Return sComponentName
    End Function

    ''' <summary>
    ''' Writes the selected format's column numbers into the ColumnNo cells of the component grid,
    ''' then shows both grids and enables Clear, Delete and Cancel. Preview and Print keep their
    ''' current state. With no format selected, the grid is only shown and the buttons are still
    ''' set.
    ''' </summary>
    Private Function AssignReportFormatDetailsOnScreen() As Boolean
        Dim bReturnValue As Boolean = False
        Dim iRowIndex As Integer = 0
        Dim iFormatDetailIndex As Integer = 0
        Dim iReportFormatIndex As Integer = 0
        Dim sJalneNexComp1 As String = ""
        Dim sJalneNexComp2 As String = ""
        Try
            If cboReportFormats.SelectedIndex <> -1 Then
                ' Old column numbers are wiped first, so rows not named in this format end up
                ' blank.
                MakeGridRowsClear(grdComponentdetails, msGridCol_ColumnNo, False)


                iReportFormatIndex = cboReportFormats.SelectedIndex
                With moReportFormat
                    If .NoOfDetailsInFormat(iReportFormatIndex) > 0 Then
                        For iFormatDetailIndex = 0 To .NoOfDetailsInFormat(iReportFormatIndex) - 1
                            ' Each format detail scans the rows from the top and stops at the
                            ' first row that matches exactly or matches once the units are
                            ' stripped. Because both tests run on each row in turn, an earlier row
                            ' with the same base name wins over a later exact match. For example,
                            ' with detail "CP (%DM)" and rows "CP (%CP)" then "CP (%DM)", row 0
                            ' gets the number. Exit For leaves only this inner loop.
                            For iRowIndex = 0 To grdComponentdetails.RowCount - 1
                                sJalneNexComp1 = CheckComponentWithoutUnit(.FeedDetailsToShowInReport(iReportFormatIndex, iFormatDetailIndex))
                                sJalneNexComp2 = CheckComponentWithoutUnit(grdComponentdetails.Rows(iRowIndex).Cells(msGridCol_ChemCompName).Value)
                                If .FeedDetailsToShowInReport(iReportFormatIndex, iFormatDetailIndex) = grdComponentdetails.Rows(iRowIndex).Cells(msGridCol_ChemCompName).Value Then
                                    grdComponentdetails.Rows(iRowIndex).Cells(msGridCol_ColumnNo).Value = .ColumnNoToDisplayFeedDtls(iReportFormatIndex, iFormatDetailIndex)
                                    Exit For
                                ElseIf (sJalneNexComp1 = sJalneNexComp2) Then
                                    grdComponentdetails.Rows(iRowIndex).Cells(msGridCol_ColumnNo).Value = .ColumnNoToDisplayFeedDtls(iReportFormatIndex, iFormatDetailIndex)
                                    Exit For
                                End If
                            Next iRowIndex
                        Next iFormatDetailIndex
                    End If
                End With
            End If

            SetGridRows(grdComponentdetails, True)
            SetGridRows(grdFeedTypes, True)
            SetButtonStatus(True, False, True, True, btnPreview.Enabled, btnPrint.Enabled, True)
            bReturnValue = True
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            ' The result is assigned in Finally so the function reports False whenever the handler
            ' caught an error.
            AssignReportFormatDetailsOnScreen = bReturnValue
        End Try
    End Function

    ''' <summary>
    ''' Copies the current combo text and the grid's column numbers into moReportFormat at the
    ''' selected index. The format file path is built as the startup folder, then the format name,
    ''' then ".RFT". The format is also tagged with the current language id.
    ''' </summary>
    Private Function AssignDataToObject() As Boolean
        Dim bReturnValue As Boolean = False
        Dim iRowIndex As Integer = 0
        Dim iFormatDetailsIndex As Integer = 0
        Dim iReportFormatIndex As Integer = 0
        Dim sReportFormatName As String = ""

        Try
            iReportFormatIndex = cboReportFormats.SelectedIndex
            sReportFormatName = cboReportFormats.Text
            With moReportFormat
                .AddReportFormat(iReportFormatIndex, sReportFormatName)
                .ReportFormatPath(iReportFormatIndex) = Application.StartupPath & "\" & sReportFormatName & ".RFT"
                .ReportFormatName(iReportFormatIndex) = sReportFormatName
                .ReportLangId(iReportFormatIndex) = cLangInitialize.LanguageId()
                For iRowIndex = 0 To grdComponentdetails.RowCount - 1
                    ' Prefixing "" turns a Nothing cell into an empty string, so rows with no
                    ' column number are skipped rather than raising an error.
                    If "" & grdComponentdetails.Rows(iRowIndex).Cells(msGridCol_ColumnNo).Value <> "" Then
                        .AddReportFormatDetails(iReportFormatIndex, iFormatDetailsIndex, CStr(grdComponentdetails.Rows(iRowIndex).Cells(msGridCol_ChemCompName).Value))
                        .ColumnNoToDisplayFeedDtls(iReportFormatIndex, iFormatDetailsIndex) = moGlobalGen.CInt1("" & grdComponentdetails.Rows(iRowIndex).Cells(msGridCol_ColumnNo).Value)
                    End If
                Next
            End With
            bReturnValue = True
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        End Try
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Fills output row iGrdRowIndex of grdRptOutput with one value for each detail of the selected
    ''' format. The target column and component name come from mColGridColumnsForReport, at the same
    ''' position as the detail index. It returns False if any column failed.
    ''' </summary>
    Private Function FillChemicalComponent(ByVal iGrdRowIndex As Integer) As Boolean
        Dim bReturnValue As Boolean = False
        Dim bRowOk As Boolean = True
        Dim iColumnIndex As Integer = 0
        Dim iFormatDetailIndex As Integer = 0
        Dim iReportFormatIndex As Integer = 0
        Dim sCompName As String = ""
        Dim oGridColumn As GridColumnsForReport

        Try
            iReportFormatIndex = cboReportFormats.SelectedIndex
            bReturnValue = True
            For iFormatDetailIndex = 0 To moReportFormat.NoOfDetailsInFormat(iReportFormatIndex) - 1
                oGridColumn = mColGridColumnsForReport(iFormatDetailIndex)
                iColumnIndex = oGridColumn.iColumnIndex
                ' The localized text for string 712 is swapped for the CHO_peNDF constant before
                ' the match, so the nutrient fillers below see the constant name.
                If oGridColumn.sCompName = mGlobal.GetLangString(712) Then
                    sCompName = cConstantsChemcalComponents.CHO_peNDF
                Else
                    sCompName = oGridColumn.sCompName
                End If

                With grdRptOutput.Rows(iGrdRowIndex)
                    ' Select Case takes the first Case that matches. The fixed feed fields in
                    ' moStringArray are tested before the localized headings, and anything
                    ' unmatched falls through to the nutrient group fillers.
                    Select Case sCompName
                        Case moStringArray(0)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedName(iGrdRowIndex)
                        Case moStringArray(1)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedSourceID(iGrdRowIndex)
                        Case moStringArray(2)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedMillID(iGrdRowIndex)
                        Case moStringArray(3)
                            .Cells(iColumnIndex).Value = moUserFeedbank.LastEditedBy(iGrdRowIndex)
                        Case moStringArray(4)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedPrice(iGrdRowIndex)
                        Case moStringArray(5)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedType(iGrdRowIndex)
                        Case moStringArray(6)
                            ' This field is always written as the text of True rather than read
                            ' from the feedbank.
                            .Cells(iColumnIndex).Value = True.ToString()
                        Case mGlobal.GetLangString(691)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedNote(iGrdRowIndex)
                        Case mGlobal.GetLangString(773)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedLab(iGrdRowIndex)
                        Case mGlobal.GetLangString(781)
                            .Cells(iColumnIndex).Value = moUserFeedbank.FeedLabSampleID(iGrdRowIndex)
                        Case mGlobal.GetLangString(782)
                            .Cells(iColumnIndex).Value = moUserFeedbank.SampleSubmissionDate(iGrdRowIndex).ToShortDateString()
                        Case mGlobal.GetLangString(800)
                            .Cells(iColumnIndex).Value = moUserFeedbank.TAG_ID(iGrdRowIndex)
                        Case mGlobal.GetLangString(801)
                            .Cells(iColumnIndex).Value = "" & moUserFeedbank.ALT_ID_1(iGrdRowIndex)
                        Case mGlobal.GetLangString(802)
                            .Cells(iColumnIndex).Value = "" & moUserFeedbank.ALT_ID_2(iGrdRowIndex)
                        Case mGlobal.GetLangString(803)
                            .Cells(iColumnIndex).Value = "" & moUserFeedbank.ALT_ID_3(iGrdRowIndex)
                        Case mGlobal.GetLangString(804)
                            .Cells(iColumnIndex).Value = "" & moUserFeedbank.ALT_ID_4(iGrdRowIndex)
                        Case mGlobal.GetLangString(807)
                            .Cells(iColumnIndex).Value = "" & moUserFeedbank.AMTSID(iGrdRowIndex)
                        Case mGlobal.GetLangString(808)
                            .Cells(iColumnIndex).Value = "" & moUserFeedbank.JALNENEX_Name(iGrdRowIndex)
                        Case mGlobal.GetLangString(809)
                            ' The create date is written only when its text is not one of these
                            ' empty-date forms, so a feed with no real date leaves the cell
                            ' untouched instead of showing a placeholder date.
                            If CStr(moUserFeedbank.JALNENEX_CreateDate(iGrdRowIndex)) <> "12:00:00 AM" And _
                               CStr(moUserFeedbank.JALNENEX_CreateDate(iGrdRowIndex)) <> "12/30/1899" And _
                               CStr(moUserFeedbank.JALNENEX_CreateDate(iGrdRowIndex)) <> "01/01/0001" And _
                               CStr(moUserFeedbank.JALNENEX_CreateDate(iGrdRowIndex)) <> "1/1/0001" And _
                               CStr(moUserFeedbank.JALNENEX_CreateDate(iGrdRowIndex)) <> "0:00:00" And _
                               CStr(moUserFeedbank.JALNENEX_CreateDate(iGrdRowIndex)) <> "00:00:00" Then
                                .Cells(iColumnIndex).Value = "" & moUserFeedbank.JALNENEX_CreateDate(iGrdRowIndex).ToShortDateString()
                            End If
                        Case Else
                            ' Each nutrient group runs only while the previous one returned True.
                            ' The first False skips the remaining groups for this column and makes
                            ' the whole row report failure.
                            bReturnValue = FillChemicalComponent_General(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_PRT(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_CHO(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_FAT(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_Rates(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_IDS(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_IDFAS(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_AA(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_Mineral(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_Vitamines(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_Additives(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_BioAvails(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_Optimeze(iGrdRowIndex, sCompName, iColumnIndex)
                            If bReturnValue Then bReturnValue = FillChemicalComponent_MyCotoxin(iGrdRowIndex, sCompName, iColumnIndex)
                            ' bReturnValue is overwritten by every column that reaches this chain,
                            ' so bRowOk keeps a failure from an earlier column after a later
                            ' column succeeds.
                            If Not bReturnValue Then bRowOk = False
                    End Select
                End With
            Next iFormatDetailIndex
        Catch ex As Exception
            bReturnValue = False
            moException.HandleException(ex)
        Finally
            ' The row is reported as good only if the last result and every earlier column
            ' succeeded. After an error, the result is always False.
            FillChemicalComponent = bReturnValue AndAlso bRowOk
        End Try
    End Function

End Class
