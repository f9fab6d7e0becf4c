' Saves the master feed bank and then rebuilds the grid from the back end. SaveFeeds validates the
' data and recalculates the current cell. It then checks the dNDF flag and calls SaveFeedDetails.
' On success it reloads the data, refills the grid and recomputes the linked starch columns on
' every row. It also locks or unlocks IDS_PRT_B3_ID from IUN_Ross. The form-wide change flags
' (mbStarchValueChanged and the others) choose which recalculation runs, and they are cleared only
' after a full successful refresh.
Imports System.Collections.ObjectModel
Imports LanriVex

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read right after CalculateFeedComponentValues. When True, SaveFeeds returns False without
    ''' saving and without any message.
    ''' </summary>
    Private mbInvalid_dNDFValues As Boolean

    ''' <summary>
    ''' Description: Handles saving the feed bank data
    ''' </summary>
    ''' <returns>
    ''' Return: Boolean
    ''' </returns>
    ''' <remarks></remarks>
    Private Function SaveFeeds() As Boolean
        ' This is the only return value. It is set just from SaveFeedDetails, forced to False in
        ' Catch, and assigned in Finally so every path returns it.
        Dim lbFeedSaved As Boolean = False
        Dim lbContinue As Boolean = True

        Dim index As Integer = 0
        Dim lfCHO_B1_kd As Single = 0
        Dim lfIUN_Ross As Single = 0
        Dim lfdVadcPaPR As Single = 0
        Dim lfPRT_B3_ID As Single = 0
        Dim lfIDS_PRT_B3 As Single = 0
        Dim lfTempStarchValue As Single = 0
        Dim liCount As Integer = 0
        Dim liTempStarchSetting As Integer = 0
        Dim loCompValue As cCompositeFeed = Nothing
        Dim lfDefaultStarchValue As Single = 0
        Dim lfDefaultPRT_B3_ID As Single = 0
        Dim lfDefaultPCHO_B1_kd As Single = 0
        Dim lfDefaultPCHL_B1_kd As Single = 0
        Dim lfDefaultTempStarchValue As Single = 0
        Dim liCountDefaults As Integer = 0
        Dim lbIsNdfValueValid As Boolean = False

        Try

            ' If validation fails, nothing is saved and the function returns False.
            If ValidateData() = True Then

                ' Recalculates dependent values for the cell at miCurrentRowIndex and
                ' miCurrentColIndex before the dNDF flag below is read.
                CalculateFeedComponentValues(miCurrentRowIndex, miCurrentColIndex)

                If Not mbInvalid_dNDFValues Then

                    ' Composite updating is switched off here but is never switched back on in
                    ' this method.
                    If mbDateUpdatedManually = True Then

                        'Dont Update Composite as it will wipe out manual data entry
                        moMasterFeeds.UpdateCompositeForAnyFeedChange = False

                    End If

                    ''If feed bank data is saved, reload data from back end
                    lbFeedSaved = moMasterFeeds.SaveFeedDetails()

                    ' If SaveFeedDetails returns False, the Else branch shows
                    ' moMasterFeeds.ErrorMessage with a Stop icon, and the function returns False.
                    If lbFeedSaved = True Then

                        ' Drops the cached data and marks the grid clean before the reload, so
                        ' colours and the changes flag match the newly saved state.
                        moFeedsData = Nothing
                        ''set backcolor to original color
                        ResetColorToOriginal()
                        mbChangesMade = False
                        ' If the reload fails, the grid and status labels are left as they are.
                        ' The function still returns True because the save itself succeeded.
                        If GetMasterFeedsData() = True Then
                            lblStatus.Text = ""
                            lblStatusUnit.Text = ""


                            If Not moMasterFeeds Is Nothing Then
                                ' Stays True while the grid is refilled and recalculated. It is
                                ' reset after the refill and also in Catch, so an error cannot
                                ' leave it set.
                                mbDataLoading = True
                                If mHandleFeedForm.SetDataToGrid(moMasterFeeds, Me.lblStatus, Me.oStatusStrip) = True Then
                                    If grdMasterFeeds.RowCount > 0 Then
                                        ' The change flags apply to the whole form, not to one
                                        ' row. So one set flag recalculates that field on every
                                        ' row, not only on the edited one.
                                        For liCount = 0 To grdMasterFeeds.Rows.Count - 1

                                            'We need to start with Starch Value calculation and then go to dStarch2 & dStarch7 separately in pair 
                                            ''and then later calculate CHO_B1_kd , CHO_B3_kd for any changed starch2 and starch 7 values
                                            If mbStarchValueChanged Then
                                                ' Selector 4 means starch was edited. The starch
                                                ' value goes in, the current CHO_B1_kd is the
                                                ' companion value, and dStarch2 and dStarch7 are
                                                ' written back.
                                                liTempStarchSetting = 4
                                                ' Prefixing with "" turns a Nothing cell value into
                                                ' an empty string before CDbl1 converts it.
                                                lfTempStarchValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.CHO_Starch).EditedFormattedValue)
                                                moMasterFeeds.ChangedValueOfCHO_B1_kd = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).EditedFormattedValue)
                                                If moMasterFeeds.CalculateFeedComponentValues(liTempStarchSetting, lfTempStarchValue) = True Then
                                                    'changed to mimic NDFDigestibility
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch2).Value = moMasterFeeds.CalculatedValue_dStarch2
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch7).Value = moMasterFeeds.CalculatedValue_dStarch7
                                                End If
                                            End If

                                            If mbdStarch2ValueChanged Then
                                                ' Selector 2 means dStarch2 was edited, with starch
                                                ' as the companion value. It writes CHO_B1_kd and
                                                ' dStarch7. The blocks below read cells that earlier
                                                ' blocks may have just written, so their order
                                                ' matters.
                                                liTempStarchSetting = 2
                                                lfTempStarchValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch2).EditedFormattedValue)
                                                moMasterFeeds.ChangedValueOfStarch = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.CHO_Starch).EditedFormattedValue)
                                                If moMasterFeeds.CalculateFeedComponentValues(liTempStarchSetting, lfTempStarchValue) = True Then
                                                    ' both values are required t do this calculation and cann not be empty
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).Value = moMasterFeeds.CalculatedValue_CHO_B1_kd
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch7).Value = moMasterFeeds.CalculatedValue_dStarch7
                                                End If
                                            End If

                                            If mbdStarch7ValueChanged Then
                                                ' Selector 3 means dStarch7 was edited, with starch
                                                ' as the companion value. It writes CHO_B1_kd and
                                                ' dStarch2.
                                                liTempStarchSetting = 3
                                                lfTempStarchValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch7).EditedFormattedValue)
                                                moMasterFeeds.ChangedValueOfStarch = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.CHO_Starch).EditedFormattedValue)
                                                If moMasterFeeds.CalculateFeedComponentValues(liTempStarchSetting, lfTempStarchValue) = True Then
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).Value = moMasterFeeds.CalculatedValue_CHO_B1_kd
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch2).Value = moMasterFeeds.CalculatedValue_dStarch2
                                                End If
                                            End If

                                            If mbCHO_B1_kdValueChanged Then
                                                ' Selector 1 means CHO_B1_kd was edited, with starch
                                                ' as the companion value. It writes dStarch2 and
                                                ' dStarch7.
                                                liTempStarchSetting = 1
                                                lfTempStarchValue = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).EditedFormattedValue)
                                                moMasterFeeds.ChangedValueOfStarch = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.CHO_Starch).EditedFormattedValue)
                                                If moMasterFeeds.CalculateFeedComponentValues(liTempStarchSetting, lfTempStarchValue) = True Then
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch2).Value = moMasterFeeds.CalculatedValue_dStarch2
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.General_dStarch7).Value = moMasterFeeds.CalculatedValue_dStarch7
                                                End If
                                            End If

                                            ' An "NA" cell is checked first so it never reaches
                                            ' the numeric comparison. For example, IUN_Ross "2.5"
                                            ' sets IDS_PRT_B3_ID to 100 and locks it. IUN_Ross "0"
                                            ' unlocks it and keeps its current value.
                                            If grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.Rates_IUN_Ross).EditedFormattedValue <> "NA" Then
                                                If grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.Rates_IUN_Ross).EditedFormattedValue > 0 Then
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.IDS_PRT_B3_ID).Value = 100
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.IDS_PRT_B3_ID).ReadOnly = True
                                                Else
                                                    grdMasterFeeds.Rows(liCount).Cells(cConstantsChemcalComponents.IDS_PRT_B3_ID).ReadOnly = False
                                                End If
                                            End If

                                        Next

                                    End If

                                    ' The flags are cleared only after every row has been
                                    ' recalculated, and only when SetDataToGrid succeeded.
                                    ' Otherwise they stay set for the next refresh.
                                    mbStarchValueChanged = False
                                    mbdStarch2ValueChanged = False
                                    mbdStarch7ValueChanged = False
                                    mbCHO_B1_kdValueChanged = False

                                    For index = 0 To grdMasterFeeds.RowCount - 1
                                        Dim row As DataGridViewRow = grdMasterFeeds.Rows(index)

                                        ' Any changed-row marker other than "0", including "-1",
                                        ' is reset to 0, so the reloaded rows count as unchanged.
                                        If ("" & row.Cells(msChangedRow).Value <> "0" Or "" & row.Cells(msChangedRow).Value = "-1") Then
                                            row.Cells(msChangedRow).Value = 0
                                        End If

                                        row = Nothing

                                        ' The edit-marker arrays can be shorter than the grid.
                                        ' Rows past their end are skipped, and the rest are set to
                                        ' "F" (not edited).
                                        If msIsDetailsExceptPriceEdited.Length > index Then
                                            msIsDetailsExceptPriceEdited(index) = "F"
                                        End If
                                        If msIsPriceEdited.Length > index Then
                                            msIsPriceEdited(index) = "F"
                                        End If
                                    Next

                                End If
                                mbDataLoading = False
                            End If
                        End If

                        ' Cleared after every successful save, even when the reload or grid refill
                        ' failed.
                        muChagedFeedsAsPerTab.Clear()

                    Else
                        MessageBox.Show(moMasterFeeds.ErrorMessage, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Stop)
                    End If

                Else
                    ''do nothing
                End If

            Else
            End If

        Catch ex As Exception
            ' Any exception returns False and resets the loading flag before the shared exception
            ' handler reports the error.
            lbFeedSaved = False
            mbDataLoading = False
            moException.HandleException(ex)

        Finally
            SaveFeeds = lbFeedSaved
        End Try


    End Function

End Class
