' Responds to edits in the master feeds grid and handles its bulk lock toggles.
' CalculateFeedComponentValues reads the edited cell and its row-mates through
' EditedFormattedValue, so uncommitted typing counts. It then keeps the linked starch values in
' step through moMasterFeeds, fills FAT_Other_Lipid with the remaining fat percentage, checks that
' dNDF readings do not fall with longer incubation, and locks or unlocks IDS_PRT_B3_ID. Both
' search controls call SaveFeedsAfterChange whenever they change. The two select routines set the
' msFeedUnlockable cell on every row, tag each row through msChangedRow, swap the toggle buttons
' and finish with SetSaveStatus(True).
Imports PriroZo
Imports LanriVex

Partial Public Class frmMasterFeedbank
    Inherits System.Windows.Forms.Form

    '14/11/2017 Masterfeedbank code review

    Private Sub CalculateFeedComponentValues(ByVal iCurrentRowIndex As Integer, ByVal iCurrentColIndex As Integer)
        ' Runs a series of independent checks, each keyed on the name of the edited column,
        ' against the row at iCurrentRowIndex. iCalculationToBePerformed selects the starch
        ' formula: 1 for CHO_B1_kd, 2 for dStarch2, 3 for dStarch7 and 4 for CHO_Starch. It keeps
        ' 0 for any other column but is only used inside the starch block.
        Dim iCalculationToBePerformed As Integer = 0
        Dim fCHO_Starch As Single = 0.0
        Dim fCalculationResult As Single = 0.0
        Dim fCHO_Lignin_DM As Single = 0
        Dim fCHO_NDF As Single = 0
        Dim fGeneral_dNDF_In_Vitro_Hours As Single = 0
        Dim fGeneral_DNDF_X As Single = 0
        Dim fRates_dNDF_30HR As Single = 0
        Dim fRates_dNDF_120HR As Single = 0
        Dim fRates_dNDF_240HR As Single = 0
        Dim fRates_dNDF_12HR As Single = 0
        Dim fRates_dNDF_72HR As Single = 0
        Dim fRates_dNDF_16_8HR As Single = 0
        Dim fFAT_C12_0 As Single = 0
        Dim fFAT_C14_0 As Single = 0
        Dim fFAT_C16_0 As Single = 0
        Dim fFAT_C16_1 As Single = 0
        Dim fFAT_C18_0 As Single = 0
        Dim fFAT_C18_1_Trans As Single = 0
        Dim fFAT_C18_1_Cis As Single = 0
        Dim fFAT_C18_2 As Single = 0
        Dim fFAT_C18_3 As Single = 0
        Dim fFAT_C18_4 As Single = 0
        Dim fFAT_DHA As Single = 0
        Dim fFAT_EPA As Single = 0
        Dim fFAT_DPA As Single = 0
        ' Holds 100 minus the sum of the thirteen fatty acid cells, clamped at zero, and is
        ' written to FAT_Other_Lipid.
        Dim fValue_Difference As Single = 0

        Try
            ' CHO_Starch, dStarch2, dStarch7 and CHO_B1_kd are linked, so editing any one of them
            ' recalculates some of the others through moMasterFeeds.
            If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_dStarch2 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_dStarch7 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_CHO_B1_kd _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.CHO_Starch Then

                If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_dStarch2 Then
                    iCalculationToBePerformed = 2  ' calculations for dStarch7 & CHO_B1_kd
                    ' Before the calculation, the row's starch value is handed to moMasterFeeds.
                    ' Prefixing "" turns the cell value, including Nothing, into a string before
                    ' CDbl1 parses it.
                    moMasterFeeds.ChangedValueOfStarch = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.CHO_Starch).EditedFormattedValue)
                ElseIf grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_dStarch7 Then
                    iCalculationToBePerformed = 3  ' calculations for dStarch2 & CHO_B1_kd
                    moMasterFeeds.ChangedValueOfStarch = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.CHO_Starch).EditedFormattedValue)
                ElseIf grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_CHO_B1_kd Then
                    iCalculationToBePerformed = 1  ' calculations for dStarch2/7
                    moMasterFeeds.ChangedValueOfStarch = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.CHO_Starch).EditedFormattedValue)
                ElseIf grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.CHO_Starch Then
                    iCalculationToBePerformed = 4  ' calculations for dStarch2/7
                    ' When CHO_Starch itself is edited, the starch value is already the edited
                    ' input, so moMasterFeeds is given the row's CHO_B1_kd instead.
                    moMasterFeeds.ChangedValueOfCHO_B1_kd = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).EditedFormattedValue)
                End If


                ' Despite its name, fCalculationResult holds the new value of the edited cell and
                ' is the input to the calculation.
                fCalculationResult = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(iCurrentColIndex).EditedFormattedValue)


                ' Cells are written back only when the calculation returns True; on False the row
                ' keeps its current values.
                If (moMasterFeeds.CalculateFeedComponentValues(iCalculationToBePerformed, fCalculationResult)) Then

                    ' Only the linked cells that were not edited are overwritten. For example,
                    ' editing dStarch2 writes CHO_B1_kd and dStarch7 and leaves the typed dStarch2
                    ' untouched.
                    If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_dStarch2 Then
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).Value = moMasterFeeds.CalculatedValue_CHO_B1_kd
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_dStarch7).Value = moMasterFeeds.CalculatedValue_dStarch7
                    ElseIf grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_dStarch7 Then
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_CHO_B1_kd).Value = moMasterFeeds.CalculatedValue_CHO_B1_kd
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_dStarch2).Value = moMasterFeeds.CalculatedValue_dStarch2
                    ElseIf grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_CHO_B1_kd Then
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_dStarch2).Value = moMasterFeeds.CalculatedValue_dStarch2
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_dStarch7).Value = moMasterFeeds.CalculatedValue_dStarch7
                    ElseIf grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.CHO_Starch Then
                        ' A starch edit refreshes dStarch2 and dStarch7, but CHO_B1_kd is not
                        ' written back here.
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_dStarch2).Value = moMasterFeeds.CalculatedValue_dStarch2
                        grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_dStarch7).Value = moMasterFeeds.CalculatedValue_dStarch7
                    End If


                End If
            End If
            'n-6 % Fat Masterfeed units values are not being put into the value after saving the changes.
            If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C12_0 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C14_0 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C16_0 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C16_1 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C18_0 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C18_1_Trans _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C18_1_Cis _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C18_2 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C18_3 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_C18_4 _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_DHA _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_EPA _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.FAT_DPA Then

                ' All thirteen fatty acid cells are read, not only the edited one, so the sum
                ' reflects the whole row including the uncommitted edit.
                fFAT_C12_0 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C12_0).EditedFormattedValue)
                fFAT_C14_0 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C14_0).EditedFormattedValue)
                fFAT_C16_0 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C16_0).EditedFormattedValue)
                fFAT_C16_1 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C16_1).EditedFormattedValue)
                fFAT_C18_0 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C18_0).EditedFormattedValue)
                fFAT_C18_1_Trans = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C18_1_Trans).EditedFormattedValue)
                fFAT_C18_1_Cis = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C18_1_Cis).EditedFormattedValue)
                fFAT_C18_2 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C18_2).EditedFormattedValue)
                fFAT_C18_3 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C18_3).EditedFormattedValue)
                fFAT_C18_4 = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_C18_4).EditedFormattedValue)
                fFAT_DHA = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_DHA).EditedFormattedValue)
                fFAT_EPA = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_EPA).EditedFormattedValue)
                fFAT_DPA = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_DPA).EditedFormattedValue)

                ' Example: if the thirteen values add up to 85, FAT_Other_Lipid becomes 15. If
                ' they add up to 104, the difference is -4 and the clamp below turns it into 0.
                fValue_Difference = 100 - (fFAT_C12_0 + fFAT_C14_0 + fFAT_C16_0 + fFAT_C16_1 + fFAT_C18_0 + fFAT_C18_1_Trans + fFAT_C18_1_Cis + fFAT_C18_2 + fFAT_C18_3 + fFAT_C18_4 + fFAT_DHA + fFAT_EPA + fFAT_DPA)

                ' Zero is kept as is, and any negative difference is clamped to 0, so
                ' FAT_Other_Lipid is never written as negative.
                If fValue_Difference <= 0 Then
                    fValue_Difference = 0
                End If

                grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.FAT_Other_Lipid).Value = fValue_Difference
            End If


            If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.CHO_Lignin_DM _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.CHO_NDF _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_DNDF_X _
            Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours Then
                fCHO_Lignin_DM = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.CHO_Lignin_DM).EditedFormattedValue)
                fCHO_NDF = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.CHO_NDF).EditedFormattedValue)
                fGeneral_DNDF_X = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_DNDF_X).EditedFormattedValue)

                fGeneral_dNDF_In_Vitro_Hours = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_dNDF_In_Vitro_Hours).EditedFormattedValue)


            End If


            ' Forage rows check the 30, 120 and 240 hour readings; other rows check the 12, 72 and
            ' 120 hour readings. The comparison converts the formatted value at run time. If that
            ' conversion throws, the Catch handler takes over and the remaining blocks, including
            ' the Rates_IUN_Ross check, are skipped.
            If grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.General_Forage).EditedFormattedValue > 0 Then

                ' Rates_dNDF_120HR is in both column lists, so a 120 hour edit is checked against
                ' different neighbours depending on the forage value.
                If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_dNDF_30HR _
                Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_dNDF_120HR _
                Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_dNDF_240HR Then
                    fRates_dNDF_30HR = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_30HR).EditedFormattedValue)
                    fRates_dNDF_120HR = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).EditedFormattedValue)
                    fRates_dNDF_240HR = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_240HR).EditedFormattedValue)

                    ' Readings must not decrease with time, and equal values pass. Example: 40, 55
                    ' and 50 pass the first test but fail the second, so the message names the
                    ' 120HR and 240HR columns.
                    If fRates_dNDF_30HR <= fRates_dNDF_120HR Then
                        If fRates_dNDF_120HR <= fRates_dNDF_240HR Then
                            ' mbInvalid_dNDFValues changes only when one of the listed columns is
                            ' edited; edits to other columns leave the flag as it was.
                            mbInvalid_dNDFValues = False
                        Else
                            ' The message is built from language strings 722 and 723 around the
                            ' two column names. Only the first failing pair is reported.
                            MessageBox.Show(GetLangString(722) & " " & cConstantsChemcalComponents.Rates_dNDF_120HR & " " & GetLangString(723) & " " & cConstantsChemcalComponents.Rates_dNDF_240HR, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information) 'Value for the feed cannot be saved.
                            mbInvalid_dNDFValues = True
                        End If
                    Else
                        MessageBox.Show(GetLangString(722) & " " & cConstantsChemcalComponents.Rates_dNDF_30HR & " " & GetLangString(723) & " " & cConstantsChemcalComponents.Rates_dNDF_120HR, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information) 'Value for the feed cannot be saved.
                        mbInvalid_dNDFValues = True
                    End If
                End If
            Else
                If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_dNDF_12HR _
                Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_dNDF_72HR _
                Or grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_dNDF_120HR Then
                    fRates_dNDF_12HR = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_12HR).EditedFormattedValue)
                    fRates_dNDF_72HR = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_72HR).EditedFormattedValue)
                    fRates_dNDF_120HR = moGlobalGen.CDbl1("" & grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_dNDF_120HR).EditedFormattedValue)

                    ' Same rule for non-forage rows: the 12 hour reading must not exceed the 72
                    ' hour one, and the 72 hour reading must not exceed the 120 hour one.
                    If fRates_dNDF_12HR <= fRates_dNDF_72HR Then
                        If fRates_dNDF_72HR <= fRates_dNDF_120HR Then
                            mbInvalid_dNDFValues = False
                        Else
                            MessageBox.Show(GetLangString(722) & " " & cConstantsChemcalComponents.Rates_dNDF_72HR & " " & GetLangString(723) & " " & cConstantsChemcalComponents.Rates_dNDF_120HR, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information) 'Value for the feed cannot be saved.
                            mbInvalid_dNDFValues = True
                        End If
                    Else
                        MessageBox.Show(GetLangString(722) & " " & cConstantsChemcalComponents.Rates_dNDF_12HR & " " & GetLangString(723) & " " & cConstantsChemcalComponents.Rates_dNDF_72HR, gsMessageBox_Title, MessageBoxButtons.OK, MessageBoxIcon.Information) 'Value for the feed cannot be saved.
                        ' Setting the flag to True does not undo the edited value; the grid keeps
                        ' it.
                        mbInvalid_dNDFValues = True
                    End If
                End If
            End If

            ' A positive Rates_IUN_Ross forces IDS_PRT_B3_ID to 100 and makes that cell read-only.
            ' Zero or less only unlocks the cell and keeps whatever value it already holds.
            If grdMasterFeeds.Columns(iCurrentColIndex).Name = cConstantsChemcalComponents.Rates_IUN_Ross Then
                If grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.Rates_IUN_Ross).EditedFormattedValue > 0 Then
                    grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.IDS_PRT_B3_ID).Value = 100
                    grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.IDS_PRT_B3_ID).ReadOnly = True
                Else
                    grdMasterFeeds.Rows(iCurrentRowIndex).Cells(cConstantsChemcalComponents.IDS_PRT_B3_ID).ReadOnly = False
                End If
            End If

        Catch ex As Exception
            ' Any exception goes to moException.HandleException. Cells written before the failure
            ' keep their new values.
            moException.HandleException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each change of the search column selection calls SaveFeedsAfterChange.
    ''' </summary>
    Private Sub cmbSearchIn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSearchIn.SelectedIndexChanged
        SaveFeedsAfterChange()
    End Sub
    ''' <summary>
    ''' TextChanged fires on every keystroke, so SaveFeedsAfterChange runs once per character typed
    ''' or deleted.
    ''' </summary>
    Private Sub txtSearchFor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSearchFor.TextChanged
        SaveFeedsAfterChange()
    End Sub
    ''' <summary>
    ''' Sets the msFeedUnlockable cell to True on every row and writes "1" to msChangedRow so each
    ''' row is tagged as changed.
    ''' </summary>
    Private Sub SelectAllFeedsAsLocked()
        Dim iRowIndex As Integer = 0
        Dim bNeedsLock As Boolean = False

        Try
            ' The guards only skip the loop. The button swap and SetSaveStatus(True) still run
            ' when the grid is Nothing or has no rows.
            If grdMasterFeeds IsNot Nothing Then
                If grdMasterFeeds.RowCount > 0 Then

                    ' mbChangesMade is cleared before the loop, and the method later ends with
                    ' SetSaveStatus(True).
                    mbChangesMade = False
                    ' Scrolls the grid to its first row before walking through the rows.
                    grdMasterFeeds.FirstDisplayedScrollingRowIndex = 0

                    For iRowIndex = 0 To grdMasterFeeds.RowCount - 1

                        ' Debug.Print is compiled only into debug builds, so release builds do no
                        ' output here.
                        Debug.Print(iRowIndex)

                        ' Each row's cell is made current before its value is set. The cell must
                        ' be visible, because the grid raises InvalidOperationException when an
                        ' invisible cell is made current.
                        grdMasterFeeds.CurrentCell = grdMasterFeeds.Rows(iRowIndex).Cells(msFeedUnlockable)
                        grdMasterFeeds.Rows(iRowIndex).Cells(msFeedUnlockable).Value = True
                        grdMasterFeeds.Rows(iRowIndex).Cells(msChangedRow).Value = "1"
                        ' Commits the pending edit, then RefreshEdit reloads the current cell's
                        ' displayed value, so each row's change is settled before the loop moves
                        ' on.
                        grdMasterFeeds.EndEdit(DataGridViewDataErrorContexts.Commit) 'DataGridView.EndEdit Method (DataGridViewDataErrorContexts)
                        grdMasterFeeds.RefreshEdit()  'DataGridView.RefreshEdit Method

                    Next

                End If
            End If
            ' The unselect button is moved onto the select button's position and the two swap
            ' visibility, so one toggle appears in a single spot.
            btnUnSelectAll_FeedLocked.Left = btnSelectAll_FeedLocked.Left
            btnUnSelectAll_FeedLocked.Visible = True
            btnSelectAll_FeedLocked.Visible = False
            SetSaveStatus(True)
        Catch ex As Exception
            moException.HandleException(ex)
        End Try


    End Sub


    ''' <summary>
    ''' Mirror of SelectAllFeedsAsLocked: sets msFeedUnlockable to False on every row, tags each row
    ''' through msChangedRow, and swaps the buttons back.
    ''' </summary>
    Private Sub UnSelectAllFeedsAsLocked()
        Dim iLockedColIndex As Integer
        Dim iRowIndex As Integer = 0

        Try
            If grdMasterFeeds IsNot Nothing Then
                If grdMasterFeeds.RowCount > 0 Then

                    mbChangesMade = False
                    grdMasterFeeds.FirstDisplayedScrollingRowIndex = 0

                    ' Each row goes through the same steps in the same order as in the select
                    ' routine: make the cell current, set its value, tag the row, commit, then
                    ' refresh.
                    For iRowIndex = 0 To grdMasterFeeds.RowCount - 1
                        iLockedColIndex = grdMasterFeeds.Columns(msFeedUnlockable).Index

                        grdMasterFeeds.CurrentCell = grdMasterFeeds.Rows(iRowIndex).Cells(msFeedUnlockable)
                        grdMasterFeeds.Rows(iRowIndex).Cells(msFeedUnlockable).Value = False
                        grdMasterFeeds.Rows(iRowIndex).Cells(msChangedRow).Value = "1"
                        grdMasterFeeds.EndEdit(DataGridViewDataErrorContexts.Commit)  'DataGridView.EndEdit Method (DataGridViewDataErrorContexts)
                        grdMasterFeeds.RefreshEdit() 'DataGridView.RefreshEdit Method 
                    Next

                End If
            End If

            ' Only visibility is switched here; the unselect button keeps whatever Left position
            ' was last given to it.
            btnUnSelectAll_FeedLocked.Visible = False
            btnSelectAll_FeedLocked.Visible = True
            SetSaveStatus(True)

        Catch ex As Exception
            ' Any exception is passed to moException. Rows already changed before the failure keep
            ' their new values and tags.
            moException.HandleException(ex)
        End Try


    End Sub
End Class
