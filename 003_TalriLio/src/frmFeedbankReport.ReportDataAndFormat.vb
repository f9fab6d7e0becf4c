' Builds and lays out the feedbank report on this form, and saves the report format being edited.
' AssignReportDataToScreen drives the flow: when the selection changed it calls
' GetUserFeedbankReportData, which validates the chosen feedbanks and feed types and loads
' matching feeds into moUserFeedbank. When the report format changed it rebuilds the grid columns
' from moReportFormat and maps each matched column to a component name in
' mColGridColumnsForReport. It then refills one row per feed. The flags mbSelectionCriteriaChanged
' and mbReportFormatChanged control which of these steps run, and they are cleared only after a
' successful pass.
#Region "Option Explicits"

Option Explicit On
Option Strict Off

#End Region

Imports System.Collections.ObjectModel
Imports PriroZo
Imports LanriVex

Partial Public Class frmFeedbankReport
    Inherits System.Windows.Forms.Form

#Region "Feild Scope Variable Declaration"
    
#End Region

#Region "Form Functionality"

#Region "Form Functionality Functions And Subroutines"

    ''' <summary>
    ''' Records whether the format has unsaved edits and locks the selection side while it does:
    ''' with bFlag True the format combo, the feedbank list and the feed-type grid are all disabled,
    ''' so the report inputs cannot change under pending edits; False re-enables them.
    ''' </summary>
    Private Sub ChangesMade(ByVal bFlag As Boolean)

        mbHasChanges = bFlag
        SetButtonStatus(Not bFlag, bFlag, Not bFlag, Not bFlag, False, False, True)

        cboReportFormats.Enabled = Not bFlag
        If bFlag Then
            chklstFeedbanks.Enabled = False
            grdFeedTypes.Enabled = False
        Else
            chklstFeedbanks.Enabled = True
            grdFeedTypes.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when validation passes, GetFeedDetails succeeds and at least one feed was
    ''' found. A validation failure returns False with no message here, because
    ''' ValidateSelectionCriteria(True) has already shown one.
    ''' </summary>
    Private Function GetUserFeedbankReportData() As Boolean

        Dim bResult As Boolean
        bResult = False
        Dim iLoop As Integer
        iLoop = 0

        Dim dtFeeds As DataTable = Nothing

        Dim drFeedRow As DataRow
        drFeedRow = Nothing

        Dim dtFeedBanksList As DataTable = Nothing

        Try

            If ValidateSelectionCriteria(True) Then
                moUserFeedbank = New cFeed_UserFeedBank

                ' An explicit feed-type table is built only when the first row's Include box is
                ' unchecked; otherwise dtFeeds stays Nothing and is handed to FeedTypesToGetFeed
                ' as Nothing.
                If grdFeedTypes.Rows(0).Cells(msGridCol_Include).FormattedValue = False Then
                    dtFeeds = New DataTable
                    dtFeeds.Columns.Add(New DataColumn(msGridCol_FeedType))
                    For iLoop = 0 To grdFeedTypes.RowCount - 1
                        If grdFeedTypes.Rows(iLoop).Cells(msGridCol_Include).FormattedValue = True Then
                            drFeedRow = dtFeeds.NewRow()

                            ' Translates the localized name shown in the grid into a fixed
                            ' upper-case key, so the lookup does not depend on the UI language. A
                            ' checked row that matches none of these names is still added, with
                            ' its first column left unset.
                            If grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(813)) Then
                                drFeedRow(0) = "COMPOSITE"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(870)) Then
                                drFeedRow(0) = "ADDITIVE"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(871)) Then
                                drFeedRow(0) = "AMINO ACID"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(872)) Then
                                drFeedRow(0) = "ANIMAL PROTEIN"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(885)) Then
                                drFeedRow(0) = "CALF LIQUID FEED"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(873)) Then
                                drFeedRow(0) = "COMMERCIAL FAT"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(874)) Then
                                drFeedRow(0) = "COMMERCIAL MIN/VIT"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(875)) Then
                                drFeedRow(0) = "COMMERCIAL PROTEIN"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(876)) Then
                                drFeedRow(0) = "ENERGY"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(104)) Then
                                drFeedRow(0) = "FAT"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(877)) Then
                                drFeedRow(0) = "GRAIN TYPE FORAGE"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(878)) Then
                                drFeedRow(0) = "HAY CROP FORAGE"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(879)) Then
                                drFeedRow(0) = "MIN/VIT"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(880)) Then
                                drFeedRow(0) = "PLANT PROTEIN"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(881)) Then
                                drFeedRow(0) = "TROPICAL ENERGY"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(882)) Then
                                drFeedRow(0) = "TROPICAL GRAIN FORAGE"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(883)) Then
                                drFeedRow(0) = "TROPICAL HAY CROP FORAGE"
                            ElseIf grdFeedTypes.Rows(iLoop).Cells(msGridCol_FeedType).Value.Equals(mGlobal.GetLangString(884)) Then
                                drFeedRow(0) = "TROPICAL PROTEIN"
                            End If

                            dtFeeds.Rows.Add(drFeedRow)
                        End If
                    Next
                End If

                ' Each checked feedbank becomes one row in the "Feedbank" column, using the item's
                ' ToString. Validation has already required at least one checked item, so this
                ' table is always built when this point is reached.
                If chklstFeedbanks.CheckedItems.Count > 0 Then
                    dtFeedBanksList = New DataTable
                    dtFeedBanksList.Columns.Add(New DataColumn("Feedbank"))
                    For iLoop = 0 To chklstFeedbanks.CheckedItems.Count - 1
                        drFeedRow = dtFeedBanksList.NewRow()
                        drFeedRow.Item("Feedbank") = chklstFeedbanks.CheckedItems(iLoop).ToString
                        dtFeedBanksList.Rows.Add(drFeedRow)
                    Next
                End If
                moUserFeedbank = New cFeed_UserFeedBank
                With moUserFeedbank

                    .FeedbanksToGetFeeds = dtFeedBanksList
                    .FeedTypesToGetFeed = dtFeeds

                    ' If GetFeedDetails returns False, the result stays False and no message is
                    ' shown; a message is shown only when the fetch succeeds but yields zero
                    ' feeds.
                    If .GetFeedDetails() Then
                        If .NoOfFeedsInUserFeedBank > 0 Then
                            bResult = True
                        Else
                            bResult = False
                            MessageBox.Show(GetLangString(534), gsMessageBox_Title,
                                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If


                End With

            End If

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            ' The result is assigned in Finally, so an exception, after HandleException, still
            ' returns False.
            dtFeeds = Nothing
            dtFeedBanksList = Nothing
            GetUserFeedbankReportData = bResult
        End Try

    End Function

    ''' <summary>
    ''' Runs two checks in order: at least one feedbank checked, then at least one feed-type row
    ''' with Include ticked. When a check fails, sMsg holds the text for that check, and with
    ''' bShowMessage False the check is silent.
    ''' </summary>
    Private Function ValidateSelectionCriteria(ByVal bShowMessage As Boolean) As Boolean

        Dim bResult As Boolean
        bResult = False
        Dim sMsg As String
        sMsg = ""
        Dim iLoop As Integer
        iLoop = 0

        Try
            If chklstFeedbanks.CheckedItems.Count > 0 Then
                bResult = True
            Else
                sMsg = mGlobal.GetLangString(529)
                bResult = False
            End If
            If bResult Then
                ' Reset so that only the Include scan below decides the result of the second
                ' check.
                bResult = False

                If Not grdFeedTypes.CurrentCell Is Nothing Then
                    If grdFeedTypes.CurrentCell.IsInEditMode Then
                        ' A checkbox click is held in the cell's edit state until committed;
                        ' committing first makes the latest click count when FormattedValue is
                        ' read below.
                        grdFeedTypes.CommitEdit(DataGridViewDataErrorContexts.Commit)
                        grdFeedTypes.EndEdit()
                    End If
                End If

                For iLoop = 0 To grdFeedTypes.RowCount - 1
                    If grdFeedTypes.Rows(iLoop).Cells(msGridCol_Include).FormattedValue = True Then
                        bResult = True
                        Exit For
                    End If
                Next
                If Not bResult Then
                    sMsg = mGlobal.GetLangString(530)
                End If
            End If
            If bShowMessage Then
                If Not bResult Then
                    MessageBox.Show(sMsg, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            ValidateSelectionCriteria = bResult
        End Try

    End Function

    ''' <summary>
    ''' Returns True after a full pass. If the data fetch fails, Exit Function still runs Finally,
    ''' which returns False, and both change flags stay set, so the next call fetches again.
    ''' </summary>
    Private Function AssignReportDataToScreen() As Boolean
        Dim bReturn As Boolean
        bReturn = False
        Dim iRowIndex As Integer
        iRowIndex = 0

        Dim iColIndex As Integer
        iColIndex = 0
        Dim aColName() As String
        Dim sComponentName As String
        sComponentName = ""
        Dim iRptFormatId As Integer
        iRptFormatId = 0
        Dim sColName As String
        sColName = ""

        Dim bDataLoad As Boolean
        bDataLoad = False
        Dim bIsFeedGet As Boolean
        Try
            ' Example: when only the format changed, the existing moUserFeedbank is reused; the
            ' columns are rebuilt and every row is refilled without a new fetch.
            If mbSelectionCriteriaChanged Then
                bIsFeedGet = GetUserFeedbankReportData()
                If bIsFeedGet Then
                    bDataLoad = True
                Else
                    Exit Function
                End If

            Else
                bDataLoad = True
            End If

            If bDataLoad Then
                If mbReportFormatChanged Then

                    mColGridColumnsForReport = New Collection(Of GridColumnsForReport)()

                    grdRptOutput.Columns.Clear()
                    grdRptOutput.Rows.Clear()

                    AddColumnsToOutputGrid()
                    mColGridColumnsForReport.Clear()
                    iRptFormatId = cboReportFormats.SelectedIndex

                    ' Matches each detail in the format to the first grid column whose header
                    ' equals it. AddColumnsToOutputGrid created those headers from the same
                    ' details, so each detail finds a column. Because of Exit For, duplicate
                    ' detail names map to the same first column.
                    For iCounter1 As Integer = 0 To moReportFormat.NoOfDetailsInFormat(iRptFormatId) - 1

                        For iColIndex = 0 To grdRptOutput.ColumnCount - 1
                            sColName = moReportFormat.FeedDetailsToShowInReport(iRptFormatId, iCounter1)
                            If grdRptOutput.Columns(iColIndex).HeaderText = sColName Then
                                ' Names not found in moStringArray are cut to a component name.
                                ' With three or more space-separated words, the first two words
                                ' are kept, e.g. "Crude Protein %DM" gives "Crude Protein", unless
                                ' the first word is the yeast constant, in which case only that
                                ' word is kept. Two words or fewer keep the first word. Names
                                ' found in moStringArray are kept whole.
                                If Array.IndexOf(moStringArray, sColName) = -1 Then
                                    aColName = Split(sColName, Space(1))
                                    If Not aColName Is Nothing Then
                                        If aColName.Length > 2 Then
                                            If Not aColName(0) = cConstantsChemcalComponents.ADDITIVES_Yeast Then
                                                sComponentName = aColName(0) & Space(1) & aColName(1)
                                            Else
                                                sComponentName = aColName(0)
                                            End If
                                        Else
                                            sComponentName = aColName(0)
                                        End If
                                    End If
                                Else
                                    sComponentName = sColName
                                End If
                                
                                
                                Dim oCompsForRpt As New GridColumnsForReport
                                oCompsForRpt.iColumnIndex = iColIndex
                                oCompsForRpt.sCompName = sComponentName
                                mColGridColumnsForReport.Add(oCompsForRpt)
                                ' Only columns matched to a format detail receive the numeric
                                ' display format.
                                grdRptOutput.Columns(iColIndex).DefaultCellStyle.Format = msNumberFormat

                                Exit For
                            End If

                        Next

                    Next

                End If

                If mbReportFormatChanged Or mbSelectionCriteriaChanged Then
                    grdRptOutput.Rows.Clear()

                    ' Setting RowCount creates exactly one blank row per feed in moUserFeedbank.
                    ' Each of these row indexes is then passed to FillChemicalComponent.
                    grdRptOutput.RowCount = moUserFeedbank.NoOfFeedsInUserFeedBank

                    For iRowIndex = 0 To grdRptOutput.RowCount - 1


                        FillChemicalComponent(iRowIndex)

                    Next

                    ApplyColorSettings(grdRptOutput)

                End If
                ' Clearing both flags makes the next call with no changes skip both the column
                ' rebuild and the row refill and simply return True.
                mbReportFormatChanged = False
                mbSelectionCriteriaChanged = False

                bReturn = True
            Else
                Exit Function
            End If


        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            AssignReportDataToScreen = bReturn

        End Try

    End Function

    ''' <summary>
    ''' Adds one read-only, auto-sized text column per detail of the selected format, with the
    ''' detail text as its header. When nothing is selected (SelectedIndex -1), format 0 is used.
    ''' The row-related grid permissions are fixed here as well.
    ''' </summary>
    Private Sub AddColumnsToOutputGrid()
        Dim bResult As Boolean
        Dim iRptFormatId As Integer
        iRptFormatId = 0
        Dim iCounter As Integer
        iCounter = 0
        Dim oColumn As DataGridViewTextBoxColumn = Nothing
        bResult = False
        Dim sColName As String
        sColName = ""
        Try
            If cboReportFormats.SelectedIndex <> -1 Then
                iRptFormatId = cboReportFormats.SelectedIndex
            End If

            With moReportFormat
                For iCounter = 0 To .NoOfDetailsInFormat(iRptFormatId) - 1
                    sColName = .FeedDetailsToShowInReport(iRptFormatId, iCounter)

                    oColumn = New DataGridViewTextBoxColumn

                    oColumn.HeaderText = .FeedDetailsToShowInReport(iRptFormatId, iCounter)
                    oColumn.ReadOnly = True
                    oColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    grdRptOutput.Columns.Add(oColumn)

                Next
            End With


            grdRptOutput.AllowUserToResizeColumns = True
            grdRptOutput.AllowUserToDeleteRows = False
            ' No blank new-row line is kept at the bottom of the output grid.
            grdRptOutput.AllowUserToAddRows = False
            grdRptOutput.AllowUserToResizeRows = False

        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)

        End Try
    End Sub

    ''' <summary>
    ''' KeyPress filter for numeric text boxes. Digits and backspace pass. Any other key is
    ''' swallowed by replacing it with Chr(0), except the culture's decimal separator, which passes
    ''' only when CheckSecondDecimalPoint on the current text returns True.
    ''' </summary>
    Private Sub CheckNumericInput(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        If IsNumeric(e.KeyChar) = True Then
            Exit Sub
        End If
        If System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator = e.KeyChar Then
            If mGlobal.CheckSecondDecimalPoint(sender.TEXT, e) Then
            Else
                e.KeyChar = Chr(0)
            End If
        ElseIf Asc(e.KeyChar) = Keys.Back Then
            Exit Sub
        ElseIf Asc(e.KeyChar) = Keys.Delete Then

            If mGlobal.CheckSecondDecimalPoint(sender.TEXT, e) Then
            Else
                e.KeyChar = Chr(0)
            End If
        Else
            e.KeyChar = Chr(0)
        End If

    End Sub

    ''' <summary>
    ''' The steps run in order: ValidateReportFormat, then AssignDataToObject, then
    ''' moReportFormat.SaveReportFormat. If either of the first two fails, Exit Function still
    ''' passes through Finally and returns False. A failed save shows the format object's
    ''' ErrorMessage.
    ''' </summary>
    Private Function SaveReportFormat() As Boolean
        Dim bReturn As Boolean
        bReturn = False


        Try
            If ValidateReportFormat() Then
                If AssignDataToObject() Then

                    bReturn = moReportFormat.SaveReportFormat

                    If bReturn Then
                        ChangesMade(False)
                        mbNewReport = False
                        ' Replaces the button states that ChangesMade(False) just set, keeping
                        ' Preview and Print as they currently are.
                        SetButtonStatus(True, False, True, True, btnPreview.Enabled, btnPrint.Enabled, True)
                        chklstFeedbanks.Enabled = True
                        grdFeedTypes.Enabled = True
                    Else
                        MessageBox.Show(moReportFormat.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    Exit Function
                End If
                
            Else
                Exit Function
            End If


        Catch ex As Exception
            bReturn = False
            moException.HandleException(ex)
        Finally
            SaveReportFormat = bReturn

        End Try
    End Function


    ''' <summary>
    ''' Resets both grids through MakeGridRowsClear, unchecks every feedbank and returns the user to
    ''' the components tab.
    ''' </summary>
    Private Sub ClearSelection()

        Dim iRowIndex As Integer
        Try
            
            MakeGridRowsClear(grdComponentdetails, msGridCol_ColumnNo, False)
            MakeGridRowsClear(grdFeedTypes, msGridCol_Include, True)

            ' The Count test skips the uncheck loop when nothing is checked.
            If chklstFeedbanks.CheckedItems.Count > 0 Then
                For iRowIndex = 0 To chklstFeedbanks.Items.Count - 1
                    chklstFeedbanks.SetItemChecked(iRowIndex, False)
                Next
            End If
            tabRptDetails.SelectedTab = oPageComponents
        Catch ex As Exception
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Requires non-blank column numbers in rows 1, 2 and 3 of the component details grid; row 0 is
    ''' not checked. On failure, sColLetter holds the blank value that was found. The warning
    ''' appears only when CInt1 of that value is 0; otherwise the function returns False silently
    ''' through Finally.
    ''' </summary>
    Private Function ValidateReportFormat() As Boolean
        Dim bResult As Boolean
        bResult = False
        Dim iLoop As Integer
        iLoop = 0
        Dim iCol As Integer
        Dim sColLetter As String
        sColLetter = ""
        Try
            ' Concatenating with "" turns a Nothing cell value into an empty string, so Trim
            ' cannot fail on an empty cell.
            sColLetter = "" & grdComponentdetails.Rows(1).Cells(msGridCol_ColumnNo).Value
            If Not sColLetter.Trim = "" Then
                sColLetter = "" & grdComponentdetails.Rows(2).Cells(msGridCol_ColumnNo).Value
                If Not sColLetter.Trim = "" Then
                    sColLetter = "" & grdComponentdetails.Rows(3).Cells(msGridCol_ColumnNo).Value
                    If Not sColLetter.Trim = "" Then
                        bResult = True
                    Else
                        bResult = False
                    End If
                Else
                    bResult = False
                End If
            Else
                bResult = False
            End If

            If Not bResult Then
                If moGlobalGen.CInt1(sColLetter) = 0 Then
                    MessageBox.Show(mGlobal.GetLangString(533), gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    Exit Function
                End If
            End If


        Catch ex As Exception
            bResult = False
            moException.HandleException(ex)
        Finally
            ValidateReportFormat = bResult
        End Try
    End Function

    ''' <summary>
    ''' Returns the header or footer text chosen in the stored report settings. The setting is
    ''' compared with each localized option label, and the match selects the company name, today's
    ''' short date, or the phone, fax or email number with its label and " :-". An empty setting, an
    ''' unmatched setting or a failed settings load returns "".
    ''' </summary>
    Private Function SetReportHeaderFooter(ByVal bForReportHeader As Boolean) As String
        Dim sSetting As String
        sSetting = ""
        Try

            If cReportSettings.GetReportSettings Then

                If bForReportHeader Then
                    If Not cReportSettings.HeaderSettings = "" Then

                        Select Case cReportSettings.HeaderSettings

                            Case mGlobal.GetLangString(392)

                                sSetting = cCompany.CompanyName

                            Case mGlobal.GetLangString(393)

                                ' The short date is taken from Now and formatted in the current
                                ' culture, so it reflects the moment the header is built.
                                sSetting = FormatDateTime(Now, DateFormat.ShortDate)

                            Case mGlobal.GetLangString(394)

                                sSetting = mGlobal.GetLangString(53) & " :-" & cCompany.Phone

                            Case mGlobal.GetLangString(412)

                                sSetting = mGlobal.GetLangString(54) & " :-" & cCompany.Fax


                            Case mGlobal.GetLangString(413)

                                sSetting = mGlobal.GetLangString(319) & " :-" & cCompany.Email

                        End Select
                    End If
                Else
                    If Not cReportSettings.FooterSettings = "" Then

                        Select Case cReportSettings.FooterSettings

                            Case mGlobal.GetLangString(392)

                                sSetting = cCompany.CompanyName

                            Case mGlobal.GetLangString(393)

                                sSetting = FormatDateTime(Now, DateFormat.ShortDate)

                            Case mGlobal.GetLangString(394)

                                sSetting = mGlobal.GetLangString(53) & " :-" & cCompany.Phone

                            Case mGlobal.GetLangString(412)

                                sSetting = mGlobal.GetLangString(54) & " :-" & cCompany.Fax


                            Case mGlobal.GetLangString(413)

                                sSetting = mGlobal.GetLangString(319) & " :-" & cCompany.Email

                        End Select

                    End If
                End If


            End If

        Catch ex As Exception
            moException.HandleException(ex)
        Finally
            SetReportHeaderFooter = sSetting
        End Try

    End Function


#End Region

#End Region


End Class
